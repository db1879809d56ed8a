Imports DevComponents.DotNetBar

Namespace UserInterface.Localize
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LabelTextEditor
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
        Me.CancelButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.OKButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.MainRichTextBox = New System.Windows.Forms.RichTextBox()
        Me.SuspendLayout()
        '
        'CancelButtonX
        '
        Me.CancelButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.CancelButtonX.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.CancelButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.CancelButtonX.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButtonX.Location = New System.Drawing.Point(626, 279)
        Me.CancelButtonX.Name = "CancelButtonX"
        Me.CancelButtonX.Size = New System.Drawing.Size(87, 27)
        Me.CancelButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.CancelButtonX.TabIndex = 4
        Me.CancelButtonX.Text = "!Cancel"
        '
        'OKButtonX
        '
        Me.OKButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.OKButtonX.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.OKButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.OKButtonX.Location = New System.Drawing.Point(530, 279)
        Me.OKButtonX.Name = "OKButtonX"
        Me.OKButtonX.Size = New System.Drawing.Size(87, 27)
        Me.OKButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.OKButtonX.TabIndex = 3
        Me.OKButtonX.Text = "!OK"
        '
        'MainRichTextBox
        '
        Me.MainRichTextBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.MainRichTextBox.Location = New System.Drawing.Point(0, 0)
        Me.MainRichTextBox.Name = "MainRichTextBox"
        Me.MainRichTextBox.Size = New System.Drawing.Size(721, 272)
        Me.MainRichTextBox.TabIndex = 5
        Me.MainRichTextBox.Text = ""
        '
        'LabelTextEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.CancelButtonX
        Me.ClientSize = New System.Drawing.Size(721, 314)
        Me.ControlBox = False
        Me.Controls.Add(Me.MainRichTextBox)
        Me.Controls.Add(Me.CancelButtonX)
        Me.Controls.Add(Me.OKButtonX)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "LabelTextEditor"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "LabelTextEditor"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CancelButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents OKButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents MainRichTextBox As System.Windows.Forms.RichTextBox
End Class
End Namespace
