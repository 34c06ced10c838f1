' Animates form opacity with Windows Forms timers and nudges controls toward a centred position.
' StartFadeIn and StartFadeOut each add a timer to parallel arrays of timers and percent steps,
' and store the form, callback and array slot in the timer's Tag as a TimerState. FadeInTick or
' FadeOutTick then moves opacity 5 percent per tick, calls the callback when done, and compacts
' the arrays. FadeOpacity drives one separate timer through shared fields, so a new call replaces
' the one running. StopAnimations tears all of these down and clears the arrays.
Partial Public NotInheritable Class FadeController
    ''' <summary>
    ''' Percent opacity (0 to 100) of each fade-in, at the same index as its timer in fadeInTimers;
    ''' slot 0 is left empty, so live entries run from 1 to Length - 1.
    ''' </summary>
    Dim fadeInSteps() As Integer
    Dim fadeInTimers() As Windows.Forms.Timer
    ''' <summary>
    ''' Percent opacity of each fade-out, counting down from 100, parallel to fadeOutTimers with the
    ''' same empty slot 0.
    ''' </summary>
    Dim fadeOutSteps() As Integer
    Dim fadeOutTimers() As Windows.Forms.Timer
    Dim opacityTimer As Windows.Forms.Timer
    ''' <summary>
    ''' Stops and releases every running animation timer.
    ''' </summary>
    ''' <remarks></remarks>
    Sub StopAnimations()
        ' Each failing statement is skipped, so the teardown goes on past it.
        On Error Resume Next

        For Each fadeTimer In fadeOutTimers
            With fadeTimer
                .Stop()
                .Enabled = False
                RemoveHandler .Tick, AddressOf FadeOutTick
                .Dispose()
            End With
            fadeTimer = Nothing
        Next
        ' With the arrays cleared, the next StartFadeIn or StartFadeOut rebuilds them from slot 1.
        fadeOutTimers = Nothing

        For Each fadeTimer In fadeInTimers
            With fadeTimer
                .Stop()
                .Enabled = False
                RemoveHandler .Tick, AddressOf FadeInTick
                .Dispose()
            End With
            fadeTimer = Nothing
        Next
        fadeInTimers = Nothing
        fadeInSteps = Nothing
        fadeOutSteps = Nothing

        If opacityTimer IsNot Nothing Then
            With opacityTimer
                .Enabled = False
                .Stop()
                RemoveHandler .Tick, AddressOf OpacityTick
                .Dispose()
            End With
            opacityTimer = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Use this on your custom form to add it to the fade-in animation
    ''' </summary>
    ''' <param name="targetForm">The form you want to fade.</param>
    ''' <remarks>Use this overload to give custom handle.</remarks>
    Public Sub StartFadeIn(ByVal targetForm As Form, ByVal handler As EventHandler, ByVal duration As FadeDuration)
        On Error Resume Next
        ' On the first call the array is Nothing, so reading Length raises an error that is
        ' skipped and slot stays 0. Slot 0 is then bumped to 1, which keeps index 0 unused. Later
        ' calls append at the end: with slots 1 and 2 in use (Length 3), the new fade gets slot 3.
        Dim slot As Integer = fadeInTimers.Length
        If slot = 0 Then slot = 1
        ReDim Preserve fadeInTimers(slot)
        ' ReDim Preserve leaves the new step at 0, so the first tick sets opacity to 0.05.
        ReDim Preserve fadeInSteps(slot)

        fadeInTimers(slot) = New Windows.Forms.Timer

        AddHandler fadeInTimers(slot).Tick, AddressOf FadeInTick

        ' duration is used directly as the tick interval in milliseconds. A full fade takes 21
        ' ticks: 20 steps of 5 percent, plus the tick that finishes it.
        fadeInTimers(slot).Interval = duration
        fadeInTimers(slot).Enabled = True
        fadeInTimers(slot).Start()

        Dim state As TimerState
        state.Index = slot
        state.Target = targetForm
        state.Callback = handler

        ' The shared tick handler finds this fade's form, callback and array slot through the Tag.
        fadeInTimers(slot).Tag = state

    End Sub

    Public Sub StartFadeIn(ByVal targetForm As Form, ByVal duration As FadeDuration)
        StartFadeIn(targetForm, AddressOf NoOpTick, duration)
    End Sub

    Private Sub FadeInTick(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next
        Application.DoEvents()

        Dim index As Integer
        index = sender.Tag.Index
        ' A hidden form is shown on its first tick, before its opacity is stepped.
        If sender.Tag.Target.Visible = False Then sender.Tag.Target.Visible = True
        ' Index 0 is never given out by StartFadeIn, and an index past the array's length points
        ' to a slot that is gone; such ticks return without changing anything.
        If index = 0 Then Exit Sub
        If fadeInSteps.Length < index Then Exit Sub

        ' Steps 0, 5, ..., 95 each add 5 and set opacity to step/100, so the twentieth tick sets
        ' opacity to 1.0. The next tick, seeing 100, finishes the fade.
        If fadeInSteps(index) < 100 Then
            fadeInSteps(index) += 5
            sender.Tag.Target.Opacity = fadeInSteps(index) / 100
            Exit Sub
        Else
            Dim callback As EventHandler = sender.Tag.Callback
            callback.Invoke(sender, e)
            ' Entries above the finished one shift down one place. TimerState is a structure, so
            ' the Tag holds a boxed copy, and the changed copy must be written back for its new
            ' Index to count. Example: with slots 1, 2 and 3 in use (Length 4) and slot 1
            ' finishing, 2 moves to 1 and 3 moves to 2, then the arrays shrink to Length 3.
            For i = index To fadeInTimers.Length - 2
                fadeInTimers(i) = fadeInTimers(i + 1)
                fadeInSteps(i) = fadeInSteps(i + 1)
                Dim moved As TimerState = fadeInTimers(i).Tag
                moved.Index = i
                fadeInTimers(i).Tag = moved
            Next

            ' Detaching the handler and stopping the timer ends its ticks; after the shift it no
            ' longer has a slot of its own.
            RemoveHandler DirectCast(sender, Windows.Forms.Timer).Tick, AddressOf FadeInTick
            sender.Stop()

            ' Drops the last slot. After the shift it holds a duplicate of the one before it; if
            ' the finished fade was last, it holds that fade.
            ReDim Preserve fadeInTimers(fadeInTimers.Length - 2)
            ReDim Preserve fadeInSteps(fadeInSteps.Length - 2)
        End If
    End Sub

    Public Sub StartFadeOut(ByVal targetForm As Form, ByVal handler As EventHandler, ByVal duration As FadeDuration)
        On Error Resume Next
        Dim slot As Integer = fadeOutTimers.Length
        If slot = 0 Then slot = 1
        ReDim Preserve fadeOutTimers(slot)
        ReDim Preserve fadeOutSteps(slot)

        fadeOutTimers(slot) = New Windows.Forms.Timer
        ' Fade-outs count down from fully opaque, whatever the form's current opacity.
        fadeOutSteps(slot) = 100

        AddHandler fadeOutTimers(slot).Tick, AddressOf FadeOutTick

        fadeOutTimers(slot).Interval = duration
        fadeOutTimers(slot).Enabled = True
        fadeOutTimers(slot).Start()

        Dim state As TimerState
        state.Index = slot
        state.Target = targetForm
        state.Callback = handler

        fadeOutTimers(slot).Tag = state
    End Sub

    Public Sub StartFadeOut(ByVal targetForm As Form, ByVal duration As FadeDuration)
        StartFadeOut(targetForm, AddressOf NoOpTick, duration)
    End Sub

    Public Sub NoOpTick(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub FadeOutTick(ByVal sender As Object, ByVal e As EventArgs)
        Application.DoEvents()

        Dim index As Integer
        index = sender.Tag.Index
        If index = 0 Then Exit Sub
        If fadeOutSteps.Length < index Then Exit Sub

        ' Steps 100, 95, ..., 5 each subtract 5, so the twentieth tick sets opacity to 0. The
        ' following tick runs the callback and the cleanup.
        If fadeOutSteps(index) > 0 Then
            fadeOutSteps(index) -= 5
            sender.Tag.Target.Opacity = fadeOutSteps(index) / 100
        Else
            Dim callback As EventHandler = sender.Tag.Callback
            callback.Invoke(sender, e)

            ' Same compaction as in FadeInTick, writing each moved TimerState copy back with its
            ' new Index.
            For i = index To fadeOutTimers.Length - 2
                fadeOutTimers(i) = fadeOutTimers(i + 1)
                fadeOutSteps(i) = fadeOutSteps(i + 1)
                Dim moved As TimerState = fadeOutTimers(i).Tag
                moved.Index = i
                fadeOutTimers(i).Tag = moved
            Next

            RemoveHandler DirectCast(sender, Windows.Forms.Timer).Tick, AddressOf FadeOutTick
            sender.Stop()

            ReDim Preserve fadeOutTimers(fadeOutTimers.Length - 2)
            ReDim Preserve fadeOutSteps(fadeOutSteps.Length - 2)

            ' The form is hidden only after the callback, so the callback sees it still visible at
            ' opacity 0.
            sender.Tag.Target.Hide()
        End If
    End Sub

    ''' <summary>
    ''' State of the single FadeOpacity animation; each call overwrites all three fields.
    ''' </summary>
    Dim opacityStep As Double
    Dim opacityTarget As Double
    Dim opacityForm As Form

    ''' <summary>
    ''' Moves target by half of amount on the chosen axis, but only if a move by the full amount
    ''' would keep Left (or Top) within minimum..maximum. Example: Left 100, amount 40, maximum 500,
    ''' minimum 0: 140 passes the check, so Left becomes 140 and then 120. Both axes use the same
    ''' bounds.
    ''' </summary>
    Sub Center(ByVal target As Object, ByVal amount As Integer, ByVal maximum As Integer, ByVal minimum As Integer, ByVal axis As Direction)
        If axis = Direction.Horizontal Or axis = Direction.Both Then
            If (target.Left + amount) <= maximum And (target.Left + amount) >= minimum Then
                target.Left += amount
                target.Left -= amount / 2
            End If
        End If
        If axis = Direction.Vertical Or axis = Direction.Both Then
            If (target.Top + amount) <= maximum And (target.Top + amount) >= minimum Then
                target.Top += amount
                target.Top -= amount / 2
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same half-step move as Center, with separate bounds for the horizontal and vertical checks.
    ''' </summary>
    Sub CenterBothAxes(ByVal target As Object, ByVal amount As Integer, ByVal maximumX As Integer, ByVal minimumX As Integer, ByVal maximumY As Integer, ByVal minimumY As Integer, ByVal axis As Direction)
        If axis = Direction.Horizontal Or axis = Direction.Both Then
            If (target.Left + amount) <= maximumX And (target.Left + amount) >= minimumX Then
                target.Left += amount
                target.Left -= amount / 2
            End If
        End If


        If axis = Direction.Vertical Or axis = Direction.Both Then
            If (target.Top + amount) <= maximumY And (target.Top + amount) >= minimumY Then
                target.Top += amount
                target.Top -= amount / 2
            End If

        End If

    End Sub

    ''' <summary>
    ''' Opacities are Double fractions of 1. The sign of stepValue decides which way a tick moves
    ''' and when it stops. If the sign points away from the target, the first tick already passes
    ''' the target and the form jumps to it.
    ''' </summary>
    Public Sub FadeOpacity(ByVal targetForm As Form, ByVal targetOpacity As Double, ByVal stepValue As Double)
        On Error Resume Next
        opacityForm = targetForm
        opacityStep = stepValue
        opacityTarget = targetOpacity
        ' The fields are stored before this check, so even a call that returns here replaces the
        ' target and step a running timer is using.
        If opacityForm.Opacity = targetOpacity Then Exit Sub
        ' A timer of an earlier animation still running is stopped first, so only one ticks.
        If opacityTimer IsNot Nothing Then opacityTimer.Stop() : RemoveHandler opacityTimer.Tick, AddressOf OpacityTick : opacityTimer.Dispose()
        opacityTimer = New Windows.Forms.Timer
        AddHandler opacityTimer.Tick, AddressOf OpacityTick
        ' A 1 ms interval asks for ticks as fast as the timer allows, so the speed of the fade
        ' depends mainly on stepValue.
        opacityTimer.Interval = 1
        opacityTimer.Enabled = True
        opacityTimer.Start()
    End Sub


    Dim spareValue1 As Integer
    Dim spareValue2 As Integer

    Private Sub OpacityTick(ByVal sender As Object, ByVal e As EventArgs)
        ' A zero step, which is also set when a fade completes, makes each tick return without
        ' change.
        If opacityStep = 0 Then Exit Sub
        ' Example: from 1.0 toward 0.5 with step -0.1, ticks give 0.9, 0.8, 0.7, 0.6, then about
        ' 0.5. Once opacity is at or below 0.5, the timer stops and opacity is set exactly to the
        ' target, absorbing any rounding overshoot.
        opacityForm.Opacity += opacityStep
        If opacityStep < 0 Then
            If opacityForm.Opacity <= opacityTarget Then
                opacityTimer.Enabled = False
                opacityTimer.Stop()
                RemoveHandler opacityTimer.Tick, AddressOf OpacityTick
                opacityForm.Opacity = opacityTarget
                opacityStep = 0
                Exit Sub
            End If
        Else
            If opacityForm.Opacity >= opacityTarget Then
                opacityTimer.Enabled = False
                opacityTimer.Stop()
                RemoveHandler opacityTimer.Tick, AddressOf OpacityTick
                opacityForm.Opacity = opacityTarget
                opacityStep = 0
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Per-fade data carried in a timer's Tag. Index must match the timer's slot in its array, and
    ''' it is rewritten whenever the arrays compact.
    ''' </summary>
    Public Structure TimerState
        Public Target As Form
        Public Index As Integer
        Public Callback As EventHandler
    End Structure
End Class
