<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewNameSelection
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
        Me.components = New System.ComponentModel.Container()
        Me.OKButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.CancelButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.SelectNewNameLabelX = New DevComponents.DotNetBar.LabelX()
        Me.NameTextBoxTrim = New GartaNia.SharedControls.UserInterface.Controls.TextBoxTrim()
        Me.SuspendLayout()
        '
        'OKButtonX
        '
        Me.OKButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.OKButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb
        Me.OKButtonX.Location = New System.Drawing.Point(192, 127)
        Me.OKButtonX.Name = "OKButtonX"
        Me.OKButtonX.Size = New System.Drawing.Size(87, 27)
        Me.OKButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.OKButtonX.TabIndex = 2
        Me.OKButtonX.Text = "OK"
        '
        'CancelButtonX
        '
        Me.CancelButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.CancelButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb
        Me.CancelButtonX.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButtonX.Location = New System.Drawing.Point(297, 127)
        Me.CancelButtonX.Name = "CancelButtonX"
        Me.CancelButtonX.Size = New System.Drawing.Size(87, 27)
        Me.CancelButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CancelButtonX.TabIndex = 3
        Me.CancelButtonX.Text = "Cancel"
        '
        'SelectNewNameLabelX
        '
        '
        '
        '
        Me.SelectNewNameLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SelectNewNameLabelX.Location = New System.Drawing.Point(14, 3)
        Me.SelectNewNameLabelX.Name = "SelectNewNameLabelX"
        Me.SelectNewNameLabelX.Size = New System.Drawing.Size(379, 48)
        Me.SelectNewNameLabelX.TabIndex = 0
        Me.SelectNewNameLabelX.Text = "Select new name"
        Me.SelectNewNameLabelX.WordWrap = True
        '
        'NameTextBoxTrim
        '
        Me.NameTextBoxTrim.ErrorProviderControl = Me.NameTextBoxTrim
        Me.NameTextBoxTrim.IsMandatory = True
        Me.NameTextBoxTrim.Location = New System.Drawing.Point(14, 59)
        Me.NameTextBoxTrim.Name = "NameTextBoxTrim"
        Me.NameTextBoxTrim.Size = New System.Drawing.Size(352, 23)
        Me.NameTextBoxTrim.TabIndex = 1
        Me.NameTextBoxTrim.UserFriendlyName = ""
        '
        'NewNameSelection
        '
        Me.AcceptButton = Me.OKButtonX
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.CancelButtonX
        Me.ClientSize = New System.Drawing.Size(399, 167)
        Me.Controls.Add(Me.NameTextBoxTrim)
        Me.Controls.Add(Me.SelectNewNameLabelX)
        Me.Controls.Add(Me.CancelButtonX)
        Me.Controls.Add(Me.OKButtonX)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NewNameSelection"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "NewNameSelection"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OKButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents CancelButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents SelectNewNameLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents NameTextBoxTrim As GartaNia.SharedControls.UserInterface.Controls.TextBoxTrim
End Class
