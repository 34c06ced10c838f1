Partial Public NotInheritable Class VisualEffects

    Public Enum ColorFadeStyle
        Blink
        Once
    End Enum

    ''' <summary>
    ''' One step from c towards t: each channel moves by at most 5.
    ''' </summary>
    Private Shared Function StepTo(ByVal c As Color, ByVal t As Color) As Color
        Dim one = Function(a As Integer, b As Integer) a + Math.Max(-5, Math.Min(5, b - a))
        Return Color.FromArgb(one(c.A, t.A), one(c.R, t.R), one(c.G, t.G), one(c.B, t.B))
    End Function

    Partial Public NotInheritable Class ObjectColorFade
        ''' <summary>
        ''' Sets the object's ForeColor to the first colour and fades it to the second.
        ''' </summary>
        Public Sub Start()
            m_Target.ForeColor = m_FromColor
            m_InAction = False
            m_Timer.Start()
        End Sub

        Public Sub [Stop]()
            m_Timer.Stop()
        End Sub

        ' m_InAction is set while fading back to the first colour. Blink turns back at each end,
        ' Once stops at the second colour.
        Private Sub FadeTick(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As Color = If(m_InAction, m_FromColor, m_ToColor)
            m_Target.ForeColor = StepTo(m_Target.ForeColor, target)
            If m_Target.ForeColor.ToArgb() <> target.ToArgb() Then Exit Sub
            If m_Style = ColorFadeStyle.Blink Then m_InAction = Not m_InAction Else m_Timer.Stop()
        End Sub
    End Class

    Partial Public NotInheritable Class ControlHoverFade
        Private m_Back As Boolean

        ' m_InAction is set while the mouse is on the control, m_Back while Blink fades back.
        Private Sub FadeTick(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As Color = If(m_InAction And Not m_Back, m_FromColor, m_ToColor)
            m_Control.BackColor = StepTo(m_Control.BackColor, target)
            If m_Control.BackColor.ToArgb() <> target.ToArgb() Then Exit Sub
            If m_InAction And m_Style = ColorFadeStyle.Blink Then m_Back = Not m_Back Else m_Timer.Stop()
        End Sub

        Private Sub Control_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
            m_InAction = True
            m_Back = False
            m_Timer.Start()
        End Sub

        Private Sub Control_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
            m_InAction = False
            m_Timer.Start()
        End Sub
    End Class

End Class
