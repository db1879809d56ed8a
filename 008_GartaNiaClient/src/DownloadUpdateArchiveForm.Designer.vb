<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DownloadUpdateArchiveForm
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
        Me.ButtonCancel = New DevComponents.DotNetBar.ButtonX()
        Me.ProgressBar = New DevComponents.DotNetBar.Controls.ProgressBarX()
        Me.ProgressLabel = New DevComponents.DotNetBar.LabelX()
        Me.TimeLeftLabel = New DevComponents.DotNetBar.LabelX()
        Me.SuspendLayout()
        '
        'ButtonCancel
        '
        Me.ButtonCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonCancel.Image = My.Resources.Resources.Cancel_16x16
        Me.ButtonCancel.Location = New System.Drawing.Point(237, 68)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonCancel.TabIndex = 0
        Me.ButtonCancel.Text = "!Cancel"
        '
        'ProgressBar
        '
        '
        '
        '
        Me.ProgressBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ProgressBar.Location = New System.Drawing.Point(12, 21)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(300, 23)
        Me.ProgressBar.TabIndex = 1
        '
        'ProgressLabel
        '
        Me.ProgressLabel.AutoSize = True
        '
        '
        '
        Me.ProgressLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ProgressLabel.ForeColor = System.Drawing.SystemColors.GrayText
        Me.ProgressLabel.Location = New System.Drawing.Point(13, 50)
        Me.ProgressLabel.Name = "ProgressLabel"
        Me.ProgressLabel.Size = New System.Drawing.Size(79, 15)
        Me.ProgressLabel.TabIndex = 2
        Me.ProgressLabel.Text = "X% at Y Kb/sec"
        '
        'TimeLeftLabel
        '
        Me.TimeLeftLabel.AutoSize = True
        '
        '
        '
        Me.TimeLeftLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TimeLeftLabel.ForeColor = System.Drawing.Color.Black
        Me.TimeLeftLabel.Location = New System.Drawing.Point(13, 68)
        Me.TimeLeftLabel.Name = "TimeLeftLabel"
        Me.TimeLeftLabel.Size = New System.Drawing.Size(81, 15)
        Me.TimeLeftLabel.TabIndex = 3
        Me.TimeLeftLabel.Text = "X sec remaining"
        '
        'DownloadUpdateArchiveForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(324, 103)
        Me.Controls.Add(Me.TimeLeftLabel)
        Me.Controls.Add(Me.ProgressLabel)
        Me.Controls.Add(Me.ProgressBar)
        Me.Controls.Add(Me.ButtonCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DownloadUpdateArchiveForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "!Download update..."
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonCancel As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ProgressBar As DevComponents.DotNetBar.Controls.ProgressBarX
    Friend WithEvents ProgressLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents TimeLeftLabel As DevComponents.DotNetBar.LabelX
End Class
