''' <summary>
''' Keeps a list of fold-mark and punch-mark definitions in a random-access data file under the
''' application data folder, and removes existing marks from the first-page header of the active
''' Word document. LoadData fills the shared arrFLDefs array and cntFLDefs count from that file and
''' falls back to two built-in definitions when nothing is read. SaveData rewrites the file from the
''' same array, so the array must be loaded first or any definitions not in memory are lost.
''' DelMarks works through the shared gobjWord instance, which must be set before it runs, and it
''' restores the header and view settings it changes. Failures are logged through RegError rather
''' than raised to the caller.
''' </summary>
Module modFLAss
    Public Const txtApp As String = "DranoNia"
    Public Const txtSect As String = "WdFLAss"
    Public Const txtVers As String = "v6.00"
    Public Const txtTitel_0 As String = "DranoNia Falz & Lochmarken-Assistent"
    Public Const txtTitel_1 As String = "DranoNia FL Wizard"
    Public txtTitel As String
    Public Const txtProgName_0 As String = "Falz & Lochmarken-Assistent"
    Public Const txtProgName_1 As String = "FL Wizard"
    Public txtProgName As String
    Public Const txtCmdBar_0 As String = "DranoNia Falz & Lochmarken-Assistent"
    Public Const txtCmdBar_1 As String = "DranoNia FL Wizard"
    Public txtCmdBar As String

    Public Const txtProdCodeSingle As String = "falzassi"
    Public Const txtProdCodeNet As String = "falzassi"
    Public Const txtProdCodePro As String = "falzassi"
    Public Const txtMailSlotID As String = "WdFLAss"

    Public Const DATFile As String = "STPFLAss.dat"
    Public Const LOGFile As String = "ErrorLOG.txt"
    Public Const LICFile As String = "obvato word-flass.lic"
    Public DOCFile As String

    Public Const HasProVers As Boolean = False
    Public Const DOCVarName As String = "PTSALF"

    Public gstrAppName As String = "Word"
    Public gobjWord As Word.Application
    Public RibbonUpdate As Boolean = False
    Public gobjCmdBars As Microsoft.Office.Core.CommandBars
    Public gstrProgID As String
    Public frmLICCheck As frmLicense

    ''' <summary>
    ''' Both strings are fixed-length, so every record has the same byte size, Len(hd), which
    ''' Random-mode file access requires. The FM fields and the LM fields form two parallel groups,
    ''' each switched on by DoFM or DoLM.
    ''' </summary>
    Public Structure tFLDefs
        <VBFixedString(50)> Public strDefDescr As String
        Public DoFM As Boolean
        Public FMVert As Boolean
        Public FMOben As Single
        Public FMLinks As Single
        Public FMLen As Single
        Public FMArt As Integer ' 0 = Falzung oben; 1= nach unten
        Public FMDicke As Integer
        Public DoLM As Boolean
        Public LMVert As Boolean
        Public LMOben As Single
        Public LMLinks As Single
        Public LMLen As Single
        Public LMArt As Integer ' 0 = Lochung mittig; 1= über Heftstreifen
        Public LMDicke As Integer
        <VBFixedString(100)> Public Reserved As String
    End Structure

    ''' <summary>
    ''' Used 1-based: ReDim also allocates index 0, but it is never read or saved, and entries 1 to
    ''' cntFLDefs hold the records.
    ''' </summary>
    Public arrFLDefs() As tFLDefs
    Public cntFLDefs As Integer

    '==========================================================[.LoadData]
    Public Sub LoadData()
        Dim hd As tFLDefs
        On Error GoTo err_LoadData

        Dim strPath As String
        Dim strFileName As String
        Dim intFile As Integer
        Dim record As Integer

        strPath = AppDataPath()
        CreatePathDirs(strPath)
        cntFLDefs = 0
        ' Starts from an empty list, so a missing or empty file ends up with the defaults below.
        ReDim arrFLDefs(cntFLDefs)

        strFileName = strPath & DATFile

        If Dir(strFileName) <> "" Then
            intFile = FreeFile()
            FileOpen(intFile, strFileName, OpenMode.Random, OpenAccess.ReadWrite, OpenShare.Shared, Len(hd))
            ' Integer division gives whole records only: a file holding three full records plus a
            ' few stray bytes yields 3, and the partial tail is ignored.
            cntFLDefs = FileLen(strFileName) \ Len(hd)
            ' ReDim without Preserve clears the array, and upper bound cntFLDefs matches record
            ' numbers 1 to cntFLDefs.
            ReDim arrFLDefs(cntFLDefs)
            For record = 1 To cntFLDefs
                FileGet(intFile, arrFLDefs(record), record)
            Next

            FileClose(intFile)
        End If

        ' If this is the first time this app is run (the .dat file
        ' is empty), fill it with default values.
        If cntFLDefs = 0 Then
            ' The defaults exist only in memory here and reach the file only when SaveData is
            ' called.
            cntFLDefs = 2
            ReDim arrFLDefs(cntFLDefs)

            ' Defaults for the DINA4/C6-Envelope
            With arrFLDefs(1)
                .strDefDescr = "Falzmarke A4/C6-Umschlag"
                .DoFM = True
                .FMVert = False
                .FMOben = 10.5
                .FMLinks = 0.5
                .FMLen = 1.0
                .FMArt = 1
                .FMDicke = 3
                .DoLM = False
            End With

            ' Defaults for DINA4-Page/Letter
            With arrFLDefs(2)
                .strDefDescr = "Lochmarke A4/Hochformat"
                .DoFM = False
                .DoLM = True
                .LMVert = False
                .LMOben = 14.85
                .LMLinks = 0.5
                .LMLen = 1.0
                .LMArt = 0
                .LMDicke = 5
            End With
        End If

        Exit Sub

err_LoadData:
        RegError("FLAss", "Module: modulFLAss; Sub: LoadDATA")
        ' intFile is still 0 if the error came before FreeFile, so only a handle that was actually
        ' opened gets closed.
        If intFile <> 0 Then FileClose(intFile)
    End Sub

    '==========================================================[.SaveData]
    Public Sub SaveData()
        Dim hd As tFLDefs
        On Error GoTo err_SaveData

        Dim strPath As String
        Dim strFileName As String
        Dim intFile As Integer
        Dim record As Integer

        strPath = AppDataPath()
        strFileName = strPath & DATFile

        ' The old file is deleted first because Random mode overwrites records in place. Writing a
        ' shorter list over the old file would leave its trailing records behind, and LoadData
        ' would read them back.
        If Dir(strFileName) <> "" Then
            Kill(strFileName)
        End If

        intFile = FreeFile()
        FileOpen(intFile, strFileName, OpenMode.Random, OpenAccess.ReadWrite, OpenShare.Shared, Len(hd))

        ' Record n is written at position n, matching the positions LoadData reads. With cntFLDefs
        ' at 0, an empty file is created.
        For record = 1 To cntFLDefs
            FilePut(intFile, arrFLDefs(record), record)
        Next

        FileClose(intFile)

        Exit Sub

err_SaveData:
        RegError("FLAss", "Module: modulFLAss; Sub: SaveDATA")
        If intFile <> 0 Then FileClose(intFile)
    End Sub

    '==========================================================[.DelMarks]
    Public Sub DelMarks()
        On Error GoTo err_DelMarks

        Dim shpCur As Word.Shape
        Dim headerF As Word.HeaderFooter
        Dim intViewType As Integer
        Dim bLMExists As Boolean
        Dim bFMExists As Boolean
        bFMExists = False
        bLMExists = False
        Dim bHdrDiffFirst As Boolean
        Dim bHdrSaved As Boolean = False

        With gobjWord
            .ScreenUpdating = False
            ' The original first-page setting is captured before it is forced on, so that the
            ' first-page header can be searched. bHdrSaved tells the error handler whether this
            ' saved value is valid to restore.
            bHdrDiffFirst = .ActiveDocument.Sections.Item(1).PageSetup.DifferentFirstPageHeaderFooter
            bHdrSaved = True
            .ActiveDocument.Sections.Item(1).PageSetup.DifferentFirstPageHeaderFooter = True
            ' Closing the second pane leaves a single pane, so the header seek below applies to
            ' the active view.
            If .ActiveWindow.View.SplitSpecial <> Word.WdSpecialPane.wdPaneNone Then
                .ActiveWindow.Panes.Item(2).Close()
            End If
            ' The current view type is saved so it can be restored afterwards. The error handler
            ' treats a nonzero value as proof that it was captured.
            intViewType = .ActiveWindow.View.Type
            .ActiveWindow.ActivePane.View.Type = Word.WdViewType.wdPageView
            .ActiveWindow.ActivePane.View.SeekView _
                = Word.WdSeekView.wdSeekCurrentPageHeader
            headerF = .ActiveDocument.Sections.Item(1). _
                Headers.Item(Word.WdHeaderFooterIndex.wdHeaderFooterFirstPage)
            ' Names are checked first because Shapes.Item raises an error for a name that is
            ' absent. This also keeps deletion out of the enumeration loop.
            For Each shpCur In headerF.Shapes
                If shpCur.Name = "Falzmarke" Then
                    bFMExists = True
                End If
                If shpCur.Name = "Lochmarke" Then
                    bLMExists = True
                End If
            Next

            With headerF
                If bFMExists Then
                    'Delete the Shape if it already exists.
                    .Shapes.Item("Falzmarke").Delete()
                End If
                If bLMExists Then
                    'Delete the Shape if it already exists.
                    .Shapes.Item("Lochmarke").Delete()
                End If
            End With

            ' Restoration runs in reverse order of the changes made above.
            .ActiveDocument.Sections.Item(1).PageSetup.DifferentFirstPageHeaderFooter = bHdrDiffFirst
            .ScreenUpdating = True
            .ActiveWindow.ActivePane.View.SeekView _
                = Word.WdSeekView.wdSeekMainDocument
            .ActiveWindow.View.Type = intViewType
        End With

        ' The sound plays asynchronously and also plays when no mark was found.
        PlayWave("SystemAsterisk", SND_ASYNC)

        Exit Sub

err_DelMarks:
        RegError("FLAss", "Module: modulFLAss; Sub: DelMarks")
        ' GoTo -1 clears the pending error so that a new handler can take effect. Resume Next then
        ' lets each restore step run even if an earlier one fails.
        On Error GoTo -1
        On Error Resume Next
        With gobjWord
            If bHdrSaved Then .ActiveDocument.Sections.Item(1).PageSetup.DifferentFirstPageHeaderFooter = bHdrDiffFirst
            .ScreenUpdating = True
            If intViewType <> 0 Then
                .ActiveWindow.ActivePane.View.SeekView _
                    = Word.WdSeekView.wdSeekMainDocument
                .ActiveWindow.View.Type = intViewType
            End If
        End With
    End Sub

End Module
