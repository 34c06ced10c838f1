' Attaches mouse-driven visual effects to a control. Each nested effect stores the control and its
' colours, runs one of its handlers once during construction, then subscribes handlers to the
' control's events. The control passed in must not be Nothing, because its events are subscribed
' in the constructor.
Imports System.Drawing
Imports System.Windows.Forms

Partial Public NotInheritable Class ControlEffects

    Partial Public NotInheritable Class HoverColorEffect

        Private bar As Control

        Private First As Color
        Private Second As Color

        Private Left As Bitmap
        Private Mid As Bitmap
        Private Right As Bitmap

        Public Sub New(ByVal bar As Control, ByVal First As Color, ByVal Second As Color)
            Me.bar = bar
            Me.First = First
            Me.Second = Second
            ' Runs ClearBar before any event fires; the same handler later serves MouseLeave and
            ' MouseUp, while MouseDown and MouseEnter go to HighlightBar.
            ClearBar()
            AddHandler Me.bar.MouseDown, AddressOf HighlightBar
            AddHandler Me.bar.MouseEnter, AddressOf HighlightBar
            AddHandler Me.bar.MouseLeave, AddressOf ClearBar
            AddHandler Me.bar.MouseUp, AddressOf ClearBar
        End Sub

    End Class

    Partial Public NotInheritable Class ButtonStateEffect

        Private bar As Control

        Private firstC As Color
        Private secondC As Color
        Private thirdC As Color
        Private fourthC As Color

        Private level As Byte

        'Gradient's
        Private Left As Bitmap
        Private LeftC As Bitmap
        Private Mid As Bitmap
        Private Right As Bitmap

        Public Sub New(ByVal bar As Control, ByVal First As Color, ByVal Second As Color, ByVal Third As Color, ByVal Fourth As Color, ByVal level As Byte)

            'Save the variables

            Me.bar = bar
            Me.firstC = First
            Me.secondC = Second
            Me.thirdC = Third
            Me.fourthC = Fourth

            Me.level = level

            'Create
            MakeGradient()

            ' MouseDown and EnabledChanged share MakeBusy, while MouseEnter and MouseUp rerun
            ' MakeGradient, the call the constructor makes first.
            AddHandler Me.bar.MouseDown, AddressOf MakeBusy
            AddHandler Me.bar.MouseEnter, AddressOf MakeGradient
            AddHandler Me.bar.MouseLeave, AddressOf MakeLeave
            AddHandler Me.bar.MouseUp, AddressOf MakeGradient

            AddHandler Me.bar.EnabledChanged, AddressOf MakeBusy

        End Sub

    End Class

    Public NotInheritable Class EffectPlaceholder

        Public Sub New()
        End Sub

    End Class

End Class
