Namespace UserInterface.Forms
Partial Class MetaFormsExplorerForm
    Inherits GartaNia.Client.UserInterface.BaseClasses.GartaNiaOffice2007RibbonForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MetaFormsExplorerForm))
        Me.ExplorerTreeViewPathSelector = New DevComponents.DotNetBar.CrumbBar()
        Me.FormDesignerTree = New GartaNia.Client.UI.GartaniaTreeView.Forms(Me.ExplorerTreeViewPathSelector)
        Me.FieldDesignerTree = New GartaNia.Client.UI.GartaniaTreeView.Fields(Me.ExplorerTreeViewPathSelector)
        Me.SmallImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.MainRibbon = New DevComponents.DotNetBar.RibbonControl()
        Me.FormDesignRibbonPanel = New DevComponents.DotNetBar.RibbonPanel()
        Me.WorkflowFormRibbonBar = New DevComponents.DotNetBar.RibbonBar()
        Me.ExportButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.ImportButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.RulesDesignerRibbonBar = New DevComponents.DotNetBar.RibbonBar()
        Me.RulesDesignerButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.SkinManagerRibbonBar = New DevComponents.DotNetBar.RibbonBar()
        Me.SkinManagerButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.VersionsRibbonBar = New DevComponents.DotNetBar.RibbonBar()
        Me.ItemContainer12 = New DevComponents.DotNetBar.ItemContainer()
        Me.RemoveHistoryButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.RemoveOldDesignerVersionsButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.PreviewSelectedVersionButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer13 = New DevComponents.DotNetBar.ItemContainer()
        Me.RollbackToSelectedVersionButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.TemplatesRibbonBar = New DevComponents.DotNetBar.RibbonBar()
        Me.SetAsDefaultButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.FormDesignActionRibbonBar = New DevComponents.DotNetBar.RibbonBar()
        Me.PropertiesButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.CopyFormButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.CopyFormToWebButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.DeleteButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.RefreshButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.FormDesignCreateRibbonBar = New DevComponents.DotNetBar.RibbonBar()
        Me.NewFileDesignButton = New DevComponents.DotNetBar.ButtonItem()
        Me.NewDocumentDesignButton = New DevComponents.DotNetBar.ButtonItem()
        Me.NewTemplateDesignButton = New DevComponents.DotNetBar.ButtonItem()
        Me.NewTaskDesignButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.NewCompanyDesignButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.NewPersonDesignButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.NewFormDataDesignButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.NewUserDesignButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.NewLetterMailingDesignButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.NewDocumentCheckInDesignButton = New DevComponents.DotNetBar.ButtonItem()
        Me.FieldDesignRibbonPanel = New DevComponents.DotNetBar.RibbonPanel()
        Me.FieldDesignActionRibbonBar = New DevComponents.DotNetBar.RibbonBar()
        Me.FieldPropertyButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.FieldDeleteButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.FieldRefreshButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.AddStateArchiveFieldsButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.AddMailRoomFieldsButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.FieldDesignCreateRibbonBar = New DevComponents.DotNetBar.RibbonBar()
        Me.ItemContainer6 = New DevComponents.DotNetBar.ItemContainer()
        Me.CheckBoxDesignButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.ComboBoxDesignButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.DateDesignButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer7 = New DevComponents.DotNetBar.ItemContainer()
        Me.DoubleDesignButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.IntegerDesignButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.MultiLineTextBoxButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer8 = New DevComponents.DotNetBar.ItemContainer()
        Me.RadioButtonDesignButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.TextBoxDesignButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.UserPickerDesignButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer9 = New DevComponents.DotNetBar.ItemContainer()
        Me.PartPickerDesignButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.LinkDesignButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.SimpleGridDesignButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer10 = New DevComponents.DotNetBar.ItemContainer()
        Me.ContactSelectorDesignerButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemSelectorDesignerButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.FormulaButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer11 = New DevComponents.DotNetBar.ItemContainer()
        Me.GroupPickerDesignButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.AddExternalLookupButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.SuperGridButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.FormDesignRibbonTabItem = New DevComponents.DotNetBar.RibbonTabItem()
        Me.FieldDesignRibbonTabItem = New DevComponents.DotNetBar.RibbonTabItem()
        Me.ButtonItem1 = New DevComponents.DotNetBar.Office2007StartButton()
        Me.ItemContainer1 = New DevComponents.DotNetBar.ItemContainer()
        Me.ExitButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.MainNavigationPane = New GartaNia.Client.UserControls.BorderlessNavigationPane()
        Me.FormDesignerPanel = New DevComponents.DotNetBar.NavigationPanePanel()
        Me.FormDesignerButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.FieldDesignerPanel = New DevComponents.DotNetBar.NavigationPanePanel()
        Me.MainContextMenuBar = New DevComponents.DotNetBar.ContextMenuBar()
        Me.MainRibbonContextButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.MinimizeRibbonButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.FieldDesignerButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.ExpandableSplitter1 = New GartaNia.Client.UserControls.TransparentSplitter()
        Me.DocumentAreaTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.LevelListView = New System.Windows.Forms.ListView()
        Me.Version = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.VersionCounter = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Created = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.CreatedBy = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.IsNewDesign = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        CType(Me.FormDesignerTree, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FieldDesignerTree, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainRibbon.SuspendLayout()
        Me.FormDesignRibbonPanel.SuspendLayout()
        Me.FieldDesignRibbonPanel.SuspendLayout()
        Me.MainNavigationPane.SuspendLayout()
        Me.FieldDesignerPanel.SuspendLayout()
        CType(Me.MainContextMenuBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DocumentAreaTableLayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ExplorerTreeViewPathSelector
        '
        Me.ExplorerTreeViewPathSelector.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ExplorerTreeViewPathSelector.ContainerControlProcessDialogKey = True
        Me.ExplorerTreeViewPathSelector.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExplorerTreeViewPathSelector.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExplorerTreeViewPathSelector.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ExplorerTreeViewPathSelector.Location = New System.Drawing.Point(3, 3)
        Me.ExplorerTreeViewPathSelector.Name = "ExplorerTreeViewPathSelector"
        Me.ExplorerTreeViewPathSelector.PathSeparator = ";"
        Me.ExplorerTreeViewPathSelector.Size = New System.Drawing.Size(992, 19)
        Me.ExplorerTreeViewPathSelector.TabIndex = 1
        '
        'FormDesignerTree
        '
        Me.FormDesignerTree.BackColor = System.Drawing.SystemColors.Window
        Me.FormDesignerTree.BackgroundStyle.Class = "TreeBorderKey"
        Me.FormDesignerTree.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FormDesignerTree.CrumbBar = Me.ExplorerTreeViewPathSelector
        Me.FormDesignerTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FormDesignerTree.DragDropNodeCopyEnabled = False
        Me.FormDesignerTree.ExpandButtonType = DevComponents.AdvTree.eExpandButtonType.Triangle
        Me.FormDesignerTree.ExpandWidth = 12
        Me.FormDesignerTree.FormattingEnabled = True
        Me.FormDesignerTree.HideSelection = True
        Me.FormDesignerTree.Indent = 7
        Me.FormDesignerTree.IsStylesSupported = True
        Me.FormDesignerTree.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.FormDesignerTree.Location = New System.Drawing.Point(0, 0)
        Me.FormDesignerTree.Name = "FormDesignerTree"
        Me.FormDesignerTree.NodeIsFound = False
        Me.FormDesignerTree.NodeIsSearchResult = False
        Me.FormDesignerTree.PathSeparator = ";"
        Me.FormDesignerTree.SelectionBox = False
        Me.FormDesignerTree.SelectionBoxStyle = DevComponents.AdvTree.eSelectionStyle.HighlightCells
        Me.FormDesignerTree.Size = New System.Drawing.Size(0, 0)
        Me.FormDesignerTree.SupportOutlookScroll = True
        Me.FormDesignerTree.TabIndex = 0
        '
        'FieldDesignerTree
        '
        Me.FieldDesignerTree.BackColor = System.Drawing.SystemColors.Window
        Me.FieldDesignerTree.BackgroundStyle.Class = "TreeBorderKey"
        Me.FieldDesignerTree.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FieldDesignerTree.CrumbBar = Me.ExplorerTreeViewPathSelector
        Me.FieldDesignerTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FieldDesignerTree.DragDropNodeCopyEnabled = False
        Me.FieldDesignerTree.ExpandButtonType = DevComponents.AdvTree.eExpandButtonType.Triangle
        Me.FieldDesignerTree.ExpandWidth = 12
        Me.FieldDesignerTree.FormattingEnabled = True
        Me.FieldDesignerTree.HideSelection = True
        Me.FieldDesignerTree.Indent = 7
        Me.FieldDesignerTree.IsStylesSupported = True
        Me.FieldDesignerTree.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.FieldDesignerTree.Location = New System.Drawing.Point(0, 0)
        Me.FieldDesignerTree.Name = "FieldDesignerTree"
        Me.FieldDesignerTree.NodeIsFound = False
        Me.FieldDesignerTree.NodeIsSearchResult = False
        Me.FieldDesignerTree.PathSeparator = ";"
        Me.FieldDesignerTree.SelectionBox = False
        Me.FieldDesignerTree.SelectionBoxStyle = DevComponents.AdvTree.eSelectionStyle.HighlightCells
        Me.FieldDesignerTree.Size = New System.Drawing.Size(0, 0)
        Me.FieldDesignerTree.SupportOutlookScroll = False
        Me.FieldDesignerTree.TabIndex = 0
        '
        'SmallImageList
        '
        Me.SmallImageList.ImageStream = CType(resources.GetObject("SmallImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.SmallImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.SmallImageList.Images.SetKeyName(0, "FolderClosed_16x16.png")
        Me.SmallImageList.Images.SetKeyName(1, "")
        '
        'MainRibbon
        '
        Me.MainRibbon.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainRibbon.CanCustomize = False
        Me.MainRibbon.CaptionVisible = True
        Me.MainRibbon.Controls.Add(Me.FormDesignRibbonPanel)
        Me.MainRibbon.Controls.Add(Me.FieldDesignRibbonPanel)
        Me.MainRibbon.Dock = System.Windows.Forms.DockStyle.Top
        Me.MainRibbon.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainRibbon.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.FormDesignRibbonTabItem, Me.FieldDesignRibbonTabItem})
        Me.MainRibbon.KeyTipsFont = New System.Drawing.Font("Tahoma", 7.0!)
        Me.MainRibbon.Location = New System.Drawing.Point(5, 1)
        Me.MainRibbon.Name = "MainRibbon"
        Me.MainRibbon.Padding = New System.Windows.Forms.Padding(0, 0, 0, 2)
        Me.MainRibbon.QuickToolbarItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItem1})
        Me.MainRibbon.Size = New System.Drawing.Size(1270, 157)
        Me.MainRibbon.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.MainRibbon.SystemText.MaximizeRibbonText = "&Maximize the Ribbon"
        Me.MainRibbon.SystemText.MinimizeRibbonText = "Mi&nimize the Ribbon"
        Me.MainRibbon.SystemText.QatAddItemText = "&Add to Quick Access Toolbar"
        Me.MainRibbon.SystemText.QatCustomizeMenuLabel = "<b>Customize Quick Access Toolbar</b>"
        Me.MainRibbon.SystemText.QatCustomizeText = "&Customize Quick Access Toolbar..."
        Me.MainRibbon.SystemText.QatDialogAddButton = "&Add >>"
        Me.MainRibbon.SystemText.QatDialogCancelButton = "Cancel"
        Me.MainRibbon.SystemText.QatDialogCaption = "Customize Quick Access Toolbar"
        Me.MainRibbon.SystemText.QatDialogCategoriesLabel = "&Choose commands from:"
        Me.MainRibbon.SystemText.QatDialogOkButton = "OK"
        Me.MainRibbon.SystemText.QatDialogPlacementCheckbox = "&Place Quick Access Toolbar below the Ribbon"
        Me.MainRibbon.SystemText.QatDialogRemoveButton = "&Remove"
        Me.MainRibbon.SystemText.QatPlaceAboveRibbonText = "&Place Quick Access Toolbar above the Ribbon"
        Me.MainRibbon.SystemText.QatPlaceBelowRibbonText = "&Place Quick Access Toolbar below the Ribbon"
        Me.MainRibbon.SystemText.QatRemoveItemText = "&Remove from Quick Access Toolbar"
        Me.MainRibbon.TabGroupHeight = 14
        Me.MainRibbon.TabIndex = 3
        '
        'FormDesignRibbonPanel
        '
        Me.FormDesignRibbonPanel.AutoSize = True
        Me.FormDesignRibbonPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.FormDesignRibbonPanel.Controls.Add(Me.WorkflowFormRibbonBar)
        Me.FormDesignRibbonPanel.Controls.Add(Me.RulesDesignerRibbonBar)
        Me.FormDesignRibbonPanel.Controls.Add(Me.SkinManagerRibbonBar)
        Me.FormDesignRibbonPanel.Controls.Add(Me.VersionsRibbonBar)
        Me.FormDesignRibbonPanel.Controls.Add(Me.TemplatesRibbonBar)
        Me.FormDesignRibbonPanel.Controls.Add(Me.FormDesignActionRibbonBar)
        Me.FormDesignRibbonPanel.Controls.Add(Me.FormDesignCreateRibbonBar)
        Me.FormDesignRibbonPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FormDesignRibbonPanel.Location = New System.Drawing.Point(0, 56)
        Me.FormDesignRibbonPanel.Name = "FormDesignRibbonPanel"
        Me.FormDesignRibbonPanel.Padding = New System.Windows.Forms.Padding(0, 0, 0, 1)
        Me.FormDesignRibbonPanel.Size = New System.Drawing.Size(1270, 99)
        Me.FormDesignRibbonPanel.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FormDesignRibbonPanel.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FormDesignRibbonPanel.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FormDesignRibbonPanel.TabIndex = 1
        '
        'WorkflowFormRibbonBar
        '
        Me.WorkflowFormRibbonBar.AutoOverflowEnabled = True
        Me.WorkflowFormRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WorkflowFormRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WorkflowFormRibbonBar.ContainerControlProcessDialogKey = True
        Me.WorkflowFormRibbonBar.DragDropSupport = True
        Me.WorkflowFormRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ExportButtonItem, Me.ImportButtonItem})
        Me.WorkflowFormRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.WorkflowFormRibbonBar.Location = New System.Drawing.Point(1259, 0)
        Me.WorkflowFormRibbonBar.Name = "WorkflowFormRibbonBar"
        Me.WorkflowFormRibbonBar.Size = New System.Drawing.Size(96, 98)
        Me.WorkflowFormRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.WorkflowFormRibbonBar.TabIndex = 5
        Me.WorkflowFormRibbonBar.Text = "@License_Workflow"
        Me.WorkflowFormRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WorkflowFormRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WorkflowFormRibbonBar.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'ExportButtonItem
        '
        Me.ExportButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ExportButtonItem.Image = My.Resources.Resources.gears_32x32
        Me.ExportButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ExportButtonItem.Name = "ExportButtonItem"
        Me.ExportButtonItem.SubItemsExpandWidth = 14
        Me.ExportButtonItem.Text = "Export"
        '
        'ImportButtonItem
        '
        Me.ImportButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ImportButtonItem.Image = My.Resources.Resources.gears_32x32
        Me.ImportButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ImportButtonItem.Name = "ImportButtonItem"
        Me.ImportButtonItem.SubItemsExpandWidth = 14
        Me.ImportButtonItem.Text = "Import"
        '
        'RulesDesignerRibbonBar
        '
        Me.RulesDesignerRibbonBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RulesDesignerRibbonBar.AutoOverflowEnabled = True
        Me.RulesDesignerRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RulesDesignerRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RulesDesignerRibbonBar.ContainerControlProcessDialogKey = True
        Me.RulesDesignerRibbonBar.DragDropSupport = True
        Me.RulesDesignerRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.RulesDesignerButtonItem})
        Me.RulesDesignerRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.RulesDesignerRibbonBar.Location = New System.Drawing.Point(1193, 0)
        Me.RulesDesignerRibbonBar.Name = "RulesDesignerRibbonBar"
        Me.RulesDesignerRibbonBar.Size = New System.Drawing.Size(64, 98)
        Me.RulesDesignerRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.RulesDesignerRibbonBar.TabIndex = 2
        Me.RulesDesignerRibbonBar.Text = "!Rules Designer"
        Me.RulesDesignerRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RulesDesignerRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RulesDesignerRibbonBar.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'RulesDesignerButtonItem
        '
        Me.RulesDesignerButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.RulesDesignerButtonItem.Image = My.Resources.Resources.Photo_32x32
        Me.RulesDesignerButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.RulesDesignerButtonItem.Name = "RulesDesignerButtonItem"
        Me.RulesDesignerButtonItem.SubItemsExpandWidth = 14
        Me.RulesDesignerButtonItem.Text = "!Skin manager"
        Me.RulesDesignerButtonItem.Tooltip = "!Skin manager"
        '
        'SkinManagerRibbonBar
        '
        Me.SkinManagerRibbonBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SkinManagerRibbonBar.AutoOverflowEnabled = True
        Me.SkinManagerRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SkinManagerRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SkinManagerRibbonBar.ContainerControlProcessDialogKey = True
        Me.SkinManagerRibbonBar.DragDropSupport = True
        Me.SkinManagerRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SkinManagerButtonItem})
        Me.SkinManagerRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.SkinManagerRibbonBar.Location = New System.Drawing.Point(1127, 0)
        Me.SkinManagerRibbonBar.Name = "SkinManagerRibbonBar"
        Me.SkinManagerRibbonBar.Size = New System.Drawing.Size(64, 98)
        Me.SkinManagerRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.SkinManagerRibbonBar.TabIndex = 2
        Me.SkinManagerRibbonBar.Text = "!Skin Manager"
        Me.SkinManagerRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SkinManagerRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SkinManagerRibbonBar.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'SkinManagerButtonItem
        '
        Me.SkinManagerButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.SkinManagerButtonItem.Image = My.Resources.Resources.CustomSkins_32x32
        Me.SkinManagerButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.SkinManagerButtonItem.Name = "SkinManagerButtonItem"
        Me.SkinManagerButtonItem.SubItemsExpandWidth = 14
        Me.SkinManagerButtonItem.Text = "!Skin manager"
        Me.SkinManagerButtonItem.Tooltip = "!Skin manager"
        '
        'VersionsRibbonBar
        '
        Me.VersionsRibbonBar.AutoOverflowEnabled = True
        Me.VersionsRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.VersionsRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.VersionsRibbonBar.ContainerControlProcessDialogKey = True
        Me.VersionsRibbonBar.DragDropSupport = True
        Me.VersionsRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer12, Me.ItemContainer13})
        Me.VersionsRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.VersionsRibbonBar.Location = New System.Drawing.Point(752, 0)
        Me.VersionsRibbonBar.Name = "VersionsRibbonBar"
        Me.VersionsRibbonBar.Size = New System.Drawing.Size(373, 98)
        Me.VersionsRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.VersionsRibbonBar.TabIndex = 6
        Me.VersionsRibbonBar.Text = "!Versions"
        Me.VersionsRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.VersionsRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ItemContainer12
        '
        Me.ItemContainer12.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer12.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer12.Name = "ItemContainer12"
        Me.ItemContainer12.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.RemoveHistoryButtonItem, Me.RemoveOldDesignerVersionsButtonItem, Me.PreviewSelectedVersionButtonItem})
        Me.ItemContainer12.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer12.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'RemoveHistoryButtonItem
        '
        Me.RemoveHistoryButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.RemoveHistoryButtonItem.Image = My.Resources.Resources.HistoryDelete_16x16
        Me.RemoveHistoryButtonItem.Name = "RemoveHistoryButtonItem"
        Me.RemoveHistoryButtonItem.Text = "!Remove History"
        '
        'RemoveOldDesignerVersionsButtonItem
        '
        Me.RemoveOldDesignerVersionsButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.RemoveOldDesignerVersionsButtonItem.Image = My.Resources.Resources.hand_paper_16x16
        Me.RemoveOldDesignerVersionsButtonItem.Name = "RemoveOldDesignerVersionsButtonItem"
        Me.RemoveOldDesignerVersionsButtonItem.Text = "!Remove old designer versions"
        '
        'PreviewSelectedVersionButtonItem
        '
        Me.PreviewSelectedVersionButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.PreviewSelectedVersionButtonItem.Image = My.Resources.Resources.window_view_16x16
        Me.PreviewSelectedVersionButtonItem.Name = "PreviewSelectedVersionButtonItem"
        Me.PreviewSelectedVersionButtonItem.Text = "!Preview selected version"
        '
        'ItemContainer13
        '
        Me.ItemContainer13.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer13.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer13.Name = "ItemContainer13"
        Me.ItemContainer13.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.RollbackToSelectedVersionButtonItem})
        Me.ItemContainer13.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer13.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'RollbackToSelectedVersionButtonItem
        '
        Me.RollbackToSelectedVersionButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.RollbackToSelectedVersionButtonItem.Image = My.Resources.Resources.DocumentImport_16x16
        Me.RollbackToSelectedVersionButtonItem.Name = "RollbackToSelectedVersionButtonItem"
        Me.RollbackToSelectedVersionButtonItem.Text = "!Rollback to selected version"
        '
        'TemplatesRibbonBar
        '
        Me.TemplatesRibbonBar.AutoOverflowEnabled = True
        Me.TemplatesRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TemplatesRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TemplatesRibbonBar.ContainerControlProcessDialogKey = True
        Me.TemplatesRibbonBar.DragDropSupport = True
        Me.TemplatesRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SetAsDefaultButtonItem})
        Me.TemplatesRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.TemplatesRibbonBar.Location = New System.Drawing.Point(694, 0)
        Me.TemplatesRibbonBar.Name = "TemplatesRibbonBar"
        Me.TemplatesRibbonBar.Size = New System.Drawing.Size(56, 98)
        Me.TemplatesRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.TemplatesRibbonBar.TabIndex = 4
        Me.TemplatesRibbonBar.Text = "Templates"
        Me.TemplatesRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TemplatesRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TemplatesRibbonBar.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'SetAsDefaultButtonItem
        '
        Me.SetAsDefaultButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.SetAsDefaultButtonItem.Image = My.Resources.Resources.Template_32x32
        Me.SetAsDefaultButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.SetAsDefaultButtonItem.Name = "SetAsDefaultButtonItem"
        Me.SetAsDefaultButtonItem.SubItemsExpandWidth = 14
        Me.SetAsDefaultButtonItem.Text = "Set As Default"
        Me.SetAsDefaultButtonItem.Tooltip = "Set As Default"
        '
        'FormDesignActionRibbonBar
        '
        Me.FormDesignActionRibbonBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormDesignActionRibbonBar.AutoOverflowEnabled = True
        Me.FormDesignActionRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FormDesignActionRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FormDesignActionRibbonBar.ContainerControlProcessDialogKey = True
        Me.FormDesignActionRibbonBar.DragDropSupport = True
        Me.FormDesignActionRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.PropertiesButtonItem, Me.CopyFormButtonItem, Me.CopyFormToWebButtonItem, Me.DeleteButtonItem, Me.RefreshButtonItem})
        Me.FormDesignActionRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.FormDesignActionRibbonBar.Location = New System.Drawing.Point(379, 0)
        Me.FormDesignActionRibbonBar.Name = "FormDesignActionRibbonBar"
        Me.FormDesignActionRibbonBar.Size = New System.Drawing.Size(313, 98)
        Me.FormDesignActionRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.FormDesignActionRibbonBar.TabIndex = 1
        Me.FormDesignActionRibbonBar.Text = "Action"
        Me.FormDesignActionRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FormDesignActionRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FormDesignActionRibbonBar.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'PropertiesButtonItem
        '
        Me.PropertiesButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.PropertiesButtonItem.Image = My.Resources.Resources.Properties_32x32
        Me.PropertiesButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.PropertiesButtonItem.Name = "PropertiesButtonItem"
        Me.PropertiesButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlE)
        Me.PropertiesButtonItem.Text = "Properties"
        Me.PropertiesButtonItem.Tooltip = "Properties"
        '
        'CopyFormButtonItem
        '
        Me.CopyFormButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.CopyFormButtonItem.Image = My.Resources.Resources.Copy_32x32
        Me.CopyFormButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.CopyFormButtonItem.Name = "CopyFormButtonItem"
        Me.CopyFormButtonItem.RibbonWordWrap = False
        Me.CopyFormButtonItem.Text = "Copy Form"
        '
        'CopyFormToWebButtonItem
        '
        Me.CopyFormToWebButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.CopyFormToWebButtonItem.Image = My.Resources.Resources.Copy_To_Web_32x32
        Me.CopyFormToWebButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.CopyFormToWebButtonItem.Name = "CopyFormToWebButtonItem"
        Me.CopyFormToWebButtonItem.RibbonWordWrap = False
        Me.CopyFormToWebButtonItem.Text = "Copy To Web"
        '
        'DeleteButtonItem
        '
        Me.DeleteButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.DeleteButtonItem.Image = My.Resources.Resources.Delete_32x32
        Me.DeleteButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.DeleteButtonItem.Name = "DeleteButtonItem"
        Me.DeleteButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.Del)
        Me.DeleteButtonItem.Text = "Delete"
        Me.DeleteButtonItem.Tooltip = "Delete"
        '
        'RefreshButtonItem
        '
        Me.RefreshButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.RefreshButtonItem.Image = My.Resources.Resources.Refresh_32x32
        Me.RefreshButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.RefreshButtonItem.Name = "RefreshButtonItem"
        Me.RefreshButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F5)
        Me.RefreshButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlR)
        Me.RefreshButtonItem.Text = "Refresh"
        Me.RefreshButtonItem.Tooltip = "Refresh"
        '
        'FormDesignCreateRibbonBar
        '
        Me.FormDesignCreateRibbonBar.AutoOverflowEnabled = True
        Me.FormDesignCreateRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FormDesignCreateRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FormDesignCreateRibbonBar.ContainerControlProcessDialogKey = True
        Me.FormDesignCreateRibbonBar.DragDropSupport = True
        Me.FormDesignCreateRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.NewFileDesignButton, Me.NewDocumentDesignButton, Me.NewTemplateDesignButton, Me.NewTaskDesignButtonItem, Me.NewCompanyDesignButtonItem, Me.NewPersonDesignButtonItem, Me.NewFormDataDesignButtonItem, Me.NewUserDesignButtonItem, Me.NewLetterMailingDesignButtonItem, Me.NewDocumentCheckInDesignButton})
        Me.FormDesignCreateRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.FormDesignCreateRibbonBar.Location = New System.Drawing.Point(0, 0)
        Me.FormDesignCreateRibbonBar.Name = "FormDesignCreateRibbonBar"
        Me.FormDesignCreateRibbonBar.Size = New System.Drawing.Size(377, 98)
        Me.FormDesignCreateRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.FormDesignCreateRibbonBar.TabIndex = 0
        Me.FormDesignCreateRibbonBar.Text = "Create"
        Me.FormDesignCreateRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FormDesignCreateRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'NewFileDesignButton
        '
        Me.NewFileDesignButton.Image = My.Resources.Resources.FolderClosed_32x32
        Me.NewFileDesignButton.Name = "NewFileDesignButton"
        Me.NewFileDesignButton.Text = "New file design"
        '
        'NewDocumentDesignButton
        '
        Me.NewDocumentDesignButton.Image = My.Resources.Resources.Document_32x32
        Me.NewDocumentDesignButton.Name = "NewDocumentDesignButton"
        Me.NewDocumentDesignButton.Text = "New Document design"
        '
        'NewTemplateDesignButton
        '
        Me.NewTemplateDesignButton.Image = My.Resources.Resources.Template_32x32
        Me.NewTemplateDesignButton.Name = "NewTemplateDesignButton"
        Me.NewTemplateDesignButton.Text = "New Template design"
        '
        'NewTaskDesignButtonItem
        '
        Me.NewTaskDesignButtonItem.Image = My.Resources.Resources.TaskBoard_32x32
        Me.NewTaskDesignButtonItem.Name = "NewTaskDesignButtonItem"
        Me.NewTaskDesignButtonItem.Text = "New task design"
        '
        'NewCompanyDesignButtonItem
        '
        Me.NewCompanyDesignButtonItem.Image = My.Resources.Resources.company_32x32
        Me.NewCompanyDesignButtonItem.Name = "NewCompanyDesignButtonItem"
        Me.NewCompanyDesignButtonItem.SubItemsExpandWidth = 14
        '
        'NewPersonDesignButtonItem
        '
        Me.NewPersonDesignButtonItem.Image = My.Resources.Resources.User_32x32
        Me.NewPersonDesignButtonItem.Name = "NewPersonDesignButtonItem"
        Me.NewPersonDesignButtonItem.SubItemsExpandWidth = 14
        '
        'NewFormDataDesignButtonItem
        '
        Me.NewFormDataDesignButtonItem.Image = My.Resources.Resources.Form_32x32
        Me.NewFormDataDesignButtonItem.Name = "NewFormDataDesignButtonItem"
        Me.NewFormDataDesignButtonItem.SubItemsExpandWidth = 14
        Me.NewFormDataDesignButtonItem.Text = "ButtonItem2"
        '
        'NewUserDesignButtonItem
        '
        Me.NewUserDesignButtonItem.Image = My.Resources.Resources.user1_monitor_32x32
        Me.NewUserDesignButtonItem.Name = "NewUserDesignButtonItem"
        Me.NewUserDesignButtonItem.SubItemsExpandWidth = 14
        Me.NewUserDesignButtonItem.Text = "ButtonItem2"
        '
        'NewLetterMailingDesignButtonItem
        '
        Me.NewLetterMailingDesignButtonItem.Image = My.Resources.Resources.mail_32x32
        Me.NewLetterMailingDesignButtonItem.Name = "NewLetterMailingDesignButtonItem"
        Me.NewLetterMailingDesignButtonItem.SubItemsExpandWidth = 14
        '
        'NewDocumentCheckInDesignButton
        '
        Me.NewDocumentCheckInDesignButton.Image = My.Resources.Resources.DocumentFinishEditing_32x32
        Me.NewDocumentCheckInDesignButton.Name = "NewDocumentCheckInDesignButton"
        Me.NewDocumentCheckInDesignButton.Text = "New Document check-in design"
        '
        'FieldDesignRibbonPanel
        '
        Me.FieldDesignRibbonPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.FieldDesignRibbonPanel.Controls.Add(Me.FieldDesignActionRibbonBar)
        Me.FieldDesignRibbonPanel.Controls.Add(Me.FieldDesignCreateRibbonBar)
        Me.FieldDesignRibbonPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FieldDesignRibbonPanel.Location = New System.Drawing.Point(0, 56)
        Me.FieldDesignRibbonPanel.Name = "FieldDesignRibbonPanel"
        Me.FieldDesignRibbonPanel.Padding = New System.Windows.Forms.Padding(0, 0, 0, 1)
        Me.FieldDesignRibbonPanel.Size = New System.Drawing.Size(1270, 99)
        Me.FieldDesignRibbonPanel.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FieldDesignRibbonPanel.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FieldDesignRibbonPanel.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FieldDesignRibbonPanel.TabIndex = 2
        Me.FieldDesignRibbonPanel.Visible = False
        '
        'FieldDesignActionRibbonBar
        '
        Me.FieldDesignActionRibbonBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FieldDesignActionRibbonBar.AutoOverflowEnabled = True
        Me.FieldDesignActionRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FieldDesignActionRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FieldDesignActionRibbonBar.ContainerControlProcessDialogKey = True
        Me.FieldDesignActionRibbonBar.DragDropSupport = True
        Me.FieldDesignActionRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.FieldPropertyButtonItem, Me.FieldDeleteButtonItem, Me.FieldRefreshButtonItem, Me.AddStateArchiveFieldsButtonItem, Me.AddMailRoomFieldsButtonItem})
        Me.FieldDesignActionRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.FieldDesignActionRibbonBar.Location = New System.Drawing.Point(565, 0)
        Me.FieldDesignActionRibbonBar.Name = "FieldDesignActionRibbonBar"
        Me.FieldDesignActionRibbonBar.Size = New System.Drawing.Size(528, 98)
        Me.FieldDesignActionRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.FieldDesignActionRibbonBar.TabIndex = 3
        Me.FieldDesignActionRibbonBar.Text = "Action"
        Me.FieldDesignActionRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FieldDesignActionRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FieldDesignActionRibbonBar.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'FieldPropertyButtonItem
        '
        Me.FieldPropertyButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.FieldPropertyButtonItem.Image = My.Resources.Resources.Properties_32x32
        Me.FieldPropertyButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.FieldPropertyButtonItem.Name = "FieldPropertyButtonItem"
        Me.FieldPropertyButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlE)
        Me.FieldPropertyButtonItem.Text = "Properties"
        Me.FieldPropertyButtonItem.Tooltip = "Properties"
        '
        'FieldDeleteButtonItem
        '
        Me.FieldDeleteButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.FieldDeleteButtonItem.Image = My.Resources.Resources.Delete_32x32
        Me.FieldDeleteButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.FieldDeleteButtonItem.Name = "FieldDeleteButtonItem"
        Me.FieldDeleteButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.Del)
        Me.FieldDeleteButtonItem.Text = "Delete"
        Me.FieldDeleteButtonItem.Tooltip = "Delete"
        '
        'FieldRefreshButtonItem
        '
        Me.FieldRefreshButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.FieldRefreshButtonItem.Image = My.Resources.Resources.Refresh_32x32
        Me.FieldRefreshButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.FieldRefreshButtonItem.Name = "FieldRefreshButtonItem"
        Me.FieldRefreshButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F5)
        Me.FieldRefreshButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlR)
        Me.FieldRefreshButtonItem.Text = "Refresh"
        Me.FieldRefreshButtonItem.Tooltip = "Refresh"
        '
        'AddStateArchiveFieldsButtonItem
        '
        Me.AddStateArchiveFieldsButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AddStateArchiveFieldsButtonItem.Image = My.Resources.Resources.ada
        Me.AddStateArchiveFieldsButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.AddStateArchiveFieldsButtonItem.Name = "AddStateArchiveFieldsButtonItem"
        Me.AddStateArchiveFieldsButtonItem.RibbonWordWrap = False
        Me.AddStateArchiveFieldsButtonItem.Text = "Add State Archive Fields"
        Me.AddStateArchiveFieldsButtonItem.Tooltip = "Add State Archive Fields"
        '
        'AddMailRoomFieldsButtonItem
        '
        Me.AddMailRoomFieldsButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AddMailRoomFieldsButtonItem.Image = My.Resources.Resources.mail12_32x32
        Me.AddMailRoomFieldsButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.AddMailRoomFieldsButtonItem.Name = "AddMailRoomFieldsButtonItem"
        Me.AddMailRoomFieldsButtonItem.RibbonWordWrap = False
        Me.AddMailRoomFieldsButtonItem.Text = "!Add MailRoom fields"
        Me.AddMailRoomFieldsButtonItem.Tooltip = "!Add MailRoom fields"
        '
        'FieldDesignCreateRibbonBar
        '
        Me.FieldDesignCreateRibbonBar.AutoOverflowEnabled = True
        Me.FieldDesignCreateRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FieldDesignCreateRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FieldDesignCreateRibbonBar.ContainerControlProcessDialogKey = True
        Me.FieldDesignCreateRibbonBar.DragDropSupport = True
        Me.FieldDesignCreateRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer6, Me.ItemContainer7, Me.ItemContainer8, Me.ItemContainer9, Me.ItemContainer10, Me.ItemContainer11})
        Me.FieldDesignCreateRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.FieldDesignCreateRibbonBar.Location = New System.Drawing.Point(0, 0)
        Me.FieldDesignCreateRibbonBar.Name = "FieldDesignCreateRibbonBar"
        Me.FieldDesignCreateRibbonBar.Size = New System.Drawing.Size(563, 98)
        Me.FieldDesignCreateRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.FieldDesignCreateRibbonBar.TabIndex = 2
        Me.FieldDesignCreateRibbonBar.Text = "Create"
        Me.FieldDesignCreateRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FieldDesignCreateRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ItemContainer6
        '
        Me.ItemContainer6.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer6.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer6.Name = "ItemContainer6"
        Me.ItemContainer6.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.CheckBoxDesignButtonItem, Me.ComboBoxDesignButtonItem, Me.DateDesignButtonItem})
        Me.ItemContainer6.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer6.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'CheckBoxDesignButtonItem
        '
        Me.CheckBoxDesignButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.CheckBoxDesignButtonItem.Image = My.Resources.Resources.Checkbox_16x16
        Me.CheckBoxDesignButtonItem.Name = "CheckBoxDesignButtonItem"
        Me.CheckBoxDesignButtonItem.Text = "CheckBox"
        '
        'ComboBoxDesignButtonItem
        '
        Me.ComboBoxDesignButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ComboBoxDesignButtonItem.Image = My.Resources.Resources.ComboBox_16x16
        Me.ComboBoxDesignButtonItem.Name = "ComboBoxDesignButtonItem"
        Me.ComboBoxDesignButtonItem.Text = "ComboBox"
        '
        'DateDesignButtonItem
        '
        Me.DateDesignButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.DateDesignButtonItem.Image = My.Resources.Resources.Calendar_16x16
        Me.DateDesignButtonItem.Name = "DateDesignButtonItem"
        Me.DateDesignButtonItem.Text = "Date"
        '
        'ItemContainer7
        '
        Me.ItemContainer7.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer7.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer7.Name = "ItemContainer7"
        Me.ItemContainer7.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.DoubleDesignButtonItem, Me.IntegerDesignButtonItem, Me.MultiLineTextBoxButtonItem})
        Me.ItemContainer7.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer7.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'DoubleDesignButtonItem
        '
        Me.DoubleDesignButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.DoubleDesignButtonItem.Image = My.Resources.Resources.Double_16x16
        Me.DoubleDesignButtonItem.Name = "DoubleDesignButtonItem"
        Me.DoubleDesignButtonItem.Text = "Double"
        '
        'IntegerDesignButtonItem
        '
        Me.IntegerDesignButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.IntegerDesignButtonItem.Image = My.Resources.Resources.Integer_16x16
        Me.IntegerDesignButtonItem.Name = "IntegerDesignButtonItem"
        Me.IntegerDesignButtonItem.Text = "Integer"
        '
        'MultiLineTextBoxButtonItem
        '
        Me.MultiLineTextBoxButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.MultiLineTextBoxButtonItem.Image = My.Resources.Resources.Textbox_MultiLine_16x16
        Me.MultiLineTextBoxButtonItem.Name = "MultiLineTextBoxButtonItem"
        Me.MultiLineTextBoxButtonItem.Text = "Multiline TextBox"
        '
        'ItemContainer8
        '
        Me.ItemContainer8.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer8.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer8.Name = "ItemContainer8"
        Me.ItemContainer8.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.RadioButtonDesignButtonItem, Me.TextBoxDesignButtonItem, Me.UserPickerDesignButtonItem})
        Me.ItemContainer8.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer8.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'RadioButtonDesignButtonItem
        '
        Me.RadioButtonDesignButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.RadioButtonDesignButtonItem.Image = My.Resources.Resources.RadioButton_16x16
        Me.RadioButtonDesignButtonItem.Name = "RadioButtonDesignButtonItem"
        Me.RadioButtonDesignButtonItem.Text = "Radio Button"
        '
        'TextBoxDesignButtonItem
        '
        Me.TextBoxDesignButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.TextBoxDesignButtonItem.Image = My.Resources.Resources.TextBox_16x16
        Me.TextBoxDesignButtonItem.Name = "TextBoxDesignButtonItem"
        Me.TextBoxDesignButtonItem.Text = "TextBox"
        '
        'UserPickerDesignButtonItem
        '
        Me.UserPickerDesignButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.UserPickerDesignButtonItem.Image = My.Resources.Resources.user1_monitor_16x16
        Me.UserPickerDesignButtonItem.Name = "UserPickerDesignButtonItem"
        Me.UserPickerDesignButtonItem.Text = "up"
        '
        'ItemContainer9
        '
        Me.ItemContainer9.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer9.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer9.Name = "ItemContainer9"
        Me.ItemContainer9.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.PartPickerDesignButtonItem, Me.LinkDesignButtonItem, Me.SimpleGridDesignButtonItem})
        Me.ItemContainer9.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer9.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'PartPickerDesignButtonItem
        '
        Me.PartPickerDesignButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.PartPickerDesignButtonItem.Image = My.Resources.Resources.users3_16x16
        Me.PartPickerDesignButtonItem.Name = "PartPickerDesignButtonItem"
        Me.PartPickerDesignButtonItem.Text = "pp"
        '
        'LinkDesignButtonItem
        '
        Me.LinkDesignButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.LinkDesignButtonItem.Image = My.Resources.Resources.Link_16x16
        Me.LinkDesignButtonItem.Name = "LinkDesignButtonItem"
        Me.LinkDesignButtonItem.Text = "Link"
        '
        'SimpleGridDesignButtonItem
        '
        Me.SimpleGridDesignButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.SimpleGridDesignButtonItem.Image = My.Resources.Resources.Table_16x16
        Me.SimpleGridDesignButtonItem.Name = "SimpleGridDesignButtonItem"
        Me.SimpleGridDesignButtonItem.Text = "grid"
        '
        'ItemContainer10
        '
        Me.ItemContainer10.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer10.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer10.Name = "ItemContainer10"
        Me.ItemContainer10.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ContactSelectorDesignerButtonItem, Me.ItemSelectorDesignerButtonItem, Me.FormulaButtonItem})
        Me.ItemContainer10.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer10.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ContactSelectorDesignerButtonItem
        '
        Me.ContactSelectorDesignerButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ContactSelectorDesignerButtonItem.Image = My.Resources.Resources.userGroupLocal_16x16
        Me.ContactSelectorDesignerButtonItem.Name = "ContactSelectorDesignerButtonItem"
        Me.ContactSelectorDesignerButtonItem.SubItemsExpandWidth = 14
        Me.ContactSelectorDesignerButtonItem.Text = "cs"
        '
        'ItemSelectorDesignerButtonItem
        '
        Me.ItemSelectorDesignerButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ItemSelectorDesignerButtonItem.Image = My.Resources.Resources.ItemSelector_16x16
        Me.ItemSelectorDesignerButtonItem.Name = "ItemSelectorDesignerButtonItem"
        Me.ItemSelectorDesignerButtonItem.SubItemsExpandWidth = 14
        Me.ItemSelectorDesignerButtonItem.Text = "Item Selector"
        '
        'FormulaButtonItem
        '
        Me.FormulaButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.FormulaButtonItem.Image = My.Resources.Resources.calculator_16x16
        Me.FormulaButtonItem.Name = "FormulaButtonItem"
        Me.FormulaButtonItem.SubItemsExpandWidth = 14
        Me.FormulaButtonItem.Text = "Formula"
        '
        'ItemContainer11
        '
        Me.ItemContainer11.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer11.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer11.Name = "ItemContainer11"
        Me.ItemContainer11.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.GroupPickerDesignButtonItem, Me.AddExternalLookupButtonItem, Me.SuperGridButtonItem})
        Me.ItemContainer11.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer11.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'GroupPickerDesignButtonItem
        '
        Me.GroupPickerDesignButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.GroupPickerDesignButtonItem.Image = My.Resources.Resources.Group_16x16
        Me.GroupPickerDesignButtonItem.Name = "GroupPickerDesignButtonItem"
        Me.GroupPickerDesignButtonItem.Text = "GroupPicker"
        '
        'AddExternalLookupButtonItem
        '
        Me.AddExternalLookupButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AddExternalLookupButtonItem.Image = My.Resources.Resources.ExternalTable_16x16
        Me.AddExternalLookupButtonItem.Name = "AddExternalLookupButtonItem"
        Me.AddExternalLookupButtonItem.SubItemsExpandWidth = 14
        Me.AddExternalLookupButtonItem.Text = "!External lookup"
        '
        'SuperGridButtonItem
        '
        Me.SuperGridButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.SuperGridButtonItem.Image = My.Resources.Resources.table_sql_16x16
        Me.SuperGridButtonItem.Name = "SuperGridButtonItem"
        Me.SuperGridButtonItem.SubItemsExpandWidth = 14
        Me.SuperGridButtonItem.Text = "!Super grid"
        '
        'FormDesignRibbonTabItem
        '
        Me.FormDesignRibbonTabItem.Checked = True
        Me.FormDesignRibbonTabItem.Name = "FormDesignRibbonTabItem"
        Me.FormDesignRibbonTabItem.Panel = Me.FormDesignRibbonPanel
        Me.FormDesignRibbonTabItem.Text = "Form design"
        '
        'FieldDesignRibbonTabItem
        '
        Me.FieldDesignRibbonTabItem.Name = "FieldDesignRibbonTabItem"
        Me.FieldDesignRibbonTabItem.Panel = Me.FieldDesignRibbonPanel
        Me.FieldDesignRibbonTabItem.Text = "Field design"
        '
        'ButtonItem1
        '
        Me.ButtonItem1.AutoExpandOnClick = True
        Me.ButtonItem1.CanCustomize = False
        Me.ButtonItem1.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Image
        Me.ButtonItem1.Image = My.Resources.Resources.DotNetBar_24x24
        Me.ButtonItem1.ImagePaddingHorizontal = 2
        Me.ButtonItem1.ImagePaddingVertical = 2
        Me.ButtonItem1.Name = "ButtonItem1"
        Me.ButtonItem1.ShowSubItems = False
        Me.ButtonItem1.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer1})
        Me.ButtonItem1.Text = "GartaNia"
        '
        'ItemContainer1
        '
        Me.ItemContainer1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer1.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Left
        Me.ItemContainer1.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer1.Name = "ItemContainer1"
        Me.ItemContainer1.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ExitButtonItem})
        Me.ItemContainer1.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer1.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ExitButtonItem
        '
        Me.ExitButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ExitButtonItem.Image = My.Resources.Resources.exit_16x16
        Me.ExitButtonItem.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.ExitButtonItem.Name = "ExitButtonItem"
        Me.ExitButtonItem.SubItemsExpandWidth = 24
        Me.ExitButtonItem.Text = "E&xit"
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(620, 28)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 5
        Me.CloseButton.Text = "Close"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'MainNavigationPane
        '
        Me.MainNavigationPane.CanCollapse = True
        Me.MainNavigationPane.Controls.Add(Me.FormDesignerPanel)
        Me.MainNavigationPane.Controls.Add(Me.FieldDesignerPanel)
        Me.MainNavigationPane.Dock = System.Windows.Forms.DockStyle.Left
        Me.MainNavigationPane.ItemPaddingBottom = 2
        Me.MainNavigationPane.ItemPaddingTop = 2
        Me.MainNavigationPane.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.FormDesignerButtonItem, Me.FieldDesignerButtonItem})
        Me.MainNavigationPane.Location = New System.Drawing.Point(5, 158)
        Me.MainNavigationPane.Name = "MainNavigationPane"
        Me.MainNavigationPane.NavigationBarHeight = 102
        Me.MainNavigationPane.Padding = New System.Windows.Forms.Padding(1)
        Me.MainNavigationPane.Size = New System.Drawing.Size(269, 580)
        Me.MainNavigationPane.Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeMobile2014
        Me.MainNavigationPane.TabIndex = 8
        Me.MainNavigationPane.TitlePanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.MainNavigationPane.TitlePanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.MainNavigationPane.TitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.MainNavigationPane.TitlePanel.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainNavigationPane.TitlePanel.Location = New System.Drawing.Point(1, 1)
        Me.MainNavigationPane.TitlePanel.Name = "panelEx1"
        Me.MainNavigationPane.TitlePanel.Size = New System.Drawing.Size(267, 24)
        Me.MainNavigationPane.TitlePanel.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.MainNavigationPane.TitlePanel.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.MainNavigationPane.TitlePanel.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.MainNavigationPane.TitlePanel.Style.BorderColor.Color = System.Drawing.Color.Transparent
        Me.MainNavigationPane.TitlePanel.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.MainNavigationPane.TitlePanel.Style.GradientAngle = 90
        Me.MainNavigationPane.TitlePanel.Style.MarginLeft = 4
        Me.MainNavigationPane.TitlePanel.TabIndex = 0
        Me.MainNavigationPane.TitlePanel.Text = "Form designer"
        '
        'FormDesignerPanel
        '
        Me.FormDesignerPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.FormDesignerPanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.FormDesignerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FormDesignerPanel.Location = New System.Drawing.Point(1, 25)
        Me.FormDesignerPanel.Name = "FormDesignerPanel"
        Me.FormDesignerPanel.Padding = New System.Windows.Forms.Padding(1, 1, 1, 0)
        Me.FormDesignerPanel.ParentItem = Me.FormDesignerButtonItem
        Me.FormDesignerPanel.Size = New System.Drawing.Size(267, 452)
        Me.FormDesignerPanel.TabIndex = 4
        '
        'FormDesignerButtonItem
        '
        Me.FormDesignerButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.FormDesignerButtonItem.Checked = True
        Me.FormDesignerButtonItem.Image = My.Resources.Resources.Form_24x24
        Me.FormDesignerButtonItem.Name = "FormDesignerButtonItem"
        Me.FormDesignerButtonItem.OptionGroup = "navBar"
        Me.FormDesignerButtonItem.Text = "Form designer"
        '
        'FieldDesignerPanel
        '
        Me.FieldDesignerPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.FieldDesignerPanel.Controls.Add(Me.MainContextMenuBar)
        Me.FieldDesignerPanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.FieldDesignerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FieldDesignerPanel.Location = New System.Drawing.Point(1, 1)
        Me.FieldDesignerPanel.Name = "FieldDesignerPanel"
        Me.FieldDesignerPanel.ParentItem = Me.FieldDesignerButtonItem
        Me.FieldDesignerPanel.Size = New System.Drawing.Size(267, 476)
        Me.FieldDesignerPanel.TabIndex = 3
        '
        'MainContextMenuBar
        '
        Me.MainContextMenuBar.DockSide = DevComponents.DotNetBar.eDockSide.Document
        Me.MainContextMenuBar.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.MainContextMenuBar.IsMaximized = False
        Me.MainContextMenuBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.MainRibbonContextButtonItem})
        Me.MainContextMenuBar.Location = New System.Drawing.Point(54, 246)
        Me.MainContextMenuBar.Name = "MainContextMenuBar"
        Me.MainContextMenuBar.Size = New System.Drawing.Size(199, 25)
        Me.MainContextMenuBar.Stretch = True
        Me.MainContextMenuBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        Me.MainContextMenuBar.TabIndex = 0
        Me.MainContextMenuBar.TabStop = False
        Me.MainContextMenuBar.Text = "ContextMenuBar1"
        '
        'MainRibbonContextButtonItem
        '
        Me.MainRibbonContextButtonItem.AutoExpandOnClick = True
        Me.MainRibbonContextButtonItem.Name = "MainRibbonContextButtonItem"
        Me.MainRibbonContextButtonItem.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.MinimizeRibbonButtonItem})
        Me.MainRibbonContextButtonItem.Text = "MainRibbonContextButtonItem"
        '
        'MinimizeRibbonButtonItem
        '
        Me.MinimizeRibbonButtonItem.Name = "MinimizeRibbonButtonItem"
        Me.MinimizeRibbonButtonItem.Text = "Minimize the ribbon"
        '
        'FieldDesignerButtonItem
        '
        Me.FieldDesignerButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.FieldDesignerButtonItem.Image = My.Resources.Resources.WhiteCard_24x24
        Me.FieldDesignerButtonItem.Name = "FieldDesignerButtonItem"
        Me.FieldDesignerButtonItem.OptionGroup = "navBar"
        Me.FieldDesignerButtonItem.Text = "Field designer"
        '
        'ExpandableSplitter1
        '
        Me.ExpandableSplitter1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ExpandableSplitter1.BackColor2 = System.Drawing.Color.Empty
        Me.ExpandableSplitter1.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.ExpandableSplitter1.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.ExpandableSplitter1.ExpandFillColor = System.Drawing.Color.Transparent
        Me.ExpandableSplitter1.ExpandFillColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.ExpandableSplitter1.ExpandLineColor = System.Drawing.Color.Transparent
        Me.ExpandableSplitter1.ExpandLineColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.ExpandableSplitter1.GripDarkColor = System.Drawing.Color.Transparent
        Me.ExpandableSplitter1.GripDarkColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.ExpandableSplitter1.GripLightColor = System.Drawing.Color.Transparent
        Me.ExpandableSplitter1.GripLightColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.ExpandableSplitter1.HotBackColor = System.Drawing.Color.Transparent
        Me.ExpandableSplitter1.HotBackColor2 = System.Drawing.Color.Empty
        Me.ExpandableSplitter1.HotBackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.ExpandableSplitter1.HotBackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.ExpandableSplitter1.HotExpandFillColor = System.Drawing.Color.Transparent
        Me.ExpandableSplitter1.HotExpandFillColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.ExpandableSplitter1.HotExpandLineColor = System.Drawing.Color.Transparent
        Me.ExpandableSplitter1.HotExpandLineColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.ExpandableSplitter1.HotGripDarkColor = System.Drawing.Color.Transparent
        Me.ExpandableSplitter1.HotGripDarkColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.ExpandableSplitter1.HotGripLightColor = System.Drawing.Color.Transparent
        Me.ExpandableSplitter1.HotGripLightColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.ExpandableSplitter1.Location = New System.Drawing.Point(274, 158)
        Me.ExpandableSplitter1.Name = "ExpandableSplitter1"
        Me.ExpandableSplitter1.Size = New System.Drawing.Size(3, 580)
        Me.ExpandableSplitter1.TabIndex = 9
        Me.ExpandableSplitter1.TabStop = False
        Me.ExpandableSplitter1.UseGartaniaExplorerColor = False
        '
        'DocumentAreaTableLayoutPanel
        '
        Me.DocumentAreaTableLayoutPanel.ColumnCount = 1
        Me.DocumentAreaTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.DocumentAreaTableLayoutPanel.Controls.Add(Me.ExplorerTreeViewPathSelector, 0, 0)
        Me.DocumentAreaTableLayoutPanel.Controls.Add(Me.LevelListView, 0, 1)
        Me.DocumentAreaTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DocumentAreaTableLayoutPanel.Location = New System.Drawing.Point(277, 158)
        Me.DocumentAreaTableLayoutPanel.Name = "DocumentAreaTableLayoutPanel"
        Me.DocumentAreaTableLayoutPanel.RowCount = 2
        Me.DocumentAreaTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.DocumentAreaTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.DocumentAreaTableLayoutPanel.Size = New System.Drawing.Size(998, 580)
        Me.DocumentAreaTableLayoutPanel.TabIndex = 10
        '
        'LevelListView
        '
        Me.LevelListView.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LevelListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Version, Me.VersionCounter, Me.Created, Me.CreatedBy, Me.IsNewDesign})
        Me.LevelListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LevelListView.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LevelListView.FullRowSelect = True
        Me.LevelListView.Location = New System.Drawing.Point(3, 28)
        Me.LevelListView.MultiSelect = False
        Me.LevelListView.Name = "LevelListView"
        Me.LevelListView.Size = New System.Drawing.Size(992, 549)
        Me.LevelListView.SmallImageList = Me.SmallImageList
        Me.LevelListView.TabIndex = 2
        Me.LevelListView.UseCompatibleStateImageBehavior = False
        Me.LevelListView.View = System.Windows.Forms.View.Details
        '
        'Version
        '
        Me.Version.Text = "RealVersion"
        Me.Version.Width = 0
        '
        'VersionCounter
        '
        Me.VersionCounter.Text = "Version"
        '
        'Created
        '
        Me.Created.Text = "Created"
        Me.Created.Width = 160
        '
        'CreatedBy
        '
        Me.CreatedBy.Text = "Created by"
        Me.CreatedBy.Width = 260
        '
        'IsNewDesign
        '
        Me.IsNewDesign.Text = "IsNewDesign"
        Me.IsNewDesign.Width = 0
        '
        'MetaFormsExplorerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(1280, 740)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.DocumentAreaTableLayoutPanel)
        Me.Controls.Add(Me.ExpandableSplitter1)
        Me.Controls.Add(Me.MainNavigationPane)
        Me.Controls.Add(Me.MainRibbon)
        Me.MinimumSize = New System.Drawing.Size(1024, 736)
        Me.Name = "MetaFormsExplorerForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MetaForms"
        CType(Me.FormDesignerTree, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FieldDesignerTree, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainRibbon.ResumeLayout(False)
        Me.MainRibbon.PerformLayout()
        Me.FormDesignRibbonPanel.ResumeLayout(False)
        Me.FieldDesignRibbonPanel.ResumeLayout(False)
        Me.MainNavigationPane.ResumeLayout(False)
        Me.FieldDesignerPanel.ResumeLayout(False)
        CType(Me.MainContextMenuBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DocumentAreaTableLayoutPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
