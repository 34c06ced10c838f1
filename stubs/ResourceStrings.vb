' Stand-in for the program's hidden-string table, which is not part of this source. It decodes
' nothing: GetString gives back the id itself as text, so every id gives a different string.
Public NotInheritable Class ResourceStrings

    Public Shared Function GetString(ByVal id As Integer) As String
        Return CStr(id)
    End Function

End Class
