' Handles the events of a dialog that draws line shapes named Falzmarke and Lochmarke into the
' first-page header of the active Word document, using centimetre positions and lengths typed into
' text boxes. Each option control saves its value with SaveSetting as soon as it changes and sets
' Changed, which btnDone_Click checks before hiding the form. While Startup is set, saving and
' flagging are skipped, so filling the controls in code is not treated as an edit. clPrinters
' fills the paper size list, and btnSetDefaultValues_Click and obActDoc_CheckedChanged read page
' sizes back from that list's text. btnSwitchAddIn_Click records in cmsParent whether
' btnSwitchAddIn or dbtnDoIt opened the shared context menu, and the two menu handlers act on
' that.
Imports LanroNo.modOBVATOSubs
Imports ObroVik.MSO
Imports W = Word
Imports System.Drawing.Printing.PrinterSettings
Imports System.ComponentModel
Imports LanroNo.modWdSlicer

Partial Public Class frmFLAss
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    ''' <summary>
    ''' Serves both Art combos; sender is late-bound, so ButtonSpecs and SelectedItem are resolved
    ''' at run time, and any failure is ignored.
    ''' </summary>
    Private Sub clArt_SelectedIndexChanged(sender As Object, e As EventArgs) Handles clFMArt.SelectedIndexChanged, clLMArt.SelectedIndexChanged
        On Error Resume Next

        ' Copies the chosen item's image onto the first button spec, so the closed combo shows the
        ' selected line style; this runs during Startup too.
        sender.ButtonSpecs.Item(0).Image = sender.SelectedItem.Image

        If Startup Then Exit Sub

        If sender Is clFMArt Then
            ' The Art combos store the index, so the stored value depends on the item order. The
            ' Dicke combos store the index too.
            SaveSetting("DranoNia", "WdFLAss", "FMArt", sender.SelectedIndex)
        Else
            SaveSetting("DranoNia", "WdFLAss", "LMArt", sender.SelectedIndex)
        End If
        Changed = True
    End Sub

    ''' <summary>
    ''' Same pattern as clArt_SelectedIndexChanged; the line thickness is later read from the
    ''' combo's text in dbtnDoIt_Click, not from the saved index.
    ''' </summary>
    Private Sub clDicke_SelectedIndexChanged(sender As Object, e As EventArgs) Handles clFMDicke.SelectedIndexChanged, clLMDicke.SelectedIndexChanged
        On Error Resume Next

        sender.ButtonSpecs.Item(0).Image = sender.SelectedItem.Image

        If Startup Then Exit Sub

        If sender Is clFMDicke Then
            SaveSetting("DranoNia", "WdFLAss", "FMDicke", sender.SelectedIndex)
        Else
            SaveSetting("DranoNia", "WdFLAss", "LMDicke", sender.SelectedIndex)
        End If
        Changed = True
    End Sub

    Private Sub txtFelder_TextChanged(sender As Object, e As EventArgs) Handles txtFMOben.TextChanged, txtFMLinks.TextChanged, txtFMLen.TextChanged, txtLMLinks.TextChanged, txtLMOben.TextChanged, txtLMLen.TextChanged
        ' Only flags the change; the value is saved on Validating, not on every keystroke.
        If Not Startup Then Changed = True

        On Error Resume Next

    End Sub

    ''' <summary>
    ''' Saves on leaving the box, with the raw text as typed; it is not checked here, so bad input
    ''' is only caught when the marks are drawn.
    ''' </summary>
    Private Sub txtFMLM_Validating(sender As Object, e As CancelEventArgs) Handles txtFMOben.Validating, txtFMLinks.Validating, txtFMLen.Validating, txtLMLinks.Validating, txtLMOben.Validating, txtLMLen.Validating
        Dim strTmp As String

        If Startup Then Exit Sub

        On Error Resume Next
        strTmp = sender.Name
        ' Drops the first three characters of the control name to form the setting key, e.g.
        ' txtFMOben becomes FMOben, matching the FMArt/LMDicke key style.
        strTmp = Mid(strTmp, 4)
        SaveSetting("DranoNia", "WdFLAss", strTmp, sender.Text)
    End Sub

    ''' <summary>
    ''' Shared by both option buttons, so it runs whenever either one toggles. It shows the active
    ''' document's page size and printer in lblActDocInfos and selects the matching paper size
    ''' entry, if one exists.
    ''' </summary>
    Private Sub obActDoc_CheckedChanged(sender As Object, e As EventArgs) Handles obActDoc.CheckedChanged, obPrinterPaperSize.CheckedChanged
        Dim i As Integer
        Dim P As String
        Dim PS As W.WdPaperSize
        Dim Tx As String

        On Error Resume Next
        clPrinters.Enabled = obPrinterPaperSize.Checked
        clPapersize.Enabled = obPrinterPaperSize.Checked
        ' The list is filled by clPrinters_SelectedIndexChanged; if it is still empty there is
        ' nothing to match against.
        If clPapersize.Items.Count = 0 Then Exit Sub

        P = gobjWord.ActivePrinter
        ' Keeps only the text before " on ", e.g. "Printer on Ne01:" becomes "Printer".
        If P.Contains(" on ") Then P = Strings.Left(P, InStr(P, " on ") - 1)

        PS = gobjWord.ActiveDocument.PageSetup.PaperSize
        ' Builds the same "width*height" form in cm that clPrinters_SelectedIndexChanged puts in
        ' brackets, e.g. an A4 page gives "21.0*29.7", so a substring search can find the entry.
        Tx = Format(gobjWord.PointsToCentimeters(gobjWord.ActiveDocument.PageSetup.PageWidth), "#.0") & "*" & Format(gobjWord.PointsToCentimeters(gobjWord.ActiveDocument.PageSetup.PageHeight), "#.0")
        For i = 0 To clPapersize.Items.Count - 1
            If InStr(clPapersize.Items.Item(i).ToString, Tx) Then
                ' On a match the label shows the whole entry instead of the bare size; with no
                ' match Tx keeps only the dimensions.
                Tx = clPapersize.Items.Item(i).ToString & " "
                clPapersize.SelectedIndex = i
                Exit For
            End If
        Next
        Tx = Tx & vbCrLf & "auf Drucker: " & P

        lblActDocInfos.Text = Tx
        If Startup Then Exit Sub
    End Sub

    ''' <summary>
    ''' Lists the paper sizes of the printer named in the combo by pointing a PrintDocument's
    ''' settings at it.
    ''' </summary>
    Private Sub clPrinters_SelectedIndexChanged(sender As Object, e As EventArgs) Handles clPrinters.SelectedIndexChanged
        Dim i As Integer
        Dim strPrn As String
        Dim oPrintDoc As New Printing.PrintDocument
        Dim objPPSize As Printing.PaperSize
        Dim strTemp As String
        Dim strProto As String = ""

        On Error Resume Next
        strPrn = clPrinters.Text
        If DoProto Then strProto = strPrn & vbCrLf

        oPrintDoc.PrinterSettings.PrinterName = strPrn

        clPapersize.Items.Clear()
        i = -1
        For Each objPPSize In oPrintDoc.PrinterSettings.PaperSizes
            ' PaperSize reports hundredths of an inch, so *2.54/100 gives cm, e.g. 827 x 1169
            ' becomes "(21.0*29.7)". btnSetDefaultValues_Click later parses the text between the
            ' brackets back.
            strTemp = objPPSize.PaperName & " (" & Format(objPPSize.Width * 2.54 / 100, "#.0") & "*" & Format(objPPSize.Height * 2.54 / 100, "#.0") & ")"
            If DoProto Then strProto = strProto & strTemp & vbCrLf
            clPapersize.Items.Add(strTemp)
        Next

        clPapersize.SelectedIndex = 0

        ' When DoProto is set, the same list is also written to a text file named after the
        ' printer, with FileSysName applied to the name.
        If DoProto Then SaveTextFile(strProto, AppDataPath() & FileSysName(strPrn) & " PaperSizes.txt", Nothing)

        oPrintDoc = Nothing
    End Sub

    Private Sub cbShowInInsTab_CheckedChanged(sender As Object, e As EventArgs) Handles cbShowInInsTab.CheckedChanged
        If Startup Then Exit Sub

        RibbonUpdate = True
        ' Stored as the string "1" or "0"; RibbonUpdate is set before saving.
        SaveSetting("DranoNia", "WdFLAss", "ShowInInsTab", IIf(cbShowInInsTab.Checked, "1", "0"))
    End Sub

    Private Sub ucCommOptions_Load(sender As Object, e As EventArgs) Handles ucCommOptions.Load

    End Sub

    Private Sub ucCommOptions_ucCO_QuickInfoStateChanged(blnFlag As Boolean) Handles ucCommOptions.ucCO_QuickInfoStateChanged
        On Error Resume Next
        ttForm.Active = blnFlag
    End Sub

    ''' <summary>
    ''' Applies the palette chosen in the shared options control to the four group boxes so they
    ''' match.
    ''' </summary>
    Private Sub ucCommOptions_ucCO_TaskPalChanged(pm As ComponentFactory.Krypton.Toolkit.PaletteMode) Handles ucCommOptions.ucCO_TaskPalChanged
        On Error Resume Next
        grpMisc.PaletteMode = pm
        grpFalzmarke.PaletteMode = pm
        grpLochmarke.PaletteMode = pm
        grpDefaults.PaletteMode = pm
    End Sub

    Private Sub btnPageSetup_Click(sender As Object, e As EventArgs) Handles btnPageSetup.Click
        Dim objDlg As W.Dialog
        On Error Resume Next

        ' Shows Word's built-in page setup dialog on tab index 3; the form stays open behind it.
        objDlg = gobjWord.Dialogs(W.WdWordDialog.wdDialogFilePageSetup)

        objDlg.Tab = 3
        SchedMouseClick(Handle)
        objDlg.Show()
        objDlg = Nothing

        DoEvents()
    End Sub

    Private Sub picLogo_Click(sender As Object, e As EventArgs) Handles picLogo.Click
        runURL("http://www.product-catalog.example/katalog#word")
    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        ShowHelp()
    End Sub

    Private Sub btnInfo_Click(sender As Object, e As EventArgs) Handles btnInfo.Click
        ShowInfo()
    End Sub

    Private Sub btnLicense_Click(sender As Object, e As EventArgs) Handles btnLicense.Click
        ' Shows the licence dialog modally, then refreshes the title text.
        frmLICCheck.ShowDialog()
        modOBVATOSubs.GetTitleText()
    End Sub

    ''' <summary>
    ''' Hides rather than closes, so the form and its control values remain. MsgBoxEx returns the
    ''' 1-based button: 1 saves, 2 discards, 3 cancels and keeps the dialog open.
    ''' </summary>
    Private Sub btnDone_Click(sender As Object, e As EventArgs) Handles btnDone.Click
        Dim Res As Integer
        Dim DefName As String
        If Changed Then
            DefName = clDefinitions.Text
            Res = modMsgBoxExInpBoxEx.MsgBoxEx("Einstellungen '" & DefName & "' wurden geändert - Änderungen speichern?", {"Speichern", "Verwerfen", "Abbrechen"}, eIcons.vbExclamation, 1, 3, False, txtTitel, "", "Diese Meldung nicht mehr anzeigen")
            If Res = 3 Then Exit Sub
            If Res = 2 Then
                Changed = False
            ElseIf Res = 1 Then
                ' Saves through the same handler as the save button, passing btnSaveDefinition as
                ' the sender.
                DefFunctions_Click(btnSaveDefinition, Nothing)
            End If
        End If
        Hide()
    End Sub

    ''' <summary>
    ''' Draws the marks. When called with e = Nothing, as from cmsSwitchAddIn_ItemClicked, it does
    ''' not hide the form and leaves that to the caller.
    ''' </summary>
    Private Sub dbtnDoIt_Click(sender As Object, e As EventArgs) Handles dbtnDoIt.Click
        Dim bOK As Boolean = True
        Dim bFMExists As Boolean = False, bLMExists As Boolean = False
        On Error Resume Next
        If CheckLicenses() Then Exit Sub

        ' With neither mark selected there is nothing to draw, so it only beeps.
        If Not cbFM.Checked And Not cbLM.Checked Then
            Beep()
            Exit Sub
        End If

        With gobjWord
            .ScreenUpdating = False
            ' Moves the caret to the start of the document and closes a split second pane, so the
            ' header edited next belongs to the first page in a single pane.
            .Selection.HomeKey(Unit:=W.WdUnits.wdStory)
            If Not .ActiveWindow.View.SplitSpecial = W.WdSpecialPane.wdPaneNone Then .ActiveWindow.Panes(2).Close()
            ' The current view type is kept so it can be restored at Klar after switching to print
            ' view to edit the header.
            Dim lngVT As Integer = .ActiveWindow.ActivePane.View.Type
            .ActiveWindow.ActivePane.View.Type = W.WdViewType.wdPrintView
            .ActiveWindow.ActivePane.View.SeekView = W.WdSeekView.wdSeekPrimaryHeader

            ' Turning on a different first page makes the first-page header a separate header, so
            ' the marks appear on page 1 only.
            .ActiveDocument.Sections(1).PageSetup.DifferentFirstPageHeaderFooter = True
            Dim Header As W.HeaderFooter = .ActiveDocument.Sections(1).Headers(W.WdHeaderFooterIndex.wdHeaderFooterFirstPage)

            With Header
                Dim shpCur As W.Shape
                ' Deleting happens after the loop, so the Shapes collection is not changed while
                ' it is being enumerated; existing marks are replaced rather than duplicated.
                For Each shpCur In .Shapes
                    If shpCur.Name = "Falzmarke" Then bFMExists = True
                    If shpCur.Name = "Lochmarke" Then bLMExists = True
                Next

                If bFMExists Then .Shapes("Falzmarke").Delete()
                If bLMExists Then .Shapes("Lochmarke").Delete()
            End With

            Dim xTop As Single, xLeft As Single, xLength As Single, xStrk As Single
            Dim sFM As W.Shape, sLM As W.Shape
            Dim strTmp As String
            ' From here on, any error jumps to Klar so that the view and ScreenUpdating are
            ' restored. Non-numeric text makes CType throw and ends up at Klar, where the error is
            ' logged and shown, and the dialog stays open. The old marks are already deleted at
            ' that point.
            On Error GoTo Klar
            If cbFM.Checked Then
                ' CentimetersToPoints multiplies by about 28.35, e.g. 10.5 cm gives about 297.6
                ' points. A value of exactly 0 in any box fails the check below.
                xTop = gobjWord.CentimetersToPoints(CType(txtFMOben.Text, Single))
                xLeft = gobjWord.CentimetersToPoints(CType(txtFMLinks.Text, Single))
                xLength = gobjWord.CentimetersToPoints(CType(txtFMLen.Text, Single))
                ' Val only reads a dot as decimal separator and stops at the first non-numeric
                ' character, so "0,75 pt" becomes 0.75.
                xStrk = Val(Replace(clFMDicke.Text, ",", "."))
                If xTop = 0 Or xLeft = 0 Or xLength = 0 Then
                    strTmp = IIf(strDec = ",", "Komma ','", "Punkt '.'")
                    MsgBoxEx("Ungültige Werte - Abstände/Längen bitte nur in 'cm' mit " & strTmp & " als Dezimaltrenner eingeben...", Nothing, eIcons.vbExclamation, 0, 0, False, "Ungültige Eingabe:", "", "Diese Meldung nicht mehr anzeigen")
                    txtFMOben.Focus()
                    bOK = False
                    ' Err.Number is still 0 here, so Klar restores the view without showing the
                    ' message a second time.
                    GoTo Klar
                End If

                If cbFMVert.Checked Then
                    ' Both points are relative to the page (set just below). With left 0.5 cm and
                    ' length 1.5 cm, a horizontal line runs from about 14.2 to 56.7 points across.
                    sFM = Header.Shapes.AddLine(xLeft, xTop, xLeft, xTop + xLength)
                Else
                    sFM = Header.Shapes.AddLine(xLeft, xTop, xLeft + xLength, xTop)
                End If
                With sFM
                    .RelativeHorizontalPosition = W.WdRelativeHorizontalPosition.wdRelativeHorizontalPositionPage
                    .RelativeVerticalPosition = W.WdRelativeVerticalPosition.wdRelativeVerticalPositionPage
                    .Name = "Falzmarke"
                    .Line.Weight = xStrk
                    .Line.Transparency = 0
                    ' The index follows the item order of the Art combo; index 6 adds a double
                    ' thin line style, and any other index keeps the line's default dash.
                    Select Case clFMArt.SelectedIndex
                        Case 0 : .Line.DashStyle = Office.MsoLineDashStyle.msoLineSolid
                        Case 1 : .Line.DashStyle = Office.MsoLineDashStyle.msoLineRoundDot
                        Case 2 : .Line.DashStyle = Office.MsoLineDashStyle.msoLineDash
                        Case 3 : .Line.DashStyle = Office.MsoLineDashStyle.msoLineLongDash
                        Case 4 : .Line.DashStyle = Office.MsoLineDashStyle.msoLineDashDot
                        Case 5 : .Line.DashStyle = Office.MsoLineDashStyle.msoLineDashDotDot
                        Case 6 : .Line.DashStyle = Office.MsoLineDashStyle.msoLineSolid : .Line.Style = Office.MsoLineStyle.msoLineThinThin
                    End Select
                    .Shadow.Visible = Office.MsoTriState.msoFalse
                    ' -1 is the COM value for True, so the anchor is locked.
                    .LockAnchor = -1
                End With
            End If

            ' Same steps as the Falzmarke block, using the LM controls and the name Lochmarke.
            If cbLM.Checked Then
                xTop = gobjWord.CentimetersToPoints(CType(txtLMOben.Text, Single))
                xLeft = gobjWord.CentimetersToPoints(CType(txtLMLinks.Text, Single))
                xLength = gobjWord.CentimetersToPoints(CType(txtLMLen.Text, Single))
                xStrk = Val(Replace(clLMDicke.Text, ",", "."))
                If xTop = 0 Or xLeft = 0 Or xLength = 0 Then
                    strTmp = IIf(strDec = ",", "Komma ','", "Punkt '.'")
                    MsgBoxEx("Ungültige Werte - Abstände/Längen bitte nur in 'cm' mit " & strTmp & " als Dezimaltrenner eingeben...", Nothing, eIcons.vbExclamation, 0, 0, False, "Ungültige Eingabe:", "", "Diese Meldung nicht mehr anzeigen")
                    txtLMOben.Focus()
                    bOK = False
                    GoTo Klar
                End If

                If cbLMVert.Checked Then
                    sLM = Header.Shapes.AddLine(xLeft, xTop, xLeft, xTop + xLength)
                Else
                    sLM = Header.Shapes.AddLine(xLeft, xTop, xLeft + xLength, xTop)
                End If
                With sLM
                    .RelativeHorizontalPosition = W.WdRelativeHorizontalPosition.wdRelativeHorizontalPositionPage
                    .RelativeVerticalPosition = W.WdRelativeVerticalPosition.wdRelativeVerticalPositionPage
                    .Name = "Lochmarke"
                    .Line.Weight = xStrk
                    .Line.Transparency = 0
                    Select Case clLMArt.SelectedIndex
                        Case 0 : .Line.DashStyle = Office.MsoLineDashStyle.msoLineSolid
                        Case 1 : .Line.DashStyle = Office.MsoLineDashStyle.msoLineRoundDot
                        Case 2 : .Line.DashStyle = Office.MsoLineDashStyle.msoLineDash
                        Case 3 : .Line.DashStyle = Office.MsoLineDashStyle.msoLineLongDash
                        Case 4 : .Line.DashStyle = Office.MsoLineDashStyle.msoLineDashDot
                        Case 5 : .Line.DashStyle = Office.MsoLineDashStyle.msoLineDashDotDot
                        Case 6 : .Line.DashStyle = Office.MsoLineDashStyle.msoLineSolid : .Line.Style = Office.MsoLineStyle.msoLineThinThin
                    End Select
                    .Shadow.Visible = Office.MsoTriState.msoFalse
                    .LockAnchor = -1
                End With
            End If
            ' Reached only when both blocks ran without error or invalid input.
            PlayWave("SystemAsterisk", SND_ASYNC)
Klar:
            ' Runs for both the error path and normal completion, so ScreenUpdating, the view type
            ' and the main-document view are always restored.
            If Err.Number <> 0 Then
                WriteLOG("! DoIt: " & Err.Description)
                bOK = False
                strTmp = IIf(strDec = ",", "Komma ','", "Punkt '.'")
                MsgBoxEx("Ungültige Werte - Abstände/Längen bitte nur in 'cm' mit " & strTmp & " als Dezimaltrenner eingeben...", Nothing, eIcons.vbExclamation, 0, 0, False, "Ungültige Eingabe:", "", "Diese Meldung nicht mehr anzeigen")
            End If
            .ScreenUpdating = True
            .ActiveWindow.ActivePane.View.Type = lngVT
            .ActiveWindow.ActivePane.View.SeekView = W.WdSeekView.wdSeekMainDocument
        End With
        ' bOK is False after any invalid input or error, which keeps the form open for correction.
        If bOK And Not e Is Nothing Then Hide()
    End Sub

    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click
        On Error Resume Next
        If CheckLicenses() Then Exit Sub

        DelMarks()
        Hide()
    End Sub

    ''' <summary>
    ''' The Tag holds the original item texts joined by "|", built once in btnSwitchAddIn_Click.
    ''' Relabelling from it each time avoids stacking the prefix on already prefixed texts.
    ''' </summary>
    Private Sub cmsSwitchAddIn_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmsSwitchAddIn.Opening
        Dim strAI As String = ""
        Dim i As Integer
        Dim Arr

        On Error Resume Next
        strAI = cmsSwitchAddIn.Tag
        Arr = Split(strAI, "|")

        If cmsParent Is dbtnDoIt Then
            With Me.cmsSwitchAddIn
                ' Stops at Count - 2, so the last item keeps its own text.
                For i = 0 To .Items.Count - 2
                    .Items.Item(i).Text = "...und wechseln zu " & Arr(i)
                Next
            End With
            cmsDoItAndClose.Visible = True
        Else
            With Me.cmsSwitchAddIn
                For i = 0 To .Items.Count - 2
                    .Items.Item(i).Text = Arr(i)
                Next
            End With
            cmsDoItAndClose.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' When opened from dbtnDoIt, it draws the marks first, then sets the form's Tag to "STAI|"
    ''' plus the item's Tag unless the item was cmsDoItAndClose. The form is hidden in every case.
    ''' </summary>
    Private Sub cmsSwitchAddIn_ItemClicked(sender As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles cmsSwitchAddIn.ItemClicked
        On Error Resume Next
        DoEvents()
        cmsSwitchAddIn.Close()
        If cmsParent Is btnSwitchAddIn Then
            Me.Tag = "STAI|" & e.ClickedItem.Tag
        Else
            ' Passing Nothing as e keeps dbtnDoIt_Click from hiding the form itself.
            dbtnDoIt_Click(dbtnDoIt, Nothing)
            If Not e.ClickedItem Is cmsDoItAndClose Then Me.Tag = "STAI|" & e.ClickedItem.Tag
        End If
        Hide()
    End Sub

    ''' <summary>
    ''' Handles both the button click and the drop-down of dbtnDoIt; the sender tells
    ''' cmsSwitchAddIn_Opening which labels to show.
    ''' </summary>
    Private Sub btnSwitchAddIn_Click(sender As Object, e As EventArgs) Handles btnSwitchAddIn.Click, dbtnDoIt.DropDown
        Dim Itm As ToolStripMenuItem
        Dim strAI As String = ""

        On Error Resume Next

        cmsParent = sender
        If cmsSwitchAddIn.Tag = "" Then
            For Each Itm In cmsSwitchAddIn.Items
                strAI = strAI & Itm.Text & "|"
            Next
            ' Removes the trailing "|" left by the loop, e.g. "A|B|" becomes "A|B".
            strAI = Strings.Left(strAI, Len(strAI) - 1)
            cmsSwitchAddIn.Tag = strAI
        End If
    End Sub

    ''' <summary>
    ''' Fills both mark groups with fixed defaults; only the Lochmarke top depends on the page
    ''' height.
    ''' </summary>
    Private Sub btnSetDefaultValues_Click(sender As Object, e As EventArgs) Handles btnSetDefaultValues.Click
        Dim xTop As Single
        Dim xLMOben As Single
        Dim xPageWidth As Single
        Dim xPageHeight As Single
        Dim strTmp As String

        On Error Resume Next
        If obActDoc.Checked Then
            With gobjWord
                xPageWidth = .PointsToCentimeters(.ActiveDocument.PageSetup.PageWidth)
                xPageHeight = .PointsToCentimeters(.ActiveDocument.PageSetup.PageHeight)
            End With
        Else
            strTmp = clPapersize.Text
            ' Extracts the text between the brackets, e.g. "A4 (21.0*29.7)" gives width 21.0 and
            ' height 29.7.
            strTmp = Mid(strTmp, InStr(strTmp, "(") + 1)
            strTmp = Strings.Left(strTmp, InStr(strTmp, ")") - 1)
            xPageWidth = Split(strTmp, "*")(0)
            xPageHeight = Split(strTmp, "*")(1)
        End If

        ' Index 0 or 2 puts the Falzmarke at 10.5 cm and index 1 at 11 cm; any other index leaves
        ' 0, which dbtnDoIt_Click rejects.
        Select Case clUmschlag.SelectedIndex
            Case 0, 2
                xTop = 10.5
            Case 1
                xTop = 11
        End Select

        cbFM.Checked = True : cbFMVert.Checked = False

        txtFMOben.Text = Format(xTop, "0.00")
        ' strDec is used as the decimal separator, so the text matches what the user would type,
        ' e.g. "0,5".
        txtFMLinks.Text = "0" & strDec & "5"
        txtFMLen.Text = "1" & strDec & "5"
        clFMArt.SelectedIndex = 1
        clFMDicke.SelectedIndex = 3

        cbLM.Checked = True : cbLMVert.Checked = False

        ' The Lochmarke sits at half the page height, e.g. 29.7 cm gives 14.85.
        xLMOben = xPageHeight / 2
        txtLMOben.Text = Format(xLMOben, "0.00")
        txtLMLinks.Text = "0" & strDec & "5"
        txtLMLen.Text = "1" & strDec & "5"
        clLMArt.SelectedIndex = 0
        clLMDicke.SelectedIndex = 5
    End Sub
End Class
