Namespace UserInterface.Synonym
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SynonymManager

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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SynonymManager))
        Me.MainRibbonControl = New DevComponents.DotNetBar.RibbonControl()
        Me.MainRibbonPanel = New DevComponents.DotNetBar.RibbonPanel()
        Me.HelpRibbonBar = New DevComponents.DotNetBar.RibbonBar()
        Me.HelpButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.EditRibbonBar = New DevComponents.DotNetBar.RibbonBar()
        Me.NewButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.DeleteButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.RefreshButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.SynonymRibbonTabItem = New DevComponents.DotNetBar.RibbonTabItem()
        Me.MainButtonItem = New DevComponents.DotNetBar.Office2007StartButton()
        Me.ItemContainer1 = New DevComponents.DotNetBar.ItemContainer()
        Me.ItemContainer5 = New DevComponents.DotNetBar.ItemContainer()
        Me.ExitButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.MainNavigationPane = New GartaNia.Client.UserControls.BorderlessNavigationPane()
        Me.NavigationPanePanel = New DevComponents.DotNetBar.NavigationPanePanel()
        Me.SynonymsViewer = New GartaNia.Client.UserInterface.Synonym.SynonymsViewer()
        Me.SynonymsButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.ExpandableSplitter1 = New GartaNia.Client.UserControls.TransparentSplitter()
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.MainRibbonControl.SuspendLayout()
        Me.MainRibbonPanel.SuspendLayout()
        Me.MainNavigationPane.SuspendLayout()
        Me.NavigationPanePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainRibbonControl
        '
        Me.MainRibbonControl.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainRibbonControl.CaptionVisible = True
        Me.MainRibbonControl.Controls.Add(Me.MainRibbonPanel)
        Me.MainRibbonControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.MainRibbonControl.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SynonymRibbonTabItem})
        Me.MainRibbonControl.KeyTipsFont = New System.Drawing.Font("Tahoma", 7.0!)
        Me.MainRibbonControl.Location = New System.Drawing.Point(5, 1)
        Me.MainRibbonControl.Name = "MainRibbonControl"
        Me.MainRibbonControl.Padding = New System.Windows.Forms.Padding(0, 0, 0, 2)
        Me.MainRibbonControl.QuickToolbarItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.MainButtonItem})
        Me.MainRibbonControl.Size = New System.Drawing.Size(944, 162)
        Me.MainRibbonControl.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.MainRibbonControl.SystemText.MaximizeRibbonText = "&Maximize the Ribbon"
        Me.MainRibbonControl.SystemText.MinimizeRibbonText = "Mi&nimize the Ribbon"
        Me.MainRibbonControl.SystemText.QatAddItemText = "&Add to Quick Access Toolbar"
        Me.MainRibbonControl.SystemText.QatCustomizeMenuLabel = "<b>Customize Quick Access Toolbar</b>"
        Me.MainRibbonControl.SystemText.QatCustomizeText = "&Customize Quick Access Toolbar..."
        Me.MainRibbonControl.SystemText.QatDialogAddButton = "&Add >>"
        Me.MainRibbonControl.SystemText.QatDialogCancelButton = "Cancel"
        Me.MainRibbonControl.SystemText.QatDialogCaption = "Customize Quick Access Toolbar"
        Me.MainRibbonControl.SystemText.QatDialogCategoriesLabel = "&Choose commands from:"
        Me.MainRibbonControl.SystemText.QatDialogOkButton = "OK"
        Me.MainRibbonControl.SystemText.QatDialogPlacementCheckbox = "&Place Quick Access Toolbar below the Ribbon"
        Me.MainRibbonControl.SystemText.QatDialogRemoveButton = "&Remove"
        Me.MainRibbonControl.SystemText.QatPlaceAboveRibbonText = "&Place Quick Access Toolbar above the Ribbon"
        Me.MainRibbonControl.SystemText.QatPlaceBelowRibbonText = "&Place Quick Access Toolbar below the Ribbon"
        Me.MainRibbonControl.SystemText.QatRemoveItemText = "&Remove from Quick Access Toolbar"
        Me.MainRibbonControl.TabGroupHeight = 14
        Me.MainRibbonControl.TabIndex = 0
        Me.MainRibbonControl.Text = "RibbonControl1"
        '
        'MainRibbonPanel
        '
        Me.MainRibbonPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.MainRibbonPanel.Controls.Add(Me.HelpRibbonBar)
        Me.MainRibbonPanel.Controls.Add(Me.EditRibbonBar)
        Me.MainRibbonPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainRibbonPanel.Location = New System.Drawing.Point(0, 72)
        Me.MainRibbonPanel.Name = "MainRibbonPanel"
        Me.MainRibbonPanel.Padding = New System.Windows.Forms.Padding(0, 0, 0, 1)
        Me.MainRibbonPanel.Size = New System.Drawing.Size(944, 88)
        '
        '
        '
        Me.MainRibbonPanel.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainRibbonPanel.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainRibbonPanel.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainRibbonPanel.TabIndex = 1
        '
        'HelpRibbonBar
        '
        Me.HelpRibbonBar.AutoOverflowEnabled = True
        Me.HelpRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.HelpRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.HelpRibbonBar.ContainerControlProcessDialogKey = True
        Me.HelpRibbonBar.Dock = System.Windows.Forms.DockStyle.Left
        Me.HelpRibbonBar.DragDropSupport = True
        Me.HelpRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.HelpButtonItem})
        Me.HelpRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.HelpRibbonBar.Location = New System.Drawing.Point(161, 0)
        Me.HelpRibbonBar.Name = "HelpRibbonBar"
        Me.HelpRibbonBar.Size = New System.Drawing.Size(57, 87)
        Me.HelpRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.HelpRibbonBar.TabIndex = 1
        Me.HelpRibbonBar.Text = "Help"
        Me.HelpRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.HelpRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'HelpButtonItem
        '
        Me.HelpButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.HelpButtonItem.Image = My.Resources.Resources.Help2_32x32
        Me.HelpButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.HelpButtonItem.Name = "HelpButtonItem"
        Me.HelpButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F1)
        Me.HelpButtonItem.SubItemsExpandWidth = 14
        Me.HelpButtonItem.Text = "Help"
        Me.HelpButtonItem.Tooltip = "Help"
        '
        'EditRibbonBar
        '
        Me.EditRibbonBar.AutoOverflowEnabled = True
        Me.EditRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EditRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EditRibbonBar.ContainerControlProcessDialogKey = True
        Me.EditRibbonBar.Dock = System.Windows.Forms.DockStyle.Left
        Me.EditRibbonBar.DragDropSupport = True
        Me.EditRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.NewButtonItem, Me.DeleteButtonItem, Me.RefreshButtonItem})
        Me.EditRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.EditRibbonBar.Location = New System.Drawing.Point(0, 0)
        Me.EditRibbonBar.Name = "EditRibbonBar"
        Me.EditRibbonBar.Size = New System.Drawing.Size(161, 87)
        Me.EditRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.EditRibbonBar.TabIndex = 0
        Me.EditRibbonBar.Text = "Edit"
        Me.EditRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EditRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'NewButtonItem
        '
        Me.NewButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.NewButtonItem.Image = My.Resources.Resources.Synonyms_32x32
        Me.NewButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.NewButtonItem.Name = "NewButtonItem"
        Me.NewButtonItem.Text = "&Add"
        '
        'DeleteButtonItem
        '
        Me.DeleteButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.DeleteButtonItem.Image = My.Resources.Resources.Delete_32x32
        Me.DeleteButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.DeleteButtonItem.Name = "DeleteButtonItem"
        Me.DeleteButtonItem.Text = "&Delete"
        Me.DeleteButtonItem.Tooltip = "Delete"
        '
        'RefreshButtonItem
        '
        Me.RefreshButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.RefreshButtonItem.Image = My.Resources.Resources.Refresh_32x32
        Me.RefreshButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.RefreshButtonItem.Name = "RefreshButtonItem"
        Me.RefreshButtonItem.Text = "&Refresh"
        Me.RefreshButtonItem.Tooltip = "Refresh"
        '
        'SynonymRibbonTabItem
        '
        Me.SynonymRibbonTabItem.Checked = True
        Me.SynonymRibbonTabItem.KeyTips = "C"
        Me.SynonymRibbonTabItem.Name = "SynonymRibbonTabItem"
        Me.SynonymRibbonTabItem.Panel = Me.MainRibbonPanel
        Me.SynonymRibbonTabItem.Text = "&Synonyms"
        '
        'MainButtonItem
        '
        Me.MainButtonItem.AutoExpandOnClick = True
        Me.MainButtonItem.CanCustomize = False
        Me.MainButtonItem.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Image
        Me.MainButtonItem.Image = My.Resources.Resources.DotNetBar_24x24
        Me.MainButtonItem.ImagePaddingHorizontal = 2
        Me.MainButtonItem.ImagePaddingVertical = 2
        Me.MainButtonItem.Name = "MainButtonItem"
        Me.MainButtonItem.ShowSubItems = False
        Me.MainButtonItem.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer1})
        Me.MainButtonItem.Text = "GartaNia"
        '
        'ItemContainer1
        '
        '
        '
        '
        Me.ItemContainer1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer1.BackgroundStyle.PaddingBottom = 3
        Me.ItemContainer1.BackgroundStyle.PaddingLeft = 3
        Me.ItemContainer1.BackgroundStyle.PaddingRight = 3
        Me.ItemContainer1.BackgroundStyle.PaddingTop = 8
        Me.ItemContainer1.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer1.Name = "ItemContainer1"
        Me.ItemContainer1.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer5})
        '
        '
        '
        Me.ItemContainer1.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ItemContainer5
        '
        '
        '
        '
        Me.ItemContainer5.BackgroundStyle.BackColorGradientAngle = 90
        Me.ItemContainer5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer5.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Far
        Me.ItemContainer5.Name = "ItemContainer5"
        Me.ItemContainer5.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ExitButtonItem})
        '
        '
        '
        Me.ItemContainer5.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ExitButtonItem
        '
        Me.ExitButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ExitButtonItem.Image = My.Resources.Resources.exit_16x16
        Me.ExitButtonItem.Name = "ExitButtonItem"
        Me.ExitButtonItem.SubItemsExpandWidth = 24
        Me.ExitButtonItem.Text = "E&xit"
        '
        'MainNavigationPane
        '
        Me.MainNavigationPane.Controls.Add(Me.NavigationPanePanel)
        Me.MainNavigationPane.Dock = System.Windows.Forms.DockStyle.Left
        Me.MainNavigationPane.ItemPaddingBottom = 2
        Me.MainNavigationPane.ItemPaddingTop = 2
        Me.MainNavigationPane.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SynonymsButtonItem})
        Me.MainNavigationPane.Location = New System.Drawing.Point(5, 163)
        Me.MainNavigationPane.Name = "MainNavigationPane"
        Me.MainNavigationPane.NavigationBarHeight = 61
        Me.MainNavigationPane.Padding = New System.Windows.Forms.Padding(1)
        Me.MainNavigationPane.Size = New System.Drawing.Size(232, 579)
        Me.MainNavigationPane.Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeMobile2014
        Me.MainNavigationPane.TabIndex = 1
        '
        '
        '
        Me.MainNavigationPane.TitlePanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.MainNavigationPane.TitlePanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.MainNavigationPane.TitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.MainNavigationPane.TitlePanel.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainNavigationPane.TitlePanel.Location = New System.Drawing.Point(1, 1)
        Me.MainNavigationPane.TitlePanel.Name = "panelTitle"
        Me.MainNavigationPane.TitlePanel.Size = New System.Drawing.Size(230, 28)
        Me.MainNavigationPane.TitlePanel.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.MainNavigationPane.TitlePanel.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.MainNavigationPane.TitlePanel.Style.Border = DevComponents.DotNetBar.eBorderType.RaisedInner
        Me.MainNavigationPane.TitlePanel.Style.BorderColor.Color = System.Drawing.Color.Transparent
        Me.MainNavigationPane.TitlePanel.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.MainNavigationPane.TitlePanel.Style.GradientAngle = 90
        Me.MainNavigationPane.TitlePanel.Style.MarginLeft = 4
        Me.MainNavigationPane.TitlePanel.TabIndex = 0
        Me.MainNavigationPane.TitlePanel.Text = "Synonyms"
        '
        'NavigationPanePanel
        '
        Me.NavigationPanePanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.NavigationPanePanel.Controls.Add(Me.SynonymsViewer)
        Me.NavigationPanePanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.NavigationPanePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NavigationPanePanel.Location = New System.Drawing.Point(1, 29)
        Me.NavigationPanePanel.Name = "NavigationPanePanel"
        Me.NavigationPanePanel.ParentItem = Me.SynonymsButtonItem
        Me.NavigationPanePanel.Size = New System.Drawing.Size(230, 488)
        '
        '
        '
        Me.NavigationPanePanel.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.NavigationPanePanel.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.NavigationPanePanel.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground2
        Me.NavigationPanePanel.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.NavigationPanePanel.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.NavigationPanePanel.Style.GradientAngle = 90
        Me.NavigationPanePanel.TabIndex = 2
        '
        'SynonymsViewer
        '
        Me.SynonymsViewer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SynonymsViewer.Location = New System.Drawing.Point(0, 0)
        Me.SynonymsViewer.Name = "SynonymsViewer"
        Me.SynonymsViewer.Padding = New System.Windows.Forms.Padding(3)
        Me.SynonymsViewer.Size = New System.Drawing.Size(230, 488)
        Me.SynonymsViewer.TabIndex = 1
        '
        'SynonymsButtonItem
        '
        Me.SynonymsButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.SynonymsButtonItem.Checked = True
        Me.SynonymsButtonItem.Image = My.Resources.Resources.Synonyms_16x16
        Me.SynonymsButtonItem.Name = "SynonymsButtonItem"
        Me.SynonymsButtonItem.OptionGroup = "navBar"
        Me.SynonymsButtonItem.Text = "Synonyms"
        '
        'ExpandableSplitter1
        '
        Me.ExpandableSplitter1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ExpandableSplitter1.BackColor2 = System.Drawing.Color.Empty
        Me.ExpandableSplitter1.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.None
        Me.ExpandableSplitter1.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.None
        Me.ExpandableSplitter1.ExpandFillColor = System.Drawing.Color.Transparent
        Me.ExpandableSplitter1.ExpandFillColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.None
        Me.ExpandableSplitter1.ExpandLineColor = System.Drawing.Color.Transparent
        Me.ExpandableSplitter1.ExpandLineColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.None
        Me.ExpandableSplitter1.GripDarkColor = System.Drawing.Color.Transparent
        Me.ExpandableSplitter1.GripDarkColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.None
        Me.ExpandableSplitter1.GripLightColor = System.Drawing.Color.Transparent
        Me.ExpandableSplitter1.GripLightColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.None
        Me.ExpandableSplitter1.HotBackColor = System.Drawing.Color.Transparent
        Me.ExpandableSplitter1.HotBackColor2 = System.Drawing.Color.Empty
        Me.ExpandableSplitter1.HotBackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.None
        Me.ExpandableSplitter1.HotBackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.None
        Me.ExpandableSplitter1.HotExpandFillColor = System.Drawing.Color.Transparent
        Me.ExpandableSplitter1.HotExpandFillColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.None
        Me.ExpandableSplitter1.HotExpandLineColor = System.Drawing.Color.Transparent
        Me.ExpandableSplitter1.HotExpandLineColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.None
        Me.ExpandableSplitter1.HotGripDarkColor = System.Drawing.Color.Transparent
        Me.ExpandableSplitter1.HotGripDarkColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.None
        Me.ExpandableSplitter1.HotGripLightColor = System.Drawing.Color.Transparent
        Me.ExpandableSplitter1.HotGripLightColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.None
        Me.ExpandableSplitter1.Location = New System.Drawing.Point(237, 163)
        Me.ExpandableSplitter1.Name = "ExpandableSplitter1"
        Me.ExpandableSplitter1.Size = New System.Drawing.Size(3, 579)
        Me.ExpandableSplitter1.TabIndex = 2
        Me.ExpandableSplitter1.TabStop = False
        Me.ExpandableSplitter1.UseGartaniaExplorerColor = False
        '
        'MainPanel
        '
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainPanel.Location = New System.Drawing.Point(240, 163)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Size = New System.Drawing.Size(709, 579)
        Me.MainPanel.TabIndex = 3
        '
        'SynonymManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(954, 744)
        Me.Controls.Add(Me.MainPanel)
        Me.Controls.Add(Me.ExpandableSplitter1)
        Me.Controls.Add(Me.MainNavigationPane)
        Me.Controls.Add(Me.MainRibbonControl)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(954, 744)
        Me.Name = "SynonymManager"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Synonyms manager"
        Me.MainRibbonControl.ResumeLayout(False)
        Me.MainRibbonControl.PerformLayout()
        Me.MainRibbonPanel.ResumeLayout(False)
        Me.MainNavigationPane.ResumeLayout(False)
        Me.NavigationPanePanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents SynonymsViewer As SynonymsViewer
    Private WithEvents MainRibbonControl As DevComponents.DotNetBar.RibbonControl
    Private WithEvents MainRibbonPanel As DevComponents.DotNetBar.RibbonPanel
    Private WithEvents SynonymRibbonTabItem As DevComponents.DotNetBar.RibbonTabItem
    Private WithEvents ItemContainer1 As DevComponents.DotNetBar.ItemContainer
    Private WithEvents ItemContainer5 As DevComponents.DotNetBar.ItemContainer
    Private WithEvents ExitButtonItem As DevComponents.DotNetBar.ButtonItem
    Private WithEvents EditRibbonBar As DevComponents.DotNetBar.RibbonBar
    Private WithEvents MainNavigationPane As GartaNia.Client.UserControls.BorderlessNavigationPane
    Private WithEvents NavigationPanePanel As DevComponents.DotNetBar.NavigationPanePanel
    Private WithEvents SynonymsButtonItem As DevComponents.DotNetBar.ButtonItem
    Private WithEvents ExpandableSplitter1 As GartaNia.Client.UserControls.TransparentSplitter
    Private WithEvents NewButtonItem As DevComponents.DotNetBar.ButtonItem
    Private WithEvents DeleteButtonItem As DevComponents.DotNetBar.ButtonItem
    Private WithEvents MainButtonItem As DevComponents.DotNetBar.Office2007StartButton
    Private WithEvents RefreshButtonItem As DevComponents.DotNetBar.ButtonItem
    Private WithEvents HelpRibbonBar As DevComponents.DotNetBar.RibbonBar
    Private WithEvents HelpButtonItem As DevComponents.DotNetBar.ButtonItem

End Class
End Namespace
