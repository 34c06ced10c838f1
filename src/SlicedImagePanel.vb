' Paints one image onto another control as a nine-slice frame: the four corners keep their size at
' the control's corners, while the edge strips and the center stretch to fill what is left.
' Setting TargetControl hooks that control's Paint event to PaintDesign through PaintTransParent,
' and SourceImage supplies the picture. SliceSpec then cuts the image into nine source rectangles
' by percentage and scales each one into a matching target rectangle for the control's current
' size. EditCommand and PreviewCommand can also rewrite these shared rectangles by hand through a
' HudLayoutForm dialog, using LoadBoxes and ApplyBoxes. The working order is TargetControl, then
' SourceImage, then SliceSpec, because the slice setter reads both.
<ComClass()>
Partial Public NotInheritable Class SlicedImagePanel

    ''' <summary>
    ''' Crées une nouvelle instance de la classe, avec les propriétés par défaut.
    ''' </summary>
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub

#Region "Properties"
    Private _sourceImage As Image = Nothing
    ''' <summary>
    ''' The initializer runs during construction, so the target starts as whatever ParentForm
    ''' returns at that moment. SliceSpec, scaleArea and PaintDesign all read the target's size, so
    ''' a real control should be assigned through TargetControl before slicing.
    ''' </summary>
    Private _targetControl As Control = Me.ParentForm
    ''' <summary>
    ''' This is only the default text. A field initializer does not run the SliceSpec setter, so no
    ''' rectangles are computed until SliceSpec is assigned after an image exists.
    ''' </summary>
    Private _sliceSpec As String = "Design;25"
    ''' <summary>
    ''' Target rectangles are in target-control pixels. scaleArea fills them from the source
    ''' rectangles, or they are typed in through the Maximum view. PaintDesign takes corner sizes,
    ''' band thicknesses and left/top positions from them, but recomputes the stretched lengths from
    ''' the control's size.
    ''' </summary>
    Private _targetTopLeft As Rectangle
    Private _targetTopRight As Rectangle
    Private _targetBottomLeft As Rectangle
    Private _targetBottomRight As Rectangle
    Private _targetTopMiddle As Rectangle
    Private _targetBottomMiddle As Rectangle
    Private _targetLeftMiddle As Rectangle
    Private _targetRightMiddle As Rectangle
    Private _targetCenter As Rectangle
    ''' <summary>
    ''' Source rectangles are in image pixels and name the part of _sourceImage that each of the
    ''' nine pieces is copied from. They come from SliceSpec or from the Minimum view.
    ''' </summary>
    Private _sourceTopLeft As Rectangle
    Private _sourceTopRight As Rectangle
    Private _sourceBottomLeft As Rectangle
    Private _sourceBottomRight As Rectangle
    Private _sourceTopMiddle As Rectangle
    Private _sourceBottomMiddle As Rectangle
    Private _sourceLeftMiddle As Rectangle
    Private _sourceRightMiddle As Rectangle
    Private _sourceCenter As Rectangle
#End Region

