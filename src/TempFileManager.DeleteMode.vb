Partial Public NotInheritable Class TempFileManager
    ''' <summary>
    ''' includingSubFiles: the path is a full path. fileNameOnly: a bare name under the files
    ''' subfolder.
    ''' </summary>
    Public Enum DeleteMode
        includingSubFiles
        fileNameOnly
    End Enum
End Class
