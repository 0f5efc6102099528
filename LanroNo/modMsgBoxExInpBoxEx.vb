' Two modal dialog helpers built on the frmInpBoxEx and frmMsgBoxEx forms: an input box that
' returns text and a message box with caller-defined buttons that returns a button number. Each
' helper fills in the form's controls, lays them out top to bottom from the prompt label's height,
' plays a sound, shows the form modally, reads the result from the form's Tag and then disposes
' the form. MsgBoxJN and MsgBoxError are shortcuts over MsgBoxEx. TestIPE and TestMBE call both
' dialogs with sample arguments.
Option Explicit On

Module modMsgBoxExInpBoxEx

  Public Enum eIcons
    vbQuestion = 0
    vbInfo = 1
    vbExclamation = 2
    vbStop = 3
    vbPCSec = 4
    vbLocker = 5
  End Enum

  ''' <summary>
  ''' Returns whatever string the form leaves in its Tag after closing. TestIPE treats an empty
  ''' result as nothing entered or cancelled. With On Error Resume Next, a failing step is skipped
  ''' rather than raised, so the caller may get an empty result.
  ''' </summary>
  Public Function InpBoxEx(ByVal strPrompt As String, Optional ByVal strTitle As String = "Eingabe:", Optional ByVal strDefault As String = "", Optional ByVal intIcon As eIcons = eIcons.vbQuestion, Optional ByVal strOKText As String = "OK", Optional ByVal strInfos As String = "", Optional ByVal ShowCheckbox As Boolean = False, Optional ByVal CheckboxText As String = "", Optional ByVal CheckboxState As Boolean = False) As String

    On Error Resume Next

    Dim frmDlg As New frmInpBoxEx
    Dim strOBVATOPath As String
    Dim intY As Integer

    With frmDlg

      .lblPrompt.Text = strPrompt

      'Falls im Titel ein(ankreuz-)  '&'  enthalten ist usw.
      If InStr(strTitle, "&") <> 0 And InStr(strTitle, "&&") = 0 Then
        ' Every ampersand is doubled only when the title has one and no pair exists yet. For
        ' example, "A & B" becomes "A && B", while "A && B" and "A & B && C" stay as they are.
        strTitle = Replace(strTitle, "&", "&&")
      End If
      .Text = strTitle
      .txtInput.Text = strDefault
      .btnOK.Text = " " & strOKText & " "
      .picInfo.Visible = (strInfos <> "")
      .picInfo.Tag = strInfos


      ' For vbPCSec, vbLocker or any other value, no branch matches, so picIcon keeps the image it
      ' already has on the form.
      Select Case intIcon

        Case eIcons.vbQuestion
          .picIcon.Image = .ilIcons.Images("Question")
        Case eIcons.vbInfo
          .picIcon.Image = .ilIcons.Images("Info")
        Case eIcons.vbExclamation
          .picIcon.Image = .ilIcons.Images("Exclamation")
        Case eIcons.vbStop
          .picIcon.Image = .ilIcons.Images("Critical")
      End Select

      If ShowCheckbox = True Then
        .cbCheckbox.Text = CheckboxText
        .cbCheckbox.Checked = CheckboxState
        .cbCheckbox.Visible = True
      End If
      ' Stacks the controls with 16-pixel gaps below the prompt: input, then the optional
      ' checkbox, then the buttons. A multi-line prompt therefore pushes everything down.
      .txtInput.Top = .lblPrompt.Top + .lblPrompt.Height + 16
      If ShowCheckbox = True Then
        .cbCheckbox.Top = .txtInput.Top + .txtInput.Height + 16
        intY = .cbCheckbox.Top + .cbCheckbox.Height + 16
      Else
        intY = .txtInput.Top + .txtInput.Height + 16
      End If
      .btnCancel.Top = intY

      ' Cancel is right-aligned 16 pixels inside pnlMain, and OK sits 5 pixels to its left on the
      ' same row.
      .btnCancel.Left = .pnlMain.Width - 16 - .btnCancel.Width
      .btnOK.Top = .btnCancel.Top
      .btnOK.Left = .btnCancel.Left - .btnOK.Width - 5

      ' Looks for a sound file in the folder named by the stored InstallPath setting. If the
      ' setting is empty or Dir finds no such file, it falls back to the system beep.
      strOBVATOPath = GetSetting("DranoNia", "WdFLAss", "InstallPath", "")
      If strOBVATOPath <> "" Then
        strOBVATOPath = AddSlash(strOBVATOPath) & "Boing.wav"
        If Dir(strOBVATOPath) <> "" Then
          PlayWave(strOBVATOPath, SND_ASYNC)
        Else
          Beep()
        End If
      Else
        Beep()
      End If

      .ShowDialog()
      ' The form is expected to store the entered text in its Tag before it closes, and Dispose is
      ' called only after that value is read.
      InpBoxEx = CType(.Tag, String)

      .Dispose()
    End With

  End Function


  ''' <summary>
  ''' Returns a 1-based button number parsed from the form's Tag with Val, so an empty or
  ''' non-numeric tag gives 0. DefBtn and EscBtn use the same 1-based numbering, and 0 means no
  ''' default or escape button.
  ''' </summary>
  Public Function MsgBoxEx(ByVal strPrompt As String, Optional ByVal arrButtons() As Object = Nothing, Optional ByVal intIcon As eIcons = eIcons.vbInfo, Optional ByVal DefBtn As Integer = 0, _
                                                      Optional ByVal EscBtn As Integer = 0, Optional ByVal ShowCheckbox As Boolean = False, Optional ByVal strTitle As String = "Hinweis:", Optional ByVal strInfos As String = "", Optional ByVal CheckBoxText As String = "Diese Meldung nicht mehr anzeigen") As Integer
    On Error Resume Next

    ' Without buttons, a single "OK" button is shown.
    If arrButtons Is Nothing Then arrButtons = New Object() {"OK"}

    Dim frmDlg As New frmMsgBoxEx

    Dim intX As Integer, intY As Integer, intW As Integer, i As Integer
    Dim strOBVATOPath As String
    Dim myButton As ComponentFactory.Krypton.Toolkit.KryptonButton

    With frmDlg

      'Falls im Titel ein(ankreuz-)  '&'  enthalten ist usw.
      If InStr(strTitle, "&") <> 0 And InStr(strTitle, "&&") = 0 Then
        strTitle = Replace(strTitle, "&", "&&")
      End If
      .Text = strTitle
      .lblPrompt.Text = strPrompt
      .cbDontShow.Text = CheckBoxText
      .cbDontShow.Top = .lblPrompt.Top + .lblPrompt.Height + 16
      .cbDontShow.Visible = ShowCheckbox
      .picInfo.Visible = (strInfos <> "")
      .picInfo.Tag = strInfos

      Select Case intIcon

        Case eIcons.vbQuestion
          .picIcon.Image = .ilIcons.Images("Question")
        Case eIcons.vbInfo
          .picIcon.Image = .ilIcons.Images("Info")
        Case eIcons.vbExclamation
          .picIcon.Image = .ilIcons.Images("Exclamation")
        Case eIcons.vbStop
          .picIcon.Image = .ilIcons.Images("Critical")
      End Select

      If ShowCheckbox Then
        intY = .cbDontShow.Top + .cbDontShow.Height + 8
      Else
        intY = .lblPrompt.Top + .lblPrompt.Height + 32
      End If

      With .pnlMain

        ' Buttons are placed right to left, starting at the prompt's right edge. Each is at least
        ' 60 pixels wide (text width plus 16) with 8 pixels between them. For example, with the
        ' edge at 400 and two 60-pixel buttons, the last one lands at 332 and the first at 264, so
        ' array order reads left to right.
        intX = frmDlg.lblPrompt.Left + frmDlg.lblPrompt.Width

        For i = UBound(arrButtons) To LBound(arrButtons) Step -1
          ' Array index i maps to the control named "btn" & (i + 1), so the form must contain that
          ' many predefined buttons.
          myButton = CType(.Controls("btn" & i + 1), ComponentFactory.Krypton.Toolkit.KryptonButton)

          With myButton
            .Visible = True
            .Text = " " & arrButtons(i).ToString & " "
            intW = CInt(GetTextWidth(.Text, myButton) + 16)
            If intW < 60 Then intW = 60

            .Width = intW
            intX = intX - intW - 8
            .Top = intY
            .Left = intX
          End With
        Next

      End With
      ' The info picture is aligned with the button row, using btn1, which every call shows.
      .picInfo.Top = .pnlMain.Controls("btn1").Top


      If DefBtn <> 0 Then
        myButton = CType(.pnlMain.Controls("btn" & DefBtn), ComponentFactory.Krypton.Toolkit.KryptonButton)
        .AcceptButton = myButton
        myButton.Select()
        myButton.Focus()
      End If

      If EscBtn <> 0 Then
        myButton = CType(.pnlMain.Controls("btn" & EscBtn), ComponentFactory.Krypton.Toolkit.KryptonButton)
        .CancelButton = myButton
      End If

      strOBVATOPath = GetSetting("DranoNia", "WdFLAss", "InstallPath", "")
      If strOBVATOPath <> "" Then
        ' Info and Question dialogs use one sound file, and Exclamation, Stop and the other icons
        ' use the other.
        If intIcon = eIcons.vbInfo Or intIcon = eIcons.vbQuestion Then
          strOBVATOPath = AddSlash(strOBVATOPath) & "Boing.wav"
        Else
          strOBVATOPath = AddSlash(strOBVATOPath) & "Oops.wav"
        End If

        If Dir(strOBVATOPath) <> "" Then
          PlayWave(strOBVATOPath, SND_ASYNC)
        Else
          Beep()
        End If
      Else
        Beep()
      End If

      .ShowDialog()
      MsgBoxEx = CInt(Val(.Tag))
      .Dispose()

    End With

  End Function

  Public Function MsgBoxJN(ByVal strQuestion As String) As Boolean
    On Error Resume Next
    Dim intResult As Integer

    ' Both the default button and Escape select "Nein", so only an explicit click on "Ja" (result
    ' 1) returns True.
    intResult = MsgBoxEx(strQuestion, New Object() {"Ja", "Nein"}, eIcons.vbQuestion, 2, 2, False, txtTitel, "", "Diese Meldung nicht mehr anzeigen")
    MsgBoxJN = (intResult = 1)

  End Function


  Public Sub MsgBoxError(ByVal strMsg As String, Optional ByVal strTitle As String = "")

    On Error Resume Next
    ' An empty title falls back to txtTitel.
    If strTitle = "" Then strTitle = txtTitel
    ' Passing Nothing yields the single "OK" button, and the omitted arguments keep their
    ' defaults.
    Call MsgBoxEx(strMsg, Nothing, eIcons.vbExclamation, , , , strTitle, "", "Diese Meldung nicht mehr anzeigen")
    ' Lets pending window messages be processed after the dialog closes.
    DoEvents()


  End Sub

  Public Sub TestIPE()
    On Error Resume Next

    Dim strEingabe As String

    ' Runs a sample input dialog and echoes the outcome in a message box.
    strEingabe = InpBoxEx("Bitte geben Sie irgendwas ein - dies ist nur ein Test, der im Final Release wieder rausfliegt!", txtTitel, "Testeingabe", eIcons.vbQuestion, "Fein!", "", False, "", False)
    If strEingabe = "" Then
      MsgBoxEx("Sie haben nichts eingegeben oder auf 'Abbrechen' geklickt...", Nothing,,,,, "Hinweis:", "", "Diese Meldung nicht mehr anzeigen")
    Else
      MsgBoxEx("Sie haben '" & strEingabe & "' eingegeben und auf OK geklickt...", Nothing,,,,, "Hinweis:", "", "Diese Meldung nicht mehr anzeigen")
    End If

  End Sub

  Public Sub TestMBE()
    On Error Resume Next
    Dim arrButtons() As Object
    Dim intRetVal As Integer
    Dim i As Integer

    arrButtons = {"Schaltfläche 1", "Schaltfläche 2", "Schaltfläche 3", "Abbrechen"}
    intRetVal = MsgBoxEx("Dies ist nur ein Test, der im Final Release wieder rausfliegt!", arrButtons, eIcons.vbExclamation, 1, 4, False, txtTitel, "", "Diese Meldung nicht mehr anzeigen")
    ' The second dialog shows the "don't show again" checkbox. The check below treats a value
    ' above 256 as the checkbox flag added to the button number.
    intRetVal = MsgBoxEx("Es wurde auf Button " & CStr(intRetVal) & " geklickt...", New Object() {"OK", "Abbrechen"}, , 1, 2, True, txtTitel, "", "Diese Meldung nicht mehr anzeigen")

    If intRetVal > 256 Then
      ' Checkbox wurde aktiviert
      MsgBox("Checkbox aktiviert, btn= " & CStr(intRetVal - 256))
    End If

    ' Passes 0 to 3 as the icon, which covers the four values that have a matching icon branch.
    For i = 0 To 3
      intRetVal = MsgBoxEx("Test für die Icons...", arrButtons, i, 1, 4, False, txtTitel, "", "Diese Meldung nicht mehr anzeigen")
    Next i

  End Sub


End Module
