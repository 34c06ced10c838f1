Partial Public NotInheritable Class ProcessMonitors
    Public NotInheritable Class ProcessState
    End Class
End Class
