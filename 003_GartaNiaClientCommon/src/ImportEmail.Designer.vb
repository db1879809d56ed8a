Partial Class ImportEMail
    Inherits GartaNia.Client.UserInterface.BaseClasses.SimpleFormBase

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImportEMail))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Page2TableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.Page2InfoPanel = New DevComponents.DotNetBar.PanelEx()
        Me.Page2InfoLabel = New DevComponents.DotNetBar.LabelX()
        Me.SaveMessageCheckBox = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.EmailGroupBox = New DevComponents.DotNetBar.PanelEx()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.EditEmailsBarBar = New DevComponents.DotNetBar.RibbonBar()
        Me.DocumentEditButton = New DevComponents.DotNetBar.ButtonItem()
        Me.DocumentEditAllButton = New DevComponents.DotNetBar.ButtonItem()
        Me.ComposePdfButton = New DevComponents.DotNetBar.ButtonItem()
        Me.DocumentTypeLabelX = New DevComponents.DotNetBar.LabelX()
        Me.EmailDataGrid = New GartaNia.Client.UI.Controls.DataGridViewX()
        Me.EmailTypeColumn = New System.Windows.Forms.DataGridViewImageColumn()
        Me.DisplayNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DocumentTypeComboBox = New GartaNia.Client.UI.Controls.ComboBox()
        Me.DocumentDirectionLabelX = New DevComponents.DotNetBar.LabelX()
        Me.DocumentDirectionComboBoxEx = New GartaNia.Client.UI.Controls.ComboBox()
        Me.LockCheckBox = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.ResizeImageCheckBox = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.AttachmentGroupBox = New DevComponents.DotNetBar.PanelEx()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.EditAttachmentsBar = New DevComponents.DotNetBar.RibbonBar()
        Me.ShowDocumentBarButton = New DevComponents.DotNetBar.ButtonItem()
        Me.AttachmentEditButton = New DevComponents.DotNetBar.ButtonItem()
        Me.AttachmentEditAllButton = New DevComponents.DotNetBar.ButtonItem()
        Me.AttachmentsDataGrid = New GartaNia.Client.Common.GridWithOneCheckBoxHeader()
        Me.AttachmentsTypeColumn = New System.Windows.Forms.DataGridViewImageColumn()
        Me.OutlookAttachmentColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DocumentNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AttachDocTypeIdColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Extension = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SaveAttachmentColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.SaveAttachmentActionColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.SaveAttachmentLocationColumn = New DevComponents.DotNetBar.Controls.DataGridViewButtonXColumn()
        Me.ImportAttachmentsCheckBox = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.OrganizationItemCreateToolStrip = New System.Windows.Forms.ToolStrip()
        Me.DocumentBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.AttachmentBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.EncryptionBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.ErrorLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.CrashOutlookLabel = New System.Windows.Forms.LinkLabel()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.DataGridViewCheckBoxColumn1 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.MainTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.MainWizard = New DevComponents.DotNetBar.Wizard()
        Me.WizardPage1 = New DevComponents.DotNetBar.WizardPage()
        Me.TreeControl = New GartaNia.Client.Common.ImportWizardTreeControl()
        Me.WizardPage2 = New DevComponents.DotNetBar.WizardPage()
        Me.Page2TableLayoutPanel.SuspendLayout()
        Me.Page2InfoPanel.SuspendLayout()
        Me.EmailGroupBox.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.EmailDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.AttachmentGroupBox.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.AttachmentsDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DocumentBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AttachmentBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EncryptionBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainTableLayoutPanel.SuspendLayout()
        Me.MainWizard.SuspendLayout()
        Me.WizardPage1.SuspendLayout()
        Me.WizardPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Page2TableLayoutPanel
        '
        Me.Page2TableLayoutPanel.ColumnCount = 2
        Me.Page2TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.Page2TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.Page2TableLayoutPanel.Controls.Add(Me.Page2InfoPanel, 0, 6)
        Me.Page2TableLayoutPanel.Controls.Add(Me.SaveMessageCheckBox, 0, 0)
        Me.Page2TableLayoutPanel.Controls.Add(Me.EmailGroupBox, 0, 1)
        Me.Page2TableLayoutPanel.Controls.Add(Me.ResizeImageCheckBox, 0, 5)
        Me.Page2TableLayoutPanel.Controls.Add(Me.AttachmentGroupBox, 0, 4)
        Me.Page2TableLayoutPanel.Controls.Add(Me.ImportAttachmentsCheckBox, 0, 3)
        Me.Page2TableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Page2TableLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.Page2TableLayoutPanel.Name = "Page2TableLayoutPanel"
        Me.Page2TableLayoutPanel.RowCount = 7
        Me.Page2TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.Page2TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 54.71698!))
        Me.Page2TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me.Page2TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.Page2TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 45.28302!))
        Me.Page2TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.Page2TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.Page2TableLayoutPanel.Size = New System.Drawing.Size(929, 534)
        Me.Page2TableLayoutPanel.TabIndex = 7
        '
        'Page2InfoPanel
        '
        Me.Page2InfoPanel.AutoSize = True
        Me.Page2InfoPanel.CanvasColor = System.Drawing.SystemColors.Control
        Me.Page2InfoPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.Page2TableLayoutPanel.SetColumnSpan(Me.Page2InfoPanel, 2)
        Me.Page2InfoPanel.Controls.Add(Me.Page2InfoLabel)
        Me.Page2InfoPanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.Page2InfoPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.Page2InfoPanel.Location = New System.Drawing.Point(393, 503)
        Me.Page2InfoPanel.Margin = New System.Windows.Forms.Padding(2, 2, 9, 2)
        Me.Page2InfoPanel.MinimumSize = New System.Drawing.Size(40, 16)
        Me.Page2InfoPanel.Name = "Page2InfoPanel"
        Me.Page2InfoPanel.Padding = New System.Windows.Forms.Padding(4)
        Me.Page2InfoPanel.Size = New System.Drawing.Size(527, 29)
        Me.Page2InfoPanel.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.Page2InfoPanel.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.Page2InfoPanel.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.Page2InfoPanel.Style.GradientAngle = 90
        Me.Page2InfoPanel.TabIndex = 19
        '
        'Page2InfoLabel
        '
        Me.Page2InfoLabel.AutoSize = True
        '
        '
        '
        Me.Page2InfoLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Page2InfoLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Page2InfoLabel.Image = CType(resources.GetObject("Page2InfoLabel.Image"), System.Drawing.Image)
        Me.Page2InfoLabel.Location = New System.Drawing.Point(4, 4)
        Me.Page2InfoLabel.Margin = New System.Windows.Forms.Padding(2)
        Me.Page2InfoLabel.Name = "Page2InfoLabel"
        Me.Page2InfoLabel.Size = New System.Drawing.Size(519, TooltipDuration)
        Me.Page2InfoLabel.TabIndex = 1
        Me.Page2InfoLabel.Text = "!Document will be saved to parent location. To change location for saving archive" &
    " click ""Back."""
        '
        'SaveMessageCheckBox
        '
        Me.SaveMessageCheckBox.AutoSize = True
        '
        '
        '
        Me.SaveMessageCheckBox.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SaveMessageCheckBox.Checked = True
        Me.SaveMessageCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SaveMessageCheckBox.CheckValue = "Y"
        Me.SaveMessageCheckBox.Location = New System.Drawing.Point(3, 3)
        Me.SaveMessageCheckBox.Name = "SaveMessageCheckBox"
        Me.SaveMessageCheckBox.Size = New System.Drawing.Size(97, 18)
        Me.SaveMessageCheckBox.TabIndex = 2
        Me.SaveMessageCheckBox.Text = "Save message"
        '
        'EmailGroupBox
        '
        Me.EmailGroupBox.CanvasColor = System.Drawing.Color.Transparent
        Me.EmailGroupBox.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.Page2TableLayoutPanel.SetColumnSpan(Me.EmailGroupBox, 2)
        Me.EmailGroupBox.Controls.Add(Me.TableLayoutPanel1)
        Me.EmailGroupBox.DisabledBackColor = System.Drawing.Color.Empty
        Me.EmailGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EmailGroupBox.Location = New System.Drawing.Point(3, 27)
        Me.EmailGroupBox.Name = "EmailGroupBox"
        Me.EmailGroupBox.Size = New System.Drawing.Size(923, 221)
        Me.EmailGroupBox.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.EmailGroupBox.Style.BackColor1.Alpha = CType(0, Byte)
        Me.EmailGroupBox.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.EmailGroupBox.Style.BackColor2.Alpha = CType(0, Byte)
        Me.EmailGroupBox.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.EmailGroupBox.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.EmailGroupBox.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.EmailGroupBox.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.EmailGroupBox.Style.GradientAngle = 90
        Me.EmailGroupBox.TabIndex = 7
        Me.EmailGroupBox.Text = "PanelEx1"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 5
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.EditEmailsBarBar, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.DocumentTypeLabelX, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.EmailDataGrid, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.DocumentTypeComboBox, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.DocumentDirectionLabelX, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.DocumentDirectionComboBoxEx, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.LockCheckBox, 4, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(923, 221)
        Me.TableLayoutPanel1.TabIndex = 23
        '
        'EditEmailsBarBar
        '
        Me.EditEmailsBarBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EditEmailsBarBar.AutoOverflowEnabled = True
        '
        '
        '
        Me.EditEmailsBarBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.EditEmailsBarBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TableLayoutPanel1.SetColumnSpan(Me.EditEmailsBarBar, 5)
        Me.EditEmailsBarBar.ContainerControlProcessDialogKey = True
        Me.EditEmailsBarBar.DragDropSupport = True
        Me.EditEmailsBarBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.DocumentEditButton, Me.DocumentEditAllButton, Me.ComposePdfButton})
        Me.EditEmailsBarBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.EditEmailsBarBar.Location = New System.Drawing.Point(3, 33)
        Me.EditEmailsBarBar.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.EditEmailsBarBar.Name = "EditEmailsBarBar"
        Me.EditEmailsBarBar.Size = New System.Drawing.Size(920, 30)
        Me.EditEmailsBarBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.EditEmailsBarBar.TabIndex = 0
        Me.EditEmailsBarBar.Text = "RibbonBar1"
        '
        '
        '
        Me.EditEmailsBarBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.EditEmailsBarBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EditEmailsBarBar.TitleVisible = False
        '
        'DocumentEditButton
        '
        Me.DocumentEditButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.DocumentEditButton.Image = My.Resources.Resources.Properties_16x16
        Me.DocumentEditButton.Name = "DocumentEditButton"
        Me.DocumentEditButton.Text = "!Properties"
        '
        'DocumentEditAllButton
        '
        Me.DocumentEditAllButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.DocumentEditAllButton.Image = My.Resources.Resources.Properties_16x16
        Me.DocumentEditAllButton.Name = "DocumentEditAllButton"
        Me.DocumentEditAllButton.Text = "!All properties"
        '
        'ComposePdfButton
        '
        Me.ComposePdfButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ComposePdfButton.Image = My.Resources.Resources.ComposedPdf_16x16
        Me.ComposePdfButton.Name = "ComposePdfButton"
        Me.ComposePdfButton.Text = "!Compose Pdf"
        '
        'DocumentTypeLabelX
        '
        Me.DocumentTypeLabelX.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DocumentTypeLabelX.AutoSize = True
        '
        '
        '
        Me.DocumentTypeLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DocumentTypeLabelX.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DocumentTypeLabelX.Location = New System.Drawing.Point(3, 6)
        Me.DocumentTypeLabelX.Name = "DocumentTypeLabelX"
        Me.DocumentTypeLabelX.Size = New System.Drawing.Size(84, 18)
        Me.DocumentTypeLabelX.TabIndex = 1
        Me.DocumentTypeLabelX.Text = "Document type"
        '
        'EmailDataGrid
        '
        Me.EmailDataGrid.AllowUserToAddRows = False
        Me.EmailDataGrid.AllowUserToDeleteRows = False
        Me.EmailDataGrid.AllowUserToResizeColumns = False
        Me.EmailDataGrid.AllowUserToResizeRows = False
        Me.EmailDataGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EmailDataGrid.BackgroundColor = System.Drawing.Color.White
        Me.EmailDataGrid.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.EmailDataGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable
        Me.EmailDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.EmailDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.EmailTypeColumn, Me.DisplayNameColumn})
        Me.TableLayoutPanel1.SetColumnSpan(Me.EmailDataGrid, 5)
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(129, Byte), Integer))
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(205, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer))
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.EmailDataGrid.DefaultCellStyle = DataGridViewCellStyle1
        Me.EmailDataGrid.EnableHeadersVisualStyles = False
        Me.EmailDataGrid.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.EmailDataGrid.HighlightSelectedColumnHeaders = False
        Me.EmailDataGrid.Location = New System.Drawing.Point(3, 69)
        Me.EmailDataGrid.MultiSelect = False
        Me.EmailDataGrid.Name = "EmailDataGrid"
        Me.EmailDataGrid.PaintEnhancedSelection = False
        Me.EmailDataGrid.RowHeadersVisible = False
        Me.EmailDataGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.EmailDataGrid.Size = New System.Drawing.Size(917, 149)
        Me.EmailDataGrid.StandardTab = True
        Me.EmailDataGrid.TabIndex = 2
        Me.EmailDataGrid.VirtualMode = True
        '
        'EmailTypeColumn
        '
        Me.EmailTypeColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.EmailTypeColumn.DataPropertyName = "EmailType"
        Me.EmailTypeColumn.HeaderText = ""
        Me.EmailTypeColumn.Name = "EmailTypeColumn"
        Me.EmailTypeColumn.Width = 30
        '
        'DisplayNameColumn
        '
        Me.DisplayNameColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DisplayNameColumn.DataPropertyName = "Title"
        Me.DisplayNameColumn.HeaderText = "Display Name"
        Me.DisplayNameColumn.Name = "DisplayNameColumn"
        '
        'DocumentTypeComboBox
        '
        Me.DocumentTypeComboBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DocumentTypeComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.DocumentTypeComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.DocumentTypeComboBox.DisplayMember = "Text"
        Me.DocumentTypeComboBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.DocumentTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DocumentTypeComboBox.FormattingEnabled = True
        Me.DocumentTypeComboBox.Images = Nothing
        Me.DocumentTypeComboBox.IsMirrorField = False
        Me.DocumentTypeComboBox.ItemHeight = 18
        Me.DocumentTypeComboBox.Location = New System.Drawing.Point(93, 3)
        Me.DocumentTypeComboBox.Name = "DocumentTypeComboBox"
        Me.DocumentTypeComboBox.ParentComboBox = Nothing
        Me.DocumentTypeComboBox.ParentTabControlPanel = Nothing
        Me.DocumentTypeComboBox.ReadOnly = False
        Me.DocumentTypeComboBox.RestoreItemsOnSelectedIndexChanged = False
        Me.DocumentTypeComboBox.SelectedValueString = ""
        Me.DocumentTypeComboBox.Size = New System.Drawing.Size(150, 24)
        Me.DocumentTypeComboBox.SupportSearch = False
        Me.DocumentTypeComboBox.TabIndex = 0
        Me.DocumentTypeComboBox.TextForReadOnlyControlWithoutItems = ""
        '
        'DocumentDirectionLabelX
        '
        Me.DocumentDirectionLabelX.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DocumentDirectionLabelX.AutoSize = True
        '
        '
        '
        Me.DocumentDirectionLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DocumentDirectionLabelX.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DocumentDirectionLabelX.Location = New System.Drawing.Point(266, 6)
        Me.DocumentDirectionLabelX.Margin = New System.Windows.Forms.Padding(TooltipDuration, 3, 3, 3)
        Me.DocumentDirectionLabelX.Name = "DocumentDirectionLabelX"
        Me.DocumentDirectionLabelX.Size = New System.Drawing.Size(88, 18)
        Me.DocumentDirectionLabelX.TabIndex = 21
        Me.DocumentDirectionLabelX.Text = "!Document type"
        '
        'DocumentDirectionComboBoxEx
        '
        Me.DocumentDirectionComboBoxEx.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DocumentDirectionComboBoxEx.DisplayMember = "Text"
        Me.DocumentDirectionComboBoxEx.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.DocumentDirectionComboBoxEx.FormattingEnabled = True
        Me.DocumentDirectionComboBoxEx.Images = Nothing
        Me.DocumentDirectionComboBoxEx.IsMirrorField = False
        Me.DocumentDirectionComboBoxEx.ItemHeight = 18
        Me.DocumentDirectionComboBoxEx.Location = New System.Drawing.Point(360, 3)
        Me.DocumentDirectionComboBoxEx.Name = "DocumentDirectionComboBoxEx"
        Me.DocumentDirectionComboBoxEx.ParentComboBox = Nothing
        Me.DocumentDirectionComboBoxEx.ParentTabControlPanel = Nothing
        Me.DocumentDirectionComboBoxEx.ReadOnly = False
        Me.DocumentDirectionComboBoxEx.RestoreItemsOnSelectedIndexChanged = False
        Me.DocumentDirectionComboBoxEx.SelectedValueString = ""
        Me.DocumentDirectionComboBoxEx.Size = New System.Drawing.Size(150, 24)
        Me.DocumentDirectionComboBoxEx.SupportSearch = False
        Me.DocumentDirectionComboBoxEx.TabIndex = TooltipDuration
        Me.DocumentDirectionComboBoxEx.TextForReadOnlyControlWithoutItems = ""
        '
        'LockCheckBox
        '
        Me.LockCheckBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LockCheckBox.AutoSize = True
        '
        '
        '
        Me.LockCheckBox.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LockCheckBox.Location = New System.Drawing.Point(533, 6)
        Me.LockCheckBox.Margin = New System.Windows.Forms.Padding(TooltipDuration, 3, 3, 3)
        Me.LockCheckBox.Name = "LockCheckBox"
        Me.LockCheckBox.Size = New System.Drawing.Size(107, 18)
        Me.LockCheckBox.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.LockCheckBox.TabIndex = 22
        Me.LockCheckBox.FocusCuesEnabled = False
        Me.LockCheckBox.Text = "!Lock document"
        '
        'ResizeImageCheckBox
        '
        Me.ResizeImageCheckBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ResizeImageCheckBox.AutoSize = True
        '
        '
        '
        Me.ResizeImageCheckBox.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ResizeImageCheckBox.Location = New System.Drawing.Point(3, 483)
        Me.ResizeImageCheckBox.Margin = New System.Windows.Forms.Padding(3, 5, 3, 0)
        Me.ResizeImageCheckBox.Name = "ResizeImageCheckBox"
        Me.ResizeImageCheckBox.Size = New System.Drawing.Size(92, 18)
        Me.ResizeImageCheckBox.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ResizeImageCheckBox.TabIndex = 5
        Me.ResizeImageCheckBox.Text = "Resize image"
        Me.ResizeImageCheckBox.Visible = False
        '
        'AttachmentGroupBox
        '
        Me.AttachmentGroupBox.CanvasColor = System.Drawing.Color.Transparent
        Me.AttachmentGroupBox.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.Page2TableLayoutPanel.SetColumnSpan(Me.AttachmentGroupBox, 2)
        Me.AttachmentGroupBox.Controls.Add(Me.TableLayoutPanel2)
        Me.AttachmentGroupBox.DisabledBackColor = System.Drawing.Color.Empty
        Me.AttachmentGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AttachmentGroupBox.Location = New System.Drawing.Point(3, 293)
        Me.AttachmentGroupBox.Name = "AttachmentGroupBox"
        Me.AttachmentGroupBox.Size = New System.Drawing.Size(923, 182)
        Me.AttachmentGroupBox.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.AttachmentGroupBox.Style.BackColor1.Alpha = CType(0, Byte)
        Me.AttachmentGroupBox.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.AttachmentGroupBox.Style.BackColor2.Alpha = CType(0, Byte)
        Me.AttachmentGroupBox.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.AttachmentGroupBox.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.AttachmentGroupBox.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.AttachmentGroupBox.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.AttachmentGroupBox.Style.GradientAngle = 90
        Me.AttachmentGroupBox.TabIndex = 8
        Me.AttachmentGroupBox.Text = "PanelEx2"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.EditAttachmentsBar, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.AttachmentsDataGrid, 0, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(923, 182)
        Me.TableLayoutPanel2.TabIndex = 19
        '
        'EditAttachmentsBar
        '
        Me.EditAttachmentsBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EditAttachmentsBar.AutoOverflowEnabled = True
        '
        '
        '
        Me.EditAttachmentsBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.EditAttachmentsBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EditAttachmentsBar.ContainerControlProcessDialogKey = True
        Me.EditAttachmentsBar.DragDropSupport = True
        Me.EditAttachmentsBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ShowDocumentBarButton, Me.AttachmentEditButton, Me.AttachmentEditAllButton})
        Me.EditAttachmentsBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.EditAttachmentsBar.Location = New System.Drawing.Point(3, 3)
        Me.EditAttachmentsBar.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.EditAttachmentsBar.Name = "EditAttachmentsBar"
        Me.EditAttachmentsBar.Size = New System.Drawing.Size(920, 30)
        Me.EditAttachmentsBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.EditAttachmentsBar.TabIndex = 0
        Me.EditAttachmentsBar.Text = "RibbonBar2"
        '
        '
        '
        Me.EditAttachmentsBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.EditAttachmentsBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EditAttachmentsBar.TitleVisible = False
        '
        'ShowDocumentBarButton
        '
        Me.ShowDocumentBarButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ShowDocumentBarButton.Image = My.Resources.Resources.Document_16x16
        Me.ShowDocumentBarButton.Name = "ShowDocumentBarButton"
        Me.ShowDocumentBarButton.Text = "!Show document"
        '
        'AttachmentEditButton
        '
        Me.AttachmentEditButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AttachmentEditButton.Image = My.Resources.Resources.Properties_16x16
        Me.AttachmentEditButton.Name = "AttachmentEditButton"
        Me.AttachmentEditButton.Text = "!Properties"
        '
        'AttachmentEditAllButton
        '
        Me.AttachmentEditAllButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AttachmentEditAllButton.Image = My.Resources.Resources.Properties_16x16
        Me.AttachmentEditAllButton.Name = "AttachmentEditAllButton"
        Me.AttachmentEditAllButton.Text = "!All properties"
        '
        'AttachmentsDataGrid
        '
        Me.AttachmentsDataGrid.AllowUserToAddRows = False
        Me.AttachmentsDataGrid.AllowUserToDeleteRows = False
        Me.AttachmentsDataGrid.AllowUserToResizeRows = False
        Me.AttachmentsDataGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AttachmentsDataGrid.BackgroundColor = System.Drawing.Color.White
        Me.AttachmentsDataGrid.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.AttachmentsDataGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable
        Me.AttachmentsDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.AttachmentsDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.AttachmentsTypeColumn, Me.OutlookAttachmentColumn, Me.DocumentNameColumn, Me.AttachDocTypeIdColumn, Me.Extension, Me.SaveAttachmentColumn, Me.SaveAttachmentActionColumn, Me.SaveAttachmentLocationColumn})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(129, Byte), Integer))
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(205, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer))
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.AttachmentsDataGrid.DefaultCellStyle = DataGridViewCellStyle2
        Me.AttachmentsDataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.AttachmentsDataGrid.EnableHeadersVisualStyles = False
        Me.AttachmentsDataGrid.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.AttachmentsDataGrid.HighlightSelectedColumnHeaders = False
        Me.AttachmentsDataGrid.Location = New System.Drawing.Point(3, 39)
        Me.AttachmentsDataGrid.MarkColumnIndex = 0
        Me.AttachmentsDataGrid.MultiSelect = False
        Me.AttachmentsDataGrid.Name = "AttachmentsDataGrid"
        Me.AttachmentsDataGrid.PaintEnhancedSelection = False
        Me.AttachmentsDataGrid.RowHeadersVisible = False
        Me.AttachmentsDataGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.AttachmentsDataGrid.Size = New System.Drawing.Size(917, 140)
        Me.AttachmentsDataGrid.TabIndex = 0
        '
        'AttachmentsTypeColumn
        '
        Me.AttachmentsTypeColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.AttachmentsTypeColumn.DataPropertyName = "DocumentTypeImage"
        Me.AttachmentsTypeColumn.HeaderText = ""
        Me.AttachmentsTypeColumn.Name = "AttachmentsTypeColumn"
        Me.AttachmentsTypeColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.AttachmentsTypeColumn.Width = 30
        '
        'OutlookAttachmentColumn
        '
        Me.OutlookAttachmentColumn.DataPropertyName = "OutlookAttachment"
        Me.OutlookAttachmentColumn.HeaderText = "Outlook Attachment"
        Me.OutlookAttachmentColumn.Name = "OutlookAttachmentColumn"
        Me.OutlookAttachmentColumn.Visible = False
        Me.OutlookAttachmentColumn.Width = 500
        '
        'DocumentNameColumn
        '
        Me.DocumentNameColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DocumentNameColumn.DataPropertyName = "Title"
        Me.DocumentNameColumn.HeaderText = "Document Name"
        Me.DocumentNameColumn.Name = "DocumentNameColumn"
        '
        'AttachDocTypeIdColumn
        '
        Me.AttachDocTypeIdColumn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.AttachDocTypeIdColumn.HeaderText = "!Document type"
        Me.AttachDocTypeIdColumn.Name = "AttachDocTypeIdColumn"
        Me.AttachDocTypeIdColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.AttachDocTypeIdColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.AttachDocTypeIdColumn.Width = 200
        '
        'Extension
        '
        Me.Extension.DataPropertyName = "Extension"
        Me.Extension.HeaderText = "Extension"
        Me.Extension.Name = "Extension"
        Me.Extension.ReadOnly = True
        Me.Extension.Width = 70
        '
        'SaveAttachmentColumn
        '
        Me.SaveAttachmentColumn.DataPropertyName = "IsNeedImport"
        Me.SaveAttachmentColumn.HeaderText = "!Save"
        Me.SaveAttachmentColumn.Name = "SaveAttachmentColumn"
        Me.SaveAttachmentColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SaveAttachmentColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.SaveAttachmentColumn.Width = 65
        '
        'SaveAttachmentActionColumn
        '
        Me.SaveAttachmentActionColumn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.SaveAttachmentActionColumn.HeaderText = "!Action"
        Me.SaveAttachmentActionColumn.Name = "SaveAttachmentActionColumn"
        Me.SaveAttachmentActionColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SaveAttachmentActionColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.SaveAttachmentActionColumn.Width = 200
        '
        'SaveAttachmentLocationColumn
        '
        Me.SaveAttachmentLocationColumn.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.SaveAttachmentLocationColumn.DataPropertyName = "LocationButtonText"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SaveAttachmentLocationColumn.DefaultCellStyle = DataGridViewCellStyle3
        Me.SaveAttachmentLocationColumn.HeaderText = "!Location"
        Me.SaveAttachmentLocationColumn.Name = "SaveAttachmentLocationColumn"
        Me.SaveAttachmentLocationColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SaveAttachmentLocationColumn.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SaveAttachmentLocationColumn.Text = "..."
        Me.SaveAttachmentLocationColumn.UseColumnTextForButtonValue = True
        Me.SaveAttachmentLocationColumn.Width = 60
        '
        'ImportAttachmentsCheckBox
        '
        Me.ImportAttachmentsCheckBox.AutoSize = True
        '
        '
        '
        Me.ImportAttachmentsCheckBox.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ImportAttachmentsCheckBox.Location = New System.Drawing.Point(3, 269)
        Me.ImportAttachmentsCheckBox.Name = "ImportAttachmentsCheckBox"
        Me.ImportAttachmentsCheckBox.Size = New System.Drawing.Size(256, 18)
        Me.ImportAttachmentsCheckBox.TabIndex = 4
        Me.ImportAttachmentsCheckBox.Text = "Import the e-mail attachments to GartaNia"
        '
        'OrganizationItemCreateToolStrip
        '
        Me.OrganizationItemCreateToolStrip.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.OrganizationItemCreateToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.OrganizationItemCreateToolStrip.Name = "OrganizationItemCreateToolStrip"
        Me.OrganizationItemCreateToolStrip.Size = New System.Drawing.Size(772, 25)
        Me.OrganizationItemCreateToolStrip.TabIndex = 1
        Me.OrganizationItemCreateToolStrip.Text = "Organization items creation ToolStrip"
        '
        'ErrorLinkLabel
        '
        Me.ErrorLinkLabel.AutoSize = True
        Me.ErrorLinkLabel.Location = New System.Drawing.Point(3, 0)
        Me.ErrorLinkLabel.Name = "ErrorLinkLabel"
        Me.ErrorLinkLabel.Size = New System.Drawing.Size(150, 15)
        Me.ErrorLinkLabel.TabIndex = 22
        Me.ErrorLinkLabel.TabStop = True
        Me.ErrorLinkLabel.Text = "Error while extracting email"
        Me.ErrorLinkLabel.Visible = False
        '
        'CrashOutlookLabel
        '
        Me.CrashOutlookLabel.AutoSize = True
        Me.CrashOutlookLabel.Location = New System.Drawing.Point(3, 595)
        Me.CrashOutlookLabel.Name = "CrashOutlookLabel"
        Me.CrashOutlookLabel.Size = New System.Drawing.Size(439, 15)
        Me.CrashOutlookLabel.TabIndex = 22
        Me.CrashOutlookLabel.TabStop = True
        Me.CrashOutlookLabel.Text = "Click here to crash Outlook add-in. Then try to close Outlook. (Development only)" &
    ""
        Me.CrashOutlookLabel.Visible = False
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        Me.ErrorProvider.Icon = CType(resources.GetObject("ErrorProvider.Icon"), System.Drawing.Icon)
        '
        'DataGridViewCheckBoxColumn1
        '
        Me.DataGridViewCheckBoxColumn1.DataPropertyName = "IsNeedImport"
        Me.DataGridViewCheckBoxColumn1.HeaderText = "Save Attachment"
        Me.DataGridViewCheckBoxColumn1.Name = "DataGridViewCheckBoxColumn1"
        Me.DataGridViewCheckBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewCheckBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewCheckBoxColumn1.Width = 150
        '
        'MainTableLayoutPanel
        '
        Me.MainTableLayoutPanel.BackColor = System.Drawing.Color.Transparent
        Me.MainTableLayoutPanel.ColumnCount = 1
        Me.MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainTableLayoutPanel.Controls.Add(Me.ErrorLinkLabel, 0, 0)
        Me.MainTableLayoutPanel.Controls.Add(Me.MainWizard, 0, 1)
        Me.MainTableLayoutPanel.Controls.Add(Me.CrashOutlookLabel, 0, 2)
        Me.MainTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainTableLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainTableLayoutPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.MainTableLayoutPanel.Name = "MainTableLayoutPanel"
        Me.MainTableLayoutPanel.RowCount = 3
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MainTableLayoutPanel.Size = New System.Drawing.Size(929, 610)
        Me.MainTableLayoutPanel.TabIndex = 24
        '
        'MainWizard
        '
        Me.MainWizard.BackButtonText = "!Back"
        Me.MainWizard.BackColor = System.Drawing.Color.Transparent
        Me.MainWizard.ButtonStyle = DevComponents.DotNetBar.eWizardStyle.Office2007
        Me.MainWizard.CancelButtonText = "Cancel"
        Me.MainWizard.Cursor = System.Windows.Forms.Cursors.Default
        Me.MainWizard.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainWizard.FinishButtonTabIndex = 3
        Me.MainWizard.FinishButtonText = "!Save"
        '
        '
        '
        Me.MainWizard.FooterStyle.BackColor = System.Drawing.Color.Transparent
        Me.MainWizard.FooterStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainWizard.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(129, Byte), Integer))
        Me.MainWizard.HeaderCaptionFont = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.MainWizard.HeaderDescriptionFont = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainWizard.HeaderDescriptionIndent = 62
        Me.MainWizard.HeaderDescriptionVisible = False
        Me.MainWizard.HeaderHeight = 0
        Me.MainWizard.HeaderImageAlignment = DevComponents.DotNetBar.eWizardTitleImageAlignment.Left
        '
        '
        '
        Me.MainWizard.HeaderStyle.BackColor = System.Drawing.Color.Transparent
        Me.MainWizard.HeaderStyle.BackColorGradientAngle = 90
        Me.MainWizard.HeaderStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.MainWizard.HeaderStyle.BorderBottomColor = System.Drawing.Color.FromArgb(CType(CType(121, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(182, Byte), Integer))
        Me.MainWizard.HeaderStyle.BorderBottomWidth = 1
        Me.MainWizard.HeaderStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainWizard.HeaderStyle.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.MainWizard.HeaderTitleIndent = 62
        Me.MainWizard.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.MainWizard.Location = New System.Drawing.Point(0, 15)
        Me.MainWizard.Margin = New System.Windows.Forms.Padding(0)
        Me.MainWizard.Name = "MainWizard"
        Me.MainWizard.NextButtonText = "!Next/!SaveDelete"
        Me.MainWizard.Size = New System.Drawing.Size(929, 580)
        Me.MainWizard.TabIndex = 23
        Me.MainWizard.WizardPages.AddRange(New DevComponents.DotNetBar.WizardPage() {Me.WizardPage1, Me.WizardPage2})
        '
        'WizardPage1
        '
        Me.WizardPage1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WizardPage1.BackButtonVisible = DevComponents.DotNetBar.eWizardButtonState.True
        Me.WizardPage1.BackColor = System.Drawing.Color.Transparent
        Me.WizardPage1.Controls.Add(Me.TreeControl)
        Me.WizardPage1.HelpButtonVisible = DevComponents.DotNetBar.eWizardButtonState.True
        Me.WizardPage1.InteriorPage = False
        Me.WizardPage1.Location = New System.Drawing.Point(0, 0)
        Me.WizardPage1.Name = "WizardPage1"
        Me.WizardPage1.Size = New System.Drawing.Size(929, 534)
        '
        '
        '
        Me.WizardPage1.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.WizardPage1.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.WizardPage1.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WizardPage1.TabIndex = 7
        Me.WizardPage1.Text = "WizardPage1"
        '
        'TreeControl
        '
        Me.TreeControl.AutoScroll = True
        Me.TreeControl.BackColor = System.Drawing.Color.Transparent
        Me.TreeControl.CanSelectMediaFolder = False
        Me.TreeControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeControl.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeControl.Location = New System.Drawing.Point(0, 0)
        Me.TreeControl.Margin = New System.Windows.Forms.Padding(4)
        Me.TreeControl.Name = "TreeControl"
        Me.TreeControl.ShowCheckBoxes = True
        Me.TreeControl.ShowSelectionsTreePanel = False
        Me.TreeControl.Size = New System.Drawing.Size(929, 534)
        Me.TreeControl.TabIndex = 1
        '
        'WizardPage2
        '
        Me.WizardPage2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WizardPage2.BackButtonVisible = DevComponents.DotNetBar.eWizardButtonState.False
        Me.WizardPage2.BackColor = System.Drawing.Color.Transparent
        Me.WizardPage2.Controls.Add(Me.Page2TableLayoutPanel)
        Me.WizardPage2.HelpButtonVisible = DevComponents.DotNetBar.eWizardButtonState.True
        Me.WizardPage2.InteriorPage = False
        Me.WizardPage2.Location = New System.Drawing.Point(0, 0)
        Me.WizardPage2.Name = "WizardPage2"
        Me.WizardPage2.NextButtonEnabled = DevComponents.DotNetBar.eWizardButtonState.False
        Me.WizardPage2.NextButtonVisible = DevComponents.DotNetBar.eWizardButtonState.False
        Me.WizardPage2.Size = New System.Drawing.Size(929, 534)
        '
        '
        '
        Me.WizardPage2.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.WizardPage2.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.WizardPage2.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WizardPage2.TabIndex = 8
        Me.WizardPage2.Text = "WizardPage2"
        '
        'ImportEMail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(929, 610)
        Me.Controls.Add(Me.MainTableLayoutPanel)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(739, 449)
        Me.Name = "ImportEMail"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Import e-mail message to Gartania"
        Me.Page2TableLayoutPanel.ResumeLayout(False)
        Me.Page2TableLayoutPanel.PerformLayout()
        Me.Page2InfoPanel.ResumeLayout(False)
        Me.Page2InfoPanel.PerformLayout()
        Me.EmailGroupBox.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.EmailDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.AttachmentGroupBox.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        CType(Me.AttachmentsDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DocumentBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AttachmentBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EncryptionBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainTableLayoutPanel.ResumeLayout(False)
        Me.MainTableLayoutPanel.PerformLayout()
        Me.MainWizard.ResumeLayout(False)
        Me.WizardPage1.ResumeLayout(False)
        Me.WizardPage2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
