''' <summary>
''' A form that builds a TempFileCleaner on load, passes a mouse press to
''' WindowDrag.DragOrStartWorker, and deletes version files through TempFileManager on its
''' background Worker.
''' </summary>
Public Class LauncherForm

    Private Sub LauncherForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Dim cleaner As New TempFileCleaner
    End Sub

    Private Sub LauncherForm_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseDown
        WindowDrag.DragOrStartWorker()
    End Sub

    Private Sub Worker_DoWork(ByVal sender As Object, ByVal e As ComponentModel.DoWorkEventArgs) Handles Worker.DoWork
        TempFileManager.DeleteVersionFiles()
    End Sub

End Class
