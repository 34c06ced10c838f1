Imports System.Security
Imports System.Security.Permissions

''' <summary>
''' Grants file access to one path while IniDocument reads it, and takes the grant back.
''' </summary>
Public NotInheritable Class IniFileGuard
    Public Shared Sub SetFileIOPermission(ByVal path As String)
        Dim permission As New FileIOPermission(FileIOPermissionAccess.AllAccess, IO.Path.GetFullPath(path))
        permission.Assert()
    End Sub

    Public Shared Sub RevokeFileIOPermission(ByVal path As String)
        CodeAccessPermission.RevertAssert()
    End Sub
End Class
