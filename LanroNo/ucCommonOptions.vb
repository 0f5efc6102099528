' Provides an options control that loads saved settings into its controls when it loads, and
' writes each later change back with SaveSetting under one application/section pair. The settings
' cover the global Krypton palette, a separate palette for the control's own groups and any
' registered task panes, the gradient style and angle of the parent form's pnlMain panel, the
' text-box highlight colour, the UI language, error logging and tooltips. Startup stays True for
' the whole Load handler, so the change handlers fired while the controls are filled still apply
' their effect but skip saving. Buttons open, copy or delete ErrorLOG.txt in AppDataPath, or list
' the host's COM add-ins.
Imports ComponentFactory.Krypton.Toolkit

Public Class ucCommonOptions

    ''' <summary>
    ''' Raised on every change of the tooltip checkbox, including the one made during Load, with the
    ''' new checked state.
    ''' </summary>
    Public Event ucCO_QuickInfoStateChanged(ByVal blnFlag As Boolean)
    ''' <summary>
    ''' Raised from clTaskPal_SelectedIndexChanged before its Startup check, so listeners also
    ''' receive the palette chosen during Load.
    ''' </summary>
    Public Event ucCO_TaskPalChanged(ByVal pm As ComponentFactory.Krypton.Toolkit.PaletteMode)


#Region "Eigenschaften"
    ''' <summary>
    ''' Header groups supplied by the host; after startup, each of them gets the palette chosen in
    ''' clTaskPal.
    ''' </summary>
    Private m_Taskpanes As KryptonHeaderGroup()
    Property theTaskpanes() As Object
        Get
            Return m_Taskpanes
        End Get
        Set(ByVal Value As Object)
            m_Taskpanes = Value
        End Set
    End Property
#End Region


