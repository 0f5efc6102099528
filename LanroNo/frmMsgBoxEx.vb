Imports ComponentFactory.Krypton.Toolkit

Public Class frmMsgBoxEx

Private Sub frmMsgBoxEx_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

   'Form-Optik setzen
   On Error Resume Next
   modKrypton.SetFormOptics(Me, Me.KryptonManager, Nothing, Nothing)

End Sub


Private Sub btn_Click(sender As Object, e As System.EventArgs) Handles btn3.Click, btn2.Click, btn4.Click, btn1.Click
''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
''  Innerhalb des Controls 'sender' ist das entsprechende Steuerelement
''  enthalten, das den Click-Event ausgelöst hat
''  Im Namen des angeklickten Objektes steht erst der Präfix, dann die
''  Nummer des ButtonS!!!
''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

On Error Resume Next

Dim iTag As Integer

   ' The button number is the last character of the control name, so btn1 to btn4 give 1 to 4 and
   ' only single digits work.
   iTag = Val(Strings.Right(sender.Name, 1))
   ' A ticked box counts only while visible: btn2 with the box ticked returns 258.
   If cbDontShow.Visible And cbDontShow.Checked Then
      iTag = iTag + 256
   End If

   Me.Tag = iTag
   Me.Close()

End Sub

Private Sub pnlMain_DoubleClick(sender As Object, e As System.EventArgs) Handles pnlMain.DoubleClick

   ' 0 marks a close without any button.
   Me.Tag = "0"
   Me.Close()

End Sub

Private Sub picInfo_Click(sender As Object, e As System.EventArgs) Handles picInfo.Click

On Error Resume Next

    MsgBoxEx(CStr(picInfo.Tag), Nothing, modMsgBoxExInpBoxEx.eIcons.vbInfo, 0, 0, False, txtTitel, "", "Diese Meldung nicht mehr anzeigen")

End Sub

End Class
