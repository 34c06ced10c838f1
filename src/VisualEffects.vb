Imports System.Drawing.Drawing2D

Partial Public NotInheritable Class VisualEffects

    Partial Public NotInheritable Class ObjectColorFade
        Private m_Target As Object
        Private m_FromColor As Color
        Private m_ToColor As Color
        Private m_Interval As Integer
        Private m_Timer As Timer
        Private m_InAction As Boolean
        Private m_Style As ColorFadeStyle

        ''' <summary>
        ''' interval is the timer's and must be at least 1, since the Interval setter rejects
        ''' smaller values. The timer starts off, and the tick handler is attached once here.
        ''' </summary>
        Public Sub New(ByVal target As Object, ByVal fromColor As Color, ByVal toColor As Color, ByVal interval As Integer, Optional ByVal style As ColorFadeStyle = ColorFadeStyle.Blink)
            m_Target = target
            m_FromColor = fromColor
            m_ToColor = toColor
            m_Interval = interval
            m_Timer = New Timer
            m_Timer.Enabled = False
            m_Timer.Interval = m_Interval
            m_InAction = False
            m_Style = style
            AddHandler m_Timer.Tick, AddressOf FadeTick
        End Sub
    End Class

    Partial Public NotInheritable Class ControlHoverFade
        Private m_Control As Windows.Forms.Control
        Private m_FromColor As Color
        Private m_ToColor As Color
        Private m_Interval As Integer
        Private m_Timer As Timer
        Private m_InAction As Boolean
        Private m_Style As ColorFadeStyle

        ''' <summary>
        ''' Hooking the control's MouseEnter and MouseLeave keeps this object reachable as long as
        ''' the control is. interval must be at least 1 for the timer.
        ''' </summary>
        Public Sub New(ByVal control As Windows.Forms.Control, ByVal fromColor As Color, ByVal toColor As Color, ByVal interval As Integer, Optional ByVal style As ColorFadeStyle = ColorFadeStyle.Blink)
            m_Control = control
            m_FromColor = fromColor
            m_ToColor = toColor
            m_Interval = interval
            m_Timer = New Timer
            m_Timer.Enabled = False
            m_Timer.Interval = m_Interval
            m_InAction = False
            m_Style = style
            AddHandler m_Timer.Tick, AddressOf FadeTick
            AddHandler m_Control.MouseLeave, AddressOf Control_MouseLeave
            AddHandler m_Control.MouseEnter, AddressOf Control_MouseEnter
        End Sub
    End Class

End Class