#Region "Form-Ereignisse"
    ''' <summary>
    ''' Parent form, reached late-bound for its PaletteMode and its pnlMain control; it must be set
    ''' before any of the combo handlers run.
    ''' </summary>
    Private MyForm As Object
    ''' <summary>
    ''' True until the end of the Load handler; handlers check it so that values restored from
    ''' settings are not saved straight back.
    ''' </summary>
    Private Startup As Boolean = True

    Private Sub ucCommonOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        ' Sizes the control so it ends at grpProto's right edge and grpOptics' bottom edge.
        Me.Width = grpProto.Left + grpProto.Width
        Me.Height = grpOptics.Top + grpOptics.Height

        MyForm = Me.ParentForm

        'Aktuelles Aussehen ermitteln
        Dim strComp As String
        Dim iRegSetting As Integer
        ' "-1" is the default returned when nothing has been saved yet, which marks the first run.
        strComp = GetSetting("DranoNia", "WdFLAss", "PaletteMode", "-1")
        If strComp = "-1" Then
            'Erstes Aufrufen nach Setup, also nach Typ von Office schauen
            Select Case GetApplicationVersion()
                Case 10
                    strComp = "0"
                Case 11
                    strComp = "1"
                Case 12
                    'Office 2007: nach Schema schauen
                    iRegSetting = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\12.0\Common", "Theme", "1")
                    strComp = Choose(iRegSetting, "2", "3", "4")
                Case 14
                    'Office 2010: nach Schema schauen
                    iRegSetting = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\14.0\Common", "Theme", "1")
                    strComp = Choose(iRegSetting, "5", "6", "7")
                Case Else
                    strComp = "2"
            End Select
        End If

        ' Setting the index fires clPaletteMode_SelectedIndexChanged, which also reapplies the
        ' task-pane palette and the gradient from their current indexes; the calls below then set
        ' those indexes again from their own settings.
        clPaletteMode.SelectedIndex = CInt(Val(strComp))

        strComp = GetSetting("DranoNia", "WdFLAss", "Gradient", "-1")
        ' With no saved gradient, index 4 is used.
        If strComp = "-1" Then strComp = "4"
        clGradients.SelectedIndex = CInt(Val(strComp))

        strComp = GetSetting("DranoNia", "WdFLAss", "GradientAngle", "-135")  '<-- aktuell nicht im Einsatz

        strComp = GetSetting("DranoNia", "WdFLAss", "TaskpanesPalette", "-1")
        ' With no saved task-pane palette, one is derived from the main palette index through the
        ' table below.
        If strComp = "-1" Then
            Select Case clPaletteMode.SelectedIndex
                Case 0
                    strComp = "5"
                Case 1
                    strComp = "0"
                Case 2
                    strComp = "5"
                Case 3
                    strComp = "2"
                Case 4
                    strComp = "3"
                Case 5
                    strComp = "5"
                Case 6
                    strComp = "2"
                Case 7
                    strComp = "3"
                Case 8
                    strComp = "0"
                Case 9
                    strComp = "0"
            End Select
            ' The table value is shifted by one because clTaskPal index 0 means follow the global
            ' palette. For example, main index 3 gives "2", which becomes clTaskPal index 3
            ' (Office2007Blue).
            clTaskPal.SelectedIndex = CInt(Val(strComp) + 1)

        Else
            If strComp = 0 Then
                clTaskPal.SelectedIndex = CInt(Val(strComp))
            Else
                clTaskPal.SelectedIndex = CInt(Val(strComp))
            End If
        End If

        ' The colour is stored as its ARGB integer in text form; Moccasin is the default when
        ' nothing is saved.
        strComp = GetSetting("DranoNia", "WdFLAss", "SelectTextColor", CStr(Drawing.Color.Moccasin.ToArgb))
        clrbtnTextboxes.SelectedColor = Color.FromArgb(Int(Val(strComp)))
        ' SelectTextColor is the global that clrbtnTextboxes_SelectedColorChanged fills when the
        ' colour is assigned on the line above.
        txtTest.StateActive.Back.Color1 = SelectTextColor

        strComp = GetSetting("DranoNia", "WdFLAss", "CurrLang", "0")
        CurrLang = CByte(Val(strComp))
        ' Any stored value other than lngDeutsch selects English.
        If CurrLang = lngDeutsch Then
            rbGerman.Checked = True
        Else
            rbEnglish.Checked = True
        End If

        strComp = GetSetting("DranoNia", "WdFLAss", "DoProto", "0")
        DoProto = (strComp = "1")
        cbDoProto.Checked = DoProto

        ' The tooltip shows the full log path, while the link label shows only the file name.
        ttForm.SetToolTip(lblLOGPath, AppDataPath() & "ErrorLOG.txt")
        lblLOGPath.Text = "ErrorLOG.txt"

        strComp = GetSetting("DranoNia", "WdFLAss", "ShowQuickInfos", "1")
        DoQuickInfos = (strComp = "1")
        cbShowQuickInfos.Checked = DoQuickInfos
        ' Tooltips are enabled only when the stored flag is "1"; the default is "1".
        ttForm.Active = (strComp = "1")

        Startup = False
    End Sub
#End Region


#Region "Languages"
    Private Sub SwitchLanguage()
        Dim i As Byte

        If rbGerman.Checked Then
            i = lngDeutsch
        Else
            i = lngEnglisch
        End If

        ' Only a real change of language is saved and retitles the form. GetTitleText runs before
        ' Me.Text is built from txtTitel.
        If i <> CurrLang Then
            CurrLang = i
            SaveSetting("DranoNia", "WdFLAss", "CurrLang", CStr(CurrLang))
            GetTitleText()
            Me.Text = " " & txtTitel
        End If
    End Sub


    Private Sub rbEnglish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbEnglish.Click
        ' Skips clicks raised while Load is setting the radio buttons.
        If Startup Then Exit Sub

        SwitchLanguage()
    End Sub


    Private Sub rbGerman_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbGerman.Click
        If Startup Then Exit Sub

        SwitchLanguage()
    End Sub

#End Region


