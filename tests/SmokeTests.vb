Public Class SmokeTests
    <Fact>
    Public Sub LauncherFormShows()
        Using form As New LauncherForm
            form.Show()
            Assert.True(WaitFor(Function() form.Visible))
        End Using
    End Sub
End Class
