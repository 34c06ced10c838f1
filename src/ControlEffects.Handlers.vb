Imports System.Drawing.Drawing2D

Partial Public NotInheritable Class ControlEffects

    ''' <summary>
    ''' Sets the bar's background to Mid, the bar's size filled with b, with Left (a to b over edge
    ''' pixels) drawn at its left end and Right (b back to a) at its right end.
    ''' </summary>
    Private Shared Sub PaintBar(ByVal bar As Control, ByVal edge As Integer, ByVal a As Color, ByVal b As Color, ByRef Left As Bitmap, ByRef Mid As Bitmap, ByRef Right As Bitmap)
        Left = Gradient(edge, bar.Height, a, b)
        Right = Gradient(edge, bar.Height, b, a)
        Mid = Gradient(bar.Width, bar.Height, b, b)
        Using g As Graphics = Graphics.FromImage(Mid)
            g.DrawImage(Left, 0, 0)
            g.DrawImage(Right, bar.Width - Right.Width, 0)
        End Using
        bar.BackgroundImage = Mid
    End Sub

    Private Shared Function Gradient(ByVal w As Integer, ByVal h As Integer, ByVal a As Color, ByVal b As Color) As Bitmap
        Gradient = New Bitmap(Math.Max(w, 1), Math.Max(h, 1))
        Using g As Graphics = Graphics.FromImage(Gradient), brush As New LinearGradientBrush(New Rectangle(0, 0, Gradient.Width, Gradient.Height), a, b, LinearGradientMode.Horizontal)
            g.FillRectangle(brush, 0, 0, Gradient.Width, Gradient.Height)
        End Using
    End Function

    Partial Public NotInheritable Class HoverColorEffect
        ' First at both ends of the bar, Second in its middle.
        Private Sub HighlightBar()
            PaintBar(bar, bar.Width \ 2, First, Second, Left, Mid, Right)
        End Sub

        Private Sub ClearBar()
            bar.BackgroundImage = Nothing
        End Sub
    End Class

    Partial Public NotInheritable Class ButtonStateEffect
        ' The ends fade over level pixels. LeftC keeps the resting look for MakeLeave.
        Private Sub MakeGradient()
            PaintBar(bar, level, firstC, secondC, Left, Mid, Right)
            LeftC = Mid
        End Sub

        Private Sub MakeBusy()
            PaintBar(bar, level, thirdC, fourthC, Left, Mid, Right)
        End Sub

        Private Sub MakeLeave()
            bar.BackgroundImage = LeftC
        End Sub
    End Class

End Class
