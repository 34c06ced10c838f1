' Image helpers built on GDI+ that cut a sheet into equal tiles, copy out a rectangle, and
' recolour an image while taking transparency from a corner pixel. Each method draws into a new
' Bitmap through a Graphics object and returns that bitmap.
Imports System.Drawing

''' <summary>
''' This class can split images into small slices.
''' </summary>
''' <remarks></remarks>
Public NotInheritable Class ImageTools

    ''' <summary>
    ''' Tile counts are floored, so edges left over are dropped: a 100x40 image with 32x20 slices
    ''' gives Int(3.125) = 3 columns and 2 rows, six tiles. The outer loop runs over columns, so the
    ''' index is column * rows + row, and index 3 here is column 1, row 1. An image smaller than one
    ''' slice gives an empty array.
    ''' </summary>
    Public Shared Function SliceImage(ByVal img As Image, ByVal sliceSize As Size) As Image()

        Dim result() As Bitmap
        Dim g As Graphics

        Dim SideX As Integer = Int(img.Width / sliceSize.Width)
        Dim SideY As Integer = Int(img.Height / sliceSize.Height)

        ReDim result((SideX * SideY) - 1)
        Dim index As Integer = 0

        For x As Integer = 0 To SideX - 1
            For y As Integer = 0 To SideY - 1
                result(index) = New Bitmap(sliceSize.Width, sliceSize.Height)
                g = Graphics.FromImage(result(index))
                g.DrawImage(
                    img,
                    New Rectangle(0, 0, sliceSize.Width, sliceSize.Height),
                    New Rectangle(x * sliceSize.Width, y * sliceSize.Height, sliceSize.Width, sliceSize.Height),
                    GraphicsUnit.Pixel)
                g.Dispose()
                index += 1
            Next
        Next

        SliceImage = result

        If Not result Is Nothing Then
            result = Nothing
        End If

        ' g stays Nothing when no tile was drawn, so this check is needed. Disposing the last tile's
        ' g again does nothing.
        If Not g Is Nothing Then
            g.Dispose()
            g = Nothing
        End If

        SideX = Nothing
        SideY = Nothing
        index = Nothing
        GC.Collect()
    End Function

    ''' <summary>
    ''' The copy is exactly destWidth by destHeight pixels, taken from (x, y) in the source, on a
    ''' background cleared to transparent.
    ''' </summary>
    Public Shared Function CropImage(ByVal img As Image, ByVal x As Integer, ByVal y As Integer, ByVal destWidth As Integer, ByVal destHeight As Integer) As Image

        Dim size As New Size(destWidth, destHeight)
        Dim _bitmap As New Bitmap(size.Width, size.Height)
        Dim _graphics As Graphics = Graphics.FromImage(_bitmap)

        _graphics.Clear(Color.Transparent)

        _graphics.DrawImage(
            img,
            New Rectangle(0, 0, destWidth, destHeight),
            New Rectangle(x, y, destWidth, destHeight),
            GraphicsUnit.Pixel)
        _graphics.Dispose()

        CropImage = _bitmap
    End Function

    ''' <summary>
    ''' alpha becomes the alpha of c, so it must be 0 to 255 or FromArgb throws.
    ''' </summary>
    Public Shared Function ApplyAlphaColor(ByVal bm As Image, ByVal alpha As Integer, ByVal c As Color) As Image
        Return MakeColorTransparent(bm, Color.FromArgb(alpha, c.R, c.G, c.B))
    End Function

    Public Shared Function MakeColorTransparent(ByVal bm As Image, ByVal c As Color) As Image

        Dim w As Integer = bm.Width
        Dim h As Integer = bm.Height
        Dim size As New Size(w, h)
        Dim img As New Bitmap(size.Width, size.Height)
        Dim g As Graphics = Graphics.FromImage(img)
        Dim c1 As Color
        Dim c2 As Color
        Dim c3 As Color
        Dim c4 As Color

        g.Clear(Color.Transparent)
        g.DrawImage(bm, New Rectangle(0, 0, w, h), New Rectangle(0, 0, w, h), GraphicsUnit.Pixel)

        ' Corners are read before the fill below, so they record the source's transparency; the
        ' image must be at least 1x1 for these reads.
        c1 = img.GetPixel(w - 1, 0)
        c2 = img.GetPixel(w - 1, h - 1)
        c3 = img.GetPixel(0, h - 1)
        c4 = img.GetPixel(0, 0)

        ' Painting the whole bitmap with c over the copy replaces or blends every pixel with that
        ' colour.
        Using p As New Pen(c), b As Brush = p.Brush : g.FillRectangle(b, 0, 0, w, h) : End Using
        g.Dispose()

        ' The first corner that was fully transparent in the source, checked top-right,
        ' bottom-right, bottom-left, then top-left, gives its colour after the fill as the key,
        ' and every pixel of exactly that colour becomes transparent. If no corner was
        ' transparent, no pixel is changed.
        If c1.A = 0 Then
            img.MakeTransparent(img.GetPixel(w - 1, 0))
        ElseIf c2.A = 0 Then
            img.MakeTransparent(img.GetPixel(w - 1, h - 1))
        ElseIf c3.A = 0 Then
            img.MakeTransparent(img.GetPixel(0, h - 1))
        ElseIf c4.A = 0 Then
            img.MakeTransparent(img.GetPixel(0, 0))
        End If

        MakeColorTransparent = img
    End Function

End Class
