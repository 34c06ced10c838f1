Partial Public NotInheritable Class WindowDrag
    ''' <summary>
    ''' The hit-test codes WM_NCLBUTTONDOWN takes: which part of the window is dragged.
    ''' </summary>
    Public Enum HitArea
        Caption = 2
        Left = 10
        Right = 11
        Top = 12
        TopLeft = 13
        TopRight = 14
        Bottom = 15
        BottomLeft = 16
        BottomRight = 17
    End Enum
End Class
