Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits BaseClasses.FormBase
    Implements IMessageFilter, IHiddableForm, IHotKeysDefinable

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart9()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GartaNiaExplorer))
        Me.AboutButtonItem.ImagePaddingHorizontal = 18
        Me.AboutButtonItem.ImagePaddingVertical = 10
        Me.AboutButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.AboutButtonItem.Name = "AboutButtonItem"
        Me.AboutButtonItem.PseudoHotKeys = ""
        Me.AboutButtonItem.Stretch = True
        Me.AboutButtonItem.Text = "About..."
        '
        'OptionsNewButtonItem
        '
        Me.OptionsNewButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.OptionsNewButtonItem.ColorTable = CType(0, DevComponents.DotNetBar.eButtonColor)
        Me.OptionsNewButtonItem.Image = CType(resources.GetObject("OptionsNewButtonItem.Image"), System.Drawing.Image)
        Me.OptionsNewButtonItem.ImagePaddingHorizontal = 18
        Me.OptionsNewButtonItem.ImagePaddingVertical = 10
        Me.OptionsNewButtonItem.KeyTips = "T"
        Me.OptionsNewButtonItem.Name = "OptionsNewButtonItem"
        Me.OptionsNewButtonItem.Stretch = True
        Me.OptionsNewButtonItem.Text = "Options"
        '
        'ExitNewButtonItem
        '
        Me.ExitNewButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ExitNewButtonItem.ColorTable = CType(0, DevComponents.DotNetBar.eButtonColor)
        Me.ExitNewButtonItem.Image = CType(resources.GetObject("ExitNewButtonItem.Image"), System.Drawing.Image)
        Me.ExitNewButtonItem.ImagePaddingHorizontal = 18
        Me.ExitNewButtonItem.ImagePaddingVertical = 10
        Me.ExitNewButtonItem.KeyTips = "X"
        Me.ExitNewButtonItem.Name = "ExitNewButtonItem"
        Me.ExitNewButtonItem.Stretch = True
        Me.ExitNewButtonItem.Text = "Exit"
        '
        'MainStartContainer
        '
        Me.MainStartContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainStartContainer.BackgroundStyle.PaddingBottom = 3
        Me.MainStartContainer.BackgroundStyle.PaddingLeft = 3
        Me.MainStartContainer.BackgroundStyle.PaddingRight = 3
        Me.MainStartContainer.BackgroundStyle.PaddingTop = 8
        Me.MainStartContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.MainStartContainer.Name = "MainStartContainer"
        Me.MainStartContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.UpperStartContainer, Me.BottomStartContainer})
        Me.MainStartContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainStartContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'UpperStartContainer
        '
        Me.UpperStartContainer.BackgroundStyle.BorderBottom = CType(7, DevComponents.DotNetBar.eStyleBorderType)
        Me.UpperStartContainer.BackgroundStyle.BorderBottomWidth = 1
        Me.UpperStartContainer.BackgroundStyle.BorderColor = System.Drawing.Color.White
        Me.UpperStartContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.UpperStartContainer.BackgroundStyle.PaddingBottom = 2
        Me.UpperStartContainer.BackgroundStyle.PaddingLeft = 2
        Me.UpperStartContainer.BackgroundStyle.PaddingRight = 2
        Me.UpperStartContainer.BackgroundStyle.PaddingTop = 2
        Me.UpperStartContainer.ItemSpacing = 0
        Me.UpperStartContainer.Name = "UpperStartContainer"
        Me.UpperStartContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.RightMainStartContainer, Me.MRUItemContainer})
        Me.UpperStartContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.UpperStartContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'RightMainStartContainer
        '
        Me.RightMainStartContainer.BackgroundStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.RightMainStartContainer.BackgroundStyle.BorderRight = CType(1, DevComponents.DotNetBar.eStyleBorderType)
        Me.RightMainStartContainer.BackgroundStyle.BorderRightColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        Me.RightMainStartContainer.BackgroundStyle.BorderRightWidth = 1
        Me.RightMainStartContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RightMainStartContainer.BackgroundStyle.PaddingRight = 1
        Me.RightMainStartContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.RightMainStartContainer.MinimumSize = New System.Drawing.Size(120, 0)
        Me.RightMainStartContainer.Name = "RightMainStartContainer"
        Me.RightMainStartContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RightMainStartContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'MRUItemContainer
        '
        Me.MRUItemContainer.BackgroundStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(233, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.MRUItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MRUItemContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.MRUItemContainer.MinimumSize = New System.Drawing.Size(280, 0)
        Me.MRUItemContainer.Name = "MRUItemContainer"
        Me.MRUItemContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.labelItem8})
        Me.MRUItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MRUItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'labelItem8
        '
        Me.labelItem8.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.labelItem8.BorderType = CType(5, DevComponents.DotNetBar.eBorderType)
        Me.labelItem8.CanCustomize = False
        Me.labelItem8.Name = "labelItem8"
        Me.labelItem8.PaddingBottom = 2
        Me.labelItem8.PaddingTop = 2
        Me.labelItem8.Stretch = True
        Me.labelItem8.Text = "Recent Documents"
        '
        'BottomStartContainer
        '
        Me.BottomStartContainer.BackgroundStyle.BackColorGradientAngle = 90
        Me.BottomStartContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.BottomStartContainer.HorizontalItemAlignment = CType(2, DevComponents.DotNetBar.eHorizontalItemsAlignment)
        Me.BottomStartContainer.Name = "BottomStartContainer"
        Me.BottomStartContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.OptionsButtonItem, Me.ExitGartaNiaButtonItem})
        Me.BottomStartContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.BottomStartContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'OptionsButtonItem
        '
        Me.OptionsButtonItem.ButtonDescription = Nothing
        Me.OptionsButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.OptionsButtonItem.HelpPath = ""
        Me.OptionsButtonItem.Image = CType(resources.GetObject("OptionsButtonItem.Image"), System.Drawing.Image)
        Me.OptionsButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.OptionsButtonItem.Name = "OptionsButtonItem"
        Me.OptionsButtonItem.PseudoHotKeys = ""
        Me.OptionsButtonItem.SubItemsExpandWidth = 24
        Me.OptionsButtonItem.Text = "Opt&ions"
        '
        'ExitGartaNiaButtonItem
        '
        Me.ExitGartaNiaButtonItem.ButtonDescription = Nothing
        Me.ExitGartaNiaButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ExitGartaNiaButtonItem.HelpPath = ""
        Me.ExitGartaNiaButtonItem.Image = CType(resources.GetObject("ExitGartaNiaButtonItem.Image"), System.Drawing.Image)
        Me.ExitGartaNiaButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.ExitGartaNiaButtonItem.Name = "ExitGartaNiaButtonItem"
        Me.ExitGartaNiaButtonItem.PseudoHotKeys = ""
        Me.ExitGartaNiaButtonItem.SubItemsExpandWidth = 24
        Me.ExitGartaNiaButtonItem.Text = "E&xit"
        '
        'PublishVersionRibbonButton
        '
        Me.PublishVersionRibbonButton.ButtonDescription = Nothing
        Me.PublishVersionRibbonButton.CanCustomize = False
        Me.PublishVersionRibbonButton.HelpPath = Nothing
        Me.PublishVersionRibbonButton.Image = My.Resources.Resources.Versions_32x32
        Me.PublishVersionRibbonButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.PublishVersionRibbonButton.Name = "PublishVersionRibbonButton"
        Me.PublishVersionRibbonButton.PseudoHotKeys = ""
        Me.PublishVersionRibbonButton.Text = "!Change to publish/Change to draft"
        '
        'OrganizationActionRibbonBar
        '
        Me.OrganizationActionRibbonBar.AntiAlias = False
        Me.OrganizationActionRibbonBar.AutoOverflowEnabled = True
        Me.OrganizationActionRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OrganizationActionRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OrganizationActionRibbonBar.ContainerControlProcessDialogKey = True
        Me.OrganizationActionRibbonBar.DragDropSupport = True
        Me.OrganizationActionRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.OrganizationActionItemContainer, Me.OrganizationActionItemContainer2})
        Me.OrganizationActionRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.OrganizationActionRibbonBar.Location = New System.Drawing.Point(220, 63)
        Me.OrganizationActionRibbonBar.MaximumSize = New System.Drawing.Size(100, 0)
        Me.OrganizationActionRibbonBar.Name = "OrganizationActionRibbonBar"
        Me.OrganizationActionRibbonBar.ResizeOrderIndex = 3
        Me.OrganizationActionRibbonBar.Size = New System.Drawing.Size(94, 0)
        Me.OrganizationActionRibbonBar.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.OrganizationActionRibbonBar.TabIndex = 1
        Me.OrganizationActionRibbonBar.Text = "Action"
        Me.OrganizationActionRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OrganizationActionRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OrganizationActionRibbonBar.Visible = False
        '
        'OrganizationActionItemContainer
        '
        Me.OrganizationActionItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OrganizationActionItemContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.OrganizationActionItemContainer.Name = "OrganizationActionItemContainer"
        Me.OrganizationActionItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OrganizationActionItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'OrganizationActionItemContainer2
        '
        Me.OrganizationActionItemContainer2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OrganizationActionItemContainer2.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.OrganizationActionItemContainer2.Name = "OrganizationActionItemContainer2"
        Me.OrganizationActionItemContainer2.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ViewLogButtonItem})
        Me.OrganizationActionItemContainer2.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OrganizationActionItemContainer2.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ViewLogButtonItem
        '
        Me.ViewLogButtonItem.ButtonDescription = Nothing
        Me.ViewLogButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ViewLogButtonItem.HelpPath = ""
        Me.ViewLogButtonItem.Image = CType(resources.GetObject("ViewLogButtonItem.Image"), System.Drawing.Image)
        Me.ViewLogButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.ViewLogButtonItem.Name = "ViewLogButtonItem"
        Me.ViewLogButtonItem.PseudoHotKeys = ""
        Me.ViewLogButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlL)
        Me.ViewLogButtonItem.Text = "View log"
        Me.ViewLogButtonItem.Visible = False
        '
        'ExtractedTextComboItem
        '
        Me.ExtractedTextComboItem.Text = "!Extracted text"
        '
        'ImagePreviewComboItem
        '
        Me.ImagePreviewComboItem.Text = "!Image preview"
        '
        'OSHandlerComboItem
        '
        Me.OSHandlerComboItem.Text = "!OS handler"
        '
        'CustomExplorerViewButton
        '
        Me.CustomExplorerViewButton.AutoExpandOnClick = True
        Me.CustomExplorerViewButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.CustomExplorerViewButton.Image = CType(resources.GetObject("CustomExplorerViewButton.Image"), System.Drawing.Image)
        Me.CustomExplorerViewButton.Name = "CustomExplorerViewButton"
        Me.CustomExplorerViewButton.Text = "ExplorerView"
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
        Me.ExplorerTreeViewPathSelector.Size = New System.Drawing.Size(355, WM_ACTIVATEAPP)
        Me.ExplorerTreeViewPathSelector.TabIndex = 1
        Me.ExplorerTreeViewPathSelector.Visible = False
        '
        'BackForwardNavigationControl
        '
        Me.BackForwardNavigationControl.BackButtonXPressed = False
        Me.BackForwardNavigationControl.ForwardButtonXPressed = False
        Me.BackForwardNavigationControl.Location = New System.Drawing.Point(26, 0)
        Me.BackForwardNavigationControl.Margin = New System.Windows.Forms.Padding(0)
        Me.BackForwardNavigationControl.Name = "BackForwardNavigationControl"
        Me.BackForwardNavigationControl.Size = New System.Drawing.Size(51, 32)
        Me.BackForwardNavigationControl.TabIndex = 18
        '
        'OUTree
        '
        Me.OUTree.BackColor = System.Drawing.SystemColors.Window
        Me.OUTree.BackgroundStyle.Class = "TreeBorderKey"
        Me.OUTree.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OUTree.CallFromWizard = False
        Me.OUTree.CrumbBar = Me.ExplorerTreeViewPathSelector
        Me.OUTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OUTree.DragDropEnabled = False
        Me.OUTree.DragDropNodeCopyEnabled = False
        Me.OUTree.ExpandButtonType = CType(3, DevComponents.AdvTree.eExpandButtonType)
        Me.OUTree.ExpandWidth = 12
        Me.OUTree.FormattingEnabled = True
        Me.OUTree.HideSelection = True
        Me.OUTree.IgnoreSelectedNodeToBackStackPushNode = False
        Me.OUTree.Indent = 7
        Me.OUTree.IsStylesSupported = True
        Me.OUTree.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.OUTree.Location = New System.Drawing.Point(0, 0)
        Me.OUTree.Name = "OUTree"
        Me.OUTree.NodeIsFound = False
        Me.OUTree.NodeIsSearchResult = False
        Me.OUTree.PathSeparator = ";"
        Me.OUTree.SelectionBox = False
        Me.OUTree.SelectionBoxStyle = CType(0, DevComponents.AdvTree.eSelectionStyle)
        Me.OUTree.Size = New System.Drawing.Size(0, 0)
        Me.OUTree.SkipPermissions = False
        Me.OUTree.SkipVirtualRootNode = False
        Me.OUTree.SupportOutlookScroll = True
        Me.OUTree.TabIndex = 0
        '
        'ComboItem1
        '
        Me.ComboItem1.Text = "Relevance"
        '
        'ComboItem2
        '
        Me.ComboItem2.Text = "Title"
        '
        'ComboItem3
        '
        Me.ComboItem3.Text = "LastEditedBy"
        '
        'ComboItem4
        '
        Me.ComboItem4.Text = "LastEdited"
        '
        'ComboItem5
        '
        Me.ComboItem5.Text = "Custom"
        '
        'OrganizationOfflineItemContainer
        '
        Me.OrganizationOfflineItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OrganizationOfflineItemContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.OrganizationOfflineItemContainer.Name = "OrganizationOfflineItemContainer"
        Me.OrganizationOfflineItemContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.TakeOfflineButtonItem, Me.SynchronizeGroupButtonItem, Me.GlobalSynchronozationButtonItem})
        Me.OrganizationOfflineItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OrganizationOfflineItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OrganizationOfflineItemContainer.Visible = False
        '
        'TakeOfflineButtonItem
        '
        Me.TakeOfflineButtonItem.ButtonDescription = Nothing
        Me.TakeOfflineButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.TakeOfflineButtonItem.HelpPath = ""
        Me.TakeOfflineButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.TakeOfflineButtonItem.Name = "TakeOfflineButtonItem"
        Me.TakeOfflineButtonItem.PseudoHotKeys = ""
        Me.TakeOfflineButtonItem.Text = "Take offline"
        '
        'SynchronizeGroupButtonItem
        '
        Me.SynchronizeGroupButtonItem.AutoExpandOnClick = True
        Me.SynchronizeGroupButtonItem.ButtonDescription = Nothing
        Me.SynchronizeGroupButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.SynchronizeGroupButtonItem.HelpPath = ""
        Me.SynchronizeGroupButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.SynchronizeGroupButtonItem.Name = "SynchronizeGroupButtonItem"
        Me.SynchronizeGroupButtonItem.PseudoHotKeys = ""
        Me.SynchronizeGroupButtonItem.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SynchronizeButtonItem, Me.UpdateOfflineButtonItem, Me.BothSidedButtonItem})
        Me.SynchronizeGroupButtonItem.Text = "Synchronize"
        '
        'SynchronizeButtonItem
        '
        Me.SynchronizeButtonItem.ButtonDescription = Nothing
        Me.SynchronizeButtonItem.HelpPath = ""
        Me.SynchronizeButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.SynchronizeButtonItem.Name = "SynchronizeButtonItem"
        Me.SynchronizeButtonItem.PseudoHotKeys = ""
        Me.SynchronizeButtonItem.Text = "Synchronize"
        '
        'UpdateOfflineButtonItem
        '
        Me.UpdateOfflineButtonItem.ButtonDescription = Nothing
        Me.UpdateOfflineButtonItem.HelpPath = ""
        Me.UpdateOfflineButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.UpdateOfflineButtonItem.Name = "UpdateOfflineButtonItem"
        Me.UpdateOfflineButtonItem.PseudoHotKeys = ""
        Me.UpdateOfflineButtonItem.Text = "Update offline"
        '
        'BothSidedButtonItem
        '
        Me.BothSidedButtonItem.ButtonDescription = Nothing
        Me.BothSidedButtonItem.HelpPath = ""
        Me.BothSidedButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.BothSidedButtonItem.Name = "BothSidedButtonItem"
        Me.BothSidedButtonItem.PseudoHotKeys = ""
        Me.BothSidedButtonItem.Text = "Both-sided synchronization"
        '
        'GlobalSynchronozationButtonItem
        '
        Me.GlobalSynchronozationButtonItem.ButtonDescription = Nothing
        Me.GlobalSynchronozationButtonItem.HelpPath = ""
        Me.GlobalSynchronozationButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.GlobalSynchronozationButtonItem.Name = "GlobalSynchronozationButtonItem"
        Me.GlobalSynchronozationButtonItem.PseudoHotKeys = ""
        Me.GlobalSynchronozationButtonItem.Text = "Synchronize All"
        '
        'ExpandableSplitter1
        '
        Me.ExpandableSplitter1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ExpandableSplitter1.BackColor2 = System.Drawing.Color.Empty
        Me.ExpandableSplitter1.BackColor2SchemePart = CType(62, DevComponents.DotNetBar.eColorSchemePart)
        Me.ExpandableSplitter1.BackColorSchemePart = CType(62, DevComponents.DotNetBar.eColorSchemePart)
        Me.ExpandableSplitter1.ExpandFillColor = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(142, Byte), Integer), CType(CType(75, Byte), Integer))
        Me.ExpandableSplitter1.ExpandFillColorSchemePart = CType(34, DevComponents.DotNetBar.eColorSchemePart)
        Me.ExpandableSplitter1.ExpandLineColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ExpandableSplitter1.ExpandLineColorSchemePart = CType(36, DevComponents.DotNetBar.eColorSchemePart)
        Me.ExpandableSplitter1.GripDarkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ExpandableSplitter1.GripDarkColorSchemePart = CType(36, DevComponents.DotNetBar.eColorSchemePart)
        Me.ExpandableSplitter1.GripLightColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.ExpandableSplitter1.GripLightColorSchemePart = CType(41, DevComponents.DotNetBar.eColorSchemePart)
        Me.ExpandableSplitter1.HotBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(140, Byte), Integer))
        Me.ExpandableSplitter1.HotBackColor2 = System.Drawing.Color.Empty
        Me.ExpandableSplitter1.HotBackColor2SchemePart = CType(62, DevComponents.DotNetBar.eColorSchemePart)
        Me.ExpandableSplitter1.HotBackColorSchemePart = CType(18, DevComponents.DotNetBar.eColorSchemePart)
        Me.ExpandableSplitter1.HotExpandFillColor = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(142, Byte), Integer), CType(CType(75, Byte), Integer))
        Me.ExpandableSplitter1.HotExpandFillColorSchemePart = CType(34, DevComponents.DotNetBar.eColorSchemePart)
        Me.ExpandableSplitter1.HotExpandLineColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ExpandableSplitter1.HotExpandLineColorSchemePart = CType(36, DevComponents.DotNetBar.eColorSchemePart)
        Me.ExpandableSplitter1.HotGripDarkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ExpandableSplitter1.HotGripDarkColorSchemePart = CType(36, DevComponents.DotNetBar.eColorSchemePart)
        Me.ExpandableSplitter1.HotGripLightColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.ExpandableSplitter1.HotGripLightColorSchemePart = CType(41, DevComponents.DotNetBar.eColorSchemePart)
        Me.ExpandableSplitter1.Location = New System.Drawing.Point(319, 166)
        Me.ExpandableSplitter1.Name = "ExpandableSplitter1"
        Me.ExpandableSplitter1.Size = New System.Drawing.Size(2, 567)
        Me.ExpandableSplitter1.Style = CType(1, DevComponents.DotNetBar.eSplitterStyle)
        Me.ExpandableSplitter1.TabIndex = 0
        Me.ExpandableSplitter1.TabStop = False
        Me.ExpandableSplitter1.UseGartaniaExplorerColor = False
        '
        'DocumentAreaTableLayoutPanel
        '
        Me.DocumentAreaTableLayoutPanel.ColumnCount = 2
        Me.DocumentAreaTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.DocumentAreaTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.DocumentAreaTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.DocumentAreaTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.DocumentAreaTableLayoutPanel.Controls.Add(Me.LayoutControlForViewBarAndCrumbBar, 0, 0)
        Me.DocumentAreaTableLayoutPanel.Controls.Add(Me.TopTableLayoutPanel, 1, 0)
        Me.DocumentAreaTableLayoutPanel.Controls.Add(Me.ViewBar, 0, 1)
        Me.DocumentAreaTableLayoutPanel.Controls.Add(Me.ParentFileControl, 0, 2)
        Me.DocumentAreaTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DocumentAreaTableLayoutPanel.Location = New System.Drawing.Point(3, 3)
        Me.DocumentAreaTableLayoutPanel.Name = "DocumentAreaTableLayoutPanel"
        Me.DocumentAreaTableLayoutPanel.RowCount = 4
        Me.DocumentAreaTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.DocumentAreaTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.DocumentAreaTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.DocumentAreaTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.DocumentAreaTableLayoutPanel.Size = New System.Drawing.Size(951, 561)
        Me.DocumentAreaTableLayoutPanel.TabIndex = 11
        '
        'LayoutControlForViewBarAndCrumbBar
        '
        Me.LayoutControlForViewBarAndCrumbBar.ColumnCount = 2
        Me.LayoutControlForViewBarAndCrumbBar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.LayoutControlForViewBarAndCrumbBar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.LayoutControlForViewBarAndCrumbBar.Controls.Add(Me.ShowHideViewBarPictureBox, 0, 0)
        Me.LayoutControlForViewBarAndCrumbBar.Controls.Add(Me.BackForwardNavigationControl, 1, 0)
        Me.LayoutControlForViewBarAndCrumbBar.Location = New System.Drawing.Point(2, 2)
        Me.LayoutControlForViewBarAndCrumbBar.Margin = New System.Windows.Forms.Padding(2)
        Me.LayoutControlForViewBarAndCrumbBar.MaximumSize = New System.Drawing.Size(64, 32)
        Me.LayoutControlForViewBarAndCrumbBar.Name = "LayoutControlForViewBarAndCrumbBar"
        Me.LayoutControlForViewBarAndCrumbBar.RowCount = 1
        Me.LayoutControlForViewBarAndCrumbBar.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LayoutControlForViewBarAndCrumbBar.Size = New System.Drawing.Size(64, 32)
        Me.LayoutControlForViewBarAndCrumbBar.TabIndex = 17
        '
        'ShowHideViewBarPictureBox
        '
        Me.ShowHideViewBarPictureBox.BackColor = System.Drawing.Color.Transparent
        Me.ShowHideViewBarPictureBox.Image = CType(resources.GetObject("ShowHideViewBarPictureBox.Image"), System.Drawing.Image)
        Me.ShowHideViewBarPictureBox.Location = New System.Drawing.Point(3, 8)
        Me.ShowHideViewBarPictureBox.Margin = New System.Windows.Forms.Padding(3, 8, 3, 0)
        Me.ShowHideViewBarPictureBox.Name = "ShowHideViewBarPictureBox"
        Me.ShowHideViewBarPictureBox.Size = New System.Drawing.Size(20, 20)
        Me.ShowHideViewBarPictureBox.TabIndex = 3
        Me.ShowHideViewBarPictureBox.TabStop = False
        '
        'TopTableLayoutPanel
        '
        Me.TopTableLayoutPanel.ColumnCount = 2
        Me.TopTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TopTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 520.0!))
        Me.TopTableLayoutPanel.Controls.Add(Me.SearchPanelEx, 1, 0)
        Me.TopTableLayoutPanel.Controls.Add(Me.ExplorerTreeViewPathSelector, 0, 0)
        Me.TopTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TopTableLayoutPanel.Location = New System.Drawing.Point(69, 1)
        Me.TopTableLayoutPanel.Margin = New System.Windows.Forms.Padding(1)
        Me.TopTableLayoutPanel.Name = "TopTableLayoutPanel"
        Me.TopTableLayoutPanel.RowCount = 1
        Me.TopTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TopTableLayoutPanel.Size = New System.Drawing.Size(881, 34)
        Me.TopTableLayoutPanel.TabIndex = 12
        '
        'SearchPanelEx
        '
        Me.SearchPanelEx.CanvasColor = System.Drawing.SystemColors.Control
        Me.SearchPanelEx.ColorSchemeStyle = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.SearchPanelEx.DisabledBackColor = System.Drawing.Color.Empty
        Me.SearchPanelEx.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SearchPanelEx.Location = New System.Drawing.Point(364, 1)
        Me.SearchPanelEx.Margin = New System.Windows.Forms.Padding(3, 1, 1, 1)
        Me.SearchPanelEx.Name = "SearchPanelEx"
        Me.SearchPanelEx.Padding = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.SearchPanelEx.Size = New System.Drawing.Size(516, 32)
        Me.SearchPanelEx.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.SearchPanelEx.Style.BackColor1.Color = System.Drawing.Color.Transparent
        Me.SearchPanelEx.Style.BackColor2.Color = System.Drawing.Color.Transparent
        Me.SearchPanelEx.Style.Border = CType(1, DevComponents.DotNetBar.eBorderType)
        Me.SearchPanelEx.Style.BorderColor.ColorSchemePart = CType(53, DevComponents.DotNetBar.eColorSchemePart)
        Me.SearchPanelEx.Style.BorderWidth = 0
        Me.SearchPanelEx.Style.ForeColor.ColorSchemePart = CType(54, DevComponents.DotNetBar.eColorSchemePart)
        Me.SearchPanelEx.Style.GradientAngle = 90
        Me.SearchPanelEx.TabIndex = 20
        '
        'ViewBar
        '
        Me.DocumentAreaTableLayoutPanel.SetColumnSpan(Me.ViewBar, 2)
        Me.ViewBar.DisplayMoreItemsOnMenu = True
        Me.ViewBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ViewBar.DockSide = CType(5, DevComponents.DotNetBar.eDockSide)
        Me.ViewBar.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ViewBar.IsMaximized = False
        Me.ViewBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.FileViewButtonItem, Me.DocumentViewButtonItem, Me.ManageTabsButtonItem, Me.CustomExplorerViewButton, Me.DefaultSortingButton, Me.DocumentPreviewButtonItem})
        Me.ViewBar.Location = New System.Drawing.Point(3, 36)
        Me.ViewBar.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ViewBar.Name = "ViewBar"
        Me.ViewBar.Size = New System.Drawing.Size(945, 25)
        Me.ViewBar.Stretch = True
        Me.ViewBar.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.ViewBar.TabIndex = 3
        Me.ViewBar.TabStop = False
        Me.ViewBar.Text = "Bar1"
        '
        'FileViewButtonItem
        '
        Me.FileViewButtonItem.AutoExpandOnClick = True
        Me.FileViewButtonItem.ButtonDescription = Nothing
        Me.FileViewButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.FileViewButtonItem.HelpPath = ""
        Me.FileViewButtonItem.Image = CType(resources.GetObject("FileViewButtonItem.Image"), System.Drawing.Image)
        Me.FileViewButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.FileViewButtonItem.Name = "FileViewButtonItem"
        Me.FileViewButtonItem.PseudoHotKeys = ""
        Me.FileViewButtonItem.Text = "FileView"
        '
        'DocumentViewButtonItem
        '
        Me.DocumentViewButtonItem.AutoExpandOnClick = True
        Me.DocumentViewButtonItem.ButtonDescription = Nothing
        Me.DocumentViewButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.DocumentViewButtonItem.HelpPath = ""
        Me.DocumentViewButtonItem.Image = CType(resources.GetObject("DocumentViewButtonItem.Image"), System.Drawing.Image)
        Me.DocumentViewButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.DocumentViewButtonItem.Name = "DocumentViewButtonItem"
        Me.DocumentViewButtonItem.PseudoHotKeys = ""
        Me.DocumentViewButtonItem.Text = "DocumentView"
        '
        'ManageTabsButtonItem
        '
        Me.ManageTabsButtonItem.ButtonDescription = Nothing
        Me.ManageTabsButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ManageTabsButtonItem.HelpPath = ""
        Me.ManageTabsButtonItem.Image = CType(resources.GetObject("ManageTabsButtonItem.Image"), System.Drawing.Image)
        Me.ManageTabsButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.ManageTabsButtonItem.Name = "ManageTabsButtonItem"
        Me.ManageTabsButtonItem.PseudoHotKeys = ""
        Me.ManageTabsButtonItem.Text = "AB_SendShortcutButtonItem"
        '
        'DefaultSortingButton
        '
        Me.DefaultSortingButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.DefaultSortingButton.Image = CType(resources.GetObject("DefaultSortingButton.Image"), System.Drawing.Image)
        Me.DefaultSortingButton.Name = "DefaultSortingButton"
        Me.DefaultSortingButton.Text = "Default sorting"
        Me.DefaultSortingButton.Visible = False
        '
        'DocumentPreviewButtonItem
        '
        Me.DocumentPreviewButtonItem.AutoExpandOnClick = True
        Me.DocumentPreviewButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.DocumentPreviewButtonItem.Image = CType(resources.GetObject("DocumentPreviewButtonItem.Image"), System.Drawing.Image)
        Me.DocumentPreviewButtonItem.Name = "DocumentPreviewButtonItem"
        Me.DocumentPreviewButtonItem.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.DocumentPreviewDocumentButtonItem, Me.DocumentPreviewPropertiesButtonItem})
        Me.DocumentPreviewButtonItem.Text = "Preview as "
        Me.DocumentPreviewButtonItem.Visible = False
        '
        'DocumentPreviewDocumentButtonItem
        '
        Me.DocumentPreviewDocumentButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.DocumentPreviewDocumentButtonItem.Image = CType(resources.GetObject("DocumentPreviewDocumentButtonItem.Image"), System.Drawing.Image)
        Me.DocumentPreviewDocumentButtonItem.Name = "DocumentPreviewDocumentButtonItem"
        Me.DocumentPreviewDocumentButtonItem.Text = "Document"
        '
        'DocumentPreviewPropertiesButtonItem
        '
        Me.DocumentPreviewPropertiesButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.DocumentPreviewPropertiesButtonItem.Image = CType(resources.GetObject("DocumentPreviewPropertiesButtonItem.Image"), System.Drawing.Image)
        Me.DocumentPreviewPropertiesButtonItem.Name = "DocumentPreviewPropertiesButtonItem"
        Me.DocumentPreviewPropertiesButtonItem.Text = "Properties"
        '
        'ParentFileControl
        '
        Me.ParentFileControl.BackColor = System.Drawing.Color.White
        Me.DocumentAreaTableLayoutPanel.SetColumnSpan(Me.ParentFileControl, 2)
        Me.ParentFileControl.CurrentFile = Nothing
        Me.ParentFileControl.DisplayText = "[Project_Number][Project_Title]([Project_Type])"
        Me.ParentFileControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ParentFileControl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ParentFileControl.IsOffline = False
        Me.ParentFileControl.Location = New System.Drawing.Point(3, 61)
        Me.ParentFileControl.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ParentFileControl.MinimumSize = New System.Drawing.Size(0, 52)
        Me.ParentFileControl.Name = "ParentFileControl"
        Me.ParentFileControl.OUTreeExplorer = Nothing
        Me.ParentFileControl.ShowAllDocuments = False
        Me.ParentFileControl.Size = New System.Drawing.Size(945, 52)
        Me.ParentFileControl.TabIndex = 4
        Me.ParentFileControl.Visible = False
        '
        'GartaNiaExplorerNotifyIcon
        '
        Me.GartaNiaExplorerNotifyIcon.Text = "GartaNia"
        '
        'ControlContainerItem2
        '
        Me.ControlContainerItem2.AllowItemResize = True
        Me.ControlContainerItem2.MenuVisibility = CType(0, DevComponents.DotNetBar.eMenuVisibility)
        Me.ControlContainerItem2.Name = "ControlContainerItem2"
        '
        'ControlContainerItem3
        '
        Me.ControlContainerItem3.AllowItemResize = True
        Me.ControlContainerItem3.MenuVisibility = CType(0, DevComponents.DotNetBar.eMenuVisibility)
        Me.ControlContainerItem3.Name = "ControlContainerItem3"
        '
        'MainNavigationPane
        '
        Me.MainNavigationPane.CanCollapse = True
        Me.MainNavigationPane.Controls.Add(Me.OrganizationPanel)
        Me.MainNavigationPane.Controls.Add(Me.NavigationPanePanel1)
        Me.MainNavigationPane.Controls.Add(Me.JournalPanel)
        Me.MainNavigationPane.Controls.Add(Me.TaskPanel)
        Me.MainNavigationPane.Controls.Add(Me.AddressBookPanel)
        Me.MainNavigationPane.Controls.Add(Me.MailListPanel)
        Me.MainNavigationPane.Controls.Add(Me.EPNavigationPanePanel)
        Me.MainNavigationPane.Controls.Add(Me.OneDrivePanel)
        Me.MainNavigationPane.Controls.Add(Me.SigningPanel)
        Me.MainNavigationPane.Controls.Add(Me.AgendaPanel)
        Me.MainNavigationPane.Controls.Add(Me.DigitalPostPanel)
        Me.MainNavigationPane.Dock = System.Windows.Forms.DockStyle.Left
        Me.MainNavigationPane.ItemPaddingBottom = 2
        Me.MainNavigationPane.ItemPaddingTop = 2
        Me.MainNavigationPane.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.OrganizationButtonItem, Me.AddressBookButtonItem, Me.JournalButtonItem, Me.SearchButtonItem, Me.TaskButtonItem, Me.MailListButtonItem, Me.EPButtonItem, Me.AgendaButtonItem, Me.SigningButtonItem, Me.OneDriveButtonItem, Me.DigitalPostButtonItem})
        Me.MainNavigationPane.Location = New System.Drawing.Point(5, 166)
        Me.MainNavigationPane.Name = "MainNavigationPane"
        Me.MainNavigationPane.NavigationBarHeight = 33
        Me.MainNavigationPane.Padding = New System.Windows.Forms.Padding(1)
        Me.MainNavigationPane.Size = New System.Drawing.Size(314, 567)
        Me.MainNavigationPane.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.MainNavigationPane.TabIndex = 3
        '
        '
        '
        Me.MainNavigationPane.TitlePanel.ColorSchemeStyle = CType(4, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.MainNavigationPane.TitlePanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.MainNavigationPane.TitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.MainNavigationPane.TitlePanel.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainNavigationPane.TitlePanel.Location = New System.Drawing.Point(1, 1)
        Me.MainNavigationPane.TitlePanel.Name = "panelTitle"
        Me.MainNavigationPane.TitlePanel.Size = New System.Drawing.Size(312, WM_ACTIVATEAPP)
        Me.MainNavigationPane.TitlePanel.Style.BackColor1.ColorSchemePart = CType(51, DevComponents.DotNetBar.eColorSchemePart)
        Me.MainNavigationPane.TitlePanel.Style.BackColor2.ColorSchemePart = CType(52, DevComponents.DotNetBar.eColorSchemePart)
        Me.MainNavigationPane.TitlePanel.Style.Border = CType(7, DevComponents.DotNetBar.eBorderType)
        Me.MainNavigationPane.TitlePanel.Style.BorderColor.Color = System.Drawing.Color.Transparent
        Me.MainNavigationPane.TitlePanel.Style.ForeColor.ColorSchemePart = CType(54, DevComponents.DotNetBar.eColorSchemePart)
        Me.MainNavigationPane.TitlePanel.Style.GradientAngle = 90
        Me.MainNavigationPane.TitlePanel.Style.MarginLeft = 4
        Me.MainNavigationPane.TitlePanel.TabIndex = 0
        Me.MainNavigationPane.TitlePanel.Text = "Organization"
        '
        'OrganizationPanel
        '
        Me.OrganizationPanel.AntiAlias = False
        Me.OrganizationPanel.ColorSchemeStyle = CType(4, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.OrganizationPanel.Controls.Add(Me.MainContextMenuBar)
        Me.OrganizationPanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.OrganizationPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OrganizationPanel.Location = New System.Drawing.Point(1, 29)
        Me.OrganizationPanel.Name = "OrganizationPanel"
        Me.OrganizationPanel.Padding = New System.Windows.Forms.Padding(1, 1, 1, 0)
        Me.OrganizationPanel.ParentItem = Me.OrganizationButtonItem
        Me.OrganizationPanel.Size = New System.Drawing.Size(312, 504)
        Me.OrganizationPanel.TabIndex = 2
        '
        'MainContextMenuBar
        '
        Me.MainContextMenuBar.AntiAlias = True
        Me.MainContextMenuBar.DockSide = CType(5, DevComponents.DotNetBar.eDockSide)
        Me.MainContextMenuBar.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainContextMenuBar.IsMaximized = False
        Me.MainContextMenuBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.MainRibbonContextButtonItem})
        Me.MainContextMenuBar.Location = New System.Drawing.Point(44, 301)
        Me.MainContextMenuBar.Name = "MainContextMenuBar"
        Me.MainContextMenuBar.Size = New System.Drawing.Size(216, 25)
        Me.MainContextMenuBar.Stretch = True
        Me.MainContextMenuBar.Style = CType(7, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.MainContextMenuBar.TabIndex = 0
        Me.MainContextMenuBar.TabStop = False
        Me.MainContextMenuBar.Text = "ContextMenuBar1"
        '
        'MainRibbonContextButtonItem
        '
        Me.MainRibbonContextButtonItem.AutoExpandOnClick = True
        Me.MainRibbonContextButtonItem.ButtonDescription = Nothing
        Me.MainRibbonContextButtonItem.ColorTable = CType(8, DevComponents.DotNetBar.eButtonColor)
        Me.MainRibbonContextButtonItem.GlobalItem = False
        Me.MainRibbonContextButtonItem.HelpPath = ""
        Me.MainRibbonContextButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.MainRibbonContextButtonItem.Name = "MainRibbonContextButtonItem"
        Me.MainRibbonContextButtonItem.PseudoHotKeys = ""
        Me.MainRibbonContextButtonItem.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.MinimizeRibbonButtonItem})
        Me.MainRibbonContextButtonItem.Text = "MainContextMenu"
        '
        'MinimizeRibbonButtonItem
        '
        Me.MinimizeRibbonButtonItem.ButtonDescription = Nothing
        Me.MinimizeRibbonButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.MinimizeRibbonButtonItem.ColorTable = CType(8, DevComponents.DotNetBar.eButtonColor)
        Me.MinimizeRibbonButtonItem.HelpPath = ""
        Me.MinimizeRibbonButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.MinimizeRibbonButtonItem.Name = "MinimizeRibbonButtonItem"
        Me.MinimizeRibbonButtonItem.PseudoHotKeys = ""
        Me.MinimizeRibbonButtonItem.Text = "Minimize the ribbon"
        '
        'OrganizationButtonItem
        '
        Me.OrganizationButtonItem.ButtonDescription = Nothing
        Me.OrganizationButtonItem.Checked = True
        Me.OrganizationButtonItem.ColorTable = CType(3, DevComponents.DotNetBar.eButtonColor)
        Me.OrganizationButtonItem.CustomColorName = OUTLOOK_COLOR_STYLE_NAME
        Me.OrganizationButtonItem.HelpPath = ""
        Me.OrganizationButtonItem.Image = CType(resources.GetObject("OrganizationButtonItem.Image"), System.Drawing.Image)
        Me.OrganizationButtonItem.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.OrganizationButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.OrganizationButtonItem.Name = "OrganizationButtonItem"
        Me.OrganizationButtonItem.OptionGroup = "navBar"
        Me.OrganizationButtonItem.PseudoHotKeys = ""
        Me.OrganizationButtonItem.Text = "Organization"
        '
        'NavigationPanePanel1
        '
        Me.NavigationPanePanel1.ColorSchemeStyle = CType(4, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.NavigationPanePanel1.Controls.Add(Me.SearchLayoutPanel)
        Me.NavigationPanePanel1.DisabledBackColor = System.Drawing.Color.Empty
        Me.NavigationPanePanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NavigationPanePanel1.Location = New System.Drawing.Point(1, 1)
        Me.NavigationPanePanel1.Name = "NavigationPanePanel1"
        Me.NavigationPanePanel1.Padding = New System.Windows.Forms.Padding(1, 1, 1, 0)
        Me.NavigationPanePanel1.ParentItem = Me.SearchButtonItem
        Me.NavigationPanePanel1.Size = New System.Drawing.Size(312, 532)
        Me.NavigationPanePanel1.TabIndex = 5
        '
        'SearchLayoutPanel
        '
        Me.SearchLayoutPanel.BackColor = System.Drawing.Color.White
        Me.SearchLayoutPanel.ColumnCount = 1
        Me.SearchLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SearchLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SearchLayoutPanel.Location = New System.Drawing.Point(1, 1)
        Me.SearchLayoutPanel.Name = "SearchLayoutPanel"
        Me.SearchLayoutPanel.RowCount = 1
        Me.SearchLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SearchLayoutPanel.Size = New System.Drawing.Size(310, 531)
        Me.SearchLayoutPanel.TabIndex = 0
        '
        'SearchButtonItem
        '
        Me.SearchButtonItem.ButtonDescription = Nothing
        Me.SearchButtonItem.ColorTable = CType(3, DevComponents.DotNetBar.eButtonColor)
        Me.SearchButtonItem.CustomColorName = OUTLOOK_COLOR_STYLE_NAME
        Me.SearchButtonItem.HelpPath = ""
        Me.SearchButtonItem.Image = CType(resources.GetObject("SearchButtonItem.Image"), System.Drawing.Image)
        Me.SearchButtonItem.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.SearchButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.SearchButtonItem.Name = "SearchButtonItem"
        Me.SearchButtonItem.OptionGroup = "navBar"
        Me.SearchButtonItem.PseudoHotKeys = ""
        Me.SearchButtonItem.Text = "Søg"
        '
        'JournalPanel
        '
        Me.JournalPanel.ColorSchemeStyle = CType(4, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.JournalPanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.JournalPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.JournalPanel.Location = New System.Drawing.Point(1, 1)
        Me.JournalPanel.Name = "JournalPanel"
        Me.JournalPanel.Padding = New System.Windows.Forms.Padding(1, 1, 1, 0)
        Me.JournalPanel.ParentItem = Me.JournalButtonItem
        Me.JournalPanel.Size = New System.Drawing.Size(312, 532)
        Me.JournalPanel.TabIndex = 4
        '
        'JournalButtonItem
        '
        Me.JournalButtonItem.ButtonDescription = Nothing
        Me.JournalButtonItem.CustomColorName = OUTLOOK_COLOR_STYLE_NAME
        Me.JournalButtonItem.HelpPath = ""
        Me.JournalButtonItem.Image = CType(resources.GetObject("JournalButtonItem.Image"), System.Drawing.Image)
        Me.JournalButtonItem.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.JournalButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.JournalButtonItem.Name = "JournalButtonItem"
        Me.JournalButtonItem.OptionGroup = "navBar"
        Me.JournalButtonItem.PseudoHotKeys = ""
        Me.JournalButtonItem.Text = "Journal"
        '
        'TaskPanel
        '
        Me.TaskPanel.ColorSchemeStyle = CType(4, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.TaskPanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.TaskPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TaskPanel.Location = New System.Drawing.Point(1, 1)
        Me.TaskPanel.Name = "TaskPanel"
    End Sub

End Class
End Namespace
