Partial Public NotInheritable Class VisualEffects

    Public Enum ColorFadeStyle
        Blink
        Once
    End Enum

    Partial Public NotInheritable Class ObjectColorFade
        Private Sub DoElementTick_List(ByVal sender As Object, ByVal e As EventArgs)
        End Sub
    End Class

    Partial Public NotInheritable Class ControlHoverFade
        Private Sub DoSenderElementTick_List(ByVal sender As Object, ByVal e As EventArgs)
        End Sub

        Private Sub PictureBox_MouseEnter_List(ByVal sender As Object, ByVal e As EventArgs)
        End Sub

        Private Sub PictureBox_MouseLeave_List(ByVal sender As Object, ByVal e As EventArgs)
        End Sub
    End Class

End Class
