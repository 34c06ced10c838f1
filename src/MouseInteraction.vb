' Attaches mouse handling to Windows Forms controls. A DragTracker records a target control's
' starting bounds and pointer offsets, then subscribes to its mouse events. A CursorOverlay keeps
' an image with its hotspot and bounds in one OverlayState value and reacts to the owner's
' movement and repaints.
Option Strict Off
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Partial Public NotInheritable Class MouseInteraction

    Partial Public NotInheritable Class DragTracker
        Private m_OffsetX, m_OffsetY As Integer
        Private m_Target As Control
        Private m_Constrain As Boolean
        ''' <summary>
        ''' These hold the target's bounds as they were when the tracker was built, giving a fixed
        ''' starting geometry.
        ''' </summary>
        Private m_StartLeft, m_StartTop, m_StartWidth, m_StartHeight As Integer
        Private m_Active As Boolean = True
        Public Sub New(ByVal offsetX As Integer, ByVal offsetY As Integer, ByVal target As Control, ByVal constrain As Boolean)
            m_OffsetX = offsetX
            m_OffsetY = offsetY
            m_Target = target
            m_Constrain = constrain
            m_StartLeft = m_Target.Left
            m_StartTop = m_Target.Top
            m_StartWidth = m_Target.Width
            m_StartHeight = m_Target.Height
            ' Each AddHandler makes the target's event keep this tracker reachable for as long as
            ' the target is.
            AddHandler m_Target.MouseMove, AddressOf ThisControl_MouseMove
            AddHandler m_Target.MouseLeave, AddressOf ThisControl_MouseLeave
            AddHandler m_Target.MouseDown, AddressOf ThisControl_MouseDown
            ' MouseUp shares the MouseLeave handler, so releasing the button and leaving the
            ' control run the same code.
            AddHandler m_Target.MouseUp, AddressOf ThisControl_MouseLeave
        End Sub
    End Class

    Partial Public NotInheritable Class CursorOverlay
        Public Structure OverlayState
            Public Image As Bitmap
            Public HotspotX, HotspotY, Width, Height, Left, Top As Integer
            Public Owner As Control
        End Structure

        Dim m_LastX, m_LastY, m_HotspotX, m_HotspotY As Integer
        Dim m_State As OverlayState

        Public Sub New( _
            ByVal owner As Control, _
            ByVal bmp As Bitmap, _
            ByVal hotspotX As Integer, _
            ByVal hotspotY As Integer, _
            ByVal width As Integer, _
            ByVal height As Integer, _
            ByVal left As Integer, _
            ByVal top As Integer _
        )
            m_State.Owner = owner
            m_State.Image = bmp
            m_State.Width = width
            m_State.Height = height
            m_State.Left = left
            m_State.Top = top
            m_State.HotspotX = hotspotX
            m_State.HotspotY = hotspotY
            m_HotspotX = hotspotX
            m_HotspotY = hotspotY
            AddHandler m_State.Owner.MouseMove, AddressOf ThisControl_Event
            ' One handler serves both MouseMove and Paint, so it runs on pointer movement and on
            ' each repaint of the owner.
            AddHandler m_State.Owner.Paint, AddressOf ThisControl_Event
        End Sub
    End Class

End Class
