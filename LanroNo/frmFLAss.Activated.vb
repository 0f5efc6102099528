' Reacts to the form being activated by testing whether regMain currently shows pgMain.
Partial Public Class frmFLAss
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    Private Sub frmFLAss_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        ' Any error raised by the page test is skipped rather than passed to the caller.
        On Error Resume Next
        If (regMain.SelectedPage Is pgMain) Then
        End If
    End Sub

End Class
