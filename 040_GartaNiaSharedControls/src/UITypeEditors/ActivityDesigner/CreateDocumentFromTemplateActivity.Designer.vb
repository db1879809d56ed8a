Namespace UITypeEditors.ActivityDesigner
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateDocumentFromTemplate
    Inherits GartaNia.SharedControls.UITypeEditors.ActivityDesigner.AtomicActivityPropertiesBaseForm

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
        Me.DocumentTemplateLabel = New DevComponents.DotNetBar.LabelX()
        Me.DocumentLocationLabel = New DevComponents.DotNetBar.LabelX()
        Me.DocumentDescriptionTextBox = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.DocumentDescriptionLabel = New DevComponents.DotNetBar.LabelX()
        Me.DocumentStatusLabel = New DevComponents.DotNetBar.LabelX()
        Me.DocumentNameLabel = New DevComponents.DotNetBar.LabelX()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.DocumentTemplateTextBox = New GartaNia.Client.Controls.TextBoxTrim()
        Me.DocumentTemplateButton = New DevComponents.DotNetBar.ButtonX()
        Me.DocumentLocationSelectorPanel = New DevComponents.DotNetBar.PanelEx()
        Me.DocumentLocationSelector = New GartaNia.SharedControls.WorkflowItemLocationSelector()
        Me.PublisherSelector = New GartaNia.SharedControls.UserInterface.Controls.PublisherSelector()
        Me.DocumentStatusComboBox = New GartaNia.Client.UI.Controls.ComboBox()
        Me.DocumentFolderPathLabel = New DevComponents.DotNetBar.LabelX()
        Me.DocumentFolderPathTextBox = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.SendEmailLabel = New DevComponents.DotNetBar.LabelX()
        Me.SendDocumentCheckBox = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CreateDocumentAsLabel = New DevComponents.DotNetBar.LabelX()
        Me.SendNotificationCheckBox = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CreateDocumentAsComboBox = New GartaNia.Client.UI.Controls.ComboBox()
        Me.DocumentNameEditor = New GartaNia.SharedControls.UserInterface.TaggedTextEditor()
        Me.StartWorkflowLabel = New DevComponents.DotNetBar.LabelX()
        Me.DocumentWFCombo = New GartaNia.Client.UI.Controls.ComboBox()
        Me.TabControl1 = New DevComponents.DotNetBar.TabControl()
        Me.TabControlPanel1 = New DevComponents.DotNetBar.TabControlPanel()
        Me.GeneralTabItem = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel2 = New DevComponents.DotNetBar.TabControlPanel()
        Me.NotificationEmailEditor = New GartaNia.SharedControls.GartaNiaEmailEditor()
        Me.SendNotificationTabItem = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel3 = New DevComponents.DotNetBar.TabControlPanel()
        Me.DocumentEmailEditor = New GartaNia.SharedControls.GartaNiaEmailEditor()
        Me.SendDocumentTabItem = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.DocumentLocationSelectorPanel.SuspendLayout()
        CType(Me.TabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabControlPanel1.SuspendLayout()
        Me.TabControlPanel2.SuspendLayout()
        Me.TabControlPanel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'DocumentTemplateLabel
        '
        Me.DocumentTemplateLabel.AutoSize = True
        '
        '
        '
        Me.DocumentTemplateLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DocumentTemplateLabel.Location = New System.Drawing.Point(3, 29)
        Me.DocumentTemplateLabel.Name = "DocumentTemplateLabel"
        Me.DocumentTemplateLabel.Size = New System.Drawing.Size(108, 18)
        Me.DocumentTemplateLabel.TabIndex = 4
        Me.DocumentTemplateLabel.Text = "Document template"
        '
        'DocumentLocationLabel
        '
        Me.DocumentLocationLabel.AutoSize = True
        '
        '
        '
        Me.DocumentLocationLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DocumentLocationLabel.Location = New System.Drawing.Point(3, 55)
        Me.DocumentLocationLabel.Name = "DocumentLocationLabel"
        Me.DocumentLocationLabel.Size = New System.Drawing.Size(103, 18)
        Me.DocumentLocationLabel.TabIndex = 4
        Me.DocumentLocationLabel.Text = "Document location"
        '
        'DocumentDescriptionTextBox
        '
        '
        '
        '
        Me.DocumentDescriptionTextBox.Border.Class = "TextBoxBorder"
        Me.DocumentDescriptionTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DocumentDescriptionTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DocumentDescriptionTextBox.Location = New System.Drawing.Point(153, 166)
        Me.DocumentDescriptionTextBox.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.DocumentDescriptionTextBox.Name = "DocumentDescriptionTextBox"
        Me.DocumentDescriptionTextBox.Size = New System.Drawing.Size(551, 23)
        Me.DocumentDescriptionTextBox.TabIndex = 4
        '
        'DocumentDescriptionLabel
        '
        Me.DocumentDescriptionLabel.AutoSize = True
        '
        '
        '
        Me.DocumentDescriptionLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DocumentDescriptionLabel.Location = New System.Drawing.Point(3, 166)
        Me.DocumentDescriptionLabel.Name = "DocumentDescriptionLabel"
        Me.DocumentDescriptionLabel.Size = New System.Drawing.Size(120, 18)
        Me.DocumentDescriptionLabel.TabIndex = 4
        Me.DocumentDescriptionLabel.Text = "Document description"
        '
        'DocumentStatusLabel
        '
        Me.DocumentStatusLabel.AutoSize = True
        '
        '
        '
        Me.DocumentStatusLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DocumentStatusLabel.Location = New System.Drawing.Point(3, 195)
        Me.DocumentStatusLabel.Name = "DocumentStatusLabel"
        Me.DocumentStatusLabel.Size = New System.Drawing.Size(92, 18)
        Me.DocumentStatusLabel.TabIndex = 4
        Me.DocumentStatusLabel.Text = "Document status"
        '
        'DocumentNameLabel
        '
        Me.DocumentNameLabel.AutoSize = True
        '
        '
        '
        Me.DocumentNameLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DocumentNameLabel.Location = New System.Drawing.Point(3, 3)
        Me.DocumentNameLabel.Name = "DocumentNameLabel"
        Me.DocumentNameLabel.Size = New System.Drawing.Size(91, 18)
        Me.DocumentNameLabel.TabIndex = 4
        Me.DocumentNameLabel.Text = "Document name"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.DocumentNameLabel, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.DocumentTemplateLabel, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.DocumentLocationLabel, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel3, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.DocumentLocationSelectorPanel, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.PublisherSelector, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.DocumentStatusLabel, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.DocumentStatusComboBox, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.DocumentDescriptionLabel, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.DocumentDescriptionTextBox, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.DocumentFolderPathLabel, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.DocumentFolderPathTextBox, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.SendEmailLabel, 0, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.SendDocumentCheckBox, 1, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.CreateDocumentAsLabel, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.SendNotificationCheckBox, 1, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.CreateDocumentAsComboBox, 1, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.DocumentNameEditor, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.StartWorkflowLabel, 0, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.DocumentWFCombo, 1, 10)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(1, 1)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 11
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(724, 449)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 2
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel3.Controls.Add(Me.DocumentTemplateTextBox, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.DocumentTemplateButton, 1, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(150, 26)
        Me.TableLayoutPanel3.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(574, 26)
        Me.TableLayoutPanel3.TabIndex = 1
        '
        'DocumentTemplateTextBox
        '
        '
        '
        '
        Me.DocumentTemplateTextBox.Border.Class = "TextBoxBorder"
        Me.DocumentTemplateTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DocumentTemplateTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DocumentTemplateTextBox.ErrorProviderControl = Me.DocumentTemplateTextBox
        Me.DocumentTemplateTextBox.Location = New System.Drawing.Point(3, 3)
        Me.DocumentTemplateTextBox.Name = "DocumentTemplateTextBox"
        Me.DocumentTemplateTextBox.ProcessOnPressF12 = False
        Me.DocumentTemplateTextBox.ReadOnly = True
        Me.DocumentTemplateTextBox.Size = New System.Drawing.Size(523, 23)
        Me.DocumentTemplateTextBox.TabIndex = 0
        Me.DocumentTemplateTextBox.TrimTextAtLostFocus = True
        Me.DocumentTemplateTextBox.UserFriendlyName = Nothing
        '
        'DocumentTemplateButton
        '
        Me.DocumentTemplateButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.DocumentTemplateButton.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.DocumentTemplateButton.Location = New System.Drawing.Point(532, 3)
        Me.DocumentTemplateButton.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.DocumentTemplateButton.Name = "DocumentTemplateButton"
        Me.DocumentTemplateButton.Size = New System.Drawing.Size(22, 20)
        Me.DocumentTemplateButton.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.DocumentTemplateButton.TabIndex = 1
        Me.DocumentTemplateButton.Text = "..."
        '
        'DocumentLocationSelectorPanel
        '
        Me.DocumentLocationSelectorPanel.AutoSize = True
        Me.DocumentLocationSelectorPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.DocumentLocationSelectorPanel.CanvasColor = System.Drawing.SystemColors.Control
        Me.DocumentLocationSelectorPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.DocumentLocationSelectorPanel.Controls.Add(Me.DocumentLocationSelector)
        Me.DocumentLocationSelectorPanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.DocumentLocationSelectorPanel.Location = New System.Drawing.Point(153, 55)
        Me.DocumentLocationSelectorPanel.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.DocumentLocationSelectorPanel.Name = "DocumentLocationSelectorPanel"
        Me.DocumentLocationSelectorPanel.Size = New System.Drawing.Size(283, 76)
        Me.DocumentLocationSelectorPanel.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.DocumentLocationSelectorPanel.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.DocumentLocationSelectorPanel.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.DocumentLocationSelectorPanel.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.DocumentLocationSelectorPanel.Style.GradientAngle = 90
        Me.DocumentLocationSelectorPanel.TabIndex = 2
        '
        'DocumentLocationSelector
        '
        Me.DocumentLocationSelector.BackColor = System.Drawing.Color.Transparent
        Me.DocumentLocationSelector.Location = New System.Drawing.Point(1, 1)
        Me.DocumentLocationSelector.Name = "DocumentLocationSelector"
        Me.DocumentLocationSelector.Size = New System.Drawing.Size(279, 72)
        Me.DocumentLocationSelector.TabIndex = 0
        '
        'PublisherSelector
        '
        Me.PublisherSelector.AllowNoneItem = False
        Me.TableLayoutPanel1.SetColumnSpan(Me.PublisherSelector, 2)
        Me.PublisherSelector.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PublisherSelector.LabelText = "Get publisher as"
        Me.PublisherSelector.Location = New System.Drawing.Point(3, 225)
        Me.PublisherSelector.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.PublisherSelector.Name = "PublisherSelector"
        Me.PublisherSelector.Size = New System.Drawing.Size(701, 64)
        Me.PublisherSelector.TabIndex = 6
        Me.PublisherSelector.TypeOpenParentForm = GartaNia.Client.UserInterface.Designer.NewModelFormDesignBase.OpenFormMode.[Modal]
        Me.PublisherSelector.UserShouldHavePrimaryEmail = False
        '
        'DocumentStatusComboBox
        '
        Me.DocumentStatusComboBox.CanRaiseEventsOverride = False
        Me.DocumentStatusComboBox.DisplayMember = "Status"
        Me.DocumentStatusComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DocumentStatusComboBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.DocumentStatusComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DocumentStatusComboBox.FormattingEnabled = True
        Me.DocumentStatusComboBox.Images = Nothing
        Me.DocumentStatusComboBox.IsMirrorField = False
        Me.DocumentStatusComboBox.ItemHeight = 18
        Me.DocumentStatusComboBox.Location = New System.Drawing.Point(153, 195)
        Me.DocumentStatusComboBox.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.DocumentStatusComboBox.Name = "DocumentStatusComboBox"
        Me.DocumentStatusComboBox.ParentComboBox = Nothing
        Me.DocumentStatusComboBox.ParentTabControlPanel = Nothing
        Me.DocumentStatusComboBox.ReadOnly = False
        Me.DocumentStatusComboBox.RestoreItemsOnSelectedIndexChanged = False
        Me.DocumentStatusComboBox.SelectedValueString = ""
        Me.DocumentStatusComboBox.Size = New System.Drawing.Size(551, 24)
        Me.DocumentStatusComboBox.SupportSearch = False
        Me.DocumentStatusComboBox.TabIndex = 5
        Me.DocumentStatusComboBox.TextForReadOnlyControlWithoutItems = ""
        Me.DocumentStatusComboBox.ValueMember = "DocumentStatusId"
        '
        'DocumentFolderPathLabel
        '
        Me.DocumentFolderPathLabel.AutoSize = True
        '
        '
        '
        Me.DocumentFolderPathLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DocumentFolderPathLabel.Location = New System.Drawing.Point(3, 137)
        Me.DocumentFolderPathLabel.Name = "DocumentFolderPathLabel"
        Me.DocumentFolderPathLabel.Size = New System.Drawing.Size(120, 18)
        Me.DocumentFolderPathLabel.TabIndex = 4
        Me.DocumentFolderPathLabel.Text = "Document folder path"
        '
        'DocumentFolderPathTextBox
        '
        '
        '
        '
        Me.DocumentFolderPathTextBox.Border.Class = "TextBoxBorder"
        Me.DocumentFolderPathTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DocumentFolderPathTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DocumentFolderPathTextBox.Location = New System.Drawing.Point(153, 137)
        Me.DocumentFolderPathTextBox.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.DocumentFolderPathTextBox.Name = "DocumentFolderPathTextBox"
        Me.DocumentFolderPathTextBox.Size = New System.Drawing.Size(551, 23)
        Me.DocumentFolderPathTextBox.TabIndex = 3
        '
        'SendEmailLabel
        '
        Me.SendEmailLabel.AutoSize = True
        '
        '
        '
        Me.SendEmailLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SendEmailLabel.Location = New System.Drawing.Point(3, 325)
        Me.SendEmailLabel.Name = "SendEmailLabel"
        Me.SendEmailLabel.Size = New System.Drawing.Size(61, 18)
        Me.SendEmailLabel.TabIndex = 4
        Me.SendEmailLabel.Text = "Send Email"
        '
        'SendDocumentCheckBox
        '
        Me.SendDocumentCheckBox.AutoSize = True
        '
        '
        '
        Me.SendDocumentCheckBox.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SendDocumentCheckBox.Location = New System.Drawing.Point(150, 346)
        Me.SendDocumentCheckBox.Margin = New System.Windows.Forms.Padding(0)
        Me.SendDocumentCheckBox.Name = "SendDocumentCheckBox"
        Me.SendDocumentCheckBox.Size = New System.Drawing.Size(174, 18)
        Me.SendDocumentCheckBox.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SendDocumentCheckBox.TabIndex = 9
        Me.SendDocumentCheckBox.Text = "Document (invisible by JD)"
        Me.SendDocumentCheckBox.Visible = False
        '
        'CreateDocumentAsLabel
        '
        Me.CreateDocumentAsLabel.AutoSize = True
        '
        '
        '
        Me.CreateDocumentAsLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CreateDocumentAsLabel.Location = New System.Drawing.Point(3, 295)
        Me.CreateDocumentAsLabel.Name = "CreateDocumentAsLabel"
        Me.CreateDocumentAsLabel.Size = New System.Drawing.Size(108, 18)
        Me.CreateDocumentAsLabel.TabIndex = 4
        Me.CreateDocumentAsLabel.Text = "Create document as"
        '
        'SendNotificationCheckBox
        '
        Me.SendNotificationCheckBox.AutoSize = True
        '
        '
        '
        Me.SendNotificationCheckBox.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SendNotificationCheckBox.Location = New System.Drawing.Point(153, 325)
        Me.SendNotificationCheckBox.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.SendNotificationCheckBox.Name = "SendNotificationCheckBox"
        Me.SendNotificationCheckBox.Size = New System.Drawing.Size(85, 18)
        Me.SendNotificationCheckBox.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SendNotificationCheckBox.TabIndex = 8
        Me.SendNotificationCheckBox.Text = "Notification"
        '
        'CreateDocumentAsComboBox
        '
        Me.CreateDocumentAsComboBox.CanRaiseEventsOverride = False
        Me.CreateDocumentAsComboBox.DisplayMember = "Name"
        Me.CreateDocumentAsComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CreateDocumentAsComboBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.CreateDocumentAsComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CreateDocumentAsComboBox.FormattingEnabled = True
        Me.CreateDocumentAsComboBox.Images = Nothing
        Me.CreateDocumentAsComboBox.IsMirrorField = False
        Me.CreateDocumentAsComboBox.ItemHeight = 18
        Me.CreateDocumentAsComboBox.Location = New System.Drawing.Point(153, 295)
        Me.CreateDocumentAsComboBox.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.CreateDocumentAsComboBox.Name = "CreateDocumentAsComboBox"
        Me.CreateDocumentAsComboBox.ParentComboBox = Nothing
        Me.CreateDocumentAsComboBox.ParentTabControlPanel = Nothing
        Me.CreateDocumentAsComboBox.ReadOnly = False
        Me.CreateDocumentAsComboBox.RestoreItemsOnSelectedIndexChanged = False
        Me.CreateDocumentAsComboBox.SelectedValueString = ""
        Me.CreateDocumentAsComboBox.Size = New System.Drawing.Size(551, 24)
        Me.CreateDocumentAsComboBox.SupportSearch = False
        Me.CreateDocumentAsComboBox.TabIndex = 7
        Me.CreateDocumentAsComboBox.TextForReadOnlyControlWithoutItems = ""
        Me.CreateDocumentAsComboBox.ValueMember = "Value"
        '
        'DocumentNameEditor
        '
        Me.DocumentNameEditor.AutoSize = True
        Me.DocumentNameEditor.BrowseButtonVisible = False
        Me.DocumentNameEditor.CursorPosition = New System.Drawing.Point(0, 0)
        Me.DocumentNameEditor.DnoLinkAllowed = False
        Me.DocumentNameEditor.DnoLinkTaskAllowed = False
        Me.DocumentNameEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DocumentNameEditor.Location = New System.Drawing.Point(153, 3)
        Me.DocumentNameEditor.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.DocumentNameEditor.Multiline = False
        Me.DocumentNameEditor.Name = "DocumentNameEditor"
        Me.DocumentNameEditor.RecordId = 0
        Me.DocumentNameEditor.Size = New System.Drawing.Size(551, 20)
        Me.DocumentNameEditor.TabIndex = 0
        Me.DocumentNameEditor.TaggedText = ""
        Me.DocumentNameEditor.WindowsCursorPosition = New System.Drawing.Point(0, 0)
        '
        'StartWorkflowLabel
        '
        Me.StartWorkflowLabel.AutoSize = True
        '
        '
        '
        Me.StartWorkflowLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.StartWorkflowLabel.Location = New System.Drawing.Point(3, 369)
        Me.StartWorkflowLabel.Name = "StartWorkflowLabel"
        Me.StartWorkflowLabel.Size = New System.Drawing.Size(81, 18)
        Me.StartWorkflowLabel.TabIndex = 4
        Me.StartWorkflowLabel.Text = "Start Workflow"
        '
        'DocumentWFCombo
        '
        Me.DocumentWFCombo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DocumentWFCombo.CanRaiseEventsOverride = False
        Me.DocumentWFCombo.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.DocumentWFCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DocumentWFCombo.FormattingEnabled = True
        Me.DocumentWFCombo.Images = Nothing
        Me.DocumentWFCombo.IsMirrorField = False
        Me.DocumentWFCombo.ItemHeight = 18
        Me.DocumentWFCombo.Location = New System.Drawing.Point(153, 369)
        Me.DocumentWFCombo.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.DocumentWFCombo.Name = "DocumentWFCombo"
        Me.DocumentWFCombo.ParentComboBox = Nothing
        Me.DocumentWFCombo.ParentTabControlPanel = Nothing
        Me.DocumentWFCombo.ReadOnly = False
        Me.DocumentWFCombo.RestoreItemsOnSelectedIndexChanged = False
        Me.DocumentWFCombo.SelectedValueString = ""
        Me.DocumentWFCombo.Size = New System.Drawing.Size(551, 24)
        Me.DocumentWFCombo.SupportSearch = False
        Me.DocumentWFCombo.TabIndex = 10
        Me.DocumentWFCombo.TextForReadOnlyControlWithoutItems = ""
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
        Me.TabControl1.Controls.Add(Me.TabControlPanel3)
        Me.TabControl1.Location = New System.Drawing.Point(9, 73)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedTabFont = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.SelectedTabIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(726, 477)
        Me.TabControl1.TabIndex = 1
        Me.TabControl1.TabLayoutType = DevComponents.DotNetBar.eTabLayoutType.FixedWithNavigationBox
        Me.TabControl1.Tabs.Add(Me.GeneralTabItem)
        Me.TabControl1.Tabs.Add(Me.SendNotificationTabItem)
        Me.TabControl1.Tabs.Add(Me.SendDocumentTabItem)
        Me.TabControl1.Text = "TabControl1"
        '
        'TabControlPanel1
        '
        Me.TabControlPanel1.Controls.Add(Me.TableLayoutPanel1)
        Me.TabControlPanel1.DisabledBackColor = System.Drawing.Color.Empty
        Me.TabControlPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel1.Location = New System.Drawing.Point(0, 26)
        Me.TabControlPanel1.Name = "TabControlPanel1"
        Me.TabControlPanel1.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel1.Size = New System.Drawing.Size(726, 451)
        Me.TabControlPanel1.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(142, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.TabControlPanel1.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.TabControlPanel1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel1.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.TabControlPanel1.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
            Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel1.Style.GradientAngle = 90
        Me.TabControlPanel1.TabIndex = 1
        Me.TabControlPanel1.TabItem = Me.GeneralTabItem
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
        Me.TabControlPanel2.Location = New System.Drawing.Point(0, 26)
        Me.TabControlPanel2.Name = "TabControlPanel2"
        Me.TabControlPanel2.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel2.Size = New System.Drawing.Size(726, 451)
        Me.TabControlPanel2.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(142, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.TabControlPanel2.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.TabControlPanel2.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel2.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.TabControlPanel2.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
            Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel2.Style.GradientAngle = 90
        Me.TabControlPanel2.TabIndex = 2
        Me.TabControlPanel2.TabItem = Me.SendNotificationTabItem
        '
        'NotificationEmailEditor
        '
        Me.NotificationEmailEditor.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.NotificationEmailEditor.BackColor = System.Drawing.Color.Transparent
        Me.NotificationEmailEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NotificationEmailEditor.Location = New System.Drawing.Point(1, 1)
        Me.NotificationEmailEditor.Name = "NotificationEmailEditor"
        Me.NotificationEmailEditor.Size = New System.Drawing.Size(724, 449)
        Me.NotificationEmailEditor.TabIndex = 0
        '
        'SendNotificationTabItem
        '
        Me.SendNotificationTabItem.AttachedControl = Me.TabControlPanel2
        Me.SendNotificationTabItem.Name = "SendNotificationTabItem"
        Me.SendNotificationTabItem.Text = "Send notification"
        '
        'TabControlPanel3
        '
        Me.TabControlPanel3.Controls.Add(Me.DocumentEmailEditor)
        Me.TabControlPanel3.DisabledBackColor = System.Drawing.Color.Empty
        Me.TabControlPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel3.Location = New System.Drawing.Point(0, 26)
        Me.TabControlPanel3.Name = "TabControlPanel3"
        Me.TabControlPanel3.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel3.Size = New System.Drawing.Size(726, 451)
        Me.TabControlPanel3.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(142, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.TabControlPanel3.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.TabControlPanel3.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel3.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.TabControlPanel3.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
            Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel3.Style.GradientAngle = 90
        Me.TabControlPanel3.TabIndex = 3
        Me.TabControlPanel3.TabItem = Me.SendDocumentTabItem
        '
        'DocumentEmailEditor
        '
        Me.DocumentEmailEditor.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.DocumentEmailEditor.BackColor = System.Drawing.Color.Transparent
        Me.DocumentEmailEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DocumentEmailEditor.Location = New System.Drawing.Point(1, 1)
        Me.DocumentEmailEditor.Name = "DocumentEmailEditor"
        Me.DocumentEmailEditor.Size = New System.Drawing.Size(724, 449)
        Me.DocumentEmailEditor.TabIndex = 0
        '
        'SendDocumentTabItem
        '
        Me.SendDocumentTabItem.AttachedControl = Me.TabControlPanel3
        Me.SendDocumentTabItem.Name = "SendDocumentTabItem"
        Me.SendDocumentTabItem.Text = "Send document"
        Me.SendDocumentTabItem.Visible = False
        '
        'CreateDocumentFromTemplate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(743, 726)
        Me.Controls.Add(Me.TabControl1)
        Me.DoubleBuffered = True
        Me.Name = "CreateDocumentFromTemplate"
        Me.Controls.SetChildIndex(Me.TabControl1, 0)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.DocumentLocationSelectorPanel.ResumeLayout(False)
        CType(Me.TabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabControlPanel1.ResumeLayout(False)
        Me.TabControlPanel1.PerformLayout()
        Me.TabControlPanel2.ResumeLayout(False)
        Me.TabControlPanel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents DocumentTemplateLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents DocumentLocationLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents DocumentDescriptionTextBox As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents DocumentDescriptionLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents DocumentStatusLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents DocumentNameLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TabControl1 As DevComponents.DotNetBar.TabControl
    Friend WithEvents TabControlPanel1 As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents GeneralTabItem As DevComponents.DotNetBar.TabItem
    Friend WithEvents TabControlPanel3 As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents SendDocumentTabItem As DevComponents.DotNetBar.TabItem
    Friend WithEvents TabControlPanel2 As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents SendNotificationTabItem As DevComponents.DotNetBar.TabItem
    Friend WithEvents DocumentStatusComboBox As GartaNia.Client.UI.Controls.ComboBox
    Friend WithEvents DocumentTemplateButton As DevComponents.DotNetBar.ButtonX
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents DocumentTemplateTextBox As GartaNia.Client.Controls.TextBoxTrim
    Friend WithEvents PublisherSelector As GartaNia.SharedControls.UserInterface.Controls.PublisherSelector
    Friend WithEvents DocumentLocationSelector As GartaNia.SharedControls.WorkflowItemLocationSelector
    Friend WithEvents NotificationEmailEditor As GartaNia.SharedControls.GartaNiaEmailEditor
    Friend WithEvents DocumentEmailEditor As GartaNia.SharedControls.GartaNiaEmailEditor
    Friend WithEvents SendEmailLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents SendNotificationCheckBox As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents SendDocumentCheckBox As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents DocumentLocationSelectorPanel As DevComponents.DotNetBar.PanelEx
    Friend WithEvents DocumentFolderPathLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents DocumentFolderPathTextBox As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents CreateDocumentAsLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents CreateDocumentAsComboBox As GartaNia.Client.UI.Controls.ComboBox
    Friend WithEvents DocumentNameEditor As GartaNia.SharedControls.UserInterface.TaggedTextEditor
    Friend WithEvents StartWorkflowLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents DocumentWFCombo As GartaNia.Client.UI.Controls.ComboBox
End Class
End Namespace
