<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ClientUpdateForm
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ClientUpdateForm))
        Me.CUProgressBar = New System.Windows.Forms.ProgressBar()
        Me.CULabel = New System.Windows.Forms.Label()
        Me.CUBackgroundWorker = New System.ComponentModel.BackgroundWorker()
        Me.SuspendLayout()
        '
        'CUProgressBar
        '
        Me.CUProgressBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CUProgressBar.BackColor = System.Drawing.Color.White
        Me.CUProgressBar.ForeColor = System.Drawing.Color.FromArgb(CType(CType(114, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(130, Byte), Integer))
        Me.CUProgressBar.Location = New System.Drawing.Point(115, 251)
        Me.CUProgressBar.Margin = New System.Windows.Forms.Padding(4)
        Me.CUProgressBar.Name = "CUProgressBar"
        Me.CUProgressBar.Size = New System.Drawing.Size(396, 16)
        Me.CUProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.CUProgressBar.TabIndex = 5
        '
        'CULabel
        '
        Me.CULabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CULabel.BackColor = System.Drawing.Color.Transparent
        Me.CULabel.Font = New System.Drawing.Font("Segoe UI Light", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.CULabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CULabel.Location = New System.Drawing.Point(15, 340)
        Me.CULabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.CULabel.Name = "CULabel"
        Me.CULabel.Padding = New System.Windows.Forms.Padding(0, 0, 2, 2)
        Me.CULabel.Size = New System.Drawing.Size(309, 24)
        Me.CULabel.TabIndex = 3
        Me.CULabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CULabel.Visible = False
        '
        'ClientUpdateForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(120.0!, 120.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Fuchsia
        Me.BackgroundImage = My.Resources.Resources.gartania_20131
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(625, 375)
        Me.ControlBox = False
        Me.Controls.Add(Me.CULabel)
        Me.Controls.Add(Me.CUProgressBar)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ClientUpdateForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "GartaNia Update"
        Me.TransparencyKey = System.Drawing.Color.Fuchsia
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CUProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents CULabel As System.Windows.Forms.Label
    Friend WithEvents CUBackgroundWorker As System.ComponentModel.BackgroundWorker

End Class
