' Builds a path in the application directory from ResourceStrings pieces and FileNames.LogName and
' deletes that file on construction; On Error Resume Next ignores any failure.
Imports System.IO

Public NotInheritable Class TempFileCleaner

    Private strFileName As String
    Private oWrite As StreamWriter

    Public Sub New()
        On Error Resume Next
        strFileName = My.Application.Info.DirectoryPath & ResourceStrings.GetString(-1015029565) & FileNames.LogName & ResourceStrings.GetString(-1015029557)
        If File.Exists(strFileName) Then File.Delete(strFileName)
    End Sub

End Class
