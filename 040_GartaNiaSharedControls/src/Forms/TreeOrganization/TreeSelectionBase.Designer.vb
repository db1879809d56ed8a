Namespace Forms.TreeOrganization
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TreeSelectionBase
    Inherits DevComponents.DotNetBar.Office2007Form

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
        Me.OKButton = New DevComponents.DotNetBar.ButtonX()
        Me.CancelButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.CaptionLabelX = New DevComponents.DotNetBar.LabelX()
        Me.TreeControlPanel = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'OKButton
        '
        Me.OKButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.OKButton.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2010WithBackground
        Me.OKButton.Enabled = False
        Me.OKButton.Location = New System.Drawing.Point(190, 450)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(87, 27)
        Me.OKButton.TabIndex = 2
        Me.OKButton.Text = "OK"
        '
        'CancelButtonX
        '
        Me.CancelButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.CancelButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2010WithBackground
        Me.CancelButtonX.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButtonX.Location = New System.Drawing.Point(297, 450)
        Me.CancelButtonX.Name = "CancelButtonX"
        Me.CancelButtonX.Size = New System.Drawing.Size(87, 27)
        Me.CancelButtonX.TabIndex = 3
        Me.CancelButtonX.Text = "Cancel"
        '
        'CaptionLabelX
        '
        Me.CaptionLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CaptionLabelX.Location = New System.Drawing.Point(14, 3)
        Me.CaptionLabelX.Name = "CaptionLabelX"
        Me.CaptionLabelX.Size = New System.Drawing.Size(379, 27)
        Me.CaptionLabelX.TabIndex = 2
        Me.CaptionLabelX.Text = "Label caption"
        '
        'TreeControlPanel
        '
        Me.TreeControlPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TreeControlPanel.Location = New System.Drawing.Point(14, 37)
        Me.TreeControlPanel.Name = "TreeControlPanel"
        Me.TreeControlPanel.Size = New System.Drawing.Size(371, 393)
        Me.TreeControlPanel.TabIndex = 4
        '
        'TreeSelectionBase
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.CancelButtonX
        Me.ClientSize = New System.Drawing.Size(390, 477)
        Me.Controls.Add(Me.TreeControlPanel)
        Me.Controls.Add(Me.CaptionLabelX)
        Me.Controls.Add(Me.CancelButtonX)
        Me.Controls.Add(Me.OKButton)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(406, 513)
        Me.Name = "TreeSelectionBase"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "FormCaption"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OKButton As DevComponents.DotNetBar.ButtonX
    Friend WithEvents CancelButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents CaptionLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents TreeControlPanel As System.Windows.Forms.Panel
End Class
End Namespace