#Region "Matrix Get Set"
    Public Property TargetTopLeft() As Rectangle
        Get
            Return _targetTopLeft
        End Get
        Set(ByVal v As Rectangle)
            _targetTopLeft = v
        End Set
    End Property

    Public Property TargetTopRight() As Rectangle
        Get
            Return _targetTopRight
        End Get
        Set(ByVal v As Rectangle)
            _targetTopRight = v
        End Set
    End Property

    Public Property TargetBottomLeft() As Rectangle
        Get
            Return _targetBottomLeft
        End Get
        Set(ByVal v As Rectangle)
            _targetBottomLeft = v
        End Set
    End Property

    Public Property TargetBottomRight() As Rectangle
        Get
            Return _targetBottomRight
        End Get
        Set(ByVal v As Rectangle)
            _targetBottomRight = v
        End Set
    End Property

    Public Property TargetTopMiddle() As Rectangle
        Get
            Return _targetTopMiddle
        End Get
        Set(ByVal v As Rectangle)
            _targetTopMiddle = v
        End Set
    End Property

    Public Property TargetBottomMiddle() As Rectangle
        Get
            Return _targetBottomMiddle
        End Get
        Set(ByVal v As Rectangle)
            _targetBottomMiddle = v
        End Set
    End Property

    Public Property TargetLeftMiddle() As Rectangle
        Get
            Return _targetLeftMiddle
        End Get
        Set(ByVal v As Rectangle)
            _targetLeftMiddle = v
        End Set
    End Property

    Public Property TargetRightMiddle() As Rectangle
        Get
            Return _targetRightMiddle
        End Get
        Set(ByVal v As Rectangle)
            _targetRightMiddle = v
        End Set
    End Property

    Public Property TargetCenter() As Rectangle
        Get
            Return _targetCenter
        End Get
        Set(ByVal v As Rectangle)
            _targetCenter = v
        End Set
    End Property

    '
    'Source
    '
    Public Property SourceTopLeft() As Rectangle
        Get
            Return _sourceTopLeft
        End Get
        Set(ByVal v As Rectangle)
            _sourceTopLeft = v
        End Set
    End Property

    Public Property SourceTopRight() As Rectangle
        Get
            Return _sourceTopRight
        End Get
        Set(ByVal v As Rectangle)
            _sourceTopRight = v
        End Set
    End Property

    Public Property SourceBottomLeft() As Rectangle
        Get
            Return _sourceBottomLeft
        End Get
        Set(ByVal v As Rectangle)
            _sourceBottomLeft = v
        End Set
    End Property

    Public Property SourceBottomRight() As Rectangle
        Get
            Return _sourceBottomRight
        End Get
        Set(ByVal v As Rectangle)
            _sourceBottomRight = v
        End Set
    End Property

    Public Property SourceTopMiddle() As Rectangle
        Get
            Return _sourceTopMiddle
        End Get
        Set(ByVal v As Rectangle)
            _sourceTopMiddle = v
        End Set
    End Property

    Public Property SourceBottomMiddle() As Rectangle
        Get
            Return _sourceBottomMiddle
        End Get
        Set(ByVal v As Rectangle)
            _sourceBottomMiddle = v
        End Set
    End Property

    Public Property SourceLeftMiddle() As Rectangle
        Get
            Return _sourceLeftMiddle
        End Get
        Set(ByVal v As Rectangle)
            _sourceLeftMiddle = v
        End Set
    End Property

    Public Property SourceRightMiddle() As Rectangle
        Get
            Return _sourceRightMiddle
        End Get
        Set(ByVal v As Rectangle)
            _sourceRightMiddle = v
        End Set
    End Property

    Public Property SourceCenter() As Rectangle
        Get
            Return _sourceCenter
        End Get
        Set(ByVal v As Rectangle)
            _sourceCenter = v
        End Set
    End Property
