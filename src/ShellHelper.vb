' Shared helpers for a lock, shutdown or restart through user32; mapping between file categories,
' names and extension lists held in resources; loading images without keeping their file open; and
' a small per-folder INI cache file. The per-category extension methods return a resource list,
' with a prefix in Filter format, and the combined methods join those lists. CategoryFromFile
' searches that text. WriteCacheFile, ReadCacheValue and ReadThumbnailBitmap build the same file
' name, section and key, so the value the first writes is what the other two read.
Imports AlbeTo.INIWriterReaderEngine

Partial Public NotInheritable Class ShellHelper

    Private Declare Sub LockWorkStation Lib "user32" ()
    Private Declare Function ExitWindowsEx Lib "user32" (ByVal uFlags As Integer, ByVal dwReserved As Integer) As Integer

    ''' <summary>
    ''' Only Lock, ShutDown and Restart act; any other value does nothing. reserved is never
    ''' assigned, so 0 is passed.
    ''' </summary>
    Public Shared Sub PerformPowerAction(ByVal action As PowerAction)
        Dim reserved As Integer
        Select Case action
            Case PowerAction.Lock
                LockWorkStation()
            Case PowerAction.ShutDown
                ' Each action is requested first without and then with the force flag 4 (1 Or 4 =
                ' 5 for shutdown, 2 Or 4 = 6 for restart); return values are ignored, so whether
                ' the first call started the action is not checked.
                ExitWindowsEx(1, reserved)
                ExitWindowsEx(1 Or 4, reserved)
            Case PowerAction.Restart
                ExitWindowsEx(2, reserved)
                ExitWindowsEx(2 Or 4, reserved)
        End Select
    End Sub

    Public Shared Function CategoryFromName(ByVal name As String) As FileCategory
        ' The lower-cased name must equal one resource string exactly, and the first matching
        ' group wins, so a string in two groups gets the earlier category. Unmatched names return
        ' Other, as the explicit Other group does, and a Nothing name throws on ToLower.
        Select Case name.ToLower()
            Case ResourceStrings.GetString(-1015027485), ResourceStrings.GetString(-1015027499), ResourceStrings.GetString(-1015027514), ResourceStrings.GetString(-1015027656)
                Return FileCategory.Video
            Case ResourceStrings.GetString(-1015027669), ResourceStrings.GetString(-1015027689), ResourceStrings.GetString(-1015027707), ResourceStrings.GetString(-1015027598)
                Return FileCategory.Image
            Case ResourceStrings.GetString(-1015027586), ResourceStrings.GetString(-1015027604), ResourceStrings.GetString(-1015027619), ResourceStrings.GetString(-1015027640), ResourceStrings.GetString(-1015027276), ResourceStrings.GetString(-1015027266)
                Return FileCategory.Document
            Case ResourceStrings.GetString(-1015027288), ResourceStrings.GetString(-1015027308), ResourceStrings.GetString(-1015027326), ResourceStrings.GetString(-1015027215), ResourceStrings.GetString(-1015027203), ResourceStrings.GetString(-1015027226), ResourceStrings.GetString(-1015027245), ResourceStrings.GetString(-1015027261), ResourceStrings.GetString(-1015027405)
                Return FileCategory.Other
            Case ResourceStrings.GetString(-1015027395), ResourceStrings.GetString(-1015027416)
                Return FileCategory.Audio
            Case Else
                Return FileCategory.Other
        End Select
    End Function

    ''' <summary>
    ''' Each category maps to one resource string; a value outside the listed cases returns Nothing.
    ''' </summary>
    Public Shared Function CategoryName(ByVal category As FileCategory) As String
        Select Case category
            Case FileCategory.Video
                Return ResourceStrings.GetString(-1015027436)
            Case FileCategory.Image
                Return ResourceStrings.GetString(-1015027450)
            Case FileCategory.Document
                Return ResourceStrings.GetString(-1015027342)
            Case FileCategory.Other
                Return ResourceStrings.GetString(-1015027360)
            Case FileCategory.Audio
                Return ResourceStrings.GetString(-1015027348)
            Case Else
                Return Nothing
        End Select
    End Function

    Public Shared Function ImageExtensionsText(ByVal format As ExtensionFormat) As String
        ' Any format other than Filter returns the bare resource list; Filter puts a second
        ' resource string in front of it.
        Dim list As String = ResourceStrings.GetString(-1015027368)
        If format = ExtensionFormat.Filter Then
            Return ResourceStrings.GetString(-1015027044) & list
        End If
        Return list
    End Function

    Public Shared Function ImageExtensions() As String()
        Dim list As String = ImageExtensionsText(ExtensionFormat.List)
        ' Split on ';' returns one element per segment, empty ones included, so an empty list
        ' yields a single empty string.
        Return list.Split(";"c)
    End Function

    Public Shared Function VideoExtensionsText(ByVal format As ExtensionFormat) As String
        Dim list As String = ResourceStrings.GetString(-1015026958)
        If format = ExtensionFormat.Filter Then
            Return ResourceStrings.GetString(-1015026986) & list
        End If
        Return list
    End Function

    Public Shared Function VideoExtensions() As String()
        Dim list As String = VideoExtensionsText(ExtensionFormat.List)
        Return list.Split(";"c)
    End Function

    Public Shared Function AudioExtensionsText(ByVal format As ExtensionFormat) As String
        Dim list As String = ResourceStrings.GetString(-1015026998)
        If format = ExtensionFormat.Filter Then
            Return ResourceStrings.GetString(-1015027183) & list
        End If
        Return list
    End Function

    Public Shared Function AudioExtensions() As String()
        Dim list As String = AudioExtensionsText(ExtensionFormat.List)
        Return list.Split(";"c)
    End Function

    Public Shared Function DocumentExtensionsText(ByVal format As ExtensionFormat) As String
        Dim list As String = ResourceStrings.GetString(-1015027193)
        If format = ExtensionFormat.Filter Then
            Return ResourceStrings.GetString(-1015027114) & list
        End If
        Return list
    End Function

    Public Shared Function DocumentExtensions() As String()
        Dim list As String = DocumentExtensionsText(ExtensionFormat.List)
        Return list.Split(";"c)
    End Function

    Public Shared Function AllMediaExtensionsText(ByVal format As ExtensionFormat) As String
        Dim text As String
        If format = ExtensionFormat.Filter Then
            ' Filter text joins the four Filter strings in the order image, audio, document,
            ' video, with one resource separator between them.
            text = ImageExtensionsText(ExtensionFormat.Filter) & ResourceStrings.GetString(-1015027124) & AudioExtensionsText(ExtensionFormat.Filter) & ResourceStrings.GetString(-1015027124) & DocumentExtensionsText(ExtensionFormat.Filter) & ResourceStrings.GetString(-1015027124) & VideoExtensionsText(ExtensionFormat.Filter)
        Else
            ' The List form joins with a different resource string, the same one IniDocument uses
            ' inside item keys, and AllMediaExtensions splits this result on ';'.
            text = ImageExtensionsText(ExtensionFormat.List) & ResourceStrings.GetString(-1015028342) & AudioExtensionsText(ExtensionFormat.List) & ResourceStrings.GetString(-1015028342) & DocumentExtensionsText(ExtensionFormat.List) & ResourceStrings.GetString(-1015028342) & VideoExtensionsText(ExtensionFormat.List)
        End If
        Return text
    End Function

    Public Shared Function AllMediaExtensions() As String()
        Dim list As String = AllMediaExtensionsText(ExtensionFormat.List)
        Return list.Split(";"c)
    End Function

    Public Shared Function MainExtensionsText(ByVal format As ExtensionFormat) As String
        Dim text As String
        If format = ExtensionFormat.Filter Then
            text = ImageExtensionsText(ExtensionFormat.Filter) & ResourceStrings.GetString(-1015027124) & AudioExtensionsText(ExtensionFormat.Filter) & ResourceStrings.GetString(-1015027124) & DocumentExtensionsText(ExtensionFormat.Filter)
        Else
            text = ImageExtensionsText(ExtensionFormat.List) & ResourceStrings.GetString(-1015028342) & AudioExtensionsText(ExtensionFormat.List) & ResourceStrings.GetString(-1015028342) & DocumentExtensionsText(ExtensionFormat.List)
        End If
        Return text
    End Function

    Public Shared Function MainExtensions() As String()
        Dim list As String = MainExtensionsText(ExtensionFormat.List)
        Return list.Split(";"c)
    End Function

    Public Shared Function CategoryFromFile(ByVal file As String) As FileCategory
        ' FileInfo.Extension includes the leading dot and is empty when the name has none, which
        ' gives Other.
        Dim extension As String = FileIO.FileSystem.GetFileInfo(file).Extension
        If extension.Trim() = String.Empty Then
            Return FileCategory.Other
        End If
        ' Each test is a case-insensitive substring search in the List text, tried as image,
        ' audio, document, then video, and the first hit wins. Being a substring test, it also
        ' counts an extension found only inside a longer entry or spanning a separator.
        If InStr(ImageExtensionsText(ExtensionFormat.List).ToUpper(), extension.ToUpper()) <> 0 Then
            Return FileCategory.Image
        End If
        If InStr(AudioExtensionsText(ExtensionFormat.List).ToUpper(), extension.ToUpper()) <> 0 Then
            Return FileCategory.Audio
        End If
        If InStr(DocumentExtensionsText(ExtensionFormat.List).ToUpper(), extension.ToUpper()) <> 0 Then
            Return FileCategory.Document
        End If
        If InStr(VideoExtensionsText(ExtensionFormat.List).ToUpper(), extension.ToUpper()) <> 0 Then
            Return FileCategory.Video
        End If
        Return FileCategory.Other
    End Function

    ''' <summary>
    ''' Image.FromFile keeps its file locked while the image lives, so the image is read into
    ''' memory from a temp copy, which is then deleted: the source stays free to change or delete.
    ''' </summary>
    Public Shared Function LoadImageCopy(ByVal file As String) As Image
        ' GetTempFileName creates an empty file, which is why CopyFile must overwrite.
        Dim tempFile As String = FileIO.FileSystem.GetTempFileName()
        Try
            FileIO.FileSystem.CopyFile(file, tempFile, True)
            ' The image decodes from a MemoryStream holding the bytes, so no file stays open; the
            ' stream is not disposed because the image may read from it while it lives.
            Return Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(tempFile)))
        Finally
            ' Finally runs after the return value is built, so the temp file is removed on success
            ' and on failure, and any exception still reaches the caller.
            IO.File.Delete(tempFile)
        End Try
    End Function

    Public Shared Function LoadBitmapCopy(ByVal file As String) As Bitmap
        Dim tempFile As String = FileIO.FileSystem.GetTempFileName()
        Try
            FileIO.FileSystem.CopyFile(file, tempFile, True)
            ' If the decoded image is not a Bitmap, for example a metafile, the cast throws, and
            ' the Finally still deletes the temp file.
            Return CType(Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(tempFile))), Bitmap)
        Finally
            IO.File.Delete(tempFile)
        End Try
    End Function

    Public Shared Function ReadThumbnailBitmap(ByVal folder As String) As Bitmap
        ' Under On Error Resume Next any failure, such as an unreadable image path in the INI
        ' entry, is swallowed, and the function then returns Nothing.
        On Error Resume Next
        If Not FileIO.FileSystem.DirectoryExists(folder) Then
            Return Nothing
        End If
        ' The cache path is folder with a resource string appended directly, with no separator
        ' added; all three cache methods build it the same way.
        If Not FileIO.FileSystem.FileExists(folder & ResourceStrings.GetString(-1015026764)) Then
            Return Nothing
        End If
        Dim reader As IniReadRequest
        reader = New IniReadRequest()
        reader.FileName = folder & ResourceStrings.GetString(-1015026764)
        reader.PropertyMode = ConversionMode.None : reader.SectionMode = ConversionMode.None : reader.ValueMode = ConversionMode.None
        reader.Section = ResourceStrings.GetString(-1015026775)
        reader.Property = ResourceStrings.GetString(-1015026785)
        ' The stored value is treated as an image file path and loaded through LoadBitmapCopy, so
        ' that file is not locked.
        Return LoadBitmapCopy(INIWriterReaderEngine.ReadIniEntry(reader))
    End Function

    Public Shared Function ReadCacheValue(ByVal folder As String) As String
        On Error Resume Next
        If Not FileIO.FileSystem.DirectoryExists(folder) Then
            Return Nothing
        End If
        If Not FileIO.FileSystem.FileExists(folder & ResourceStrings.GetString(-1015026764)) Then
            Return Nothing
        End If
        Dim reader As IniReadRequest
        reader = New IniReadRequest()
        reader.FileName = folder & ResourceStrings.GetString(-1015026764)
        reader.PropertyMode = ConversionMode.None : reader.SectionMode = ConversionMode.None : reader.ValueMode = ConversionMode.None
        reader.Section = ResourceStrings.GetString(-1015026775)
        reader.Property = ResourceStrings.GetString(-1015026785)
        Return INIWriterReaderEngine.ReadIniEntry(reader)
    End Function

    Public Shared Sub WriteCacheFile(ByVal folder As String, ByVal value As String)
        ' On Error Resume Next lets each step run even when an earlier one failed, so a failed
        ' delete means the keys below are written into the old file.
        On Error Resume Next
        If Not FileIO.FileSystem.DirectoryExists(folder) Then
            FileIO.FileSystem.CreateDirectory(folder)
        End If
        ' Deleting first leaves the file holding only the four keys written below.
        If FileIO.FileSystem.FileExists(folder & ResourceStrings.GetString(-1015026764)) Then
            FileIO.FileSystem.DeleteFile(folder & ResourceStrings.GetString(-1015026764))
        End If
        Dim writer As IniWriteRequest
        writer = New IniWriteRequest()
        writer.FileName = folder & ResourceStrings.GetString(-1015026764)
        writer.PropertyMode = ConversionMode.None : writer.SectionMode = ConversionMode.None : writer.ValueMode = ConversionMode.None
        writer.Section = ResourceStrings.GetString(-1015026775)
        writer.Property = ResourceStrings.GetString(-1015026785)
        writer.Value = value
        INIWriterReaderEngine.WriteIniEntry(writer)
        ' Three more keys get fixed values: 0, 0 and an empty string.
        writer.Property = ResourceStrings.GetString(-1015026804)
        writer.Value = CStr(0)
        INIWriterReaderEngine.WriteIniEntry(writer)
        writer.Property = ResourceStrings.GetString(-1015026692)
        writer.Value = CStr(0)
        INIWriterReaderEngine.WriteIniEntry(writer)
        writer.Property = ResourceStrings.GetString(-1015026736)
        writer.Value = String.Empty
        INIWriterReaderEngine.WriteIniEntry(writer)
        ' Attributes are assigned, not combined, so any others on the file or folder are replaced;
        ' the folder ends up with System only.
        FileIO.FileSystem.GetFileInfo(folder & ResourceStrings.GetString(-1015026764)).Attributes = IO.FileAttributes.Hidden Or IO.FileAttributes.System
        FileIO.FileSystem.GetDirectoryInfo(folder).Attributes = IO.FileAttributes.System
    End Sub

End Class
