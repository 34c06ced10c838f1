<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LauncherForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Worker = New System.ComponentModel.BackgroundWorker()
        Me.SkinPanel = New AlbeTo.SlicedImagePanel()
        Me.SuspendLayout()
        '
        'SkinPanel
        '
        Me.SkinPanel.Location = New System.Drawing.Point(0, 0)
        Me.SkinPanel.Name = "SkinPanel"
        Me.SkinPanel.Size = New System.Drawing.Size(35, 35)
        Me.SkinPanel.TargetControl = Me
        '
        'LauncherForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(640, 400)
        Me.Controls.Add(Me.SkinPanel)
        Me.Name = "LauncherForm"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Worker As System.ComponentModel.BackgroundWorker
    Friend WithEvents SkinPanel As AlbeTo.SlicedImagePanel

End Class
