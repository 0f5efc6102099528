Partial Module modFLAss

    ''' <summary>
    ''' The ProgId under which COM registers the add-in, taken from AddinModule's ProgId attribute.
    ''' </summary>
    Public Function GetProgID() As String
        Return System.Runtime.InteropServices.Marshal.GenerateProgIdForType(GetType(AddinModule))
    End Function

End Module
