''' <summary>
''' Checks the nine-slice skinning panel end to end. A 200x120 image painted in nine distinct shades
''' is sliced, its source and target rectangles are read back by name, and the target's rendering is
''' sampled. The dialog tests drive the modal layout form through a timer that acts on the form once
''' it shows. They check that edits reach the panel only on OK, that typed and stepped box text
''' moves the cells, and that a layout survives saving and reopening through the file dialogs.
''' </summary>
Public Class SkinTests
    ' "Design;25" on a 200x120 image cuts at x 50/150 and y 30/90; the 400x240 target doubles every piece.
    Private Shared ReadOnly Pieces() As String = {"TopLeft", "TopMiddle", "TopRight", "LeftMiddle", "Center", "RightMiddle", "BottomLeft", "BottomMiddle", "BottomRight"}
    ''' <summary>
    ''' Each array holds four edges, so piece i spans columns i Mod 3 to i Mod 3 + 1 and rows i \ 3
    ''' to i \ 3 + 1.
    ''' </summary>
    Private Shared ReadOnly Cuts() As Integer = {0, 50, 150, 200}, Rows() As Integer = {0, 30, 90, 120}

    Private Shared Function Cell(ByVal i As Integer, Optional ByVal scale As Integer = 1) As Rectangle
        ' For i = 5 (RightMiddle) at scale 2: x is 150*2 = 300, y is 30*2 = 60, width is 50*2 =
        ' 100 and height is 60*2 = 120.
        Return New Rectangle(Cuts(i Mod 3) * scale, Rows(i \ 3) * scale, (Cuts(i Mod 3 + 1) - Cuts(i Mod 3)) * scale, (Rows(i \ 3 + 1) - Rows(i \ 3)) * scale)
    End Function

    Private Shared Function Shade(ByVal i As Integer) As Color
        ' Red and green both differ for every i from 0 to 8 (i = 4 gives 100, 150, 40), so each
        ' sampled pixel identifies its piece.
        Return Color.FromArgb(255, 25 * i, 250 - 25 * i, 40)
    End Function

    ' A shown form with a 400x240 target skinned by a panel from a nine-colour image.
    Private Shared Function SkinnedForm(ByRef skin As SlicedImagePanel, ByRef target As Panel) As Form
        Dim image As New Bitmap(200, 120)
        Using g As Graphics = Graphics.FromImage(image)
            For i As Integer = 0 To 8
                g.FillRectangle(New SolidBrush(Shade(i)), Cell(i))
            Next
        End Using
        Dim form As New Form With {.ClientSize = New Size(500, 300)}
        target = New Panel With {.Size = New Size(400, 240)}
        ' The skin panel sits at x 450, to the right of the 400-wide target and inside the
        ' 500-wide client area.
        skin = New SlicedImagePanel With {.Location = New Point(450, 0)}
        form.Controls.Add(target) : form.Controls.Add(skin)
        form.Show()
        ' The spec is set last, so both the target and the image are already present when it is
        ' applied.
        skin.TargetControl = target
        skin.SourceImage = image
        skin.SliceSpec = "Design;25"
        Return form
    End Function

    ' Runs act once on each modal form of type T as it shows (the returned timer is to dispose).
    ' After 20 s every modal form is closed, so a dialog nobody expected fails the test, not hangs it.
    Private Shared Function WhenShown(Of T As Form)(ByVal act As Action(Of T)) As Timer
        Dim timer As New Timer With {.Interval = 200}
        Dim seen As New HashSet(Of Form), watch As Stopwatch = Stopwatch.StartNew()
        AddHandler timer.Tick, Sub()
                                   ' Only modal forms that are visible count, so the test's own
                                   ' form and any non-modal form are ignored.
                                   Dim modals() As Form = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal AndAlso f.Visible).ToArray()
                                   If watch.ElapsedMilliseconds > 20000 Then Array.ForEach(modals, Sub(f) f.Close()) : Return
                                   Dim open As T = modals.OfType(Of T)().LastOrDefault()
                                   ' BeginInvoke runs act from the dialog's own modal loop, and
                                   ' the seen set ensures each dialog instance is acted on only
                                   ' once even though the timer keeps ticking.
                                   If open IsNot Nothing AndAlso seen.Add(open) Then open.BeginInvoke(act, open)
                               End Sub
        timer.Start()
        Return timer
    End Function

    <Fact>
    Public Sub SliceSpecComputesNinePiecesAndPaintsThemOnTarget()
        Dim skin As SlicedImagePanel = Nothing, target As Panel = Nothing
        Using form As Form = SkinnedForm(skin, target)
            Using shot As New Bitmap(400, 240)
                ' DrawToBitmap renders the target with the skin applied, so the sampled pixels are
                ' what the panel paints onto it.
                target.DrawToBitmap(shot, New Rectangle(0, 0, 400, 240))
                For i As Integer = 0 To 8
                    Assert.Equal(Cell(i), CallByName(skin, "Source" & Pieces(i), CallType.Get))
                    Assert.Equal(Cell(i, 2), CallByName(skin, "Target" & Pieces(i), CallType.Get))
                    Dim middle As Rectangle = Cell(i, 2)
                    ' The centre of each doubled cell is sampled, away from the boundaries between
                    ' pieces.
                    Assert.Equal(Shade(i).ToArgb, shot.GetPixel(middle.X + middle.Width \ 2, middle.Y + middle.Height \ 2).ToArgb)
                Next
            End Using
        End Using
    End Sub

    <Theory>
    <InlineData("EditCommand", "Source", 1, True)>
    <InlineData("EditCommand", "Source", 1, False)>
    <InlineData("PreviewCommand", "Target", 2, True)>
    <InlineData("PreviewCommand", "Target", 2, False)>
    Public Sub CommandOpensLayoutOnRectanglesAndAppliesOnlyOnOk(ByVal command As String, ByVal side As String, ByVal scale As Integer, ByVal ok As Boolean)
        Dim skin As SlicedImagePanel = Nothing, target As Panel = Nothing
        Using form As Form = SkinnedForm(skin, target)
            ' The callback fills this with the nine box texts as first shown, in the order of
            ' Pieces.
            Dim shown(8) As String
            Using WhenShown(Of HudLayoutForm)(Sub(dialog)
                                                  Dim boxes() As TextBox = {dialog.TopLeftBox, dialog.TopCenterBox, dialog.TopRightBox, dialog.MiddleLeftBox, dialog.MiddleCenterBox, dialog.MiddleRightBox, dialog.BottomLeftBox, dialog.BottomCenterBox, dialog.BottomRightBox}
                                                  ' The boxes are listed in the same order as Pieces,
                                                  ' so shown(i) corresponds to Cell(i).
                                                  shown = boxes.Select(Function(b) b.Text).ToArray()
                                                  dialog.MiddleCenterBox.Text = "1;2;3;4"
                                                  If ok Then dialog.OkButton.PerformClick() Else dialog.CancelButton.PerformClick()
                                              End Sub)
                ' The command is set like a property, and the value 99 is never checked; the
                ' assertions below rely on the dialog having closed by the time this returns.
                CallByName(skin, command, CallType.Let, 99)
            End Using
            For i As Integer = 0 To 8
                Dim r As Rectangle = Cell(i, scale)
                ' EditCommand shows the source rectangles at scale 1 and PreviewCommand shows the
                ' target rectangles at scale 2, each as x;y;width;height.
                Assert.Equal(r.X & ";" & r.Y & ";" & r.Width & ";" & r.Height, shown(i))
                ' Only the centre piece was edited, and only OK applies it; after Cancel all nine
                ' pieces keep their computed rectangles.
                Assert.Equal(If(ok AndAlso i = 4, New Rectangle(1, 2, 3, 4), r), CallByName(skin, side & Pieces(i), CallType.Get))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub TypedBoxMovesItsCellAndUpDownStepTheSelectedNumber()
        Using dialog As New HudLayoutForm
            dialog.Show()
            dialog.TopLeftBox.Text = "10;20;30;40"
            Assert.Equal(New Rectangle(10, 20, 30, 40), dialog.TopLeftCell.Bounds)
            ' Starting at index 3 with length 2 selects the "20" in "10;20;30;40".
            dialog.TopLeftBox.Select(3, 2)
            ' Up adds 1 to the selected number, giving 21, and the cell's top follows it.
            Raise(dialog.TopLeftBox, "OnKeyDown", New KeyEventArgs(Keys.Up))
            Assert.Equal("10;21;30;40", dialog.TopLeftBox.Text)
            Assert.Equal(21, dialog.TopLeftCell.Top)
            ' The new number stays selected, so the next presses step it again.
            Raise(dialog.TopLeftBox, "OnKeyDown", New KeyEventArgs(Keys.Up))
            Raise(dialog.TopLeftBox, "OnKeyDown", New KeyEventArgs(Keys.Down))
            ' After the first Up gave 21, the next Up gives 22 and the two Downs give 21 and then
            ' 20, restoring the original text.
            Raise(dialog.TopLeftBox, "OnKeyDown", New KeyEventArgs(Keys.Down))
            Assert.Equal("10;20;30;40", dialog.TopLeftBox.Text)
            Assert.Equal("20", dialog.TopLeftBox.SelectedText)
        End Using
    End Sub

    ' Clicks the button captioned caption and OK in the file dialog it opens, on file.
    Private Shared Sub ClickThroughFileDialog(ByVal dialog As HudLayoutForm, ByVal caption As String, ByVal file As String)
        ' Both file dialogs get the same name, so whichever one the button opens already has it
        ' filled in.
        dialog.SaveDialog.FileName = file : dialog.LoadDialog.FileName = file
        ' Any modal form counts here, because the file dialog is not a HudLayoutForm; clicking its
        ' accept button confirms the preset name.
        Using WhenShown(Of Form)(Sub(fileDialog) CType(fileDialog.AcceptButton, Button).PerformClick())
            ' Single fails the test unless exactly one button has the caption.
            dialog.Controls.OfType(Of Button)().Single(Function(b) b.Text = caption).PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub SaveAsWritesNineBoxesAndOpenReadsThemIntoFreshDialog()
        Dim file As String = Path.Combine(NewTempFolder(), "layout.ini")
        ' Sorting by name gives every dialog the same box order, so box i before saving is box i
        ' after opening.
        Dim boxes As Func(Of HudLayoutForm, TextBox()) = Function(d) d.Controls.OfType(Of TextBox)().OrderBy(Function(b) b.Name).ToArray()
        Using dialog As New HudLayoutForm
            dialog.Show()
            ' Box i gets i;i+1;5;6, so box 8 gets 8;9;5;6.
            For i As Integer = 0 To 8 : boxes(dialog)(i).Text = i & ";" & i + 1 & ";5;6" : Next
            ClickThroughFileDialog(dialog, "Save As...", file)
        End Using
        Assert.True(IO.File.Exists(file))
        Using fresh As New HudLayoutForm
            fresh.Show()
            ClickThroughFileDialog(fresh, "Open...", file)
            For i As Integer = 0 To 8 : Assert.Equal(i & ";" & i + 1 & ";5;6", boxes(fresh)(i).Text) : Next
            ' The last box's name, with its first three letters replaced by "Pan", names its cell
            ' on the canvas, and that cell must now sit at 8,9 as the loaded text says.
            Assert.Equal(New Point(8, 9), fresh.Canvas.Controls("Pan" & boxes(fresh)(8).Name.Substring(3)).Location)
        End Using
    End Sub
End Class
