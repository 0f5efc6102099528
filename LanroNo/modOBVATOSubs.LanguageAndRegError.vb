Partial Module modOBVATOSubs
    ' Values of CurrLang
    Public Const lngDeutsch As Byte = 0
    Public Const lngEnglisch As Byte = 1

    ''' <summary>
    ''' Called from an error handler: writes the current error with its section and place to the LOG.
    ''' </summary>
    Public Sub RegError(ByVal strSection As String, ByVal strWhere As String)
        WriteLOG("! " & strSection & " - " & strWhere & ": " & Err.Description)
    End Sub

End Module
