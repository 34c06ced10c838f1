''' <summary>
''' Tests bind a 2 by 2 sheet of coloured 16-pixel tiles to a button through ImageBinder and check
''' which tile each mouse and enabled change shows, in both Image and BackgroundImage mode. Each
''' check reads the pixel in the middle of the shown tile, so only the tile's colour matters.
''' Further tests cover ImageTools: slicing drops partial tiles, cropping past the source leaves
''' transparency, and the two tint calls blend a colour over opaque pixels.
''' </summary>
Public Class ImageBinderTests

    ' A 2x2 sheet of 16x16 tiles. In SliceImage's column-by-column order: 0 red (0,0), 1 lime (0,16),
    ' 2 blue (16,0), 3 yellow (16,16).
    Private Shared Function Sheet() As Bitmap
        Dim bmp As New Bitmap(32, 32)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.FillRectangle(Brushes.Red, 0, 0, 16, 16)
            g.FillRectangle(Brushes.Lime, 0, 16, 16, 16)
            g.FillRectangle(Brushes.Blue, 16, 0, 16, 16)
            g.FillRectangle(Brushes.Yellow, 16, 16, 16, 16)
        End Using
        Return bmp
    End Function

    <Theory>
    <InlineData(ImageBinder.BindMode.Image)>
    <InlineData(ImageBinder.BindMode.BackgroundImage)>
    Public Sub BoundButtonShowsEachStateTile(ByVal mode As ImageBinder.BindMode)
        Using form As New Form, button As New Button
            form.Controls.Add(button)
            form.Show()
            ' The last CallByName sets a property named by a hidden-string id, which a Button lacks:
            ' the caller gets MissingMemberException and no binder, but the states are bound already.
            Assert.Throws(Of MissingMemberException)(Function() New ImageBinder(button, mode, Sheet(), New Size(16, 16), 0, 1, 2, 3))
            ' (8,8) is the middle of a 16 by 16 tile, so the colour identifies the tile shown.
            Dim shown As Func(Of Color) = Function() CType(If(mode = ImageBinder.BindMode.Image, button.Image, button.BackgroundImage), Bitmap).GetPixel(8, 8)
            Dim mouse As New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)

            ' Indices 0 to 3 map to Normal, Hover, Pressed and Disabled, since BoundControl shows
            ' Hover on MouseEnter and MouseUp, Pressed on MouseDown, Normal on MouseLeave or
            ' re-enabling, and Disabled on disabling.
            Raise(button, "OnMouseEnter", EventArgs.Empty)
            Assert.Equal(Color.Lime.ToArgb(), shown().ToArgb())
            Raise(button, "OnMouseDown", mouse)
            Assert.Equal(Color.Blue.ToArgb(), shown().ToArgb())
            Raise(button, "OnMouseUp", mouse)
            Assert.Equal(Color.Lime.ToArgb(), shown().ToArgb())
            Raise(button, "OnMouseLeave", EventArgs.Empty)
            Assert.Equal(Color.Red.ToArgb(), shown().ToArgb())
            button.Enabled = False
            Assert.Equal(Color.Yellow.ToArgb(), shown().ToArgb())
            button.Enabled = True
            Assert.Equal(Color.Red.ToArgb(), shown().ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub IndexOutsideTheSheetBindsNothing()
        Using button As New Button
            ' Index 4 lies past the last tile, 3, of a four-tile sheet; after the throw,
            ' MouseEnter has nothing to show.
            Assert.Throws(Of Exception)(Function() New ImageBinder(button, ImageBinder.BindMode.Image, Sheet(), New Size(16, 16), 0, 4))
            Raise(button, "OnMouseEnter", EventArgs.Empty)
            Assert.Null(button.Image)
        End Using
    End Sub

    <Theory>
    <InlineData(60, 20, 3)>
    <InlineData(8, 8, 0)>
    Public Sub SliceImageDropsPartialTiles(ByVal width As Integer, ByVal height As Integer, ByVal tiles As Integer)
        ' Only whole tiles count: 60 \ 16 = 3 columns times 20 \ 16 = 1 row gives 3, and an 8 by 8
        ' image gives none.
        Assert.Equal(tiles, ImageTools.SliceImage(New Bitmap(width, height), New Size(16, 16)).Length)
    End Sub

    <Fact>
    Public Sub CropImageLeavesWhatLiesOutsideTransparent()
        ' The 16-pixel crop at x 24 covers sheet columns 24 to 39, but the sheet ends at 31, so
        ' crop x 0 to 7 is blue and 8 to 15 is transparent.
        Dim crop As Bitmap = ImageTools.CropImage(Sheet(), 24, 0, 16, 16)
        Assert.Equal(Color.Blue.ToArgb(), crop.GetPixel(2, 2).ToArgb())
        Assert.Equal(0, crop.GetPixel(12, 2).A)
    End Sub

    ' Both tint with the colour at alpha y. Where a corner was transparent, what was transparent
    ' stays so; with no transparent corner the whole image is tinted.
    <Fact>
    Public Sub AlphaColorTintsAndKeepsTransparentCorners()
        Dim sprite As New Bitmap(16, 16)
        Using g As Graphics = Graphics.FromImage(sprite)
            g.FillRectangle(Brushes.Red, 4, 4, 8, 8)
        End Using
        Dim tinted As Bitmap = ImageTools.ApplyAlphaColor(sprite, 128, Color.Blue)
        Assert.Equal(0, tinted.GetPixel(0, 0).A)
        ' Blue at alpha 128 over opaque red: red becomes 255 × 127 / 255 = 127, blue 255 × 128 /
        ' 255 = 128, and alpha stays 255.
        Assert.Equal(Color.FromArgb(255, 127, 0, 128).ToArgb(), tinted.GetPixel(8, 8).ToArgb())

        Dim opaque As New Bitmap(16, 16)
        Using g As Graphics = Graphics.FromImage(opaque)
            g.Clear(Color.Red)
        End Using
        ' Here alpha 128 travels inside the colour, so the opaque corner gets the same
        ' (255,127,0,128) that the sprite's middle got.
        tinted = ImageTools.MakeColorTransparent(opaque, Color.FromArgb(128, Color.Blue))
        Assert.Equal(Color.FromArgb(255, 127, 0, 128).ToArgb(), tinted.GetPixel(0, 0).ToArgb())
    End Sub

End Class
