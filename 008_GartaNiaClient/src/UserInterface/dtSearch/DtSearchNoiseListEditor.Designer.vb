Namespace UserInterface.dtSearch
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DtSearchNoiseListEditor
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
        Me.components = New System.ComponentModel.Container()
        Me.TabControl1 = New DevComponents.DotNetBar.TabControl()
        Me.TabControlPanel1 = New DevComponents.DotNetBar.TabControlPanel()
        Me.DocumentsLabel = New DevComponents.DotNetBar.LabelX()
        Me.DocumentsTextBox = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.DocumentsTabItem = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel3 = New DevComponents.DotNetBar.TabControlPanel()
        Me.ContactsLabel = New DevComponents.DotNetBar.LabelX()
        Me.ContactsTextBox = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.ContactsTabItems = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel5 = New DevComponents.DotNetBar.TabControlPanel()
        Me.UserGroupsLabel = New DevComponents.DotNetBar.LabelX()
        Me.UserGroupsTextBox = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.UserGroupsTabItem = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel6 = New DevComponents.DotNetBar.TabControlPanel()
        Me.FileFoldersLabel = New DevComponents.DotNetBar.LabelX()
        Me.FileFoldersTextBox = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.FileFoldersTabItem = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel4 = New DevComponents.DotNetBar.TabControlPanel()
        Me.UsersLabel = New DevComponents.DotNetBar.LabelX()
        Me.UsersTextBox = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.UsersTabItem = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel2 = New DevComponents.DotNetBar.TabControlPanel()
        Me.FilesLabel = New DevComponents.DotNetBar.LabelX()
        Me.FilesTextBox = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.FilesTabItem = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.ToolStrip1 = New DevComponents.DotNetBar.RibbonBar()
        Me.SaveToolStripButton = New DevComponents.DotNetBar.ButtonItem()
        Me.CloseToolStripButton = New DevComponents.DotNetBar.ButtonItem()
        Me.HelpButtonItem = New GartaNia.Client.GartaNiaRibbonButton()
        CType(Me.TabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabControlPanel1.SuspendLayout()
        Me.TabControlPanel3.SuspendLayout()
        Me.TabControlPanel5.SuspendLayout()
        Me.TabControlPanel6.SuspendLayout()
        Me.TabControlPanel4.SuspendLayout()
        Me.TabControlPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.BackColor = System.Drawing.Color.FromArgb(CType(CType(194, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.TabControl1.CanReorderTabs = False
        Me.TabControl1.Controls.Add(Me.TabControlPanel1)
        Me.TabControl1.Controls.Add(Me.TabControlPanel3)
        Me.TabControl1.Controls.Add(Me.TabControlPanel5)
        Me.TabControl1.Controls.Add(Me.TabControlPanel6)
        Me.TabControl1.Controls.Add(Me.TabControlPanel4)
        Me.TabControl1.Controls.Add(Me.TabControlPanel2)
        Me.TabControl1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.Location = New System.Drawing.Point(0, 25)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedTabFont = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.SelectedTabIndex = 4
        Me.TabControl1.Size = New System.Drawing.Size(1160, 690)
        Me.TabControl1.Style = DevComponents.DotNetBar.eTabStripStyle.OneNote
        Me.TabControl1.TabIndex = 0
        Me.TabControl1.TabLayoutType = DevComponents.DotNetBar.eTabLayoutType.FixedWithNavigationBox
        Me.TabControl1.Tabs.Add(Me.DocumentsTabItem)
        Me.TabControl1.Tabs.Add(Me.FilesTabItem)
        Me.TabControl1.Tabs.Add(Me.ContactsTabItems)
        Me.TabControl1.Tabs.Add(Me.UsersTabItem)
        Me.TabControl1.Tabs.Add(Me.UserGroupsTabItem)
        Me.TabControl1.Tabs.Add(Me.FileFoldersTabItem)
        Me.TabControl1.Text = "TabControl1"
        Me.TabControl1.ThemeAware = True
        '
        'TabControlPanel1
        '
        Me.TabControlPanel1.Controls.Add(Me.DocumentsLabel)
        Me.TabControlPanel1.Controls.Add(Me.DocumentsTextBox)
        Me.TabControlPanel1.DisabledBackColor = System.Drawing.Color.Empty
        Me.TabControlPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel1.Location = New System.Drawing.Point(0, 26)
        Me.TabControlPanel1.Name = "TabControlPanel1"
        Me.TabControlPanel1.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel1.Size = New System.Drawing.Size(1160, 664)
        Me.TabControlPanel1.Style.BackColor1.Color = System.Drawing.SystemColors.Control
        Me.TabControlPanel1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel1.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
            Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel1.Style.GradientAngle = 90
        Me.TabControlPanel1.TabIndex = 1
        Me.TabControlPanel1.TabItem = Me.DocumentsTabItem
        Me.TabControlPanel1.ThemeAware = True
        '
        'DocumentsLabel
        '
        Me.DocumentsLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DocumentsLabel.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.DocumentsLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DocumentsLabel.Location = New System.Drawing.Point(4, 4)
        Me.DocumentsLabel.Name = "DocumentsLabel"
        Me.DocumentsLabel.Size = New System.Drawing.Size(1152, 23)
        Me.DocumentsLabel.TabIndex = 3
        Me.DocumentsLabel.Text = "Noise List"
        '
        'DocumentsTextBox
        '
        Me.DocumentsTextBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        '
        '
        Me.DocumentsTextBox.Border.Class = "TextBoxBorder"
        Me.DocumentsTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DocumentsTextBox.Location = New System.Drawing.Point(3, 33)
        Me.DocumentsTextBox.Multiline = True
        Me.DocumentsTextBox.Name = "DocumentsTextBox"
        Me.DocumentsTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.DocumentsTextBox.Size = New System.Drawing.Size(1153, 627)
        Me.DocumentsTextBox.TabIndex = 2
        '
        'DocumentsTabItem
        '
        Me.DocumentsTabItem.AttachedControl = Me.TabControlPanel1
        Me.DocumentsTabItem.Name = "DocumentsTabItem"
        Me.DocumentsTabItem.Text = "Documents"
        '
        'TabControlPanel3
        '
        Me.TabControlPanel3.Controls.Add(Me.ContactsLabel)
        Me.TabControlPanel3.Controls.Add(Me.ContactsTextBox)
        Me.TabControlPanel3.DisabledBackColor = System.Drawing.Color.Empty
        Me.TabControlPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel3.Location = New System.Drawing.Point(0, 26)
        Me.TabControlPanel3.Name = "TabControlPanel3"
        Me.TabControlPanel3.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel3.Size = New System.Drawing.Size(1160, 664)
        Me.TabControlPanel3.Style.BackColor1.Color = System.Drawing.SystemColors.Control
        Me.TabControlPanel3.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel3.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
            Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel3.Style.GradientAngle = 90
        Me.TabControlPanel3.TabIndex = 3
        Me.TabControlPanel3.TabItem = Me.ContactsTabItems
        Me.TabControlPanel3.ThemeAware = True
        '
        'ContactsLabel
        '
        Me.ContactsLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ContactsLabel.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.ContactsLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ContactsLabel.Location = New System.Drawing.Point(4, 4)
        Me.ContactsLabel.Name = "ContactsLabel"
        Me.ContactsLabel.Size = New System.Drawing.Size(1152, 23)
        Me.ContactsLabel.TabIndex = 7
        Me.ContactsLabel.Text = "Noise List"
        '
        'ContactsTextBox
        '
        Me.ContactsTextBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        '
        '
        Me.ContactsTextBox.Border.Class = "TextBoxBorder"
        Me.ContactsTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ContactsTextBox.Location = New System.Drawing.Point(3, 33)
        Me.ContactsTextBox.Multiline = True
        Me.ContactsTextBox.Name = "ContactsTextBox"
        Me.ContactsTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.ContactsTextBox.Size = New System.Drawing.Size(1153, 627)
        Me.ContactsTextBox.TabIndex = 6
        '
        'ContactsTabItems
        '
        Me.ContactsTabItems.AttachedControl = Me.TabControlPanel3
        Me.ContactsTabItems.Name = "ContactsTabItems"
        Me.ContactsTabItems.Text = "Contacts"
        '
        'TabControlPanel5
        '
        Me.TabControlPanel5.Controls.Add(Me.UserGroupsLabel)
        Me.TabControlPanel5.Controls.Add(Me.UserGroupsTextBox)
        Me.TabControlPanel5.DisabledBackColor = System.Drawing.Color.Empty
        Me.TabControlPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel5.Location = New System.Drawing.Point(0, 26)
        Me.TabControlPanel5.Name = "TabControlPanel5"
        Me.TabControlPanel5.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel5.Size = New System.Drawing.Size(1160, 664)
        Me.TabControlPanel5.Style.BackColor1.Color = System.Drawing.SystemColors.Control
        Me.TabControlPanel5.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel5.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
            Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel5.Style.GradientAngle = 90
        Me.TabControlPanel5.TabIndex = 5
        Me.TabControlPanel5.TabItem = Me.UserGroupsTabItem
        Me.TabControlPanel5.ThemeAware = True
        '
        'UserGroupsLabel
        '
        Me.UserGroupsLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UserGroupsLabel.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.UserGroupsLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.UserGroupsLabel.Location = New System.Drawing.Point(4, 4)
        Me.UserGroupsLabel.Name = "UserGroupsLabel"
        Me.UserGroupsLabel.Size = New System.Drawing.Size(1152, 23)
        Me.UserGroupsLabel.TabIndex = 7
        Me.UserGroupsLabel.Text = "Noise List"
        '
        'UserGroupsTextBox
        '
        Me.UserGroupsTextBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        '
        '
        Me.UserGroupsTextBox.Border.Class = "TextBoxBorder"
        Me.UserGroupsTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.UserGroupsTextBox.Location = New System.Drawing.Point(3, 33)
        Me.UserGroupsTextBox.Multiline = True
        Me.UserGroupsTextBox.Name = "UserGroupsTextBox"
        Me.UserGroupsTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.UserGroupsTextBox.Size = New System.Drawing.Size(1153, 627)
        Me.UserGroupsTextBox.TabIndex = 6
        '
        'UserGroupsTabItem
        '
        Me.UserGroupsTabItem.AttachedControl = Me.TabControlPanel5
        Me.UserGroupsTabItem.Name = "UserGroupsTabItem"
        Me.UserGroupsTabItem.Text = "User Groups"
        '
        'TabControlPanel6
        '
        Me.TabControlPanel6.Controls.Add(Me.FileFoldersLabel)
        Me.TabControlPanel6.Controls.Add(Me.FileFoldersTextBox)
        Me.TabControlPanel6.DisabledBackColor = System.Drawing.Color.Empty
        Me.TabControlPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel6.Location = New System.Drawing.Point(0, 26)
        Me.TabControlPanel6.Name = "TabControlPanel6"
        Me.TabControlPanel6.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel6.Size = New System.Drawing.Size(1160, 664)
        Me.TabControlPanel6.Style.BackColor1.Color = System.Drawing.SystemColors.Control
        Me.TabControlPanel6.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel6.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
            Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel6.Style.GradientAngle = 90
        Me.TabControlPanel6.TabIndex = 6
        Me.TabControlPanel6.TabItem = Me.FileFoldersTabItem
        Me.TabControlPanel6.ThemeAware = True
        '
        'FileFoldersLabel
        '
        Me.FileFoldersLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FileFoldersLabel.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.FileFoldersLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FileFoldersLabel.Location = New System.Drawing.Point(4, 4)
        Me.FileFoldersLabel.Name = "FileFoldersLabel"
        Me.FileFoldersLabel.Size = New System.Drawing.Size(1152, 23)
        Me.FileFoldersLabel.TabIndex = 9
        Me.FileFoldersLabel.Text = "Noise List"
        '
        'FileFoldersTextBox
        '
        Me.FileFoldersTextBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        '
        '
        Me.FileFoldersTextBox.Border.Class = "TextBoxBorder"
        Me.FileFoldersTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FileFoldersTextBox.Location = New System.Drawing.Point(3, 33)
        Me.FileFoldersTextBox.Multiline = True
        Me.FileFoldersTextBox.Name = "FileFoldersTextBox"
        Me.FileFoldersTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.FileFoldersTextBox.Size = New System.Drawing.Size(1153, 627)
        Me.FileFoldersTextBox.TabIndex = 8
        '
        'FileFoldersTabItem
        '
        Me.FileFoldersTabItem.AttachedControl = Me.TabControlPanel6
        Me.FileFoldersTabItem.Name = "FileFoldersTabItem"
        Me.FileFoldersTabItem.Text = "Document Folders"
        '
        'TabControlPanel4
        '
        Me.TabControlPanel4.Controls.Add(Me.UsersLabel)
        Me.TabControlPanel4.Controls.Add(Me.UsersTextBox)
        Me.TabControlPanel4.DisabledBackColor = System.Drawing.Color.Empty
        Me.TabControlPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel4.Location = New System.Drawing.Point(0, 26)
        Me.TabControlPanel4.Name = "TabControlPanel4"
        Me.TabControlPanel4.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel4.Size = New System.Drawing.Size(1160, 664)
        Me.TabControlPanel4.Style.BackColor1.Color = System.Drawing.SystemColors.Control
        Me.TabControlPanel4.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel4.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
            Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel4.Style.GradientAngle = 90
        Me.TabControlPanel4.TabIndex = 4
        Me.TabControlPanel4.TabItem = Me.UsersTabItem
        Me.TabControlPanel4.ThemeAware = True
        '
        'UsersLabel
        '
        Me.UsersLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UsersLabel.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.UsersLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.UsersLabel.Location = New System.Drawing.Point(4, 4)
        Me.UsersLabel.Name = "UsersLabel"
        Me.UsersLabel.Size = New System.Drawing.Size(1152, 23)
        Me.UsersLabel.TabIndex = 7
        Me.UsersLabel.Text = "Noise List"
        '
        'UsersTextBox
        '
        Me.UsersTextBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        '
        '
        Me.UsersTextBox.Border.Class = "TextBoxBorder"
        Me.UsersTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.UsersTextBox.Location = New System.Drawing.Point(3, 33)
        Me.UsersTextBox.Multiline = True
        Me.UsersTextBox.Name = "UsersTextBox"
        Me.UsersTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.UsersTextBox.Size = New System.Drawing.Size(1153, 627)
        Me.UsersTextBox.TabIndex = 6
        '
        'UsersTabItem
        '
        Me.UsersTabItem.AttachedControl = Me.TabControlPanel4
        Me.UsersTabItem.Name = "UsersTabItem"
        Me.UsersTabItem.Text = "Users"
        '
        'TabControlPanel2
        '
        Me.TabControlPanel2.Controls.Add(Me.FilesLabel)
        Me.TabControlPanel2.Controls.Add(Me.FilesTextBox)
        Me.TabControlPanel2.DisabledBackColor = System.Drawing.Color.Empty
        Me.TabControlPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel2.Location = New System.Drawing.Point(0, 26)
        Me.TabControlPanel2.Name = "TabControlPanel2"
        Me.TabControlPanel2.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel2.Size = New System.Drawing.Size(1160, 664)
        Me.TabControlPanel2.Style.BackColor1.Color = System.Drawing.SystemColors.Control
        Me.TabControlPanel2.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel2.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
            Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel2.Style.GradientAngle = 90
        Me.TabControlPanel2.TabIndex = 2
        Me.TabControlPanel2.TabItem = Me.FilesTabItem
        Me.TabControlPanel2.ThemeAware = True
        '
        'FilesLabel
        '
        Me.FilesLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilesLabel.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.FilesLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FilesLabel.Location = New System.Drawing.Point(4, 4)
        Me.FilesLabel.Name = "FilesLabel"
        Me.FilesLabel.Size = New System.Drawing.Size(1152, 23)
        Me.FilesLabel.TabIndex = 7
        Me.FilesLabel.Text = "Noise List"
        '
        'FilesTextBox
        '
        Me.FilesTextBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        '
        '
        Me.FilesTextBox.Border.Class = "TextBoxBorder"
        Me.FilesTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FilesTextBox.Location = New System.Drawing.Point(3, 33)
        Me.FilesTextBox.Multiline = True
        Me.FilesTextBox.Name = "FilesTextBox"
        Me.FilesTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.FilesTextBox.Size = New System.Drawing.Size(1153, 627)
        Me.FilesTextBox.TabIndex = 6
        '
        'FilesTabItem
        '
        Me.FilesTabItem.AttachedControl = Me.TabControlPanel2
        Me.FilesTabItem.Name = "FilesTabItem"
        Me.FilesTabItem.Text = "Files"
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(401, 2)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 2
        Me.CloseButton.Text = "Close"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.AutoOverflowEnabled = True
        Me.ToolStrip1.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.ToolStrip1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ToolStrip1.ContainerControlProcessDialogKey = True
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolStrip1.DragDropSupport = True
        Me.ToolStrip1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStrip1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SaveToolStripButton, Me.CloseToolStripButton, Me.HelpButtonItem})
        Me.ToolStrip1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1158, 27)
        Me.ToolStrip1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "RibbonBar1"
        '
        '
        '
        Me.ToolStrip1.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.ToolStrip1.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ToolStrip1.TitleVisible = False
        '
        'SaveToolStripButton
        '
        Me.SaveToolStripButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.SaveToolStripButton.Image = My.Resources.Resources.Save_16x16
        Me.SaveToolStripButton.Name = "SaveToolStripButton"
        Me.SaveToolStripButton.Text = "Save"
        '
        'CloseToolStripButton
        '
        Me.CloseToolStripButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.CloseToolStripButton.Image = My.Resources.Resources.Cancel_16x16
        Me.CloseToolStripButton.Name = "CloseToolStripButton"
        Me.CloseToolStripButton.Text = "Close"
        '
        'HelpButtonItem
        '
        Me.HelpButtonItem.ButtonDescription = Nothing
        Me.HelpButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.HelpButtonItem.HelpPath = "NoiseListEditor"
        Me.HelpButtonItem.Image = My.Resources.Resources.Help2_16x16
        Me.HelpButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.HelpButtonItem.Name = "HelpButtonItem"
        Me.HelpButtonItem.PseudoHotKeys = ""
        Me.HelpButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F1)
        Me.HelpButtonItem.Text = "Help"
        '
        'DtSearchNoiseListEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(1158, 715)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.TabControl1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DtSearchNoiseListEditor"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Noise List Editor"
        CType(Me.TabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabControlPanel1.ResumeLayout(False)
        Me.TabControlPanel3.ResumeLayout(False)
        Me.TabControlPanel5.ResumeLayout(False)
        Me.TabControlPanel6.ResumeLayout(False)
        Me.TabControlPanel4.ResumeLayout(False)
        Me.TabControlPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As DevComponents.DotNetBar.TabControl
    Friend WithEvents TabControlPanel1 As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents DocumentsTabItem As DevComponents.DotNetBar.TabItem
    Friend WithEvents TabControlPanel2 As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents FilesTabItem As DevComponents.DotNetBar.TabItem
    Friend WithEvents TabControlPanel3 As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents ContactsTabItems As DevComponents.DotNetBar.TabItem
    Friend WithEvents TabControlPanel4 As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents UsersTabItem As DevComponents.DotNetBar.TabItem
    Friend WithEvents TabControlPanel5 As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents UserGroupsTabItem As DevComponents.DotNetBar.TabItem
    Friend WithEvents DocumentsLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents DocumentsTextBox As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents UserGroupsLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents UserGroupsTextBox As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents UsersLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents UsersTextBox As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents ContactsLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents ContactsTextBox As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents FilesLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents FilesTextBox As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents TabControlPanel6 As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents FileFoldersTabItem As DevComponents.DotNetBar.TabItem
    Friend WithEvents FileFoldersLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents FileFoldersTextBox As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents CloseButton As Button
    Friend WithEvents ToolStrip1 As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents CloseToolStripButton As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents SaveToolStripButton As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents HelpButtonItem As GartaNia.Client.GartaNiaRibbonButton

End Class
End Namespace
