Public Class FileSearcherTests

    Private Structure ClassHint
        Public Name As String
        Public ClassName As String
    End Structure

    Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal name As IntPtr) As IntPtr
    Private Declare Function XSetClassHint Lib "libX11.so.6" (ByVal display As IntPtr, ByVal window As IntPtr, ByRef hint As ClassHint) As Integer
    Private Declare Function XCloseDisplay Lib "libX11.so.6" (ByVal display As IntPtr) As Integer

    ' Mono's X11 driver gives a control two X windows: an outer one that carries its text (WM_NAME)
    ' and, inside it, the one that is its Handle. The user32 stand-in reports X windows, so a window
    ' found by its text is the outer one.
    Private Shared Function OuterWindow(ByVal control As Control) As IntPtr
        Dim hwnd As Type = GetType(Control).Assembly.GetType("System.Windows.Forms.Hwnd")
        Return hwnd.GetProperty("WholeWindow").GetValue(hwnd.GetMethod("ObjectFromHandle").Invoke(Nothing, New Object() {control.Handle}))
    End Function

    ' Mono's forms have no class (WM_CLASS): the form gets one as a Windows program's would have.
    <Fact>
    Public Sub FindWindowsFindsShownFormByTitleAndClass()
        Dim title As String = Guid.NewGuid().ToString("N")
        Using form As New Form With {.Text = "AlbeTo " & title}
            form.Show()
            Dim display As IntPtr = XOpenDisplay(IntPtr.Zero)
            XSetClassHint(display, OuterWindow(form), New ClassHint With {.Name = "albeto", .ClassName = "AlbeToWindow"})
            XCloseDisplay(display)
            Assert.True(WaitFor(Function() FileSearcher.FindWindows("AlbeTo*", "*" & title).Count = 1))
            Assert.Equal(OuterWindow(form), FileSearcher.FindWindows("*Window", "*" & title)(0).Handle)
            Assert.Empty(FileSearcher.FindWindows("*", "*" & Guid.NewGuid().ToString("N")))
            Assert.Empty(FileSearcher.FindWindows("albeto", "*" & title))
        End Using
    End Sub

    <Fact>
    Public Sub FindWindowsRecursiveAlsoFindsChildControl()
        Dim text As String = Guid.NewGuid().ToString("N")
        Using form As New Form, button As New Button With {.Text = text}
            form.Controls.Add(button)
            form.Show()
            Assert.True(WaitFor(Function() FileSearcher.FindWindowsRecursive("*", text).Count = 1))
            Assert.Equal(OuterWindow(button), FileSearcher.FindWindowsRecursive("*", text)(0).Handle)
            Assert.Empty(FileSearcher.FindWindows("*", text))
        End Using
    End Sub

End Class
