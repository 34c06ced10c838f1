' Places rectangular panels on a canvas from text typed as left;top;width;height, and saves or
' loads those strings through an INI file. Each text change redraws the paired panel through
' MoveCell, and StepNumber's arrow-key steps go through that same path. SaveLayout and LoadLayout
' use one section name and each Txt-prefixed control's name as the key, so a file saved by one is
' restored by the other.
Imports AlbeTo.INIWriterReaderEngine

Friend NotInheritable Class HudLayoutForm
    'Shows rectangles on form and save configuration to ini file

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

#Region "You can modify only from here to end"

    Private Sub MoveCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftBox.TextChanged, MiddleLeftBox.TextChanged, BottomLeftBox.TextChanged, _
    TopRightBox.TextChanged, MiddleRightBox.TextChanged, BottomRightBox.TextChanged, _
    TopCenterBox.TextChanged, MiddleCenterBox.TextChanged, BottomCenterBox.TextChanged ' Shows rectangles on form when we change value into textboxes
        ' Any failure jumps to eh and ends silently, leaving fields already assigned changed.
        ' Failures include fewer than four fields, a non-numeric field, or no panel with the
        ' derived name.
        On Error GoTo eh
        Dim text, fields() As String
        text = CType(sender, TextBox).Text
        fields = text.Split(";"c)
        ' The panel is found by swapping Txt for Pan in the box's name, so a box and its panel
        ' must share the rest of the name. For example "10;20;100;50" gives Left 10, Top 20, Width
        ' 100, Height 50.
        With DirectCast(Canvas.Controls(Canvas.Controls.IndexOfKey(CType(sender, TextBox).Name.Replace("Txt", "Pan"))), Panel)
            .Left = fields(0)
            .Top = fields(1)
            .Width = fields(2)
            .Height = fields(3)
        End With
eh:
    End Sub

    Private Sub StepNumber(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TopLeftBox.KeyDown, MiddleLeftBox.KeyDown, BottomLeftBox.KeyDown, _
    TopRightBox.KeyDown, MiddleRightBox.KeyDown, BottomRightBox.KeyDown, _
    TopCenterBox.KeyDown, MiddleCenterBox.KeyDown, BottomCenterBox.KeyDown ' change values into textboxes with arrow up and down pressing
        On Error GoTo eh
        If e.KeyCode <> Keys.Up And e.KeyCode <> Keys.Down Then Exit Sub
        Dim sSelStart, sSelLength As Integer
        sSelStart = CType(sender, TextBox).SelectionStart
        If e.KeyCode = Keys.Up Then
            ' The length is measured on the new number before it replaces the selection, so the
            ' whole new value ends up selected. For example a selected 99 becomes 100 with length
            ' 3. A non-numeric selection raises an error and skips to eh.
            sSelLength = Len(CStr(CType(sender, TextBox).SelectedText + 1))
            CType(sender, TextBox).SelectedText = CType(sender, TextBox).SelectedText + 1
        End If
        If e.KeyCode = Keys.Down Then
            sSelLength = Len(CStr(CType(sender, TextBox).SelectedText - 1))
            CType(sender, TextBox).SelectedText = CType(sender, TextBox).SelectedText - 1
        End If
        ' Setting SelectedText moves the caret, so the old position is restored and the new number
        ' selected.
        CType(sender, TextBox).SelectionStart = sSelStart
        CType(sender, TextBox).SelectionLength = sSelLength
eh:
    End Sub

    Private Sub SaveLayout(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveButton.Click 'Save actual layout to .ini
        ' Cancel writes nothing.
        If SaveDialog.ShowDialog = DialogResult.Cancel Then Exit Sub
        Dim writer As IniWriteRequest = New IniWriteRequest
        writer.FileName = SaveDialog.FileName
        writer.PropertyMode = ConversionMode.Version : writer.SectionMode = ConversionMode.Version : writer.ValueMode = ConversionMode.Version
        writer.Section = "Welreto Anti-Cheat Launcher"
        ' Only the form's direct child controls are scanned, and each one named with a Txt prefix
        ' becomes one key holding its raw text.
        For i As Integer = 0 To Me.Controls.Count - 1
            If Microsoft.VisualBasic.Left(Controls(i).Name, 3) = "Txt" Then
                writer.Property = Controls(i).Name
                writer.Value = Controls(i).Text
                INIWriterReaderEngine.WriteIniEntry(writer)
            End If
        Next
    End Sub

    Private Sub LoadLayout(ByVal sender As Object, ByVal e As System.EventArgs) Handles LoadButton.Click 'Load a layout of ini file
        If LoadDialog.ShowDialog = DialogResult.Cancel Then Exit Sub
        Dim reader As IniReadRequest = New IniReadRequest
        reader.FileName = LoadDialog.FileName
        reader.PropertyMode = ConversionMode.Version : reader.SectionMode = ConversionMode.Version : reader.ValueMode = ConversionMode.Version
        reader.Section = "Welreto Anti-Cheat Launcher"
        ' Keys and section match what SaveLayout writes, so each box gets back its saved string.
        For i As Integer = 0 To Me.Controls.Count - 1
            If Microsoft.VisualBasic.Left(Controls(i).Name, 3) = "Txt" Then
                reader.Property = Controls(i).Name
                ' Setting Text raises TextChanged, which redraws the preview through MoveCell.
                Controls(i).Text = INIWriterReaderEngine.ReadIniEntry(reader)
            End If
        Next
    End Sub
#End Region

End Class
