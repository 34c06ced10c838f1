Imports System.Drawing.Drawing2D

Partial Public NotInheritable Class VisualEffects

    Partial Public NotInheritable Class ObjectColorFade
        Private m_Color As Object
        Private m_ColUsed As Color
        Private m_ColUsual As Color
        Private m_Interval As Integer
        Private m_Timer As Timer
        Private m_InAction As Boolean
        Private m_Status As ColorFadeStyle

        ''' <summary>
        ''' i is the timer interval and must be at least 1, since the Interval setter rejects
        ''' smaller values. The timer starts off, and the tick handler is attached once here.
        ''' </summary>
        Public Sub New(ByVal lb As Object, ByVal cfm As Color, ByVal cto As Color, ByVal i As Integer, Optional ByVal sts As ColorFadeStyle = ColorFadeStyle.Blink)
            m_Color = lb
            m_ColUsed = cfm
            m_ColUsual = cto
            m_Interval = i
            m_Timer = New Timer
            m_Timer.Enabled = False
            m_Timer.Interval = m_Interval
            m_InAction = False
            m_Status = sts
            AddHandler m_Timer.Tick, AddressOf DoElementTick_List
        End Sub
    End Class

    Partial Public NotInheritable Class ControlHoverFade
        Private m_Contr As Windows.Forms.Control
        Private m_ColUsed As Color
        Private m_ColUsual As Color
        Private m_Interval As Integer
        Private m_Timer As Timer
        Private m_InAction As Boolean
        Private m_Status As ColorFadeStyle

        ''' <summary>
        ''' Hooking the control's MouseEnter and MouseLeave keeps this object reachable as long as
        ''' the control is. i must be at least 1 for the timer.
        ''' </summary>
        Public Sub New(ByVal c As Windows.Forms.Control, ByVal cfm As Color, ByVal cto As Color, ByVal i As Integer, Optional ByVal sts As ColorFadeStyle = ColorFadeStyle.Blink)
            m_Contr = c
            m_ColUsed = cfm
            m_ColUsual = cto
            m_Interval = i
            m_Timer = New Timer
            m_Timer.Enabled = False
            m_Timer.Interval = m_Interval
            m_InAction = False
            m_Status = sts
            AddHandler m_Timer.Tick, AddressOf DoSenderElementTick_List
            AddHandler m_Contr.MouseLeave, AddressOf PictureBox_MouseLeave_List
            AddHandler m_Contr.MouseEnter, AddressOf PictureBox_MouseEnter_List
        End Sub
    End Class

End Class
