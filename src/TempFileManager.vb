' Manages .wacff files under a per-version folder in the user's temp directory: it creates
' uniquely named empty files, checks whether they exist, lists them and deletes them. The methods
' come in two parallel sets. One set works on the version folder's files subfolder. The other
' works on the files subfolder of a named folder under the version folder, after stripping invalid
' path characters from that name. Paths are built from GetVersionDirectory, which creates the
' folder on demand, so no setup call is needed first. Each deletion reports success by checking
' afterwards that the file is gone.
Partial Public NotInheritable Class TempFileManager
    Public Shared Sub EnsureDirectory(ByVal dirPath As String)
        ' An existing folder is left untouched; CreateDirectory also creates any missing parent
        ' folders.
        If Not FileIO.FileSystem.DirectoryExists(dirPath) Then FileIO.FileSystem.CreateDirectory(dirPath)
    End Sub
    Public Shared Function GetTempDirectory() As String
        Dim dirPath As String = FileIO.SpecialDirectories.Temp
        Return dirPath
    End Function
    ''' <summary>
    ''' ByRef so the caller's own string is cleaned; every occurrence of each invalid character is
    ''' removed, not just the first.
    ''' </summary>
    Public Shared Sub RemoveInvalidPathChars(ByRef value As String)
        For Each invalidChar As Char In IO.Path.GetInvalidPathChars
            value = value.Replace(invalidChar, "")
        Next
    End Sub
    Public Shared Function DataFileExists(ByVal fileName As String) As Boolean
        ' fileName is a bare name relative to the files subfolder; calling GetVersionDirectory
        ' here also creates the version folder as a side effect.
        DataFileExists = FileIO.FileSystem.FileExists(GetVersionDirectory() & "\files\" & fileName)
    End Function
    Public Shared Function GetVersionDirectory() As String
        Dim dirPath As String = GetTempDirectory() & "\WelretoAC\" & My.Application.Info.Version.ToString & "\"
        EnsureDirectory(dirPath)
        GetVersionDirectory = dirPath
    End Function
    Public Shared Function GetVersionFiles() As ObjectModel.ReadOnlyCollection(Of String)
        ' Lists only *.wacff files, in the version folder and the folders below it, among them the
        ' files subfolder where CreateUniqueFile makes them.
        GetVersionFiles = FileIO.FileSystem.GetFiles(GetVersionDirectory(), FileIO.SearchOption.SearchAllSubDirectories, New String() {"*.wacff"})
    End Function
    ''' <summary>
    ''' length is the number of hex digits in the name; length 8 allows 16^8 names, and length 0
    ''' gives just ".wacff".
    ''' </summary>
    Public Shared Function CreateUniqueFile(ByVal length As Byte) As String
        Dim rng As New Random
        Do
            CreateUniqueFile = ""
            ' Next's upper bound is exclusive, so each draw is 0 to 15 and Hex turns it into one
            ' character from 0 to F.
            For i As Byte = 1 To length : CreateUniqueFile &= Hex(rng.Next(0, 16)) : Next : CreateUniqueFile &= ".wacff"
        Loop While (DataFileExists(CreateUniqueFile))
        CreateUniqueFile = GetVersionDirectory() & "\files\" & CreateUniqueFile
        EnsureDirectory(GetVersionDirectory() & "\files\")
        ' FileMode.Create makes an empty file and truncates one that appeared after the existence
        ' check.
        Using stream = New IO.FileStream(CreateUniqueFile, IO.FileMode.Create) : stream.Close() : End Using
    End Function
    ''' <summary>
    ''' In includingSubFiles mode, filePath is a full path; in any other mode it is a bare name
    ''' inside the files subfolder.
    ''' </summary>
    Public Shared Function DeleteFileByMode(ByVal filePath As String, ByVal mode As DeleteMode) As Boolean
        ' Errors from DeleteFile are swallowed, so the result comes only from the existence check
        ' that follows.
        On Error Resume Next
        If (mode = DeleteMode.includingSubFiles) Then
            FileIO.FileSystem.DeleteFile(filePath)
            DeleteFileByMode = Not FileIO.FileSystem.FileExists(filePath)
        Else
            FileIO.FileSystem.DeleteFile(GetVersionDirectory() & "\files\" & filePath)
            DeleteFileByMode = Not DataFileExists(filePath)
        End If
    End Function
    ''' <summary>
    ''' Returns how many listed files still exist afterwards, so 0 means every file was removed; the
    ''' recursive listing also covers named folders' files.
    ''' </summary>
    Public Shared Function DeleteVersionFiles() As Integer
        Dim files As ObjectModel.ReadOnlyCollection(Of String) = GetVersionFiles()
        DeleteVersionFiles = 0
        For Each filePath As String In files
            DeleteVersionFiles += If(DeleteFileByMode(filePath, DeleteMode.includingSubFiles), 0, 1)
        Next
    End Function
    Public Shared Function ExistsInDirectory(ByVal fileName As String, ByVal folderName As String) As Boolean
        ExistsInDirectory = FileIO.FileSystem.FileExists(GetDirectoryFor(folderName) & "\files\" & fileName)
    End Function
    Public Shared Function GetDirectoryFor(ByVal folderName As String) As String
        ' folderName is passed ByVal, so only this local copy is cleaned.
        RemoveInvalidPathChars(folderName)
        GetDirectoryFor = GetVersionDirectory() & folderName & "\"
        EnsureDirectory(GetDirectoryFor)
    End Function
    Public Shared Function GetFilesFor(ByVal folderName As String) As ObjectModel.ReadOnlyCollection(Of String)
        RemoveInvalidPathChars(folderName)
        ' GetDirectoryFor cleans the name again, which changes nothing because the characters are
        ' already gone.
        GetFilesFor = FileIO.FileSystem.GetFiles(GetDirectoryFor(folderName), FileIO.SearchOption.SearchAllSubDirectories, New String() {"*.wacff"})
    End Function
    ''' <summary>
    ''' Works like CreateUniqueFile, but the name is checked and created under the named folder's
    ''' files subfolder.
    ''' </summary>
    Public Shared Function CreateUniqueFileIn(ByVal folderName As String, ByVal length As Byte) As String
        Dim rng As New Random
        RemoveInvalidPathChars(folderName)
        Do
            CreateUniqueFileIn = ""
            For i As Byte = 1 To length : CreateUniqueFileIn &= Hex(rng.Next(0, 16)) : Next : CreateUniqueFileIn &= ".wacff"
        Loop While (ExistsInDirectory(CreateUniqueFileIn, folderName))
        CreateUniqueFileIn = GetDirectoryFor(folderName) & "\files\" & CreateUniqueFileIn
        EnsureDirectory(GetDirectoryFor(folderName) & "\files\")
        Using stream = New IO.FileStream(CreateUniqueFileIn, IO.FileMode.Create) : stream.Close() : End Using
    End Function
    ''' <summary>
    ''' folderName is used only in the bare-name mode; includingSubFiles deletes filePath as given.
    ''' </summary>
    Public Shared Function DeleteFileIn(ByVal filePath As String, ByVal folderName As String, ByVal mode As DeleteMode) As Boolean
        On Error Resume Next
        If (mode = DeleteMode.includingSubFiles) Then
            FileIO.FileSystem.DeleteFile(filePath)
            DeleteFileIn = Not FileIO.FileSystem.FileExists(filePath)
        Else
            FileIO.FileSystem.DeleteFile(GetDirectoryFor(folderName) & "\files\" & filePath)
            DeleteFileIn = Not ExistsInDirectory(filePath, folderName)
        End If
    End Function
    ''' <summary>
    ''' Returns the count of files that could not be removed, with 0 meaning the folder's files are
    ''' all gone.
    ''' </summary>
    Public Shared Function DeleteFilesIn(ByVal folderName As String) As Integer
        Dim files As ObjectModel.ReadOnlyCollection(Of String) = GetFilesFor(folderName)
        DeleteFilesIn = 0
        For Each filePath As String In files
            DeleteFilesIn += If(DeleteFileIn(filePath, folderName, DeleteMode.includingSubFiles), 0, 1)
        Next
    End Function
End Class
