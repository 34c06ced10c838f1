Partial Public NotInheritable Class MouseInteraction

    Partial Public NotInheritable Class DragTracker
        ' The point in the target where the button went down.
        Private m_DownX, m_DownY As Integer

        Private Sub ThisControl_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
            m_DownX = e.X
            m_DownY = e.Y
            m_Active = True
        End Sub

        ''' <summary>
        ''' Keeps the pressed point under the mouse. With m_Constrain the target stays inside its
        ''' start bounds grown by the offsets on each side.
        ''' </summary>
        Private Sub ThisControl_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
            If Not m_Active Or e.Button <> MouseButtons.Left Then Exit Sub
            Dim x As Integer = m_Target.Left + e.X - m_DownX
            Dim y As Integer = m_Target.Top + e.Y - m_DownY
            If m_Constrain Then
                Dim area As Rectangle = Rectangle.Inflate(New Rectangle(m_StartLeft, m_StartTop, m_StartWidth, m_StartHeight), m_OffsetX, m_OffsetY)
                x = Math.Max(area.Left, Math.Min(x, area.Right - m_Target.Width))
                y = Math.Max(area.Top, Math.Min(y, area.Bottom - m_Target.Height))
            End If
            m_Target.Location = New Point(x, y)
        End Sub

        Private Sub ThisControl_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
            m_Active = False
        End Sub
    End Class

    Partial Public NotInheritable Class CursorOverlay
        ''' <summary>
        ''' MouseMove keeps the point and repaints the owner; Paint draws the image there, less its
        ''' hotspot.
        ''' </summary>
        Private Sub ThisControl_Event(ByVal sender As Object, ByVal e As EventArgs)
            If TypeOf e Is PaintEventArgs Then
                CType(e, PaintEventArgs).Graphics.DrawImage(m_State.Image, m_LastX - m_HotspotX, m_LastY - m_HotspotY, m_State.Width, m_State.Height)
            Else
                m_LastX = CType(e, MouseEventArgs).X
                m_LastY = CType(e, MouseEventArgs).Y
                m_State.Owner.Invalidate()
            End If
        End Sub
    End Class

End Class
