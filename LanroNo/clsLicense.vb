Namespace Global.OBVATOCls

    ''' <summary>
    ''' One message of the licence mailslot (see frmLicense.TimerSend_Tick): timestamp, user,
    ''' computer, slot id and "logon|date of first logon" or "logoff", separated by vbNullChar.
    ''' </summary>
    Public Class clsLicense
        Public strSlotID As String
        Public strUserName As String
        Public strCompName As String
        Public strAction As String
        Public dtLoggedOn As Date

        Public Sub ParseMessage(ByVal Msg() As Byte)
            Dim strFields() As String = Split(System.Text.Encoding.Default.GetString(Msg), vbNullChar)
            Dim strAct() As String = Split(strFields(4), "|")

            strUserName = strFields(1)
            strCompName = strFields(2)
            strSlotID = strFields(3)
            strAction = strAct(0)
            If UBound(strAct) > 0 Then dtLoggedOn = CDate(strAct(1))
        End Sub
    End Class

End Namespace
