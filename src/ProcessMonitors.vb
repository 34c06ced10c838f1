' Detects process starts and exits by polling Process.GetProcesses on a Windows Forms timer and
' comparing process ids with the previous poll. ProcessWatcher reports each tick's changes as
' read-only batches. ProcessTracker raises one event per process and keeps, in a dictionary, the
' Process object each process was first seen as. Neither class polls until Start is called, and
' ticks, and so events, run on the thread that handles the timer's messages.
Imports System.Collections.ObjectModel

''' <summary>
''' Watches Process(es).
''' </summary>
''' <remarks></remarks>
Public NotInheritable Class ProcessMonitors
    Public NotInheritable Class ProcessFilter
    End Class

    Public NotInheritable Class ProcessWatcher
        Public Delegate Sub ProcessesStartedHandler(ByVal processes As ReadOnlyCollection(Of Process))
        Public Delegate Sub ProcessesStoppedHandler(ByVal processes As ReadOnlyCollection(Of Process))
        Public Event ProcessesStarted As ProcessesStartedHandler
        Public Event ProcessesStopped As ProcessesStoppedHandler
        ''' <summary>
        ''' Snapshot from the previous tick. It is Nothing until the first tick, which is how that
        ''' tick knows to report nothing.
        ''' </summary>
        Private knownProcesses As Process()
        Friend WithEvents tm As New System.Windows.Forms.Timer
        ''' <summary>
        ''' Watches Process(es).
        ''' </summary>
        ''' <param name="interval">The starting Interval value.</param>
        ''' <remarks></remarks>
        Sub New(Optional ByVal interval As Integer = 100)
            ' Interval is the time in milliseconds between polls; the timer is not started here.
            tm.Interval = interval
        End Sub

        Public Sub Start()
            tm.Start()
        End Sub

        Public Sub [Stop]()
            tm.Stop()
        End Sub

        ''' <summary>
        ''' The first tick only records what runs; later ticks report, by process id, what started
        ''' and what stopped since the tick before.
        ''' </summary>
        Private Sub tm_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tm.Tick
            Dim running As Process() = Process.GetProcesses()
            If knownProcesses IsNot Nothing Then
                ' A process counts as started if its id is missing from the last snapshot, and as
                ' stopped if its id is missing from this one. Example: ids {4, 8} followed by {8,
                ' 12} report 12 started and 4 stopped. Each check scans the other array, so the
                ' cost grows with the product of the two counts.
                Dim started As Process() = Array.FindAll(running, Function(p) Not Array.Exists(knownProcesses, Function(k) k.Id = p.Id))
                Dim stopped As Process() = Array.FindAll(knownProcesses, Function(k) Not Array.Exists(running, Function(p) p.Id = k.Id))
                If started.Length > 0 Then RaiseEvent ProcessesStarted(Array.AsReadOnly(started))
                If stopped.Length > 0 Then RaiseEvent ProcessesStopped(Array.AsReadOnly(stopped))
            End If
            ' The new snapshot becomes the baseline even when no event was raised.
            knownProcesses = running
        End Sub
    End Class
    Public NotInheritable Class ProcessTracker
        Public Delegate Sub ProcessStartedHandler(ByVal process As Process)
        Public Delegate Sub ProcessStoppedHandler(ByVal process As Process)
        Public Event ProcessStarted As ProcessStartedHandler
        Public Event ProcessStopped As ProcessStoppedHandler
        Private knownProcesses As Process()
        Friend WithEvents tm As New System.Windows.Forms.Timer
        ''' <summary>
        ''' Maps each process, as the Process object from the snapshot where it first appeared, to
        ''' its ProcessState. Ticks add entries and remove them as processes disappear.
        ''' </summary>
        Private Tracked As Dictionary(Of Process, ProcessState)

        ''' <summary>
        ''' Watches a Process
        ''' </summary>
        ''' <param name="interval">The starting Interval value.</param>
        ''' <remarks></remarks>
        Sub New(Optional ByVal interval As Integer = 100)
            Tracked = New Dictionary(Of Process, ProcessState)
            tm.Interval = interval
        End Sub

        Public Sub Start()
            tm.Start()
        End Sub

        Public Sub [Stop]()
            tm.Stop()
        End Sub

        ''' <summary>
        ''' The first tick only records what runs. A process is stopped with the same Process it
        ''' was started with.
        ''' </summary>
        Private Sub tm_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tm.Tick
            Dim running As Process() = Process.GetProcesses()
            For Each p As Process In running
                ' On the first tick every running process is added without an event, so processes
                ' present at Start can later raise ProcessStopped without ever having raised
                ' ProcessStarted.
                If knownProcesses Is Nothing OrElse Not Array.Exists(knownProcesses, Function(k) k.Id = p.Id) Then
                    Tracked.Add(p, New ProcessState(p.Id))
                    If knownProcesses IsNot Nothing Then RaiseEvent ProcessStarted(p)
                End If
            Next
            ' Loops over a copy of the keys, because removing from a Dictionary while enumerating
            ' it throws.
            For Each p As Process In New List(Of Process)(Tracked.Keys)
                ' Presence is judged by the state's Id rather than by the Process key, since each
                ' tick's running array holds new Process objects.
                If Not Array.Exists(running, Function(r) r.Id = Tracked(p).Id) Then
                    Tracked.Remove(p)
                    RaiseEvent ProcessStopped(p)
                End If
            Next
            knownProcesses = running
        End Sub
    End Class

End Class
