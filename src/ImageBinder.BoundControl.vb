Partial Public NotInheritable Class ImageBinder
    Public Enum BindMode
        Image
        BackgroundImage
    End Enum
End Class

''' <summary>
''' Shows one image per state on a control: Hover as the mouse enters or is released, Pressed as
''' it is pressed, Normal as it leaves or the control is enabled, Disabled as it is disabled.
''' A state with no image shows the Normal one.
''' </summary>
Public NotInheritable Class BoundControl

    Public NotInheritable Class State
        Friend Image As Image
        Friend BackgroundImage As Image
        Friend ShowOn As BoundControl

        Public Sub SetImage(ByVal img As Image)
            Image = img
            If ShowOn IsNot Nothing Then ShowOn.Show(Me)
        End Sub

        Public Sub SetBackgroundImage(ByVal img As Image)
            BackgroundImage = img
            If ShowOn IsNot Nothing Then ShowOn.Show(Me)
        End Sub
    End Class

    Public NotInheritable Class StateSet
        Friend m_Normal As New State, m_Hover As New State, m_Pressed As New State, m_Disabled As New State

        Public Function Normal() As State
            Return m_Normal
        End Function

        Public Function Hover() As State
            Return m_Hover
        End Function

        Public Function Pressed() As State
            Return m_Pressed
        End Function

        Public Function Disabled() As State
            Return m_Disabled
        End Function
    End Class

    Private m_Target As Object
    Private m_States As New StateSet

    ''' <summary>
    ''' With showNormalNow the Normal state's images go to the control as soon as they are set;
    ''' otherwise the control keeps what it shows until its first event.
    ''' </summary>
    Public Sub New(ByVal target As Object, ByVal showNormalNow As Boolean)
        m_Target = target
        If showNormalNow Then m_States.m_Normal.ShowOn = Me

        ' The handlers are never removed, so the control keeps this object alive.
        Dim c As Control = target
        AddHandler c.MouseEnter, Sub() Show(m_States.m_Hover)
        AddHandler c.MouseLeave, Sub() Show(m_States.m_Normal)
        AddHandler c.MouseDown, Sub() Show(m_States.m_Pressed)
        AddHandler c.MouseUp, Sub() Show(m_States.m_Hover)
        AddHandler c.EnabledChanged, Sub() Show(If(c.Enabled, m_States.m_Normal, m_States.m_Disabled))
    End Sub

    Public Function States() As StateSet
        Return m_States
    End Function

    Private Sub Show(ByVal s As State)
        If s.Image Is Nothing And s.BackgroundImage Is Nothing Then s = m_States.m_Normal
        If s.Image IsNot Nothing Then m_Target.Image = s.Image
        If s.BackgroundImage IsNot Nothing Then m_Target.BackgroundImage = s.BackgroundImage
    End Sub

End Class
