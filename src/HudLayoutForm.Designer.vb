<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HudLayoutForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents BottomCenterBox As TextBox
    Friend WithEvents BottomCenterLabel As Label
    Friend WithEvents MiddleCenterBox As TextBox
    Friend WithEvents MiddleCenterLabel As Label
    Friend WithEvents TopCenterBox As TextBox
    Friend WithEvents TopCenterLabel As Label
    Friend WithEvents BottomRightBox As TextBox
    Friend WithEvents BottomRightLabel As Label
    Friend WithEvents MiddleRightBox As TextBox
    Friend WithEvents MiddleRightLabel As Label
    Friend WithEvents TopRightBox As TextBox
    Friend WithEvents TopRightLabel As Label
    Friend WithEvents BottomLeftBox As TextBox
    Friend WithEvents BottomLeftLabel As Label
    Friend WithEvents MiddleLeftBox As TextBox
    Friend WithEvents MiddleLeftLabel As Label
    Friend WithEvents TopLeftBox As TextBox
    Friend WithEvents TopLeftLabel As Label
    Friend WithEvents OkButton As Button
    Friend WithEvents CancelButton As Button
    Friend WithEvents LoadButton As Button
    Friend WithEvents SaveButton As Button
    Friend WithEvents LoadDialog As OpenFileDialog
    Friend WithEvents SaveDialog As SaveFileDialog
    Friend WithEvents PreviewHost As Panel
    Friend WithEvents Canvas As Panel
    Friend WithEvents BottomRightCell As Panel
    Friend WithEvents BottomCenterCell As Panel
    Friend WithEvents BottomLeftCell As Panel
    Friend WithEvents TopRightCell As Panel
    Friend WithEvents TopCenterCell As Panel
    Friend WithEvents MiddleRightCell As Panel
    Friend WithEvents MiddleLeftCell As Panel
    Friend WithEvents MiddleCenterCell As Panel
    Friend WithEvents TopLeftCell As Panel

