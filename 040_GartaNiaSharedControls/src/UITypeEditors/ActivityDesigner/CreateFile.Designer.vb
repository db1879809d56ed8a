Namespace UITypeEditors.ActivityDesigner
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateFile
    Inherits AtomicActivityPropertiesBaseForm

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
        Me.ActivityLogGroupPanel = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.OkButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.CancelButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.FileLocationLabel = New DevComponents.DotNetBar.LabelX()
        Me.FileDescriptionLabel = New DevComponents.DotNetBar.LabelX()
        Me.FileTypeLabel = New DevComponents.DotNetBar.LabelX()
        Me.FileNameLabel = New DevComponents.DotNetBar.LabelX()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.FileTypeComboBox = New GartaNia.Client.UI.Controls.ComboBox()
        Me.RelativeCheckBoxX = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.UseRelativePathLabelX = New DevComponents.DotNetBar.LabelX()
        Me.FileLocationSelectorPanel = New DevComponents.DotNetBar.PanelEx()
        Me.FileLocationSelector = New GartaNia.SharedControls.WorkflowItemLocationSelector()
        Me.FileNameTextEditor = New GartaNia.SharedControls.UserInterface.TaggedTextEditor()
        Me.FileDescriptionTextEditor = New GartaNia.SharedControls.UserInterface.TaggedTextEditor()
        Me.SendEmailLabel = New DevComponents.DotNetBar.LabelX()
        Me.SendNotificationCheckBox = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.RelativePath = New GartaNia.SharedControls.RelativePath()
        Me.TabControl1 = New DevComponents.DotNetBar.TabControl()
        Me.TabControlPanel1 = New DevComponents.DotNetBar.TabControlPanel()
        Me.GeneralTabItem = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel2 = New DevComponents.DotNetBar.TabControlPanel()
        Me.NotificationEmailEditor = New GartaNia.SharedControls.GartaNiaEmailEditor()
        Me.SendNotificationTabItem = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.FileLocationSelectorPanel.SuspendLayout()
        CType(Me.TabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabControlPanel1.SuspendLayout()
        Me.TabControlPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ActivityLogGroupPanel
        '
        Me.ActivityLogGroupPanel.BackColor = System.Drawing.Color.White
        Me.ActivityLogGroupPanel.CanvasColor = System.Drawing.SystemColors.Control
        Me.ActivityLogGroupPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ActivityLogGroupPanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.ActivityLogGroupPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ActivityLogGroupPanel.Location = New System.Drawing.Point(9, 0)
        Me.ActivityLogGroupPanel.Name = "ActivityLogGroupPanel"
        Me.ActivityLogGroupPanel.Size = New System.Drawing.Size(725, 125)
        '
        '
        '
        Me.ActivityLogGroupPanel.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.ActivityLogGroupPanel.Style.BackColorGradientAngle = 90
        Me.ActivityLogGroupPanel.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.ActivityLogGroupPanel.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ActivityLogGroupPanel.Style.BorderBottomWidth = 1
        Me.ActivityLogGroupPanel.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ActivityLogGroupPanel.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ActivityLogGroupPanel.Style.BorderLeftWidth = 1
        Me.ActivityLogGroupPanel.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ActivityLogGroupPanel.Style.BorderRightWidth = 1
        Me.ActivityLogGroupPanel.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ActivityLogGroupPanel.Style.BorderTopWidth = 1
        Me.ActivityLogGroupPanel.Style.CornerDiameter = 4
        Me.ActivityLogGroupPanel.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.ActivityLogGroupPanel.Style.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.ActivityLogGroupPanel.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.ActivityLogGroupPanel.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        '
        '
        '
        Me.ActivityLogGroupPanel.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.ActivityLogGroupPanel.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ActivityLogGroupPanel.TabIndex = 0
        Me.ActivityLogGroupPanel.Text = "Activity log"
        '
        'OkButtonX
        '
        Me.OkButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.OkButtonX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb
        Me.OkButtonX.Location = New System.Drawing.Point(594, 13)
        Me.OkButtonX.Name = "OkButtonX"
        Me.OkButtonX.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlS)
        Me.OkButtonX.Size = New System.Drawing.Size(67, 23)
        Me.OkButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.OkButtonX.TabIndex = 0
        Me.OkButtonX.Text = "OK"
        '
        'CancelButtonX
        '
        Me.CancelButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.CancelButtonX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb
        Me.CancelButtonX.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButtonX.Location = New System.Drawing.Point(667, 13)
        Me.CancelButtonX.Name = "CancelButtonX"
        Me.CancelButtonX.Size = New System.Drawing.Size(67, 23)
        Me.CancelButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.CancelButtonX.TabIndex = 1
        Me.CancelButtonX.Text = "Cancel"
        '
        'FileLocationLabel
        '
        Me.FileLocationLabel.AutoSize = True
        '
        '
        '
        Me.FileLocationLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FileLocationLabel.Location = New System.Drawing.Point(3, 93)
        Me.FileLocationLabel.Name = "FileLocationLabel"
        Me.FileLocationLabel.Size = New System.Drawing.Size(85, 18)
        Me.FileLocationLabel.TabIndex = 6
        Me.FileLocationLabel.Text = "Project location"
        '
        'FileDescriptionLabel
        '
        Me.FileDescriptionLabel.AutoSize = True
        '
        '
        '
        Me.FileDescriptionLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FileDescriptionLabel.Location = New System.Drawing.Point(3, 33)
        Me.FileDescriptionLabel.Name = "FileDescriptionLabel"
        Me.FileDescriptionLabel.Size = New System.Drawing.Size(101, 18)
        Me.FileDescriptionLabel.TabIndex = 2
        Me.FileDescriptionLabel.Text = "Project description"
        '
        'FileTypeLabel
        '
        Me.FileTypeLabel.AutoSize = True
        '
        '
        '
        Me.FileTypeLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FileTypeLabel.Location = New System.Drawing.Point(3, 63)
        Me.FileTypeLabel.Name = "FileTypeLabel"
        Me.FileTypeLabel.Size = New System.Drawing.Size(66, 18)
        Me.FileTypeLabel.TabIndex = 4
        Me.FileTypeLabel.Text = "Project type"
        '
        'FileNameLabel
        '
        Me.FileNameLabel.AutoSize = True
        '
        '
        '
        Me.FileNameLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FileNameLabel.Location = New System.Drawing.Point(3, 3)
        Me.FileNameLabel.Name = "FileNameLabel"
        Me.FileNameLabel.Size = New System.Drawing.Size(72, 18)
        Me.FileNameLabel.TabIndex = 0
        Me.FileNameLabel.Text = "Project name"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.FileNameLabel, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.FileTypeComboBox, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.RelativeCheckBoxX, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.UseRelativePathLabelX, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.FileDescriptionLabel, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.FileTypeLabel, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.FileLocationLabel, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.FileLocationSelectorPanel, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.FileNameTextEditor, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.FileDescriptionTextEditor, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.SendEmailLabel, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.SendNotificationCheckBox, 1, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.RelativePath, 1, 5)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(1, 1)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 9
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 190.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 3.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(724, 448)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'FileTypeComboBox
        '
        Me.FileTypeComboBox.DisplayMember = "Name"
        Me.FileTypeComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileTypeComboBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.FileTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileTypeComboBox.FormattingEnabled = True
        Me.FileTypeComboBox.ItemHeight = 18
        Me.FileTypeComboBox.Location = New System.Drawing.Point(153, 63)
        Me.FileTypeComboBox.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.FileTypeComboBox.Name = "FileTypeComboBox"
        Me.FileTypeComboBox.Size = New System.Drawing.Size(551, 24)
        Me.FileTypeComboBox.TabIndex = 5
        Me.FileTypeComboBox.ValueMember = "FileTypeId"
        '
        'RelativeCheckBoxX
        '
        Me.RelativeCheckBoxX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.RelativeCheckBoxX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RelativeCheckBoxX.FocusCuesEnabled = False
        Me.RelativeCheckBoxX.Location = New System.Drawing.Point(153, 213)
        Me.RelativeCheckBoxX.Name = "RelativeCheckBoxX"
        Me.RelativeCheckBoxX.Size = New System.Drawing.Size(21, 14)
        Me.RelativeCheckBoxX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.RelativeCheckBoxX.TabIndex = 5
        Me.RelativeCheckBoxX.Visible = False
        '
        'UseRelativePathLabelX
        '
        Me.UseRelativePathLabelX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.UseRelativePathLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.UseRelativePathLabelX.Location = New System.Drawing.Point(3, 213)
        Me.UseRelativePathLabelX.Name = "UseRelativePathLabelX"
        Me.UseRelativePathLabelX.Size = New System.Drawing.Size(135, 14)
        Me.UseRelativePathLabelX.TabIndex = 10
        Me.UseRelativePathLabelX.Text = "Use Relative Path"
        Me.UseRelativePathLabelX.Visible = False
        '
        'FileLocationSelectorPanel
        '
        Me.FileLocationSelectorPanel.AutoSize = True
        Me.FileLocationSelectorPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FileLocationSelectorPanel.CanvasColor = System.Drawing.SystemColors.Control
        Me.FileLocationSelectorPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.FileLocationSelectorPanel.Controls.Add(Me.FileLocationSelector)
        Me.FileLocationSelectorPanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.FileLocationSelectorPanel.Location = New System.Drawing.Point(153, 93)
        Me.FileLocationSelectorPanel.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.FileLocationSelectorPanel.Name = "FileLocationSelectorPanel"
        Me.FileLocationSelectorPanel.Size = New System.Drawing.Size(283, 99)
        Me.FileLocationSelectorPanel.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.FileLocationSelectorPanel.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(194, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.FileLocationSelectorPanel.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(194, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.FileLocationSelectorPanel.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.FileLocationSelectorPanel.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.FileLocationSelectorPanel.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.FileLocationSelectorPanel.Style.GradientAngle = 90
        Me.FileLocationSelectorPanel.TabIndex = 15
        '
        'FileLocationSelector
        '
        Me.FileLocationSelector.BackColor = System.Drawing.SystemColors.Control
        Me.FileLocationSelector.Location = New System.Drawing.Point(1, 1)
        Me.FileLocationSelector.Name = "FileLocationSelector"
        Me.FileLocationSelector.ObjectToLocate = GartaNia.Fundamentals.Enums.TableId.Workflow
        Me.FileLocationSelector.Size = New System.Drawing.Size(279, 95)
        Me.FileLocationSelector.TabIndex = 7
        '
        'FileNameTextEditor
        '
        Me.FileNameTextEditor.AutoSize = True
        Me.FileNameTextEditor.BrowseButtonVisible = False
        Me.FileNameTextEditor.CursorPosition = New System.Drawing.Point(0, 0)
        Me.FileNameTextEditor.DnoLinkAllowed = False
        Me.FileNameTextEditor.DnoLinkTaskAllowed = False
        Me.FileNameTextEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileNameTextEditor.Location = New System.Drawing.Point(153, 3)
        Me.FileNameTextEditor.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.FileNameTextEditor.Multiline = False
        Me.FileNameTextEditor.Name = "FileNameTextEditor"
        Me.FileNameTextEditor.RecordId = 0
        Me.FileNameTextEditor.Size = New System.Drawing.Size(551, 24)
        Me.FileNameTextEditor.TabIndex = 1
        Me.FileNameTextEditor.TaggedText = ""
        Me.FileNameTextEditor.WindowsCursorPosition = New System.Drawing.Point(0, 0)
        '
        'FileDescriptionTextEditor
        '
        Me.FileDescriptionTextEditor.AutoSize = True
        Me.FileDescriptionTextEditor.BrowseButtonVisible = False
        Me.FileDescriptionTextEditor.CursorPosition = New System.Drawing.Point(0, 0)
        Me.FileDescriptionTextEditor.DnoLinkAllowed = False
        Me.FileDescriptionTextEditor.DnoLinkTaskAllowed = False
        Me.FileDescriptionTextEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileDescriptionTextEditor.Location = New System.Drawing.Point(153, 33)
        Me.FileDescriptionTextEditor.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.FileDescriptionTextEditor.Multiline = False
        Me.FileDescriptionTextEditor.Name = "FileDescriptionTextEditor"
        Me.FileDescriptionTextEditor.RecordId = 0
        Me.FileDescriptionTextEditor.Size = New System.Drawing.Size(551, 24)
        Me.FileDescriptionTextEditor.TabIndex = 3
        Me.FileDescriptionTextEditor.TaggedText = ""
        Me.FileDescriptionTextEditor.WindowsCursorPosition = New System.Drawing.Point(0, 0)
        '
        'SendEmailLabel
        '
        Me.SendEmailLabel.AutoSize = True
        '
        '
        '
        Me.SendEmailLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SendEmailLabel.Location = New System.Drawing.Point(3, 426)
        Me.SendEmailLabel.Name = "SendEmailLabel"
        Me.SendEmailLabel.Size = New System.Drawing.Size(61, 18)
        Me.SendEmailLabel.TabIndex = 7
        Me.SendEmailLabel.Text = "Send Email"
        '
        'SendNotificationCheckBox
        '
        Me.SendNotificationCheckBox.AutoSize = True
        '
        '
        '
        Me.SendNotificationCheckBox.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SendNotificationCheckBox.Location = New System.Drawing.Point(150, 423)
        Me.SendNotificationCheckBox.Margin = New System.Windows.Forms.Padding(0)
        Me.SendNotificationCheckBox.Name = "SendNotificationCheckBox"
        Me.SendNotificationCheckBox.Size = New System.Drawing.Size(85, 18)
        Me.SendNotificationCheckBox.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.SendNotificationCheckBox.TabIndex = 29
        Me.SendNotificationCheckBox.Text = "Notification"
        '
        'RelativePath
        '
        Me.RelativePath.BackColor = System.Drawing.Color.Transparent
        Me.RelativePath.Enabled = False
        Me.RelativePath.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RelativePath.GoUpLevelLabel = "Go up X levels before move"
        Me.RelativePath.Location = New System.Drawing.Point(153, 233)
        Me.RelativePath.Name = "RelativePath"
        Me.RelativePath.Size = New System.Drawing.Size(551, 184)
        Me.RelativePath.TabIndex = 40
        Me.RelativePath.Visible = False
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.BackColor = System.Drawing.Color.Transparent
        Me.TabControl1.CanReorderTabs = True
        Me.TabControl1.Controls.Add(Me.TabControlPanel1)
        Me.TabControl1.Controls.Add(Me.TabControlPanel2)
        Me.TabControl1.ForeColor = System.Drawing.Color.Black
        Me.TabControl1.Location = New System.Drawing.Point(9, 73)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedTabFont = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.SelectedTabIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(726, 477)
        Me.TabControl1.TabIndex = 1
        Me.TabControl1.TabLayoutType = DevComponents.DotNetBar.eTabLayoutType.FixedWithNavigationBox
        Me.TabControl1.Tabs.Add(Me.GeneralTabItem)
        Me.TabControl1.Tabs.Add(Me.SendNotificationTabItem)
        Me.TabControl1.Text = "TabControl1"
        Me.TabControl1.ThemeAware = True
        '
        'TabControlPanel1
        '
        Me.TabControlPanel1.Controls.Add(Me.TableLayoutPanel1)
        Me.TabControlPanel1.DisabledBackColor = System.Drawing.Color.Empty
        Me.TabControlPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel1.Location = New System.Drawing.Point(0, 27)
        Me.TabControlPanel1.Name = "TabControlPanel1"
        Me.TabControlPanel1.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel1.Size = New System.Drawing.Size(726, 450)
        '
        '
        '
        Me.TabControlPanel1.Style.BackColor1.Color = System.Drawing.SystemColors.Control
        Me.TabControlPanel1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel1.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
            Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel1.Style.GradientAngle = 90
        Me.TabControlPanel1.TabIndex = 1
        Me.TabControlPanel1.TabItem = Me.GeneralTabItem
        Me.TabControlPanel1.ThemeAware = True
        '
        'GeneralTabItem
        '
        Me.GeneralTabItem.AttachedControl = Me.TabControlPanel1
        Me.GeneralTabItem.Name = "GeneralTabItem"
        Me.GeneralTabItem.Text = "General"
        '
        'TabControlPanel2
        '
        Me.TabControlPanel2.Controls.Add(Me.NotificationEmailEditor)
        Me.TabControlPanel2.DisabledBackColor = System.Drawing.Color.Empty
        Me.TabControlPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel2.Location = New System.Drawing.Point(0, 27)
        Me.TabControlPanel2.Name = "TabControlPanel2"
        Me.TabControlPanel2.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel2.Size = New System.Drawing.Size(726, 450)
        '
        '
        '
        Me.TabControlPanel2.Style.BackColor1.Color = System.Drawing.SystemColors.Control
        Me.TabControlPanel2.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel2.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
            Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel2.Style.GradientAngle = 90
        Me.TabControlPanel2.TabIndex = 2
        Me.TabControlPanel2.TabItem = Me.SendNotificationTabItem
        Me.TabControlPanel2.ThemeAware = True
        '
        'NotificationEmailEditor
        '
        Me.NotificationEmailEditor.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.NotificationEmailEditor.BackColor = System.Drawing.Color.FromArgb(CType(CType(194, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.NotificationEmailEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NotificationEmailEditor.Location = New System.Drawing.Point(1, 1)
        Me.NotificationEmailEditor.Name = "NotificationEmailEditor"
        Me.NotificationEmailEditor.Size = New System.Drawing.Size(724, 448)
        Me.NotificationEmailEditor.TabIndex = 0
        '
        'SendNotificationTabItem
        '
        Me.SendNotificationTabItem.AttachedControl = Me.TabControlPanel2
        Me.SendNotificationTabItem.Name = "SendNotificationTabItem"
        Me.SendNotificationTabItem.Text = "Send notification"
        '
        'CreateFile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(743, 726)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "CreateFile"
        Me.Controls.SetChildIndex(Me.TabControl1, 0)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.FileLocationSelectorPanel.ResumeLayout(False)
        CType(Me.TabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabControlPanel1.ResumeLayout(False)
        Me.TabControlPanel1.PerformLayout()
        Me.TabControlPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FileLocationSelector As WorkflowItemLocationSelector
    Friend WithEvents NotificationEmailEditor As GartaNiaEmailEditor
    Friend WithEvents FileNameTextEditor As UserInterface.TaggedTextEditor
    Friend WithEvents FileDescriptionTextEditor As UserInterface.TaggedTextEditor
    Friend WithEvents BindingSource1 As System.Windows.Forms.BindingSource
    Friend WithEvents RelativePath As SharedControls.RelativePath
    Private WithEvents ActivityLogGroupPanel As DevComponents.DotNetBar.Controls.GroupPanel
    Private WithEvents OkButtonX As DevComponents.DotNetBar.ButtonX
    Private WithEvents CancelButtonX As DevComponents.DotNetBar.ButtonX
    Private WithEvents FileLocationLabel As DevComponents.DotNetBar.LabelX
    Private WithEvents FileDescriptionLabel As DevComponents.DotNetBar.LabelX
    Private WithEvents FileTypeLabel As DevComponents.DotNetBar.LabelX
    Private WithEvents FileNameLabel As DevComponents.DotNetBar.LabelX
    Private WithEvents TabControl1 As DevComponents.DotNetBar.TabControl
    Private WithEvents TabControlPanel1 As DevComponents.DotNetBar.TabControlPanel
    Private WithEvents GeneralTabItem As DevComponents.DotNetBar.TabItem
    Private WithEvents TabControlPanel2 As DevComponents.DotNetBar.TabControlPanel
    Private WithEvents SendNotificationTabItem As DevComponents.DotNetBar.TabItem
    Private WithEvents FileTypeComboBox As Client.UI.Controls.ComboBox
    Private WithEvents SendEmailLabel As DevComponents.DotNetBar.LabelX
    Private WithEvents SendNotificationCheckBox As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents FileLocationSelectorPanel As DevComponents.DotNetBar.PanelEx
    Private WithEvents UseRelativePathLabelX As DevComponents.DotNetBar.LabelX
    Private WithEvents RelativeCheckBoxX As DevComponents.DotNetBar.Controls.CheckBoxX

End Class
End Namespace