#Region "LOG / Ad-Ins"
    Private Sub lblLOGPath_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblLOGPath.LinkClicked
        ' Reuses the Notepad handler so that clicking the link behaves exactly like the Notepad
        ' button.
        btnLOGNotepad_Click(btnLOGNotepad, Nothing)
    End Sub


    Private Sub btnAddIns_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddIns.Click
        On Error Resume Next

        Dim theApp As Object
        Dim objAddIn As Object
        theApp = gobjApplication

        ' Under Resume Next, a failure in the gobjApplication assignment shows up only here, in
        ' Err.Number.
        If Err.Number <> 0 Then
            Beep()
            MsgBox(GetApplicationName() & IIf(CurrLang = lngDeutsch, " nicht gefunden...", " not running..."), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, txtTitel)

        Else
            Dim strAddIn As String
            strAddIn = GetApplicationName() & "-Add-Ins:" & vbNewLine & vbNewLine
            ' Late-bound walk over the host's COM add-ins, adding one line per add-in with its
            ' description and On/Off state.
            For Each objAddIn In theApp.COMAddIns
                strAddIn = strAddIn & objAddIn.Description & " (" & IIf(objAddIn.Connect, "On", "Off") & ")" & vbNewLine
            Next objAddIn

            ' The list is copied to the clipboard before it is shown, so it is already there when
            ' the message box appears.
            My.Computer.Clipboard.SetText(strAddIn)

            Beep()
            MsgBox(strAddIn & vbNewLine & IIf(CurrLang = lngDeutsch, "Aufstellung wurde in die Zwischenablage kopiert und kann nun in eine Nachricht an den Kundenservice eingefügt werden...", "List was copied to clipboard and may now be inserted into a mail to customer service..."), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, txtTitel)

        End If

        objAddIn = Nothing
        theApp = Nothing

    End Sub


    Private Sub btnLOGExplorer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLOGExplorer.Click
        On Error Resume Next

        ' Takes the focus away from the button before the external program starts.
        SendMessage(btnLOGExplorer.Handle(), WM_KILLFOCUS, False, 0)

        Dim ret As Long
        Dim sLOGPath As String

        sLOGPath = AppDataPath()
        ' The path is quoted so that folders with spaces open correctly.
        ret = Shell("explorer.exe """ & sLOGPath & """", vbNormalFocus)

    End Sub


    Private Sub btnLOGNotepad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLOGNotepad.Click
        On Error Resume Next

        SendMessage(btnLOGNotepad.Handle(), WM_KILLFOCUS, False, 0)

        Dim ret
        Dim sFile As String
        Dim sLOGPath As String

        sLOGPath = AppDataPath()

        sFile = sLOGPath & "ErrorLOG.txt"
        ' Dir returns an empty string when the file does not exist.
        If Dir(sFile) = "" Then
            MsgBox(IIf(CurrLang = lngDeutsch, "LOG-Datei nicht gefunden...", "LOG file not found..."), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, txtTitel)
        Else
            ' The file is opened in Notepad maximized with focus; the return value is not used.
            ret = Shell("notepad.exe """ & sFile & """", vbMaximizedFocus)
        End If

    End Sub


    Private Sub btnLOGClipboard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLOGClipboard.Click
        On Error Resume Next

        SendMessage(btnLOGClipboard.Handle(), WM_KILLFOCUS, False, 0)

        Dim sFile As String
        Dim sChars As String
        Dim sLOGPath As String
        Dim objfile As IO.FileStream
        Dim objReader As IO.StreamReader

        sLOGPath = AppDataPath()
        sFile = sLOGPath & "ErrorLOG.txt"
        If Dir(sFile) = "" Then
            MsgBox(IIf(CurrLang = lngDeutsch, "LOG-Datei nicht gefunden...", "LOG file not found..."), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, txtTitel)
            Exit Sub
        End If

        ' Opened read-only. Closing the reader below also closes this stream.
        objfile = New IO.FileStream(sFile, IO.FileMode.Open, IO.FileAccess.Read)
        objReader = New IO.StreamReader(objfile)

        sChars = objReader.ReadToEnd

        objReader.Close()

        ' Replaces the clipboard content with the whole log text.
        My.Computer.Clipboard.SetText(sChars)

        Beep()
        MsgBox(IIf(CurrLang = lngDeutsch, "Inhalt aus LOG-Datei wurde in Zwischenablage kopiert...", "Contents of LOG file copied to clipboard..."), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, txtTitel)

    End Sub


    Private Sub btnLOGDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLOGDelete.Click
        On Error Resume Next

        Dim sFile As String
        Dim sMsg As String
        Dim sLOGPath As String

        sLOGPath = AppDataPath()
        sFile = sLOGPath & "ErrorLOG.txt"
        If Dir(sFile) = "" Then
            Beep()
            MsgBox(IIf(CurrLang = lngDeutsch, "LOG-Datei nicht gefunden...", "LOG file not found..."), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, txtTitel)
            Exit Sub
        End If

        ' The confirmation shows the full file path above the question.
        sMsg = sFile & vbNewLine & vbNewLine
        sMsg = sMsg & IIf(CurrLang = lngDeutsch, "wirklich löschen?", "really delete?")

        Beep()
        If MsgBox(sMsg, MsgBoxStyle.Question + MsgBoxStyle.YesNo, txtTitel) = vbNo Then
            Exit Sub
        End If

        ' If deletion fails, the user is told and the confirmation sound is not played.
        Err.Clear()
        ' Err.Clear just before Kill means the check below sees only a Kill failure, not an
        ' earlier error that Resume Next skipped.
        Kill(sFile)
        If Err.Number <> 0 Then
            Beep()
            MsgBox(IIf(CurrLang = lngDeutsch, "LOG-Datei konnte nicht gelöscht werden...", "LOG file could not be deleted..."), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, txtTitel)
            Exit Sub
        End If

        ' Plays asynchronously, so the handler returns without waiting for the sound.
        PlayWave("SystemAsterisk", SND_ASYNC)

    End Sub


    Private Sub cbDoProto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbDoProto.CheckedChanged
        If Startup = True Then Exit Sub

        ' Writes "1" or "0", which matches the = "1" test used when loading.
        SaveSetting("DranoNia", "WdFLAss", "DoProto", IIf(cbDoProto.Checked, "1", "0"))
        DoProto = cbDoProto.Checked

    End Sub

#End Region


#Region "Optics"
    ''' <summary>
    ''' Moves the selection by theDirection and wraps around both ends. With 10 items, index 9 + 1
    ''' goes to 0 and index 0 - 1 goes to 9. With an empty list the assignment fails and Resume Next
    ''' skips it.
    ''' </summary>
    Sub SpinCombo(ByVal aCombo As KryptonComboBox, ByVal theDirection As Integer)
        On Error Resume Next

        Dim j As Integer
        j = aCombo.SelectedIndex + theDirection
        If j < 0 Then
            j = aCombo.Items.Count - 1
        ElseIf j > aCombo.Items.Count - 1 Then
            j = 0
        End If
        aCombo.SelectedIndex = j
    End Sub

    Private Sub clPaletteMode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles clPaletteMode.SelectedIndexChanged
        On Error Resume Next

        Dim iPal As Integer = clPaletteMode.SelectedIndex
        Dim pm As ComponentFactory.Krypton.Toolkit.PaletteModeManager
        ' Indexes 0-9 select the global palette; any other index leaves pm at its default.
        Select Case iPal
            Case 0
                pm = ComponentFactory.Krypton.Toolkit.PaletteModeManager.ProfessionalSystem
            Case 1
                pm = ComponentFactory.Krypton.Toolkit.PaletteModeManager.ProfessionalOffice2003
            Case 2
                pm = ComponentFactory.Krypton.Toolkit.PaletteModeManager.Office2007Blue
            Case 3
                pm = ComponentFactory.Krypton.Toolkit.PaletteModeManager.Office2007Silver
            Case 4
                pm = ComponentFactory.Krypton.Toolkit.PaletteModeManager.Office2007Black
            Case 5
                pm = ComponentFactory.Krypton.Toolkit.PaletteModeManager.Office2010Blue
            Case 6
                pm = ComponentFactory.Krypton.Toolkit.PaletteModeManager.Office2010Silver
            Case 7
                pm = ComponentFactory.Krypton.Toolkit.PaletteModeManager.Office2010Black
            Case 8
                pm = ComponentFactory.Krypton.Toolkit.PaletteModeManager.SparkleBlue
            Case 9
                pm = ComponentFactory.Krypton.Toolkit.PaletteModeManager.SparkleOrange
        End Select
        KryptonManager.GlobalPaletteMode = pm

        ' The three groups first take the form's palette, then clTaskPal's handler below sets
        ' their final palette.
        Me.grpLanguage.PaletteMode = MyForm.PaletteMode
        Me.grpProto.PaletteMode = MyForm.PaletteMode
        Me.grpOptics.PaletteMode = MyForm.PaletteMode

        ' Called directly because task-pane index 0 follows the global palette and the gradient
        ' panel must repaint with the new palette.
        clTaskPal_SelectedIndexChanged(clTaskPal, Nothing)
        clGradients_SelectedIndexChanged(clGradients, Nothing)

        ' On startup the palette is applied but not saved.
        If Startup = True Then Exit Sub

        SaveSetting("DranoNia", "WdFLAss", "PaletteMode", CStr(iPal))
    End Sub

    Private Sub btnPrevPal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevPal.Click
        SpinCombo(clPaletteMode, -1)
    End Sub

    Private Sub btnNextPal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNextPal.Click
        SpinCombo(clPaletteMode, 1)
    End Sub


    Private Sub clTaskPal_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles clTaskPal.SelectedIndexChanged
        On Error Resume Next

        Dim pl As ComponentFactory.Krypton.Toolkit.PaletteMode
        ' Index 0 copies the current global palette; indexes 1-10 choose a fixed mode.
        Select Case clTaskPal.SelectedIndex
            Case 0
                pl = KryptonManager.GlobalPaletteMode
            Case 1
                pl = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
            Case 2
                pl = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalOffice2003
            Case 3
                pl = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
            Case 4
                pl = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Silver
            Case 5
                pl = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Black
            Case 6
                pl = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Blue
            Case 7
                pl = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Silver
            Case 8
                pl = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Black
            Case 9
                pl = ComponentFactory.Krypton.Toolkit.PaletteMode.SparkleBlue
            Case 10
                pl = ComponentFactory.Krypton.Toolkit.PaletteMode.SparkleOrange
        End Select

        Me.grpLanguage.PaletteMode = pl
        Me.grpProto.PaletteMode = pl
        Me.grpOptics.PaletteMode = pl
        ' Repaints at once so the new group palette shows without waiting for the next paint.
        Me.Refresh()

        RaiseEvent ucCO_TaskPalChanged(pl)

        If Startup = True Then Exit Sub

        ' Task panes are updated only after startup; during Load only this control's groups and
        ' the event listeners get the palette.
        If Not theTaskpanes Is Nothing Then
            'Alle in der Liste angemeldeten Taskpanes aktualisieren
            Dim oTask As KryptonHeaderGroup
            For Each oTask In theTaskpanes
                oTask.PaletteMode = pl
            Next oTask
        End If

        ' Saves the clTaskPal index, which is read back as-is on the next Load.
        SaveSetting("DranoNia", "WdFLAss", "TaskpanesPalette", CStr(clTaskPal.SelectedIndex))
    End Sub

    Private Sub btnPrevTaskPal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevTaskPal.Click
        SpinCombo(clTaskPal, -1)
    End Sub

    Private Sub btnNextTaskPal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNextTaskPal.Click
        SpinCombo(clTaskPal, 1)
    End Sub


    Private Sub clGradients_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles clGradients.SelectedIndexChanged
        On Error Resume Next

        ' pnlMain is found by name on the parent form, so the gradient only works on a form that
        ' has a control with that name.
        Dim oPanel As Object = MyForm.Controls("pnlMain")
        Select Case clGradients.SelectedIndex
            Case 0
                oPanel.StateNormal.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.Inherit
            Case 1
                oPanel.StateNormal.ColorStyle = CType(13, ComponentFactory.Krypton.Toolkit.PaletteColorStyle)
            Case 2
                oPanel.StateNormal.ColorStyle = CType(15, ComponentFactory.Krypton.Toolkit.PaletteColorStyle)
            Case 3
                oPanel.StateNormal.ColorStyle = CType(17, ComponentFactory.Krypton.Toolkit.PaletteColorStyle)
            Case 4
                oPanel.StateNormal.ColorStyle = CType(26, ComponentFactory.Krypton.Toolkit.PaletteColorStyle)
            Case 5
                oPanel.StateNormal.ColorStyle = CType(20, ComponentFactory.Krypton.Toolkit.PaletteColorStyle)
        End Select

        ' The button shows the panel's current angle; this handler never changes the angle.
        btnCurrAngle.Text = oPanel.StateNormal.ColorAngle
        oPanel.Refresh()

        If Startup = True Then Exit Sub

        SaveSetting("DranoNia", "WdFLAss", "Gradient", CStr(clGradients.SelectedIndex))
        ' The angle is saved together with the style, so both are kept in step.
        SaveSetting("DranoNia", "WdFLAss", "GradientAngle", CStr(oPanel.StateNormal.ColorAngle))
        oPanel = Nothing
    End Sub

    Private Sub btnPrevGradient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevGradient.Click
        On Error Resume Next

        Dim oPanel As Object = MyForm.Controls("pnlMain")
        Dim j As Integer
        ' Each click turns the angle by 45 degrees back. A result below -360 wraps to 360, so -360
        ' gives -405 and then 360.
        j = oPanel.StateNormal.ColorAngle - 45
        If j < -360 Then j = 360
        oPanel.StateNormal.ColorAngle = j

        oPanel.Refresh()
        btnCurrAngle.Text = oPanel.StateNormal.ColorAngle


        ' Saved without a Startup check, since this runs only on a user click.
        SaveSetting("DranoNia", "WdFLAss", "GradientAngle", CStr(oPanel.StateNormal.ColorAngle))
        oPanel = Nothing
    End Sub

    Private Sub btnNextGradient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNextGradient.Click
        On Error Resume Next

        Dim oPanel As Object = MyForm.Controls("pnlMain")
        Dim j As Integer
        j = oPanel.StateNormal.ColorAngle + 45
        ' Each click turns the angle by 45 degrees forward. A result above 360 wraps to -360, so
        ' 360 gives 405 and then -360.
        If j > 360 Then j = -360
        oPanel.StateNormal.ColorAngle = j

        oPanel.Refresh()
        btnCurrAngle.Text = oPanel.StateNormal.ColorAngle

        SaveSetting("DranoNia", "WdFLAss", "GradientAngle", CStr(oPanel.StateNormal.ColorAngle))
        oPanel = Nothing
    End Sub


    Private Sub clrbtnTextboxes_SelectedColorChanged(ByVal sender As System.Object, ByVal e As ComponentFactory.Krypton.Toolkit.ColorEventArgs) Handles clrbtnTextboxes.SelectedColorChanged
        On Error Resume Next

        ' Updates the shared highlight colour and previews it on txtTest; the focus call shows the
        ' field in its active state.
        SelectTextColor = e.Color
        txtTest.StateActive.Back.Color1 = SelectTextColor
        txtTest.Focus()

        If Startup = True Then Exit Sub

        ' Stored as the ARGB integer, the form that Load turns back into a Color.
        SaveSetting("DranoNia", "WdFLAss", "SelectTextColor", CStr(e.Color.ToArgb))
    End Sub


    Private Sub cbShowQuickInfos_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbShowQuickInfos.CheckedChanged
        On Error Resume Next

        ' The global flag and the tooltip component both follow the checkbox, and the event is
        ' raised even during Load.
        DoQuickInfos = cbShowQuickInfos.Checked
        ttForm.Active = cbShowQuickInfos.Checked

        RaiseEvent ucCO_QuickInfoStateChanged(cbShowQuickInfos.Checked)

        If Startup = True Then Exit Sub

        ' Writes "1" or "0" to match the = "1" test that Load uses for ShowQuickInfos.
        SaveSetting("DranoNia", "WdFLAss", "ShowQuickInfos", IIf(cbShowQuickInfos.Checked, "1", "0"))
    End Sub
#End Region

End Class
