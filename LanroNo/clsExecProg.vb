Namespace Global.OBVATOCls

    ''' <summary>
    ''' Starts ProgName with ProgParas, or with an empty ProgName opens the document ProgParas in
    ''' its associated application. EPError is True when it could not be started.
    ''' </summary>
    Public Class clsExecProg
        Public ProgName As String = ""
        Public ProgParas As String = ""
        Public WinMode As AppWinStyle = AppWinStyle.NormalFocus
        Public EPError As Boolean

        Public Sub ExecProg()
            Dim pInfo As New ProcessStartInfo()

            On Error Resume Next

            With pInfo
                If ProgName = "" Then
                    .FileName = ProgParas
                Else
                    .FileName = ProgName
                    .Arguments = ProgParas
                End If
                Select Case WinMode
                    Case AppWinStyle.Hide : .WindowStyle = ProcessWindowStyle.Hidden
                    Case AppWinStyle.MaximizedFocus : .WindowStyle = ProcessWindowStyle.Maximized
                    Case AppWinStyle.MinimizedFocus, AppWinStyle.MinimizedNoFocus : .WindowStyle = ProcessWindowStyle.Minimized
                End Select
                .UseShellExecute = True
            End With
            Process.Start(pInfo)
            EPError = (Err.Number <> 0)
            Err.Clear()
        End Sub
    End Class

End Namespace
