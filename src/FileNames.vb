''' <summary>
''' Names the program shares between its parts: the log file's name and the open main form.
''' </summary>
Public NotInheritable Class FileNames
    Public Const LogName As String = "AlbeTo"

    Friend Shared ReadOnly Property MainForm As LauncherForm
        Get
            Return My.Forms.LauncherForm
        End Get
    End Property
End Class
