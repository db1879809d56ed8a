<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportWizardTreeControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.LayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.MainDocumentExplorer = New GartaNia.Client.UserInterface.OU.DocumentExplorer()
        Me.SelectionInfoLabel = New DevComponents.DotNetBar.LabelX()
        Me.SelectionsTree = New DevComponents.AdvTree.AdvTree()
        Me.ShortcutColumn = New DevComponents.AdvTree.ColumnHeader()
        Me.NameColumn = New DevComponents.AdvTree.ColumnHeader()
        Me.PathColumn = New DevComponents.AdvTree.ColumnHeader()
        Me.NodeConnector1 = New DevComponents.AdvTree.NodeConnector()
        Me.ElementStyle1 = New DevComponents.DotNetBar.ElementStyle()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LastRebuildInfoLabel = New System.Windows.Forms.Label()
        Me.IWTCRibbonBar = New DevComponents.DotNetBar.RibbonBar()
        Me.ButtonItemContainer = New DevComponents.DotNetBar.ItemContainer()
        Me.DummyItemContainer = New DevComponents.DotNetBar.ItemContainer()
        Me.SearchItemContainer = New DevComponents.DotNetBar.ItemContainer()
        Me.FileControlContainerItem = New DevComponents.DotNetBar.ControlContainerItem()
        Me.ContactControlContainerItem = New DevComponents.DotNetBar.ControlContainerItem()
        Me.FileLocationTreeView = New GartaNia.Client.UI.GartaniaTreeView.FileLocationTreeView()
        Me.SearchedContactsNode = New DevComponents.AdvTree.Node()
        Me.SearchedProjectsNode = New DevComponents.AdvTree.Node()
        Me.EmailInfoControl = New GartaNia.Client.Common.ImportWizardEmailInfoControl()
        Me.ButtonItem1 = New DevComponents.DotNetBar.ButtonItem()
        Me.WarningLabel = New DevComponents.DotNetBar.LabelX()
        Me.OuFolderCreateButtonItem = New GartaNia.Client.GartaNiaRibbonButton()
        Me.FileCreateToolStripButton = New GartaNia.Client.GartaNiaRibbonButton()
        Me.NewFolderButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.FileFolderCreateToolStripButton = New GartaNia.Client.GartaNiaRibbonButton()
        Me.MediaFolderCreateToolStripButton = New GartaNia.Client.GartaNiaRibbonButton()
        Me.EmailFolderCreateToolStripButton = New GartaNia.Client.GartaNiaRibbonButton()
        Me.PropertiesButtonItem = New GartaNia.Client.GartaNiaRibbonButton()
        Me.LayoutPanel.SuspendLayout()
        CType(Me.SelectionsTree, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.FileLocationTreeView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LayoutPanel
        '
        Me.LayoutPanel.ColumnCount = 2
        Me.LayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.LayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.LayoutPanel.Controls.Add(Me.WarningLabel, 0, 6)
        Me.LayoutPanel.Controls.Add(Me.MainDocumentExplorer, 1, 3)
        Me.LayoutPanel.Controls.Add(Me.SelectionInfoLabel, 0, 4)
        Me.LayoutPanel.Controls.Add(Me.SelectionsTree, 0, 5)
        Me.LayoutPanel.Controls.Add(Me.Panel1, 0, 0)
        Me.LayoutPanel.Controls.Add(Me.IWTCRibbonBar, 0, 1)
        Me.LayoutPanel.Controls.Add(Me.FileLocationTreeView, 0, 3)
        Me.LayoutPanel.Controls.Add(Me.EmailInfoControl, 0, 2)
        Me.LayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.LayoutPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.LayoutPanel.Name = "LayoutPanel"
        Me.LayoutPanel.RowCount = 7
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LayoutPanel.Size = New System.Drawing.Size(881, 660)
        Me.LayoutPanel.TabIndex = 12
        '
        'MainDocumentExplorer
        '
        Me.MainDocumentExplorer.CanGenerateEvent = True
        Me.MainDocumentExplorer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainDocumentExplorer.FileStatusId = 0
        Me.MainDocumentExplorer.FolderType = GartaNia.Fundamentals.Model.FileFolder.FolderTypes.Undefined
        Me.MainDocumentExplorer.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.MainDocumentExplorer.IsClickedOnFreeSpace = False
        Me.MainDocumentExplorer.IsOpenedFromFavouriteTab = False
        Me.MainDocumentExplorer.LastRow = -1
        Me.MainDocumentExplorer.Location = New System.Drawing.Point(441, 124)
        Me.MainDocumentExplorer.Margin = New System.Windows.Forms.Padding(1, 0, 3, 0)
        Me.MainDocumentExplorer.Name = "MainDocumentExplorer"
        Me.MainDocumentExplorer.NameCellEditor = Nothing
        Me.MainDocumentExplorer.NodeName = Nothing
        Me.MainDocumentExplorer.NodeTitle = Nothing
        Me.MainDocumentExplorer.OUItemList = Nothing
        Me.MainDocumentExplorer.ParentNodeType = GartaNia.Fundamentals.Enums.NodeType.TreeNull
        Me.MainDocumentExplorer.PathHintEnabled = False
        Me.MainDocumentExplorer.Size = New System.Drawing.Size(437, 372)
        Me.MainDocumentExplorer.TabIndex = 4
        Me.MainDocumentExplorer.TreeType = GartaNia.Fundamentals.Enums.TreeType.Undefined
        '
        'SelectionInfoLabel
        '
        Me.SelectionInfoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SelectionInfoLabel.AutoSize = True
        Me.SelectionInfoLabel.BackColor = System.Drawing.Color.Transparent
        Me.SelectionInfoLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LayoutPanel.SetColumnSpan(Me.SelectionInfoLabel, 2)
        Me.SelectionInfoLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SelectionInfoLabel.Location = New System.Drawing.Point(3, 499)
        Me.SelectionInfoLabel.Name = "SelectionInfoLabel"
        Me.SelectionInfoLabel.Size = New System.Drawing.Size(101, 18)
        Me.SelectionInfoLabel.TabIndex = 3
        Me.SelectionInfoLabel.Text = "!Selected locations"
        Me.SelectionInfoLabel.WordWrap = True
        '
        'SelectionsTree
        '
        Me.SelectionsTree.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.SelectionsTree.AllowExternalDrop = False
        Me.SelectionsTree.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SelectionsTree.BackColor = System.Drawing.SystemColors.Window
        Me.SelectionsTree.BackgroundStyle.Class = "TreeBorderKey"
        Me.SelectionsTree.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SelectionsTree.Columns.Add(Me.ShortcutColumn)
        Me.SelectionsTree.Columns.Add(Me.NameColumn)
        Me.SelectionsTree.Columns.Add(Me.PathColumn)
        Me.LayoutPanel.SetColumnSpan(Me.SelectionsTree, 2)
        Me.SelectionsTree.ColumnsVisible = False
        Me.SelectionsTree.DragDropEnabled = False
        Me.SelectionsTree.ExpandWidth = 0
        Me.SelectionsTree.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.SelectionsTree.Location = New System.Drawing.Point(3, 523)
        Me.SelectionsTree.Name = "SelectionsTree"
        Me.SelectionsTree.NodesConnector = Me.NodeConnector1
        Me.SelectionsTree.NodeStyle = Me.ElementStyle1
        Me.SelectionsTree.PathSeparator = ";"
        Me.SelectionsTree.Size = New System.Drawing.Size(875, 108)
        Me.SelectionsTree.Styles.Add(Me.ElementStyle1)
        Me.SelectionsTree.TabIndex = 4
        Me.SelectionsTree.Text = "AdvTree1"
        '
        'ShortcutColumn
        '
        Me.ShortcutColumn.Name = "ShortcutColumn"
        Me.ShortcutColumn.StretchToFill = True
        Me.ShortcutColumn.Width.Absolute = 20
        '
        'NameColumn
        '
        Me.NameColumn.MinimumWidth = 200
        Me.NameColumn.Name = "NameColumn"
        Me.NameColumn.Width.Absolute = 250
        '
        'PathColumn
        '
        Me.PathColumn.ColumnName = "PathColumn"
        Me.PathColumn.DataFieldName = "PathToSelectedNode"
        Me.PathColumn.Name = "PathColumn"
        Me.PathColumn.StretchToFill = True
        Me.PathColumn.Width.Absolute = 150
        '
        'NodeConnector1
        '
        Me.NodeConnector1.LineColor = System.Drawing.SystemColors.ControlText
        '
        'ElementStyle1
        '
        Me.ElementStyle1.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle1.Name = "ElementStyle1"
        Me.ElementStyle1.TextColor = System.Drawing.SystemColors.ControlText
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LayoutPanel.SetColumnSpan(Me.Panel1, 2)
        Me.Panel1.Controls.Add(Me.LastRebuildInfoLabel)
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(875, 69)
        Me.Panel1.TabIndex = 6
        Me.Panel1.Visible = False
        '
        'LastRebuildInfoLabel
        '
        Me.LastRebuildInfoLabel.AutoSize = True
        Me.LastRebuildInfoLabel.Location = New System.Drawing.Point(0, 0)
        Me.LastRebuildInfoLabel.Name = "LastRebuildInfoLabel"
        Me.LastRebuildInfoLabel.Size = New System.Drawing.Size(143, 30)
        Me.LastRebuildInfoLabel.TabIndex = 14
        Me.LastRebuildInfoLabel.Text = "Info for debug mode only" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Last rebuild of ..."
        Me.LastRebuildInfoLabel.Visible = False
        '
        'IWTCRibbonBar
        '
        Me.IWTCRibbonBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.IWTCRibbonBar.AutoOverflowEnabled = False
        Me.IWTCRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.IWTCRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LayoutPanel.SetColumnSpan(Me.IWTCRibbonBar, 2)
        Me.IWTCRibbonBar.ContainerControlProcessDialogKey = True
        Me.IWTCRibbonBar.DragDropSupport = True
        Me.IWTCRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemContainer, Me.DummyItemContainer, Me.SearchItemContainer})
        Me.IWTCRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.IWTCRibbonBar.Location = New System.Drawing.Point(3, 75)
        Me.IWTCRibbonBar.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.IWTCRibbonBar.Name = "IWTCRibbonBar"
        Me.IWTCRibbonBar.Size = New System.Drawing.Size(878, 29)
        Me.IWTCRibbonBar.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.IWTCRibbonBar.TabIndex = 8
        Me.IWTCRibbonBar.Text = "RibbonBar1"
        Me.IWTCRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.IWTCRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.IWTCRibbonBar.TitleVisible = False
        '
        'ButtonItemContainer
        '
        Me.ButtonItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ButtonItemContainer.Name = "ButtonItemContainer"
        Me.ButtonItemContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.OuFolderCreateButtonItem, Me.FileCreateToolStripButton, Me.NewFolderButtonItem, Me.PropertiesButtonItem})
        Me.ButtonItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ButtonItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'DummyItemContainer
        '
        Me.DummyItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DummyItemContainer.Name = "DummyItemContainer"
        Me.DummyItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DummyItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'SearchItemContainer
        '
        Me.SearchItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchItemContainer.Name = "SearchItemContainer"
        Me.SearchItemContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.FileControlContainerItem, Me.ContactControlContainerItem})
        Me.SearchItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'FileControlContainerItem
        '
        Me.FileControlContainerItem.AllowItemResize = True
        Me.FileControlContainerItem.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.FileControlContainerItem.Name = "FileControlContainerItem"
        Me.FileControlContainerItem.Text = "File"
        '
        'ContactControlContainerItem
        '
        Me.ContactControlContainerItem.AllowItemResize = True
        Me.ContactControlContainerItem.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ContactControlContainerItem.Name = "ContactControlContainerItem"
        Me.ContactControlContainerItem.Text = "Contact"
        '
        'FileLocationTreeView
        '
        Me.FileLocationTreeView.AreEventsAllowed = True
        Me.FileLocationTreeView.BackColor = System.Drawing.SystemColors.Window
        Me.FileLocationTreeView.BackgroundStyle.Class = "TreeBorderKey"
        Me.FileLocationTreeView.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FileLocationTreeView.CrumbBar = Nothing
        Me.FileLocationTreeView.CurrentContextMenu = Nothing
        Me.FileLocationTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileLocationTreeView.DragDropEnabled = False
        Me.FileLocationTreeView.DragDropNodeCopyEnabled = False
        Me.FileLocationTreeView.ExpandButtonType = CType(3, DevComponents.AdvTree.eExpandButtonType)
        Me.FileLocationTreeView.ExpandWidth = 14
        Me.FileLocationTreeView.FormattingEnabled = True
        Me.FileLocationTreeView.HideSelection = True
        Me.FileLocationTreeView.Indent = 7
        Me.FileLocationTreeView.IsDailyMailAllowed = False
        Me.FileLocationTreeView.IsStylesSupported = True
        Me.FileLocationTreeView.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.FileLocationTreeView.Location = New System.Drawing.Point(3, 124)
        Me.FileLocationTreeView.Margin = New System.Windows.Forms.Padding(3, 0, 1, 0)
        Me.FileLocationTreeView.Name = "FileLocationTreeView"
        Me.FileLocationTreeView.NodeIsFound = False
        Me.FileLocationTreeView.NodeIsSearchResult = False
        Me.FileLocationTreeView.Nodes.AddRange(New DevComponents.AdvTree.Node() {Me.SearchedContactsNode, Me.SearchedProjectsNode})
        Me.FileLocationTreeView.ParentId = 0
        Me.FileLocationTreeView.ParentType = GartaNia.Fundamentals.Enums.NodeType.TreeNull
        Me.FileLocationTreeView.PathSeparator = ";"
        Me.FileLocationTreeView.SearchText = Nothing
        Me.FileLocationTreeView.SelectionBox = False
        Me.FileLocationTreeView.SelectionBoxStyle = CType(0, DevComponents.AdvTree.eSelectionStyle)
        Me.FileLocationTreeView.ShowCheckBoxes = True
        Me.FileLocationTreeView.ShowFileShortCuts = False
        Me.FileLocationTreeView.Size = New System.Drawing.Size(436, 372)
        Me.FileLocationTreeView.SkipPermissions = False
        Me.FileLocationTreeView.SkipVirtualRootNode = False
        Me.FileLocationTreeView.SupportOutlookScroll = False
        Me.FileLocationTreeView.TabIndex = 3
        '
        'SearchedContactsNode
        '
        Me.SearchedContactsNode.Name = "SearchedContactsNode"
        '
        'SearchedProjectsNode
        '
        Me.SearchedProjectsNode.Name = "SearchedProjectsNode"
        '
        'EmailInfoControl
        '
        Me.EmailInfoControl.AutoSize = True
        Me.EmailInfoControl.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.EmailInfoControl.BackColor = System.Drawing.Color.Transparent
        Me.LayoutPanel.SetColumnSpan(Me.EmailInfoControl, 2)
        Me.EmailInfoControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EmailInfoControl.Location = New System.Drawing.Point(0, 104)
        Me.EmailInfoControl.Margin = New System.Windows.Forms.Padding(0)
        Me.EmailInfoControl.Name = "EmailInfoControl"
        Me.EmailInfoControl.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.EmailInfoControl.Size = New System.Drawing.Size(881, 20)
        Me.EmailInfoControl.TabIndex = 9
        '
        'ButtonItem1
        '
        Me.ButtonItem1.Name = "ButtonItem1"
        Me.ButtonItem1.Text = "ButtonItem1"
        '
        'WarningLabel
        '
        Me.WarningLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WarningLabel.AutoSize = True
        Me.WarningLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LayoutPanel.SetColumnSpan(Me.WarningLabel, 2)
        Me.WarningLabel.Image = My.Resources.Resources.ErrorProvider_16x16
        Me.WarningLabel.Location = New System.Drawing.Point(3, 637)
        Me.WarningLabel.Name = "WarningLabel"
        Me.WarningLabel.Size = New System.Drawing.Size(246, 20)
        Me.WarningLabel.TabIndex = 5
        Me.WarningLabel.Text = "!Please select at least one original location"
        Me.WarningLabel.WordWrap = True
        '
        'OuFolderCreateButtonItem
        '
        Me.OuFolderCreateButtonItem.ButtonDescription = Nothing
        Me.OuFolderCreateButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.OuFolderCreateButtonItem.HelpPath = Nothing
        Me.OuFolderCreateButtonItem.Image = My.Resources.Resources.Cabinet_16x16
        Me.OuFolderCreateButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.OuFolderCreateButtonItem.Name = "OuFolderCreateButtonItem"
        Me.OuFolderCreateButtonItem.PseudoHotKeys = ""
        Me.OuFolderCreateButtonItem.Text = "!Archive cabinet"
        '
        'FileCreateToolStripButton
        '
        Me.FileCreateToolStripButton.ButtonDescription = Nothing
        Me.FileCreateToolStripButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.FileCreateToolStripButton.HelpPath = Nothing
        Me.FileCreateToolStripButton.Image = My.Resources.Resources.FolderClosed_16x16
        Me.FileCreateToolStripButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.FileCreateToolStripButton.Name = "FileCreateToolStripButton"
        Me.FileCreateToolStripButton.PseudoHotKeys = ""
        Me.FileCreateToolStripButton.Text = "New file"
        '
        'NewFolderButtonItem
        '
        Me.NewFolderButtonItem.AutoExpandOnClick = True
        Me.NewFolderButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.NewFolderButtonItem.Image = My.Resources.Resources.FolderWithDoc_16x16
        Me.NewFolderButtonItem.Name = "NewFolderButtonItem"
        Me.NewFolderButtonItem.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.FileFolderCreateToolStripButton, Me.MediaFolderCreateToolStripButton, Me.EmailFolderCreateToolStripButton})
        Me.NewFolderButtonItem.Text = "!New folder"
        '
        'FileFolderCreateToolStripButton
        '
        Me.FileFolderCreateToolStripButton.ButtonDescription = Nothing
        Me.FileFolderCreateToolStripButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.FileFolderCreateToolStripButton.HelpPath = Nothing
        Me.FileFolderCreateToolStripButton.Image = My.Resources.Resources.FolderWithDoc_16x16
        Me.FileFolderCreateToolStripButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.FileFolderCreateToolStripButton.Name = "FileFolderCreateToolStripButton"
        Me.FileFolderCreateToolStripButton.PseudoHotKeys = ""
        Me.FileFolderCreateToolStripButton.Text = "New file folder"
        '
        'MediaFolderCreateToolStripButton
        '
        Me.MediaFolderCreateToolStripButton.ButtonDescription = Nothing
        Me.MediaFolderCreateToolStripButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.MediaFolderCreateToolStripButton.HelpPath = Nothing
        Me.MediaFolderCreateToolStripButton.Image = My.Resources.Resources.MediaFolder_16x16
        Me.MediaFolderCreateToolStripButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.MediaFolderCreateToolStripButton.Name = "MediaFolderCreateToolStripButton"
        Me.MediaFolderCreateToolStripButton.PseudoHotKeys = ""
        Me.MediaFolderCreateToolStripButton.Text = "!New media folder"
        '
        'EmailFolderCreateToolStripButton
        '
        Me.EmailFolderCreateToolStripButton.ButtonDescription = Nothing
        Me.EmailFolderCreateToolStripButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.EmailFolderCreateToolStripButton.HelpPath = Nothing
        Me.EmailFolderCreateToolStripButton.Image = My.Resources.Resources.email_folder_16x16
        Me.EmailFolderCreateToolStripButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.EmailFolderCreateToolStripButton.Name = "EmailFolderCreateToolStripButton"
        Me.EmailFolderCreateToolStripButton.PseudoHotKeys = ""
        Me.EmailFolderCreateToolStripButton.Text = "!New e-mail folder"
        '
        'PropertiesButtonItem
        '
        Me.PropertiesButtonItem.ButtonDescription = Nothing
        Me.PropertiesButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.PropertiesButtonItem.HelpPath = Nothing
        Me.PropertiesButtonItem.Image = My.Resources.Resources.Properties_16x16
        Me.PropertiesButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.PropertiesButtonItem.Name = "PropertiesButtonItem"
        Me.PropertiesButtonItem.PseudoHotKeys = ""
        Me.PropertiesButtonItem.Text = "Properties"
        '
        'ImportWizardTreeControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.LayoutPanel)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ImportWizardTreeControl"
        Me.Size = New System.Drawing.Size(881, 660)
        Me.LayoutPanel.ResumeLayout(False)
        Me.LayoutPanel.PerformLayout()
        CType(Me.SelectionsTree, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.FileLocationTreeView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FileCreateToolStripButton As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents FileFolderCreateToolStripButton As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents PropertiesButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents NodeConnector1 As DevComponents.AdvTree.NodeConnector
    Friend WithEvents ElementStyle1 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents LastRebuildInfoLabel As System.Windows.Forms.Label
    Private WithEvents OuFolderCreateButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Private WithEvents SelectionInfoLabel As DevComponents.DotNetBar.LabelX
    Private WithEvents SelectionsTree As DevComponents.AdvTree.AdvTree
    Private WithEvents NameColumn As DevComponents.AdvTree.ColumnHeader
    Private WithEvents PathColumn As DevComponents.AdvTree.ColumnHeader
    Private WithEvents ShortcutColumn As DevComponents.AdvTree.ColumnHeader
    Private WithEvents WarningLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents EmailFolderCreateToolStripButton As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents NewFolderButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItem1 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents MainDocumentExplorer As GartaNia.Client.UserInterface.OU.DocumentExplorer
    Friend WithEvents IWTCRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ButtonItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents DummyItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents SearchItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents FileControlContainerItem As DevComponents.DotNetBar.ControlContainerItem
    Friend WithEvents ContactControlContainerItem As DevComponents.DotNetBar.ControlContainerItem
    Private WithEvents FileLocationTreeView As GartaNia.Client.UI.GartaniaTreeView.FileLocationTreeView
    Private WithEvents SearchedContactsNode As DevComponents.AdvTree.Node
    Private WithEvents SearchedProjectsNode As DevComponents.AdvTree.Node
    Friend WithEvents EmailInfoControl As ImportWizardEmailInfoControl
    Friend WithEvents MediaFolderCreateToolStripButton As GartaNia.Client.GartaNiaRibbonButton
End Class
