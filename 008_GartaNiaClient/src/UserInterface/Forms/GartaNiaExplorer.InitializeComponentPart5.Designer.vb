Namespace UserInterface.Forms
Partial Class GartaNiaExplorer
    Inherits GartaNia.Client.UserInterface.BaseClasses.FormBase
    Implements System.Windows.Forms.IMessageFilter, IHiddableForm, IHotKeysDefinable

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart5()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GartaNiaExplorer))
        '
        'AgendaMeetingGetFixedItemsButtonItem
        '
        Me.AgendaMeetingGetFixedItemsButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        Me.AgendaMeetingGetFixedItemsButtonItem.Name = "AgendaMeetingGetFixedItemsButtonItem"
        Me.AgendaMeetingGetFixedItemsButtonItem.PseudoHotKeys = ""
        Me.AgendaMeetingGetFixedItemsButtonItem.SubItemsExpandWidth = 14
        Me.AgendaMeetingGetFixedItemsButtonItem.Text = "!Get fixed items"
        '
        'AgendaMeetingModeButtonItem
        '
        Me.AgendaMeetingModeButtonItem.ButtonDescription = Nothing
        Me.AgendaMeetingModeButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AgendaMeetingModeButtonItem.HelpPath = Nothing
        Me.AgendaMeetingModeButtonItem.Image = CType(resources.GetObject("AgendaMeetingModeButtonItem.Image"), System.Drawing.Image)
        Me.AgendaMeetingModeButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        Me.AgendaMeetingModeButtonItem.Name = "AgendaMeetingModeButtonItem"
        Me.AgendaMeetingModeButtonItem.PseudoHotKeys = ""
        Me.AgendaMeetingModeButtonItem.Text = "!Meeting mode"
        '
        'AgendaFunctionsRibbonBar
        '
        Me.AgendaFunctionsRibbonBar.AutoOverflowEnabled = True
        Me.AgendaFunctionsRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AgendaFunctionsRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AgendaFunctionsRibbonBar.ContainerControlProcessDialogKey = True
        Me.AgendaFunctionsRibbonBar.DragDropSupport = True
        Me.AgendaFunctionsRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.AgendaFunctionsContainer, Me.AgendaFunctionsContainer2})
        Me.AgendaFunctionsRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.AgendaFunctionsRibbonBar.Location = New System.Drawing.Point(262, 0)
        Me.AgendaFunctionsRibbonBar.Name = "AgendaFunctionsRibbonBar"
        Me.AgendaFunctionsRibbonBar.Size = New System.Drawing.Size(302, 102)
        Me.AgendaFunctionsRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.AgendaFunctionsRibbonBar.TabIndex = 6
        Me.AgendaFunctionsRibbonBar.Text = "!Functions"
        Me.AgendaFunctionsRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AgendaFunctionsRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'AgendaFunctionsContainer
        '
        Me.AgendaFunctionsContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AgendaFunctionsContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.AgendaFunctionsContainer.Name = "AgendaFunctionsContainer"
        Me.AgendaFunctionsContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.AgendaFunctionsPropertiesButtonItem, Me.AgendaFunctionsDeleteButtonItem, Me.AgendaFunctionsRefreshButtonItem})
        Me.AgendaFunctionsContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AgendaFunctionsContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'AgendaFunctionsPropertiesButtonItem
        '
        Me.AgendaFunctionsPropertiesButtonItem.ButtonDescription = Nothing
        Me.AgendaFunctionsPropertiesButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AgendaFunctionsPropertiesButtonItem.Enabled = False
        Me.AgendaFunctionsPropertiesButtonItem.HelpPath = Nothing
        Me.AgendaFunctionsPropertiesButtonItem.Image = CType(resources.GetObject("AgendaFunctionsPropertiesButtonItem.Image"), System.Drawing.Image)
        Me.AgendaFunctionsPropertiesButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        Me.AgendaFunctionsPropertiesButtonItem.Name = "AgendaFunctionsPropertiesButtonItem"
        Me.AgendaFunctionsPropertiesButtonItem.PseudoHotKeys = ""
        Me.AgendaFunctionsPropertiesButtonItem.Text = "!Properties"
        '
        'AgendaFunctionsDeleteButtonItem
        '
        Me.AgendaFunctionsDeleteButtonItem.ButtonDescription = Nothing
        Me.AgendaFunctionsDeleteButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AgendaFunctionsDeleteButtonItem.Enabled = False
        Me.AgendaFunctionsDeleteButtonItem.HelpPath = Nothing
        Me.AgendaFunctionsDeleteButtonItem.Image = CType(resources.GetObject("AgendaFunctionsDeleteButtonItem.Image"), System.Drawing.Image)
        Me.AgendaFunctionsDeleteButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        Me.AgendaFunctionsDeleteButtonItem.Name = "AgendaFunctionsDeleteButtonItem"
        Me.AgendaFunctionsDeleteButtonItem.PseudoHotKeys = ""
        Me.AgendaFunctionsDeleteButtonItem.Text = "!Delete"
        '
        'AgendaFunctionsRefreshButtonItem
        '
        Me.AgendaFunctionsRefreshButtonItem.ButtonDescription = Nothing
        Me.AgendaFunctionsRefreshButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AgendaFunctionsRefreshButtonItem.Enabled = False
        Me.AgendaFunctionsRefreshButtonItem.HelpPath = Nothing
        Me.AgendaFunctionsRefreshButtonItem.Image = CType(resources.GetObject("AgendaFunctionsRefreshButtonItem.Image"), System.Drawing.Image)
        Me.AgendaFunctionsRefreshButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        Me.AgendaFunctionsRefreshButtonItem.Name = "AgendaFunctionsRefreshButtonItem"
        Me.AgendaFunctionsRefreshButtonItem.PseudoHotKeys = ""
        Me.AgendaFunctionsRefreshButtonItem.Text = "!Refresh"
        '
        'AgendaFunctionsContainer2
        '
        Me.AgendaFunctionsContainer2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AgendaFunctionsContainer2.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.AgendaFunctionsContainer2.Name = "AgendaFunctionsContainer2"
        Me.AgendaFunctionsContainer2.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.AgendaFunctionsMoveButtonItem})
        Me.AgendaFunctionsContainer2.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AgendaFunctionsContainer2.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'AgendaFunctionsMoveButtonItem
        '
        Me.AgendaFunctionsMoveButtonItem.ButtonDescription = Nothing
        Me.AgendaFunctionsMoveButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AgendaFunctionsMoveButtonItem.HelpPath = ""
        Me.AgendaFunctionsMoveButtonItem.Image = CType(resources.GetObject("AgendaFunctionsMoveButtonItem.Image"), System.Drawing.Image)
        Me.AgendaFunctionsMoveButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        Me.AgendaFunctionsMoveButtonItem.Name = "AgendaFunctionsMoveButtonItem"
        Me.AgendaFunctionsMoveButtonItem.PseudoHotKeys = ""
        Me.AgendaFunctionsMoveButtonItem.Text = "!Move"
        '
        'AgendaSortingRibbonBar
        '
        Me.AgendaSortingRibbonBar.AutoOverflowEnabled = True
        Me.AgendaSortingRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AgendaSortingRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AgendaSortingRibbonBar.ContainerControlProcessDialogKey = True
        Me.AgendaSortingRibbonBar.DragDropSupport = True
        Me.AgendaSortingRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer3})
        Me.AgendaSortingRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.AgendaSortingRibbonBar.Location = New System.Drawing.Point(262, 0)
        Me.AgendaSortingRibbonBar.Name = "AgendaSortingRibbonBar"
        Me.AgendaSortingRibbonBar.Size = New System.Drawing.Size(94, 102)
        Me.AgendaSortingRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.AgendaSortingRibbonBar.TabIndex = 5
        Me.AgendaSortingRibbonBar.Text = "!Sorting"
        Me.AgendaSortingRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AgendaSortingRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ItemContainer3
        '
        Me.ItemContainer3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer3.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer3.Name = "ItemContainer3"
        Me.ItemContainer3.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.AgendaSortByNameGartaNiaRibbonButton, Me.AgendaSortMoveUpGartaNiaRibbonButton, Me.AgendaSortMoveDownGartaNiaRibbonButton})
        Me.ItemContainer3.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer3.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'AgendaSortByNameGartaNiaRibbonButton
        '
        Me.AgendaSortByNameGartaNiaRibbonButton.ButtonDescription = Nothing
        Me.AgendaSortByNameGartaNiaRibbonButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AgendaSortByNameGartaNiaRibbonButton.HelpPath = ""
        Me.AgendaSortByNameGartaNiaRibbonButton.Image = CType(resources.GetObject("AgendaSortByNameGartaNiaRibbonButton.Image"), System.Drawing.Image)
        Me.AgendaSortByNameGartaNiaRibbonButton.Job = CType(-1, Fundamentals.Enums.Job)
        Me.AgendaSortByNameGartaNiaRibbonButton.Name = "AgendaSortByNameGartaNiaRibbonButton"
        Me.AgendaSortByNameGartaNiaRibbonButton.PseudoHotKeys = ""
        Me.AgendaSortByNameGartaNiaRibbonButton.Text = "!By name"
        '
        'AgendaSortMoveUpGartaNiaRibbonButton
        '
        Me.AgendaSortMoveUpGartaNiaRibbonButton.ButtonDescription = Nothing
        Me.AgendaSortMoveUpGartaNiaRibbonButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AgendaSortMoveUpGartaNiaRibbonButton.HelpPath = ""
        Me.AgendaSortMoveUpGartaNiaRibbonButton.Image = CType(resources.GetObject("AgendaSortMoveUpGartaNiaRibbonButton.Image"), System.Drawing.Image)
        Me.AgendaSortMoveUpGartaNiaRibbonButton.Job = CType(-1, Fundamentals.Enums.Job)
        Me.AgendaSortMoveUpGartaNiaRibbonButton.Name = "AgendaSortMoveUpGartaNiaRibbonButton"
        Me.AgendaSortMoveUpGartaNiaRibbonButton.PseudoHotKeys = ""
        Me.AgendaSortMoveUpGartaNiaRibbonButton.Text = "!Up"
        '
        'AgendaSortMoveDownGartaNiaRibbonButton
        '
        Me.AgendaSortMoveDownGartaNiaRibbonButton.ButtonDescription = Nothing
        Me.AgendaSortMoveDownGartaNiaRibbonButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AgendaSortMoveDownGartaNiaRibbonButton.HelpPath = ""
        Me.AgendaSortMoveDownGartaNiaRibbonButton.Image = CType(resources.GetObject("AgendaSortMoveDownGartaNiaRibbonButton.Image"), System.Drawing.Image)
        Me.AgendaSortMoveDownGartaNiaRibbonButton.Job = CType(-1, Fundamentals.Enums.Job)
        Me.AgendaSortMoveDownGartaNiaRibbonButton.Name = "AgendaSortMoveDownGartaNiaRibbonButton"
        Me.AgendaSortMoveDownGartaNiaRibbonButton.PseudoHotKeys = ""
        Me.AgendaSortMoveDownGartaNiaRibbonButton.Text = "!Down"
        '
        'AgendaCreateRibbonBar
        '
        Me.AgendaCreateRibbonBar.AutoOverflowEnabled = True
        Me.AgendaCreateRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AgendaCreateRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AgendaCreateRibbonBar.ContainerControlProcessDialogKey = True
        Me.AgendaCreateRibbonBar.DragDropSupport = True
        Me.AgendaCreateRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.AgendaCreateItemContainer, Me.AgendaCreateItemContainer2})
        Me.AgendaCreateRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.AgendaCreateRibbonBar.Location = New System.Drawing.Point(3, 0)
        Me.AgendaCreateRibbonBar.Name = "AgendaCreateRibbonBar"
        Me.AgendaCreateRibbonBar.Size = New System.Drawing.Size(80, 102)
        Me.AgendaCreateRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.AgendaCreateRibbonBar.TabIndex = 3
        Me.AgendaCreateRibbonBar.Text = "!Create"
        Me.AgendaCreateRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AgendaCreateRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'AgendaCreateItemContainer
        '
        Me.AgendaCreateItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AgendaCreateItemContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.AgendaCreateItemContainer.Name = "AgendaCreateItemContainer"
        Me.AgendaCreateItemContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.AgendaFolderAddGartaNiaRibbonButton, Me.AgendaCommitteeAddGartaNiaRibbonButton, Me.AgendaMeetingCreateButtonItem})
        Me.AgendaCreateItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AgendaCreateItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'AgendaFolderAddGartaNiaRibbonButton
        '
        Me.AgendaFolderAddGartaNiaRibbonButton.ButtonDescription = Nothing
        Me.AgendaFolderAddGartaNiaRibbonButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AgendaFolderAddGartaNiaRibbonButton.HelpPath = ""
        Me.AgendaFolderAddGartaNiaRibbonButton.Image = CType(resources.GetObject("AgendaFolderAddGartaNiaRibbonButton.Image"), System.Drawing.Image)
        Me.AgendaFolderAddGartaNiaRibbonButton.Job = CType(-1, Fundamentals.Enums.Job)
        Me.AgendaFolderAddGartaNiaRibbonButton.Name = "AgendaFolderAddGartaNiaRibbonButton"
        Me.AgendaFolderAddGartaNiaRibbonButton.PseudoHotKeys = ""
        Me.AgendaFolderAddGartaNiaRibbonButton.Text = "!Add"
        '
        'AgendaCommitteeAddGartaNiaRibbonButton
        '
        Me.AgendaCommitteeAddGartaNiaRibbonButton.ButtonDescription = Nothing
        Me.AgendaCommitteeAddGartaNiaRibbonButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AgendaCommitteeAddGartaNiaRibbonButton.HelpPath = ""
        Me.AgendaCommitteeAddGartaNiaRibbonButton.Image = CType(resources.GetObject("AgendaCommitteeAddGartaNiaRibbonButton.Image"), System.Drawing.Image)
        Me.AgendaCommitteeAddGartaNiaRibbonButton.Job = CType(-1, Fundamentals.Enums.Job)
        Me.AgendaCommitteeAddGartaNiaRibbonButton.Name = "AgendaCommitteeAddGartaNiaRibbonButton"
        Me.AgendaCommitteeAddGartaNiaRibbonButton.PseudoHotKeys = ""
        Me.AgendaCommitteeAddGartaNiaRibbonButton.Text = "!Add"
        '
        'AgendaMeetingCreateButtonItem
        '
        Me.AgendaMeetingCreateButtonItem.ButtonDescription = Nothing
        Me.AgendaMeetingCreateButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AgendaMeetingCreateButtonItem.Enabled = False
        Me.AgendaMeetingCreateButtonItem.HelpPath = Nothing
        Me.AgendaMeetingCreateButtonItem.Image = CType(resources.GetObject("AgendaMeetingCreateButtonItem.Image"), System.Drawing.Image)
        Me.AgendaMeetingCreateButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        Me.AgendaMeetingCreateButtonItem.Name = "AgendaMeetingCreateButtonItem"
        Me.AgendaMeetingCreateButtonItem.PseudoHotKeys = ""
        Me.AgendaMeetingCreateButtonItem.SubItemsExpandWidth = 14
        Me.AgendaMeetingCreateButtonItem.Text = "!Create"
        '
        'AgendaCreateItemContainer2
        '
        Me.AgendaCreateItemContainer2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AgendaCreateItemContainer2.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.AgendaCreateItemContainer2.Name = "AgendaCreateItemContainer2"
        Me.AgendaCreateItemContainer2.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.AgendaItemCreateButtonItem})
        Me.AgendaCreateItemContainer2.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AgendaCreateItemContainer2.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'AgendaItemCreateButtonItem
        '
        Me.AgendaItemCreateButtonItem.ButtonDescription = Nothing
        Me.AgendaItemCreateButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AgendaItemCreateButtonItem.HelpPath = Nothing
        Me.AgendaItemCreateButtonItem.Image = CType(resources.GetObject("AgendaItemCreateButtonItem.Image"), System.Drawing.Image)
        Me.AgendaItemCreateButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        Me.AgendaItemCreateButtonItem.Name = "AgendaItemCreateButtonItem"
        Me.AgendaItemCreateButtonItem.PseudoHotKeys = ""
        Me.AgendaItemCreateButtonItem.SubItemsExpandWidth = 14
        Me.AgendaItemCreateButtonItem.Text = "!Create"
        '
        'AgendaMeetingManagementRibbonBar
        '
        Me.AgendaMeetingManagementRibbonBar.AutoOverflowEnabled = True
        Me.AgendaMeetingManagementRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AgendaMeetingManagementRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AgendaMeetingManagementRibbonBar.ContainerControlProcessDialogKey = True
        Me.AgendaMeetingManagementRibbonBar.DragDropSupport = True
        Me.AgendaMeetingManagementRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.AgendaMeetingManagementItemContainer1, Me.AgendaMeetingManagementItemContainer2})
        Me.AgendaMeetingManagementRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.AgendaMeetingManagementRibbonBar.Location = New System.Drawing.Point(853, 0)
        Me.AgendaMeetingManagementRibbonBar.Name = "AgendaMeetingManagementRibbonBar"
        Me.AgendaMeetingManagementRibbonBar.Size = New System.Drawing.Size(583, 100)
        Me.AgendaMeetingManagementRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.AgendaMeetingManagementRibbonBar.TabIndex = 7
        Me.AgendaMeetingManagementRibbonBar.Text = "!Meeting management"
        Me.AgendaMeetingManagementRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AgendaMeetingManagementRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'AgendaMeetingManagementItemContainer1
        '
        Me.AgendaMeetingManagementItemContainer1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AgendaMeetingManagementItemContainer1.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.AgendaMeetingManagementItemContainer1.Name = "AgendaMeetingManagementItemContainer1"
        Me.AgendaMeetingManagementItemContainer1.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.AgendaLockAgendaButtonItem, Me.AgendaUnlockAgendaGartaNiaRibbonButton, Me.AgendaStartMeetingButtonItem})
        Me.AgendaMeetingManagementItemContainer1.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AgendaMeetingManagementItemContainer1.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'AgendaLockAgendaButtonItem
        '
        Me.AgendaLockAgendaButtonItem.ButtonDescription = Nothing
        Me.AgendaLockAgendaButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AgendaLockAgendaButtonItem.HelpPath = Nothing
        Me.AgendaLockAgendaButtonItem.Image = CType(resources.GetObject("AgendaLockAgendaButtonItem.Image"), System.Drawing.Image)
        Me.AgendaLockAgendaButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        Me.AgendaLockAgendaButtonItem.Name = "AgendaLockAgendaButtonItem"
        Me.AgendaLockAgendaButtonItem.PseudoHotKeys = ""
        Me.AgendaLockAgendaButtonItem.Text = "!Lock agenda"
        '
        'AgendaUnlockAgendaGartaNiaRibbonButton
        '
        Me.AgendaUnlockAgendaGartaNiaRibbonButton.ButtonDescription = Nothing
        Me.AgendaUnlockAgendaGartaNiaRibbonButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AgendaUnlockAgendaGartaNiaRibbonButton.HelpPath = Nothing
        Me.AgendaUnlockAgendaGartaNiaRibbonButton.Image = CType(resources.GetObject("AgendaUnlockAgendaGartaNiaRibbonButton.Image"), System.Drawing.Image)
        Me.AgendaUnlockAgendaGartaNiaRibbonButton.Job = CType(-1, Fundamentals.Enums.Job)
        Me.AgendaUnlockAgendaGartaNiaRibbonButton.Name = "AgendaUnlockAgendaGartaNiaRibbonButton"
        Me.AgendaUnlockAgendaGartaNiaRibbonButton.PseudoHotKeys = ""
        Me.AgendaUnlockAgendaGartaNiaRibbonButton.Text = "!Unlock agenda"
        '
        'AgendaStartMeetingButtonItem
        '
        Me.AgendaStartMeetingButtonItem.ButtonDescription = Nothing
        Me.AgendaStartMeetingButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AgendaStartMeetingButtonItem.HelpPath = Nothing
        Me.AgendaStartMeetingButtonItem.Image = CType(resources.GetObject("AgendaStartMeetingButtonItem.Image"), System.Drawing.Image)
        Me.AgendaStartMeetingButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        Me.AgendaStartMeetingButtonItem.Name = "AgendaStartMeetingButtonItem"
        Me.AgendaStartMeetingButtonItem.PseudoHotKeys = ""
        Me.AgendaStartMeetingButtonItem.Text = "!Start meeting"
        '
        'AgendaMeetingManagementItemContainer2
        '
        Me.AgendaMeetingManagementItemContainer2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AgendaMeetingManagementItemContainer2.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.AgendaMeetingManagementItemContainer2.Name = "AgendaMeetingManagementItemContainer2"
        Me.AgendaMeetingManagementItemContainer2.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.AgendaGenerateCommonButtonItem, Me.AgendaJournalizeDecisionsButtonItem, Me.AgendaPublishButtonItem})
        Me.AgendaMeetingManagementItemContainer2.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AgendaMeetingManagementItemContainer2.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'AgendaGenerateCommonButtonItem
        '
        Me.AgendaGenerateCommonButtonItem.AutoExpandOnClick = True
        Me.AgendaGenerateCommonButtonItem.ButtonDescription = Nothing
        Me.AgendaGenerateCommonButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AgendaGenerateCommonButtonItem.HelpPath = Nothing
        Me.AgendaGenerateCommonButtonItem.Image = CType(resources.GetObject("AgendaGenerateCommonButtonItem.Image"), System.Drawing.Image)
        Me.AgendaGenerateCommonButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        Me.AgendaGenerateCommonButtonItem.Name = "AgendaGenerateCommonButtonItem"
        Me.AgendaGenerateCommonButtonItem.PseudoHotKeys = ""
        Me.AgendaGenerateCommonButtonItem.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.AgendaGenerateProformaAgendaButtonItem, Me.AgendaGenerateAgendaButtonItem, Me.AgendaGenerateProformaAppendixButtonItem, Me.AgendaGenerateAppendixButtonItem, Me.AgendaGenerateProformaMinutesButtonItem, Me.AgendaGenerateMinutesButtonItem})
        Me.AgendaGenerateCommonButtonItem.Text = "!Generate"
        '
        'AgendaGenerateProformaAgendaButtonItem
        '
        Me.AgendaGenerateProformaAgendaButtonItem.ButtonDescription = Nothing
        Me.AgendaGenerateProformaAgendaButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AgendaGenerateProformaAgendaButtonItem.HelpPath = Nothing
        Me.AgendaGenerateProformaAgendaButtonItem.Image = CType(resources.GetObject("AgendaGenerateProformaAgendaButtonItem.Image"), System.Drawing.Image)
        Me.AgendaGenerateProformaAgendaButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        Me.AgendaGenerateProformaAgendaButtonItem.Name = "AgendaGenerateProformaAgendaButtonItem"
        Me.AgendaGenerateProformaAgendaButtonItem.PseudoHotKeys = ""
        Me.AgendaGenerateProformaAgendaButtonItem.Text = "!Generate pro-froma agenda"
        '
        'AgendaGenerateAgendaButtonItem
        '
        Me.AgendaGenerateAgendaButtonItem.ButtonDescription = Nothing
        Me.AgendaGenerateAgendaButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AgendaGenerateAgendaButtonItem.HelpPath = Nothing
        Me.AgendaGenerateAgendaButtonItem.Image = CType(resources.GetObject("AgendaGenerateAgendaButtonItem.Image"), System.Drawing.Image)
        Me.AgendaGenerateAgendaButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        Me.AgendaGenerateAgendaButtonItem.Name = "AgendaGenerateAgendaButtonItem"
        Me.AgendaGenerateAgendaButtonItem.PseudoHotKeys = ""
        Me.AgendaGenerateAgendaButtonItem.Text = "!Generate agenda"
        '
        'AgendaGenerateProformaAppendixButtonItem
        '
        Me.AgendaGenerateProformaAppendixButtonItem.ButtonDescription = Nothing
        Me.AgendaGenerateProformaAppendixButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AgendaGenerateProformaAppendixButtonItem.HelpPath = Nothing
        Me.AgendaGenerateProformaAppendixButtonItem.Image = CType(resources.GetObject("AgendaGenerateProformaAppendixButtonItem.Image"), System.Drawing.Image)
        Me.AgendaGenerateProformaAppendixButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        Me.AgendaGenerateProformaAppendixButtonItem.Name = "AgendaGenerateProformaAppendixButtonItem"
        Me.AgendaGenerateProformaAppendixButtonItem.PseudoHotKeys = ""
        Me.AgendaGenerateProformaAppendixButtonItem.Text = "!Generate pro-froma appendix"
        '
        'AgendaGenerateAppendixButtonItem
        '
        Me.AgendaGenerateAppendixButtonItem.ButtonDescription = Nothing
        Me.AgendaGenerateAppendixButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AgendaGenerateAppendixButtonItem.HelpPath = Nothing
        Me.AgendaGenerateAppendixButtonItem.Image = CType(resources.GetObject("AgendaGenerateAppendixButtonItem.Image"), System.Drawing.Image)
        Me.AgendaGenerateAppendixButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        Me.AgendaGenerateAppendixButtonItem.Name = "AgendaGenerateAppendixButtonItem"
        Me.AgendaGenerateAppendixButtonItem.PseudoHotKeys = ""
        Me.AgendaGenerateAppendixButtonItem.Text = "!Generate appendix"
        '
        'AgendaGenerateProformaMinutesButtonItem
        '
        Me.AgendaGenerateProformaMinutesButtonItem.ButtonDescription = Nothing
        Me.AgendaGenerateProformaMinutesButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AgendaGenerateProformaMinutesButtonItem.HelpPath = Nothing
        Me.AgendaGenerateProformaMinutesButtonItem.Image = CType(resources.GetObject("AgendaGenerateProformaMinutesButtonItem.Image"), System.Drawing.Image)
        Me.AgendaGenerateProformaMinutesButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        Me.AgendaGenerateProformaMinutesButtonItem.Name = "AgendaGenerateProformaMinutesButtonItem"
        Me.AgendaGenerateProformaMinutesButtonItem.PseudoHotKeys = ""
        Me.AgendaGenerateProformaMinutesButtonItem.Text = "!Generate pro-froma minutes"
        '
        'AgendaGenerateMinutesButtonItem
        '
        Me.AgendaGenerateMinutesButtonItem.ButtonDescription = Nothing
        Me.AgendaGenerateMinutesButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AgendaGenerateMinutesButtonItem.HelpPath = Nothing
        Me.AgendaGenerateMinutesButtonItem.Image = CType(resources.GetObject("AgendaGenerateMinutesButtonItem.Image"), System.Drawing.Image)
        Me.AgendaGenerateMinutesButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        Me.AgendaGenerateMinutesButtonItem.Name = "AgendaGenerateMinutesButtonItem"
        Me.AgendaGenerateMinutesButtonItem.PseudoHotKeys = ""
        Me.AgendaGenerateMinutesButtonItem.Text = "!Generate minutes"
        '
        'AgendaJournalizeDecisionsButtonItem
        '
        Me.AgendaJournalizeDecisionsButtonItem.ButtonDescription = Nothing
        Me.AgendaJournalizeDecisionsButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AgendaJournalizeDecisionsButtonItem.Enabled = False
        Me.AgendaJournalizeDecisionsButtonItem.HelpPath = Nothing
        Me.AgendaJournalizeDecisionsButtonItem.Image = CType(resources.GetObject("AgendaJournalizeDecisionsButtonItem.Image"), System.Drawing.Image)
        Me.AgendaJournalizeDecisionsButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        Me.AgendaJournalizeDecisionsButtonItem.Name = "AgendaJournalizeDecisionsButtonItem"
        Me.AgendaJournalizeDecisionsButtonItem.PseudoHotKeys = ""
        Me.AgendaJournalizeDecisionsButtonItem.Text = "!Journalize decisions"
        '
        'AgendaPublishButtonItem
        '
        Me.AgendaPublishButtonItem.ButtonDescription = Nothing
        Me.AgendaPublishButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AgendaPublishButtonItem.Enabled = False
        Me.AgendaPublishButtonItem.HelpPath = Nothing
        Me.AgendaPublishButtonItem.Image = CType(resources.GetObject("AgendaPublishButtonItem.Image"), System.Drawing.Image)
        Me.AgendaPublishButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        Me.AgendaPublishButtonItem.Name = "AgendaPublishButtonItem"
        Me.AgendaPublishButtonItem.PseudoHotKeys = ""
        Me.AgendaPublishButtonItem.Text = "!Publish internally"
        '
        'EPRibbonPanel
        '
        Me.EPRibbonPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.EPRibbonPanel.Controls.Add(Me.EPRibbonBar)
        Me.EPRibbonPanel.Controls.Add(Me.EPPrintRibbonBar)
        Me.EPRibbonPanel.Controls.Add(Me.EPHelpRibbonBar)
        Me.EPRibbonPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EPRibbonPanel.Location = New System.Drawing.Point(0, 65)
        Me.EPRibbonPanel.Name = "EPRibbonPanel"
        Me.EPRibbonPanel.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.EPRibbonPanel.Size = New System.Drawing.Size(1273, 97)
        Me.EPRibbonPanel.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EPRibbonPanel.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EPRibbonPanel.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EPRibbonPanel.TabIndex = 10
        Me.EPRibbonPanel.Visible = False
        '
        'EPRibbonBar
        '
        Me.EPRibbonBar.AutoOverflowEnabled = True
        Me.EPRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EPRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EPRibbonBar.ContainerControlProcessDialogKey = True
        Me.EPRibbonBar.Dock = System.Windows.Forms.DockStyle.Left
        Me.EPRibbonBar.DragDropSupport = True
        Me.EPRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.EPRepublishMarkedButtonItem, Me.EPUnpublishMarkedButtonItem, Me.EPMakeUnpublishedMarkedButtonItem})
        Me.EPRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.EPRibbonBar.Location = New System.Drawing.Point(120, 0)
        Me.EPRibbonBar.Name = "EPRibbonBar"
        Me.EPRibbonBar.Size = New System.Drawing.Size(406, 94)
        Me.EPRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.EPRibbonBar.TabIndex = 1
        Me.EPRibbonBar.Text = "External publish"
        Me.EPRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EPRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'EPRepublishMarkedButtonItem
        '
        Me.EPRepublishMarkedButtonItem.ButtonDescription = Nothing
        Me.EPRepublishMarkedButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.EPRepublishMarkedButtonItem.HelpPath = ""
        Me.EPRepublishMarkedButtonItem.Image = CType(resources.GetObject("EPRepublishMarkedButtonItem.Image"), System.Drawing.Image)
        Me.EPRepublishMarkedButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.EPRepublishMarkedButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        Me.EPRepublishMarkedButtonItem.Name = "EPRepublishMarkedButtonItem"
        Me.EPRepublishMarkedButtonItem.PseudoHotKeys = ""
        Me.EPRepublishMarkedButtonItem.SubItemsExpandWidth = 14
        Me.EPRepublishMarkedButtonItem.Text = "Republish marked documents"
        Me.EPRepublishMarkedButtonItem.RibbonWordWrap = False
        '
        'EPUnpublishMarkedButtonItem
        '
        Me.EPUnpublishMarkedButtonItem.ButtonDescription = Nothing
        Me.EPUnpublishMarkedButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.EPUnpublishMarkedButtonItem.HelpPath = ""
        Me.EPUnpublishMarkedButtonItem.Image = CType(resources.GetObject("EPUnpublishMarkedButtonItem.Image"), System.Drawing.Image)
        Me.EPUnpublishMarkedButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.EPUnpublishMarkedButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        Me.EPUnpublishMarkedButtonItem.Name = "EPUnpublishMarkedButtonItem"
        Me.EPUnpublishMarkedButtonItem.PseudoHotKeys = ""
        Me.EPUnpublishMarkedButtonItem.SubItemsExpandWidth = 14
        Me.EPUnpublishMarkedButtonItem.Text = "Unpublish marked documents"
        Me.EPUnpublishMarkedButtonItem.RibbonWordWrap = False
        '
        'EPMakeUnpublishedMarkedButtonItem
        '
        Me.EPMakeUnpublishedMarkedButtonItem.ButtonDescription = Nothing
        Me.EPMakeUnpublishedMarkedButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.EPMakeUnpublishedMarkedButtonItem.HelpPath = ""
        Me.EPMakeUnpublishedMarkedButtonItem.Image = CType(resources.GetObject("EPMakeUnpublishedMarkedButtonItem.Image"), System.Drawing.Image)
        Me.EPMakeUnpublishedMarkedButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.EPMakeUnpublishedMarkedButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        Me.EPMakeUnpublishedMarkedButtonItem.Name = "EPMakeUnpublishedMarkedButtonItem"
        Me.EPMakeUnpublishedMarkedButtonItem.PseudoHotKeys = ""
        Me.EPMakeUnpublishedMarkedButtonItem.SubItemsExpandWidth = 14
        Me.EPMakeUnpublishedMarkedButtonItem.Text = "Make marked documents unpublished"
        Me.EPMakeUnpublishedMarkedButtonItem.RibbonWordWrap = False
        '
        'EPPrintRibbonBar
        '
        Me.EPPrintRibbonBar.AutoOverflowEnabled = True
        Me.EPPrintRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EPPrintRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EPPrintRibbonBar.ContainerControlProcessDialogKey = True
        Me.EPPrintRibbonBar.Dock = System.Windows.Forms.DockStyle.Left
        Me.EPPrintRibbonBar.DragDropSupport = True
        Me.EPPrintRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.EPPrintAsPDFButtonItem, Me.EPLocateDocumentGartaNiaRibbonButton})
        Me.EPPrintRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.EPPrintRibbonBar.Location = New System.Drawing.Point(3, 0)
        Me.EPPrintRibbonBar.Name = "EPPrintRibbonBar"
        Me.EPPrintRibbonBar.Size = New System.Drawing.Size(117, 94)
        Me.EPPrintRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.EPPrintRibbonBar.TabIndex = 0
        Me.EPPrintRibbonBar.Text = "Print"
        Me.EPPrintRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EPPrintRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'EPPrintAsPDFButtonItem
        '
        Me.EPPrintAsPDFButtonItem.ButtonDescription = Nothing
        Me.EPPrintAsPDFButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.EPPrintAsPDFButtonItem.HelpPath = ""
        Me.EPPrintAsPDFButtonItem.Image = CType(resources.GetObject("EPPrintAsPDFButtonItem.Image"), System.Drawing.Image)
        Me.EPPrintAsPDFButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.EPPrintAsPDFButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        Me.EPPrintAsPDFButtonItem.Name = "EPPrintAsPDFButtonItem"
        Me.EPPrintAsPDFButtonItem.PseudoHotKeys = ""
        Me.EPPrintAsPDFButtonItem.SubItemsExpandWidth = 14
        Me.EPPrintAsPDFButtonItem.Text = "Print list as PDF"
        '
        'EPLocateDocumentGartaNiaRibbonButton
        '
        Me.EPLocateDocumentGartaNiaRibbonButton.ButtonDescription = Nothing
        Me.EPLocateDocumentGartaNiaRibbonButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.EPLocateDocumentGartaNiaRibbonButton.Enabled = False
        Me.EPLocateDocumentGartaNiaRibbonButton.HelpPath = ""
        Me.EPLocateDocumentGartaNiaRibbonButton.Image = My.Resources.Resources.Locate_Document_32x32
        Me.EPLocateDocumentGartaNiaRibbonButton.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.EPLocateDocumentGartaNiaRibbonButton.Job = CType(-1, Fundamentals.Enums.Job)
        Me.EPLocateDocumentGartaNiaRibbonButton.Name = "EPLocateDocumentGartaNiaRibbonButton"
        Me.EPLocateDocumentGartaNiaRibbonButton.PseudoHotKeys = ""
        Me.EPLocateDocumentGartaNiaRibbonButton.SubItemsExpandWidth = 14
        Me.EPLocateDocumentGartaNiaRibbonButton.Text = "Locate document"
        '
        'EPHelpRibbonBar
        '
        Me.EPHelpRibbonBar.AutoOverflowEnabled = True
        Me.EPHelpRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EPHelpRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EPHelpRibbonBar.ContainerControlProcessDialogKey = True
        Me.EPHelpRibbonBar.DragDropSupport = True
        Me.EPHelpRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.EPHelpButtonItem})
        Me.EPHelpRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.EPHelpRibbonBar.Location = New System.Drawing.Point(526, 0)
        Me.EPHelpRibbonBar.Name = "EPHelpRibbonBar"
        Me.EPHelpRibbonBar.Size = New System.Drawing.Size(117, 94)
        Me.EPHelpRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.EPHelpRibbonBar.TabIndex = 2
        Me.EPHelpRibbonBar.Text = "!Help"
        Me.EPHelpRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EPHelpRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'EPHelpButtonItem
        '
        Me.EPHelpButtonItem.ButtonDescription = Nothing
        Me.EPHelpButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.EPHelpButtonItem.HelpPath = "externalpublish"
        Me.EPHelpButtonItem.Image = CType(resources.GetObject("MailListHelpButtonItem.Image"), System.Drawing.Image)
        Me.EPHelpButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.EPHelpButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        Me.EPHelpButtonItem.Name = "EPHelpButtonItem"
        Me.EPHelpButtonItem.PseudoHotKeys = ""
        Me.EPHelpButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F1)
        Me.EPHelpButtonItem.SubItemsExpandWidth = 14
        Me.EPHelpButtonItem.Text = "!Help"
        Me.EPHelpButtonItem.Tooltip = "!Help"
        '
        'RecycleBinRibbonPanel
        '
        Me.RecycleBinRibbonPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.RecycleBinRibbonPanel.Controls.Add(Me.RecycleBinRibbonBar)
        Me.RecycleBinRibbonPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RecycleBinRibbonPanel.Location = New System.Drawing.Point(0, 65)
        Me.RecycleBinRibbonPanel.Name = "RecycleBinRibbonPanel"
        Me.RecycleBinRibbonPanel.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.RecycleBinRibbonPanel.Size = New System.Drawing.Size(1273, 97)
        Me.RecycleBinRibbonPanel.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RecycleBinRibbonPanel.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RecycleBinRibbonPanel.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RecycleBinRibbonPanel.TabIndex = 9
        Me.RecycleBinRibbonPanel.Visible = False
        '
        'RecycleBinRibbonBar
        '
        Me.RecycleBinRibbonBar.AutoOverflowEnabled = False
        Me.RecycleBinRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RecycleBinRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RecycleBinRibbonBar.ContainerControlProcessDialogKey = True
        Me.RecycleBinRibbonBar.Dock = System.Windows.Forms.DockStyle.Left
        Me.RecycleBinRibbonBar.DragDropSupport = True
        Me.RecycleBinRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.EmptyRecycleBinButtonItem, Me.RestoreButtonItem, Me.RestoreNewButtonItem, Me.DeletePermanentlyButtonItem})
        Me.RecycleBinRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.RecycleBinRibbonBar.Location = New System.Drawing.Point(3, 0)
        Me.RecycleBinRibbonBar.Name = "RecycleBinRibbonBar"
        Me.RecycleBinRibbonBar.Size = New System.Drawing.Size(632, 94)
        Me.RecycleBinRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.RecycleBinRibbonBar.TabIndex = 0
        Me.RecycleBinRibbonBar.Text = "RecycleBin"
        Me.RecycleBinRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RecycleBinRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'EmptyRecycleBinButtonItem
        '
        Me.EmptyRecycleBinButtonItem.ButtonDescription = Nothing
        Me.EmptyRecycleBinButtonItem.Enabled = False
        Me.EmptyRecycleBinButtonItem.HelpPath = ""
        Me.EmptyRecycleBinButtonItem.Image = CType(resources.GetObject("EmptyRecycleBinButtonItem.Image"), System.Drawing.Image)
        Me.EmptyRecycleBinButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.EmptyRecycleBinButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        Me.EmptyRecycleBinButtonItem.Name = "EmptyRecycleBinButtonItem"
        Me.EmptyRecycleBinButtonItem.PseudoHotKeys = ""
        Me.EmptyRecycleBinButtonItem.Text = "Empty recycle bin"
        '
        'RestoreButtonItem
        '
        Me.RestoreButtonItem.ButtonDescription = Nothing
        Me.RestoreButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.RestoreButtonItem.Enabled = False
        Me.RestoreButtonItem.HelpPath = ""
        Me.RestoreButtonItem.Image = CType(resources.GetObject("RestoreButtonItem.Image"), System.Drawing.Image)
        Me.RestoreButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.RestoreButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        Me.RestoreButtonItem.Name = "RestoreButtonItem"
        Me.RestoreButtonItem.PseudoHotKeys = ""
        Me.RestoreButtonItem.Text = "Restore to original location"
        '
        'RestoreNewButtonItem
        '
        Me.RestoreNewButtonItem.ButtonDescription = Nothing
        Me.RestoreNewButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.RestoreNewButtonItem.Enabled = False
        Me.RestoreNewButtonItem.HelpPath = ""
        Me.RestoreNewButtonItem.Image = CType(resources.GetObject("RestoreNewButtonItem.Image"), System.Drawing.Image)
        Me.RestoreNewButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.RestoreNewButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        Me.RestoreNewButtonItem.Name = "RestoreNewButtonItem"
        Me.RestoreNewButtonItem.PseudoHotKeys = ""
        Me.RestoreNewButtonItem.Text = "Restore to new location"
        '
        'DeletePermanentlyButtonItem
        '
        Me.DeletePermanentlyButtonItem.ButtonDescription = Nothing
        Me.DeletePermanentlyButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.DeletePermanentlyButtonItem.Enabled = False
        Me.DeletePermanentlyButtonItem.HelpPath = ""
        Me.DeletePermanentlyButtonItem.Image = CType(resources.GetObject("DeletePermanentlyButtonItem.Image"), System.Drawing.Image)
        Me.DeletePermanentlyButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.DeletePermanentlyButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        Me.DeletePermanentlyButtonItem.Name = "DeletePermanentlyButtonItem"
        Me.DeletePermanentlyButtonItem.PseudoHotKeys = ""
        Me.DeletePermanentlyButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.Del)
        Me.DeletePermanentlyButtonItem.Text = "Delete permanently"
        Me.DeletePermanentlyButtonItem.Visible = True
        '
        'TaskRibbonPanel
        '
        Me.TaskRibbonPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.TaskRibbonPanel.Controls.Add(Me.SendTaskRibbonBar)
        Me.TaskRibbonPanel.Controls.Add(Me.TaskRelatedItemsRibbonBar)
        Me.TaskRibbonPanel.Controls.Add(Me.TaskCreateRibbonBar)
        Me.TaskRibbonPanel.Controls.Add(Me.TaskEditRibbonBar)
        Me.TaskRibbonPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TaskRibbonPanel.Location = New System.Drawing.Point(0, 65)
        Me.TaskRibbonPanel.Name = "TaskRibbonPanel"
        Me.TaskRibbonPanel.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.TaskRibbonPanel.Size = New System.Drawing.Size(1273, 97)
        Me.TaskRibbonPanel.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TaskRibbonPanel.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TaskRibbonPanel.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TaskRibbonPanel.TabIndex = 7
        Me.TaskRibbonPanel.Visible = False
        '
        'SendTaskRibbonBar
        '
        Me.SendTaskRibbonBar.AutoOverflowEnabled = False
        Me.SendTaskRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SendTaskRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SendTaskRibbonBar.ContainerControlProcessDialogKey = True
        Me.SendTaskRibbonBar.DragDropSupport = True
        Me.SendTaskRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.TaskSendToButtonItem, Me.TaskSendEmailButtonItem})
        Me.SendTaskRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.SendTaskRibbonBar.Location = New System.Drawing.Point(678, 0)
        Me.SendTaskRibbonBar.Name = "SendTaskRibbonBar"
        Me.SendTaskRibbonBar.Size = New System.Drawing.Size(323, 100)
        Me.SendTaskRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SendTaskRibbonBar.TabIndex = 29
        Me.SendTaskRibbonBar.Text = "Send"
        Me.SendTaskRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SendTaskRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'TaskSendToButtonItem
        '
        Me.TaskSendToButtonItem.AutoExpandOnClick = True
        Me.TaskSendToButtonItem.ButtonDescription = Nothing
        Me.TaskSendToButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.TaskSendToButtonItem.HelpPath = ""
        Me.TaskSendToButtonItem.Image = CType(resources.GetObject("TaskSendToButtonItem.Image"), System.Drawing.Image)
        Me.TaskSendToButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        Me.TaskSendToButtonItem.Name = "TaskSendToButtonItem"
        Me.TaskSendToButtonItem.PseudoHotKeys = ""
    End Sub

End Class
End Namespace
