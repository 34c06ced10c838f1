''' <summary>
''' Tests drive the effect classes by raising their controls' events through Raise and polling the
''' outcome with WaitFor. Shown hosts each control on a visible form, and Near samples background
''' gradients. Mouse and paint events are raised directly, so each assertion checks the state
''' reached right after a handler runs. The fade tests use one FadeController per test and check
''' callbacks, final opacity and visibility, including two fades at once and StopAnimations freezing
''' everything. Colour fades follow VisualEffects.StepTo, which moves each channel by at most 5 per
''' tick.
''' </summary>
Public Class EffectsTests

    ''' <summary>
    ''' One click with wheel delta zero; x and y are in the coordinates of the control the event is
    ''' raised on.
    ''' </summary>
    Private Shared Function Mouse(ByVal b As MouseButtons, ByVal x As Integer, ByVal y As Integer) As MouseEventArgs
        Return New MouseEventArgs(b, 1, x, y, 0)
    End Function

    ''' <summary>
    ''' Hosts c on a 300 by 200 form and waits until it is visible before any event is raised; the
    ''' caller's Using disposes the form along with c.
    ''' </summary>
    Private Shared Function Shown(ByVal c As Control) As Form
        Dim f As New Form With {.ClientSize = New Size(300, 200)}
        f.Controls.Add(c)
        f.Show()
        Assert.True(WaitFor(Function() f.Visible))
        Return f
    End Function

    ' The background pixel at x, compared with c allowing for gradient rounding.
    Private Shared Function Near(ByVal bar As Control, ByVal x As Integer, ByVal c As Color) As Boolean
        Dim p As Color = CType(bar.BackgroundImage, Bitmap).GetPixel(x, bar.Height \ 2)
        ' Alpha is not compared, and the summed RGB distance must stay under 100, so (200,30,0)
        ' still counts as red: 55 + 30 + 0 = 85.
        Return Math.Abs(CInt(p.R) - c.R) + Math.Abs(CInt(p.G) - c.G) + Math.Abs(CInt(p.B) - c.B) < 100
    End Function

    <Fact>
    Public Sub HoverColorEffectHighlightsWhileMouseIsOn()
        Dim bar As New Panel With {.Size = New Size(100, 20)}
        Using Shown(bar)
            Dim effect As New ControlEffects.HoverColorEffect(bar, Color.Red, Color.Blue)
            Assert.Null(bar.BackgroundImage)
            ' Both pairs must give the same result: the first event draws red edges around a blue
            ' middle, and the second removes the background image entirely.
            For Each pair In {({"OnMouseEnter", "OnMouseLeave"}), ({"OnMouseDown", "OnMouseUp"})}
                Raise(bar, pair(0), Mouse(MouseButtons.Left, 5, 5))
                Assert.True(Near(bar, 1, Color.Red) And Near(bar, 50, Color.Blue) And Near(bar, 98, Color.Red))
                Raise(bar, pair(1), Mouse(MouseButtons.Left, 5, 5))
                Assert.Null(bar.BackgroundImage)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ButtonStateEffectFollowsMouseAndEnabled()
        Dim bar As New Button With {.Size = New Size(100, 20)}
        Using Shown(bar)
            Dim effect As New ControlEffects.ButtonStateEffect(bar, Color.Red, Color.Blue, Color.Lime, Color.Black, 10)
            ' Samples at 0 and 99 must show the first colour and those at 10 and 50 the second, so
            ' a look is a pair of colours.
            Dim looks = Function(a As Color, b As Color) Near(bar, 0, a) And Near(bar, 10, b) And Near(bar, 50, b) And Near(bar, 99, a)
            Assert.True(looks(Color.Red, Color.Blue))
            ' Pressing switches to the second pair. Leaving, or pressing and then releasing,
            ' returns to the first, and disabling shows the same pair as pressing.
            Raise(bar, "OnMouseDown", Mouse(MouseButtons.Left, 5, 5))
            Assert.True(looks(Color.Lime, Color.Black))
            Raise(bar, "OnMouseLeave")
            Assert.True(looks(Color.Red, Color.Blue))
            Raise(bar, "OnMouseDown", Mouse(MouseButtons.Left, 5, 5))
            Raise(bar, "OnMouseUp", Mouse(MouseButtons.Left, 5, 5))
            Assert.True(looks(Color.Red, Color.Blue))
            bar.Enabled = False
            Assert.True(looks(Color.Lime, Color.Black))
        End Using
    End Sub

    <Theory>
    <InlineData(VisualEffects.ColorFadeStyle.Once)>
    <InlineData(VisualEffects.ColorFadeStyle.Blink)>
    Public Sub ObjectColorFadeStepsBetweenItsColours(ByVal style As VisualEffects.ColorFadeStyle)
        Dim lb As New Label With {.ForeColor = Color.Black}
        Using Shown(lb)
            ' Start overwrites the label's black with red, so the fade begins from its first
            ' colour; red going from 255 to 205 at five per tick takes ten ticks each way.
            Dim fade As New VisualEffects.ObjectColorFade(lb, Color.Red, Color.FromArgb(205, 0, 0), 10, style)
            fade.Start()
            Assert.True(WaitFor(Function() lb.ForeColor.ToArgb() = Color.FromArgb(205, 0, 0).ToArgb()))
            ' Blink turns back to the first colour, Once stays.
            Dim back = WaitFor(Function() lb.ForeColor.ToArgb() = Color.Red.ToArgb(), 2000)
            ' Only Blink flips m_InAction at the far end and fades back to red within the two
            ' seconds; Once stops the timer at 205.
            Assert.Equal(style = VisualEffects.ColorFadeStyle.Blink, back)
            fade.Stop()
            Dim stopped As Integer = lb.ForeColor.ToArgb()
            ' A condition that never holds turns WaitFor into a plain 300 ms pause, during which a
            ' stopped fade must not step again.
            WaitFor(Function() False, 300)
            Assert.Equal(stopped, lb.ForeColor.ToArgb())
        End Using
    End Sub

    <Theory>
    <InlineData(VisualEffects.ColorFadeStyle.Once)>
    <InlineData(VisualEffects.ColorFadeStyle.Blink)>
    Public Sub ControlHoverFadeFadesToHoverColourAndBack(ByVal style As VisualEffects.ColorFadeStyle)
        Dim pb As New PictureBox With {.BackColor = Color.White}
        Using Shown(pb)
            ' The hover colour is 50 below white in green and blue, so each leg of the fade takes
            ' ten ticks of five.
            Dim fade As New VisualEffects.ControlHoverFade(pb, Color.FromArgb(255, 205, 205), Color.White, 10, style)
            Raise(pb, "OnMouseEnter")
            Assert.True(WaitFor(Function() pb.BackColor.ToArgb() = Color.FromArgb(255, 205, 205).ToArgb()))
            ' While hovered, Blink keeps going back and forth; Once stays on the hover colour.
            Dim back = WaitFor(Function() pb.BackColor.ToArgb() = Color.White.ToArgb(), 2000)
            ' Under Blink, FadeTick toggles m_Back whenever the hover colour or white is reached,
            ' so white returns while the mouse is still on; under Once the timer stops at the
            ' hover colour.
            Assert.Equal(style = VisualEffects.ColorFadeStyle.Blink, back)
            ' Leaving clears m_InAction, so the target is white whatever m_Back holds, and the
            ' timer stops once white is reached, as the pause then checks.
            Raise(pb, "OnMouseLeave")
            Assert.True(WaitFor(Function() pb.BackColor.ToArgb() = Color.White.ToArgb()))
            WaitFor(Function() False, 300)
            Assert.Equal(Color.White.ToArgb(), pb.BackColor.ToArgb())
        End Using
    End Sub

    <Theory>
    <InlineData(False, 150, 140)>
    <InlineData(True, 60, 70)>
    Public Sub DragTrackerMovesTargetWithLeftButton(ByVal constrain As Boolean, ByVal farX As Integer, ByVal farY As Integer)
        Dim target As New Panel With {.Bounds = New Rectangle(50, 60, 40, 40)}
        Using Shown(target)
            ' The target starts at (50,60), 40 square. With offsets of 10 the constrained area
            ' runs from (40,50) to (100,110), so Left may reach 60 and Top 70.
            Dim drag As New MouseInteraction.DragTracker(10, 10, target, constrain)
            Raise(target, "OnMouseDown", Mouse(MouseButtons.Left, 5, 5))
            ' Pressed at (5,5) and moved to (8,9): Left = 50 + 8 − 5 = 53 and Top = 60 + 9 − 5 =
            ' 64, inside the area either way.
            Raise(target, "OnMouseMove", Mouse(MouseButtons.Left, 8, 9))
            Assert.Equal(New Point(53, 64), target.Location)
            ' With no button held, MouseMove returns at once.
            Raise(target, "OnMouseMove", Mouse(MouseButtons.None, 20, 20))
            Assert.Equal(New Point(53, 64), target.Location)
            ' Beyond the offsets a constrained target stops at its start bounds grown by them.
            Raise(target, "OnMouseMove", Mouse(MouseButtons.Left, 102, 81))
            ' From (53,64), a move to (102,81) gives 150 and 140 unconstrained, clamped to 60 and
            ' 70 when constrained.
            Assert.Equal(New Point(farX, farY), target.Location)
            Raise(target, "OnMouseUp", Mouse(MouseButtons.Left, 5, 5))
            Raise(target, "OnMouseMove", Mouse(MouseButtons.Left, 0, 0))
            Assert.Equal(New Point(farX, farY), target.Location)
        End Using
    End Sub

    <Fact>
    Public Sub CursorOverlayDrawsImageAtMouseLessHotspot()
        Dim owner As New Panel With {.Size = New Size(100, 100)}
        Dim img As New Bitmap(4, 4), canvas As New Bitmap(100, 100)
        Graphics.FromImage(img).Clear(Color.Red)
        Using Shown(owner)
            ' The 4 by 4 red bitmap is stretched to 8 by 8 and placed at the mouse point less
            ' (2,3).
            Dim overlay As New MouseInteraction.CursorOverlay(owner, img, 2, 3, 8, 8, 0, 0)
            Raise(owner, "OnMouseMove", Mouse(MouseButtons.None, 50, 40))
            ' Painting onto a bitmap's Graphics captures what the overlay draws; a new canvas is
            ' fully transparent, so any opaque pixel came from the image.
            Raise(owner, "OnPaint", New PaintEventArgs(Graphics.FromImage(canvas), owner.ClientRectangle))
            ' Drawn over (48, 37) to (56, 45); libgdiplus blends the outermost pixel of each edge.
            Assert.Equal(Color.Red.ToArgb(), canvas.GetPixel(49, 38).ToArgb())
            Assert.Equal(Color.Red.ToArgb(), canvas.GetPixel(54, 43).ToArgb())
            ' These points lie left of and above the drawn square.
            Assert.Equal(0, canvas.GetPixel(46, 40).A)
            Assert.Equal(0, canvas.GetPixel(50, 35).A)
        End Using
    End Sub

    <Fact>
    Public Sub FadeInAndOutReachTheirCallbacks()
        Using f As New Form
            Dim fc As New FadeController, inDone As Boolean, outDone As Boolean
            ' The form is never shown here, so its being visible after the fade-in comes from
            ' StartFadeIn.
            f.Opacity = 0
            fc.StartFadeIn(f, Sub(s, e) inDone = True, FadeController.FadeDuration.Fast)
            Assert.True(WaitFor(Function() inDone))
            Assert.True(f.Visible And f.Opacity = 1)
            fc.StartFadeOut(f, Sub(s, e) outDone = True, FadeController.FadeDuration.Fast)
            Assert.True(WaitFor(Function() outDone))
            Assert.True(WaitFor(Function() Not f.Visible) And f.Opacity = 0)
        End Using
    End Sub

    <Fact>
    Public Sub OverlappingFadesEachFinishOnce()
        ' Two fades share one controller; the first started finishes first, the other is moved down a slot.
        Using a As New Form, b As New Form
            a.Show() : b.Show()
            ' calls(3) declares indices 0 to 3, one counter per callback.
            Dim fc As New FadeController, calls(3) As Integer
            fc.StartFadeIn(a, Sub(s, e) calls(0) += 1, FadeController.FadeDuration.Fast)
            fc.StartFadeIn(b, Sub(s, e) calls(1) += 1, FadeController.FadeDuration.Slow)
            ' b's slow fade-in started second, so its callback is the last one awaited, and ten
            ' seconds allows for the slow duration.
            Assert.True(WaitFor(Function() calls(1) > 0, 10000))
            Assert.True(a.Opacity = 1 And b.Opacity = 1)
            fc.StartFadeOut(a, Sub(s, e) calls(2) += 1, FadeController.FadeDuration.Fast)
            fc.StartFadeOut(b, Sub(s, e) calls(3) += 1, FadeController.FadeDuration.Slow)
            Assert.True(WaitFor(Function() calls(3) > 0, 10000))
            ' The pause gives a repeated callback time to appear before the counts are checked.
            WaitFor(Function() False, 300)
            Assert.Equal({1, 1, 1, 1}, calls)
            Assert.True(Not a.Visible And Not b.Visible And a.Opacity = 0 And b.Opacity = 0)
        End Using
    End Sub

    <Theory>
    <InlineData(0.2, -0.3)>
    <InlineData(1.0, 0.3)>
    Public Sub FadeOpacityReachesTarget(ByVal target As Double, ByVal stepValue As Double)
        Using f As New Form With {.Opacity = 0.6}
            f.Show()
            Dim fc As New FadeController
            ' From 0.6, steps of 0.3 pass 0.3 then 0.0 on the way to 0.2, or 0.9 then 1.2 on the
            ' way to 1.0, so the exact comparison holds only if the fade ends on the target rather
            ' than overshooting.
            fc.FadeOpacity(f, target, stepValue)
            Assert.True(WaitFor(Function() f.Opacity = target))
        End Using
    End Sub

    <Fact>
    Public Sub StopAnimationsStopsAll()
        Using a As New Form, b As New Form, c As New Form With {.Opacity = 0.5}
            c.Show()
            Dim fc As New FadeController, called As Boolean
            fc.StartFadeIn(a, Sub(s, e) called = True, FadeController.FadeDuration.Fast)
            fc.StartFadeOut(b, Sub(s, e) called = True, FadeController.FadeDuration.Fast)
            ' Going from 0.5 to 1.0 in steps of 0.0001 takes 5000 steps, so this fade is still
            ' running when StopAnimations is called.
            fc.FadeOpacity(c, 1.0, 0.0001)
            fc.StopAnimations()
            ' Joining the three opacities into one string lets a single comparison catch a change
            ' on any form.
            Dim opacities = Function() a.Opacity & " " & b.Opacity & " " & c.Opacity
            Dim before As String = opacities()
            WaitFor(Function() False, 2000)
            ' In two seconds neither fast fade may reach its callback.
            Assert.False(called)
            Assert.Equal(before, opacities())
        End Using
    End Sub

    <Theory>
    <InlineData(False, FadeController.Direction.Both, 10, 105, 105)>
    <InlineData(False, FadeController.Direction.Vertical, 200, 100, 100)>
    <InlineData(True, FadeController.Direction.Horizontal, 10, 105, 100)>
    <InlineData(True, FadeController.Direction.Vertical, -10, 100, 95)>
    <InlineData(True, FadeController.Direction.Both, 60, 130, 100)>
    Public Sub CenterMovesByHalfWithinBounds(ByVal bothAxes As Boolean, ByVal axis As FadeController.Direction, ByVal amount As Integer, ByVal left As Integer, ByVal top As Integer)
        Dim target As New Panel With {.Location = New Point(100, 100)}
        Using Shown(target)
            Dim fc As New FadeController
            If bothAxes Then
                fc.CenterBothAxes(target, amount, 200, 0, 150, 0, axis)
            Else
                fc.Center(target, amount, 200, 0, axis)
            End If
            ' Expected locations from (100,100): 10 moves the chosen axes by 5 and −10 by −5,
            ' while Center with 200 and the vertical axis of CenterBothAxes with 60 leave the
            ' target at 100.
            Assert.Equal(New Point(left, top), target.Location)
        End Using
    End Sub

End Class
