' Sets up and runs a Word add-in dialog with two groups of mark settings, FM and LM, each with a
' style, a thickness, three measurements and a vertical option. On load it fills the printer,
' style and thickness lists, restores the last-used values from the registry, and builds a list of
' named definitions held in arrFLDefs, which is 1-based with cntFLDefs entries. Choosing a
' definition copies its fields into the controls. The new, copy, rename, save and delete handlers
' write changes back into the array and call SaveData. The shared flag Startup blocks persistence
' while code sets controls, and Changed marks edits that have not been saved.
#Region "Imports"
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports ExtCtl = ObroVik.MSO
Imports ComponentFactory.Krypton.Toolkit
Imports ComponentFactory.Krypton.Navigator
Imports System.Runtime.InteropServices.Marshal

#End Region

Partial Public Class frmFLAss
    Inherits KryptonForm

#Region "Formevents"

    ''' <summary>
    ''' Builds the form and restores its state. Startup stays True for the whole load, so the
    ''' CheckedChanged and SelectedIndexChanged handlers fired by setting controls here skip their
    ''' SaveSetting calls. On Error Resume Next means a failing step is skipped and the load goes
    ''' on.
    ''' </summary>
    Private Sub frmFLAss_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        Startup = True
        Dim j As Integer, strTeil1 As String
        Dim lstItem As KryptonListItem
        Dim sngWert As Single
        ' Stretches the tab control across the panel, keeping equal left and right gaps, and down
        ' to just above the logo.
        regMain.Width = pnlMain.Width - (regMain.Left * 2)
        regMain.Height = (picLogo.Top - regMain.Top) - regMain.Margin.Top * 2

        SetFormOptics(Me, KryptonManager, pnlMain, Nothing)
        ' The caption is the title text before its last space, with each "&" doubled. The word
        ' after the last space goes to TextExtra. For example, "Ab Cd 2" gives the caption "Ab Cd"
        ' and TextExtra "2".
        Me.Text = Replace(Strings.Left(txtTitel, InStrRev(txtTitel, " ") - 1), "&", "&&")
        TextExtra = Mid(txtTitel, InStrRev(txtTitel, " ") + 1)

        If pgMain.Visible Then
            Dim txtbxe As KryptonTextBox(), cmba As KryptonComboBox()
            txtbxe = New KryptonTextBox() {txtFMOben, txtFMLinks, txtFMLen, txtLMOben, txtLMLinks, txtLMLen}
            cmba = New KryptonComboBox() {clFMArt, clFMDicke, clLMArt, clLMDicke}
            ' Hooks the inner TextBox and ComboBox of each Krypton control, so mouse-up, enter and
            ' leave on the measurement and list fields reach shared handlers.
            For Each txbe As KryptonTextBox In txtbxe
                AddHandler txbe.TextBox.MouseUp, AddressOf TextboxMouseHandler
                AddHandler txbe.TextBox.Enter, AddressOf TextboxEnterHandler
                AddHandler txbe.TextBox.Leave, AddressOf TextboxLeaveHandler
            Next
            For Each cmbe As KryptonComboBox In cmba
                AddHandler cmbe.ComboBox.MouseUp, AddressOf ComboboxMouseHandler
                AddHandler cmbe.ComboBox.Enter, AddressOf ComboboxEnterHandler
                AddHandler cmbe.ComboBox.Leave, AddressOf ComboboxLeaveHandler
            Next

            lblHint.Text = "Damit Falz und Lochmarken nicht auf allen Seiten Ihrer Dokumente erscheinen, aktiviert das Add-In automatisch " & _
                                 "die Option ERSTE SEITE ANDERS für die Kopf- und Fußzeilen (siehe DATEI-SEITE EINRICHTEN, Registerkarte " & _
                                 "'Seitenlayout')! Dadurch wird erreicht, dass die Marken nur auf der ersten Seite erscheinen. Dies kann " & _
                                 "allerdings dazu führen, dass Ihre vorhandene Kopfzeile – Text und/oder Grafik – vermeintlich gelöscht " & _
                                 "wird. Durch die Änderung der Option ERSTE SEITE ANDERS ist jetzt aber nur die Kopfzeile der ersten Seite " & _
                                 "undefiniert. Ab der zweiten Seite sind Ihre Kopfzeilen wie gewohnt vorhanden." & vbNewLine & vbNewLine & _
                                 "Um die Kopfzeile der ersten Seite zu definieren, kopieren Sie einfach die Inhalte der Kopfzeile von der " & _
                                 "zweiten bzw. dritten Seite in die Kopfzeile der ersten Seite. Verfügt Ihr Dokument nicht über eine zweite/" & _
                                 "dritte Seite, setzen Sie den Cursor ans Ende der ersten Seite und drücken die Tastenkombination Strg+Return, " & _
                                 "um einen oder zwei Seitenwechsel einzufügen. Nun können Sie die Inhalte der Kopfzeile von der zweiten/dritten " & _
                                 "Seite kopieren, auf der ersten Seite einfügen und den bzw. die Seitenwechseln anschließend wieder löschen."
            regMain.SelectedPage = pgMain

            Dim objPrinterSettings As New System.Drawing.Printing.PrinterSettings

            'Drucker einsetzen: 
            For Each cPrinter As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                clPrinters.Items.Add(cPrinter)
            Next
            ' Starts with the system default printer, then overrides it with Word's active printer
            ' in the next step.
            clPrinters.Text = objPrinterSettings.PrinterName

            Dim strPrinter As String
            strPrinter = gobjWord.ActivePrinter
            ' Word can report the printer as "name on port". Cutting at " on " leaves only the
            ' name, so "Laser on Ne01:" becomes "Laser", which can match an entry in the list.
            If strPrinter.Contains(" on ") Then strPrinter = Strings.Left(strPrinter, InStr(strPrinter, " on ") - 1)
            clPrinters.Text = strPrinter


            With clFMArt
                ' Adds seven style entries whose images come from ilIcons keys "Art1" to "Art7".
                ' The LM list is then filled from the FM list, so both lists share the same order
                ' and indices.
                For j = 1 To 7
                    lstItem = New KryptonListItem(" Art " & j)
                    lstItem.Image = ilIcons.Images("Art" & j)
                    .Items.Add(lstItem)
                Next
            End With
            CloneComboBox(clFMArt, clLMArt)
            strTeil1 = GetSetting("DranoNia", "WdFLAss", "FMArt", "0")
            ' The stored setting is a list index, converted with Val. The defaults differ, so FM
            ' starts at style 0 and LM at style 1.
            clFMArt.SelectedIndex = Val(strTeil1)
            strTeil1 = GetSetting("DranoNia", "WdFLAss", "LMArt", "1")
            clLMArt.SelectedIndex = Val(strTeil1)

            With clFMDicke
                ' Each ilIcons key that starts with "Dicke" becomes a thickness entry. The key's
                ' last three characters are shown with the local decimal separator after the first
                ' digit. For example, a key ending in "025", with strDec ",", shows " 0,25".
                For Each strTeil1 In ilIcons.Images.Keys
                    If strTeil1.StartsWith("Dicke") Then
                        lstItem = New KryptonListItem("")
                        lstItem.Image = ilIcons.Images(strTeil1)
                        strTeil1 = Strings.Right(strTeil1, 3)
                        strTeil1 = " " & Strings.Left(strTeil1, 1) & strDec & Strings.Right(strTeil1, 2)
                        lstItem.ShortText = strTeil1
                        .Items.Add(lstItem)
                    End If
                Next
            End With
            CloneComboBox(clFMDicke, clLMDicke)
            strTeil1 = GetSetting("DranoNia", "WdFLAss", "FMDicke", "3")
            clFMDicke.SelectedIndex = Val(strTeil1)
            strTeil1 = GetSetting("DranoNia", "WdFLAss", "LMDicke", "5")
            clLMDicke.SelectedIndex = Val(strTeil1)

            ' Calls the handler directly so the controls that depend on the document option start
            ' out in a consistent state.
            obActDoc_CheckedChanged(obActDoc, Nothing)

            strTeil1 = GetSetting("DranoNia", "WdFLAss", "DoFM", "1")
            cbFM.Checked = (strTeil1 = "1")
            ' Applies the restored FM check state to the rest of its group. While Startup is True,
            ' this only enables or disables controls and writes nothing back.
            cbFM_CheckedChanged(cbFM, Nothing)

            strTeil1 = GetSetting("DranoNia", "WdFLAss", "FMVert", "0")
            cbFMVert.Checked = (strTeil1 = "1")

            sngWert = 10.5
            ' The default string is built with strDec, so CSng can parse it in the current locale.
            ' sngWert keeps the numeric default only when the stored value is an empty string.
            strTeil1 = GetSetting("DranoNia", "WdFLAss", "FMOben", "10" & strDec & "5")
            If strTeil1 <> "" Then sngWert = CSng(strTeil1)
            txtFMOben.Text = sngWert

            sngWert = 0.5
            strTeil1 = GetSetting("DranoNia", "WdFLAss", "FMLinks", "0" & strDec & "5")
            If strTeil1 <> "" Then sngWert = CSng(strTeil1)
            txtFMLinks.Text = sngWert

            sngWert = 1.5
            strTeil1 = GetSetting("DranoNia", "WdFLAss", "FMLen", "1" & strDec & "5")
            If strTeil1 <> "" Then sngWert = CSng(strTeil1)
            txtFMLen.Text = sngWert

            strTeil1 = GetSetting("DranoNia", "WdFLAss", "DoLM", "1")
            cbLM.Checked = (strTeil1 = "1")
            ' The handler is called with cbLM as the sender, so it updates the LM group rather
            ' than the FM group.
            cbFM_CheckedChanged(cbLM, Nothing)

            strTeil1 = GetSetting("DranoNia", "WdFLAss", "LMVert", "0")
            cbLMVert.Checked = (strTeil1 = "1")

            sngWert = 14.85
            strTeil1 = GetSetting("DranoNia", "WdFLAss", "LMOben", "14" & strDec & "85")
            If strTeil1 <> "" Then sngWert = CSng(strTeil1)
            txtLMOben.Text = sngWert

            sngWert = 0.5
            strTeil1 = GetSetting("DranoNia", "WdFLAss", "LMLinks", "0" & strDec & "5")
            If strTeil1 <> "" Then sngWert = CSng(strTeil1)
            txtLMLinks.Text = sngWert

            sngWert = 1.5
            strTeil1 = GetSetting("DranoNia", "WdFLAss", "LMLen", "1" & strDec & "5")
            If strTeil1 <> "" Then sngWert = CSng(strTeil1)
            txtLMLen.Text = sngWert

            ' The definition list is built from what is in arrFLDefs and cntFLDefs after LoadData
            ' runs. The entry last selected, stored as LastDef, is selected again if it still
            ' exists.
            LoadData()
            strTeil1 = GetSetting("DranoNia", "WdFLAss", "LastDef", "")
            FillDefList(strTeil1)
        End If

        ' The misc group is enabled only when GetApplicationVersion returns a value above 11.
        grpMisc.Enabled = (GetApplicationVersion() > 11)

        strTeil1 = GetSetting("DranoNia", "WdFLAss", "ShowInInsTab", "1")
        cbShowInInsTab.Checked = (strTeil1 = "1")


        Startup = False

    End Sub 'frmFLAss_Load

    ''' <summary>
    ''' Changes the buttons to suit the selected tab. Action buttons show only on the main tab, the
    ''' switch button is hidden on the options tab, and Done reads "Abbrechen" on the main tab and
    ''' "Schließen" elsewhere.
    ''' </summary>
    Private Sub regMain_SelectedPageChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles regMain.SelectedPageChanged
        On Error Resume Next
        btnSwitchAddIn.Visible = regMain.SelectedPage IsNot pgOptions
        btnRemove.Visible = (regMain.SelectedPage Is pgMain)
        dbtnDoIt.Visible = (regMain.SelectedPage Is pgMain)
        btnDone.Text = IIf(regMain.SelectedPage Is pgMain, "Abbrechen", "Schließen")
    End Sub

    ''' <summary>
    ''' Rebuilds the definition list from arrFLDefs(1..cntFLDefs). List index i-1 maps to array slot
    ''' i. The entry whose trimmed name equals strEntry is selected; otherwise the first entry is
    ''' selected. Nothing is selected when the list is empty. Changing the selection runs
    ''' clDefinitions_SelectedIndexChanged, which loads that entry into the controls.
    ''' </summary>
    Sub FillDefList(ByVal strEntry As String)
        On Error Resume Next
        Dim i As Integer, intSelection As Integer = -1
        Dim lstItem As KryptonListItem
        Dim strTeil As String
        With clDefinitions
            .Items.Clear()
            For i = 1 To cntFLDefs
                strTeil = Trim(arrFLDefs(i).strDefDescr & "")
                ' A name that starts with a NUL character is shown as "???", so that such an entry
                ' still appears in the list as readable text.
                If strTeil <> "" Then If Asc(strTeil) = 0 Then strTeil = "???"
                lstItem = New KryptonListItem(strTeil)
                .Items.Add(lstItem)
                If strTeil = strEntry Then intSelection = i - 1
            Next
            If intSelection = -1 Then intSelection = 0
            If .Items.Count > 0 Then .SelectedIndex = intSelection
        End With
    End Sub 'FillDefList

    ''' <summary>
    ''' Before the list opens with unsaved edits, asks whether to save. Result 1 saves through the
    ''' save-button path, and result 2 clears Changed. Any other result leaves Changed set, so the
    ''' question comes back the next time the list opens.
    ''' </summary>
    Private Sub clDefinitions_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles clDefinitions.DropDown
        On Error Resume Next
        If Not Changed Then Exit Sub
        Dim Res As Integer, strDef As String
        strDef = clDefinitions.Text

        Res = MsgBoxEx("Einstellungen '" & strDef & "' wurden geändert - Änderungen speichern?", {"Speichern", "Verwerfen", "Abbrechen"}, _
             eIcons.vbExclamation, 1, 3, False, txtTitel, "", "Diese Meldung nicht mehr anzeigen")
        Select Case Res
            Case 2
                Changed = False
            Case 1
                DefFunctions_Click(btnSaveDefinition, Nothing)
        End Select
    End Sub

    Private Sub clDefinitions_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles clDefinitions.SelectedIndexChanged
        On Error Resume Next
        ' Lets pending window messages finish before the selected text is read and the controls
        ' are overwritten.
        DoEvents()
        If clDefinitions.Items.Count = 0 Then Exit Sub
        Dim intArrPointer As Integer, strDef As String
        strDef = clDefinitions.Text
        ' Remembers the chosen name as LastDef only for user selections, not during load.
        If Not Startup Then SaveSetting("DranoNia", "WdFLAss", "LastDef", strDef)
        ' Turns the 0-based list index into the 1-based array slot. For example, the third entry,
        ' SelectedIndex 2, reads arrFLDefs(3).
        intArrPointer = clDefinitions.SelectedIndex + 1
        ' Startup is raised while fields are written, so the CheckedChanged handlers do not save
        ' DoFM or DoLM as global settings.
        Startup = True
        With arrFLDefs(intArrPointer)
            cbFM.Checked = .DoFM
            cbFMVert.Checked = .FMVert
            ' Measurements are shown with two decimals in the current locale's format, for example
            ' 10.5 becomes "10,50" when the separator is a comma.
            txtFMOben.Text = Format(.FMOben, "0.00")
            txtFMLinks.Text = Format(.FMLinks, "0.00")
            txtFMLen.Text = Format(.FMLen, "0.00")
            clFMArt.SelectedIndex = .FMArt
            clFMDicke.SelectedIndex = .FMDicke

            cbLM.Checked = .DoLM
            cbLMVert.Checked = .LMVert
            txtLMOben.Text = Format(.LMOben, "0.00")
            txtLMLinks.Text = Format(.LMLinks, "0.00")
            txtLMLen.Text = Format(.LMLen, "0.00")
            clLMArt.SelectedIndex = .LMArt
            clLMDicke.SelectedIndex = .LMDicke
        End With
        Startup = False

        CurrArrIdx = intArrPointer
        ' The controls now match the stored entry, so there is nothing left to save.
        Changed = False
    End Sub 'clDefinitions_SelectedIndexChanged

    ''' <summary>
    ''' Compares the trimmed names case-insensitively. On a match, it selects that entry, which
    ''' loads it into the controls, shows a warning and returns True. It returns False only after
    ''' checking every entry without a match.
    ''' </summary>
    Function DefExists(ByVal strDefName As String) As Boolean
        On Error Resume Next
        DefExists = True
        Dim i As Integer
        For i = 1 To cntFLDefs
            If strDefName.ToLower = Trim(arrFLDefs(i).strDefDescr).ToLower Then
                clDefinitions.SelectedIndex = i - 1
                MsgBoxEx("Definition '" & strDefName & "' bereits vorhanden!", Nothing, eIcons.vbExclamation, 0, 0, False, txtTitel, "", "Diese Meldung nicht mehr anzeigen")
                Exit Function
            End If
        Next
        DefExists = False
    End Function 'DefExists

    Private Sub cmsAddNewDef_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmsAddNewDef.Opening
        On Error Resume Next
        Dim strDef As String
        strDef = clDefinitions.Text
        With cmsAddNewDef
            ' The second menu item shows the name of the definition that will be copied.
            .Items(1).Text = "Kopie von '" & strDef & "'"
        End With
    End Sub 'cmsAddNewDef_Opening

    Private Sub cmsAddNewDef_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles cmsAddNewDef.ItemClicked
        On Error Resume Next
        ' When GratisVers is set, both ways of adding stop once the list holds 5 entries.
        If GratisVers And clDefinitions.Items.Count >= 5 Then
            InfoProVersion("Diese Version unterstützt maximal 5 Definitionen...", True)
            Exit Sub
        End If
        Dim intArrPointer As Integer, Res As Integer, strDefName As String
        If e.ClickedItem Is cmsAddNewDefEmpty Then
            strDefName = InpBoxEx("Bitte den Namen für die neue Definition eingeben:", txtTitel, "<Neue Definition>", eIcons.vbQuestion, "Anlegen", "", False, "", False)
            ' The default prompt text "<Neue Definition>" starts with "<", so accepting it
            ' unchanged adds nothing, just as an empty name does.
            If strDefName = "" Or strDefName.StartsWith("<") Then
                Exit Sub
            Else
                If DefExists(strDefName) Then Exit Sub
            End If
            cntFLDefs += 1
            ' Grows the array by one slot and keeps the existing entries. The new last slot
            ' receives only the name, and SaveData is not called, so Changed is set to True to
            ' trigger a save prompt later.
            ReDim Preserve arrFLDefs(cntFLDefs)
            intArrPointer = cntFLDefs
            arrFLDefs(intArrPointer).strDefDescr = strDefName
            FillDefList(strDefName)
            Changed = True
        ElseIf e.ClickedItem Is cmsAddNewDefCopy Then
            strDefName = clDefinitions.Text
            intArrPointer = clDefinitions.SelectedIndex + 1
            ' Offers to save pending edits first, so the copy can include them. Choosing result 3
            ' cancels the copy.
            If Changed Then
                Res = MsgBoxEx("Einstellungen '" & strDefName & "' wurden geändert - Änderungen speichern?", _
                     {"Speichern", "Verwerfen", "Abbrechen"}, eIcons.vbExclamation, 1, 3, False, txtTitel, "", "Diese Meldung nicht mehr anzeigen")
                If Res = 3 Then
                    Exit Sub
                Else
                    If Res = 2 Then
                        Changed = False
                    Else
                        If Res = 1 Then DefFunctions_Click(btnSaveDefinition, Nothing)
                    End If
                End If
            End If
            strDefName = InpBoxEx("Bitte den Namen eingeben, unter dem die Definition '" & strDefName & "' gespeichert werden soll:", txtTitel, _
                        "Kopie von " & strDefName, eIcons.vbQuestion, "Anlegen", "", False, "", False)
            If strDefName = "" Then Exit Sub
            If DefExists(strDefName) Then Exit Sub

            cntFLDefs += 1
            ReDim Preserve arrFLDefs(cntFLDefs)
            ' The new last slot takes the source entry's settings, then its own name, and is saved
            ' at once. That is why Changed is cleared afterwards.
            arrFLDefs(cntFLDefs) = arrFLDefs(intArrPointer)
            arrFLDefs(cntFLDefs).strDefDescr = strDefName
            SaveData()

            FillDefList(strDefName)
            Changed = False
        End If
    End Sub 'cmsAddNewDef_ItemClicked

    ''' <summary>
    ''' Shared handler for four buttons, told apart by the sender. It does nothing when
    ''' CheckLicenses returns True. The selected list index plus 1 gives the array slot that is
    ''' acted on.
    ''' </summary>
    Private Sub DefFunctions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddDefinition.Click, btnRenDefinition.Click, btnSaveDefinition.Click, btnDelDefinition.Click
        On Error Resume Next
        If CheckLicenses() Then Exit Sub

        Dim strDefName As String, intArrPointer As Integer, i As Integer, Res As Integer

        strDefName = clDefinitions.Text
        intArrPointer = clDefinitions.SelectedIndex + 1
        If sender Is btnRenDefinition Then
            strDefName = InpBoxEx("Bitte den neuen Namen für Definition '" & strDefName & "' eingeben:", txtTitel, strDefName, _
                        eIcons.vbQuestion, "Umbenennen", "", False, "", False)
            If strDefName = "" Then Exit Sub
            If DefExists(strDefName) Then Exit Sub

            arrFLDefs(intArrPointer).strDefDescr = strDefName
            SaveData()

            FillDefList(strDefName)
            Changed = False
        ElseIf sender Is btnSaveDefinition Then
            With arrFLDefs(intArrPointer)
                .DoFM = cbFM.Checked
                .FMVert = cbFMVert.Checked
                ' Val accepts only "." as the decimal point, so the local separator is replaced
                ' first. For example, "10,50" becomes "10.50", which gives 10.5.
                .FMOben = Val(Replace(txtFMOben.Text, strDec, "."))
                .FMLinks = Val(Replace(txtFMLinks.Text, strDec, "."))
                .FMLen = Val(Replace(txtFMLen.Text, strDec, "."))
                ' The style and thickness are stored as list indices, matching how
                ' clDefinitions_SelectedIndexChanged restores them.
                .FMArt = clFMArt.SelectedIndex
                .FMDicke = clFMDicke.SelectedIndex

                .DoLM = cbLM.Checked
                .LMVert = cbLMVert.Checked
                .LMOben = Val(Replace(txtLMOben.Text, strDec, "."))
                .LMLinks = Val(Replace(txtLMLinks.Text, strDec, "."))
                .LMLen = Val(Replace(txtLMLen.Text, strDec, "."))
                .LMArt = clLMArt.SelectedIndex
                .LMDicke = clLMDicke.SelectedIndex
                SaveData()
                PlayWave("SystemAsterisk", SND_ASYNC)
                Changed = False
            End With
        ElseIf sender Is btnDelDefinition Then
            Res = MsgBoxEx("Definition '" & strDefName & "' wirklich löschen?", {"Löschen", "Abbrechen"}, _
                 eIcons.vbExclamation, 1, 2, False, txtTitel, "", "Diese Meldung nicht mehr anzeigen")
            If Res <> 1 Then Exit Sub

            ' Removes the entry by moving each later entry down one slot and then shrinking the
            ' array. For example, with 4 entries, deleting slot 2 moves slot 3 to 2 and slot 4 to
            ' 3, leaving a count of 3.
            For i = intArrPointer To cntFLDefs - 1
                arrFLDefs(i) = arrFLDefs(i + 1)
            Next
            cntFLDefs -= 1
            ReDim Preserve arrFLDefs(cntFLDefs)
            SaveData()
            ' An empty name matches no entry, so after a delete the first remaining definition is
            ' selected.
            FillDefList("")
            Changed = False
        End If

    End Sub

    ''' <summary>
    ''' Shared by both checkboxes. It enables or disables every other control in the sender's group
    ''' panel to match the check state, then stores both check states as DoFM and DoLM, unless
    ''' Startup is set.
    ''' </summary>
    Private Sub cbFM_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbFM.CheckedChanged, cbLM.CheckedChanged
        On Error Resume Next
        Dim ctl As Control
        If sender Is cbFM Then
            For Each ctl In grpFalzmarke.Panel.Controls
                If ctl IsNot sender Then
                    ctl.Enabled = sender.Checked
                End If
            Next
        Else
            For Each ctl In grpLochmarke.Panel.Controls
                If ctl IsNot sender Then
                    ctl.Enabled = sender.Checked
                End If
            Next
        End If
        If Startup Then Exit Sub
        SaveSetting("DranoNia", "WdFLAss", "DoFM", IIf(cbFM.Checked, "1", "0"))
        SaveSetting("DranoNia", "WdFLAss", "DoLM", IIf(cbLM.Checked, "1", "0"))
    End Sub 'cbFM_CheckedChanged

#End Region

End Class
