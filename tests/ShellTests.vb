''' <summary>
''' Exercises the shell helpers in several ways. Power actions and key events are checked by the
''' user32 lines captured from native standard error. File categories and extension texts are
''' checked by how they relate to each other. Image loading and the thumbnail cache are checked
''' through real PNG files in fresh temp folders. Process launching is checked through a shell
''' script that records its arguments.
''' </summary>
Public Class ShellTests

    ''' <summary>
    ''' Only pixel (1,1) is set red, so the width and height must each be at least 2; callers use
    ''' 3x2 and 4x5.
    ''' </summary>
    Private Shared Function NewPng(ByVal width As Integer, ByVal height As Integer) As String
        Dim file As String = Path.Combine(NewTempFolder(), "picture.png")
        Using bitmap As New Bitmap(width, height)
            bitmap.SetPixel(1, 1, Color.Red)
            bitmap.Save(file, Imaging.ImageFormat.Png)
        End Using
        Return file
    End Function

    <Theory>
    <InlineData(ShellHelper.PowerAction.Lock, "user32: LockWorkStation()|")>
    <InlineData(ShellHelper.PowerAction.ShutDown, "user32: ExitWindowsEx(1, 0)|user32: ExitWindowsEx(5, 0)|")>
    <InlineData(ShellHelper.PowerAction.Restart, "user32: ExitWindowsEx(2, 0)|user32: ExitWindowsEx(6, 0)|")>
    Public Sub PerformPowerActionMakesItsCalls(ByVal action As ShellHelper.PowerAction, ByVal calls As String)
        ' Each expected string lists the calls in order, each ending with a bar, so ShutDown and
        ' Restart must each make exactly two ExitWindowsEx calls with differing first arguments.
        Assert.Equal(calls, NativeStandardError(Sub() ShellHelper.PerformPowerAction(action)))
    End Sub

    <Fact>
    Public Sub KeybdEventPassesKeyAndFlags()
        Assert.Equal("user32: keybd_event(91, 3, 2, 0)|", NativeStandardError(Sub() INIWriterReaderEngine.KeybdEvent(91, 3, 2, 0)))
    End Sub

    <Fact>
    Public Sub TaskbarKeepsAlwaysOnTopThroughCreateObject()
        ' The object is late-bound, so SetAlwaysOnTop and IsAlwaysOnTop are resolved at run time
        ' on whatever class the ProgID creates.
        Dim taskbar As Object = CreateObject("ITaskbarExtention_NET.ITaskbarExtention")
        taskbar.SetAlwaysOnTop(True)
        Assert.True(taskbar.IsAlwaysOnTop())
        taskbar.SetAlwaysOnTop(False)
        Assert.False(taskbar.IsAlwaysOnTop())
    End Sub

    ' No extension can be found in the lists here: they are ids, with no dot in them.
    <Theory>
    <InlineData("readme")>
    <InlineData("picture.png")>
    Public Sub CategoryFromFileGivesOtherOutsideTheLists(ByVal name As String)
        ' The folder is fresh and the file is never created, so only the name can decide the
        ' category.
        Assert.Equal(ShellHelper.FileCategory.Other, ShellHelper.CategoryFromFile(Path.Combine(NewTempFolder(), name)))
    End Sub

    <Fact>
    Public Sub CategoryNamesDifferAndUnknownHasNone()
        Dim names As New List(Of String)
        For Each category As ShellHelper.FileCategory In [Enum].GetValues(GetType(ShellHelper.FileCategory))
            Assert.False(String.IsNullOrEmpty(ShellHelper.CategoryName(category)))
            Assert.DoesNotContain(ShellHelper.CategoryName(category), names)
            names.Add(ShellHelper.CategoryName(category))
        Next
        ' The loop above proves every member has a name, so 99 is not a member; for it
        ' CategoryName gives Nothing rather than throwing.
        Assert.Null(ShellHelper.CategoryName(CType(99, ShellHelper.FileCategory)))
    End Sub

    <Theory>
    <InlineData(ShellHelper.ExtensionFormat.List)>
    <InlineData(ShellHelper.ExtensionFormat.Filter)>
    Public Sub ExtensionTextsJoinTheGroupsInOrder(ByVal format As ShellHelper.ExtensionFormat)
        Dim list As ShellHelper.ExtensionFormat = ShellHelper.ExtensionFormat.List
        Dim groups() As String = {ShellHelper.ImageExtensionsText(format), ShellHelper.AudioExtensionsText(format), ShellHelper.DocumentExtensionsText(format), ShellHelper.VideoExtensionsText(format)}
        Dim lists() As String = {ShellHelper.ImageExtensionsText(list), ShellHelper.AudioExtensionsText(list), ShellHelper.DocumentExtensionsText(list), ShellHelper.VideoExtensionsText(list)}
        For i As Integer = 0 To 3
            ' A filter is a prefix followed by the list.
            Assert.EndsWith(lists(i), groups(i))
            Assert.Equal(format = list, groups(i) = lists(i))
        Next
        Dim main As String = ShellHelper.MainExtensionsText(format)
        ' The joiner is derived from main: for example, groups of 10, 12 and 8 characters in a
        ' 36-character main leave 6 characters for two joiners, so each joiner is 3 characters
        ' long and begins right after the first group.
        Dim joiner As String = main.Substring(groups(0).Length, (main.Length - groups(0).Length - groups(1).Length - groups(2).Length) \ 2)
        Assert.Equal(String.Join(joiner, groups, 0, 3), main)
        ' AllMedia appends the video group with the same joiner used between the first three
        ' groups.
        Assert.Equal(String.Join(joiner, groups), ShellHelper.AllMediaExtensionsText(format))
        ' Each array form holds a single element, the whole List-format text, not one entry per
        ' extension.
        Assert.Equal(New String() {ShellHelper.AllMediaExtensionsText(list)}, ShellHelper.AllMediaExtensions())
        Assert.Equal(New String() {ShellHelper.MainExtensionsText(list)}, ShellHelper.MainExtensions())
    End Sub

    <Fact>
    Public Sub ImageCopiesLeaveTheSourceFree()
        Dim file As String = NewPng(3, 2)
        ' Counts the tmp*.tmp files in the temp folder, the pattern Path.GetTempFileName produces,
        ' so a copy left behind would raise the count.
        Dim tempFiles As Func(Of Integer) = Function() Directory.GetFiles(Path.GetTempPath(), "tmp*.tmp").Length
        Dim before As Integer = tempFiles()
        Using image As Image = ShellHelper.LoadImageCopy(file), bitmap As Bitmap = ShellHelper.LoadBitmapCopy(file)
            ' The source is deleted while both images are still open, which shows that neither
            ' image holds the file.
            IO.File.Delete(file)
            Assert.False(IO.File.Exists(file))
            Assert.Equal(New Size(3, 2), image.Size)
            Assert.Equal(Color.Red.ToArgb(), bitmap.GetPixel(1, 1).ToArgb())
            Assert.Equal(before, tempFiles()) ' the temp copies are gone
        End Using
    End Sub

    <Fact>
    Public Sub CacheFileKeepsTheThumbnailPath()
        ' The cache file's name is appended to the folder path with no separator.
        Dim folder As String = Path.Combine(NewTempFolder(), "folder")
        Dim file As String = NewPng(4, 5)
        ' Before anything is written, the cache gives Nothing.
        Assert.Null(ShellHelper.ReadCacheValue(folder))
        ShellHelper.WriteCacheFile(folder, file)
        Assert.Equal(file, ShellHelper.ReadCacheValue(folder))
        Using bitmap As Bitmap = ShellHelper.ReadThumbnailBitmap(folder)
            Assert.Equal(New Size(4, 5), bitmap.Size)
        End Using
        ' Once the cache points at a file that does not exist, the thumbnail read gives Nothing
        ' instead of throwing.
        ShellHelper.WriteCacheFile(folder, file & ".gone")
        Assert.Null(ShellHelper.ReadThumbnailBitmap(folder))
    End Sub

    ' The program's argument form starts with the id that stands for a quote here, then the
    ' program in quotes. Mono starts the program under the current user: the credentials are
    ' not used.
    <Theory>
    <InlineData("{0}", False, "0:")>
    <InlineData("{1}""{0}"" a b", False, "2:a b")>
    <InlineData("{0}", True, "0:")>
    <InlineData("{1}""{0}"" a b", True, "2:a b")>
    Public Sub LaunchProcessStartsTheProgram(ByVal fullPath As String, ByVal withCredentials As Boolean, ByVal output As String)
        Dim script As String = Path.Combine(NewTempFolder(), "run.sh")
        IO.File.WriteAllText(script, "#!/bin/sh" & vbLf & "echo ""$#:$*"" > ""$0.out""" & vbLf)
        ' The script must be executable to be started directly, and WaitForExit makes sure chmod
        ' has finished first.
        Process.Start("chmod", "+x " & script).WaitForExit()
        ' {0} becomes the script path and {1} the resource string, so the second case builds the
        ' prefix, then the quoted script, then two arguments.
        fullPath = String.Format(fullPath, script, ResourceStrings.GetString(-1015028127))
        If withCredentials Then
            ProcessLauncher.LaunchProcessWithCredentials(fullPath, "albeto-no-such-user", New Security.SecureString, String.Empty)
        Else
            ProcessLauncher.LaunchProcess(fullPath)
        End If
        ' The script writes its argument count and its arguments into a file beside itself, for
        ' example "2:a b"; because the launch can return before the script has run, the test polls
        ' for up to 20 seconds.
        Assert.True(WaitFor(Function() IO.File.Exists(script & ".out") AndAlso IO.File.ReadAllText(script & ".out") = output & vbLf, 20000))
    End Sub

End Class
