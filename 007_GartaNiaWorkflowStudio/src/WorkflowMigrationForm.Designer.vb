<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WorkflowMigrationForm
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
        Me.components = New System.ComponentModel.Container
        Me.MigrateButtonX = New DevComponents.DotNetBar.ButtonX
        Me.CancelButtonX = New DevComponents.DotNetBar.ButtonX
        Me.NameLabelX = New DevComponents.DotNetBar.LabelX
        Me.CopyPermissionsLabelX2 = New DevComponents.DotNetBar.LabelX
        Me.CopyTypesLabelX = New DevComponents.DotNetBar.LabelX
        Me.NameTextBoxX = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.CopyPermissionsCheckBoxX = New DevComponents.DotNetBar.Controls.CheckBoxX
        Me.CopyTypesCheckBoxX = New DevComponents.DotNetBar.Controls.CheckBoxX
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.InfoPictureBox = New System.Windows.Forms.PictureBox
        Me.InfoLabelX = New DevComponents.DotNetBar.LabelX
        Me.HelpButtonX = New DevComponents.DotNetBar.ButtonX
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InfoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MigrateButtonX
        '
        Me.MigrateButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.MigrateButtonX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MigrateButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.MigrateButtonX.Location = New System.Drawing.Point(210, 229)
        Me.MigrateButtonX.Name = "MigrateButtonX"
        Me.MigrateButtonX.Size = New System.Drawing.Size(75, 23)
        Me.MigrateButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.MigrateButtonX.TabIndex = 15
        Me.MigrateButtonX.Text = "!Migrate"
        '
        'CancelButtonX
        '
        Me.CancelButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.CancelButtonX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.CancelButtonX.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButtonX.Location = New System.Drawing.Point(303, 229)
        Me.CancelButtonX.Name = "CancelButtonX"
        Me.CancelButtonX.Size = New System.Drawing.Size(75, 23)
        Me.CancelButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CancelButtonX.TabIndex = 20
        Me.CancelButtonX.Text = "!Cancel"
        '
        'NameLabelX
        '
        Me.NameLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.NameLabelX.Location = New System.Drawing.Point(28, 16)
        Me.NameLabelX.Name = "NameLabelX"
        Me.NameLabelX.Size = New System.Drawing.Size(75, 23)
        Me.NameLabelX.TabIndex = 2
        Me.NameLabelX.Text = "!Name"
        '
        'CopyPermissionsLabelX2
        '
        Me.CopyPermissionsLabelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CopyPermissionsLabelX2.Location = New System.Drawing.Point(28, 61)
        Me.CopyPermissionsLabelX2.Name = "CopyPermissionsLabelX2"
        Me.CopyPermissionsLabelX2.Size = New System.Drawing.Size(130, 23)
        Me.CopyPermissionsLabelX2.TabIndex = 3
        Me.CopyPermissionsLabelX2.Text = "!Copy permissions"
        '
        'CopyTypesLabelX
        '
        Me.CopyTypesLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CopyTypesLabelX.Location = New System.Drawing.Point(28, 106)
        Me.CopyTypesLabelX.Name = "CopyTypesLabelX"
        Me.CopyTypesLabelX.Size = New System.Drawing.Size(130, 23)
        Me.CopyTypesLabelX.TabIndex = 4
        Me.CopyTypesLabelX.Text = "!Copy object types"
        '
        'NameTextBoxX
        '
        '
        '
        '
        Me.NameTextBoxX.Border.Class = "TextBoxBorder"
        Me.NameTextBoxX.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.NameTextBoxX.Location = New System.Drawing.Point(167, 16)
        Me.NameTextBoxX.Name = "NameTextBoxX"
        Me.NameTextBoxX.PreventEnterBeep = True
        Me.NameTextBoxX.Size = New System.Drawing.Size(211, 20)
        Me.NameTextBoxX.TabIndex = 1
        '
        'CopyPermissionsCheckBoxX
        '
        Me.CopyPermissionsCheckBoxX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CopyPermissionsCheckBoxX.Checked = True
        Me.CopyPermissionsCheckBoxX.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CopyPermissionsCheckBoxX.CheckValue = "Y"
        Me.CopyPermissionsCheckBoxX.Location = New System.Drawing.Point(167, 61)
        Me.CopyPermissionsCheckBoxX.Name = "CopyPermissionsCheckBoxX"
        Me.CopyPermissionsCheckBoxX.Size = New System.Drawing.Size(18, 23)
        Me.CopyPermissionsCheckBoxX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CopyPermissionsCheckBoxX.TabIndex = 5
        '
        'CopyTypesCheckBoxX
        '
        Me.CopyTypesCheckBoxX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CopyTypesCheckBoxX.Checked = True
        Me.CopyTypesCheckBoxX.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CopyTypesCheckBoxX.CheckValue = "Y"
        Me.CopyTypesCheckBoxX.Location = New System.Drawing.Point(167, 106)
        Me.CopyTypesCheckBoxX.Name = "CopyTypesCheckBoxX"
        Me.CopyTypesCheckBoxX.Size = New System.Drawing.Size(18, 23)
        Me.CopyTypesCheckBoxX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CopyTypesCheckBoxX.TabIndex = 10
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'InfoPictureBox
        '
        Me.InfoPictureBox.Image = My.Resources.Resources.Info_32x32
        Me.InfoPictureBox.Location = New System.Drawing.Point(28, 151)
        Me.InfoPictureBox.Name = "InfoPictureBox"
        Me.InfoPictureBox.Size = New System.Drawing.Size(36, 35)
        Me.InfoPictureBox.TabIndex = 8
        Me.InfoPictureBox.TabStop = False
        '
        'InfoLabelX
        '
        Me.InfoLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.InfoLabelX.Location = New System.Drawing.Point(70, 138)
        Me.InfoLabelX.Name = "InfoLabelX"
        Me.InfoLabelX.Size = New System.Drawing.Size(307, 75)
        Me.InfoLabelX.TabIndex = 9
        Me.InfoLabelX.Text = "!Events on the workflow will not be copied to the new migrated workflow, to preve" & _
            "nt it from running simultaneous with the original workflow, which will remain un" & _
            "changed and will still be active."
        Me.InfoLabelX.WordWrap = True
        '
        'HelpButtonX
        '
        Me.HelpButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.HelpButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.HelpButtonX.Location = New System.Drawing.Point(117, 229)
        Me.HelpButtonX.Name = "HelpButtonX"
        Me.HelpButtonX.Size = New System.Drawing.Size(75, 23)
        Me.HelpButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.HelpButtonX.TabIndex = 12
        Me.HelpButtonX.Text = "!Help"
        '
        'WorkflowMigrationForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelButtonX
        Me.ClientSize = New System.Drawing.Size(401, 264)
        Me.Controls.Add(Me.HelpButtonX)
        Me.Controls.Add(Me.InfoLabelX)
        Me.Controls.Add(Me.InfoPictureBox)
        Me.Controls.Add(Me.CopyTypesCheckBoxX)
        Me.Controls.Add(Me.CopyPermissionsCheckBoxX)
        Me.Controls.Add(Me.NameTextBoxX)
        Me.Controls.Add(Me.CopyTypesLabelX)
        Me.Controls.Add(Me.CopyPermissionsLabelX2)
        Me.Controls.Add(Me.NameLabelX)
        Me.Controls.Add(Me.CancelButtonX)
        Me.Controls.Add(Me.MigrateButtonX)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "WorkflowMigrationForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "WorkflowMigrationForm"
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InfoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MigrateButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents CancelButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents NameLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents CopyPermissionsLabelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents CopyTypesLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents NameTextBoxX As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents CopyPermissionsCheckBoxX As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CopyTypesCheckBoxX As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents InfoLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents InfoPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents HelpButtonX As DevComponents.DotNetBar.ButtonX
End Class
