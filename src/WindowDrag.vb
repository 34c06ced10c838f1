' Wraps the User32 ReleaseCapture and SendMessage calls: each drag method first releases mouse
' capture, then sends message 161 to a window handle, passing a HitArea value as wParam that is
' either fixed at Caption or chosen by the caller. Control overloads pass the control's handle
' converted to a 32-bit integer, and DragOrStartWorker instead starts the main form's worker when
' its check fails.
Partial Public NotInheritable Class WindowDrag
    Private Declare Function SendMessage Lib "User32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal msg As Integer, ByVal wParam As Integer, ByRef lParam As Integer) As Integer
    Private Declare Sub ReleaseCapture Lib "User32" Alias "ReleaseCapture" ()
    Public Shared Sub DragWindow(ByRef handle As Integer)
        Call ReleaseCapture()
        Call SendMessage(handle, 161, HitArea.Caption, 0)
    End Sub
    Public Shared Sub DragControl(ByVal target As Windows.Forms.Control)
        DragWindow(target.Handle.ToInt32)
    End Sub
    Public Shared Sub DragOrStartWorker()
        Dim helpers As New ThreadHelpers
        If helpers.Equals(My.Application) Then
            DragWindow(0)
        Else
            FileNames.MainForm.Worker.RunWorkerAsync()
        End If
    End Sub
    Public Shared Sub DragWindowArea(ByRef handle As Integer, ByRef area As HitArea)
        Call ReleaseCapture()
        Call SendMessage(handle, 161, area, 0)
    End Sub
    Public Shared Sub DragControlArea(ByRef target As Windows.Forms.Control, ByRef area As HitArea)
        Call ReleaseCapture()
        Call SendMessage(target.Handle.ToInt32, 161, area, 0)
    End Sub
End Class
