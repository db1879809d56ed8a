<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ManagementStudio
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ManagementStudio))
        Me.MainRibbonControl = New DevComponents.DotNetBar.RibbonControl()
        Me.RibbonPanel2 = New DevComponents.DotNetBar.RibbonPanel()
        Me.ExportImportRibbonBar = New DevComponents.DotNetBar.RibbonBar()
        Me.ItemContainer9 = New DevComponents.DotNetBar.ItemContainer()
        Me.ExportWorkflowButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.ImportWorkflowButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.MigrateButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer8 = New DevComponents.DotNetBar.ItemContainer()
        Me.ManageRelatedTypesButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.WorkflowMainRibbonBar = New DevComponents.DotNetBar.RibbonBar()
        Me.ItemContainer1 = New DevComponents.DotNetBar.ItemContainer()
        Me.NewWorkflowButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.CopyWorkflowButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.DeleteWorkflowButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer4 = New DevComponents.DotNetBar.ItemContainer()
        Me.EditWorkflowButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.EditPropertiesButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.StudioPermissionsButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.MainRibbonPanel = New DevComponents.DotNetBar.RibbonPanel()
        Me.MonitorActionsRibbonBar = New DevComponents.DotNetBar.RibbonBar()
        Me.MonitorActionsItemContainer = New DevComponents.DotNetBar.ItemContainer()
        Me.MonitorLocateButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.MonitorInstanceRibbonBar = New DevComponents.DotNetBar.RibbonBar()
        Me.ItemContainer10 = New DevComponents.DotNetBar.ItemContainer()
        Me.MonitorAbortButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.MonitorTrackingInfoButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.MonitorDeleteTrackingInfoButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.MonitorStandardRibbonBar = New DevComponents.DotNetBar.RibbonBar()
        Me.ItemContainer11 = New DevComponents.DotNetBar.ItemContainer()
        Me.MonitorEventsToBeSentButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.MonitorEventsToBeSentAllButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.MonitorErrorButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.MonitorStartStopRibbonBar = New DevComponents.DotNetBar.RibbonBar()
        Me.StartStopItemContainer = New DevComponents.DotNetBar.ItemContainer()
        Me.StartButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.StopButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.RefreshButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.RibbonPanel3 = New DevComponents.DotNetBar.RibbonPanel()
        Me.EventManagerMainRibbonBar = New DevComponents.DotNetBar.RibbonBar()
        Me.EventManagerUndoButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.EventManagerSaveButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.MonitorRibbonTabItem = New DevComponents.DotNetBar.RibbonTabItem()
        Me.StudioRibbonTabItem = New DevComponents.DotNetBar.RibbonTabItem()
        Me.EventManagerRibbonTabItem = New DevComponents.DotNetBar.RibbonTabItem()
        Me.Office2007StartButton = New DevComponents.DotNetBar.Office2007StartButton()
        Me.ItemContainer2 = New DevComponents.DotNetBar.ItemContainer()
        Me.ItemContainer3 = New DevComponents.DotNetBar.ItemContainer()
        Me.ItemContainer7 = New DevComponents.DotNetBar.ItemContainer()
        Me.ExitButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.QatCustomizeItem1 = New DevComponents.DotNetBar.QatCustomizeItem()
        Me.MainStyleManager = New DevComponents.DotNetBar.StyleManager(Me.components)
        Me.MainContainerPanelEx = New DevComponents.DotNetBar.PanelEx()
        Me.Timer = New System.Windows.Forms.Timer(Me.components)
        Me.LicenseCheckTimer = New System.Windows.Forms.Timer(Me.components)
        Me.MainNavigationPane = New DevComponents.DotNetBar.NavigationPane()
        Me.MonitorNavigationPanePanel = New DevComponents.DotNetBar.NavigationPanePanel()
        Me.MonitorButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.StudioNavigationPanePanel = New DevComponents.DotNetBar.NavigationPanePanel()
        Me.StudioButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.EventManagerNavigationPanePanel = New DevComponents.DotNetBar.NavigationPanePanel()
        Me.EventManagerButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.ExpandableSplitter1 = New DevComponents.DotNetBar.ExpandableSplitter()
        Me.AboutButtonItem = New GartaNia.Client.GartaNiaRibbonButton()
        Me.MainRibbonControl.SuspendLayout()
        Me.RibbonPanel2.SuspendLayout()
        Me.MainRibbonPanel.SuspendLayout()
        Me.RibbonPanel3.SuspendLayout()
        Me.MainNavigationPane.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainRibbonControl
        '
        '
        '
        '
        Me.MainRibbonControl.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainRibbonControl.CaptionVisible = True
        Me.MainRibbonControl.Controls.Add(Me.RibbonPanel2)
        Me.MainRibbonControl.Controls.Add(Me.MainRibbonPanel)
        Me.MainRibbonControl.Controls.Add(Me.RibbonPanel3)
        Me.MainRibbonControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.MainRibbonControl.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.MonitorRibbonTabItem, Me.StudioRibbonTabItem, Me.EventManagerRibbonTabItem})
        Me.MainRibbonControl.KeyTipsFont = New System.Drawing.Font("Tahoma", 7.0!)
        Me.MainRibbonControl.Location = New System.Drawing.Point(5, 1)
        Me.MainRibbonControl.Name = "MainRibbonControl"
        Me.MainRibbonControl.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.MainRibbonControl.QuickToolbarItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.Office2007StartButton, Me.QatCustomizeItem1})
        Me.MainRibbonControl.Size = New System.Drawing.Size(1070, 170)
        Me.MainRibbonControl.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        '
        '
        '
        Me.MainRibbonControl.SystemText.MaximizeRibbonText = "@General_MaximizeRibbon"
        Me.MainRibbonControl.SystemText.MinimizeRibbonText = "@General_MinimizeRibbon"
        Me.MainRibbonControl.SystemText.QatAddItemText = "@General_AddToQuickAccessToolbar"
        Me.MainRibbonControl.SystemText.QatCustomizeMenuLabel = "@General_CustomizeQuickAccessToolbar"
        Me.MainRibbonControl.SystemText.QatCustomizeText = "@General_CustomizeQuickAccessToolbar"
        Me.MainRibbonControl.SystemText.QatDialogAddButton = "@Usersettings_Add"
        Me.MainRibbonControl.SystemText.QatDialogCancelButton = "@General_Cancel"
        Me.MainRibbonControl.SystemText.QatDialogCaption = "@General_CustomizeQuickAccessToolbar"
        Me.MainRibbonControl.SystemText.QatDialogCategoriesLabel = "@Usersettings_ChooseCommands"
        Me.MainRibbonControl.SystemText.QatDialogOkButton = "@General_OK"
        Me.MainRibbonControl.SystemText.QatDialogPlacementCheckbox = "@General_PlaceQATBelowRibbon"
        Me.MainRibbonControl.SystemText.QatDialogRemoveButton = "@Usersettings_Remove"
        Me.MainRibbonControl.SystemText.QatPlaceAboveRibbonText = "@General_PlaceQATAboveRibbon"
        Me.MainRibbonControl.SystemText.QatPlaceBelowRibbonText = "@General_PlaceQATBelowRibbon"
        Me.MainRibbonControl.SystemText.QatRemoveItemText = ""
        Me.MainRibbonControl.TabGroupHeight = 14
        Me.MainRibbonControl.TabIndex = 0
        Me.MainRibbonControl.Text = "RibbonControl1"
        Me.MainRibbonControl.UseCustomizeDialog = False
        '
        'RibbonPanel2
        '
        Me.RibbonPanel2.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.RibbonPanel2.Controls.Add(Me.ExportImportRibbonBar)
        Me.RibbonPanel2.Controls.Add(Me.WorkflowMainRibbonBar)
        Me.RibbonPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RibbonPanel2.Location = New System.Drawing.Point(0, 56)
        Me.RibbonPanel2.Name = "RibbonPanel2"
        Me.RibbonPanel2.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.RibbonPanel2.Size = New System.Drawing.Size(1070, 111)
        '
        '
        '
        Me.RibbonPanel2.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.RibbonPanel2.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.RibbonPanel2.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonPanel2.TabIndex = 2
        '
        'ExportImportRibbonBar
        '
        Me.ExportImportRibbonBar.AutoOverflowEnabled = True
        '
        '
        '
        Me.ExportImportRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.ExportImportRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ExportImportRibbonBar.ContainerControlProcessDialogKey = True
        Me.ExportImportRibbonBar.Dock = System.Windows.Forms.DockStyle.Left
        Me.ExportImportRibbonBar.DragDropSupport = True
        Me.ExportImportRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer9, Me.ItemContainer8})
        Me.ExportImportRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ExportImportRibbonBar.Location = New System.Drawing.Point(203, 0)
        Me.ExportImportRibbonBar.MinimumSize = New System.Drawing.Size(92, 0)
        Me.ExportImportRibbonBar.Name = "ExportImportRibbonBar"
        Me.ExportImportRibbonBar.Size = New System.Drawing.Size(298, 108)
        Me.ExportImportRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.ExportImportRibbonBar.TabIndex = 4
        Me.ExportImportRibbonBar.Text = "Import/Export"
        '
        '
        '
        Me.ExportImportRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.ExportImportRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ItemContainer9
        '
        '
        '
        '
        Me.ItemContainer9.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer9.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer9.Name = "ItemContainer9"
        Me.ItemContainer9.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ExportWorkflowButtonItem, Me.ImportWorkflowButtonItem, Me.MigrateButtonItem})
        '
        '
        '
        Me.ItemContainer9.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.ItemContainer9.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ExportWorkflowButtonItem
        '
        Me.ExportWorkflowButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ExportWorkflowButtonItem.Image = My.Resources.Resources.Export_16x16
        Me.ExportWorkflowButtonItem.Name = "ExportWorkflowButtonItem"
        Me.ExportWorkflowButtonItem.Text = "Export"
        '
        'ImportWorkflowButtonItem
        '
        Me.ImportWorkflowButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ImportWorkflowButtonItem.Image = My.Resources.Resources.import1_16x16
        Me.ImportWorkflowButtonItem.Name = "ImportWorkflowButtonItem"
        Me.ImportWorkflowButtonItem.Text = "Import"
        '
        'MigrateButtonItem
        '
        Me.MigrateButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.MigrateButtonItem.Image = My.Resources.Resources.Move_16x16
        Me.MigrateButtonItem.Name = "MigrateButtonItem"
        Me.MigrateButtonItem.Text = "!Migrate"
        '
        'ItemContainer8
        '
        '
        '
        '
        Me.ItemContainer8.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer8.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer8.Name = "ItemContainer8"
        Me.ItemContainer8.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ManageRelatedTypesButtonItem})
        '
        '
        '
        Me.ItemContainer8.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.ItemContainer8.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ManageRelatedTypesButtonItem
        '
        Me.ManageRelatedTypesButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ManageRelatedTypesButtonItem.Image = My.Resources.Resources.SelectItems_16x16
        Me.ManageRelatedTypesButtonItem.Name = "ManageRelatedTypesButtonItem"
        Me.ManageRelatedTypesButtonItem.Text = "Manage document types"
        '
        'WorkflowMainRibbonBar
        '
        Me.WorkflowMainRibbonBar.AutoOverflowEnabled = True
        '
        '
        '
        Me.WorkflowMainRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.WorkflowMainRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WorkflowMainRibbonBar.ContainerControlProcessDialogKey = True
        Me.WorkflowMainRibbonBar.Dock = System.Windows.Forms.DockStyle.Left
        Me.WorkflowMainRibbonBar.DragDropSupport = True
        Me.WorkflowMainRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer1, Me.ItemContainer4})
        Me.WorkflowMainRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.WorkflowMainRibbonBar.Location = New System.Drawing.Point(3, 0)
        Me.WorkflowMainRibbonBar.Name = "WorkflowMainRibbonBar"
        Me.WorkflowMainRibbonBar.Size = New System.Drawing.Size(200, 108)
        Me.WorkflowMainRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.WorkflowMainRibbonBar.TabIndex = 3
        Me.WorkflowMainRibbonBar.Text = "Main"
        '
        '
        '
        Me.WorkflowMainRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.WorkflowMainRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ItemContainer1
        '
        '
        '
        '
        Me.ItemContainer1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer1.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.ItemContainer1.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer1.Name = "ItemContainer1"
        Me.ItemContainer1.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.NewWorkflowButtonItem, Me.CopyWorkflowButtonItem, Me.DeleteWorkflowButtonItem})
        '
        '
        '
        Me.ItemContainer1.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.ItemContainer1.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'NewWorkflowButtonItem
        '
        Me.NewWorkflowButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.NewWorkflowButtonItem.Image = My.Resources.Resources.Plus_16x16
        Me.NewWorkflowButtonItem.Name = "NewWorkflowButtonItem"
        Me.NewWorkflowButtonItem.Text = "&New workflow"
        '
        'CopyWorkflowButtonItem
        '
        Me.CopyWorkflowButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.CopyWorkflowButtonItem.Image = My.Resources.Resources.Copy_16x16
        Me.CopyWorkflowButtonItem.Name = "CopyWorkflowButtonItem"
        Me.CopyWorkflowButtonItem.Text = "Create a &copy"
        '
        'DeleteWorkflowButtonItem
        '
        Me.DeleteWorkflowButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.DeleteWorkflowButtonItem.Image = My.Resources.Resources.Delete_16x16
        Me.DeleteWorkflowButtonItem.Name = "DeleteWorkflowButtonItem"
        Me.DeleteWorkflowButtonItem.Text = "Delete"
        '
        'ItemContainer4
        '
        '
        '
        '
        Me.ItemContainer4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer4.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.ItemContainer4.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer4.Name = "ItemContainer4"
        Me.ItemContainer4.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.EditWorkflowButtonItem, Me.EditPropertiesButtonItem, Me.StudioPermissionsButtonItem})
        '
        '
        '
        Me.ItemContainer4.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.ItemContainer4.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'EditWorkflowButtonItem
        '
        Me.EditWorkflowButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.EditWorkflowButtonItem.Image = My.Resources.Resources.Edit_16x16
        Me.EditWorkflowButtonItem.Name = "EditWorkflowButtonItem"
        Me.EditWorkflowButtonItem.Text = "&Edit workflow"
        '
        'EditPropertiesButtonItem
        '
        Me.EditPropertiesButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.EditPropertiesButtonItem.Image = My.Resources.Resources.Properties_16x16
        Me.EditPropertiesButtonItem.Name = "EditPropertiesButtonItem"
        Me.EditPropertiesButtonItem.Text = "Edit &properties"
        '
        'StudioPermissionsButtonItem
        '
        Me.StudioPermissionsButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.StudioPermissionsButtonItem.Image = My.Resources.Resources.key_16x16
        Me.StudioPermissionsButtonItem.Name = "StudioPermissionsButtonItem"
        Me.StudioPermissionsButtonItem.Text = "Permissions"
        '
        'MainRibbonPanel
        '
        Me.MainRibbonPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.MainRibbonPanel.Controls.Add(Me.MonitorActionsRibbonBar)
        Me.MainRibbonPanel.Controls.Add(Me.MonitorInstanceRibbonBar)
        Me.MainRibbonPanel.Controls.Add(Me.MonitorStandardRibbonBar)
        Me.MainRibbonPanel.Controls.Add(Me.MonitorStartStopRibbonBar)
        Me.MainRibbonPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainRibbonPanel.Location = New System.Drawing.Point(0, 56)
        Me.MainRibbonPanel.Name = "MainRibbonPanel"
        Me.MainRibbonPanel.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.MainRibbonPanel.Size = New System.Drawing.Size(1070, 112)
        '
        '
        '
        Me.MainRibbonPanel.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.MainRibbonPanel.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.MainRibbonPanel.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainRibbonPanel.TabIndex = 1
        Me.MainRibbonPanel.Visible = False
        '
        'MonitorActionsRibbonBar
        '
        Me.MonitorActionsRibbonBar.AutoOverflowEnabled = True
        '
        '
        '
        Me.MonitorActionsRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.MonitorActionsRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MonitorActionsRibbonBar.ContainerControlProcessDialogKey = True
        Me.MonitorActionsRibbonBar.Dock = System.Windows.Forms.DockStyle.Left
        Me.MonitorActionsRibbonBar.DragDropSupport = True
        Me.MonitorActionsRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.MonitorActionsItemContainer})
        Me.MonitorActionsRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.MonitorActionsRibbonBar.Location = New System.Drawing.Point(302, 0)
        Me.MonitorActionsRibbonBar.Name = "MonitorActionsRibbonBar"
        Me.MonitorActionsRibbonBar.Size = New System.Drawing.Size(69, 109)
        Me.MonitorActionsRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.MonitorActionsRibbonBar.TabIndex = 5
        Me.MonitorActionsRibbonBar.Text = "Actions"
        '
        '
        '
        Me.MonitorActionsRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.MonitorActionsRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'MonitorActionsItemContainer
        '
        '
        '
        '
        Me.MonitorActionsItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MonitorActionsItemContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.MonitorActionsItemContainer.Name = "MonitorActionsItemContainer"
        Me.MonitorActionsItemContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.MonitorLocateButtonItem})
        '
        '
        '
        Me.MonitorActionsItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.MonitorActionsItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'MonitorLocateButtonItem
        '
        Me.MonitorLocateButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.MonitorLocateButtonItem.Enabled = False
        Me.MonitorLocateButtonItem.Image = My.Resources.Resources.GartaNia_16x16
        Me.MonitorLocateButtonItem.Name = "MonitorLocateButtonItem"
        Me.MonitorLocateButtonItem.Text = "Locate"
        '
        'MonitorInstanceRibbonBar
        '
        Me.MonitorInstanceRibbonBar.AutoOverflowEnabled = True
        '
        '
        '
        Me.MonitorInstanceRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.MonitorInstanceRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MonitorInstanceRibbonBar.ContainerControlProcessDialogKey = True
        Me.MonitorInstanceRibbonBar.Dock = System.Windows.Forms.DockStyle.Left
        Me.MonitorInstanceRibbonBar.DragDropSupport = True
        Me.MonitorInstanceRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer10})
        Me.MonitorInstanceRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.MonitorInstanceRibbonBar.Location = New System.Drawing.Point(161, 0)
        Me.MonitorInstanceRibbonBar.Name = "MonitorInstanceRibbonBar"
        Me.MonitorInstanceRibbonBar.Size = New System.Drawing.Size(141, 109)
        Me.MonitorInstanceRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.MonitorInstanceRibbonBar.TabIndex = 4
        Me.MonitorInstanceRibbonBar.Text = "Instance"
        '
        '
        '
        Me.MonitorInstanceRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.MonitorInstanceRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ItemContainer10
        '
        '
        '
        '
        Me.ItemContainer10.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer10.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer10.Name = "ItemContainer10"
        Me.ItemContainer10.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.MonitorAbortButtonItem, Me.MonitorTrackingInfoButtonItem, Me.MonitorDeleteTrackingInfoButtonItem})
        '
        '
        '
        Me.ItemContainer10.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.ItemContainer10.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'MonitorAbortButtonItem
        '
        Me.MonitorAbortButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.MonitorAbortButtonItem.Enabled = False
        Me.MonitorAbortButtonItem.Image = My.Resources.Resources.gear_stop_16x16
        Me.MonitorAbortButtonItem.Name = "MonitorAbortButtonItem"
        Me.MonitorAbortButtonItem.Text = "Abort"
        '
        'MonitorTrackingInfoButtonItem
        '
        Me.MonitorTrackingInfoButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.MonitorTrackingInfoButtonItem.Enabled = False
        Me.MonitorTrackingInfoButtonItem.Image = My.Resources.Resources.data_information_16x16
        Me.MonitorTrackingInfoButtonItem.Name = "MonitorTrackingInfoButtonItem"
        Me.MonitorTrackingInfoButtonItem.Text = "Tracking info"
        '
        'MonitorDeleteTrackingInfoButtonItem
        '
        Me.MonitorDeleteTrackingInfoButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.MonitorDeleteTrackingInfoButtonItem.Enabled = False
        Me.MonitorDeleteTrackingInfoButtonItem.Image = My.Resources.Resources.Delete_16x16
        Me.MonitorDeleteTrackingInfoButtonItem.Name = "MonitorDeleteTrackingInfoButtonItem"
        Me.MonitorDeleteTrackingInfoButtonItem.Text = "Delete Tracking info"
        Me.MonitorDeleteTrackingInfoButtonItem.Visible = False
        '
        'MonitorStandardRibbonBar
        '
        Me.MonitorStandardRibbonBar.AutoOverflowEnabled = True
        '
        '
        '
        Me.MonitorStandardRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.MonitorStandardRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MonitorStandardRibbonBar.ContainerControlProcessDialogKey = True
        Me.MonitorStandardRibbonBar.Dock = System.Windows.Forms.DockStyle.Left
        Me.MonitorStandardRibbonBar.DragDropSupport = True
        Me.MonitorStandardRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer11})
        Me.MonitorStandardRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.MonitorStandardRibbonBar.Location = New System.Drawing.Point(77, 0)
        Me.MonitorStandardRibbonBar.Name = "MonitorStandardRibbonBar"
        Me.MonitorStandardRibbonBar.Size = New System.Drawing.Size(84, 109)
        Me.MonitorStandardRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.MonitorStandardRibbonBar.TabIndex = 3
        Me.MonitorStandardRibbonBar.Text = "Standard"
        '
        '
        '
        Me.MonitorStandardRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.MonitorStandardRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ItemContainer11
        '
        '
        '
        '
        Me.ItemContainer11.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer11.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer11.Name = "ItemContainer11"
        Me.ItemContainer11.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.MonitorEventsToBeSentButtonItem, Me.MonitorEventsToBeSentAllButtonItem, Me.MonitorErrorButtonItem})
        '
        '
        '
        Me.ItemContainer11.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.ItemContainer11.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'MonitorEventsToBeSentButtonItem
        '
        Me.MonitorEventsToBeSentButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.MonitorEventsToBeSentButtonItem.Enabled = False
        Me.MonitorEventsToBeSentButtonItem.Image = My.Resources.Resources.flash_16x16
        Me.MonitorEventsToBeSentButtonItem.Name = "MonitorEventsToBeSentButtonItem"
        Me.MonitorEventsToBeSentButtonItem.Text = "Events"
        '
        'MonitorEventsToBeSentAllButtonItem
        '
        Me.MonitorEventsToBeSentAllButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.MonitorEventsToBeSentAllButtonItem.Image = My.Resources.Resources.flash_16x16
        Me.MonitorEventsToBeSentAllButtonItem.Name = "MonitorEventsToBeSentAllButtonItem"
        Me.MonitorEventsToBeSentAllButtonItem.Text = "Events all"
        '
        'MonitorErrorButtonItem
        '
        Me.MonitorErrorButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.MonitorErrorButtonItem.Enabled = False
        Me.MonitorErrorButtonItem.Image = My.Resources.Resources.exit_16x16
        Me.MonitorErrorButtonItem.Name = "MonitorErrorButtonItem"
        Me.MonitorErrorButtonItem.Text = "Error"
        '
        'MonitorStartStopRibbonBar
        '
        Me.MonitorStartStopRibbonBar.AutoOverflowEnabled = True
        '
        '
        '
        Me.MonitorStartStopRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.MonitorStartStopRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MonitorStartStopRibbonBar.ContainerControlProcessDialogKey = True
        Me.MonitorStartStopRibbonBar.Dock = System.Windows.Forms.DockStyle.Left
        Me.MonitorStartStopRibbonBar.DragDropSupport = True
        Me.MonitorStartStopRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.StartStopItemContainer})
        Me.MonitorStartStopRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.MonitorStartStopRibbonBar.Location = New System.Drawing.Point(3, 0)
        Me.MonitorStartStopRibbonBar.Name = "MonitorStartStopRibbonBar"
        Me.MonitorStartStopRibbonBar.Size = New System.Drawing.Size(74, 109)
        Me.MonitorStartStopRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.MonitorStartStopRibbonBar.TabIndex = 2
        Me.MonitorStartStopRibbonBar.Text = "Start/Stop"
        '
        '
        '
        Me.MonitorStartStopRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.MonitorStartStopRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'StartStopItemContainer
        '
        '
        '
        '
        Me.StartStopItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.StartStopItemContainer.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.StartStopItemContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.StartStopItemContainer.Name = "StartStopItemContainer"
        Me.StartStopItemContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.StartButtonItem, Me.StopButtonItem, Me.RefreshButtonItem})
        '
        '
        '
        Me.StartStopItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.StartStopItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'StartButtonItem
        '
        Me.StartButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.StartButtonItem.Image = CType(resources.GetObject("StartButtonItem.Image"), System.Drawing.Image)
        Me.StartButtonItem.Name = "StartButtonItem"
        Me.StartButtonItem.Text = "Start"
        '
        'StopButtonItem
        '
        Me.StopButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.StopButtonItem.Enabled = False
        Me.StopButtonItem.Image = My.Resources.Resources.Workflow_Stop_16x16
        Me.StopButtonItem.Name = "StopButtonItem"
        Me.StopButtonItem.Text = "Stop"
        '
        'RefreshButtonItem
        '
        Me.RefreshButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.RefreshButtonItem.Image = My.Resources.Resources.Refresh_16x16
        Me.RefreshButtonItem.Name = "RefreshButtonItem"
        Me.RefreshButtonItem.Text = "Refresh"
        '
        'RibbonPanel3
        '
        Me.RibbonPanel3.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.RibbonPanel3.Controls.Add(Me.EventManagerMainRibbonBar)
        Me.RibbonPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RibbonPanel3.Location = New System.Drawing.Point(0, 0)
        Me.RibbonPanel3.Name = "RibbonPanel3"
        Me.RibbonPanel3.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.RibbonPanel3.Size = New System.Drawing.Size(1133, 167)
        '
        '
        '
        Me.RibbonPanel3.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.RibbonPanel3.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.RibbonPanel3.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonPanel3.TabIndex = 3
        Me.RibbonPanel3.Visible = False
        '
        'EventManagerMainRibbonBar
        '
        Me.EventManagerMainRibbonBar.AutoOverflowEnabled = True
        '
        '
        '
        Me.EventManagerMainRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.EventManagerMainRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EventManagerMainRibbonBar.ContainerControlProcessDialogKey = True
        Me.EventManagerMainRibbonBar.Dock = System.Windows.Forms.DockStyle.Left
        Me.EventManagerMainRibbonBar.DragDropSupport = True
        Me.EventManagerMainRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.EventManagerUndoButtonItem, Me.EventManagerSaveButtonItem})
        Me.EventManagerMainRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.EventManagerMainRibbonBar.Location = New System.Drawing.Point(3, 0)
        Me.EventManagerMainRibbonBar.Name = "EventManagerMainRibbonBar"
        Me.EventManagerMainRibbonBar.Size = New System.Drawing.Size(100, 164)
        Me.EventManagerMainRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.EventManagerMainRibbonBar.TabIndex = 0
        Me.EventManagerMainRibbonBar.Text = "Main"
        '
        '
        '
        Me.EventManagerMainRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.EventManagerMainRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'EventManagerUndoButtonItem
        '
        Me.EventManagerUndoButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.EventManagerUndoButtonItem.Image = My.Resources.Resources.Refresh_32x32
        Me.EventManagerUndoButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.EventManagerUndoButtonItem.Name = "EventManagerUndoButtonItem"
        Me.EventManagerUndoButtonItem.SubItemsExpandWidth = 14
        Me.EventManagerUndoButtonItem.Text = "Undo"
        '
        'EventManagerSaveButtonItem
        '
        Me.EventManagerSaveButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.EventManagerSaveButtonItem.Enabled = False
        Me.EventManagerSaveButtonItem.Image = My.Resources.Resources.Save_32x32
        Me.EventManagerSaveButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.EventManagerSaveButtonItem.Name = "EventManagerSaveButtonItem"
        Me.EventManagerSaveButtonItem.SubItemsExpandWidth = 14
        Me.EventManagerSaveButtonItem.Text = "Save"
        '
        'MonitorRibbonTabItem
        '
        Me.MonitorRibbonTabItem.Name = "MonitorRibbonTabItem"
        Me.MonitorRibbonTabItem.Panel = Me.MainRibbonPanel
        Me.MonitorRibbonTabItem.Text = "Monitor"
        '
        'StudioRibbonTabItem
        '
        Me.StudioRibbonTabItem.Checked = True
        Me.StudioRibbonTabItem.Name = "StudioRibbonTabItem"
        Me.StudioRibbonTabItem.Panel = Me.RibbonPanel2
        Me.StudioRibbonTabItem.Text = "Studio"
        '
        'EventManagerRibbonTabItem
        '
        Me.EventManagerRibbonTabItem.Name = "EventManagerRibbonTabItem"
        Me.EventManagerRibbonTabItem.Panel = Me.RibbonPanel3
        Me.EventManagerRibbonTabItem.Text = "Event Manager"
        '
        'Office2007StartButton
        '
        Me.Office2007StartButton.AutoExpandOnClick = True
        Me.Office2007StartButton.CanCustomize = False
        Me.Office2007StartButton.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Image
        Me.Office2007StartButton.ImagePaddingHorizontal = 2
        Me.Office2007StartButton.ImagePaddingVertical = 2
        Me.Office2007StartButton.Name = "Office2007StartButton"
        Me.Office2007StartButton.ShowSubItems = False
        Me.Office2007StartButton.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer2})
        Me.Office2007StartButton.Text = "Studio"
        '
        'ItemContainer2
        '
        '
        '
        '
        Me.ItemContainer2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer2.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer2.Name = "ItemContainer2"
        Me.ItemContainer2.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer3, Me.ItemContainer7})
        '
        '
        '
        Me.ItemContainer2.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.ItemContainer2.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ItemContainer3
        '
        '
        '
        '
        Me.ItemContainer3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer3.Name = "ItemContainer3"
        Me.ItemContainer3.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.AboutButtonItem})
        '
        '
        '
        Me.ItemContainer3.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.ItemContainer3.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ItemContainer7
        '
        '
        '
        '
        Me.ItemContainer7.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer7.Name = "ItemContainer7"
        Me.ItemContainer7.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ExitButtonItem})
        '
        '
        '
        Me.ItemContainer7.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.ItemContainer7.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ExitButtonItem
        '
        Me.ExitButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ExitButtonItem.Image = CType(resources.GetObject("ExitButtonItem.Image"), System.Drawing.Image)
        Me.ExitButtonItem.Name = "ExitButtonItem"
        Me.ExitButtonItem.SubItemsExpandWidth = 24
        Me.ExitButtonItem.Text = "E&xit"
        '
        'QatCustomizeItem1
        '
        Me.QatCustomizeItem1.Name = "QatCustomizeItem1"
        Me.QatCustomizeItem1.Visible = False
        '
        'MainStyleManager
        '
        Me.MainStyleManager.ManagerStyle = DevComponents.DotNetBar.eStyle.Office2007Blue
        Me.MainStyleManager.MetroColorParameters = New DevComponents.DotNetBar.Metro.ColorTables.MetroColorGeneratorParameters(System.Drawing.Color.White, System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(163, Byte), Integer), CType(CType(26, Byte), Integer)))
        '
        'MainContainerPanelEx
        '
        Me.MainContainerPanelEx.CanvasColor = System.Drawing.SystemColors.Control
        Me.MainContainerPanelEx.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.MainContainerPanelEx.DisabledBackColor = System.Drawing.Color.Empty
        Me.MainContainerPanelEx.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainContainerPanelEx.Location = New System.Drawing.Point(286, 171)
        Me.MainContainerPanelEx.Name = "MainContainerPanelEx"
        Me.MainContainerPanelEx.Size = New System.Drawing.Size(789, 521)
        '
        '
        '
        Me.MainContainerPanelEx.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.MainContainerPanelEx.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.MainContainerPanelEx.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.MainContainerPanelEx.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.MainContainerPanelEx.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.MainContainerPanelEx.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.MainContainerPanelEx.Style.GradientAngle = 90
        Me.MainContainerPanelEx.TabIndex = 1
        Me.MainContainerPanelEx.Text = "Main panel"
        '
        'Timer
        '
        Me.Timer.Interval = 5000
        '
        'LicenseCheckTimer
        '
        Me.LicenseCheckTimer.Interval = 60000
        '
        'MainNavigationPane
        '
        Me.MainNavigationPane.AutoSizeButtonImage = False
        Me.MainNavigationPane.CanCollapse = True
        Me.MainNavigationPane.ConfigureAddRemoveVisible = False
        Me.MainNavigationPane.ConfigureItemVisible = False
        Me.MainNavigationPane.ConfigureNavOptionsVisible = False
        Me.MainNavigationPane.ConfigureShowHideVisible = False
        Me.MainNavigationPane.Controls.Add(Me.MonitorNavigationPanePanel)
        Me.MainNavigationPane.Controls.Add(Me.StudioNavigationPanePanel)
        Me.MainNavigationPane.Controls.Add(Me.EventManagerNavigationPanePanel)
        Me.MainNavigationPane.Dock = System.Windows.Forms.DockStyle.Left
        Me.MainNavigationPane.ItemPaddingBottom = 2
        Me.MainNavigationPane.ItemPaddingTop = 2
        Me.MainNavigationPane.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.MonitorButtonItem, Me.StudioButtonItem, Me.EventManagerButtonItem})
        Me.MainNavigationPane.Location = New System.Drawing.Point(5, 171)
        Me.MainNavigationPane.Name = "MainNavigationPane"
        Me.MainNavigationPane.NavigationBarHeight = 60
        Me.MainNavigationPane.Padding = New System.Windows.Forms.Padding(1)
        Me.MainNavigationPane.Size = New System.Drawing.Size(275, 521)
        Me.MainNavigationPane.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.MainNavigationPane.TabIndex = 2
        '
        '
        '
        Me.MainNavigationPane.TitlePanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.MainNavigationPane.TitlePanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.MainNavigationPane.TitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.MainNavigationPane.TitlePanel.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainNavigationPane.TitlePanel.Location = New System.Drawing.Point(1, 1)
        Me.MainNavigationPane.TitlePanel.Name = "panelTitle"
        Me.MainNavigationPane.TitlePanel.Size = New System.Drawing.Size(273, 24)
        '
        '
        '
        Me.MainNavigationPane.TitlePanel.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.MainNavigationPane.TitlePanel.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.MainNavigationPane.TitlePanel.Style.Border = DevComponents.DotNetBar.eBorderType.RaisedInner
        Me.MainNavigationPane.TitlePanel.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.MainNavigationPane.TitlePanel.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.MainNavigationPane.TitlePanel.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.MainNavigationPane.TitlePanel.Style.GradientAngle = 90
        Me.MainNavigationPane.TitlePanel.Style.MarginLeft = 4
        Me.MainNavigationPane.TitlePanel.TabIndex = 0
        Me.MainNavigationPane.TitlePanel.Text = "Monitor"
        '
        'MonitorNavigationPanePanel
        '
        Me.MonitorNavigationPanePanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.MonitorNavigationPanePanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.MonitorNavigationPanePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MonitorNavigationPanePanel.Location = New System.Drawing.Point(1, 25)
        Me.MonitorNavigationPanePanel.Name = "MonitorNavigationPanePanel"
        Me.MonitorNavigationPanePanel.ParentItem = Me.MonitorButtonItem
        Me.MonitorNavigationPanePanel.Size = New System.Drawing.Size(273, 435)
        '
        '
        '
        Me.MonitorNavigationPanePanel.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.MonitorNavigationPanePanel.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.MonitorNavigationPanePanel.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.MonitorNavigationPanePanel.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.MonitorNavigationPanePanel.Style.GradientAngle = 90
        Me.MonitorNavigationPanePanel.TabIndex = 2
        '
        'MonitorButtonItem
        '
        Me.MonitorButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.MonitorButtonItem.Checked = True
        Me.MonitorButtonItem.Name = "MonitorButtonItem"
        Me.MonitorButtonItem.OptionGroup = "navBar"
        Me.MonitorButtonItem.Text = "Monitor"
        '
        'StudioNavigationPanePanel
        '
        Me.StudioNavigationPanePanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.StudioNavigationPanePanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.StudioNavigationPanePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StudioNavigationPanePanel.Location = New System.Drawing.Point(1, 1)
        Me.StudioNavigationPanePanel.Name = "StudioNavigationPanePanel"
        Me.StudioNavigationPanePanel.ParentItem = Me.StudioButtonItem
        Me.StudioNavigationPanePanel.Size = New System.Drawing.Size(273, 459)
        '
        '
        '
        Me.StudioNavigationPanePanel.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.StudioNavigationPanePanel.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.StudioNavigationPanePanel.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.StudioNavigationPanePanel.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.StudioNavigationPanePanel.Style.GradientAngle = 90
        Me.StudioNavigationPanePanel.TabIndex = 3
        '
        'StudioButtonItem
        '
        Me.StudioButtonItem.Name = "StudioButtonItem"
        Me.StudioButtonItem.OptionGroup = "navBar"
        Me.StudioButtonItem.Text = "Studio"
        '
        'EventManagerNavigationPanePanel
        '
        Me.EventManagerNavigationPanePanel.AutoScroll = True
        Me.EventManagerNavigationPanePanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.EventManagerNavigationPanePanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.EventManagerNavigationPanePanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.EventManagerNavigationPanePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EventManagerNavigationPanePanel.Location = New System.Drawing.Point(1, 1)
        Me.EventManagerNavigationPanePanel.Name = "EventManagerNavigationPanePanel"
        Me.EventManagerNavigationPanePanel.ParentItem = Me.EventManagerButtonItem
        Me.EventManagerNavigationPanePanel.Size = New System.Drawing.Size(273, 459)
        '
        '
        '
        Me.EventManagerNavigationPanePanel.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.EventManagerNavigationPanePanel.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.EventManagerNavigationPanePanel.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.EventManagerNavigationPanePanel.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.EventManagerNavigationPanePanel.Style.GradientAngle = 90
        Me.EventManagerNavigationPanePanel.TabIndex = 4
        '
        'EventManagerButtonItem
        '
        Me.EventManagerButtonItem.Name = "EventManagerButtonItem"
        Me.EventManagerButtonItem.OptionGroup = "navBar"
        Me.EventManagerButtonItem.Text = "EventManager"
        '
        'ExpandableSplitter1
        '
        Me.ExpandableSplitter1.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.ExpandableSplitter1.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ExpandableSplitter1.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.ExpandableSplitter1.ExpandableControl = Me.MainNavigationPane
        Me.ExpandableSplitter1.ExpandFillColor = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.ExpandableSplitter1.ExpandFillColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ExpandableSplitter1.ExpandLineColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ExpandableSplitter1.ExpandLineColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.ExpandableSplitter1.GripDarkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ExpandableSplitter1.GripDarkColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.ExpandableSplitter1.GripLightColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ExpandableSplitter1.GripLightColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.ExpandableSplitter1.HotBackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(61, Byte), Integer))
        Me.ExpandableSplitter1.HotBackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(184, Byte), Integer), CType(CType(94, Byte), Integer))
        Me.ExpandableSplitter1.HotBackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBackground2
        Me.ExpandableSplitter1.HotBackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBackground
        Me.ExpandableSplitter1.HotExpandFillColor = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.ExpandableSplitter1.HotExpandFillColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ExpandableSplitter1.HotExpandLineColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ExpandableSplitter1.HotExpandLineColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.ExpandableSplitter1.HotGripDarkColor = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.ExpandableSplitter1.HotGripDarkColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ExpandableSplitter1.HotGripLightColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ExpandableSplitter1.HotGripLightColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.ExpandableSplitter1.Location = New System.Drawing.Point(280, 171)
        Me.ExpandableSplitter1.Name = "ExpandableSplitter1"
        Me.ExpandableSplitter1.Size = New System.Drawing.Size(6, 521)
        Me.ExpandableSplitter1.Style = DevComponents.DotNetBar.eSplitterStyle.Style2007
        Me.ExpandableSplitter1.TabIndex = 3
        Me.ExpandableSplitter1.TabStop = False
        '
        'AboutButtonItem
        '
        Me.AboutButtonItem.ButtonDescription = Nothing
        Me.AboutButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AboutButtonItem.ColorTable = DevComponents.DotNetBar.eButtonColor.Default
        Me.AboutButtonItem.HelpPath = ""
        Me.AboutButtonItem.Image = My.Resources.Resources.Help_16x16
        Me.AboutButtonItem.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.AboutButtonItem.ImagePaddingHorizontal = 10
        Me.AboutButtonItem.Job = GartaNia.Fundamentals.Enums.Job.GartaNiaAnonymous
        Me.AboutButtonItem.Name = "AboutButtonItem"
        Me.AboutButtonItem.PseudoHotKeys = ""
        Me.AboutButtonItem.Stretch = True
        Me.AboutButtonItem.Text = "About..."
        '
        'ManagementStudio
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1080, 694)
        Me.Controls.Add(Me.MainContainerPanelEx)
        Me.Controls.Add(Me.ExpandableSplitter1)
        Me.Controls.Add(Me.MainNavigationPane)
        Me.Controls.Add(Me.MainRibbonControl)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimumSize = New System.Drawing.Size(618, 694)
        Me.Name = "ManagementStudio"
        Me.Text = "ManagementStudioTEst"
        Me.MainRibbonControl.ResumeLayout(False)
        Me.MainRibbonControl.PerformLayout()
        Me.RibbonPanel2.ResumeLayout(False)
        Me.MainRibbonPanel.ResumeLayout(False)
        Me.RibbonPanel3.ResumeLayout(False)
        Me.MainNavigationPane.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents MainRibbonControl As DevComponents.DotNetBar.RibbonControl
    Friend WithEvents MainRibbonPanel As DevComponents.DotNetBar.RibbonPanel
    Friend WithEvents RibbonPanel2 As DevComponents.DotNetBar.RibbonPanel
    Friend WithEvents MonitorRibbonTabItem As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents StudioRibbonTabItem As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents QatCustomizeItem1 As DevComponents.DotNetBar.QatCustomizeItem
    Friend WithEvents MainStyleManager As DevComponents.DotNetBar.StyleManager
    Friend WithEvents MainContainerPanelEx As DevComponents.DotNetBar.PanelEx
    Friend WithEvents Office2007StartButton As DevComponents.DotNetBar.Office2007StartButton
    Friend WithEvents ItemContainer2 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ItemContainer3 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ItemContainer7 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ExitButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents MonitorStandardRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents MonitorStartStopRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents StartStopItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents StartButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents StopButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents RefreshButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents Timer As System.Windows.Forms.Timer
    Friend WithEvents WorkflowMainRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ItemContainer1 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents NewWorkflowButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents EditWorkflowButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents CopyWorkflowButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ItemContainer4 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents EditPropertiesButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents LicenseCheckTimer As System.Windows.Forms.Timer
    Friend WithEvents RibbonPanel3 As DevComponents.DotNetBar.RibbonPanel
    Friend WithEvents EventManagerRibbonTabItem As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents EventManagerMainRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents EventManagerSaveButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents EventManagerUndoButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ExportImportRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ExportWorkflowButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ImportWorkflowButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents StudioPermissionsButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ItemContainer9 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents DeleteWorkflowButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents MonitorInstanceRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ItemContainer10 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents MonitorAbortButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents MonitorDeleteTrackingInfoButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents AboutButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents MonitorTrackingInfoButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ItemContainer11 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents MonitorEventsToBeSentButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents MonitorEventsToBeSentAllButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ItemContainer8 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ManageRelatedTypesButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents MonitorActionsRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents MonitorActionsItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents MonitorLocateButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents MonitorErrorButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents MainNavigationPane As DevComponents.DotNetBar.NavigationPane
    Friend WithEvents MonitorNavigationPanePanel As DevComponents.DotNetBar.NavigationPanePanel
    Friend WithEvents MonitorButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents StudioNavigationPanePanel As DevComponents.DotNetBar.NavigationPanePanel
    Friend WithEvents StudioButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents EventManagerNavigationPanePanel As DevComponents.DotNetBar.NavigationPanePanel
    Friend WithEvents EventManagerButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ExpandableSplitter1 As DevComponents.DotNetBar.ExpandableSplitter
    Friend WithEvents MigrateButtonItem As DevComponents.DotNetBar.ButtonItem
End Class