#Region "Windows Form Designer generated code "
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.BottomCenterBox = New System.Windows.Forms.TextBox()
        Me.BottomCenterLabel = New System.Windows.Forms.Label()
        Me.MiddleCenterBox = New System.Windows.Forms.TextBox()
        Me.MiddleCenterLabel = New System.Windows.Forms.Label()
        Me.TopCenterBox = New System.Windows.Forms.TextBox()
        Me.TopCenterLabel = New System.Windows.Forms.Label()
        Me.BottomRightBox = New System.Windows.Forms.TextBox()
        Me.BottomRightLabel = New System.Windows.Forms.Label()
        Me.MiddleRightBox = New System.Windows.Forms.TextBox()
        Me.MiddleRightLabel = New System.Windows.Forms.Label()
        Me.TopRightBox = New System.Windows.Forms.TextBox()
        Me.TopRightLabel = New System.Windows.Forms.Label()
        Me.BottomLeftBox = New System.Windows.Forms.TextBox()
        Me.BottomLeftLabel = New System.Windows.Forms.Label()
        Me.MiddleLeftBox = New System.Windows.Forms.TextBox()
        Me.MiddleLeftLabel = New System.Windows.Forms.Label()
        Me.TopLeftBox = New System.Windows.Forms.TextBox()
        Me.TopLeftLabel = New System.Windows.Forms.Label()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.LoadButton = New System.Windows.Forms.Button()
        Me.SaveButton = New System.Windows.Forms.Button()
        Me.LoadDialog = New System.Windows.Forms.OpenFileDialog()
        Me.SaveDialog = New System.Windows.Forms.SaveFileDialog()
        Me.PreviewHost = New System.Windows.Forms.Panel()
        Me.Canvas = New System.Windows.Forms.Panel()
        Me.BottomRightCell = New System.Windows.Forms.Panel()
        Me.BottomCenterCell = New System.Windows.Forms.Panel()
        Me.BottomLeftCell = New System.Windows.Forms.Panel()
        Me.TopRightCell = New System.Windows.Forms.Panel()
        Me.TopCenterCell = New System.Windows.Forms.Panel()
        Me.MiddleRightCell = New System.Windows.Forms.Panel()
        Me.MiddleLeftCell = New System.Windows.Forms.Panel()
        Me.MiddleCenterCell = New System.Windows.Forms.Panel()
        Me.TopLeftCell = New System.Windows.Forms.Panel()
        Me.PreviewHost.SuspendLayout()
        Me.Canvas.SuspendLayout()
        Me.SuspendLayout()
        '
        'BottomCenterBox
        '
        Me.BottomCenterBox.Location = New System.Drawing.Point(314, 67)
        Me.BottomCenterBox.Name = "TxtMB"
        Me.BottomCenterBox.Size = New System.Drawing.Size(155, 20)
        Me.BottomCenterBox.TabIndex = 35
        '
        'BottomCenterLabel
        '
        Me.BottomCenterLabel.AutoSize = True
        Me.BottomCenterLabel.Location = New System.Drawing.Point(279, 70)
        Me.BottomCenterLabel.Name = "Label9"
        Me.BottomCenterLabel.Size = New System.Drawing.Size(29, 13)
        Me.BottomCenterLabel.TabIndex = 34
        Me.BottomCenterLabel.Text = "MB :"
        '
        'MiddleCenterBox
        '
        Me.MiddleCenterBox.Location = New System.Drawing.Point(314, 38)
        Me.MiddleCenterBox.Name = "TxtMM"
        Me.MiddleCenterBox.Size = New System.Drawing.Size(155, 20)
        Me.MiddleCenterBox.TabIndex = 33
        '
        'MiddleCenterLabel
        '
        Me.MiddleCenterLabel.AutoSize = True
        Me.MiddleCenterLabel.Location = New System.Drawing.Point(279, 41)
        Me.MiddleCenterLabel.Name = "Label8"
        Me.MiddleCenterLabel.Size = New System.Drawing.Size(31, 13)
        Me.MiddleCenterLabel.TabIndex = 32
        Me.MiddleCenterLabel.Text = "MM :"
        '
        'TopCenterBox
        '
        Me.TopCenterBox.Location = New System.Drawing.Point(314, 12)
        Me.TopCenterBox.Name = "TxtMH"
        Me.TopCenterBox.Size = New System.Drawing.Size(155, 20)
        Me.TopCenterBox.TabIndex = 31
        '
        'TopCenterLabel
        '
        Me.TopCenterLabel.AutoSize = True
        Me.TopCenterLabel.Location = New System.Drawing.Point(279, 15)
        Me.TopCenterLabel.Name = "Label7"
        Me.TopCenterLabel.Size = New System.Drawing.Size(30, 13)
        Me.TopCenterLabel.TabIndex = 30
        Me.TopCenterLabel.Text = "MH :"
        '
        'BottomRightBox
        '
        Me.BottomRightBox.Location = New System.Drawing.Point(570, 64)
        Me.BottomRightBox.Name = "TxtBD"
        Me.BottomRightBox.Size = New System.Drawing.Size(155, 20)
        Me.BottomRightBox.TabIndex = 29
        '
        'BottomRightLabel
        '
        Me.BottomRightLabel.AutoSize = True
        Me.BottomRightLabel.Location = New System.Drawing.Point(535, 67)
        Me.BottomRightLabel.Name = "Label6"
        Me.BottomRightLabel.Size = New System.Drawing.Size(28, 13)
        Me.BottomRightLabel.TabIndex = 28
        Me.BottomRightLabel.Text = "BD :"
        '
        'MiddleRightBox
        '
        Me.MiddleRightBox.Location = New System.Drawing.Point(570, 38)
        Me.MiddleRightBox.Name = "TxtMD"
        Me.MiddleRightBox.Size = New System.Drawing.Size(155, 20)
        Me.MiddleRightBox.TabIndex = 27
        '
        'MiddleRightLabel
        '
        Me.MiddleRightLabel.AutoSize = True
        Me.MiddleRightLabel.Location = New System.Drawing.Point(535, 41)
        Me.MiddleRightLabel.Name = "Label5"
        Me.MiddleRightLabel.Size = New System.Drawing.Size(30, 13)
        Me.MiddleRightLabel.TabIndex = 26
        Me.MiddleRightLabel.Text = "MD :"
        '
        'TopRightBox
        '
        Me.TopRightBox.Location = New System.Drawing.Point(570, 12)
        Me.TopRightBox.Name = "TxtHD"
        Me.TopRightBox.Size = New System.Drawing.Size(155, 20)
        Me.TopRightBox.TabIndex = 25
        '
        'TopRightLabel
        '
        Me.TopRightLabel.AutoSize = True
        Me.TopRightLabel.Location = New System.Drawing.Point(535, 15)
        Me.TopRightLabel.Name = "Label4"
        Me.TopRightLabel.Size = New System.Drawing.Size(29, 13)
        Me.TopRightLabel.TabIndex = 24
        Me.TopRightLabel.Text = "HD :"
        '
        'BottomLeftBox
        '
        Me.BottomLeftBox.Location = New System.Drawing.Point(50, 64)
        Me.BottomLeftBox.Name = "TxtBG"
        Me.BottomLeftBox.Size = New System.Drawing.Size(155, 20)
        Me.BottomLeftBox.TabIndex = 23
        '
        'BottomLeftLabel
        '
        Me.BottomLeftLabel.AutoSize = True
        Me.BottomLeftLabel.Location = New System.Drawing.Point(15, 67)
        Me.BottomLeftLabel.Name = "Label3"
        Me.BottomLeftLabel.Size = New System.Drawing.Size(28, 13)
        Me.BottomLeftLabel.TabIndex = 22
        Me.BottomLeftLabel.Text = "BG :"
        '
        'MiddleLeftBox
        '
        Me.MiddleLeftBox.Location = New System.Drawing.Point(50, 38)
        Me.MiddleLeftBox.Name = "TxtMG"
        Me.MiddleLeftBox.Size = New System.Drawing.Size(155, 20)
        Me.MiddleLeftBox.TabIndex = 21
        '
        'MiddleLeftLabel
        '
        Me.MiddleLeftLabel.AutoSize = True
        Me.MiddleLeftLabel.Location = New System.Drawing.Point(15, 41)
        Me.MiddleLeftLabel.Name = "Label2"
        Me.MiddleLeftLabel.Size = New System.Drawing.Size(30, 13)
        Me.MiddleLeftLabel.TabIndex = 20
        Me.MiddleLeftLabel.Text = "MG :"
        '
        'TopLeftBox
        '
        Me.TopLeftBox.Location = New System.Drawing.Point(50, 12)
        Me.TopLeftBox.Name = "TxtHG"
        Me.TopLeftBox.Size = New System.Drawing.Size(155, 20)
        Me.TopLeftBox.TabIndex = 19
        '
        'TopLeftLabel
        '
        Me.TopLeftLabel.AutoSize = True
        Me.TopLeftLabel.Location = New System.Drawing.Point(15, 15)
        Me.TopLeftLabel.Name = "Label1"
        Me.TopLeftLabel.Size = New System.Drawing.Size(29, 13)
        Me.TopLeftLabel.TabIndex = 18
        Me.TopLeftLabel.Text = "HG :"
        '
        'OkButton
        '
        Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OkButton.Location = New System.Drawing.Point(641, 482)
        Me.OkButton.Name = "CmdOK"
        Me.OkButton.Size = New System.Drawing.Size(86, 30)
        Me.OkButton.TabIndex = 36
        Me.OkButton.Text = "Save"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(549, 482)
        Me.CancelButton.Name = "CmdCancel"
        Me.CancelButton.Size = New System.Drawing.Size(86, 30)
        Me.CancelButton.TabIndex = 37
        Me.CancelButton.Text = "Close Form"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'LoadButton
        '
        Me.LoadButton.Location = New System.Drawing.Point(18, 482)
        Me.LoadButton.Name = "Button1"
        Me.LoadButton.Size = New System.Drawing.Size(86, 30)
        Me.LoadButton.TabIndex = 39
        Me.LoadButton.Text = "Open..."
        Me.LoadButton.UseVisualStyleBackColor = True
        '
        'SaveButton
        '
        Me.SaveButton.Location = New System.Drawing.Point(110, 482)
        Me.SaveButton.Name = "Button2"
        Me.SaveButton.Size = New System.Drawing.Size(86, 30)
        Me.SaveButton.TabIndex = 40
        Me.SaveButton.Text = "Save As..."
        Me.SaveButton.UseVisualStyleBackColor = True
        '
        'LoadDialog
        '
        Me.LoadDialog.Filter = "ini files (*.ini)|*.ini"
        '
        'SaveDialog
        '
        Me.SaveDialog.Filter = "ini files (*.ini)|*.ini"
        '
        'PreviewHost
        '
        Me.PreviewHost.AutoScroll = True
        Me.PreviewHost.Controls.Add(Me.Canvas)
        Me.PreviewHost.Location = New System.Drawing.Point(18, 99)
        Me.PreviewHost.Name = "Panel1"
        Me.PreviewHost.Size = New System.Drawing.Size(707, 377)
        Me.PreviewHost.TabIndex = 41
        '
        'Canvas
        '
        Me.Canvas.AutoSize = True
        Me.Canvas.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Canvas.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Canvas.Controls.Add(Me.BottomRightCell)
        Me.Canvas.Controls.Add(Me.BottomCenterCell)
        Me.Canvas.Controls.Add(Me.BottomLeftCell)
        Me.Canvas.Controls.Add(Me.TopRightCell)
        Me.Canvas.Controls.Add(Me.TopCenterCell)
        Me.Canvas.Controls.Add(Me.MiddleRightCell)
        Me.Canvas.Controls.Add(Me.MiddleLeftCell)
        Me.Canvas.Controls.Add(Me.MiddleCenterCell)
        Me.Canvas.Controls.Add(Me.TopLeftCell)
        Me.Canvas.Location = New System.Drawing.Point(0, 0)
        Me.Canvas.Name = "Pan"
        Me.Canvas.Size = New System.Drawing.Size(707, 377)
        Me.Canvas.TabIndex = 39
        '
        'BottomRightCell
        '
        Me.BottomRightCell.BackColor = System.Drawing.Color.Transparent
        Me.BottomRightCell.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.BottomRightCell.Location = New System.Drawing.Point(175, 121)
        Me.BottomRightCell.Name = "PanBD"
        Me.BottomRightCell.Size = New System.Drawing.Size(66, 36)
        Me.BottomRightCell.TabIndex = 6
        '
        'BottomCenterCell
        '
        Me.BottomCenterCell.BackColor = System.Drawing.Color.Transparent
        Me.BottomCenterCell.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.BottomCenterCell.Location = New System.Drawing.Point(103, 121)
        Me.BottomCenterCell.Name = "PanMB"
        Me.BottomCenterCell.Size = New System.Drawing.Size(66, 36)
        Me.BottomCenterCell.TabIndex = 5
        '
        'BottomLeftCell
        '
        Me.BottomLeftCell.BackColor = System.Drawing.Color.Transparent
        Me.BottomLeftCell.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.BottomLeftCell.Location = New System.Drawing.Point(31, 121)
        Me.BottomLeftCell.Name = "PanBG"
        Me.BottomLeftCell.Size = New System.Drawing.Size(66, 36)
        Me.BottomLeftCell.TabIndex = 4
        '
        'TopRightCell
        '
        Me.TopRightCell.BackColor = System.Drawing.Color.Transparent
        Me.TopRightCell.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TopRightCell.Location = New System.Drawing.Point(175, 37)
        Me.TopRightCell.Name = "PanHD"
        Me.TopRightCell.Size = New System.Drawing.Size(66, 36)
        Me.TopRightCell.TabIndex = 1
        '
        'TopCenterCell
        '
        Me.TopCenterCell.BackColor = System.Drawing.Color.Transparent
        Me.TopCenterCell.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TopCenterCell.Location = New System.Drawing.Point(103, 37)
        Me.TopCenterCell.Name = "PanMH"
        Me.TopCenterCell.Size = New System.Drawing.Size(66, 36)
        Me.TopCenterCell.TabIndex = 1
        '
        'MiddleRightCell
        '
        Me.MiddleRightCell.BackColor = System.Drawing.Color.Transparent
        Me.MiddleRightCell.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MiddleRightCell.Location = New System.Drawing.Point(175, 79)
        Me.MiddleRightCell.Name = "PanMD"
        Me.MiddleRightCell.Size = New System.Drawing.Size(66, 36)
        Me.MiddleRightCell.TabIndex = 3
        '
        'MiddleLeftCell
        '
        Me.MiddleLeftCell.BackColor = System.Drawing.Color.Transparent
        Me.MiddleLeftCell.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MiddleLeftCell.Location = New System.Drawing.Point(31, 79)
        Me.MiddleLeftCell.Name = "PanMG"
        Me.MiddleLeftCell.Size = New System.Drawing.Size(66, 36)
        Me.MiddleLeftCell.TabIndex = 2
        '
        'MiddleCenterCell
        '
        Me.MiddleCenterCell.BackColor = System.Drawing.Color.Transparent
        Me.MiddleCenterCell.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MiddleCenterCell.Location = New System.Drawing.Point(103, 79)
        Me.MiddleCenterCell.Name = "PanMM"
        Me.MiddleCenterCell.Size = New System.Drawing.Size(66, 36)
        Me.MiddleCenterCell.TabIndex = 1
        '
        'TopLeftCell
        '
        Me.TopLeftCell.BackColor = System.Drawing.Color.Transparent
        Me.TopLeftCell.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TopLeftCell.Location = New System.Drawing.Point(31, 37)
        Me.TopLeftCell.Name = "PanHG"
        Me.TopLeftCell.Size = New System.Drawing.Size(66, 36)
        Me.TopLeftCell.TabIndex = 0
        '
        'HudLayoutForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(740, 521)
        Me.Controls.Add(Me.PreviewHost)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.LoadButton)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.BottomCenterBox)
        Me.Controls.Add(Me.BottomCenterLabel)
        Me.Controls.Add(Me.MiddleCenterBox)
        Me.Controls.Add(Me.MiddleCenterLabel)
        Me.Controls.Add(Me.TopCenterBox)
        Me.Controls.Add(Me.TopCenterLabel)
        Me.Controls.Add(Me.BottomRightBox)
        Me.Controls.Add(Me.BottomRightLabel)
        Me.Controls.Add(Me.MiddleRightBox)
        Me.Controls.Add(Me.MiddleRightLabel)
        Me.Controls.Add(Me.TopRightBox)
        Me.Controls.Add(Me.TopRightLabel)
        Me.Controls.Add(Me.BottomLeftBox)
        Me.Controls.Add(Me.BottomLeftLabel)
        Me.Controls.Add(Me.MiddleLeftBox)
        Me.Controls.Add(Me.MiddleLeftLabel)
        Me.Controls.Add(Me.TopLeftBox)
        Me.Controls.Add(Me.TopLeftLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Form1"
        Me.Text = "Welreto Anti-Cheat Launcher"
        Me.PreviewHost.ResumeLayout(False)
        Me.PreviewHost.PerformLayout()
        Me.Canvas.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
