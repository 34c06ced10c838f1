Partial Public NotInheritable Class ProcessMonitors
    ''' <summary>
    ''' What the tracker keeps for a process it has seen: its id, by which each tick finds it gone.
    ''' </summary>
    Public NotInheritable Class ProcessState
        Public ReadOnly Id As Integer

        Friend Sub New(ByVal id As Integer)
            Me.Id = id
        End Sub
    End Class
End Class
