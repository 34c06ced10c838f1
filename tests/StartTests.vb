''' <summary>
''' Checks start-up and file housekeeping. Showing the launcher form must delete the previous log,
''' and a left-button press on it must start a background worker that removes the version files. The
''' temp file manager's create, exists, list and delete calls are run against both the version
''' folder and a named folder. The drag tests capture the native calls each drag route makes and
''' compare them with the expected ones.
''' </summary>
Public Class StartTests
    Private Shared Function FileNameOf(ByVal path As String) As String
        ' Splits on either separator, so paths built with backslashes or with slashes both give
        ' their last part.
        Return path.Substring(path.LastIndexOfAny({"\"c, "/"c}) + 1)
    End Function

    <Fact>
    Public Sub StartRemovesLastLogAndPressStartsWorkerThatClearsVersionFiles()
        ' Built from the application folder, the log name and two resource strings; a file is
        ' written there so that its removal on show can be seen.
        Dim log As String = Global.AlbeTo.My.Application.Info.DirectoryPath & ResourceStrings.GetString(-1015029565) & FileNames.LogName & ResourceStrings.GetString(-1015029557)
        File.WriteAllText(log, "last run")
        Dim versionFiles() As String = {TempFileManager.CreateUniqueFile(8), TempFileManager.CreateUniqueFile(8)}
        Dim form As LauncherForm = FileNames.MainForm
        Try
            form.Show()
            Assert.True(WaitFor(Function() form.Visible))
            Assert.False(File.Exists(log))
            ' A left press at 20,20 on the form is what starts the worker.
            Raise(form, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 20, 20, 0))
            ' The worker runs on its own thread, so the test waits both for the files to disappear
            ' and for IsBusy to become False.
            Assert.True(WaitFor(Function() Not versionFiles.Any(AddressOf File.Exists) AndAlso Not form.Worker.IsBusy, 10000))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub VersionFolderFilesAreCreatedListedAndDeleted()
        ' The folder is removed together with its contents, so CreateUniqueFile below must work
        ' without it.
        Directory.Delete(TempFileManager.GetVersionDirectory(), True) ' a fresh machine: no files subfolder yet
        Dim created As String = TempFileManager.CreateUniqueFile(8)
        Assert.True(File.Exists(created))
        Assert.True(TempFileManager.DataFileExists(FileNameOf(created)))
        Assert.True(TempFileManager.DeleteFileByMode(FileNameOf(created), TempFileManager.DeleteMode.fileNameOnly))
        Assert.False(File.Exists(created))
        created = TempFileManager.CreateUniqueFile(8)
        File.WriteAllText(created & ".txt", "")
        Assert.Equal({FileNameOf(created)}, TempFileManager.GetVersionFiles().Select(AddressOf FileNameOf))
        ' The listing above left out the .txt file, and the delete leaves it in place too; only
        ' the created file goes, and the call gives 0.
        Assert.Equal(0, TempFileManager.DeleteVersionFiles())
        Assert.False(File.Exists(created))
        Assert.True(File.Exists(created & ".txt"))
    End Sub

    <Fact>
    Public Sub FolderFilesAreCreatedListedAndDeletedUnderCleanedName()
        Dim folder As String = "sk" & ChrW(0) & "in" ' the invalid character is stripped: the folder is "skin"
        ' The folder is cleared under its cleaned name, which is where the created files end up.
        Directory.Delete(TempFileManager.GetDirectoryFor("skin"), True)
        Dim created As String = TempFileManager.CreateUniqueFileIn(folder, 8)
        Assert.True(File.Exists(created))
        Assert.True(TempFileManager.ExistsInDirectory(FileNameOf(created), "skin"))
        Assert.True(TempFileManager.DeleteFileIn(FileNameOf(created), folder, TempFileManager.DeleteMode.fileNameOnly))
        Assert.False(File.Exists(created))
        created = TempFileManager.CreateUniqueFileIn(folder, 8)
        Assert.Equal({FileNameOf(created)}, TempFileManager.GetFilesFor(folder).Select(AddressOf FileNameOf))
        Assert.Equal(0, TempFileManager.DeleteFilesIn(folder))
        Assert.False(File.Exists(created))
    End Sub

    <Theory>
    <InlineData("DragWindow", 2)>
    <InlineData("DragControl", 2)>
    <InlineData("DragWindowArea", 17)>
    <InlineData("DragControlArea", 12)>
    Public Sub DragReachesUser32WithHitTestCode(ByVal route As String, ByVal code As Integer)
        Using form As New Form
            form.Show()
            ' The window routes take the handle as a 32-bit integer; the control routes take the
            ' form itself.
            Dim hwnd As Integer = form.Handle.ToInt32
            Dim err As String = NativeStandardError(Sub()
                                                  Select Case route
                                                      Case "DragWindow" : WindowDrag.DragWindow(hwnd)
                                                      Case "DragControl" : WindowDrag.DragControl(form)
                                                      Case "DragWindowArea" : WindowDrag.DragWindowArea(hwnd, WindowDrag.HitArea.BottomRight)
                                                      Case "DragControlArea" : WindowDrag.DragControlArea(form, WindowDrag.HitArea.Top)
                                                  End Select
                                              End Sub)
            ' Every route releases mouse capture and then sends message 161 to the form's handle
            ' with the case's hit-test code; the window and control routes give the same code.
            Assert.Equal("user32: ReleaseCapture()|user32: SendMessageA(" & hwnd & ", 161, " & code & ")|", err)
        End Using
    End Sub
End Class
