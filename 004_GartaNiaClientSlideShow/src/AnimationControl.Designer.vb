<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AnimationControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SlideShowPanel = New System.Windows.Forms.Panel()
        Me.AppearingImage = New GartaNia.Client.SlideShow.AppearingImage()
        Me.SlideShowPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'SlideShowPanel
        '
        Me.SlideShowPanel.BackColor = System.Drawing.Color.Transparent
        Me.SlideShowPanel.Controls.Add(Me.AppearingImage)
        Me.SlideShowPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SlideShowPanel.Location = New System.Drawing.Point(0, 0)
        Me.SlideShowPanel.Name = "SlideShowPanel"
        Me.SlideShowPanel.Size = New System.Drawing.Size(434, 263)
        Me.SlideShowPanel.TabIndex = 0
        '
        'AppearingImage
        '
        Me.AppearingImage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AppearingImage.Location = New System.Drawing.Point(0, 0)
        Me.AppearingImage.MinimumSize = New System.Drawing.Size(100, 100)
        Me.AppearingImage.Name = "AppearingImage"
        Me.AppearingImage.Opacity = 0.65R
        Me.AppearingImage.Size = New System.Drawing.Size(434, 263)
        Me.AppearingImage.TabIndex = 1
        Me.AppearingImage.Text = "AppearingImage"
        Me.AppearingImage.Transparent = True
        '
        'AnimationControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.SlideShowPanel)
        Me.Name = "AnimationControl"
        Me.Size = New System.Drawing.Size(434, 263)
        Me.SlideShowPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SlideShowPanel As Panel
    Friend WithEvents AppearingImage As AppearingImage
End Class
