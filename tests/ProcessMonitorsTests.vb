''' <summary>
''' Checks that both process monitors report a freshly started child process once when it starts and
''' once when it exits, using one shared helper that drives each monitor on a real form's message
''' loop. The watcher raises events that carry lists of processes, while the tracker raises one
''' event per process. Each test gathers what the events carry into lists that the helper polls.
''' Each test also stops its monitor in Finally, so the monitor is stopped even when an assertion
''' fails.
''' </summary>
Public Class ProcessMonitorsTests

    ' Starts the monitor on a shown form's message loop, lets its first tick record what runs, then
    ' runs `sleep 2` and waits until the monitor has reported it started and stopped. Gives its id.
    Private Shared Function ReportsChild(ByVal start As Action, ByVal started As List(Of Process), ByVal stopped As List(Of Process)) As Integer
        Using form As New Form
            form.Show()
            Dim before As New List(Of Integer)
            For Each p As Process In Process.GetProcesses()
                before.Add(p.Id)
            Next
            start()
            ' The condition never holds, so WaitFor runs to its timeout and returns False; the
            ' result is ignored, and the call only pumps messages for a second before the child
            ' exists.
            WaitFor(Function() False, 1000)
            Using child As Process = Process.Start(New ProcessStartInfo("sleep", "2") With {.UseShellExecute = False})
                Assert.True(WaitFor(Function() started.Exists(Function(p) p.Id = child.Id), 10000))
                Assert.True(WaitFor(Function() stopped.Exists(Function(p) p.Id = child.Id), 15000))
                ' No process that was running before the monitor started may appear as started, so
                ' an initial snapshot is never mistaken for new processes.
                Assert.False(started.Exists(Function(p) before.Contains(p.Id)))
                Return child.Id
            End Using
        End Using
    End Function

    <Fact>
    Public Sub WatcherReportsAChildStartedAndStopped()
        Dim watcher As New ProcessMonitors.ProcessWatcher()
        Dim started As New List(Of Process), stopped As New List(Of Process)
        AddHandler watcher.ProcessesStarted, Sub(ps) started.AddRange(ps)
        AddHandler watcher.ProcessesStopped, Sub(ps) stopped.AddRange(ps)
        Try
            ReportsChild(AddressOf watcher.Start, started, stopped)
        Finally
            watcher.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub TrackerReportsAChildStartedAndStoppedAsOneProcess()
        Dim tracker As New ProcessMonitors.ProcessTracker()
        Dim started As New List(Of Process), stopped As New List(Of Process)
        AddHandler tracker.ProcessStarted, Sub(p) started.Add(p)
        AddHandler tracker.ProcessStopped, Sub(p) stopped.Add(p)
        Dim id As Integer
        Try
            id = ReportsChild(AddressOf tracker.Start, started, stopped)
        Finally
            tracker.Stop()
        End Try
        ' The same Process comes with both events.
        Assert.Contains(stopped.Find(Function(p) p.Id = id), started)
    End Sub

End Class
