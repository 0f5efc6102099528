''' <summary>
''' Collects one text entry from the user and returns it through the form's Tag when the form
''' closes. OK stores the text, plus "|1" or "|0" when the checkbox is shown, and Cancel stores an
''' empty string. Loading applies shared styling and hooks shared text box handlers.
''' </summary>
Public Class frmInpBoxEx

    Private Sub frmInpBoxEx_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        On Error Resume Next
        ' Focus is set on every activation, so coming back to the dialog returns the caret to the
        ' input.
        txtInput.Focus()
    End Sub

    Private Sub frmInpBoxEx_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        SetFormOptics(Me, KryptonManager, Nothing, Nothing)
        ' The array holds only txtInput, and any box added to it gets the same three handlers.
        For Each txt As ComponentFactory.Krypton.Toolkit.KryptonTextBox In New ComponentFactory.Krypton.Toolkit.KryptonTextBox() {txtInput}
            AddHandler txt.TextBox.MouseUp, AddressOf TextboxMouseHandler
            AddHandler txt.TextBox.Enter, AddressOf TextboxEnterHandler
            AddHandler txt.TextBox.Leave, AddressOf TextboxLeaveHandler
        Next
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As System.EventArgs) Handles btnCancel.Click
        On Error Resume Next
        ' An OK with empty text and no visible checkbox also leaves Tag as an empty string.
        Me.Tag = ""
        Me.Close()
    End Sub

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        On Error Resume Next
        Dim strValue As String

        'Wert der InputBox ermitteln (Prüfungen auf Länge, Kriterien...)
        strValue = txtInput.Text

        'Wert der Checkbox
        If cbCheckbox.Visible = True Then
            ' For example, "abc" with the box checked gives "abc|1".
            strValue = strValue & "|" & IIf(cbCheckbox.Checked = True, "1", "0")
        End If

        'Wert der InputBox merken, anschließend Form verbergen
        Me.Tag = strValue
        Me.Close()

    End Sub

    Private Sub picInfo_Click(sender As System.Object, e As System.EventArgs) Handles picInfo.Click
        On Error Resume Next
        ' The message text comes from picInfo's Tag.
        MsgBoxEx(CStr(picInfo.Tag), Nothing, eIcons.vbInfo, 0, 0, False, txtTitel, "", "Diese Meldung nicht mehr anzeigen")
    End Sub


End Class
