Imports System.Collections.ObjectModel

''' <summary>
''' Watches Process(es).
''' </summary>
''' <remarks></remarks>
Public NotInheritable Class ProcessMonitors
    Public NotInheritable Class ProcessFilter
    End Class

    Public NotInheritable Class ProcessWatcher
        ''' <summary>
        ''' ProcessWatcher reports processes in batches, while ProcessTracker reports one process
        ''' per event.
        ''' </summary>
        Public Delegate Sub ProcessesStartedHandler(ByVal processes As ReadOnlyCollection(Of Process))
        Public Delegate Sub ProcessesStoppedHandler(ByVal processes As ReadOnlyCollection(Of Process))
        Public Event ProcessesStarted As ProcessesStartedHandler
        Public Event ProcessesStopped As ProcessesStoppedHandler
        Private knownProcesses As Process()
        Friend WithEvents tm As New System.Windows.Forms.Timer
        ''' <summary>
        ''' Watches Process(es).
        ''' </summary>
        ''' <param name="interval">The starting Interval value.</param>
        ''' <remarks></remarks>
        Sub New(Optional ByVal interval As Integer = 100)
            ' The timer is only given its interval here and is not started.
            tm.Interval = interval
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
        ''' Keyed by Process instance, each with its own ProcessState.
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
    End Class

End Class
