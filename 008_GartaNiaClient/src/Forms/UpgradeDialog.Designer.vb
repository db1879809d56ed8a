Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UpgradeDialog
    Inherits GartaNia.Client.UserInterface.BaseClasses.GartaNiaBaseForm

    'Form overrides dispose to clean up the component list.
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
        Me.UpgradeLabel = New DevComponents.DotNetBar.LabelX()
        Me.NotNowButton = New DevComponents.DotNetBar.ButtonX()
        Me.UpgradeButton = New DevComponents.DotNetBar.ButtonX()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UpgradeLabel
        '
        Me.UpgradeLabel.AutoSize = True
        Me.UpgradeLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.UpgradeLabel.Location = New System.Drawing.Point(44, 21)
        Me.UpgradeLabel.Name = "UpgradeLabel"
        Me.UpgradeLabel.Size = New System.Drawing.Size(173, 18)
        Me.UpgradeLabel.TabIndex = 0
        Me.UpgradeLabel.Text = "@UpgradeGartaniaMessagees."
        '
        'NotNowButton
        '
        Me.NotNowButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.NotNowButton.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.NotNowButton.Location = New System.Drawing.Point(415, 61)
        Me.NotNowButton.Name = "NotNowButton"
        Me.NotNowButton.Size = New System.Drawing.Size(75, 23)
        Me.NotNowButton.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerAware
        Me.NotNowButton.TabIndex = 1
        Me.NotNowButton.Text = "Not now"
        '
        'UpgradeButton
        '
        Me.UpgradeButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.UpgradeButton.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.UpgradeButton.Location = New System.Drawing.Point(333, 61)
        Me.UpgradeButton.Name = "UpgradeButton"
        Me.UpgradeButton.Size = New System.Drawing.Size(75, 23)
        Me.UpgradeButton.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerAware
        Me.UpgradeButton.TabIndex = 2
        Me.UpgradeButton.Text = "Upgrade"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.GartaNia_32x32
        Me.PictureBox1.Location = New System.Drawing.Point(4, 11)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox1.TabIndex = 3
        Me.PictureBox1.TabStop = False
        '
        'UpgradeDialog
        '
        Me.AcceptButton = Me.UpgradeButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(504, 97)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.UpgradeButton)
        Me.Controls.Add(Me.NotNowButton)
        Me.Controls.Add(Me.UpgradeLabel)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UpgradeDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "GartaNia"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents UpgradeLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents NotNowButton As DevComponents.DotNetBar.ButtonX
    Friend WithEvents UpgradeButton As DevComponents.DotNetBar.ButtonX
    Friend WithEvents PictureBox1 As Windows.Forms.PictureBox
End Class
End Namespace
