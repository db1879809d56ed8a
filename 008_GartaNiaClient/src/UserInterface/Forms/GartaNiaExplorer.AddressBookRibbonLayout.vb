Imports CommonTools
Imports CommonTools.StringFunctions
Imports CommonTools.FileSystemFunctions
Imports CommonTools.MiscFunctions
Imports CommonTools.MessageFunctions
Imports GartaNia.Client.Localization

Imports System.ComponentModel
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports System.Drawing
Imports System.Windows.Forms
Imports DevComponents.Tree
Imports DevComponents.Editors
Imports DevComponents.AdvTree

Imports GartaNia.Client.UserInterface
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Controls
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Environment
Imports GartaNia.Client.Application.Context
Imports GartaNia.Client.Cache
Imports CommonClasses
Imports CommonEnums
Imports GartaNiaClientControls
Imports GartaNia.Client.Security
Imports GartaNia.Client.UserInterface.Language
Imports DevComponents.Editors.eTextBoxContextMenuItems
Imports CommonControls
Imports GartaNia.Client.Features
Imports GartaNia.Client.SearchTemplates

Namespace UserInterface.Forms
    Partial Class GartaNiaExplorer

        Inherits FormBase
        Implements System.Windows.Forms.IMessageFilter
        Implements IHiddableForm

        Implements IHotKeysDefinable
        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub InitializeComponentPart7()
            
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GartaNiaExplorer))
            Me.ItemContainer6.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ItemContainer6.Name = "ItemContainer6"
            Me.ItemContainer6.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.JournalMoveButtonItem})
            Me.ItemContainer6.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ItemContainer6.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.JournalMoveButtonItem.ButtonDescription = Nothing
            Me.JournalMoveButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.JournalMoveButtonItem.HelpPath = ""
            Me.JournalMoveButtonItem.Image = CType(resources.GetObject("JournalMoveButtonItem.Image"), System.Drawing.Image)
            Me.JournalMoveButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.JournalMoveButtonItem.Name = "JournalMoveButtonItem"
            Me.JournalMoveButtonItem.PseudoHotKeys = ""
            Me.JournalMoveButtonItem.Text = "Move"
            Me.AddressRibbonPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
            Me.AddressRibbonPanel.Controls.Add(Me.ABAdvancedSearchRibbonBar)
            Me.AddressRibbonPanel.Controls.Add(Me.ABCreateRibbonBar)
            Me.AddressRibbonPanel.Controls.Add(Me.ABActionRibbonBar)
            Me.AddressRibbonPanel.Controls.Add(Me.ABSendRibbonBar)
            Me.AddressRibbonPanel.Controls.Add(Me.ABSqlViewRibbonBar)
            Me.AddressRibbonPanel.Controls.Add(Me.ABFilterRibbonBar)
            Me.AddressRibbonPanel.Controls.Add(Me.UserDefinedMenuABRibbonBar)
            Me.AddressRibbonPanel.Controls.Add(Me.ABPermissionsRibbonBar)
            Me.AddressRibbonPanel.Controls.Add(Me.ABSearchRibbonBar)
            Me.AddressRibbonPanel.Dock = System.Windows.Forms.DockStyle.Fill
            Me.AddressRibbonPanel.Location = New System.Drawing.Point(0, 65)
            Me.AddressRibbonPanel.Name = "AddressRibbonPanel"
            Me.AddressRibbonPanel.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
            Me.AddressRibbonPanel.Size = New System.Drawing.Size(1273, 97)
            Me.AddressRibbonPanel.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.AddressRibbonPanel.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.AddressRibbonPanel.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.AddressRibbonPanel.TabIndex = 4
            Me.AddressRibbonPanel.Visible = False
            '
            'ABAdvancedSearchRibbonBar
            '
            Me.ABAdvancedSearchRibbonBar.AutoOverflowEnabled = True
            Me.ABAdvancedSearchRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABAdvancedSearchRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABAdvancedSearchRibbonBar.ContainerControlProcessDialogKey = True
            Me.ABAdvancedSearchRibbonBar.Dock = System.Windows.Forms.DockStyle.Left
            Me.ABAdvancedSearchRibbonBar.DragDropSupport = True
            Me.ABAdvancedSearchRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ABAdvancedSearchButtonItem})
            Me.ABAdvancedSearchRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
            Me.ABAdvancedSearchRibbonBar.Location = New System.Drawing.Point(3, 0)
            Me.ABAdvancedSearchRibbonBar.Name = "ABAdvancedSearchRibbonBar"
            Me.ABAdvancedSearchRibbonBar.Size = New System.Drawing.Size(117, 94)
            Me.ABAdvancedSearchRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
            Me.ABAdvancedSearchRibbonBar.TabIndex = 34
            Me.ABAdvancedSearchRibbonBar.Text = "RibbonBar1"
            Me.ABAdvancedSearchRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABAdvancedSearchRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
            '
            'ABAdvancedSearchButtonItem
            '
            Me.ABAdvancedSearchButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ABAdvancedSearchButtonItem.Image = CType(resources.GetObject("ABAdvancedSearchButtonItem.Image"), System.Drawing.Image)
            Me.ABAdvancedSearchButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
            Me.ABAdvancedSearchButtonItem.Name = "ABAdvancedSearchButtonItem"
            Me.ABAdvancedSearchButtonItem.SubItemsExpandWidth = 14
            Me.ABAdvancedSearchButtonItem.Text = "Search"
            '
            'ABCreateRibbonBar
            '
            Me.ABCreateRibbonBar.AutoOverflowEnabled = True
            Me.ABCreateRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABCreateRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABCreateRibbonBar.ContainerControlProcessDialogKey = True
            Me.ABCreateRibbonBar.DragDropSupport = True
            Me.ABCreateRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.AddressCreateItemContainer})
            Me.ABCreateRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
            Me.ABCreateRibbonBar.Location = New System.Drawing.Point(3, 0)
            Me.ABCreateRibbonBar.Name = "ABCreateRibbonBar"
            Me.ABCreateRibbonBar.Size = New System.Drawing.Size(196, 103)
            Me.ABCreateRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
            Me.ABCreateRibbonBar.TabIndex = 2
            Me.ABCreateRibbonBar.Text = "Create"
            Me.ABCreateRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABCreateRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
            '
            'AddressCreateItemContainer
            '
            Me.AddressCreateItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.AddressCreateItemContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
            Me.AddressCreateItemContainer.MultiLine = True
            Me.AddressCreateItemContainer.Name = "AddressCreateItemContainer"
            Me.AddressCreateItemContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ABCreatePersonButtonItem, Me.ABCreateCompanyButtonItem, Me.ABCreatePersonToCompanyButtonItem, Me.ABCreateGroupButtonItem, Me.ABCreateWebUserButtonItem, Me.AB_NewLetterMailingListButtonItem, Me.ABCreateCompanyFromCVRButtonItem})
            Me.AddressCreateItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.AddressCreateItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            '
            'ABCreatePersonButtonItem
            '
            Me.ABCreatePersonButtonItem.ButtonDescription = Nothing
            Me.ABCreatePersonButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ABCreatePersonButtonItem.HelpPath = ""
            Me.ABCreatePersonButtonItem.Image = CType(resources.GetObject("ABCreatePersonButtonItem.Image"), System.Drawing.Image)
            Me.ABCreatePersonButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.ABCreatePersonButtonItem.Name = "ABCreatePersonButtonItem"
            Me.ABCreatePersonButtonItem.PseudoHotKeys = ""
            Me.ABCreatePersonButtonItem.Text = "ABCreatePersonButtonItem"
            '
            'ABCreateCompanyButtonItem
            '
            Me.ABCreateCompanyButtonItem.ButtonDescription = Nothing
            Me.ABCreateCompanyButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ABCreateCompanyButtonItem.HelpPath = ""
            Me.ABCreateCompanyButtonItem.Image = CType(resources.GetObject("ABCreateCompanyButtonItem.Image"), System.Drawing.Image)
            Me.ABCreateCompanyButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.ABCreateCompanyButtonItem.Name = "ABCreateCompanyButtonItem"
            Me.ABCreateCompanyButtonItem.PseudoHotKeys = ""
            Me.ABCreateCompanyButtonItem.Text = "Company"
            '
            'ABCreatePersonToCompanyButtonItem
            '
            Me.ABCreatePersonToCompanyButtonItem.ButtonDescription = Nothing
            Me.ABCreatePersonToCompanyButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ABCreatePersonToCompanyButtonItem.HelpPath = ""
            Me.ABCreatePersonToCompanyButtonItem.Image = CType(resources.GetObject("ABCreatePersonToCompanyButtonItem.Image"), System.Drawing.Image)
            Me.ABCreatePersonToCompanyButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.ABCreatePersonToCompanyButtonItem.Name = "ABCreatePersonToCompanyButtonItem"
            Me.ABCreatePersonToCompanyButtonItem.PseudoHotKeys = ""
            Me.ABCreatePersonToCompanyButtonItem.Text = "NewPersonToCompany"
            '
            'ABCreateGroupButtonItem
            '
            Me.ABCreateGroupButtonItem.ButtonDescription = Nothing
            Me.ABCreateGroupButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ABCreateGroupButtonItem.HelpPath = ""
            Me.ABCreateGroupButtonItem.Image = CType(resources.GetObject("ABCreateGroupButtonItem.Image"), System.Drawing.Image)
            Me.ABCreateGroupButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.ABCreateGroupButtonItem.Name = "ABCreateGroupButtonItem"
            Me.ABCreateGroupButtonItem.PseudoHotKeys = ""
            Me.ABCreateGroupButtonItem.Text = "Group"
            Me.ABCreateGroupButtonItem.Visible = False
            '
            'ABCreateWebUserButtonItem
            '
            Me.ABCreateWebUserButtonItem.ButtonDescription = Nothing
            Me.ABCreateWebUserButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ABCreateWebUserButtonItem.HelpPath = ""
            Me.ABCreateWebUserButtonItem.Image = CType(resources.GetObject("ABCreateWebUserButtonItem.Image"), System.Drawing.Image)
            Me.ABCreateWebUserButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.ABCreateWebUserButtonItem.Name = "ABCreateWebUserButtonItem"
            Me.ABCreateWebUserButtonItem.PseudoHotKeys = ""
            Me.ABCreateWebUserButtonItem.Text = "!Create web user"
            Me.ABCreateWebUserButtonItem.Visible = False
            '
            'AB_NewLetterMailingListButtonItem
            '
            Me.AB_NewLetterMailingListButtonItem.ButtonDescription = Nothing
            Me.AB_NewLetterMailingListButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.AB_NewLetterMailingListButtonItem.HelpPath = Nothing
            Me.AB_NewLetterMailingListButtonItem.Image = CType(resources.GetObject("AB_NewLetterMailingListButtonItem.Image"), System.Drawing.Image)
            Me.AB_NewLetterMailingListButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.AB_NewLetterMailingListButtonItem.Name = "AB_NewLetterMailingListButtonItem"
            Me.AB_NewLetterMailingListButtonItem.PseudoHotKeys = ""
            Me.AB_NewLetterMailingListButtonItem.Text = "NewLetterMailingList"
            Me.AB_NewLetterMailingListButtonItem.Visible = False
            '
            'ABCreateCompanyFromCVRButtonItem
            '
            Me.ABCreateCompanyFromCVRButtonItem.ButtonDescription = Nothing
            Me.ABCreateCompanyFromCVRButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ABCreateCompanyFromCVRButtonItem.HelpPath = Nothing
            Me.ABCreateCompanyFromCVRButtonItem.Image = My.Resources.Resources.cvr_dk3_16x16
            Me.ABCreateCompanyFromCVRButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.ABCreateCompanyFromCVRButtonItem.Name = "ABCreateCompanyFromCVRButtonItem"
            Me.ABCreateCompanyFromCVRButtonItem.PseudoHotKeys = ""
            Me.ABCreateCompanyFromCVRButtonItem.Text = "Create Company fromCVR"
            '
            'ABActionRibbonBar
            '
            Me.ABActionRibbonBar.AutoOverflowEnabled = True
            Me.ABActionRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABActionRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABActionRibbonBar.ContainerControlProcessDialogKey = True
            Me.ABActionRibbonBar.DragDropSupport = True
            Me.ABActionRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ABActionPropRefrDelContainer, Me.ABMoveVCardMergeUsersAddAttDettContainer, Me.ABActionAttachDetachItemContainer, Me.ABPrimaryPrsnRelateProjContainer, Me.ItemContainer1, Me.ABDisabledDeleteUserContainer})
            Me.ABActionRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
            Me.ABActionRibbonBar.Location = New System.Drawing.Point(202, 0)
            Me.ABActionRibbonBar.Name = "ABActionRibbonBar"
            Me.ABActionRibbonBar.Size = New System.Drawing.Size(835, 103)
            Me.ABActionRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
            Me.ABActionRibbonBar.TabIndex = 3
            Me.ABActionRibbonBar.Text = "Action"
            Me.ABActionRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABActionRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
            '
            'ABActionPropRefrDelContainer
            '
            Me.ABActionPropRefrDelContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABActionPropRefrDelContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
            Me.ABActionPropRefrDelContainer.Name = "ABActionPropRefrDelContainer"
            Me.ABActionPropRefrDelContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ABPropertiesButtonItem, Me.ABDeleteButtonItem, Me.ABRefreshButtonItem})
            Me.ABActionPropRefrDelContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABActionPropRefrDelContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            '
            'ABPropertiesButtonItem
            '
            Me.ABPropertiesButtonItem.ButtonDescription = Nothing
            Me.ABPropertiesButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ABPropertiesButtonItem.HelpPath = ""
            Me.ABPropertiesButtonItem.Image = CType(resources.GetObject("ABPropertiesButtonItem.Image"), System.Drawing.Image)
            Me.ABPropertiesButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.ABPropertiesButtonItem.Name = "ABPropertiesButtonItem"
            Me.ABPropertiesButtonItem.PseudoHotKeys = ""
            Me.ABPropertiesButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlE)
            Me.ABPropertiesButtonItem.Text = "Properties"
            '
            'ABDeleteButtonItem
            '
            Me.ABDeleteButtonItem.ButtonDescription = Nothing
            Me.ABDeleteButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ABDeleteButtonItem.HelpPath = ""
            Me.ABDeleteButtonItem.Image = CType(resources.GetObject("ABDeleteButtonItem.Image"), System.Drawing.Image)
            Me.ABDeleteButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.ABDeleteButtonItem.KeyTips = "D"
            Me.ABDeleteButtonItem.Name = "ABDeleteButtonItem"
            Me.ABDeleteButtonItem.PseudoHotKeys = ""
            Me.ABDeleteButtonItem.Text = "Delete"
            '
            'ABRefreshButtonItem
            '
            Me.ABRefreshButtonItem.ButtonDescription = Nothing
            Me.ABRefreshButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ABRefreshButtonItem.HelpPath = ""
            Me.ABRefreshButtonItem.Image = CType(resources.GetObject("ABRefreshButtonItem.Image"), System.Drawing.Image)
            Me.ABRefreshButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.ABRefreshButtonItem.Name = "ABRefreshButtonItem"
            Me.ABRefreshButtonItem.PseudoHotKeys = ""
            Me.ABRefreshButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F5)
            Me.ABRefreshButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlR)
            Me.ABRefreshButtonItem.Text = "Refresh"
            '
            'ABMoveVCardMergeUsersAddAttDettContainer
            '
            Me.ABMoveVCardMergeUsersAddAttDettContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABMoveVCardMergeUsersAddAttDettContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
            Me.ABMoveVCardMergeUsersAddAttDettContainer.Name = "ABMoveVCardMergeUsersAddAttDettContainer"
            Me.ABMoveVCardMergeUsersAddAttDettContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ABMoveButtonItem, Me.OpenVCardButtonItem, Me.CompanyMergeButtonItem, Me.ABAddUserToGroupButtonItem, Me.ABAttachGroupButtonItem, Me.ABDetachGroupButtonItem})
            Me.ABMoveVCardMergeUsersAddAttDettContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABMoveVCardMergeUsersAddAttDettContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            '
            'ABMoveButtonItem
            '
            Me.ABMoveButtonItem.ButtonDescription = Nothing
            Me.ABMoveButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ABMoveButtonItem.HelpPath = ""
            Me.ABMoveButtonItem.Image = CType(resources.GetObject("ABMoveButtonItem.Image"), System.Drawing.Image)
            Me.ABMoveButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.ABMoveButtonItem.Name = "ABMoveButtonItem"
            Me.ABMoveButtonItem.PseudoHotKeys = ""
            Me.ABMoveButtonItem.Text = "Move"
            '
            'OpenVCardButtonItem
            '
            Me.OpenVCardButtonItem.ButtonDescription = Nothing
            Me.OpenVCardButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.OpenVCardButtonItem.HelpPath = ""
            Me.OpenVCardButtonItem.Image = CType(resources.GetObject("OpenVCardButtonItem.Image"), System.Drawing.Image)
            Me.OpenVCardButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.OpenVCardButtonItem.Name = "OpenVCardButtonItem"
            Me.OpenVCardButtonItem.PseudoHotKeys = ""
            Me.OpenVCardButtonItem.Text = "Open VCard"
            Me.OpenVCardButtonItem.Tooltip = "Open VCard"
            '
            'CompanyMergeButtonItem
            '
            Me.CompanyMergeButtonItem.ButtonDescription = Nothing
            Me.CompanyMergeButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.CompanyMergeButtonItem.HelpPath = ""
            Me.CompanyMergeButtonItem.Image = CType(resources.GetObject("CompanyMergeButtonItem.Image"), System.Drawing.Image)
            Me.CompanyMergeButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.CompanyMergeButtonItem.Name = "CompanyMergeButtonItem"
            Me.CompanyMergeButtonItem.PseudoHotKeys = ""
            Me.CompanyMergeButtonItem.Text = "Company Merge"
            '
            'ABAddUserToGroupButtonItem
            '
            Me.ABAddUserToGroupButtonItem.ButtonDescription = Nothing
            Me.ABAddUserToGroupButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ABAddUserToGroupButtonItem.HelpPath = ""
            Me.ABAddUserToGroupButtonItem.Image = CType(resources.GetObject("ABAddUserToGroupButtonItem.Image"), System.Drawing.Image)
            Me.ABAddUserToGroupButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.ABAddUserToGroupButtonItem.Name = "ABAddUserToGroupButtonItem"
            Me.ABAddUserToGroupButtonItem.PseudoHotKeys = ""
            Me.ABAddUserToGroupButtonItem.Text = "ABAddUserToGroupButtonItem"
            Me.ABAddUserToGroupButtonItem.Visible = False
            '
            'ABAttachGroupButtonItem
            '
            Me.ABAttachGroupButtonItem.ButtonDescription = Nothing
            Me.ABAttachGroupButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ABAttachGroupButtonItem.HelpPath = ""
            Me.ABAttachGroupButtonItem.Image = CType(resources.GetObject("ABAttachGroupButtonItem.Image"), System.Drawing.Image)
            Me.ABAttachGroupButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.ABAttachGroupButtonItem.Name = "ABAttachGroupButtonItem"
            Me.ABAttachGroupButtonItem.PseudoHotKeys = ""
            Me.ABAttachGroupButtonItem.Text = "ABAttachGroupButtonItem"
            Me.ABAttachGroupButtonItem.Visible = False
            '
            'ABDetachGroupButtonItem
            '
            Me.ABDetachGroupButtonItem.ButtonDescription = Nothing
            Me.ABDetachGroupButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ABDetachGroupButtonItem.HelpPath = ""
            Me.ABDetachGroupButtonItem.Image = CType(resources.GetObject("ABDetachGroupButtonItem.Image"), System.Drawing.Image)
            Me.ABDetachGroupButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.ABDetachGroupButtonItem.Name = "ABDetachGroupButtonItem"
            Me.ABDetachGroupButtonItem.PseudoHotKeys = ""
            Me.ABDetachGroupButtonItem.Text = "ABDetachGroupButtonItem"
            Me.ABDetachGroupButtonItem.Visible = False
            '
            'ABActionAttachDetachItemContainer
            '
            Me.ABActionAttachDetachItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABActionAttachDetachItemContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
            Me.ABActionAttachDetachItemContainer.Name = "ABActionAttachDetachItemContainer"
            Me.ABActionAttachDetachItemContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.AttachPersonButtonItem, Me.ABCreateAttachCompanyButtonItem, Me.ABCreateDetachButtonItem})
            Me.ABActionAttachDetachItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABActionAttachDetachItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            '
            'AttachPersonButtonItem
            '
            Me.AttachPersonButtonItem.ButtonDescription = Nothing
            Me.AttachPersonButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.AttachPersonButtonItem.HelpPath = ""
            Me.AttachPersonButtonItem.Image = CType(resources.GetObject("AttachPersonButtonItem.Image"), System.Drawing.Image)
            Me.AttachPersonButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.AttachPersonButtonItem.Name = "AttachPersonButtonItem"
            Me.AttachPersonButtonItem.PseudoHotKeys = ""
            Me.AttachPersonButtonItem.Text = "AttachPersonButtonItem"
            '
            'ABCreateAttachCompanyButtonItem
            '
            Me.ABCreateAttachCompanyButtonItem.ButtonDescription = Nothing
            Me.ABCreateAttachCompanyButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ABCreateAttachCompanyButtonItem.HelpPath = ""
            Me.ABCreateAttachCompanyButtonItem.Image = CType(resources.GetObject("ABCreateAttachCompanyButtonItem.Image"), System.Drawing.Image)
            Me.ABCreateAttachCompanyButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.ABCreateAttachCompanyButtonItem.Name = "ABCreateAttachCompanyButtonItem"
            Me.ABCreateAttachCompanyButtonItem.PseudoHotKeys = ""
            Me.ABCreateAttachCompanyButtonItem.Text = "!Attach company"
            '
            'ABCreateDetachButtonItem
            '
            Me.ABCreateDetachButtonItem.ButtonDescription = Nothing
            Me.ABCreateDetachButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ABCreateDetachButtonItem.HelpPath = ""
            Me.ABCreateDetachButtonItem.Image = CType(resources.GetObject("ABCreateDetachButtonItem.Image"), System.Drawing.Image)
            Me.ABCreateDetachButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.ABCreateDetachButtonItem.Name = "ABCreateDetachButtonItem"
            Me.ABCreateDetachButtonItem.PseudoHotKeys = ""
            Me.ABCreateDetachButtonItem.Text = "!Detach"
            '
            'ABPrimaryPrsnRelateProjContainer
            '
            Me.ABPrimaryPrsnRelateProjContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABPrimaryPrsnRelateProjContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
            Me.ABPrimaryPrsnRelateProjContainer.Name = "ABPrimaryPrsnRelateProjContainer"
            Me.ABPrimaryPrsnRelateProjContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ABPrimaryPersonButtonItem, Me.ABShowRelatedProjectsButtonItem, Me.ABShowRelatedDocumentsButtonItem})
            Me.ABPrimaryPrsnRelateProjContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABPrimaryPrsnRelateProjContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            '
            'ABPrimaryPersonButtonItem
            '
            Me.ABPrimaryPersonButtonItem.ButtonDescription = Nothing
            Me.ABPrimaryPersonButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ABPrimaryPersonButtonItem.HelpPath = ""
            Me.ABPrimaryPersonButtonItem.Image = CType(resources.GetObject("ABPrimaryPersonButtonItem.Image"), System.Drawing.Image)
            Me.ABPrimaryPersonButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.ABPrimaryPersonButtonItem.Name = "ABPrimaryPersonButtonItem"
            Me.ABPrimaryPersonButtonItem.PseudoHotKeys = ""
            Me.ABPrimaryPersonButtonItem.Text = "Primary Person"
            '
            'ABShowRelatedProjectsButtonItem
            '
            Me.ABShowRelatedProjectsButtonItem.ButtonDescription = Nothing
            Me.ABShowRelatedProjectsButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ABShowRelatedProjectsButtonItem.HelpPath = ""
            Me.ABShowRelatedProjectsButtonItem.Image = CType(resources.GetObject("ABShowRelatedProjectsButtonItem.Image"), System.Drawing.Image)
            Me.ABShowRelatedProjectsButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.ABShowRelatedProjectsButtonItem.Name = "ABShowRelatedProjectsButtonItem"
            Me.ABShowRelatedProjectsButtonItem.PseudoHotKeys = ""
            Me.ABShowRelatedProjectsButtonItem.Text = "Show related projects"
            '
            'ABShowRelatedDocumentsButtonItem
            '
            Me.ABShowRelatedDocumentsButtonItem.ButtonDescription = Nothing
            Me.ABShowRelatedDocumentsButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ABShowRelatedDocumentsButtonItem.HelpPath = ""
            Me.ABShowRelatedDocumentsButtonItem.Image = CType(resources.GetObject("ABShowRelatedDocumentsButtonItem.Image"), System.Drawing.Image)
            Me.ABShowRelatedDocumentsButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.ABShowRelatedDocumentsButtonItem.Name = "ABShowRelatedDocumentsButtonItem"
            Me.ABShowRelatedDocumentsButtonItem.PseudoHotKeys = ""
            Me.ABShowRelatedDocumentsButtonItem.Text = "Show related documents"
            '
            'ItemContainer1
            '
            Me.ItemContainer1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ItemContainer1.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
            Me.ItemContainer1.Name = "ItemContainer1"
            Me.ItemContainer1.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ABHideUserButtonItem, Me.ABSetPropertiesForMLContactsButtonItem, Me.ABUserManageResponsibleRibbonButton})
            Me.ItemContainer1.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ItemContainer1.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            '
            'ABHideUserButtonItem
            '
            Me.ABHideUserButtonItem.ButtonDescription = Nothing
            Me.ABHideUserButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ABHideUserButtonItem.HelpPath = ""
            Me.ABHideUserButtonItem.Image = CType(resources.GetObject("ABHideUserButtonItem.Image"), System.Drawing.Image)
            Me.ABHideUserButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.ABHideUserButtonItem.Name = "ABHideUserButtonItem"
            Me.ABHideUserButtonItem.PseudoHotKeys = ""
            Me.ABHideUserButtonItem.Text = "Hide user"
            Me.ABHideUserButtonItem.Visible = False
            '
            'ABSetPropertiesForMLContactsButtonItem
            '
            Me.ABSetPropertiesForMLContactsButtonItem.ButtonDescription = Nothing
            Me.ABSetPropertiesForMLContactsButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ABSetPropertiesForMLContactsButtonItem.HelpPath = ""
            Me.ABSetPropertiesForMLContactsButtonItem.Image = CType(resources.GetObject("ABSetPropertiesForMLContactsButtonItem.Image"), System.Drawing.Image)
            Me.ABSetPropertiesForMLContactsButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.ABSetPropertiesForMLContactsButtonItem.Name = "ABSetPropertiesForMLContactsButtonItem"
            Me.ABSetPropertiesForMLContactsButtonItem.PseudoHotKeys = ""
            Me.ABSetPropertiesForMLContactsButtonItem.Text = "Set properties"
            Me.ABSetPropertiesForMLContactsButtonItem.Visible = False
            '
            'ABUserManageResponsibleRibbonButton
            '
            Me.ABUserManageResponsibleRibbonButton.ButtonDescription = Nothing
            Me.ABUserManageResponsibleRibbonButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ABUserManageResponsibleRibbonButton.HelpPath = ""
            Me.ABUserManageResponsibleRibbonButton.Image = My.Resources.Resources.user1_monitor_16x16
            Me.ABUserManageResponsibleRibbonButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.ABUserManageResponsibleRibbonButton.Name = "ABUserManageResponsibleRibbonButton"
            Me.ABUserManageResponsibleRibbonButton.PseudoHotKeys = ""
            Me.ABUserManageResponsibleRibbonButton.Text = "!Manage Responsible"
            Me.ABUserManageResponsibleRibbonButton.Visible = False
            '
            'ABDisabledDeleteUserContainer
            '
            Me.ABDisabledDeleteUserContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABDisabledDeleteUserContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
            Me.ABDisabledDeleteUserContainer.Name = "ABDisabledDeleteUserContainer"
            Me.ABDisabledDeleteUserContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ABEnableDisableContactButtonItem, Me.ABDeleteUserButtonItem, Me.ABUserOpenVCardButtonItem})
            Me.ABDisabledDeleteUserContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABDisabledDeleteUserContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            '
            'ABEnableDisableContactButtonItem
            '
            Me.ABEnableDisableContactButtonItem.ButtonDescription = Nothing
            Me.ABEnableDisableContactButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ABEnableDisableContactButtonItem.HelpPath = "DisableContacts"
            Me.ABEnableDisableContactButtonItem.Image = CType(resources.GetObject("ABEnableDisableContactButtonItem.Image"), System.Drawing.Image)
            Me.ABEnableDisableContactButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.ABEnableDisableContactButtonItem.Name = "ABEnableDisableContactButtonItem"
            Me.ABEnableDisableContactButtonItem.PseudoHotKeys = ""
            Me.ABEnableDisableContactButtonItem.Text = "!Enable/Disable"
            '
            'ABDeleteUserButtonItem
            '
            Me.ABDeleteUserButtonItem.ButtonDescription = Nothing
            Me.ABDeleteUserButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ABDeleteUserButtonItem.HelpPath = Nothing
            Me.ABDeleteUserButtonItem.Image = CType(resources.GetObject("ABDeleteUserButtonItem.Image"), System.Drawing.Image)
            Me.ABDeleteUserButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.ABDeleteUserButtonItem.Name = "ABDeleteUserButtonItem"
            Me.ABDeleteUserButtonItem.PseudoHotKeys = ""
            Me.ABDeleteUserButtonItem.Text = "!Delete user"
            Me.ABDeleteUserButtonItem.Visible = False
            '
            'ABUserOpenVCardButtonItem
            '
            Me.ABUserOpenVCardButtonItem.ButtonDescription = Nothing
            Me.ABUserOpenVCardButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ABUserOpenVCardButtonItem.Enabled = False
            Me.ABUserOpenVCardButtonItem.HelpPath = ""
            Me.ABUserOpenVCardButtonItem.Image = CType(resources.GetObject("ABUserOpenVCardButtonItem.Image"), System.Drawing.Image)
            Me.ABUserOpenVCardButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.ABUserOpenVCardButtonItem.Name = "ABUserOpenVCardButtonItem"
            Me.ABUserOpenVCardButtonItem.PseudoHotKeys = ""
            Me.ABUserOpenVCardButtonItem.Text = "Open vCard"
            Me.ABUserOpenVCardButtonItem.Visible = False
            '
            'ABSendRibbonBar
            '
            Me.ABSendRibbonBar.AutoOverflowEnabled = True
            Me.ABSendRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABSendRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABSendRibbonBar.ContainerControlProcessDialogKey = True
            Me.ABSendRibbonBar.DragDropSupport = True
            Me.ABSendRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ABSendItemContainer})
            Me.ABSendRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
            Me.ABSendRibbonBar.Location = New System.Drawing.Point(1056, 0)
            Me.ABSendRibbonBar.Name = "ABSendRibbonBar"
            Me.ABSendRibbonBar.Size = New System.Drawing.Size(146, 103)
            Me.ABSendRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
            Me.ABSendRibbonBar.TabIndex = 4
            Me.ABSendRibbonBar.Text = "Send"
            Me.ABSendRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABSendRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
            '
            'ABSendItemContainer
            '
            Me.ABSendItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABSendItemContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
            Me.ABSendItemContainer.Name = "ABSendItemContainer"
            Me.ABSendItemContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ABSendButtonItem, Me.AB_SendShortcutButtonItem})
            Me.ABSendItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABSendItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            '
            'ABSendButtonItem
            '
            Me.ABSendButtonItem.ButtonDescription = Nothing
            Me.ABSendButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ABSendButtonItem.HelpPath = ""
            Me.ABSendButtonItem.Image = CType(resources.GetObject("ABSendButtonItem.Image"), System.Drawing.Image)
            Me.ABSendButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.ABSendButtonItem.Name = "ABSendButtonItem"
            Me.ABSendButtonItem.PseudoHotKeys = ""
            Me.ABSendButtonItem.Text = "Send"
            '
            'AB_SendShortcutButtonItem
            '
            Me.AB_SendShortcutButtonItem.AutoExpandOnClick = True
            Me.AB_SendShortcutButtonItem.ButtonDescription = Nothing
            Me.AB_SendShortcutButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.AB_SendShortcutButtonItem.HelpPath = ""
            Me.AB_SendShortcutButtonItem.Image = CType(resources.GetObject("AB_SendShortcutButtonItem.Image"), System.Drawing.Image)
            Me.AB_SendShortcutButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.AB_SendShortcutButtonItem.Name = "AB_SendShortcutButtonItem"
            Me.AB_SendShortcutButtonItem.PseudoHotKeys = ""
            Me.AB_SendShortcutButtonItem.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.AB_SendShortcutToFileButtonItem, Me.AB_SendShortcutToEmailButtonItem, Me.AB_SendShortcutToClipboardButtonItem, Me.AB_SendShortcutToURLButtonItem})
            Me.AB_SendShortcutButtonItem.Text = "Send shortcut to"
            '
            'AB_SendShortcutToFileButtonItem
            '
            Me.AB_SendShortcutToFileButtonItem.ButtonDescription = Nothing
            Me.AB_SendShortcutToFileButtonItem.HelpPath = ""
            Me.AB_SendShortcutToFileButtonItem.Image = CType(resources.GetObject("AB_SendShortcutToFileButtonItem.Image"), System.Drawing.Image)
            Me.AB_SendShortcutToFileButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.AB_SendShortcutToFileButtonItem.Name = "AB_SendShortcutToFileButtonItem"
            Me.AB_SendShortcutToFileButtonItem.PseudoHotKeys = ""
            Me.AB_SendShortcutToFileButtonItem.Text = "Save to file"
            '
            'AB_SendShortcutToEmailButtonItem
            '
            Me.AB_SendShortcutToEmailButtonItem.ButtonDescription = Nothing
            Me.AB_SendShortcutToEmailButtonItem.HelpPath = ""
            Me.AB_SendShortcutToEmailButtonItem.Image = CType(resources.GetObject("AB_SendShortcutToEmailButtonItem.Image"), System.Drawing.Image)
            Me.AB_SendShortcutToEmailButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.AB_SendShortcutToEmailButtonItem.Name = "AB_SendShortcutToEmailButtonItem"
            Me.AB_SendShortcutToEmailButtonItem.PseudoHotKeys = ""
            Me.AB_SendShortcutToEmailButtonItem.Text = "Send by email"
            '
            'AB_SendShortcutToClipboardButtonItem
            '
            Me.AB_SendShortcutToClipboardButtonItem.ButtonDescription = Nothing
            Me.AB_SendShortcutToClipboardButtonItem.HelpPath = ""
            Me.AB_SendShortcutToClipboardButtonItem.Image = CType(resources.GetObject("AB_SendShortcutToClipboardButtonItem.Image"), System.Drawing.Image)
            Me.AB_SendShortcutToClipboardButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.AB_SendShortcutToClipboardButtonItem.Name = "AB_SendShortcutToClipboardButtonItem"
            Me.AB_SendShortcutToClipboardButtonItem.PseudoHotKeys = ""
            Me.AB_SendShortcutToClipboardButtonItem.Text = "Copy to clipboard"
            '
            'AB_SendShortcutToURLButtonItem
            '
            Me.AB_SendShortcutToURLButtonItem.ButtonDescription = Nothing
            Me.AB_SendShortcutToURLButtonItem.HelpPath = ""
            Me.AB_SendShortcutToURLButtonItem.Image = CType(resources.GetObject("AB_SendShortcutToURLButtonItem.Image"), System.Drawing.Image)
            Me.AB_SendShortcutToURLButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.AB_SendShortcutToURLButtonItem.Name = "AB_SendShortcutToURLButtonItem"
            Me.AB_SendShortcutToURLButtonItem.PseudoHotKeys = ""
            Me.AB_SendShortcutToURLButtonItem.Text = "Copy link to URL"
            '
            'ABSqlViewRibbonBar
            '
            Me.ABSqlViewRibbonBar.AutoOverflowEnabled = True
            Me.ABSqlViewRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABSqlViewRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABSqlViewRibbonBar.ContainerControlProcessDialogKey = True
            Me.ABSqlViewRibbonBar.DragDropSupport = True
            Me.ABSqlViewRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.AddressSqlViewItemContainer})
            Me.ABSqlViewRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
            Me.ABSqlViewRibbonBar.Location = New System.Drawing.Point(923, 0)
            Me.ABSqlViewRibbonBar.Name = "ABSqlViewRibbonBar"
            Me.ABSqlViewRibbonBar.Size = New System.Drawing.Size(131, 103)
            Me.ABSqlViewRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
            Me.ABSqlViewRibbonBar.TabIndex = 4
            Me.ABSqlViewRibbonBar.Text = "SqlView"
            Me.ABSqlViewRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABSqlViewRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
            '
            'AddressSqlViewItemContainer
            '
            Me.AddressSqlViewItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.AddressSqlViewItemContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
            Me.AddressSqlViewItemContainer.Name = "AddressSqlViewItemContainer"
            Me.AddressSqlViewItemContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ABContactViewsButtonItem, Me.ABCompanyViewsButtonItem})
            Me.AddressSqlViewItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.AddressSqlViewItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            '
            'ABContactViewsButtonItem
            '
            Me.ABContactViewsButtonItem.ButtonDescription = Nothing
            Me.ABContactViewsButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ABContactViewsButtonItem.HelpPath = ""
            Me.ABContactViewsButtonItem.Image = CType(resources.GetObject("ABContactViewsButtonItem.Image"), System.Drawing.Image)
            Me.ABContactViewsButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.ABContactViewsButtonItem.Name = "ABContactViewsButtonItem"
            Me.ABContactViewsButtonItem.PseudoHotKeys = ""
            Me.ABContactViewsButtonItem.Text = "Contact Views"
            '
            'ABCompanyViewsButtonItem
            '
            Me.ABCompanyViewsButtonItem.ButtonDescription = Nothing
            Me.ABCompanyViewsButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ABCompanyViewsButtonItem.HelpPath = ""
            Me.ABCompanyViewsButtonItem.Image = CType(resources.GetObject("ABCompanyViewsButtonItem.Image"), System.Drawing.Image)
            Me.ABCompanyViewsButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.ABCompanyViewsButtonItem.Name = "ABCompanyViewsButtonItem"
            Me.ABCompanyViewsButtonItem.PseudoHotKeys = ""
            Me.ABCompanyViewsButtonItem.Text = "Company Views"
            '
            'ABFilterRibbonBar
            '
            Me.ABFilterRibbonBar.AutoOverflowEnabled = True
            Me.ABFilterRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABFilterRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABFilterRibbonBar.ContainerControlProcessDialogKey = True
            Me.ABFilterRibbonBar.DragDropSupport = True
            Me.ABFilterRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ABFilterItemContainer, Me.ABFilterItemContainer2})
            Me.ABFilterRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
            Me.ABFilterRibbonBar.Location = New System.Drawing.Point(1202, 0)
            Me.ABFilterRibbonBar.Name = "ABFilterRibbonBar"
            Me.ABFilterRibbonBar.Size = New System.Drawing.Size(146, 103)
            Me.ABFilterRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
            Me.ABFilterRibbonBar.TabIndex = 4
            Me.ABFilterRibbonBar.Text = "!Filter"
            Me.ABFilterRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABFilterRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABFilterRibbonBar.Visible = False
            '
            'ABFilterItemContainer
            '
            Me.ABFilterItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABFilterItemContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
            Me.ABFilterItemContainer.Name = "ABFilterItemContainer"
            Me.ABFilterItemContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ABFilterValidContactsButtonItem, Me.ABFilterContactsWithoutAddressButtonItem, Me.ABFilterContactsWithoutPrimaryPersonButtonItem})
            Me.ABFilterItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABFilterItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            '
            'ABFilterValidContactsButtonItem
            '
            Me.ABFilterValidContactsButtonItem.ButtonDescription = Nothing
            Me.ABFilterValidContactsButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ABFilterValidContactsButtonItem.HelpPath = ""
            Me.ABFilterValidContactsButtonItem.Image = CType(resources.GetObject("ABFilterValidContactsButtonItem.Image"), System.Drawing.Image)
            Me.ABFilterValidContactsButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.ABFilterValidContactsButtonItem.Name = "ABFilterValidContactsButtonItem"
            Me.ABFilterValidContactsButtonItem.PseudoHotKeys = ""
            Me.ABFilterValidContactsButtonItem.Text = "!Show\hide valid contacts"
            '
            'ABFilterContactsWithoutAddressButtonItem
            '
            Me.ABFilterContactsWithoutAddressButtonItem.ButtonDescription = Nothing
            Me.ABFilterContactsWithoutAddressButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ABFilterContactsWithoutAddressButtonItem.HelpPath = ""
            Me.ABFilterContactsWithoutAddressButtonItem.Image = CType(resources.GetObject("ABFilterContactsWithoutAddressButtonItem.Image"), System.Drawing.Image)
            Me.ABFilterContactsWithoutAddressButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.ABFilterContactsWithoutAddressButtonItem.Name = "ABFilterContactsWithoutAddressButtonItem"
            Me.ABFilterContactsWithoutAddressButtonItem.PseudoHotKeys = ""
            Me.ABFilterContactsWithoutAddressButtonItem.Text = "!Show\hide contacts without address"
            '
            'ABFilterContactsWithoutPrimaryPersonButtonItem
            '
            Me.ABFilterContactsWithoutPrimaryPersonButtonItem.ButtonDescription = Nothing
            Me.ABFilterContactsWithoutPrimaryPersonButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ABFilterContactsWithoutPrimaryPersonButtonItem.HelpPath = ""
            Me.ABFilterContactsWithoutPrimaryPersonButtonItem.Image = CType(resources.GetObject("ABFilterContactsWithoutPrimaryPersonButtonItem.Image"), System.Drawing.Image)
            Me.ABFilterContactsWithoutPrimaryPersonButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.ABFilterContactsWithoutPrimaryPersonButtonItem.Name = "ABFilterContactsWithoutPrimaryPersonButtonItem"
            Me.ABFilterContactsWithoutPrimaryPersonButtonItem.PseudoHotKeys = ""
            Me.ABFilterContactsWithoutPrimaryPersonButtonItem.Text = "!Show\hide contacts without primary person"
            '
            'ABFilterItemContainer2
            '
            Me.ABFilterItemContainer2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABFilterItemContainer2.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
            Me.ABFilterItemContainer2.Name = "ABFilterItemContainer2"
            Me.ABFilterItemContainer2.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ABFilterContactsWithoutEmailButtonItem})
            Me.ABFilterItemContainer2.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ABFilterItemContainer2.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            '
            'ABFilterContactsWithoutEmailButtonItem
            '
            Me.ABFilterContactsWithoutEmailButtonItem.ButtonDescription = Nothing
            Me.ABFilterContactsWithoutEmailButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ABFilterContactsWithoutEmailButtonItem.HelpPath = ""
            Me.ABFilterContactsWithoutEmailButtonItem.Image = CType(resources.GetObject("ABFilterContactsWithoutEmailButtonItem.Image"), System.Drawing.Image)
            Me.ABFilterContactsWithoutEmailButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
            Me.ABFilterContactsWithoutEmailButtonItem.Name = "ABFilterContactsWithoutEmailButtonItem"
            Me.ABFilterContactsWithoutEmailButtonItem.PseudoHotKeys = ""
            Me.ABFilterContactsWithoutEmailButtonItem.Text = "!Show\hide contacts without email"
            '
            'UserDefinedMenuABRibbonBar
            '
            Me.UserDefinedMenuABRibbonBar.AutoOverflowEnabled = True
            Me.UserDefinedMenuABRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.UserDefinedMenuABRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.UserDefinedMenuABRibbonBar.ContainerControlProcessDialogKey = True
            Me.UserDefinedMenuABRibbonBar.DragDropSupport = True
            Me.UserDefinedMenuABRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.UserMenuABItemContainer})
            Me.UserDefinedMenuABRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
            Me.UserDefinedMenuABRibbonBar.Location = New System.Drawing.Point(1204, 0)
            Me.UserDefinedMenuABRibbonBar.Name = "UserDefinedMenuABRibbonBar"
            Me.UserDefinedMenuABRibbonBar.Size = New System.Drawing.Size(70, 103)
            Me.UserDefinedMenuABRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
            Me.UserDefinedMenuABRibbonBar.TabIndex = 33
            Me.UserDefinedMenuABRibbonBar.Text = "User-defined menu"
            Me.UserDefinedMenuABRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.UserDefinedMenuABRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.UserDefinedMenuABRibbonBar.Visible = False
            '
            'UserMenuABItemContainer
            '
            Me.UserMenuABItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.UserMenuABItemContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
            Me.UserMenuABItemContainer.Name = "UserMenuABItemContainer"
            Me.UserMenuABItemContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.UserDefinedMenuABButtonItem})
            Me.UserMenuABItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        End Sub
    End Class
End Namespace
