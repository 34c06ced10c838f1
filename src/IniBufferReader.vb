Public NotInheritable Class IniBufferReader
    ''' <summary>
    ''' The first count characters that GetPrivateProfileString copied into buffer.
    ''' </summary>
    Public Shared Function ReadCopied(ByVal buffer As String, ByVal count As Integer) As String
        Return buffer.Substring(0, count)
    End Function
End Class
