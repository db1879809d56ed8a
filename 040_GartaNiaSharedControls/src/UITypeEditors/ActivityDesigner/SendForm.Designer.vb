Namespace UITypeEditors.ActivityDesigner
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SendForm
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
        Me.MainTabControl = New DevComponents.DotNetBar.TabControl()
        Me.TabControlPanel1 = New DevComponents.DotNetBar.TabControlPanel()
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx()
        Me.FormPropertiesTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.SubjectTextBoxX = New GartaNia.SharedControls.UserInterface.TaggedTextEditor()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX3 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX4 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX5 = New DevComponents.DotNetBar.LabelX()
        Me.FormComboBoxEx = New GartaNia.Client.UI.Controls.ComboBox()
        Me.TaskTypeComboBoxEx = New GartaNia.Client.UI.Controls.ComboBox()
        Me.TaskListComboBoxEx = New GartaNia.Client.UI.Controls.ComboBox()
        Me.DueDateComboBoxEx = New GartaNia.Client.UI.Controls.ComboBox()
        Me.TaskRecepientsControl = New GartaNia.SharedControls.PublisherListEditor()
        Me.FormPropertiesTabItem = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel2 = New DevComponents.DotNetBar.TabControlPanel()
        Me.EmailNotificationListEditor = New GartaNia.SharedControls.EmailNotificationListEditor()
        Me.EmailNotificationTabItem = New DevComponents.DotNetBar.TabItem(Me.components)
        CType(Me.MainTabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainTabControl.SuspendLayout()
        Me.TabControlPanel1.SuspendLayout()
        Me.PanelEx1.SuspendLayout()
        Me.FormPropertiesTableLayoutPanel.SuspendLayout()
        Me.TabControlPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainTabControl
        '
        Me.MainTabControl.BackColor = System.Drawing.Color.Transparent
        Me.MainTabControl.CanReorderTabs = True
        Me.MainTabControl.Controls.Add(Me.TabControlPanel1)
        Me.MainTabControl.Controls.Add(Me.TabControlPanel2)
        Me.MainTabControl.Location = New System.Drawing.Point(9, 73)
        Me.MainTabControl.Name = "MainTabControl"
        Me.MainTabControl.SelectedTabFont = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainTabControl.SelectedTabIndex = 0
        Me.MainTabControl.Size = New System.Drawing.Size(726, 451)
        Me.MainTabControl.TabIndex = 1
        Me.MainTabControl.TabLayoutType = DevComponents.DotNetBar.eTabLayoutType.FixedWithNavigationBox
        Me.MainTabControl.Tabs.Add(Me.FormPropertiesTabItem)
        Me.MainTabControl.Tabs.Add(Me.EmailNotificationTabItem)
        Me.MainTabControl.Text = "Form properties"
        '
        'TabControlPanel1
        '
        Me.TabControlPanel1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.TabControlPanel1.Controls.Add(Me.PanelEx1)
        Me.TabControlPanel1.DisabledBackColor = System.Drawing.Color.Empty
        Me.TabControlPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel1.Location = New System.Drawing.Point(0, 26)
        Me.TabControlPanel1.Name = "TabControlPanel1"
        Me.TabControlPanel1.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel1.Size = New System.Drawing.Size(726, 425)
        Me.TabControlPanel1.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(176, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.TabControlPanel1.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.TabControlPanel1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel1.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(56, Byte), Integer), CType(CType(96, Byte), Integer), CType(CType(152, Byte), Integer))
        Me.TabControlPanel1.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Top) _
            Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel1.Style.GradientAngle = 90
        Me.TabControlPanel1.TabIndex = 0
        Me.TabControlPanel1.TabItem = Me.FormPropertiesTabItem
        '
        'PanelEx1
        '
        Me.PanelEx1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx1.Controls.Add(Me.FormPropertiesTableLayoutPanel)
        Me.PanelEx1.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx1.Location = New System.Drawing.Point(1, 1)
        Me.PanelEx1.Margin = New System.Windows.Forms.Padding(0)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(724, 423)
        Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx1.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx1.Style.GradientAngle = 90
        Me.PanelEx1.TabIndex = 1
        Me.PanelEx1.Text = "PanelEx1"
        '
        'FormPropertiesTableLayoutPanel
        '
        Me.FormPropertiesTableLayoutPanel.BackColor = System.Drawing.Color.Transparent
        Me.FormPropertiesTableLayoutPanel.ColumnCount = 2
        Me.FormPropertiesTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.FormPropertiesTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FormPropertiesTableLayoutPanel.Controls.Add(Me.SubjectTextBoxX, 1, 4)
        Me.FormPropertiesTableLayoutPanel.Controls.Add(Me.LabelX1, 0, 0)
        Me.FormPropertiesTableLayoutPanel.Controls.Add(Me.LabelX2, 0, 1)
        Me.FormPropertiesTableLayoutPanel.Controls.Add(Me.LabelX3, 0, 2)
        Me.FormPropertiesTableLayoutPanel.Controls.Add(Me.LabelX4, 0, 3)
        Me.FormPropertiesTableLayoutPanel.Controls.Add(Me.LabelX5, 0, 4)
        Me.FormPropertiesTableLayoutPanel.Controls.Add(Me.FormComboBoxEx, 1, 0)
        Me.FormPropertiesTableLayoutPanel.Controls.Add(Me.TaskTypeComboBoxEx, 1, 1)
        Me.FormPropertiesTableLayoutPanel.Controls.Add(Me.TaskListComboBoxEx, 1, 2)
        Me.FormPropertiesTableLayoutPanel.Controls.Add(Me.DueDateComboBoxEx, 1, 3)
        Me.FormPropertiesTableLayoutPanel.Controls.Add(Me.TaskRecepientsControl, 0, 5)
        Me.FormPropertiesTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FormPropertiesTableLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.FormPropertiesTableLayoutPanel.Name = "FormPropertiesTableLayoutPanel"
        Me.FormPropertiesTableLayoutPanel.RowCount = 6
        Me.FormPropertiesTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.FormPropertiesTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.FormPropertiesTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.FormPropertiesTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.FormPropertiesTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.FormPropertiesTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 180.0!))
        Me.FormPropertiesTableLayoutPanel.Size = New System.Drawing.Size(724, 423)
        Me.FormPropertiesTableLayoutPanel.TabIndex = 0
        '
        'SubjectTextBoxX
        '
        Me.SubjectTextBoxX.AutoSize = True
        Me.SubjectTextBoxX.BrowseButtonVisible = False
        Me.SubjectTextBoxX.CursorPosition = New System.Drawing.Point(0, 0)
        Me.SubjectTextBoxX.DnoLinkAllowed = False
        Me.SubjectTextBoxX.DnoLinkTaskAllowed = False
        Me.SubjectTextBoxX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SubjectTextBoxX.Location = New System.Drawing.Point(153, 123)
        Me.SubjectTextBoxX.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.SubjectTextBoxX.Multiline = False
        Me.SubjectTextBoxX.Name = "SubjectTextBoxX"
        Me.SubjectTextBoxX.RecordId = 0
        Me.SubjectTextBoxX.Size = New System.Drawing.Size(551, 24)
        Me.SubjectTextBoxX.TabIndex = 9
        Me.SubjectTextBoxX.TaggedText = ""
        Me.SubjectTextBoxX.WindowsCursorPosition = New System.Drawing.Point(0, 0)
        '
        'LabelX1
        '
        Me.LabelX1.BackColor = System.Drawing.Color.Transparent
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Location = New System.Drawing.Point(3, 3)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(75, 23)
        Me.LabelX1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.LabelX1.TabIndex = 0
        Me.LabelX1.Text = "Send form"
        '
        'LabelX2
        '
        Me.LabelX2.BackColor = System.Drawing.Color.Transparent
        Me.LabelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX2.Location = New System.Drawing.Point(3, 33)
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.Size = New System.Drawing.Size(75, 23)
        Me.LabelX2.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.LabelX2.TabIndex = 2
        Me.LabelX2.Text = "Task type"
        '
        'LabelX3
        '
        Me.LabelX3.BackColor = System.Drawing.Color.Transparent
        Me.LabelX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX3.Location = New System.Drawing.Point(3, 63)
        Me.LabelX3.Name = "LabelX3"
        Me.LabelX3.Size = New System.Drawing.Size(75, 23)
        Me.LabelX3.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.LabelX3.TabIndex = 4
        Me.LabelX3.Text = "Task list"
        '
        'LabelX4
        '
        Me.LabelX4.BackColor = System.Drawing.Color.Transparent
        Me.LabelX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX4.Location = New System.Drawing.Point(3, 93)
        Me.LabelX4.Name = "LabelX4"
        Me.LabelX4.Size = New System.Drawing.Size(75, 23)
        Me.LabelX4.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.LabelX4.TabIndex = 6
        Me.LabelX4.Text = "Due date"
        '
        'LabelX5
        '
        Me.LabelX5.BackColor = System.Drawing.Color.Transparent
        Me.LabelX5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX5.Location = New System.Drawing.Point(3, 123)
        Me.LabelX5.Name = "LabelX5"
        Me.LabelX5.Size = New System.Drawing.Size(75, 23)
        Me.LabelX5.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.LabelX5.TabIndex = 8
        Me.LabelX5.Text = "Task subject"
        '
        'FormComboBoxEx
        '
        Me.FormComboBoxEx.DisplayMember = "Text"
        Me.FormComboBoxEx.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.FormComboBoxEx.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FormComboBoxEx.FormattingEnabled = True
        Me.FormComboBoxEx.ItemHeight = 18
        Me.FormComboBoxEx.Location = New System.Drawing.Point(153, 3)
        Me.FormComboBoxEx.Name = "FormComboBoxEx"
        Me.FormComboBoxEx.Size = New System.Drawing.Size(284, 24)
        Me.FormComboBoxEx.TabIndex = 1
        '
        'TaskTypeComboBoxEx
        '
        Me.TaskTypeComboBoxEx.DisplayMember = "Text"
        Me.TaskTypeComboBoxEx.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.TaskTypeComboBoxEx.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TaskTypeComboBoxEx.FormattingEnabled = True
        Me.TaskTypeComboBoxEx.ItemHeight = 18
        Me.TaskTypeComboBoxEx.Location = New System.Drawing.Point(153, 33)
        Me.TaskTypeComboBoxEx.Name = "TaskTypeComboBoxEx"
        Me.TaskTypeComboBoxEx.Size = New System.Drawing.Size(284, 24)
        Me.TaskTypeComboBoxEx.TabIndex = 3
        '
        'TaskListComboBoxEx
        '
        Me.TaskListComboBoxEx.DisplayMember = "Text"
        Me.TaskListComboBoxEx.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.TaskListComboBoxEx.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TaskListComboBoxEx.FormattingEnabled = True
        Me.TaskListComboBoxEx.ItemHeight = 18
        Me.TaskListComboBoxEx.Location = New System.Drawing.Point(153, 63)
        Me.TaskListComboBoxEx.Name = "TaskListComboBoxEx"
        Me.TaskListComboBoxEx.Size = New System.Drawing.Size(284, 24)
        Me.TaskListComboBoxEx.TabIndex = 5
        '
        'DueDateComboBoxEx
        '
        Me.DueDateComboBoxEx.DisplayMember = "Text"
        Me.DueDateComboBoxEx.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.DueDateComboBoxEx.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DueDateComboBoxEx.FormattingEnabled = True
        Me.DueDateComboBoxEx.ItemHeight = 18
        Me.DueDateComboBoxEx.Location = New System.Drawing.Point(153, 93)
        Me.DueDateComboBoxEx.Name = "DueDateComboBoxEx"
        Me.DueDateComboBoxEx.Size = New System.Drawing.Size(284, 24)
        Me.DueDateComboBoxEx.TabIndex = 7
        '
        'TaskRecepientsControl
        '
        Me.TaskRecepientsControl.AddEditDialogHeader = Nothing
        Me.TaskRecepientsControl.BackColor = System.Drawing.Color.Transparent
        Me.FormPropertiesTableLayoutPanel.SetColumnSpan(Me.TaskRecepientsControl, 2)
        Me.TaskRecepientsControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TaskRecepientsControl.Location = New System.Drawing.Point(3, 153)
        Me.TaskRecepientsControl.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.TaskRecepientsControl.Name = "TaskRecepientsControl"
        Me.TaskRecepientsControl.PublisherColumnName = "@General_DocumentPublisherEditor"
        Me.TaskRecepientsControl.PublisherName = Nothing
        Me.TaskRecepientsControl.Size = New System.Drawing.Size(701, 267)
        Me.TaskRecepientsControl.TabIndex = 10
        '
        'FormPropertiesTabItem
        '
        Me.FormPropertiesTabItem.AttachedControl = Me.TabControlPanel1
        Me.FormPropertiesTabItem.Name = "FormPropertiesTabItem"
        Me.FormPropertiesTabItem.Text = "Form properties"
        '
        'TabControlPanel2
        '
        Me.TabControlPanel2.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.TabControlPanel2.Controls.Add(Me.EmailNotificationListEditor)
        Me.TabControlPanel2.DisabledBackColor = System.Drawing.Color.Empty
        Me.TabControlPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel2.Location = New System.Drawing.Point(0, 26)
        Me.TabControlPanel2.Name = "TabControlPanel2"
        Me.TabControlPanel2.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel2.Size = New System.Drawing.Size(726, 425)
        Me.TabControlPanel2.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(176, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.TabControlPanel2.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.TabControlPanel2.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel2.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(56, Byte), Integer), CType(CType(96, Byte), Integer), CType(CType(152, Byte), Integer))
        Me.TabControlPanel2.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Top) _
            Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel2.Style.GradientAngle = 90
        Me.TabControlPanel2.TabIndex = 2
        Me.TabControlPanel2.TabItem = Me.EmailNotificationTabItem
        '
        'EmailNotificationListEditor
        '
        Me.EmailNotificationListEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EmailNotificationListEditor.Location = New System.Drawing.Point(1, 1)
        Me.EmailNotificationListEditor.Name = "EmailNotificationListEditor"
        Me.EmailNotificationListEditor.Size = New System.Drawing.Size(724, 423)
        Me.EmailNotificationListEditor.TabIndex = 0
        '
        'EmailNotificationTabItem
        '
        Me.EmailNotificationTabItem.AttachedControl = Me.TabControlPanel2
        Me.EmailNotificationTabItem.Name = "EmailNotificationTabItem"
        Me.EmailNotificationTabItem.Text = "Email notification"
        '
        'SendForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(744, 701)
        Me.Controls.Add(Me.MainTabControl)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "SendForm"
        Me.Text = "SendFormActivityForm"
        Me.Controls.SetChildIndex(Me.MainTabControl, 0)
        CType(Me.MainTabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainTabControl.ResumeLayout(False)
        Me.TabControlPanel1.ResumeLayout(False)
        Me.PanelEx1.ResumeLayout(False)
        Me.FormPropertiesTableLayoutPanel.ResumeLayout(False)
        Me.FormPropertiesTableLayoutPanel.PerformLayout()
        Me.TabControlPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainTabControl As DevComponents.DotNetBar.TabControl
    Friend WithEvents TabControlPanel1 As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents FormPropertiesTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FormPropertiesTabItem As DevComponents.DotNetBar.TabItem
    Friend WithEvents TabControlPanel2 As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents EmailNotificationTabItem As DevComponents.DotNetBar.TabItem
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX3 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX4 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX5 As DevComponents.DotNetBar.LabelX
    Friend WithEvents FormComboBoxEx As Client.UI.Controls.ComboBox
    Friend WithEvents TaskTypeComboBoxEx As Client.UI.Controls.ComboBox
    Friend WithEvents TaskListComboBoxEx As Client.UI.Controls.ComboBox
    Friend WithEvents DueDateComboBoxEx As Client.UI.Controls.ComboBox
    Friend WithEvents TaskRecepientsControl As SharedControls.PublisherListEditor
    Friend WithEvents SubjectTextBoxX As SharedControls.UserInterface.TaggedTextEditor
    Friend WithEvents EmailNotificationListEditor As SharedControls.EmailNotificationListEditor
    Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
End Class
End Namespace
