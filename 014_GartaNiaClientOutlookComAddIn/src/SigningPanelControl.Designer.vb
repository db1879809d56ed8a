<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SigningPanelControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.LayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.SkipSigningMarkerEditorCheckBoxX = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.RoleTypesTable = New System.Windows.Forms.TableLayoutPanel()
        Me.ManageRolesButton = New DevComponents.DotNetBar.ButtonX()
        Me.RoleTypeComboBox = New GartaNia.Client.UserInterface.Signing.SignerRoleTypeComboBox()
        Me.InfoLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.InfoLabel = New DevComponents.DotNetBar.LabelX()
        Me.InfoPictureBox = New System.Windows.Forms.PictureBox()
        Me.SignatureFieldsLabel = New DevComponents.DotNetBar.LabelX()
        Me.SignerRolesLabel = New DevComponents.DotNetBar.LabelX()
        Me.RoleComboBox = New GartaNia.Client.UserInterface.Signing.SignerRoleComboBox()
        Me.DelimeterPanel = New System.Windows.Forms.Panel()
        Me.SignatureTypeListControl = New GartaNia.Client.UserInterface.Signing.SignatureTypeListControl()
        Me.SkipRequestSigningFormCheckBoxX = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.LayoutPanel.SuspendLayout()
        Me.RoleTypesTable.SuspendLayout()
        Me.InfoLayoutPanel.SuspendLayout()
        CType(Me.InfoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LayoutPanel
        '
        Me.LayoutPanel.AutoScroll = True
        Me.LayoutPanel.AutoSize = True
        Me.LayoutPanel.BackColor = System.Drawing.Color.Transparent
        Me.LayoutPanel.ColumnCount = 1
        Me.LayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LayoutPanel.Controls.Add(Me.SkipSigningMarkerEditorCheckBoxX, 0, 6)
        Me.LayoutPanel.Controls.Add(Me.RoleTypesTable, 0, 1)
        Me.LayoutPanel.Controls.Add(Me.InfoLayoutPanel, 0, 8)
        Me.LayoutPanel.Controls.Add(Me.SignatureFieldsLabel, 0, 4)
        Me.LayoutPanel.Controls.Add(Me.SignerRolesLabel, 0, 0)
        Me.LayoutPanel.Controls.Add(Me.RoleComboBox, 0, 2)
        Me.LayoutPanel.Controls.Add(Me.DelimeterPanel, 0, 3)
        Me.LayoutPanel.Controls.Add(Me.SignatureTypeListControl, 0, 7)
        Me.LayoutPanel.Controls.Add(Me.SkipRequestSigningFormCheckBoxX, 0, 5)
        Me.LayoutPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.LayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.LayoutPanel.Name = "LayoutPanel"
        Me.LayoutPanel.RowCount = 9
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 5.0!))
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 1.0!))
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 1.0!))
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
        Me.LayoutPanel.Size = New System.Drawing.Size(304, 539)
        Me.LayoutPanel.TabIndex = 0
        '
        'SkipSigningMarkerEditorCheckBoxX
        '
        Me.SkipSigningMarkerEditorCheckBoxX.AutoSize = True
        '
        '
        '
        Me.SkipSigningMarkerEditorCheckBoxX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SkipSigningMarkerEditorCheckBoxX.Location = New System.Drawing.Point(50, 141)
        Me.SkipSigningMarkerEditorCheckBoxX.Margin = New System.Windows.Forms.Padding(50, 3, 3, 3)
        Me.SkipSigningMarkerEditorCheckBoxX.Name = "SkipSigningMarkerEditorCheckBoxX"
        Me.SkipSigningMarkerEditorCheckBoxX.Size = New System.Drawing.Size(156, 15)
        Me.SkipSigningMarkerEditorCheckBoxX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.SkipSigningMarkerEditorCheckBoxX.TabIndex = 10
        Me.SkipSigningMarkerEditorCheckBoxX.Text = "!Skip Signing Marker Editor"
        Me.SkipSigningMarkerEditorCheckBoxX.Visible = False
        '
        'RoleTypesTable
        '
        Me.RoleTypesTable.ColumnCount = 2
        Me.RoleTypesTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.RoleTypesTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.RoleTypesTable.Controls.Add(Me.ManageRolesButton, 1, 0)
        Me.RoleTypesTable.Controls.Add(Me.RoleTypeComboBox, 0, 0)
        Me.RoleTypesTable.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RoleTypesTable.Location = New System.Drawing.Point(3, 38)
        Me.RoleTypesTable.Name = "RoleTypesTable"
        Me.RoleTypesTable.RowCount = 1
        Me.RoleTypesTable.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.RoleTypesTable.Size = New System.Drawing.Size(298, 29)
        Me.RoleTypesTable.TabIndex = 8
        '
        'ManageRolesButton
        '
        Me.ManageRolesButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ManageRolesButton.BackColor = System.Drawing.Color.Transparent
        Me.ManageRolesButton.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.ManageRolesButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ManageRolesButton.Image = My.Resources.Resources.gears_24x24
        Me.ManageRolesButton.Location = New System.Drawing.Point(271, 3)
        Me.ManageRolesButton.MinimumSize = New System.Drawing.Size(24, 24)
        Me.ManageRolesButton.Name = "ManageRolesButton"
        Me.ManageRolesButton.Size = New System.Drawing.Size(24, 24)
        Me.ManageRolesButton.TabIndex = 3
        Me.ManageRolesButton.TabStop = False
        Me.ManageRolesButton.TextColor = System.Drawing.Color.Transparent
        '
        'RoleTypeComboBox
        '
        Me.RoleTypeComboBox.DisplayMember = "DisplayName"
        Me.RoleTypeComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RoleTypeComboBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.RoleTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RoleTypeComboBox.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.RoleTypeComboBox.FormattingEnabled = True
        Me.RoleTypeComboBox.IsMirrorField = False
        Me.RoleTypeComboBox.ItemHeight = 18
        Me.RoleTypeComboBox.Location = New System.Drawing.Point(0, 3)
        Me.RoleTypeComboBox.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.RoleTypeComboBox.Name = "RoleTypeComboBox"
        Me.RoleTypeComboBox.ParentComboBox = Nothing
        Me.RoleTypeComboBox.ParentTabControlPanel = Nothing
        Me.RoleTypeComboBox.ReadOnly = False
        Me.RoleTypeComboBox.RestoreItemsOnSelectedIndexChanged = False
        Me.RoleTypeComboBox.SelectedValueString = ""
        Me.RoleTypeComboBox.Size = New System.Drawing.Size(268, 21)
        Me.RoleTypeComboBox.SupportSearch = False
        Me.RoleTypeComboBox.TabIndex = 2
        Me.RoleTypeComboBox.ValueMember = "RoleTypeId"
        '
        'InfoLayoutPanel
        '
        Me.InfoLayoutPanel.ColumnCount = 2
        Me.InfoLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.InfoLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.InfoLayoutPanel.Controls.Add(Me.InfoLabel, 1, 0)
        Me.InfoLayoutPanel.Controls.Add(Me.InfoPictureBox, 0, 0)
        Me.InfoLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InfoLayoutPanel.Location = New System.Drawing.Point(3, 342)
        Me.InfoLayoutPanel.Name = "InfoLayoutPanel"
        Me.InfoLayoutPanel.RowCount = 1
        Me.InfoLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.InfoLayoutPanel.Size = New System.Drawing.Size(298, 194)
        Me.InfoLayoutPanel.TabIndex = 5
        '
        'InfoLabel
        '
        Me.InfoLabel.AutoSize = True
        Me.InfoLabel.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.InfoLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.InfoLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.InfoLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.InfoLabel.Location = New System.Drawing.Point(48, 3)
        Me.InfoLabel.Name = "InfoLabel"
        Me.InfoLabel.Size = New System.Drawing.Size(247, 52)
        Me.InfoLabel.TabIndex = 5
        Me.InfoLabel.Text = "!Choose a signer role click a signature field in order to insert a Floating Tab i" &
    "mage into the template (close to the cursor if possible). "
        Me.InfoLabel.WordWrap = True
        '
        'InfoPictureBox
        '
        Me.InfoPictureBox.BackColor = System.Drawing.Color.Transparent
        Me.InfoPictureBox.Image = My.Resources.Resources.Info_32x32
        Me.InfoPictureBox.Location = New System.Drawing.Point(3, 3)
        Me.InfoPictureBox.MinimumSize = New System.Drawing.Size(40, 40)
        Me.InfoPictureBox.Name = "InfoPictureBox"
        Me.InfoPictureBox.Size = New System.Drawing.Size(40, 50)
        Me.InfoPictureBox.TabIndex = 0
        Me.InfoPictureBox.TabStop = False
        '
        'SignatureFieldsLabel
        '
        Me.SignatureFieldsLabel.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.SignatureFieldsLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SignatureFieldsLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SignatureFieldsLabel.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.SignatureFieldsLabel.Location = New System.Drawing.Point(3, 105)
        Me.SignatureFieldsLabel.Name = "SignatureFieldsLabel"
        Me.SignatureFieldsLabel.Size = New System.Drawing.Size(298, 29)
        Me.SignatureFieldsLabel.TabIndex = 4
        Me.SignatureFieldsLabel.Text = "!Signature fields"
        '
        'SignerRolesLabel
        '
        Me.SignerRolesLabel.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.SignerRolesLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SignerRolesLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SignerRolesLabel.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.SignerRolesLabel.Location = New System.Drawing.Point(3, 3)
        Me.SignerRolesLabel.Name = "SignerRolesLabel"
        Me.SignerRolesLabel.Size = New System.Drawing.Size(298, 29)
        Me.SignerRolesLabel.TabIndex = 0
        Me.SignerRolesLabel.Text = "!Signer roles"
        '
        'RoleComboBox
        '
        Me.RoleComboBox.DisplayMember = "DisplayName"
        Me.RoleComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RoleComboBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.RoleComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RoleComboBox.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.RoleComboBox.FormattingEnabled = True
        Me.RoleComboBox.IsMirrorField = False
        Me.RoleComboBox.ItemHeight = 18
        Me.RoleComboBox.Location = New System.Drawing.Point(3, 73)
        Me.RoleComboBox.Name = "RoleComboBox"
        Me.RoleComboBox.ParentComboBox = Nothing
        Me.RoleComboBox.ParentTabControlPanel = Nothing
        Me.RoleComboBox.ReadOnly = False
        Me.RoleComboBox.RestoreItemsOnSelectedIndexChanged = False
        Me.RoleComboBox.RoleTypeId = 0
        Me.RoleComboBox.SelectedValueString = ""
        Me.RoleComboBox.Size = New System.Drawing.Size(298, 21)
        Me.RoleComboBox.SupportSearch = False
        Me.RoleComboBox.TabIndex = 2
        Me.RoleComboBox.ValueMember = "RoleId"
        '
        'DelimeterPanel
        '
        Me.DelimeterPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.DelimeterPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DelimeterPanel.Location = New System.Drawing.Point(3, 100)
        Me.DelimeterPanel.Name = "DelimeterPanel"
        Me.DelimeterPanel.Size = New System.Drawing.Size(298, 1)
        Me.DelimeterPanel.TabIndex = 3
        '
        'SignatureTypeListControl
        '
        Me.SignatureTypeListControl.BackColor = System.Drawing.Color.Transparent
        Me.SignatureTypeListControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SignatureTypeListControl.Location = New System.Drawing.Point(50, 142)
        Me.SignatureTypeListControl.Margin = New System.Windows.Forms.Padding(50, 3, 3, 3)
        Me.SignatureTypeListControl.Name = "SignatureTypeListControl"
        Me.SignatureTypeListControl.SignerIndex = 0
        Me.SignatureTypeListControl.SignerRoleName = Nothing
        Me.SignatureTypeListControl.Size = New System.Drawing.Size(251, 194)
        Me.SignatureTypeListControl.TabIndex = 7
        Me.SignatureTypeListControl.UnderlineSelectedItem = False
        '
        'SkipRequestSigningFormCheckBoxX
        '
        Me.SkipRequestSigningFormCheckBoxX.AutoSize = True
        '
        '
        '
        Me.SkipRequestSigningFormCheckBoxX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SkipRequestSigningFormCheckBoxX.Location = New System.Drawing.Point(50, 140)
        Me.SkipRequestSigningFormCheckBoxX.Margin = New System.Windows.Forms.Padding(50, 3, 3, 3)
        Me.SkipRequestSigningFormCheckBoxX.Name = "SkipRequestSigningFormCheckBoxX"
        Me.SkipRequestSigningFormCheckBoxX.Size = New System.Drawing.Size(154, 15)
        Me.SkipRequestSigningFormCheckBoxX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.SkipRequestSigningFormCheckBoxX.TabIndex = 9
        Me.SkipRequestSigningFormCheckBoxX.Text = "!Skip Request signing form"
        Me.SkipRequestSigningFormCheckBoxX.Visible = False
        '
        'SigningPanelControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.LayoutPanel)
        Me.Name = "SigningPanelControl"
        Me.Size = New System.Drawing.Size(304, 609)
        Me.LayoutPanel.ResumeLayout(False)
        Me.LayoutPanel.PerformLayout()
        Me.RoleTypesTable.ResumeLayout(False)
        Me.InfoLayoutPanel.ResumeLayout(False)
        Me.InfoLayoutPanel.PerformLayout()
        CType(Me.InfoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LayoutPanel As TableLayoutPanel
    Friend WithEvents SignerRolesLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents SignatureFieldsLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents RoleComboBox As GartaNia.Client.UserInterface.Signing.SignerRoleComboBox
    Friend WithEvents DelimeterPanel As Panel
    Friend WithEvents InfoLayoutPanel As TableLayoutPanel
    Friend WithEvents InfoPictureBox As PictureBox
    Friend WithEvents InfoLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents SignatureTypeListControl As UserInterface.Signing.SignatureTypeListControl
    Friend WithEvents RoleTypesTable As TableLayoutPanel
    Friend WithEvents RoleTypeComboBox As UserInterface.Signing.SignerRoleTypeComboBox
    Friend WithEvents ManageRolesButton As DevComponents.DotNetBar.ButtonX
    Friend WithEvents SkipSigningMarkerEditorCheckBoxX As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents SkipRequestSigningFormCheckBoxX As DevComponents.DotNetBar.Controls.CheckBoxX
End Class