#End Region
    Public Sub DropMask()

    End Sub

    ''' <summary>
    ''' Assigning "Design;edge" recuts the image and rescales all nine target rectangles to the
    ''' target control's current size. When no image is set, the assignment is ignored and the
    ''' previous spec stays.
    ''' </summary>
    Public Property SliceSpec() As String
        Get
            Return _sliceSpec
        End Get
        Set(ByVal value As String)

            'check if there's an image
            If _sourceImage Is Nothing Then Exit Property

            ' Only a first token of exactly "Design" is accepted; any other value leaves the
            ' stored spec and every rectangle unchanged. The spec is stored before the edge part
            ' is checked, so "Design;60" is kept as typed even though the slicing below uses 25.
            Select Case value.Split(";"c)(0)
                Case "Design"
                    'check if a valid design is found
                    _sliceSpec = value
                Case Else
                    Exit Property
            End Select

            Dim edge As Integer
            ' The second token is converted to Integer implicitly. A missing token or non-numeric
            ' text throws here, after _sliceSpec has already been replaced.
            edge = value.Split(";"c)(1)
            'check boundaries
            If edge < 0 Or edge > 50 Then
                ' edge is the percent of each side taken by one border band, so the range 0 to 50
                ' keeps the two bands on a side from overlapping. Any value outside that range
                ' falls back to 25.
                edge = 25
            End If

            ' middle is the percent left between the two bands: edge 25 gives 50, and edge 50
            ' gives 0, an empty center. For a 200x100 image with edge 25, the bands are 50 px wide
            ' and 25 px tall and the middle is 100 by 50. That gives SourceBottomRight (150, 75,
            ' 50, 25), SourceTopMiddle (50, 0, 100, 25) and SourceCenter (50, 25, 100, 50). The
            ' products are Doubles, implicitly rounded to Integer by the Rectangle constructor.
            Dim middle As Integer = 100 - (edge * 2)

            'here you have to set the shown_X coordinates, easyiest would be copying the default and scale it
            SourceBottomRight = New Rectangle(_sourceImage.Width - (edge / 100 * _sourceImage.Width), _sourceImage.Height - (edge / 100 * _sourceImage.Height), (edge / 100 * _sourceImage.Width), (edge / 100 * _sourceImage.Height))
            SourceBottomLeft = New Rectangle(0, _sourceImage.Height - (edge / 100 * _sourceImage.Height), (edge / 100 * _sourceImage.Width), (edge / 100 * _sourceImage.Height))
            SourceTopRight = New Rectangle(_sourceImage.Width - (edge / 100 * _sourceImage.Width), 0, (edge / 100 * _sourceImage.Width), (edge / 100 * _sourceImage.Height))
            SourceTopLeft = New Rectangle(0, 0, (edge / 100 * _sourceImage.Width), (edge / 100 * _sourceImage.Height))
            SourceCenter = New Rectangle(edge / 100 * _sourceImage.Width, edge / 100 * _sourceImage.Height, middle / 100 * _sourceImage.Width, middle / 100 * _sourceImage.Height)
            SourceBottomMiddle = New Rectangle(edge / 100 * _sourceImage.Width, _sourceImage.Height - (edge / 100 * _sourceImage.Height), middle / 100 * _sourceImage.Width, edge / 100 * _sourceImage.Height)
            SourceTopMiddle = New Rectangle(edge / 100 * _sourceImage.Width, 0, middle / 100 * _sourceImage.Width, edge / 100 * _sourceImage.Height)
            SourceRightMiddle = New Rectangle(_sourceImage.Width - (edge / 100 * _sourceImage.Width), edge / 100 * _sourceImage.Height, edge / 100 * _sourceImage.Width, middle / 100 * _sourceImage.Height)
            SourceLeftMiddle = New Rectangle(0, edge / 100 * _sourceImage.Height, edge / 100 * _sourceImage.Width, middle / 100 * _sourceImage.Height)

            ' Each target gets the same fraction of the control that its source has of the image.
            ' The targets are properties passed ByRef, so VB copies each value in and writes it
            ' back through the setter after scaleArea returns.
            scaleArea(SourceBottomRight, TargetBottomRight)
            scaleArea(SourceBottomLeft, TargetBottomLeft)
            scaleArea(SourceTopRight, TargetTopRight)
            scaleArea(SourceTopLeft, TargetTopLeft)

            scaleArea(SourceCenter, TargetCenter)

            scaleArea(SourceBottomMiddle, TargetBottomMiddle)
            scaleArea(SourceRightMiddle, TargetRightMiddle)
            scaleArea(SourceLeftMiddle, TargetLeftMiddle)
            scaleArea(SourceTopMiddle, TargetTopMiddle)

            'update the target control
            _targetControl.Invalidate()
        End Set
    End Property

    'just to scale the target area
    Private Sub scaleArea(ByVal main_area As Rectangle, ByRef sub_area As Rectangle)
        ' Example: with a 200x100 image and a 400x200 control, SourceBottomRight (150, 75, 50, 25)
        ' becomes (300, 150, 100, 50). The division is floating point and happens before the
        ' multiply, so small pieces are not truncated to zero on the way.
        sub_area.Width = (main_area.Width / _sourceImage.Width) * _targetControl.Width
        sub_area.Height = (main_area.Height / _sourceImage.Height) * _targetControl.Height
        sub_area.X = (main_area.X / _sourceImage.Width) * _targetControl.Width
        sub_area.Y = (main_area.Y / _sourceImage.Height) * _targetControl.Height
    End Sub

    Public Property EditCommand() As Integer
        Get
            ' The getter always reads back 0, so the property acts as a command: assigning 99
            ' opens the editor, and any other value does nothing.
            Return 0
        End Get
        Set(ByVal val As Integer)
            If val = 99 Then
                Using dialog As New HudLayoutForm
                    ' The Minimum view edits the source rectangles, in image pixels, over the
                    ' source image.
                    LoadBoxes(dialog, "Minimum")

                    If dialog.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                        ' Leaving through Exit Property still disposes the dialog because of
                        ' Using, and nothing is applied on cancel.
                        Exit Property
                    End If

                    ' The new source rectangles are drawn straight into the existing target
                    ' rectangles, and nothing is rescaled. A later SliceSpec assignment overwrites
                    ' these edits.
                    ApplyBoxes(dialog, "Minimum")

                    'update
                    _targetControl.Invalidate()
                End Using
            End If
        End Set
    End Property

    Public Property PreviewCommand() As Integer
        Get
            Return 0
        End Get
        Set(ByVal val As Integer)
            'tricks the designer
            If val = 99 Then
                Using dialog As New HudLayoutForm
                    ' The Maximum view edits the target rectangles in control pixels. LoadBoxes
                    ' also hooks PaintTargetArea, so the canvas shows a region the size of the
                    ' target control.
                    LoadBoxes(dialog, "Maximum")

                    ' Cancel discards whatever was typed in the boxes, and the target rectangles stay
                    ' as they were.
                    If dialog.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                        Exit Property
                    End If

                    ' Besides storing the rectangles, ApplyBoxes unhooks the red painter that
                    ' LoadBoxes added to the canvas.
                    ApplyBoxes(dialog, "Maximum")

                    'update
                    _targetControl.Invalidate()
                End Using
            End If
        End Set
    End Property

#Region "Designer"
    ''' <summary>
    ''' Each box must hold "x;y;w;h", the same layout LoadBoxes writes. The boxes are applied one by
    ''' one, so a bad box throws after the earlier rectangles have already been replaced.
    ''' </summary>
    Private Sub ApplyBoxes(ByVal dialog As HudLayoutForm, ByVal view As String)
        ' Both branches parse the nine boxes in the same order and differ only in which rectangle
        ' set they write. A view name other than these two changes nothing.
        If view = "Minimum" Then
            'saving the position and size of every picture
            With dialog
                ' The String() from Split is held in an Object array, and CInt converts each part.
                ' Parts beyond four are ignored, and fewer than four throw.
                Dim arr() As Object = .BottomRightBox.Text.Split(";"c)
                SourceBottomRight = New Rectangle(CInt(arr(0)), CInt(arr(1)), CInt(arr(2)), CInt(arr(3)))

                arr = .BottomLeftBox.Text.Split(";"c)
                SourceBottomLeft = New Rectangle(CInt(arr(0)), CInt(arr(1)), CInt(arr(2)), CInt(arr(3)))

                arr = .BottomCenterBox.Text.Split(";"c)
                SourceBottomMiddle = New Rectangle(CInt(arr(0)), CInt(arr(1)), CInt(arr(2)), CInt(arr(3)))

                arr = .TopCenterBox.Text.Split(";"c)
                SourceTopMiddle = New Rectangle(CInt(arr(0)), CInt(arr(1)), CInt(arr(2)), CInt(arr(3)))

                arr = .MiddleRightBox.Text.Split(";"c)
                SourceRightMiddle = New Rectangle(CInt(arr(0)), CInt(arr(1)), CInt(arr(2)), CInt(arr(3)))

                arr = .MiddleLeftBox.Text.Split(";"c)
                SourceLeftMiddle = New Rectangle(CInt(arr(0)), CInt(arr(1)), CInt(arr(2)), CInt(arr(3)))

                arr = .MiddleCenterBox.Text.Split(";"c)
                SourceCenter = New Rectangle(CInt(arr(0)), CInt(arr(1)), CInt(arr(2)), CInt(arr(3)))

                arr = .TopRightBox.Text.Split(";"c)
                SourceTopRight = New Rectangle(CInt(arr(0)), CInt(arr(1)), CInt(arr(2)), CInt(arr(3)))

                arr = .TopLeftBox.Text.Split(";"c)
                SourceTopLeft = New Rectangle(CInt(arr(0)), CInt(arr(1)), CInt(arr(2)), CInt(arr(3)))

                ' Removing a handler that was never added has no effect, and in the Minimum view
                ' LoadBoxes adds none.
                RemoveHandler .Canvas.Paint, AddressOf PaintTargetArea
            End With
        ElseIf view = "Maximum" Then
            With dialog
                Dim arr() As Object = .BottomRightBox.Text.Split(";"c)
                TargetBottomRight = New Rectangle(CInt(arr(0)), CInt(arr(1)), CInt(arr(2)), CInt(arr(3)))

                arr = .BottomLeftBox.Text.Split(";"c)
                TargetBottomLeft = New Rectangle(CInt(arr(0)), CInt(arr(1)), CInt(arr(2)), CInt(arr(3)))

                arr = .BottomCenterBox.Text.Split(";"c)
                TargetBottomMiddle = New Rectangle(CInt(arr(0)), CInt(arr(1)), CInt(arr(2)), CInt(arr(3)))

                arr = .TopCenterBox.Text.Split(";"c)
                TargetTopMiddle = New Rectangle(CInt(arr(0)), CInt(arr(1)), CInt(arr(2)), CInt(arr(3)))

                arr = .MiddleRightBox.Text.Split(";"c)
                TargetRightMiddle = New Rectangle(CInt(arr(0)), CInt(arr(1)), CInt(arr(2)), CInt(arr(3)))

                arr = .MiddleLeftBox.Text.Split(";"c)
                TargetLeftMiddle = New Rectangle(CInt(arr(0)), CInt(arr(1)), CInt(arr(2)), CInt(arr(3)))

                arr = .MiddleCenterBox.Text.Split(";"c)
                TargetCenter = New Rectangle(CInt(arr(0)), CInt(arr(1)), CInt(arr(2)), CInt(arr(3)))

                arr = .TopRightBox.Text.Split(";"c)
                TargetTopRight = New Rectangle(CInt(arr(0)), CInt(arr(1)), CInt(arr(2)), CInt(arr(3)))

                arr = .TopLeftBox.Text.Split(";"c)
                TargetTopLeft = New Rectangle(CInt(arr(0)), CInt(arr(1)), CInt(arr(2)), CInt(arr(3)))

                RemoveHandler .Canvas.Paint, AddressOf PaintTargetArea
            End With
        End If
    End Sub

    Private Sub PaintTargetArea(ByVal sender As Object, e As PaintEventArgs)
        ' Errors are swallowed, so a missing target control skips the fill instead of throwing
        ' inside the canvas's Paint event.
        On Error Resume Next
        ' The red region starts at the canvas origin and has the target control's width and
        ' height. It is drawn in the Paint event, on top of the canvas background image.
        e.Graphics.FillRectangle(Brushes.Red, New Rectangle(0, 0, _targetControl.Width, _targetControl.Height))

    End Sub

    ''' <summary>
    ''' "Minimum" loads the source rectangles and "Maximum" loads the target rectangles into the
    ''' same boxes. The text format must match what ApplyBoxes parses.
    ''' </summary>
    Private Sub LoadBoxes(ByVal dialog As HudLayoutForm, ByVal view As String)
        If view = "Minimum" Then
            With dialog
                ' In both views the canvas shows the source image behind the boxes.
                .Canvas.BackgroundImage = _sourceImage
                'insert text data into settings
                .BottomRightBox.Text = SourceBottomRight.X & ";" & SourceBottomRight.Y & ";" & SourceBottomRight.Width & ";" & SourceBottomRight.Height
                .BottomLeftBox.Text = SourceBottomLeft.X & ";" & SourceBottomLeft.Y & ";" & SourceBottomLeft.Width & ";" & SourceBottomLeft.Height
                .BottomCenterBox.Text = SourceBottomMiddle.X & ";" & SourceBottomMiddle.Y & ";" & SourceBottomMiddle.Width & ";" & SourceBottomMiddle.Height
                .MiddleLeftBox.Text = SourceLeftMiddle.X & ";" & SourceLeftMiddle.Y & ";" & SourceLeftMiddle.Width & ";" & SourceLeftMiddle.Height
                .MiddleCenterBox.Text = SourceCenter.X & ";" & SourceCenter.Y & ";" & SourceCenter.Width & ";" & SourceCenter.Height
                .TopCenterBox.Text = SourceTopMiddle.X & ";" & SourceTopMiddle.Y & ";" & SourceTopMiddle.Width & ";" & SourceTopMiddle.Height
                .MiddleRightBox.Text = SourceRightMiddle.X & ";" & SourceRightMiddle.Y & ";" & SourceRightMiddle.Width & ";" & SourceRightMiddle.Height
                .TopLeftBox.Text = SourceTopLeft.X & ";" & SourceTopLeft.Y & ";" & SourceTopLeft.Width & ";" & SourceTopLeft.Height
                .TopRightBox.Text = SourceTopRight.X & ";" & SourceTopRight.Y & ";" & SourceTopRight.Width & ";" & SourceTopRight.Height
            End With
        ElseIf view = "Maximum" Then
            ' This handler is added only in the Maximum view; ApplyBoxes removes it again after
            ' OK.
            AddHandler dialog.Canvas.Paint, AddressOf PaintTargetArea
            With dialog
                .Canvas.BackgroundImage = _sourceImage
                'insert text data into settings
                .BottomRightBox.Text = TargetBottomRight.X & ";" & TargetBottomRight.Y & ";" & TargetBottomRight.Width & ";" & TargetBottomRight.Height
                .BottomLeftBox.Text = TargetBottomLeft.X & ";" & TargetBottomLeft.Y & ";" & TargetBottomLeft.Width & ";" & TargetBottomLeft.Height
                .BottomCenterBox.Text = TargetBottomMiddle.X & ";" & TargetBottomMiddle.Y & ";" & TargetBottomMiddle.Width & ";" & TargetBottomMiddle.Height
                .MiddleLeftBox.Text = TargetLeftMiddle.X & ";" & TargetLeftMiddle.Y & ";" & TargetLeftMiddle.Width & ";" & TargetLeftMiddle.Height
                .MiddleCenterBox.Text = TargetCenter.X & ";" & TargetCenter.Y & ";" & TargetCenter.Width & ";" & TargetCenter.Height
                .TopCenterBox.Text = TargetTopMiddle.X & ";" & TargetTopMiddle.Y & ";" & TargetTopMiddle.Width & ";" & TargetTopMiddle.Height
                .MiddleRightBox.Text = TargetRightMiddle.X & ";" & TargetRightMiddle.Y & ";" & TargetRightMiddle.Width & ";" & TargetRightMiddle.Height
                .TopLeftBox.Text = TargetTopLeft.X & ";" & TargetTopLeft.Y & ";" & TargetTopLeft.Width & ";" & TargetTopLeft.Height
                .TopRightBox.Text = TargetTopRight.X & ";" & TargetTopRight.Y & ";" & TargetTopRight.Width & ";" & TargetTopRight.Height
            End With
        End If
    End Sub
#End Region

    Public Property TargetControl As Control
        Get
            Return _targetControl
        End Get
        Set(value As Control)
            ' Errors are ignored. On the first assignment the old target may be Nothing, so
            ' RemoveHandler throws and execution moves on to the assignment. Removing before
            ' adding means that assigning the same control twice still leaves a single Paint
            ' handler.
            On Error Resume Next
            'changing from this to something else
            RemoveHandler _targetControl.Paint, AddressOf PaintTransParent

            _targetControl = value
            'from something to this, but only when i want to
            AddHandler _targetControl.Paint, AddressOf PaintTransParent
            ' Invalidate forces a repaint through PaintDesign. The rectangles are not rescaled to
            ' the new control's size; that happens only when SliceSpec is set.
            _targetControl.Invalidate()
        End Set
    End Property

    Public Property SourceImage As Image
        Get
            Return _sourceImage
        End Get
        Set(value As Image)
            'if there's no value we get crashes, what shall we draw??
            On Error Resume Next
            ' Changing the image does not recut the slices. The source rectangles from the old
            ' image stay until SliceSpec is assigned again.
            _sourceImage = value
            _targetControl.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Default painting
    ''' </summary>
    ''' <param name="sender">Target control</param>
    ''' <remarks></remarks>
    Private Sub PaintDesign(ByVal sender As Object, ByVal e As PaintEventArgs)
        With e.Graphics
            ' sender is late-bound here and must be a control with a BackColor. The target is
            ' wiped with its own back color before the nine pieces are drawn over it.
            .Clear(sender.BackColor)
            Dim Matrix, sub_Matrix As Rectangle
            Matrix = New Rectangle()
            sub_Matrix = New Rectangle()

            'TOP LEFT
            Matrix = SourceTopLeft
            ' Corners keep their target size. The left-column pieces take their X from the target
            ' rectangles, while the right-column pieces below are anchored to the control's right
            ' edge.
            sub_Matrix = New Rectangle(TargetTopLeft.Left, TargetTopLeft.Top, TargetTopLeft.Width, TargetTopLeft.Height)

            'draw the image
            .DrawImage(_sourceImage, sub_Matrix, Matrix, GraphicsUnit.Pixel)

            'LEFT
            Matrix = New Rectangle()
            sub_Matrix = New Rectangle()
            Matrix = SourceLeftMiddle
            ' The left strip's height is whatever the two left corners leave: a 200-pixel-high
            ' control with 50-pixel corners gets a 100-pixel strip. DrawImage scales the source
            ' region into this destination, so the strip stretches.
            sub_Matrix = New Rectangle(TargetLeftMiddle.Left, TargetLeftMiddle.Top, TargetLeftMiddle.Width, _targetControl.Height - TargetTopLeft.Height - TargetBottomLeft.Height)

            'draw the image
            .DrawImage(_sourceImage, sub_Matrix, Matrix, GraphicsUnit.Pixel)

            'BOTTOM LEFT
            Matrix = New Rectangle()
            sub_Matrix = New Rectangle()
            Matrix = SourceBottomLeft
            ' The bottom-left piece is pinned to the control's bottom edge whatever its stored Y,
            ' and it shares the left strip's X.
            sub_Matrix = New Rectangle(TargetLeftMiddle.Left, _targetControl.Height - TargetBottomLeft.Height, TargetBottomLeft.Width, TargetBottomLeft.Height)
            'draw the image
            .DrawImage(_sourceImage, sub_Matrix, Matrix, GraphicsUnit.Pixel)

            'TOP
            Matrix = New Rectangle()
            sub_Matrix = New Rectangle()
            Matrix = SourceTopMiddle
            ' The top strip's width is the control width minus both top corners, for example 400 -
            ' 100 - 100 = 200.
            sub_Matrix = New Rectangle(TargetTopMiddle.Left, TargetTopMiddle.Top, _targetControl.Width - TargetTopRight.Width - TargetTopLeft.Width, TargetTopMiddle.Height)
            'draw the image
            .DrawImage(_sourceImage, sub_Matrix, Matrix, GraphicsUnit.Pixel)

            'CENTER
            Matrix = New Rectangle()
            sub_Matrix = New Rectangle()
            Matrix = SourceCenter
            ' The center fills what the four bands leave in both directions, so it grows with the
            ' control while band thickness stays fixed. A 400x200 control with 100-wide and
            ' 50-high bands gets a 200 by 100 center.
            sub_Matrix = New Rectangle(TargetCenter.Left, TargetCenter.Top, _targetControl.Width - TargetRightMiddle.Width - TargetLeftMiddle.Width, _targetControl.Height - TargetTopMiddle.Height - TargetBottomMiddle.Height)
            'draw the image
            .DrawImage(_sourceImage, sub_Matrix, Matrix, GraphicsUnit.Pixel)

            'BOTTOM
            Matrix = New Rectangle()
            sub_Matrix = New Rectangle()
            Matrix = SourceBottomMiddle
            ' The bottom strip is pinned to the bottom edge and stretched across the width the two
            ' bottom corners leave.
            sub_Matrix = New Rectangle(TargetBottomMiddle.Left, _targetControl.Height - TargetBottomMiddle.Height, _targetControl.Width - TargetBottomRight.Width - TargetBottomLeft.Width, TargetBottomMiddle.Height)
            'draw the image
            .DrawImage(_sourceImage, sub_Matrix, Matrix, GraphicsUnit.Pixel)

            'TOP RIGHT
            Matrix = New Rectangle()
            sub_Matrix = New Rectangle()
            Matrix = SourceTopRight
            ' The right-side pieces ignore their stored X and are placed from the control's
            ' current width, which keeps them on the right edge after a resize.
            sub_Matrix = New Rectangle(_targetControl.Width - TargetTopRight.Width, TargetTopRight.Top, TargetTopRight.Width, TargetTopRight.Height)
            'draw the image
            .DrawImage(_sourceImage, sub_Matrix, Matrix, GraphicsUnit.Pixel)

            'RIGHT
            Matrix = New Rectangle()
            sub_Matrix = New Rectangle()
            Matrix = SourceRightMiddle
            sub_Matrix = New Rectangle(_targetControl.Width - TargetRightMiddle.Width, TargetRightMiddle.Top, TargetRightMiddle.Width, _targetControl.Height - TargetTopRight.Height - TargetBottomRight.Height)
            'draw the image
            .DrawImage(_sourceImage, sub_Matrix, Matrix, GraphicsUnit.Pixel)

            'BOTTOM RIGHT
            Matrix = New Rectangle()
            sub_Matrix = New Rectangle()
            Matrix = SourceBottomRight
            ' The bottom-right corner is anchored on both axes, so it stays in the corner at any
            ' control size.
            sub_Matrix = New Rectangle(_targetControl.Width - TargetBottomRight.Width, _targetControl.Height - TargetBottomRight.Height, TargetBottomRight.Width, TargetBottomRight.Height)
            'draw the image
            .DrawImage(_sourceImage, sub_Matrix, Matrix, GraphicsUnit.Pixel)
        End With
    End Sub

    Private Sub PaintTransParent(ByVal sender As Object, e As PaintEventArgs)
        On Error Resume Next
        ' An error raised anywhere in PaintDesign comes back here and is resumed past the call.
        ' The rest of that drawing is skipped, but nothing is raised from the Paint event.
        PaintDesign(sender, e)
    End Sub

    Private Sub Me_Resize(ByVal sender As Object, e As EventArgs) Handles Me.Resize
        ' Every resize snaps the panel back to 35 by 35 pixels. Its drawing goes onto the target
        ' control, not onto itself.
        Width = 35
        Height = 35
    End Sub
End Class
