<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BasicSettingsControl
    Inherits UserInterface.BaseClasses.GartaNiaBaseControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        Try
            If disposing Then
                'Dispose managed objects
                Try
                    ClearMemory()
                Catch
                End Try
            End If

            'Dispose other components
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
        Me.UserPictureBox = New System.Windows.Forms.PictureBox()
        Me.UserNameLabel = New DevComponents.DotNetBar.LabelX()
        Me.UserEmailLabel = New DevComponents.DotNetBar.LabelX()
        CType(Me.UserPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UserPictureBox
        '
        Me.UserPictureBox.Cursor = System.Windows.Forms.Cursors.Hand
        Me.UserPictureBox.Location = New System.Drawing.Point(9, 6)
        Me.UserPictureBox.MaximumSize = New System.Drawing.Size(72, 72)
        Me.UserPictureBox.MinimumSize = New System.Drawing.Size(72, 72)
        Me.UserPictureBox.Name = "UserPictureBox"
        Me.UserPictureBox.Size = New System.Drawing.Size(72, 72)
        Me.UserPictureBox.TabIndex = 0
        Me.UserPictureBox.TabStop = False
        '
        'UserNameLabel
        '
        Me.UserNameLabel.AutoSize = True
        '
        '
        '
        Me.UserNameLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.UserNameLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserNameLabel.Location = New System.Drawing.Point(88, 6)
        Me.UserNameLabel.Name = "UserNameLabel"
        Me.UserNameLabel.Size = New System.Drawing.Size(99, 26)
        Me.UserNameLabel.TabIndex = 1
        Me.UserNameLabel.Text = "!User name"
        '
        'UserEmailLabel
        '
        Me.UserEmailLabel.AutoSize = True
        '
        '
        '
        Me.UserEmailLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.UserEmailLabel.Location = New System.Drawing.Point(88, 38)
        Me.UserEmailLabel.Name = "UserEmailLabel"
        Me.UserEmailLabel.Size = New System.Drawing.Size(73, 15)
        Me.UserEmailLabel.TabIndex = 2
        Me.UserEmailLabel.Text = "!Primary email"
        '
        'BasicSettingsControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.UserEmailLabel)
        Me.Controls.Add(Me.UserNameLabel)
        Me.Controls.Add(Me.UserPictureBox)
        Me.MaximumSize = New System.Drawing.Size(290, 80)
        Me.MinimumSize = New System.Drawing.Size(290, 80)
        Me.Name = "BasicSettingsControl"
        Me.Size = New System.Drawing.Size(290, 80)
        CType(Me.UserPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents UserPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents UserNameLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents UserEmailLabel As DevComponents.DotNetBar.LabelX
End Class
