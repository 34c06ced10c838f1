Partial Public NotInheritable Class FadeController

    ''' <summary>
    ''' The interval of each fade tick in milliseconds.
    ''' </summary>
    Public Enum FadeDuration
        Fast = 10
        Normal = 25
        Slow = 50
    End Enum

    Public Enum Direction
        Horizontal
        Vertical
        Both
    End Enum

End Class
