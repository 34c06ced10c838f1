' Binds up to four state images (normal, hover, pressed, disabled) to a target object through a
' BoundControl. The images come either from an array or from a sheet cut by ImageTools.SliceImage,
' and each state picks one by index, with -1 leaving that state unset. Depending on the BindMode,
' each chosen image is registered as that state's image or background image. The normal image is
' then assigned to the target through a late-bound property set.
Partial Public NotInheritable Class ImageBinder

    Private boundObject As Object
    Private currentMode As BindMode
    Private normalImage As Image
    Private hoverImage As Image
    Private pressedImage As Image
    Private disabledImage As Image
    Private controlBinding As BoundControl

    ''' <summary>
    ''' Slicing happens before the index check, so indices must fit the tile count: a 64x32 sheet
    ''' with 32x32 slices yields two tiles, and only 0 and 1 are valid. Tiles are numbered column by
    ''' column.
    ''' </summary>
    Public Sub New(ByRef target As Object, ByVal mode As BindMode, ByVal sourceImage As Image, ByVal sliceSize As Size, Optional ByVal normalIndex As Short = -1, Optional ByVal hoverIndex As Short = -1, Optional ByVal pressedIndex As Short = -1, Optional ByVal disabledIndex As Short = -1)
        Me.New(target, mode, ImageTools.SliceImage(sourceImage, sliceSize), normalIndex, hoverIndex, pressedIndex, disabledIndex)
    End Sub

    Public Sub New(ByRef target As Object, ByVal mode As BindMode, ByVal images As Image(), Optional ByVal normalIndex As Short = -1, Optional ByVal hoverIndex As Short = -1, Optional ByVal pressedIndex As Short = -1, Optional ByVal disabledIndex As Short = -1)
        boundObject = target
        currentMode = mode

        ' Or evaluates every comparison, and any index below -1 or past the last element throws.
        ' Example: with four images, 3 is accepted and 4 throws.
        If normalIndex < -1 Or normalIndex > images.Length - 1 Or (hoverIndex < -1 Or hoverIndex > images.Length - 1) Or (pressedIndex < -1 Or pressedIndex > images.Length - 1) Or (disabledIndex < -1 Or disabledIndex > images.Length - 1) Then
            Throw New Exception(ResourceStrings.GetString(-1015029398))
        End If

        If normalIndex <> -1 Then
            normalImage = images(normalIndex)
        End If
        If hoverIndex <> -1 Then
            hoverImage = images(hoverIndex)
        End If
        If pressedIndex <> -1 Then
            pressedImage = images(pressedIndex)
        End If
        If disabledIndex <> -1 Then
            disabledImage = images(disabledIndex)
        End If

        controlBinding = New BoundControl(boundObject, False)

        With controlBinding
            If normalImage IsNot Nothing Then
                If mode = BindMode.Image Then
                    .States().Normal().SetImage(normalImage)
                Else
                    .States().Normal().SetBackgroundImage(normalImage)
                End If
            End If

            If hoverImage IsNot Nothing Then
                If mode = BindMode.Image Then
                    .States().Hover().SetImage(hoverImage)
                Else
                    .States().Hover().SetBackgroundImage(hoverImage)
                End If
            End If

            If pressedImage IsNot Nothing Then
                If mode = BindMode.Image Then
                    .States().Pressed().SetImage(pressedImage)
                Else
                    .States().Pressed().SetBackgroundImage(pressedImage)
                End If
            End If

            If disabledImage IsNot Nothing Then
                If mode = BindMode.Image Then
                    .States().Disabled().SetImage(disabledImage)
                Else
                    .States().Disabled().SetBackgroundImage(disabledImage)
                End If
            End If

            If mode = BindMode.Image Then
                ' Both branches assign normalImage, so with normalIndex -1 the target property is
                ' set to Nothing; the property name comes from ResourceStrings.
                CallByName(boundObject, ResourceStrings.GetString(-1015029076), CallType.Set, normalImage)
            Else
                CallByName(boundObject, ResourceStrings.GetString(-1015029118), CallType.Set, normalImage)
            End If
        End With
    End Sub

End Class
