Partial Public NotInheritable Class MouseInteraction

    Partial Public NotInheritable Class DragTracker
        Private Sub ThisControl_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        End Sub

        Private Sub ThisControl_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        End Sub

        Private Sub ThisControl_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        End Sub
    End Class

    Partial Public NotInheritable Class CursorOverlay
        Private Sub ThisControl_Event(ByVal sender As Object, ByVal e As EventArgs)
        End Sub
    End Class

End Class
