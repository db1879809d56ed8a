Namespace UITypeEditors.ActivityDesigner
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CreateTaskForUser
    Inherits AtomicActivityPropertiesBaseForm

    'Form overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Me.UserListTabControlPanel = New DevComponents.DotNetBar.TabControlPanel()
        Me.UserListPublisherListEditor = New GartaNia.SharedControls.PublisherListEditor()
        Me.UserListTabItem = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.RecipientsTabControl = New DevComponents.DotNetBar.TabControl()
        Me.TaskTypeLabelX = New DevComponents.DotNetBar.LabelX()
        Me.TitleLabelX = New DevComponents.DotNetBar.LabelX()
        Me.SubjectTaggedTextEditor = New GartaNia.SharedControls.UserInterface.TaggedTextEditor()
        Me.SubjectLabelX = New DevComponents.DotNetBar.LabelX()
        Me.SendEmailCheckBoxX = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.SendEmailLabelX = New DevComponents.DotNetBar.LabelX()
        Me.TaskListLabelX = New DevComponents.DotNetBar.LabelX()
        Me.TaskTypeComboBoxEx = New GartaNia.Client.UI.Controls.ComboBox()
        Me.CustomPropertiesTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.TaskListComboBoxEx = New GartaNia.Client.UI.Controls.ComboBox()
        Me.TitleTaggedTextEditor = New GartaNia.SharedControls.UserInterface.TaggedTextEditor()
        Me.StartDateLabelX = New DevComponents.DotNetBar.LabelX()
        Me.DueDateLabelX = New DevComponents.DotNetBar.LabelX()
        Me.StartDateTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.StartDateTextBoxX = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.StartDateButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.DueDateTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.DueDateButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.DueDateTextBoxX = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.UserListTabControlPanel.SuspendLayout()
        CType(Me.RecipientsTabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RecipientsTabControl.SuspendLayout()
        Me.CustomPropertiesTableLayoutPanel.SuspendLayout()
        Me.StartDateTableLayoutPanel.SuspendLayout()
        Me.DueDateTableLayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'UserListTabControlPanel
        '
        Me.UserListTabControlPanel.Controls.Add(Me.UserListPublisherListEditor)
        '
        '
        '
        Me.UserListTabControlPanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.UserListTabControlPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserListTabControlPanel.Location = New System.Drawing.Point(0, 26)
        Me.UserListTabControlPanel.Name = "UserListTabControlPanel"
        Me.UserListTabControlPanel.Padding = New System.Windows.Forms.Padding(1, 0, 20, 1)
        Me.UserListTabControlPanel.Size = New System.Drawing.Size(720, 215)
        '
        '
        '
        Me.UserListTabControlPanel.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(176, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.UserListTabControlPanel.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.UserListTabControlPanel.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.UserListTabControlPanel.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(56, Byte), Integer), CType(CType(96, Byte), Integer), CType(CType(152, Byte), Integer))
        Me.UserListTabControlPanel.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
            Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
        Me.UserListTabControlPanel.Style.GradientAngle = 90
        Me.UserListTabControlPanel.TabIndex = 1
        Me.UserListTabControlPanel.TabItem = Me.UserListTabItem
        '
        'UserListPublisherListEditor
        '
        Me.UserListPublisherListEditor.AddEditDialogHeader = Nothing
        Me.UserListPublisherListEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserListPublisherListEditor.Location = New System.Drawing.Point(1, 0)
        Me.UserListPublisherListEditor.Name = "UserListPublisherListEditor"
        Me.UserListPublisherListEditor.PublisherColumnName = "@General_DocumentPublisherEditor"
        Me.UserListPublisherListEditor.PublisherName = Nothing
        Me.UserListPublisherListEditor.Size = New System.Drawing.Size(699, 214)
        Me.UserListPublisherListEditor.TabIndex = 0
        '
        'UserListTabItem
        '
        Me.UserListTabItem.AttachedControl = Me.UserListTabControlPanel
        Me.UserListTabItem.Name = "UserListTabItem"
        Me.UserListTabItem.Text = "User List"
        '
        'RecipientsTabControl
        '
        Me.RecipientsTabControl.BackColor = System.Drawing.Color.FromArgb(CType(CType(194, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.RecipientsTabControl.CanReorderTabs = True
        Me.CustomPropertiesTableLayoutPanel.SetColumnSpan(Me.RecipientsTabControl, 2)
        Me.RecipientsTabControl.Controls.Add(Me.UserListTabControlPanel)
        Me.RecipientsTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RecipientsTabControl.Location = New System.Drawing.Point(3, 207)
        Me.RecipientsTabControl.Name = "RecipientsTabControl"
        Me.RecipientsTabControl.Padding = New System.Windows.Forms.Padding(0, 0, 20, 0)
        Me.RecipientsTabControl.SelectedTabFont = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RecipientsTabControl.SelectedTabIndex = 0
        Me.RecipientsTabControl.Size = New System.Drawing.Size(720, 241)
        Me.RecipientsTabControl.TabIndex = 14
        Me.RecipientsTabControl.TabLayoutType = DevComponents.DotNetBar.eTabLayoutType.FixedWithNavigationBox
        Me.RecipientsTabControl.Tabs.Add(Me.UserListTabItem)
        Me.RecipientsTabControl.Text = "TabControl1"
        '
        'TaskTypeLabelX
        '
        Me.TaskTypeLabelX.AutoSize = True
        '
        '
        '
        Me.TaskTypeLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TaskTypeLabelX.Location = New System.Drawing.Point(3, 119)
        Me.TaskTypeLabelX.Name = "TaskTypeLabelX"
        Me.TaskTypeLabelX.Size = New System.Drawing.Size(52, 18)
        Me.TaskTypeLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.TaskTypeLabelX.TabIndex = 8
        Me.TaskTypeLabelX.Text = "Task type"
        '
        'TitleLabelX
        '
        Me.TitleLabelX.AutoSize = True
        '
        '
        '
        Me.TitleLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TitleLabelX.Location = New System.Drawing.Point(3, 33)
        Me.TitleLabelX.Name = "TitleLabelX"
        Me.TitleLabelX.Size = New System.Drawing.Size(25, 18)
        Me.TitleLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.TitleLabelX.TabIndex = 2
        Me.TitleLabelX.Text = "Title"
        '
        'SubjectTaggedTextEditor
        '
        Me.SubjectTaggedTextEditor.AutoSize = True
        Me.SubjectTaggedTextEditor.BrowseButtonVisible = False
        Me.SubjectTaggedTextEditor.CursorPosition = New System.Drawing.Point(0, 0)
        Me.SubjectTaggedTextEditor.DnoLinkAllowed = False
        Me.SubjectTaggedTextEditor.DnoLinkTaskAllowed = False
        Me.SubjectTaggedTextEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SubjectTaggedTextEditor.Location = New System.Drawing.Point(153, 3)
        Me.SubjectTaggedTextEditor.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.SubjectTaggedTextEditor.Multiline = False
        Me.SubjectTaggedTextEditor.Name = "SubjectTaggedTextEditor"
        Me.SubjectTaggedTextEditor.RecordId = 0
        Me.SubjectTaggedTextEditor.Size = New System.Drawing.Size(553, 24)
        Me.SubjectTaggedTextEditor.TabIndex = 1
        Me.SubjectTaggedTextEditor.TaggedText = ""
        Me.SubjectTaggedTextEditor.WindowsCursorPosition = New System.Drawing.Point(0, 0)
        '
        'SubjectLabelX
        '
        Me.SubjectLabelX.AutoSize = True
        '
        '
        '
        Me.SubjectLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SubjectLabelX.Location = New System.Drawing.Point(3, 3)
        Me.SubjectLabelX.Name = "SubjectLabelX"
        Me.SubjectLabelX.Size = New System.Drawing.Size(42, 18)
        Me.SubjectLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.SubjectLabelX.TabIndex = 0
        Me.SubjectLabelX.Text = "Subject"
        '
        'SendEmailCheckBoxX
        '
        '
        '
        '
        Me.SendEmailCheckBoxX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SendEmailCheckBoxX.Location = New System.Drawing.Point(153, 63)
        Me.SendEmailCheckBoxX.Name = "SendEmailCheckBoxX"
        Me.SendEmailCheckBoxX.Size = New System.Drawing.Size(93, 20)
        Me.SendEmailCheckBoxX.TabIndex = 5
        '
        'SendEmailLabelX
        '
        Me.SendEmailLabelX.AutoSize = True
        '
        '
        '
        Me.SendEmailLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SendEmailLabelX.Location = New System.Drawing.Point(3, 63)
        Me.SendEmailLabelX.Name = "SendEmailLabelX"
        Me.SendEmailLabelX.Size = New System.Drawing.Size(61, 18)
        Me.SendEmailLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.SendEmailLabelX.TabIndex = 4
        Me.SendEmailLabelX.Text = "Send Email"
        '
        'TaskListLabelX
        '
        Me.TaskListLabelX.AutoSize = True
        '
        '
        '
        Me.TaskListLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TaskListLabelX.Location = New System.Drawing.Point(3, 89)
        Me.TaskListLabelX.Name = "TaskListLabelX"
        Me.TaskListLabelX.Size = New System.Drawing.Size(44, 18)
        Me.TaskListLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.TaskListLabelX.TabIndex = 6
        Me.TaskListLabelX.Text = "Task list"
        '
        'TaskTypeComboBoxEx
        '
        Me.TaskTypeComboBoxEx.DisplayMember = "Display"
        Me.TaskTypeComboBoxEx.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.TaskTypeComboBoxEx.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TaskTypeComboBoxEx.FormattingEnabled = True
        Me.TaskTypeComboBoxEx.ItemHeight = 18
        Me.TaskTypeComboBoxEx.Location = New System.Drawing.Point(153, 119)
        Me.TaskTypeComboBoxEx.Name = "TaskTypeComboBoxEx"
        Me.TaskTypeComboBoxEx.Size = New System.Drawing.Size(284, 24)
        Me.TaskTypeComboBoxEx.TabIndex = 9
        Me.TaskTypeComboBoxEx.ValueMember = "Value"
        '
        'CustomPropertiesTableLayoutPanel
        '
        Me.CustomPropertiesTableLayoutPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CustomPropertiesTableLayoutPanel.ColumnCount = 2
        Me.CustomPropertiesTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.CustomPropertiesTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.CustomPropertiesTableLayoutPanel.Controls.Add(Me.TaskListComboBoxEx, 1, 3)
        Me.CustomPropertiesTableLayoutPanel.Controls.Add(Me.TaskListLabelX, 0, 3)
        Me.CustomPropertiesTableLayoutPanel.Controls.Add(Me.SubjectLabelX, 0, 0)
        Me.CustomPropertiesTableLayoutPanel.Controls.Add(Me.RecipientsTabControl, 1, 7)
        Me.CustomPropertiesTableLayoutPanel.Controls.Add(Me.SubjectTaggedTextEditor, 1, 0)
        Me.CustomPropertiesTableLayoutPanel.Controls.Add(Me.TitleLabelX, 0, 1)
        Me.CustomPropertiesTableLayoutPanel.Controls.Add(Me.SendEmailLabelX, 0, 2)
        Me.CustomPropertiesTableLayoutPanel.Controls.Add(Me.TitleTaggedTextEditor, 1, 1)
        Me.CustomPropertiesTableLayoutPanel.Controls.Add(Me.SendEmailCheckBoxX, 1, 2)
        Me.CustomPropertiesTableLayoutPanel.Controls.Add(Me.TaskTypeLabelX, 0, 4)
        Me.CustomPropertiesTableLayoutPanel.Controls.Add(Me.StartDateLabelX, 0, 5)
        Me.CustomPropertiesTableLayoutPanel.Controls.Add(Me.DueDateLabelX, 0, 6)
        Me.CustomPropertiesTableLayoutPanel.Controls.Add(Me.TaskTypeComboBoxEx, 1, 4)
        Me.CustomPropertiesTableLayoutPanel.Controls.Add(Me.StartDateTableLayoutPanel, 1, 5)
        Me.CustomPropertiesTableLayoutPanel.Controls.Add(Me.DueDateTableLayoutPanel, 1, 6)
        Me.CustomPropertiesTableLayoutPanel.Location = New System.Drawing.Point(9, 73)
        Me.CustomPropertiesTableLayoutPanel.Name = "CustomPropertiesTableLayoutPanel"
        Me.CustomPropertiesTableLayoutPanel.RowCount = 8
        Me.CustomPropertiesTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.CustomPropertiesTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.CustomPropertiesTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.CustomPropertiesTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.CustomPropertiesTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.CustomPropertiesTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.CustomPropertiesTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.CustomPropertiesTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.CustomPropertiesTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
        Me.CustomPropertiesTableLayoutPanel.Size = New System.Drawing.Size(726, 451)
        Me.CustomPropertiesTableLayoutPanel.TabIndex = 1
        '
        'TaskListComboBoxEx
        '
        Me.TaskListComboBoxEx.DisplayMember = "Display"
        Me.TaskListComboBoxEx.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.TaskListComboBoxEx.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TaskListComboBoxEx.FormattingEnabled = True
        Me.TaskListComboBoxEx.ItemHeight = 18
        Me.TaskListComboBoxEx.Location = New System.Drawing.Point(153, 89)
        Me.TaskListComboBoxEx.Name = "TaskListComboBoxEx"
        Me.TaskListComboBoxEx.Size = New System.Drawing.Size(284, 24)
        Me.TaskListComboBoxEx.TabIndex = 7
        Me.TaskListComboBoxEx.ValueMember = "Value"
        '
        'TitleTaggedTextEditor
        '
        Me.TitleTaggedTextEditor.AutoSize = True
        Me.TitleTaggedTextEditor.BrowseButtonVisible = False
        Me.TitleTaggedTextEditor.CursorPosition = New System.Drawing.Point(0, 0)
        Me.TitleTaggedTextEditor.DnoLinkAllowed = False
        Me.TitleTaggedTextEditor.DnoLinkTaskAllowed = False
        Me.TitleTaggedTextEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TitleTaggedTextEditor.Location = New System.Drawing.Point(153, 33)
        Me.TitleTaggedTextEditor.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.TitleTaggedTextEditor.Multiline = False
        Me.TitleTaggedTextEditor.Name = "TitleTaggedTextEditor"
        Me.TitleTaggedTextEditor.RecordId = 0
        Me.TitleTaggedTextEditor.Size = New System.Drawing.Size(553, 24)
        Me.TitleTaggedTextEditor.TabIndex = 3
        Me.TitleTaggedTextEditor.TaggedText = ""
        Me.TitleTaggedTextEditor.WindowsCursorPosition = New System.Drawing.Point(0, 0)
        '
        'StartDateLabelX
        '
        Me.StartDateLabelX.AutoSize = True
        '
        '
        '
        Me.StartDateLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.StartDateLabelX.Location = New System.Drawing.Point(3, 149)
        Me.StartDateLabelX.Name = "StartDateLabelX"
        Me.StartDateLabelX.Size = New System.Drawing.Size(54, 18)
        Me.StartDateLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.StartDateLabelX.TabIndex = 10
        Me.StartDateLabelX.Text = "Start date"
        '
        'DueDateLabelX
        '
        Me.DueDateLabelX.AutoSize = True
        '
        '
        '
        Me.DueDateLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DueDateLabelX.Location = New System.Drawing.Point(3, 178)
        Me.DueDateLabelX.Name = "DueDateLabelX"
        Me.DueDateLabelX.Size = New System.Drawing.Size(51, 18)
        Me.DueDateLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.DueDateLabelX.TabIndex = 12
        Me.DueDateLabelX.Text = "Due date"
        '
        'StartDateTableLayoutPanel
        '
        Me.StartDateTableLayoutPanel.AutoSize = True
        Me.StartDateTableLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.StartDateTableLayoutPanel.ColumnCount = 2
        Me.StartDateTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.StartDateTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.StartDateTableLayoutPanel.Controls.Add(Me.StartDateTextBoxX, 0, 0)
        Me.StartDateTableLayoutPanel.Controls.Add(Me.StartDateButtonX, 1, 0)
        Me.StartDateTableLayoutPanel.Location = New System.Drawing.Point(150, 146)
        Me.StartDateTableLayoutPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.StartDateTableLayoutPanel.Name = "StartDateTableLayoutPanel"
        Me.StartDateTableLayoutPanel.RowCount = 1
        Me.StartDateTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.StartDateTableLayoutPanel.Size = New System.Drawing.Size(285, 29)
        Me.StartDateTableLayoutPanel.TabIndex = 11
        '
        'StartDateTextBoxX
        '
        '
        '
        '
        Me.StartDateTextBoxX.Border.Class = "TextBoxBorder"
        Me.StartDateTextBoxX.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.StartDateTextBoxX.Location = New System.Drawing.Point(3, 3)
        Me.StartDateTextBoxX.Name = "StartDateTextBoxX"
        Me.StartDateTextBoxX.ReadOnly = True
        Me.StartDateTextBoxX.Size = New System.Drawing.Size(259, 23)
        Me.StartDateTextBoxX.TabIndex = 0
        '
        'StartDateButtonX
        '
        Me.StartDateButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.StartDateButtonX.AutoSize = True
        Me.StartDateButtonX.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.StartDateButtonX.Location = New System.Drawing.Point(268, 3)
        Me.StartDateButtonX.Name = "StartDateButtonX"
        Me.StartDateButtonX.Size = New System.Drawing.Size(14, 22)
        Me.StartDateButtonX.TabIndex = 1
        Me.StartDateButtonX.Text = "..."
        '
        'DueDateTableLayoutPanel
        '
        Me.DueDateTableLayoutPanel.AutoSize = True
        Me.DueDateTableLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.DueDateTableLayoutPanel.ColumnCount = 2
        Me.DueDateTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.DueDateTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.DueDateTableLayoutPanel.Controls.Add(Me.DueDateButtonX, 1, 0)
        Me.DueDateTableLayoutPanel.Controls.Add(Me.DueDateTextBoxX, 0, 0)
        Me.DueDateTableLayoutPanel.Location = New System.Drawing.Point(150, 175)
        Me.DueDateTableLayoutPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.DueDateTableLayoutPanel.Name = "DueDateTableLayoutPanel"
        Me.DueDateTableLayoutPanel.RowCount = 1
        Me.DueDateTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.DueDateTableLayoutPanel.Size = New System.Drawing.Size(285, 29)
        Me.DueDateTableLayoutPanel.TabIndex = 13
        '
        'DueDateButtonX
        '
        Me.DueDateButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.DueDateButtonX.AutoSize = True
        Me.DueDateButtonX.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.DueDateButtonX.Location = New System.Drawing.Point(268, 3)
        Me.DueDateButtonX.Name = "DueDateButtonX"
        Me.DueDateButtonX.Size = New System.Drawing.Size(14, 22)
        Me.DueDateButtonX.TabIndex = 1
        Me.DueDateButtonX.Text = "..."
        '
        'DueDateTextBoxX
        '
        '
        '
        '
        Me.DueDateTextBoxX.Border.Class = "TextBoxBorder"
        Me.DueDateTextBoxX.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DueDateTextBoxX.Location = New System.Drawing.Point(3, 3)
        Me.DueDateTextBoxX.Name = "DueDateTextBoxX"
        Me.DueDateTextBoxX.ReadOnly = True
        Me.DueDateTextBoxX.Size = New System.Drawing.Size(259, 23)
        Me.DueDateTextBoxX.TabIndex = 0
        '
        'CreateTaskForUser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(744, 701)
        Me.Controls.Add(Me.CustomPropertiesTableLayoutPanel)
        Me.Name = "CreateTaskForUser"
        Me.Text = "EmailNotificationOptions"
        Me.Controls.SetChildIndex(Me.CustomPropertiesTableLayoutPanel, 0)
        Me.UserListTabControlPanel.ResumeLayout(False)
        CType(Me.RecipientsTabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RecipientsTabControl.ResumeLayout(False)
        Me.CustomPropertiesTableLayoutPanel.ResumeLayout(False)
        Me.CustomPropertiesTableLayoutPanel.PerformLayout()
        Me.StartDateTableLayoutPanel.ResumeLayout(False)
        Me.StartDateTableLayoutPanel.PerformLayout()
        Me.DueDateTableLayoutPanel.ResumeLayout(False)
        Me.DueDateTableLayoutPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UserListTabControlPanel As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents UserListPublisherListEditor As PublisherListEditor
    Friend WithEvents UserListTabItem As DevComponents.DotNetBar.TabItem
    Friend WithEvents CustomPropertiesTableLayoutPanel As Windows.Forms.TableLayoutPanel
    Friend WithEvents TaskTypeComboBoxEx As GartaNia.Client.UI.Controls.ComboBox
    Friend WithEvents TaskListLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents SendEmailLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents SendEmailCheckBoxX As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents SubjectLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents SubjectTaggedTextEditor As UserInterface.TaggedTextEditor
    Friend WithEvents TitleLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents TaskTypeLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents RecipientsTabControl As DevComponents.DotNetBar.TabControl
    Friend WithEvents TitleTaggedTextEditor As UserInterface.TaggedTextEditor
    Friend WithEvents TaskListComboBoxEx As GartaNia.Client.UI.Controls.ComboBox
    Friend WithEvents StartDateLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents DueDateLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents StartDateTableLayoutPanel As Windows.Forms.TableLayoutPanel
    Friend WithEvents StartDateTextBoxX As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents StartDateButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents DueDateTableLayoutPanel As Windows.Forms.TableLayoutPanel
    Friend WithEvents DueDateButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents DueDateTextBoxX As DevComponents.DotNetBar.Controls.TextBoxX
End Class
End Namespace
