''' <summary>
''' Groups two nested classes, each holding a private thread field plus start and stop callbacks
''' whose delegates receive the owning instance; neither class assigns or runs them here.
''' </summary>
Public NotInheritable Class ThreadHelpers
    Public NotInheritable Class ThreadRunner
        Private workerThread As Threading.Thread
        Public Delegate Sub StartHandler(ByVal runner As ThreadRunner)
        Private startCallback As StartHandler
        Public Delegate Sub StopHandler(ByVal runner As ThreadRunner)
        Private stopCallback As StopHandler
    End Class
    Public NotInheritable Class ThreadMonitor
        Private monitorThread As Threading.Thread
        Public Delegate Sub StartHandler(ByVal monitor As ThreadMonitor)
        Private startCallback As StartHandler
        Public Delegate Sub StopHandler(ByVal monitor As ThreadMonitor)
        Private stopCallback As StopHandler
    End Class
End Class
