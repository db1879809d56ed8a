<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DesignWorkflowForm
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.WorkfloeDesignerPanelEx = New DevComponents.DotNetBar.PanelEx()
        Me.WorkflowVersionPropertyBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.WorkflowVersionBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.WorkflowVersionMethodBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.WorkflowRibbonControl = New DevComponents.DotNetBar.RibbonControl()
        Me.WorkflowRibbonPanel = New DevComponents.DotNetBar.RibbonPanel()
        Me.SaveRibbonBar = New DevComponents.DotNetBar.RibbonBar()
        Me.SaveButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.WorkflowPropertyRibbonBar = New DevComponents.DotNetBar.RibbonBar()
        Me.AddPropertyButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.EditPropertyButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.DeletePropertyButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.ActionRibbonBar = New DevComponents.DotNetBar.RibbonBar()
        Me.CompileButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.PublishButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.EditButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.WorkflowMethodRibbonBar = New DevComponents.DotNetBar.RibbonBar()
        Me.AddMethodButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.EditMethodButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.DeleteMethodButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.MainRibbonTabItem = New DevComponents.DotNetBar.RibbonTabItem()
        Me.Office2007StartButton = New DevComponents.DotNetBar.Office2007StartButton()
        Me.ItemContainer1 = New DevComponents.DotNetBar.ItemContainer()
        Me.ExitButtonItemContainer = New DevComponents.DotNetBar.ItemContainer()
        Me.ExitButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.QatCustomizeItem = New DevComponents.DotNetBar.QatCustomizeItem()
        Me.DotNetBarManagerWorkflowForm = New DevComponents.DotNetBar.DotNetBarManager(Me.components)
        Me.DockSite4 = New DevComponents.DotNetBar.DockSite()
        Me.CompilerOutputBar = New DevComponents.DotNetBar.Bar()
        Me.CompilerOutputPanelDockContainer = New DevComponents.DotNetBar.PanelDockContainer()
        Me.CompilerOutput = New CompilerOutput()
        Me.CompilerOutputDockContainerItem = New DevComponents.DotNetBar.DockContainerItem()
        Me.DockSite1 = New DevComponents.DotNetBar.DockSite()
        Me.ActivitiesBar = New DevComponents.DotNetBar.Bar()
        Me.PanelDockContainer1 = New DevComponents.DotNetBar.PanelDockContainer()
        Me.ToolBoxContainerPanelEx = New DevComponents.DotNetBar.PanelEx()
        Me.ActivitiesDockContainerItem = New DevComponents.DotNetBar.DockContainerItem()
        Me.DockSite2 = New DevComponents.DotNetBar.DockSite()
        Me.PropertiesBar = New DevComponents.DotNetBar.Bar()
        Me.PropertiesPanelDockContainer = New DevComponents.DotNetBar.PanelDockContainer()
        Me.PropertiesPanelEx = New DevComponents.DotNetBar.PanelEx()
        Me.PropertiesAdvPropertyGrid = New DevComponents.DotNetBar.AdvPropertyGrid()
        Me.PropertiesDockContainerItem = New DevComponents.DotNetBar.DockContainerItem()
        Me.WorkflowMethodBar = New DevComponents.DotNetBar.Bar()
        Me.WorkflowMethodPanelDockContainer = New DevComponents.DotNetBar.PanelDockContainer()
        Me.MethodDataGridView = New DevComponents.DotNetBar.Controls.DataGridViewX()
        Me.WorkflowVersionMethodIdDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.WorkflowVersionDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.WorkflowVersionIdDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MethodNameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BodyDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IsChangedDataGridViewCheckBoxColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.WorkflowMethodDockContainerItem = New DevComponents.DotNetBar.DockContainerItem()
        Me.WorkflowPropertyBar = New DevComponents.DotNetBar.Bar()
        Me.WorkflowPropertyPanelDockContainer = New DevComponents.DotNetBar.PanelDockContainer()
        Me.PropertyDataGridView = New DevComponents.DotNetBar.Controls.DataGridViewX()
        Me.WorkflowVersionPropertyIdDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.WorkflowVersionIdDataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.WorkflowVersionDataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataTypeDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataTypeNameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IsChangedDataGridViewCheckBoxColumn1 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.WorkflowPropertyDockContainerItem = New DevComponents.DotNetBar.DockContainerItem()
        Me.DockSite8 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite5 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite6 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite7 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite3 = New DevComponents.DotNetBar.DockSite()
        CType(Me.WorkflowVersionPropertyBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WorkflowVersionBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WorkflowVersionMethodBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WorkflowRibbonControl.SuspendLayout()
        Me.WorkflowRibbonPanel.SuspendLayout()
        Me.DockSite4.SuspendLayout()
        CType(Me.CompilerOutputBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CompilerOutputBar.SuspendLayout()
        Me.CompilerOutputPanelDockContainer.SuspendLayout()
        Me.DockSite1.SuspendLayout()
        CType(Me.ActivitiesBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ActivitiesBar.SuspendLayout()
        Me.PanelDockContainer1.SuspendLayout()
        Me.DockSite2.SuspendLayout()
        CType(Me.PropertiesBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PropertiesBar.SuspendLayout()
        Me.PropertiesPanelDockContainer.SuspendLayout()
        Me.PropertiesPanelEx.SuspendLayout()
        CType(Me.PropertiesAdvPropertyGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WorkflowMethodBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WorkflowMethodBar.SuspendLayout()
        Me.WorkflowMethodPanelDockContainer.SuspendLayout()
        CType(Me.MethodDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WorkflowPropertyBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WorkflowPropertyBar.SuspendLayout()
        Me.WorkflowPropertyPanelDockContainer.SuspendLayout()
        CType(Me.PropertyDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'WorkfloeDesignerPanelEx
        '
        Me.WorkfloeDesignerPanelEx.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.WorkfloeDesignerPanelEx.DisabledBackColor = System.Drawing.Color.Empty
        Me.WorkfloeDesignerPanelEx.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WorkfloeDesignerPanelEx.Location = New System.Drawing.Point(215, 179)
        Me.WorkfloeDesignerPanelEx.Name = "WorkfloeDesignerPanelEx"
        Me.WorkfloeDesignerPanelEx.Size = New System.Drawing.Size(724, 561)
        Me.WorkfloeDesignerPanelEx.TabIndex = 1
        '
        'WorkflowVersionPropertyBindingSource
        '
        Me.WorkflowVersionPropertyBindingSource.DataMember = "WorkflowVersionProperties"
        Me.WorkflowVersionPropertyBindingSource.DataSource = Me.WorkflowVersionBindingSource
        '
        'WorkflowVersionBindingSource
        '
        Me.WorkflowVersionBindingSource.DataSource = GetType(GartaNia.Fundamentals.Model.Workflow.WorkflowVersion)
        '
        'WorkflowVersionMethodBindingSource
        '
        Me.WorkflowVersionMethodBindingSource.DataMember = "WorkflowVersionMethods"
        Me.WorkflowVersionMethodBindingSource.DataSource = Me.WorkflowVersionBindingSource
        '
        'WorkflowRibbonControl
        '
        Me.WorkflowRibbonControl.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WorkflowRibbonControl.CaptionVisible = True
        Me.WorkflowRibbonControl.Controls.Add(Me.WorkflowRibbonPanel)
        Me.WorkflowRibbonControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.WorkflowRibbonControl.EnableQatPlacement = False
        Me.WorkflowRibbonControl.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.MainRibbonTabItem})
        Me.WorkflowRibbonControl.KeyTipsFont = New System.Drawing.Font("Tahoma", 7.0!)
        Me.WorkflowRibbonControl.Location = New System.Drawing.Point(5, 1)
        Me.WorkflowRibbonControl.Name = "WorkflowRibbonControl"
        Me.WorkflowRibbonControl.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.WorkflowRibbonControl.QuickToolbarItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.Office2007StartButton, Me.QatCustomizeItem})
        Me.WorkflowRibbonControl.Size = New System.Drawing.Size(1154, 178)
        Me.WorkflowRibbonControl.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.WorkflowRibbonControl.SystemText.MaximizeRibbonText = "&Maximize the Ribbon"
        Me.WorkflowRibbonControl.SystemText.MinimizeRibbonText = "Mi&nimize the Ribbon"
        Me.WorkflowRibbonControl.SystemText.QatAddItemText = "&Add to Quick Access Toolbar"
        Me.WorkflowRibbonControl.SystemText.QatCustomizeMenuLabel = "<b>Customize Quick Access Toolbar</b>"
        Me.WorkflowRibbonControl.SystemText.QatCustomizeText = "&Customize Quick Access Toolbar..."
        Me.WorkflowRibbonControl.SystemText.QatDialogAddButton = "&Add >>"
        Me.WorkflowRibbonControl.SystemText.QatDialogCancelButton = "Cancel"
        Me.WorkflowRibbonControl.SystemText.QatDialogCaption = "Customize Quick Access Toolbar"
        Me.WorkflowRibbonControl.SystemText.QatDialogCategoriesLabel = "&Choose commands from:"
        Me.WorkflowRibbonControl.SystemText.QatDialogOkButton = "OK"
        Me.WorkflowRibbonControl.SystemText.QatDialogPlacementCheckbox = "&Place Quick Access Toolbar below the Ribbon"
        Me.WorkflowRibbonControl.SystemText.QatDialogRemoveButton = "&Remove"
        Me.WorkflowRibbonControl.SystemText.QatPlaceAboveRibbonText = "&Place Quick Access Toolbar above the Ribbon"
        Me.WorkflowRibbonControl.SystemText.QatPlaceBelowRibbonText = "&Place Quick Access Toolbar below the Ribbon"
        Me.WorkflowRibbonControl.SystemText.QatRemoveItemText = "&Remove from Quick Access Toolbar"
        Me.WorkflowRibbonControl.TabGroupHeight = 14
        Me.WorkflowRibbonControl.TabIndex = 10
        Me.WorkflowRibbonControl.Text = "RibbonControl1"
        '
        'WorkflowRibbonPanel
        '
        Me.WorkflowRibbonPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.WorkflowRibbonPanel.Controls.Add(Me.SaveRibbonBar)
        Me.WorkflowRibbonPanel.Controls.Add(Me.WorkflowPropertyRibbonBar)
        Me.WorkflowRibbonPanel.Controls.Add(Me.ActionRibbonBar)
        Me.WorkflowRibbonPanel.Controls.Add(Me.WorkflowMethodRibbonBar)
        Me.WorkflowRibbonPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WorkflowRibbonPanel.Location = New System.Drawing.Point(0, 56)
        Me.WorkflowRibbonPanel.Name = "WorkflowRibbonPanel"
        Me.WorkflowRibbonPanel.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.WorkflowRibbonPanel.Size = New System.Drawing.Size(1154, 119)
        Me.WorkflowRibbonPanel.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WorkflowRibbonPanel.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WorkflowRibbonPanel.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WorkflowRibbonPanel.TabIndex = 1
        '
        'SaveRibbonBar
        '
        Me.SaveRibbonBar.AutoOverflowEnabled = True
        Me.SaveRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SaveRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SaveRibbonBar.ContainerControlProcessDialogKey = True
        Me.SaveRibbonBar.DragDropSupport = True
        Me.SaveRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SaveButtonItem})
        Me.SaveRibbonBar.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.SaveRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.SaveRibbonBar.Location = New System.Drawing.Point(3, 0)
        Me.SaveRibbonBar.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.SaveRibbonBar.Name = "SaveRibbonBar"
        Me.SaveRibbonBar.Size = New System.Drawing.Size(62, 100)
        Me.SaveRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SaveRibbonBar.TabIndex = 3
        Me.SaveRibbonBar.Text = "Save"
        Me.SaveRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SaveRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'SaveButtonItem
        '
        Me.SaveButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.SaveButtonItem.Image = My.Resources.Resources.save_16x16
        Me.SaveButtonItem.Name = "SaveButtonItem"
        Me.SaveButtonItem.SubItemsExpandWidth = 14
        Me.SaveButtonItem.Text = "Save"
        Me.SaveButtonItem.Tooltip = "Robin"
        '
        'WorkflowPropertyRibbonBar
        '
        Me.WorkflowPropertyRibbonBar.AutoOverflowEnabled = True
        Me.WorkflowPropertyRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WorkflowPropertyRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WorkflowPropertyRibbonBar.ContainerControlProcessDialogKey = True
        Me.WorkflowPropertyRibbonBar.DragDropSupport = True
        Me.WorkflowPropertyRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.AddPropertyButtonItem, Me.EditPropertyButtonItem, Me.DeletePropertyButtonItem})
        Me.WorkflowPropertyRibbonBar.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.WorkflowPropertyRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.WorkflowPropertyRibbonBar.Location = New System.Drawing.Point(150, 0)
        Me.WorkflowPropertyRibbonBar.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.WorkflowPropertyRibbonBar.Name = "WorkflowPropertyRibbonBar"
        Me.WorkflowPropertyRibbonBar.Size = New System.Drawing.Size(121, 100)
        Me.WorkflowPropertyRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.WorkflowPropertyRibbonBar.TabIndex = 2
        Me.WorkflowPropertyRibbonBar.Text = "Property"
        Me.WorkflowPropertyRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WorkflowPropertyRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'AddPropertyButtonItem
        '
        Me.AddPropertyButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AddPropertyButtonItem.Image = My.Resources.Resources.Plus_16x16
        Me.AddPropertyButtonItem.Name = "AddPropertyButtonItem"
        Me.AddPropertyButtonItem.SubItemsExpandWidth = 14
        Me.AddPropertyButtonItem.Text = "Add property"
        Me.AddPropertyButtonItem.Tooltip = "Add property"
        '
        'EditPropertyButtonItem
        '
        Me.EditPropertyButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.EditPropertyButtonItem.Image = My.Resources.Resources.Edit_16x16
        Me.EditPropertyButtonItem.Name = "EditPropertyButtonItem"
        Me.EditPropertyButtonItem.SubItemsExpandWidth = 14
        Me.EditPropertyButtonItem.Text = "Edit property"
        Me.EditPropertyButtonItem.Tooltip = "Edit property"
        '
        'DeletePropertyButtonItem
        '
        Me.DeletePropertyButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.DeletePropertyButtonItem.Image = My.Resources.Resources.Delete_16x16
        Me.DeletePropertyButtonItem.Name = "DeletePropertyButtonItem"
        Me.DeletePropertyButtonItem.SubItemsExpandWidth = 14
        Me.DeletePropertyButtonItem.Text = "Delete property"
        Me.DeletePropertyButtonItem.Tooltip = "Delete property"
        '
        'ActionRibbonBar
        '
        Me.ActionRibbonBar.AutoOverflowEnabled = True
        Me.ActionRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ActionRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ActionRibbonBar.ContainerControlProcessDialogKey = True
        Me.ActionRibbonBar.DragDropSupport = True
        Me.ActionRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.CompileButtonItem, Me.PublishButtonItem, Me.EditButtonItem})
        Me.ActionRibbonBar.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ActionRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ActionRibbonBar.Location = New System.Drawing.Point(67, 0)
        Me.ActionRibbonBar.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ActionRibbonBar.Name = "ActionRibbonBar"
        Me.ActionRibbonBar.Size = New System.Drawing.Size(81, 100)
        Me.ActionRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ActionRibbonBar.TabIndex = 0
        Me.ActionRibbonBar.Text = "Action"
        Me.ActionRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ActionRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'CompileButtonItem
        '
        Me.CompileButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.CompileButtonItem.Image = My.Resources.Resources.flash_16x16
        Me.CompileButtonItem.Name = "CompileButtonItem"
        Me.CompileButtonItem.SubItemsExpandWidth = 14
        Me.CompileButtonItem.Text = "Compile"
        Me.CompileButtonItem.Tooltip = "Robin"
        '
        'PublishButtonItem
        '
        Me.PublishButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.PublishButtonItem.Image = My.Resources.Resources.Publish_16x16
        Me.PublishButtonItem.Name = "PublishButtonItem"
        Me.PublishButtonItem.SubItemsExpandWidth = 14
        Me.PublishButtonItem.Text = "Publish"
        '
        'EditButtonItem
        '
        Me.EditButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.EditButtonItem.Image = My.Resources.Resources.Properties_16x16
        Me.EditButtonItem.Name = "EditButtonItem"
        Me.EditButtonItem.SubItemsExpandWidth = 14
        Me.EditButtonItem.Text = "Edit"
        '
        'WorkflowMethodRibbonBar
        '
        Me.WorkflowMethodRibbonBar.AutoOverflowEnabled = True
        Me.WorkflowMethodRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WorkflowMethodRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WorkflowMethodRibbonBar.ContainerControlProcessDialogKey = True
        Me.WorkflowMethodRibbonBar.DragDropSupport = True
        Me.WorkflowMethodRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.AddMethodButtonItem, Me.EditMethodButtonItem, Me.DeleteMethodButtonItem})
        Me.WorkflowMethodRibbonBar.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.WorkflowMethodRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.WorkflowMethodRibbonBar.Location = New System.Drawing.Point(273, 0)
        Me.WorkflowMethodRibbonBar.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.WorkflowMethodRibbonBar.Name = "WorkflowMethodRibbonBar"
        Me.WorkflowMethodRibbonBar.Size = New System.Drawing.Size(117, 100)
        Me.WorkflowMethodRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.WorkflowMethodRibbonBar.TabIndex = 1
        Me.WorkflowMethodRibbonBar.Text = "Method"
        Me.WorkflowMethodRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WorkflowMethodRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'AddMethodButtonItem
        '
        Me.AddMethodButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AddMethodButtonItem.Image = My.Resources.Resources.Plus_16x16
        Me.AddMethodButtonItem.Name = "AddMethodButtonItem"
        Me.AddMethodButtonItem.SubItemsExpandWidth = 14
        Me.AddMethodButtonItem.Text = "Add method"
        Me.AddMethodButtonItem.Tooltip = "Add method"
        '
        'EditMethodButtonItem
        '
        Me.EditMethodButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.EditMethodButtonItem.Image = My.Resources.Resources.Edit_16x16
        Me.EditMethodButtonItem.Name = "EditMethodButtonItem"
        Me.EditMethodButtonItem.SubItemsExpandWidth = 14
        Me.EditMethodButtonItem.Text = "Edit method"
        Me.EditMethodButtonItem.Tooltip = "Edit method"
        '
        'DeleteMethodButtonItem
        '
        Me.DeleteMethodButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.DeleteMethodButtonItem.Image = My.Resources.Resources.Delete_16x16
        Me.DeleteMethodButtonItem.Name = "DeleteMethodButtonItem"
        Me.DeleteMethodButtonItem.SubItemsExpandWidth = 14
        Me.DeleteMethodButtonItem.Text = "Delete method"
        Me.DeleteMethodButtonItem.Tooltip = "Delete method"
        '
        'MainRibbonTabItem
        '
        Me.MainRibbonTabItem.Checked = True
        Me.MainRibbonTabItem.Name = "MainRibbonTabItem"
        Me.MainRibbonTabItem.Panel = Me.WorkflowRibbonPanel
        Me.MainRibbonTabItem.Text = "Workflow"
        '
        'Office2007StartButton
        '
        Me.Office2007StartButton.AutoExpandOnClick = True
        Me.Office2007StartButton.CanCustomize = False
        Me.Office2007StartButton.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Image
        Me.Office2007StartButton.Image = My.Resources.Resources.GartaNia_32x32
        Me.Office2007StartButton.ImagePaddingHorizontal = 2
        Me.Office2007StartButton.ImagePaddingVertical = 2
        Me.Office2007StartButton.Name = "Office2007StartButton"
        Me.Office2007StartButton.ShowSubItems = False
        Me.Office2007StartButton.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer1})
        Me.Office2007StartButton.Text = "&File"
        '
        'ItemContainer1
        '
        Me.ItemContainer1.BackgroundStyle.Class = "RibbonFileMenuContainer"
        Me.ItemContainer1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer1.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer1.Name = "ItemContainer1"
        Me.ItemContainer1.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ExitButtonItemContainer})
        Me.ItemContainer1.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer1.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ExitButtonItemContainer
        '
        Me.ExitButtonItemContainer.BackgroundStyle.Class = "RibbonFileMenuBottomContainer"
        Me.ExitButtonItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ExitButtonItemContainer.Name = "ExitButtonItemContainer"
        Me.ExitButtonItemContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ExitButtonItem})
        Me.ExitButtonItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ExitButtonItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ExitButtonItem
        '
        Me.ExitButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ExitButtonItem.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ExitButtonItem.Image = My.Resources.Resources.exit_16x16
        Me.ExitButtonItem.Name = "ExitButtonItem"
        Me.ExitButtonItem.SubItemsExpandWidth = 24
        Me.ExitButtonItem.Text = "E&xit"
        '
        'QatCustomizeItem
        '
        Me.QatCustomizeItem.Name = "QatCustomizeItem"
        Me.QatCustomizeItem.Visible = False
        '
        'DotNetBarManagerWorkflowForm
        '
        Me.DotNetBarManagerWorkflowForm.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.F1)
        Me.DotNetBarManagerWorkflowForm.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlC)
        Me.DotNetBarManagerWorkflowForm.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlA)
        Me.DotNetBarManagerWorkflowForm.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlV)
        Me.DotNetBarManagerWorkflowForm.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlX)
        Me.DotNetBarManagerWorkflowForm.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlZ)
        Me.DotNetBarManagerWorkflowForm.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlY)
        Me.DotNetBarManagerWorkflowForm.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.Del)
        Me.DotNetBarManagerWorkflowForm.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.Ins)
        Me.DotNetBarManagerWorkflowForm.BottomDockSite = Me.DockSite4
        Me.DotNetBarManagerWorkflowForm.EnableFullSizeDock = False
        Me.DotNetBarManagerWorkflowForm.LeftDockSite = Me.DockSite1
        Me.DotNetBarManagerWorkflowForm.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.DotNetBarManagerWorkflowForm.ParentForm = Me
        Me.DotNetBarManagerWorkflowForm.RightDockSite = Me.DockSite2
        Me.DotNetBarManagerWorkflowForm.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.DotNetBarManagerWorkflowForm.ToolbarBottomDockSite = Me.DockSite8
        Me.DotNetBarManagerWorkflowForm.ToolbarLeftDockSite = Me.DockSite5
        Me.DotNetBarManagerWorkflowForm.ToolbarRightDockSite = Me.DockSite6
        Me.DotNetBarManagerWorkflowForm.ToolbarTopDockSite = Me.DockSite7
        Me.DotNetBarManagerWorkflowForm.TopDockSite = Me.DockSite3
        '
        'DockSite4
        '
        Me.DockSite4.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite4.Controls.Add(Me.CompilerOutputBar)
        Me.DockSite4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DockSite4.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer(New DevComponents.DotNetBar.DocumentBaseContainer() {New DevComponents.DotNetBar.DocumentBarContainer(Me.CompilerOutputBar, 1154, 135)}, DevComponents.DotNetBar.eOrientation.Vertical)
        Me.DockSite4.Location = New System.Drawing.Point(5, 740)
        Me.DockSite4.Name = "DockSite4"
        Me.DockSite4.Size = New System.Drawing.Size(1154, 138)
        Me.DockSite4.TabIndex = 14
        Me.DockSite4.TabStop = False
        '
        'CompilerOutputBar
        '
        Me.CompilerOutputBar.AccessibleDescription = "DotNetBar Bar (CompilerOutputBar)"
        Me.CompilerOutputBar.AccessibleName = "DotNetBar Bar"
        Me.CompilerOutputBar.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me.CompilerOutputBar.AutoSyncBarCaption = True
        Me.CompilerOutputBar.CloseSingleTab = True
        Me.CompilerOutputBar.Controls.Add(Me.CompilerOutputPanelDockContainer)
        Me.CompilerOutputBar.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CompilerOutputBar.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.Caption
        Me.CompilerOutputBar.IsMaximized = False
        Me.CompilerOutputBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.CompilerOutputDockContainerItem})
        Me.CompilerOutputBar.LayoutType = DevComponents.DotNetBar.eLayoutType.DockContainer
        Me.CompilerOutputBar.Location = New System.Drawing.Point(0, 3)
        Me.CompilerOutputBar.Name = "CompilerOutputBar"
        Me.CompilerOutputBar.Size = New System.Drawing.Size(1154, 135)
        Me.CompilerOutputBar.Stretch = True
        Me.CompilerOutputBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.CompilerOutputBar.TabIndex = 0
        Me.CompilerOutputBar.TabStop = False
        Me.CompilerOutputBar.Text = "Compiler Output DCI"
        '
        'CompilerOutputPanelDockContainer
        '
        Me.CompilerOutputPanelDockContainer.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.CompilerOutputPanelDockContainer.Controls.Add(Me.CompilerOutput)
        Me.CompilerOutputPanelDockContainer.DisabledBackColor = System.Drawing.Color.Empty
        Me.CompilerOutputPanelDockContainer.Location = New System.Drawing.Point(3, 23)
        Me.CompilerOutputPanelDockContainer.Name = "CompilerOutputPanelDockContainer"
        Me.CompilerOutputPanelDockContainer.Size = New System.Drawing.Size(1148, 109)
        Me.CompilerOutputPanelDockContainer.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.CompilerOutputPanelDockContainer.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.CompilerOutputPanelDockContainer.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.CompilerOutputPanelDockContainer.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.CompilerOutputPanelDockContainer.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.CompilerOutputPanelDockContainer.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.CompilerOutputPanelDockContainer.Style.GradientAngle = 90
        Me.CompilerOutputPanelDockContainer.TabIndex = 0
        '
        'CompilerOutput
        '
        Me.CompilerOutput.BackColor = System.Drawing.Color.White
        Me.CompilerOutput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CompilerOutput.Location = New System.Drawing.Point(0, 0)
        Me.CompilerOutput.Name = "CompilerOutput"
        Me.CompilerOutput.Size = New System.Drawing.Size(1148, 109)
        Me.CompilerOutput.TabIndex = 0
        '
        'CompilerOutputDockContainerItem
        '
        Me.CompilerOutputDockContainerItem.Control = Me.CompilerOutputPanelDockContainer
        Me.CompilerOutputDockContainerItem.DefaultFloatingSize = New System.Drawing.Size(174, 300)
        Me.CompilerOutputDockContainerItem.Name = "CompilerOutputDockContainerItem"
        Me.CompilerOutputDockContainerItem.Text = "Compiler Output DCI"
        '
        'DockSite1
        '
        Me.DockSite1.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite1.Controls.Add(Me.ActivitiesBar)
        Me.DockSite1.Dock = System.Windows.Forms.DockStyle.Left
        Me.DockSite1.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer(New DevComponents.DotNetBar.DocumentBaseContainer() {New DevComponents.DotNetBar.DocumentBarContainer(Me.ActivitiesBar, 207, 561)}, DevComponents.DotNetBar.eOrientation.Vertical)
        Me.DockSite1.Location = New System.Drawing.Point(5, 179)
        Me.DockSite1.Name = "DockSite1"
        Me.DockSite1.Size = New System.Drawing.Size(210, 561)
        Me.DockSite1.TabIndex = 11
        Me.DockSite1.TabStop = False
        '
        'ActivitiesBar
        '
        Me.ActivitiesBar.AccessibleDescription = "DotNetBar Bar (ActivitiesBar)"
        Me.ActivitiesBar.AccessibleName = "DotNetBar Bar"
        Me.ActivitiesBar.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me.ActivitiesBar.AutoSyncBarCaption = True
        Me.ActivitiesBar.CloseSingleTab = True
        Me.ActivitiesBar.Controls.Add(Me.PanelDockContainer1)
        Me.ActivitiesBar.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActivitiesBar.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.Caption
        Me.ActivitiesBar.IsMaximized = False
        Me.ActivitiesBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ActivitiesDockContainerItem})
        Me.ActivitiesBar.LayoutType = DevComponents.DotNetBar.eLayoutType.DockContainer
        Me.ActivitiesBar.Location = New System.Drawing.Point(0, 0)
        Me.ActivitiesBar.Name = "ActivitiesBar"
        Me.ActivitiesBar.Size = New System.Drawing.Size(207, 561)
        Me.ActivitiesBar.Stretch = True
        Me.ActivitiesBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ActivitiesBar.TabIndex = 0
        Me.ActivitiesBar.TabStop = False
        Me.ActivitiesBar.Text = "Activities"
        '
        'PanelDockContainer1
        '
        Me.PanelDockContainer1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelDockContainer1.Controls.Add(Me.ToolBoxContainerPanelEx)
        Me.PanelDockContainer1.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelDockContainer1.Location = New System.Drawing.Point(3, 23)
        Me.PanelDockContainer1.Name = "PanelDockContainer1"
        Me.PanelDockContainer1.Size = New System.Drawing.Size(201, 535)
        Me.PanelDockContainer1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelDockContainer1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.PanelDockContainer1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.PanelDockContainer1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.PanelDockContainer1.Style.GradientAngle = 90
        Me.PanelDockContainer1.TabIndex = 0
        '
        'ToolBoxContainerPanelEx
        '
        Me.ToolBoxContainerPanelEx.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ToolBoxContainerPanelEx.DisabledBackColor = System.Drawing.Color.Empty
        Me.ToolBoxContainerPanelEx.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolBoxContainerPanelEx.Location = New System.Drawing.Point(0, 0)
        Me.ToolBoxContainerPanelEx.Name = "ToolBoxContainerPanelEx"
        Me.ToolBoxContainerPanelEx.Size = New System.Drawing.Size(201, 535)
        Me.ToolBoxContainerPanelEx.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.ToolBoxContainerPanelEx.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.ToolBoxContainerPanelEx.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.ToolBoxContainerPanelEx.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.ToolBoxContainerPanelEx.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ToolBoxContainerPanelEx.Style.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolBoxContainerPanelEx.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.ToolBoxContainerPanelEx.Style.GradientAngle = 90
        Me.ToolBoxContainerPanelEx.TabIndex = 3
        Me.ToolBoxContainerPanelEx.Text = "ToolBox"
        '
        'ActivitiesDockContainerItem
        '
        Me.ActivitiesDockContainerItem.Control = Me.PanelDockContainer1
        Me.ActivitiesDockContainerItem.DefaultFloatingSize = New System.Drawing.Size(174, 300)
        Me.ActivitiesDockContainerItem.Name = "ActivitiesDockContainerItem"
        Me.ActivitiesDockContainerItem.Text = "Activities"
        '
        'DockSite2
        '
        Me.DockSite2.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite2.Controls.Add(Me.PropertiesBar)
        Me.DockSite2.Controls.Add(Me.WorkflowMethodBar)
        Me.DockSite2.Controls.Add(Me.WorkflowPropertyBar)
        Me.DockSite2.Dock = System.Windows.Forms.DockStyle.Right
        Me.DockSite2.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer(New DevComponents.DotNetBar.DocumentBaseContainer() {New DevComponents.DotNetBar.DocumentBarContainer(Me.WorkflowPropertyBar, 217, 153), New DevComponents.DotNetBar.DocumentBarContainer(Me.WorkflowMethodBar, 217, 153), New DevComponents.DotNetBar.DocumentBarContainer(Me.PropertiesBar, 217, 249)}, DevComponents.DotNetBar.eOrientation.Vertical)
        Me.DockSite2.Location = New System.Drawing.Point(939, 179)
        Me.DockSite2.Name = "DockSite2"
        Me.DockSite2.Size = New System.Drawing.Size(220, 561)
        Me.DockSite2.TabIndex = 12
        Me.DockSite2.TabStop = False
        '
        'PropertiesBar
        '
        Me.PropertiesBar.AccessibleDescription = "DotNetBar Bar (PropertiesBar)"
        Me.PropertiesBar.AccessibleName = "DotNetBar Bar"
        Me.PropertiesBar.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me.PropertiesBar.AutoSyncBarCaption = True
        Me.PropertiesBar.CloseSingleTab = True
        Me.PropertiesBar.Controls.Add(Me.PropertiesPanelDockContainer)
        Me.PropertiesBar.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PropertiesBar.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.Caption
        Me.PropertiesBar.IsMaximized = False
        Me.PropertiesBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.PropertiesDockContainerItem})
        Me.PropertiesBar.LayoutType = DevComponents.DotNetBar.eLayoutType.DockContainer
        Me.PropertiesBar.Location = New System.Drawing.Point(3, 312)
        Me.PropertiesBar.Name = "PropertiesBar"
        Me.PropertiesBar.Size = New System.Drawing.Size(217, 249)
        Me.PropertiesBar.Stretch = True
        Me.PropertiesBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PropertiesBar.TabIndex = 1
        Me.PropertiesBar.TabStop = False
        Me.PropertiesBar.Text = "Properties"
        '
        'PropertiesPanelDockContainer
        '
        Me.PropertiesPanelDockContainer.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PropertiesPanelDockContainer.Controls.Add(Me.PropertiesPanelEx)
        Me.PropertiesPanelDockContainer.DisabledBackColor = System.Drawing.Color.Empty
        Me.PropertiesPanelDockContainer.Location = New System.Drawing.Point(3, 23)
        Me.PropertiesPanelDockContainer.Name = "PropertiesPanelDockContainer"
        Me.PropertiesPanelDockContainer.Size = New System.Drawing.Size(211, 223)
        Me.PropertiesPanelDockContainer.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PropertiesPanelDockContainer.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.PropertiesPanelDockContainer.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.PropertiesPanelDockContainer.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.PropertiesPanelDockContainer.Style.GradientAngle = 90
        Me.PropertiesPanelDockContainer.TabIndex = 0
        Me.PropertiesPanelDockContainer.Text = "Properties"
        '
        'PropertiesPanelEx
        '
        Me.PropertiesPanelEx.CanvasColor = System.Drawing.SystemColors.Control
        Me.PropertiesPanelEx.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PropertiesPanelEx.Controls.Add(Me.PropertiesAdvPropertyGrid)
        Me.PropertiesPanelEx.DisabledBackColor = System.Drawing.Color.Empty
        Me.PropertiesPanelEx.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropertiesPanelEx.Location = New System.Drawing.Point(0, 0)
        Me.PropertiesPanelEx.Name = "PropertiesPanelEx"
        Me.PropertiesPanelEx.Size = New System.Drawing.Size(211, 223)
        Me.PropertiesPanelEx.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PropertiesPanelEx.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PropertiesPanelEx.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PropertiesPanelEx.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PropertiesPanelEx.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PropertiesPanelEx.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PropertiesPanelEx.Style.GradientAngle = 90
        Me.PropertiesPanelEx.TabIndex = 0
        Me.PropertiesPanelEx.Text = "Properties"
        '
        'PropertiesAdvPropertyGrid
        '
        Me.PropertiesAdvPropertyGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropertiesAdvPropertyGrid.GridLinesColor = System.Drawing.Color.WhiteSmoke
        Me.PropertiesAdvPropertyGrid.Location = New System.Drawing.Point(0, 0)
        Me.PropertiesAdvPropertyGrid.Name = "PropertiesAdvPropertyGrid"
        Me.PropertiesAdvPropertyGrid.Size = New System.Drawing.Size(211, 223)
        Me.PropertiesAdvPropertyGrid.TabIndex = 0
        Me.PropertiesAdvPropertyGrid.Text = "Properties"
        '
        'PropertiesDockContainerItem
        '
        Me.PropertiesDockContainerItem.Control = Me.PropertiesPanelDockContainer
        Me.PropertiesDockContainerItem.DefaultFloatingSize = New System.Drawing.Size(174, 300)
        Me.PropertiesDockContainerItem.Name = "PropertiesDockContainerItem"
        Me.PropertiesDockContainerItem.Text = "Properties"
        '
        'WorkflowMethodBar
        '
        Me.WorkflowMethodBar.AccessibleDescription = "DotNetBar Bar (WorkflowMethodBar)"
        Me.WorkflowMethodBar.AccessibleName = "DotNetBar Bar"
        Me.WorkflowMethodBar.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me.WorkflowMethodBar.AutoSyncBarCaption = True
        Me.WorkflowMethodBar.CloseSingleTab = True
        Me.WorkflowMethodBar.Controls.Add(Me.WorkflowMethodPanelDockContainer)
        Me.WorkflowMethodBar.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WorkflowMethodBar.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.Caption
        Me.WorkflowMethodBar.IsMaximized = False
        Me.WorkflowMethodBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.WorkflowMethodDockContainerItem})
        Me.WorkflowMethodBar.LayoutType = DevComponents.DotNetBar.eLayoutType.DockContainer
        Me.WorkflowMethodBar.Location = New System.Drawing.Point(3, 156)
        Me.WorkflowMethodBar.Name = "WorkflowMethodBar"
        Me.WorkflowMethodBar.Size = New System.Drawing.Size(217, 153)
        Me.WorkflowMethodBar.Stretch = True
        Me.WorkflowMethodBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.WorkflowMethodBar.TabIndex = 1
        Me.WorkflowMethodBar.TabStop = False
        Me.WorkflowMethodBar.Text = "Workflow method"
        '
        'WorkflowMethodPanelDockContainer
        '
        Me.WorkflowMethodPanelDockContainer.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.WorkflowMethodPanelDockContainer.Controls.Add(Me.MethodDataGridView)
        Me.WorkflowMethodPanelDockContainer.DisabledBackColor = System.Drawing.Color.Empty
        Me.WorkflowMethodPanelDockContainer.Location = New System.Drawing.Point(3, 23)
        Me.WorkflowMethodPanelDockContainer.Name = "WorkflowMethodPanelDockContainer"
        Me.WorkflowMethodPanelDockContainer.Size = New System.Drawing.Size(211, 127)
        Me.WorkflowMethodPanelDockContainer.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.WorkflowMethodPanelDockContainer.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.WorkflowMethodPanelDockContainer.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.WorkflowMethodPanelDockContainer.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.WorkflowMethodPanelDockContainer.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.WorkflowMethodPanelDockContainer.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.WorkflowMethodPanelDockContainer.Style.GradientAngle = 90
        Me.WorkflowMethodPanelDockContainer.TabIndex = 0
        Me.WorkflowMethodPanelDockContainer.Text = "Workflow methods"
        '
        'MethodDataGridView
        '
        Me.MethodDataGridView.AllowUserToAddRows = False
        Me.MethodDataGridView.AllowUserToDeleteRows = False
        Me.MethodDataGridView.AutoGenerateColumns = False
        Me.MethodDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.MethodDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.MethodDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.MethodDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.WorkflowVersionMethodIdDataGridViewTextBoxColumn, Me.WorkflowVersionDataGridViewTextBoxColumn, Me.WorkflowVersionIdDataGridViewTextBoxColumn, Me.MethodNameDataGridViewTextBoxColumn, Me.BodyDataGridViewTextBoxColumn, Me.IsChangedDataGridViewCheckBoxColumn})
        Me.MethodDataGridView.DataSource = Me.WorkflowVersionMethodBindingSource
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.MethodDataGridView.DefaultCellStyle = DataGridViewCellStyle1
        Me.MethodDataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MethodDataGridView.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.MethodDataGridView.Location = New System.Drawing.Point(0, 0)
        Me.MethodDataGridView.MultiSelect = False
        Me.MethodDataGridView.Name = "MethodDataGridView"
        Me.MethodDataGridView.ReadOnly = True
        Me.MethodDataGridView.RowHeadersVisible = False
        Me.MethodDataGridView.Size = New System.Drawing.Size(211, 127)
        Me.MethodDataGridView.TabIndex = 1
        '
        'WorkflowVersionMethodIdDataGridViewTextBoxColumn
        '
        Me.WorkflowVersionMethodIdDataGridViewTextBoxColumn.DataPropertyName = "WorkflowVersionMethodId"
        Me.WorkflowVersionMethodIdDataGridViewTextBoxColumn.HeaderText = "WorkflowVersionMethodId"
        Me.WorkflowVersionMethodIdDataGridViewTextBoxColumn.Name = "WorkflowVersionMethodIdDataGridViewTextBoxColumn"
        Me.WorkflowVersionMethodIdDataGridViewTextBoxColumn.ReadOnly = True
        Me.WorkflowVersionMethodIdDataGridViewTextBoxColumn.Visible = False
        '
        'WorkflowVersionDataGridViewTextBoxColumn
        '
        Me.WorkflowVersionDataGridViewTextBoxColumn.DataPropertyName = "WorkflowVersion"
        Me.WorkflowVersionDataGridViewTextBoxColumn.HeaderText = "WorkflowVersion"
        Me.WorkflowVersionDataGridViewTextBoxColumn.Name = "WorkflowVersionDataGridViewTextBoxColumn"
        Me.WorkflowVersionDataGridViewTextBoxColumn.ReadOnly = True
        Me.WorkflowVersionDataGridViewTextBoxColumn.Visible = False
        '
        'WorkflowVersionIdDataGridViewTextBoxColumn
        '
        Me.WorkflowVersionIdDataGridViewTextBoxColumn.DataPropertyName = "WorkflowVersionId"
        Me.WorkflowVersionIdDataGridViewTextBoxColumn.HeaderText = "WorkflowVersionId"
        Me.WorkflowVersionIdDataGridViewTextBoxColumn.Name = "WorkflowVersionIdDataGridViewTextBoxColumn"
        Me.WorkflowVersionIdDataGridViewTextBoxColumn.ReadOnly = True
        Me.WorkflowVersionIdDataGridViewTextBoxColumn.Visible = False
        '
        'MethodNameDataGridViewTextBoxColumn
        '
        Me.MethodNameDataGridViewTextBoxColumn.DataPropertyName = "MethodName"
        Me.MethodNameDataGridViewTextBoxColumn.HeaderText = "MethodName"
        Me.MethodNameDataGridViewTextBoxColumn.Name = "MethodNameDataGridViewTextBoxColumn"
        Me.MethodNameDataGridViewTextBoxColumn.ReadOnly = True
        '
        'BodyDataGridViewTextBoxColumn
        '
        Me.BodyDataGridViewTextBoxColumn.DataPropertyName = "Body"
        Me.BodyDataGridViewTextBoxColumn.HeaderText = "Body"
        Me.BodyDataGridViewTextBoxColumn.Name = "BodyDataGridViewTextBoxColumn"
        Me.BodyDataGridViewTextBoxColumn.ReadOnly = True
        Me.BodyDataGridViewTextBoxColumn.Visible = False
        '
        'IsChangedDataGridViewCheckBoxColumn
        '
        Me.IsChangedDataGridViewCheckBoxColumn.DataPropertyName = "IsChanged"
        Me.IsChangedDataGridViewCheckBoxColumn.HeaderText = "IsChanged"
        Me.IsChangedDataGridViewCheckBoxColumn.Name = "IsChangedDataGridViewCheckBoxColumn"
        Me.IsChangedDataGridViewCheckBoxColumn.ReadOnly = True
        Me.IsChangedDataGridViewCheckBoxColumn.Visible = False
        '
        'WorkflowMethodDockContainerItem
        '
        Me.WorkflowMethodDockContainerItem.Control = Me.WorkflowMethodPanelDockContainer
        Me.WorkflowMethodDockContainerItem.DefaultFloatingSize = New System.Drawing.Size(174, 300)
        Me.WorkflowMethodDockContainerItem.Name = "WorkflowMethodDockContainerItem"
        Me.WorkflowMethodDockContainerItem.Text = "Workflow method"
        '
        'WorkflowPropertyBar
        '
        Me.WorkflowPropertyBar.AccessibleDescription = "DotNetBar Bar (WorkflowPropertyBar)"
        Me.WorkflowPropertyBar.AccessibleName = "DotNetBar Bar"
        Me.WorkflowPropertyBar.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me.WorkflowPropertyBar.AutoSyncBarCaption = True
        Me.WorkflowPropertyBar.CloseSingleTab = True
        Me.WorkflowPropertyBar.Controls.Add(Me.WorkflowPropertyPanelDockContainer)
        Me.WorkflowPropertyBar.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WorkflowPropertyBar.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.Caption
        Me.WorkflowPropertyBar.IsMaximized = False
        Me.WorkflowPropertyBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.WorkflowPropertyDockContainerItem})
        Me.WorkflowPropertyBar.LayoutType = DevComponents.DotNetBar.eLayoutType.DockContainer
        Me.WorkflowPropertyBar.Location = New System.Drawing.Point(3, 0)
        Me.WorkflowPropertyBar.Name = "WorkflowPropertyBar"
        Me.WorkflowPropertyBar.Size = New System.Drawing.Size(217, 153)
        Me.WorkflowPropertyBar.Stretch = True
        Me.WorkflowPropertyBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.WorkflowPropertyBar.TabIndex = 0
        Me.WorkflowPropertyBar.TabStop = False
        Me.WorkflowPropertyBar.Text = "Workflow property"
        '
        'WorkflowPropertyPanelDockContainer
        '
        Me.WorkflowPropertyPanelDockContainer.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.WorkflowPropertyPanelDockContainer.Controls.Add(Me.PropertyDataGridView)
        Me.WorkflowPropertyPanelDockContainer.DisabledBackColor = System.Drawing.Color.Empty
        Me.WorkflowPropertyPanelDockContainer.Location = New System.Drawing.Point(3, 23)
        Me.WorkflowPropertyPanelDockContainer.Name = "WorkflowPropertyPanelDockContainer"
        Me.WorkflowPropertyPanelDockContainer.Size = New System.Drawing.Size(211, 127)
        Me.WorkflowPropertyPanelDockContainer.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.WorkflowPropertyPanelDockContainer.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.WorkflowPropertyPanelDockContainer.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.WorkflowPropertyPanelDockContainer.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.WorkflowPropertyPanelDockContainer.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.WorkflowPropertyPanelDockContainer.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.WorkflowPropertyPanelDockContainer.Style.GradientAngle = 90
        Me.WorkflowPropertyPanelDockContainer.TabIndex = 0
        Me.WorkflowPropertyPanelDockContainer.Text = "Workflow properties"
        '
        'PropertyDataGridView
        '
        Me.PropertyDataGridView.AllowUserToAddRows = False
        Me.PropertyDataGridView.AllowUserToDeleteRows = False
        Me.PropertyDataGridView.AutoGenerateColumns = False
        Me.PropertyDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.PropertyDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.PropertyDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PropertyDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.WorkflowVersionPropertyIdDataGridViewTextBoxColumn, Me.WorkflowVersionIdDataGridViewTextBoxColumn1, Me.WorkflowVersionDataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn1, Me.DataTypeDataGridViewTextBoxColumn, Me.DataTypeNameDataGridViewTextBoxColumn, Me.IsChangedDataGridViewCheckBoxColumn1})
        Me.PropertyDataGridView.DataSource = Me.WorkflowVersionPropertyBindingSource
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PropertyDataGridView.DefaultCellStyle = DataGridViewCellStyle2
        Me.PropertyDataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropertyDataGridView.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.PropertyDataGridView.Location = New System.Drawing.Point(0, 0)
        Me.PropertyDataGridView.MultiSelect = False
        Me.PropertyDataGridView.Name = "PropertyDataGridView"
        Me.PropertyDataGridView.ReadOnly = True
        Me.PropertyDataGridView.RowHeadersVisible = False
        Me.PropertyDataGridView.Size = New System.Drawing.Size(211, 127)
        Me.PropertyDataGridView.TabIndex = 2
        '
        'WorkflowVersionPropertyIdDataGridViewTextBoxColumn
        '
        Me.WorkflowVersionPropertyIdDataGridViewTextBoxColumn.DataPropertyName = "WorkflowVersionPropertyId"
        Me.WorkflowVersionPropertyIdDataGridViewTextBoxColumn.HeaderText = "WorkflowVersionPropertyId"
        Me.WorkflowVersionPropertyIdDataGridViewTextBoxColumn.Name = "WorkflowVersionPropertyIdDataGridViewTextBoxColumn"
        Me.WorkflowVersionPropertyIdDataGridViewTextBoxColumn.ReadOnly = True
        Me.WorkflowVersionPropertyIdDataGridViewTextBoxColumn.Visible = False
        '
        'WorkflowVersionIdDataGridViewTextBoxColumn1
        '
        Me.WorkflowVersionIdDataGridViewTextBoxColumn1.DataPropertyName = "WorkflowVersionId"
        Me.WorkflowVersionIdDataGridViewTextBoxColumn1.HeaderText = "WorkflowVersionId"
        Me.WorkflowVersionIdDataGridViewTextBoxColumn1.Name = "WorkflowVersionIdDataGridViewTextBoxColumn1"
        Me.WorkflowVersionIdDataGridViewTextBoxColumn1.ReadOnly = True
        Me.WorkflowVersionIdDataGridViewTextBoxColumn1.Visible = False
        '
        'WorkflowVersionDataGridViewTextBoxColumn1
        '
        Me.WorkflowVersionDataGridViewTextBoxColumn1.DataPropertyName = "WorkflowVersion"
        Me.WorkflowVersionDataGridViewTextBoxColumn1.HeaderText = "WorkflowVersion"
        Me.WorkflowVersionDataGridViewTextBoxColumn1.Name = "WorkflowVersionDataGridViewTextBoxColumn1"
        Me.WorkflowVersionDataGridViewTextBoxColumn1.ReadOnly = True
        Me.WorkflowVersionDataGridViewTextBoxColumn1.Visible = False
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "Name"
        Me.DataGridViewTextBoxColumn1.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        '
        'DataTypeDataGridViewTextBoxColumn
        '
        Me.DataTypeDataGridViewTextBoxColumn.DataPropertyName = "DataType"
        Me.DataTypeDataGridViewTextBoxColumn.HeaderText = "DataType"
        Me.DataTypeDataGridViewTextBoxColumn.Name = "DataTypeDataGridViewTextBoxColumn"
        Me.DataTypeDataGridViewTextBoxColumn.ReadOnly = True
        Me.DataTypeDataGridViewTextBoxColumn.Visible = False
        '
        'DataTypeNameDataGridViewTextBoxColumn
        '
        Me.DataTypeNameDataGridViewTextBoxColumn.DataPropertyName = "DataTypeName"
        Me.DataTypeNameDataGridViewTextBoxColumn.HeaderText = "DataTypeName"
        Me.DataTypeNameDataGridViewTextBoxColumn.Name = "DataTypeNameDataGridViewTextBoxColumn"
        Me.DataTypeNameDataGridViewTextBoxColumn.ReadOnly = True
        Me.DataTypeNameDataGridViewTextBoxColumn.Visible = False
        '
        'IsChangedDataGridViewCheckBoxColumn1
        '
        Me.IsChangedDataGridViewCheckBoxColumn1.DataPropertyName = "IsChanged"
        Me.IsChangedDataGridViewCheckBoxColumn1.HeaderText = "IsChanged"
        Me.IsChangedDataGridViewCheckBoxColumn1.Name = "IsChangedDataGridViewCheckBoxColumn1"
        Me.IsChangedDataGridViewCheckBoxColumn1.ReadOnly = True
        Me.IsChangedDataGridViewCheckBoxColumn1.Visible = False
        '
        'WorkflowPropertyDockContainerItem
        '
        Me.WorkflowPropertyDockContainerItem.Control = Me.WorkflowPropertyPanelDockContainer
        Me.WorkflowPropertyDockContainerItem.DefaultFloatingSize = New System.Drawing.Size(174, 300)
        Me.WorkflowPropertyDockContainerItem.Name = "WorkflowPropertyDockContainerItem"
        Me.WorkflowPropertyDockContainerItem.Text = "Workflow property"
        '
        'DockSite8
        '
        Me.DockSite8.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite8.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DockSite8.Location = New System.Drawing.Point(5, 878)
        Me.DockSite8.Name = "DockSite8"
        Me.DockSite8.Size = New System.Drawing.Size(1154, 0)
        Me.DockSite8.TabIndex = 18
        Me.DockSite8.TabStop = False
        '
        'DockSite5
        '
        Me.DockSite5.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite5.Dock = System.Windows.Forms.DockStyle.Left
        Me.DockSite5.Location = New System.Drawing.Point(5, 1)
        Me.DockSite5.Name = "DockSite5"
        Me.DockSite5.Size = New System.Drawing.Size(0, 877)
        Me.DockSite5.TabIndex = 15
        Me.DockSite5.TabStop = False
        '
        'DockSite6
        '
        Me.DockSite6.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite6.Dock = System.Windows.Forms.DockStyle.Right
        Me.DockSite6.Location = New System.Drawing.Point(1159, 1)
        Me.DockSite6.Name = "DockSite6"
        Me.DockSite6.Size = New System.Drawing.Size(0, 877)
        Me.DockSite6.TabIndex = 16
        Me.DockSite6.TabStop = False
        '
        'DockSite7
        '
        Me.DockSite7.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite7.Dock = System.Windows.Forms.DockStyle.Top
        Me.DockSite7.Location = New System.Drawing.Point(5, 1)
        Me.DockSite7.Name = "DockSite7"
        Me.DockSite7.Size = New System.Drawing.Size(1154, 0)
        Me.DockSite7.TabIndex = 17
        Me.DockSite7.TabStop = False
        '
        'DockSite3
        '
        Me.DockSite3.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite3.Dock = System.Windows.Forms.DockStyle.Top
        Me.DockSite3.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer()
        Me.DockSite3.Location = New System.Drawing.Point(5, 1)
        Me.DockSite3.Name = "DockSite3"
        Me.DockSite3.Size = New System.Drawing.Size(1154, 0)
        Me.DockSite3.TabIndex = 13
        Me.DockSite3.TabStop = False
        '
        'DesignWorkflowForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1164, 880)
        Me.Controls.Add(Me.WorkfloeDesignerPanelEx)
        Me.Controls.Add(Me.DockSite2)
        Me.Controls.Add(Me.DockSite1)
        Me.Controls.Add(Me.WorkflowRibbonControl)
        Me.Controls.Add(Me.DockSite3)
        Me.Controls.Add(Me.DockSite4)
        Me.Controls.Add(Me.DockSite5)
        Me.Controls.Add(Me.DockSite6)
        Me.Controls.Add(Me.DockSite7)
        Me.Controls.Add(Me.DockSite8)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimumSize = New System.Drawing.Size(1164, 880)
        Me.Name = "DesignWorkflowForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Designing workflow '{0}'"
        CType(Me.WorkflowVersionPropertyBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WorkflowVersionBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WorkflowVersionMethodBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WorkflowRibbonControl.ResumeLayout(False)
        Me.WorkflowRibbonControl.PerformLayout()
        Me.WorkflowRibbonPanel.ResumeLayout(False)
        Me.DockSite4.ResumeLayout(False)
        CType(Me.CompilerOutputBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CompilerOutputBar.ResumeLayout(False)
        Me.CompilerOutputPanelDockContainer.ResumeLayout(False)
        Me.DockSite1.ResumeLayout(False)
        CType(Me.ActivitiesBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ActivitiesBar.ResumeLayout(False)
        Me.PanelDockContainer1.ResumeLayout(False)
        Me.DockSite2.ResumeLayout(False)
        CType(Me.PropertiesBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PropertiesBar.ResumeLayout(False)
        Me.PropertiesPanelDockContainer.ResumeLayout(False)
        Me.PropertiesPanelEx.ResumeLayout(False)
        CType(Me.PropertiesAdvPropertyGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WorkflowMethodBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WorkflowMethodBar.ResumeLayout(False)
        Me.WorkflowMethodPanelDockContainer.ResumeLayout(False)
        CType(Me.MethodDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WorkflowPropertyBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WorkflowPropertyBar.ResumeLayout(False)
        Me.WorkflowPropertyPanelDockContainer.ResumeLayout(False)
        CType(Me.PropertyDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CompilerOutput As CompilerOutput
    Friend WithEvents DockContainerItem1 As DevComponents.DotNetBar.DockContainerItem
    Friend WithEvents WorkflowVersionMethodBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents WorkflowVersionBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents WorkflowVersionPropertyBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents NameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents QatCustomizeItem As DevComponents.DotNetBar.QatCustomizeItem
    Friend WithEvents PropertyDataGridView As DevComponents.DotNetBar.Controls.DataGridViewX
    Friend WithEvents WorkflowVersionPropertyIdDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents WorkflowVersionIdDataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents WorkflowVersionDataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataTypeDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataTypeNameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents IsChangedDataGridViewCheckBoxColumn1 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents IsNewObjectDataGridViewCheckBoxColumn1 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents MethodDataGridView As DevComponents.DotNetBar.Controls.DataGridViewX
    Friend WithEvents WorkflowVersionMethodIdDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents WorkflowVersionDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents WorkflowVersionIdDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MethodNameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BodyDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents IsChangedDataGridViewCheckBoxColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents IsNewObjectDataGridViewCheckBoxColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents PropertiesAdvPropertyGrid As DevComponents.DotNetBar.AdvPropertyGrid
    Private WithEvents WorkfloeDesignerPanelEx As DevComponents.DotNetBar.PanelEx
    Private WithEvents WorkflowRibbonControl As DevComponents.DotNetBar.RibbonControl
    Private WithEvents WorkflowRibbonPanel As DevComponents.DotNetBar.RibbonPanel
    Private WithEvents ActionRibbonBar As DevComponents.DotNetBar.RibbonBar
    Private WithEvents MainRibbonTabItem As DevComponents.DotNetBar.RibbonTabItem
    Private WithEvents Office2007StartButton As DevComponents.DotNetBar.Office2007StartButton
    Private WithEvents CompileButtonItem As DevComponents.DotNetBar.ButtonItem
    Private WithEvents PublishButtonItem As DevComponents.DotNetBar.ButtonItem
    Private WithEvents EditButtonItem As DevComponents.DotNetBar.ButtonItem
    Private WithEvents ItemContainer1 As DevComponents.DotNetBar.ItemContainer
    Private WithEvents ExitButtonItemContainer As DevComponents.DotNetBar.ItemContainer
    Private WithEvents ExitButtonItem As DevComponents.DotNetBar.ButtonItem
    Private WithEvents DotNetBarManagerWorkflowForm As DevComponents.DotNetBar.DotNetBarManager
    Private WithEvents DockSite4 As DevComponents.DotNetBar.DockSite
    Private WithEvents CompilerOutputBar As DevComponents.DotNetBar.Bar
    Private WithEvents CompilerOutputPanelDockContainer As DevComponents.DotNetBar.PanelDockContainer
    Private WithEvents CompilerOutputDockContainerItem As DevComponents.DotNetBar.DockContainerItem
    Private WithEvents DockSite1 As DevComponents.DotNetBar.DockSite
    Private WithEvents WorkflowPropertyBar As DevComponents.DotNetBar.Bar
    Private WithEvents DockSite2 As DevComponents.DotNetBar.DockSite
    Private WithEvents DockSite3 As DevComponents.DotNetBar.DockSite
    Private WithEvents DockSite5 As DevComponents.DotNetBar.DockSite
    Private WithEvents DockSite6 As DevComponents.DotNetBar.DockSite
    Private WithEvents DockSite7 As DevComponents.DotNetBar.DockSite
    Private WithEvents DockSite8 As DevComponents.DotNetBar.DockSite
    Private WithEvents WorkflowMethodPanelDockContainer As DevComponents.DotNetBar.PanelDockContainer
    Private WithEvents WorkflowMethodDockContainerItem As DevComponents.DotNetBar.DockContainerItem
    Private WithEvents WorkflowPropertyPanelDockContainer As DevComponents.DotNetBar.PanelDockContainer
    Private WithEvents WorkflowPropertyDockContainerItem As DevComponents.DotNetBar.DockContainerItem
    Private WithEvents WorkflowMethodRibbonBar As DevComponents.DotNetBar.RibbonBar
    Private WithEvents AddMethodButtonItem As DevComponents.DotNetBar.ButtonItem
    Private WithEvents EditMethodButtonItem As DevComponents.DotNetBar.ButtonItem
    Private WithEvents DeleteMethodButtonItem As DevComponents.DotNetBar.ButtonItem
    Private WithEvents WorkflowPropertyRibbonBar As DevComponents.DotNetBar.RibbonBar
    Private WithEvents AddPropertyButtonItem As DevComponents.DotNetBar.ButtonItem
    Private WithEvents EditPropertyButtonItem As DevComponents.DotNetBar.ButtonItem
    Private WithEvents DeletePropertyButtonItem As DevComponents.DotNetBar.ButtonItem
    Private WithEvents ActivitiesBar As DevComponents.DotNetBar.Bar
    Private WithEvents PanelDockContainer1 As DevComponents.DotNetBar.PanelDockContainer
    Private WithEvents ActivitiesDockContainerItem As DevComponents.DotNetBar.DockContainerItem
    Private WithEvents ToolBoxContainerPanelEx As DevComponents.DotNetBar.PanelEx
    Private WithEvents PropertiesBar As DevComponents.DotNetBar.Bar
    Private WithEvents PropertiesPanelDockContainer As DevComponents.DotNetBar.PanelDockContainer
    Private WithEvents PropertiesDockContainerItem As DevComponents.DotNetBar.DockContainerItem
    Private WithEvents PropertiesPanelEx As DevComponents.DotNetBar.PanelEx
    Private WithEvents WorkflowMethodBar As DevComponents.DotNetBar.Bar
    Private WithEvents SaveRibbonBar As DevComponents.DotNetBar.RibbonBar
    Private WithEvents SaveButtonItem As DevComponents.DotNetBar.ButtonItem
End Class
