Namespace UserInterface.Forms
Partial Class GartaNiaExplorer
    Inherits GartaNia.Client.UserInterface.BaseClasses.FormBase
    Implements System.Windows.Forms.IMessageFilter
    Implements IHiddableForm
    Implements IHotKeysDefinable

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart8()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GartaNiaExplorer))
        Me.UserMenuABItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.UserDefinedMenuABButtonItem.AutoExpandOnClick = True
        Me.UserDefinedMenuABButtonItem.ButtonDescription = Nothing
        Me.UserDefinedMenuABButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.UserDefinedMenuABButtonItem.HelpPath = ""
        Me.UserDefinedMenuABButtonItem.Image = CType(resources.GetObject("UserDefinedMenuABButtonItem.Image"), System.Drawing.Image)
        Me.UserDefinedMenuABButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.UserDefinedMenuABButtonItem.Name = "UserDefinedMenuABButtonItem"
        Me.UserDefinedMenuABButtonItem.PseudoHotKeys = ""
        Me.UserDefinedMenuABButtonItem.Text = "Menu"
        '
        'ABPermissionsRibbonBar
        '
        Me.ABPermissionsRibbonBar.AutoOverflowEnabled = True
        Me.ABPermissionsRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ABPermissionsRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ABPermissionsRibbonBar.ContainerControlProcessDialogKey = True
        Me.ABPermissionsRibbonBar.DragDropSupport = True
        Me.ABPermissionsRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ABPermissionContainer})
        Me.ABPermissionsRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ABPermissionsRibbonBar.Location = New System.Drawing.Point(1400, 0)
        Me.ABPermissionsRibbonBar.Name = "ABPermissionsRibbonBar"
        Me.ABPermissionsRibbonBar.Size = New System.Drawing.Size(313, 103)
        Me.ABPermissionsRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ABPermissionsRibbonBar.TabIndex = 20
        Me.ABPermissionsRibbonBar.Text = "Permissions"
        Me.ABPermissionsRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ABPermissionsRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ABPermissionsRibbonBar.Visible = False
        '
        'ABPermissionContainer
        '
        Me.ABPermissionContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ABPermissionContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ABPermissionContainer.Name = "ABPermissionContainer"
        Me.ABPermissionContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ABModulePermissionsButtonItem, Me.ABAddressBookPermissionsButtonItem})
        Me.ABPermissionContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ABPermissionContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ABModulePermissionsButtonItem
        '
        Me.ABModulePermissionsButtonItem.ButtonDescription = Nothing
        Me.ABModulePermissionsButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ABModulePermissionsButtonItem.HelpPath = ""
        Me.ABModulePermissionsButtonItem.Image = CType(resources.GetObject("ABModulePermissionsButtonItem.Image"), System.Drawing.Image)
        Me.ABModulePermissionsButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.ABModulePermissionsButtonItem.Name = "ABModulePermissionsButtonItem"
        Me.ABModulePermissionsButtonItem.PseudoHotKeys = ""
        Me.ABModulePermissionsButtonItem.Text = "Module permissions"
        '
        'ABAddressBookPermissionsButtonItem
        '
        Me.ABAddressBookPermissionsButtonItem.ButtonDescription = Nothing
        Me.ABAddressBookPermissionsButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ABAddressBookPermissionsButtonItem.HelpPath = ""
        Me.ABAddressBookPermissionsButtonItem.Image = CType(resources.GetObject("ABAddressBookPermissionsButtonItem.Image"), System.Drawing.Image)
        Me.ABAddressBookPermissionsButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.ABAddressBookPermissionsButtonItem.Name = "ABAddressBookPermissionsButtonItem"
        Me.ABAddressBookPermissionsButtonItem.PseudoHotKeys = ""
        Me.ABAddressBookPermissionsButtonItem.Text = "Address book permissions"
        '
        'ABSearchRibbonBar
        '
        Me.ABSearchRibbonBar.AutoOverflowEnabled = True
        Me.ABSearchRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ABSearchRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ABSearchRibbonBar.ContainerControlProcessDialogKey = True
        Me.ABSearchRibbonBar.DragDropSupport = True
        Me.ABSearchRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ABActionSearchPropContainer})
        Me.ABSearchRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ABSearchRibbonBar.Location = New System.Drawing.Point(202, 0)
        Me.ABSearchRibbonBar.Name = "ABSearchRibbonBar"
        Me.ABSearchRibbonBar.Size = New System.Drawing.Size(719, 103)
        Me.ABSearchRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ABSearchRibbonBar.TabIndex = 3
        Me.ABSearchRibbonBar.Text = "Search"
        Me.ABSearchRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ABSearchRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ABSearchRibbonBar.Visible = False
        '
        'ABActionSearchPropContainer
        '
        Me.ABActionSearchPropContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ABActionSearchPropContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ABActionSearchPropContainer.Name = "ABActionSearchPropContainer"
        Me.ABActionSearchPropContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ABRunSearchButtonItem, Me.ABDeleteSearchButtonItem, Me.ABRefreshSearchButtonItem})
        Me.ABActionSearchPropContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ABActionSearchPropContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ABRunSearchButtonItem
        '
        Me.ABRunSearchButtonItem.ButtonDescription = Nothing
        Me.ABRunSearchButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ABRunSearchButtonItem.HelpPath = ""
        Me.ABRunSearchButtonItem.Image = CType(resources.GetObject("ABRunSearchButtonItem.Image"), System.Drawing.Image)
        Me.ABRunSearchButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.ABRunSearchButtonItem.KeyTips = "D"
        Me.ABRunSearchButtonItem.Name = "ABRunSearchButtonItem"
        Me.ABRunSearchButtonItem.PseudoHotKeys = ""
        Me.ABRunSearchButtonItem.Text = "Run Search"
        Me.ABRunSearchButtonItem.Visible = False
        '
        'ABDeleteSearchButtonItem
        '
        Me.ABDeleteSearchButtonItem.ButtonDescription = Nothing
        Me.ABDeleteSearchButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ABDeleteSearchButtonItem.Enabled = False
        Me.ABDeleteSearchButtonItem.HelpPath = ""
        Me.ABDeleteSearchButtonItem.Image = CType(resources.GetObject("ABDeleteSearchButtonItem.Image"), System.Drawing.Image)
        Me.ABDeleteSearchButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.ABDeleteSearchButtonItem.KeyTips = "D"
        Me.ABDeleteSearchButtonItem.Name = "ABDeleteSearchButtonItem"
        Me.ABDeleteSearchButtonItem.PseudoHotKeys = ""
        Me.ABDeleteSearchButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.Del)
        Me.ABDeleteSearchButtonItem.Text = "Delete"
        '
        'ABRefreshSearchButtonItem
        '
        Me.ABRefreshSearchButtonItem.ButtonDescription = Nothing
        Me.ABRefreshSearchButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ABRefreshSearchButtonItem.HelpPath = ""
        Me.ABRefreshSearchButtonItem.Image = CType(resources.GetObject("ABRefreshSearchButtonItem.Image"), System.Drawing.Image)
        Me.ABRefreshSearchButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.ABRefreshSearchButtonItem.KeyTips = "D"
        Me.ABRefreshSearchButtonItem.Name = "ABRefreshSearchButtonItem"
        Me.ABRefreshSearchButtonItem.PseudoHotKeys = ""
        Me.ABRefreshSearchButtonItem.Text = "Refresh"
        '
        'OrganisationTab
        '
        Me.OrganisationTab.Checked = True
        Me.OrganisationTab.KeyTips = "O"
        Me.OrganisationTab.Name = "OrganisationTab"
        Me.OrganisationTab.Panel = Me.OrganizationRibbonPanel
        Me.OrganisationTab.Text = "Organization"
        '
        'AddressBookRibbonTabItem
        '
        Me.AddressBookRibbonTabItem.KeyTips = "A"
        Me.AddressBookRibbonTabItem.Name = "AddressBookRibbonTabItem"
        Me.AddressBookRibbonTabItem.Panel = Me.AddressRibbonPanel
        Me.AddressBookRibbonTabItem.Text = "Address book"
        '
        'JournalRibbonTabItem
        '
        Me.JournalRibbonTabItem.Name = "JournalRibbonTabItem"
        Me.JournalRibbonTabItem.Panel = Me.TaxonomiRibbonPanel
        Me.JournalRibbonTabItem.Text = "Journal"
        '
        'SearchTabItem
        '
        Me.SearchTabItem.Name = "SearchTabItem"
        Me.SearchTabItem.Panel = Me.SearchRibbonPanel
        Me.SearchTabItem.Text = "Søg"
        '
        'TaskTabItem
        '
        Me.TaskTabItem.Name = "TaskTabItem"
        Me.TaskTabItem.Panel = Me.TaskRibbonPanel
        Me.TaskTabItem.Text = "Tasks"
        '
        'MediaTabItem
        '
        Me.MediaTabItem.Name = "MediaTabItem"
        Me.MediaTabItem.Panel = Me.MediaRibbonPanel
        Me.MediaTabItem.Text = "!Media"
        Me.MediaTabItem.Visible = False
        '
        'RecycleBinRibbonTabItem
        '
        Me.RecycleBinRibbonTabItem.Name = "RecycleBinRibbonTabItem"
        Me.RecycleBinRibbonTabItem.Panel = Me.RecycleBinRibbonPanel
        Me.RecycleBinRibbonTabItem.Text = "RecycleBin"
        Me.RecycleBinRibbonTabItem.Visible = False
        '
        'MailListRibbonTabItem
        '
        Me.MailListRibbonTabItem.Name = "MailListRibbonTabItem"
        Me.MailListRibbonTabItem.Panel = Me.MailListRibbonPanel
        Me.MailListRibbonTabItem.Text = "MailList"
        '
        'EPRibbonTabItem
        '
        Me.EPRibbonTabItem.Name = "EPRibbonTabItem"
        Me.EPRibbonTabItem.Panel = Me.EPRibbonPanel
        Me.EPRibbonTabItem.Text = "External publish view"
        '
        'AgendaRibbonTabItem
        '
        Me.AgendaRibbonTabItem.Name = "AgendaRibbonTabItem"
        Me.AgendaRibbonTabItem.Panel = Me.AgendaRibbonPanel
        Me.AgendaRibbonTabItem.Text = "!Agenda system"
        '
        'SigningRibbonTabItem
        '
        Me.SigningRibbonTabItem.Name = "SigningRibbonTabItem"
        Me.SigningRibbonTabItem.Panel = Me.SigningRibbonPanel
        Me.SigningRibbonTabItem.Text = "!Signing"
        '
        'OneDriveRibbonTabItem
        '
        Me.OneDriveRibbonTabItem.Name = "OneDriveRibbonTabItem"
        Me.OneDriveRibbonTabItem.Panel = Me.OneDriveRibbonPanel
        Me.OneDriveRibbonTabItem.Text = "!One drive"
        '
        'DummyButtonItem
        '
        Me.DummyButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.TextOnlyAlways
        Me.DummyButtonItem.FixedSize = New System.Drawing.Size(20, 0)
        Me.DummyButtonItem.HotForeColor = System.Drawing.Color.Transparent
        Me.DummyButtonItem.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.None
        Me.DummyButtonItem.Name = "DummyButtonItem"
        Me.DummyButtonItem.PopupAnimation = DevComponents.DotNetBar.ePopupAnimation.ManagerControlled
        '
        'DigitalPostRibbonTabItem
        '
        Me.DigitalPostRibbonTabItem.Name = "DigitalPostRibbonTabItem"
        Me.DigitalPostRibbonTabItem.Panel = Me.DigitalPostRibbonPanel
        Me.DigitalPostRibbonTabItem.Text = "!Digital post"
        '
        'buttonChangeStyle
        '
        Me.buttonChangeStyle.AutoExpandOnClick = True
        Me.buttonChangeStyle.ButtonDescription = Nothing
        Me.buttonChangeStyle.HelpPath = ""
        Me.buttonChangeStyle.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.buttonChangeStyle.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.buttonChangeStyle.Name = "buttonChangeStyle"
        Me.buttonChangeStyle.PseudoHotKeys = ""
        Me.buttonChangeStyle.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonStyleOffice2010silver, Me.buttonStyleOffice2010blue, Me.ButtonStyleOffice2010Black, Me.buttonStyleOfficeMetro, Me.buttonOffice2016, Me.buttonOldStyles, Me.buttonStyleCustom})
        Me.buttonChangeStyle.Text = "Style"
        Me.buttonChangeStyle.Visible = False
        '
        'buttonStyleOffice2010silver
        '
        Me.buttonStyleOffice2010silver.ButtonDescription = Nothing
        Me.buttonStyleOffice2010silver.Command = Me.AppCommandTheme
        Me.buttonStyleOffice2010silver.CommandParameter = "Office2010Silver"
        Me.buttonStyleOffice2010silver.HelpPath = ""
        Me.buttonStyleOffice2010silver.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.buttonStyleOffice2010silver.Name = "buttonStyleOffice2010silver"
        Me.buttonStyleOffice2010silver.OptionGroup = "style"
        Me.buttonStyleOffice2010silver.PseudoHotKeys = ""
        Me.buttonStyleOffice2010silver.Text = "Office 2010 <font color=""Silver""><b>Silver</b></font>"
        '
        'AppCommandTheme
        '
        Me.AppCommandTheme.Name = "AppCommandTheme"
        '
        'buttonStyleOffice2010blue
        '
        Me.buttonStyleOffice2010blue.ButtonDescription = Nothing
        Me.buttonStyleOffice2010blue.Command = Me.AppCommandTheme
        Me.buttonStyleOffice2010blue.CommandParameter = "Office2010Blue"
        Me.buttonStyleOffice2010blue.HelpPath = Nothing
        Me.buttonStyleOffice2010blue.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.buttonStyleOffice2010blue.Name = "buttonStyleOffice2010blue"
        Me.buttonStyleOffice2010blue.OptionGroup = "style"
        Me.buttonStyleOffice2010blue.PseudoHotKeys = ""
        Me.buttonStyleOffice2010blue.Text = "Office 2010 <font color=""Blue""><b>Blue</b></font>"
        '
        'ButtonStyleOffice2010Black
        '
        Me.ButtonStyleOffice2010Black.ButtonDescription = Nothing
        Me.ButtonStyleOffice2010Black.Command = Me.AppCommandTheme
        Me.ButtonStyleOffice2010Black.CommandParameter = "Office2010Black"
        Me.ButtonStyleOffice2010Black.HelpPath = Nothing
        Me.ButtonStyleOffice2010Black.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.ButtonStyleOffice2010Black.Name = "ButtonStyleOffice2010Black"
        Me.ButtonStyleOffice2010Black.OptionGroup = "style"
        Me.ButtonStyleOffice2010Black.PseudoHotKeys = ""
        Me.ButtonStyleOffice2010Black.Text = "Office 2010 <font color=""Black""><b>Black</b></font>"
        '
        'buttonStyleOfficeMetro
        '
        Me.buttonStyleOfficeMetro.ButtonDescription = Nothing
        Me.buttonStyleOfficeMetro.Command = Me.AppCommandTheme
        Me.buttonStyleOfficeMetro.CommandParameter = "Metro"
        Me.buttonStyleOfficeMetro.HelpPath = ""
        Me.buttonStyleOfficeMetro.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.buttonStyleOfficeMetro.Name = "buttonStyleOfficeMetro"
        Me.buttonStyleOfficeMetro.PseudoHotKeys = ""
        Me.buttonStyleOfficeMetro.Text = "Metro"
        '
        'buttonOffice2016
        '
        Me.buttonOffice2016.ButtonDescription = Nothing
        Me.buttonOffice2016.Command = Me.AppCommandTheme
        Me.buttonOffice2016.CommandParameter = "Office2016"
        Me.buttonOffice2016.HelpPath = ""
        Me.buttonOffice2016.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.buttonOffice2016.Name = "buttonOffice2016"
        Me.buttonOffice2016.OptionGroup = "style"
        Me.buttonOffice2016.PseudoHotKeys = ""
        Me.buttonOffice2016.Text = "Office 2016"
        '
        'buttonOldStyles
        '
        Me.buttonOldStyles.Name = "buttonOldStyles"
        Me.buttonOldStyles.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonStyleWindows7Blue, Me.buttonStyleOffice2007Blue, Me.buttonStyleOffice2007Black, Me.buttonStyleOffice2007Silver, Me.buttonVistaGlass, Me.buttonVisualStudio2010Blue, Me.buttonVisualStudio2012Light, Me.buttonVisualStudio2012Dark})
        Me.buttonOldStyles.Text = "Old styles"
        '
        'buttonStyleWindows7Blue
        '
        Me.buttonStyleWindows7Blue.ButtonDescription = Nothing
        Me.buttonStyleWindows7Blue.Command = Me.AppCommandTheme
        Me.buttonStyleWindows7Blue.CommandParameter = "Windows7Blue"
        Me.buttonStyleWindows7Blue.HelpPath = ""
        Me.buttonStyleWindows7Blue.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.buttonStyleWindows7Blue.Name = "buttonStyleWindows7Blue"
        Me.buttonStyleWindows7Blue.OptionGroup = "style"
        Me.buttonStyleWindows7Blue.PseudoHotKeys = ""
        Me.buttonStyleWindows7Blue.Text = "Windows 7"
        '
        'buttonStyleOffice2007Blue
        '
        Me.buttonStyleOffice2007Blue.ButtonDescription = Nothing
        Me.buttonStyleOffice2007Blue.Command = Me.AppCommandTheme
        Me.buttonStyleOffice2007Blue.CommandParameter = "Office2007Blue"
        Me.buttonStyleOffice2007Blue.HelpPath = ""
        Me.buttonStyleOffice2007Blue.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.buttonStyleOffice2007Blue.Name = "buttonStyleOffice2007Blue"
        Me.buttonStyleOffice2007Blue.OptionGroup = "style"
        Me.buttonStyleOffice2007Blue.PseudoHotKeys = ""
        Me.buttonStyleOffice2007Blue.Text = "Office 2007 <font color=""Blue""><b>Blue</b></font>"
        '
        'buttonStyleOffice2007Black
        '
        Me.buttonStyleOffice2007Black.ButtonDescription = Nothing
        Me.buttonStyleOffice2007Black.Command = Me.AppCommandTheme
        Me.buttonStyleOffice2007Black.CommandParameter = "Office2007Black"
        Me.buttonStyleOffice2007Black.HelpPath = ""
        Me.buttonStyleOffice2007Black.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.buttonStyleOffice2007Black.Name = "buttonStyleOffice2007Black"
        Me.buttonStyleOffice2007Black.OptionGroup = "style"
        Me.buttonStyleOffice2007Black.PseudoHotKeys = ""
        Me.buttonStyleOffice2007Black.Text = "Office 2007 <font color=""Black""><b>Black</b></font>"
        '
        'buttonStyleOffice2007Silver
        '
        Me.buttonStyleOffice2007Silver.ButtonDescription = Nothing
        Me.buttonStyleOffice2007Silver.Command = Me.AppCommandTheme
        Me.buttonStyleOffice2007Silver.CommandParameter = "Office2007Silver"
        Me.buttonStyleOffice2007Silver.HelpPath = ""
        Me.buttonStyleOffice2007Silver.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.buttonStyleOffice2007Silver.Name = "buttonStyleOffice2007Silver"
        Me.buttonStyleOffice2007Silver.PseudoHotKeys = ""
        Me.buttonStyleOffice2007Silver.Text = "Office 2007 <font color=""Silver""><b>Silver</b></font>"
        '
        'buttonVistaGlass
        '
        Me.buttonVistaGlass.ButtonDescription = Nothing
        Me.buttonVistaGlass.Command = Me.AppCommandTheme
        Me.buttonVistaGlass.CommandParameter = "Office2007VistaGlass"
        Me.buttonVistaGlass.HelpPath = ""
        Me.buttonVistaGlass.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.buttonVistaGlass.Name = "buttonVistaGlass"
        Me.buttonVistaGlass.OptionGroup = "style"
        Me.buttonVistaGlass.PseudoHotKeys = ""
        Me.buttonVistaGlass.Text = "Vista Glass"
        '
        'buttonVisualStudio2010Blue
        '
        Me.buttonVisualStudio2010Blue.ButtonDescription = Nothing
        Me.buttonVisualStudio2010Blue.Command = Me.AppCommandTheme
        Me.buttonVisualStudio2010Blue.CommandParameter = "VisualStudio2010Blue"
        Me.buttonVisualStudio2010Blue.HelpPath = ""
        Me.buttonVisualStudio2010Blue.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.buttonVisualStudio2010Blue.Name = "buttonVisualStudio2010Blue"
        Me.buttonVisualStudio2010Blue.OptionGroup = "style"
        Me.buttonVisualStudio2010Blue.PseudoHotKeys = ""
        Me.buttonVisualStudio2010Blue.Text = "Visual Studio 2010  <font color=""Blue""><b>Blue</b></font>"
        '
        'buttonVisualStudio2012Light
        '
        Me.buttonVisualStudio2012Light.ButtonDescription = Nothing
        Me.buttonVisualStudio2012Light.Command = Me.AppCommandTheme
        Me.buttonVisualStudio2012Light.CommandParameter = "VisualStudio2012Light"
        Me.buttonVisualStudio2012Light.HelpPath = ""
        Me.buttonVisualStudio2012Light.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.buttonVisualStudio2012Light.Name = "buttonVisualStudio2012Light"
        Me.buttonVisualStudio2012Light.OptionGroup = "style"
        Me.buttonVisualStudio2012Light.PseudoHotKeys = ""
        Me.buttonVisualStudio2012Light.Text = "Visual Studio 2012 Light"
        '
        'buttonVisualStudio2012Dark
        '
        Me.buttonVisualStudio2012Dark.ButtonDescription = Nothing
        Me.buttonVisualStudio2012Dark.Command = Me.AppCommandTheme
        Me.buttonVisualStudio2012Dark.CommandParameter = "VisualStudio2012Dark"
        Me.buttonVisualStudio2012Dark.HelpPath = ""
        Me.buttonVisualStudio2012Dark.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.buttonVisualStudio2012Dark.Name = "buttonVisualStudio2012Dark"
        Me.buttonVisualStudio2012Dark.OptionGroup = "style"
        Me.buttonVisualStudio2012Dark.PseudoHotKeys = ""
        Me.buttonVisualStudio2012Dark.Text = "Visual Studio 2012 Dark"
        Me.buttonVisualStudio2012Dark.Visible = False
        '
        'buttonStyleCustom
        '
        Me.buttonStyleCustom.BeginGroup = True
        Me.buttonStyleCustom.Command = Me.AppCommandTheme
        Me.buttonStyleCustom.Name = "buttonStyleCustom"
        Me.buttonStyleCustom.Text = "Custom scheme"
        '
        'EmptySpaceLabelItem1
        '
        Me.EmptySpaceLabelItem1.Name = "EmptySpaceLabelItem1"
        Me.EmptySpaceLabelItem1.Text = "  "
        '
        'AlertNotificationsButtonItem
        '
        Me.AlertNotificationsButtonItem.AutoCollapseOnClick = False
        Me.AlertNotificationsButtonItem.AutoExpandOnClick = True
        Me.AlertNotificationsButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AlertNotificationsButtonItem.Image = CType(resources.GetObject("AlertNotificationsButtonItem.Image"), System.Drawing.Image)
        Me.AlertNotificationsButtonItem.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.AlertNotificationsButtonItem.Name = "AlertNotificationsButtonItem"
        Me.AlertNotificationsButtonItem.PopupType = DevComponents.DotNetBar.ePopupType.Container
        Me.AlertNotificationsButtonItem.PopupWidth = 450
        Me.AlertNotificationsButtonItem.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ControlContainerItem5})
        Me.AlertNotificationsButtonItem.SubItemsExpandWidth = 10
        '
        'ControlContainerItem5
        '
        Me.ControlContainerItem5.AllowItemResize = True
        Me.ControlContainerItem5.Control = Me.AlertNotificationPanelEx
        Me.ControlContainerItem5.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ControlContainerItem5.Name = "ControlContainerItem5"
        Me.ControlContainerItem5.Text = "ControlContainerItem5"
        '
        'AlertNotificationPanelEx
        '
        Me.AlertNotificationPanelEx.CanvasColor = System.Drawing.SystemColors.Control
        Me.AlertNotificationPanelEx.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.AlertNotificationPanelEx.DisabledBackColor = System.Drawing.Color.Empty
        Me.AlertNotificationPanelEx.Location = New System.Drawing.Point(71, 116)
        Me.AlertNotificationPanelEx.Name = "AlertNotificationPanelEx"
        Me.AlertNotificationPanelEx.Size = New System.Drawing.Size(456, 150)
        Me.AlertNotificationPanelEx.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.AlertNotificationPanelEx.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.AlertNotificationPanelEx.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.AlertNotificationPanelEx.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.AlertNotificationPanelEx.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.AlertNotificationPanelEx.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.AlertNotificationPanelEx.Style.GradientAngle = 90
        Me.AlertNotificationPanelEx.TabIndex = 18
        Me.AlertNotificationPanelEx.Text = "PanelEx3"
        '
        'EmptySpaceLabelItem2
        '
        Me.EmptySpaceLabelItem2.Name = "EmptySpaceLabelItem2"
        Me.EmptySpaceLabelItem2.Text = "  "
        '
        'ButtonBasicSettingsImage
        '
        Me.ButtonBasicSettingsImage.Image = CType(resources.GetObject("ButtonBasicSettingsImage.Image"), System.Drawing.Image)
        Me.ButtonBasicSettingsImage.ImagePaddingHorizontal = 0
        Me.ButtonBasicSettingsImage.Name = "ButtonBasicSettingsImage"
        '
        'ButtonUserBasicSettings
        '
        Me.ButtonUserBasicSettings.AutoExpandOnClick = True
        Me.ButtonUserBasicSettings.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonUserBasicSettings.ImageListSizeSelection = DevComponents.DotNetBar.eButtonImageListSelection.Default
        Me.ButtonUserBasicSettings.ImagePosition = DevComponents.DotNetBar.eImagePosition.Right
        Me.ButtonUserBasicSettings.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.ButtonUserBasicSettings.Name = "ButtonUserBasicSettings"
        Me.ButtonUserBasicSettings.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.BasicSettingsItemContainer, Me.ChangeCurrrentUserImageSeparatorItemContainer, Me.ChangeCurrrentUserImageItemContainer, Me.SeparatorItemContainer1, Me.ChangePasswordItemContainer, Me.SeparatorItemContainer3, Me.EditHDItemContainer, Me.SeparatorItemContainer4, Me.EditEmailsItemContainer, Me.UserOptionsSeparatorItemContainer, Me.UserOptionsItemContainer, Me.SeparatorItemContainer2, Me.SwitchAccountItemContainer})
        Me.ButtonUserBasicSettings.Text = "!User_Name"
        '
        'BasicSettingsItemContainer
        '
        Me.BasicSettingsItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.BasicSettingsItemContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.BasicSettingsItemContainer.Name = "BasicSettingsItemContainer"
        Me.BasicSettingsItemContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.BasicSettingsControlContainer})
        Me.BasicSettingsItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.BasicSettingsItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'BasicSettingsControlContainer
        '
        Me.BasicSettingsControlContainer.AllowItemResize = True
        Me.BasicSettingsControlContainer.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.BasicSettingsControlContainer.Name = "BasicSettingsControlContainer"
        '
        'ChangeCurrrentUserImageSeparatorItemContainer
        '
        Me.ChangeCurrrentUserImageSeparatorItemContainer.BackgroundStyle.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemSeparator
        Me.ChangeCurrrentUserImageSeparatorItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ChangeCurrrentUserImageSeparatorItemContainer.FixedSize = New System.Drawing.Size(0, 1)
        Me.ChangeCurrrentUserImageSeparatorItemContainer.Name = "ChangeCurrrentUserImageSeparatorItemContainer"
        Me.ChangeCurrrentUserImageSeparatorItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ChangeCurrrentUserImageSeparatorItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ChangeCurrrentUserImageItemContainer
        '
        Me.ChangeCurrrentUserImageItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ChangeCurrrentUserImageItemContainer.FixedSize = New System.Drawing.Size(0, 30)
        Me.ChangeCurrrentUserImageItemContainer.ItemSpacing = 5
        Me.ChangeCurrrentUserImageItemContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ChangeCurrrentUserImageItemContainer.Name = "ChangeCurrrentUserImageItemContainer"
        Me.ChangeCurrrentUserImageItemContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ChangeCurrrentUserImageLabelItem})
        Me.ChangeCurrrentUserImageItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ChangeCurrrentUserImageItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ChangeCurrrentUserImageLabelItem
        '
        Me.ChangeCurrrentUserImageLabelItem.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ChangeCurrrentUserImageLabelItem.Name = "ChangeCurrrentUserImageLabelItem"
        Me.ChangeCurrrentUserImageLabelItem.PaddingLeft = 10
        Me.ChangeCurrrentUserImageLabelItem.Text = "<u>!Change user image</u>"
        '
        'SeparatorItemContainer1
        '
        Me.SeparatorItemContainer1.BackgroundStyle.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemSeparator
        Me.SeparatorItemContainer1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SeparatorItemContainer1.FixedSize = New System.Drawing.Size(0, 1)
        Me.SeparatorItemContainer1.Name = "SeparatorItemContainer1"
        Me.SeparatorItemContainer1.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SeparatorItemContainer1.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ChangePasswordItemContainer
        '
        Me.ChangePasswordItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ChangePasswordItemContainer.FixedSize = New System.Drawing.Size(0, 30)
        Me.ChangePasswordItemContainer.ItemSpacing = 5
        Me.ChangePasswordItemContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ChangePasswordItemContainer.Name = "ChangePasswordItemContainer"
        Me.ChangePasswordItemContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ChangePasswordLabelItem})
        Me.ChangePasswordItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ChangePasswordItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ChangePasswordLabelItem
        '
        Me.ChangePasswordLabelItem.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ChangePasswordLabelItem.Name = "ChangePasswordLabelItem"
        Me.ChangePasswordLabelItem.PaddingLeft = 10
        Me.ChangePasswordLabelItem.Text = "<u>!Change password</u>"
        '
        'SeparatorItemContainer3
        '
        Me.SeparatorItemContainer3.BackgroundStyle.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemSeparator
        Me.SeparatorItemContainer3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SeparatorItemContainer3.FixedSize = New System.Drawing.Size(0, 1)
        Me.SeparatorItemContainer3.Name = "SeparatorItemContainer3"
        Me.SeparatorItemContainer3.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SeparatorItemContainer3.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'EditHDItemContainer
        '
        Me.EditHDItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EditHDItemContainer.FixedSize = New System.Drawing.Size(0, 30)
        Me.EditHDItemContainer.ItemSpacing = 5
        Me.EditHDItemContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.EditHDItemContainer.Name = "EditHDItemContainer"
        Me.EditHDItemContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.EditHDLabelItem})
        Me.EditHDItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EditHDItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'EditHDLabelItem
        '
        Me.EditHDLabelItem.Cursor = System.Windows.Forms.Cursors.Hand
        Me.EditHDLabelItem.Name = "EditHDLabelItem"
        Me.EditHDLabelItem.PaddingLeft = 10
        Me.EditHDLabelItem.Text = "<u>!Edit HD</u>"
        '
        'SeparatorItemContainer4
        '
        Me.SeparatorItemContainer4.BackgroundStyle.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemSeparator
        Me.SeparatorItemContainer4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SeparatorItemContainer4.FixedSize = New System.Drawing.Size(0, 1)
        Me.SeparatorItemContainer4.Name = "SeparatorItemContainer4"
        Me.SeparatorItemContainer4.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SeparatorItemContainer4.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'EditEmailsItemContainer
        '
        Me.EditEmailsItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EditEmailsItemContainer.FixedSize = New System.Drawing.Size(0, 30)
        Me.EditEmailsItemContainer.ItemSpacing = 5
        Me.EditEmailsItemContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.EditEmailsItemContainer.Name = "EditEmailsItemContainer"
        Me.EditEmailsItemContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.EditEmailsLabelItem})
        Me.EditEmailsItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EditEmailsItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'EditEmailsLabelItem
        '
        Me.EditEmailsLabelItem.Cursor = System.Windows.Forms.Cursors.Hand
        Me.EditEmailsLabelItem.Name = "EditEmailsLabelItem"
        Me.EditEmailsLabelItem.PaddingLeft = 10
        Me.EditEmailsLabelItem.Text = "<u>!Edit emails</u>"
        '
        'UserOptionsSeparatorItemContainer
        '
        Me.UserOptionsSeparatorItemContainer.BackgroundStyle.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemSeparator
        Me.UserOptionsSeparatorItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.UserOptionsSeparatorItemContainer.FixedSize = New System.Drawing.Size(0, 1)
        Me.UserOptionsSeparatorItemContainer.Name = "UserOptionsSeparatorItemContainer"
        Me.UserOptionsSeparatorItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.UserOptionsSeparatorItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'UserOptionsItemContainer
        '
        Me.UserOptionsItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.UserOptionsItemContainer.FixedSize = New System.Drawing.Size(0, 30)
        Me.UserOptionsItemContainer.ItemSpacing = 5
        Me.UserOptionsItemContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.UserOptionsItemContainer.Name = "UserOptionsItemContainer"
        Me.UserOptionsItemContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.UserOptionsLabelItem})
        Me.UserOptionsItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.UserOptionsItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'UserOptionsLabelItem
        '
        Me.UserOptionsLabelItem.Cursor = System.Windows.Forms.Cursors.Hand
        Me.UserOptionsLabelItem.Name = "UserOptionsLabelItem"
        Me.UserOptionsLabelItem.PaddingLeft = 10
        Me.UserOptionsLabelItem.Text = "<u>!User options</u>"
        '
        'SeparatorItemContainer2
        '
        Me.SeparatorItemContainer2.BackgroundStyle.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemSeparator
        Me.SeparatorItemContainer2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SeparatorItemContainer2.FixedSize = New System.Drawing.Size(0, 1)
        Me.SeparatorItemContainer2.Name = "SeparatorItemContainer2"
        Me.SeparatorItemContainer2.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SeparatorItemContainer2.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'SwitchAccountItemContainer
        '
        Me.SwitchAccountItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SwitchAccountItemContainer.FixedSize = New System.Drawing.Size(0, 30)
        Me.SwitchAccountItemContainer.ItemSpacing = 5
        Me.SwitchAccountItemContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.SwitchAccountItemContainer.Name = "SwitchAccountItemContainer"
        Me.SwitchAccountItemContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SwitchAccountLabelItem})
        Me.SwitchAccountItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SwitchAccountItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'SwitchAccountLabelItem
        '
        Me.SwitchAccountLabelItem.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SwitchAccountLabelItem.Name = "SwitchAccountLabelItem"
        Me.SwitchAccountLabelItem.PaddingLeft = 10
        Me.SwitchAccountLabelItem.Text = "<u>!Switch account</u>"
        '
        'StartButton
        '
        Me.StartButton.AutoExpandOnClick = True
        Me.StartButton.BackstageTab = Me.SuperTabControl1
        Me.StartButton.CanCustomize = False
        Me.StartButton.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Image
        Me.StartButton.Image = CType(resources.GetObject("StartButton.Image"), System.Drawing.Image)
        Me.StartButton.ImagePaddingHorizontal = 2
        Me.StartButton.ImagePaddingVertical = 2
        Me.StartButton.Name = "StartButton"
        Me.StartButton.ShowSubItems = False
        Me.StartButton.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.MainStartContainer})
        Me.StartButton.Text = "GartaNia"
        '
        'SuperTabControl1
        '
        Me.SuperTabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        '
        '
        '
        Me.SuperTabControl1.ControlBox.CloseBox.Name = ""
        '
        '
        '
        Me.SuperTabControl1.ControlBox.MenuBox.Name = ""
        Me.SuperTabControl1.ControlBox.Name = ""
        Me.SuperTabControl1.ControlBox.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SuperTabControl1.ControlBox.MenuBox, Me.SuperTabControl1.ControlBox.CloseBox})
        Me.SuperTabControl1.ControlBox.Visible = False
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel3)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel4)
        Me.SuperTabControl1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SuperTabControl1.ItemPadding.Left = 6
        Me.SuperTabControl1.ItemPadding.Right = 4
        Me.SuperTabControl1.ItemPadding.Top = 4
        Me.SuperTabControl1.Location = New System.Drawing.Point(6, 47)
        Me.SuperTabControl1.Name = "SuperTabControl1"
        Me.SuperTabControl1.ReorderTabsEnabled = False
        Me.SuperTabControl1.SelectedTabFont = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SuperTabControl1.SelectedTabIndex = 1
        Me.SuperTabControl1.Size = New System.Drawing.Size(1273, 683)
        Me.SuperTabControl1.TabAlignment = DevComponents.DotNetBar.eTabStripAlignment.Top
        Me.SuperTabControl1.TabFont = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SuperTabControl1.TabHorizontalSpacing = 16
        Me.SuperTabControl1.TabIndex = 12
        Me.SuperTabControl1.Tabs.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SuperTabItem1, Me.SuperTabItem3, Me.SuperTabItem4, Me.AboutButtonItem, Me.OptionsNewButtonItem, Me.ExitNewButtonItem})
        Me.SuperTabControl1.TabStyle = DevComponents.DotNetBar.eSuperTabStyle.Office2010BackstageBlue
        Me.SuperTabControl1.TabVerticalSpacing = 8
        '
        'SuperTabControlPanel3
        '
        Me.SuperTabControlPanel3.Controls.Add(Me.AdministrationPanel)
        Me.SuperTabControlPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel3.Location = New System.Drawing.Point(275, 0)
        Me.SuperTabControlPanel3.Name = "SuperTabControlPanel3"
        Me.SuperTabControlPanel3.Size = New System.Drawing.Size(1109, 794)
        Me.SuperTabControlPanel3.TabIndex = 3
        Me.SuperTabControlPanel3.TabItem = Me.SuperTabItem3
        '
        'AdministrationPanel
        '
        Me.AdministrationPanel.AutoSize = True
        Me.AdministrationPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.AdministrationPanel.BackColor = System.Drawing.Color.Transparent
        Me.AdministrationPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.AdministrationPanel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AdministrationPanel.Location = New System.Drawing.Point(0, 0)
        Me.AdministrationPanel.Name = "AdministrationPanel"
        Me.AdministrationPanel.Size = New System.Drawing.Size(1109, 767)
        Me.AdministrationPanel.TabIndex = 5
        '
        'SuperTabItem1
        '
        Me.SuperTabItem1.AttachedControl = Me.SuperTabControlPanel3
        Me.SuperTabItem1.GlobalItem = False
        Me.SuperTabItem1.KeyTips = "R"
        Me.SuperTabItem1.Name = "SuperTabItem1"
        Me.SuperTabItem1.Text = "Recent"
        Me.SuperTabItem1.Visible = False
        '
        'SuperTabControlPanel4
        '
        Me.SuperTabControlPanel4.BackgroundImage = CType(resources.GetObject("SuperTabControlPanel4.BackgroundImage"), System.Drawing.Image)
        Me.SuperTabControlPanel4.BackgroundImagePosition = DevComponents.DotNetBar.eStyleBackgroundImage.BottomRight
        Me.SuperTabControlPanel4.Controls.Add(Me.BackstageHelpItemPanel)
        Me.SuperTabControlPanel4.Controls.Add(Me.SupportLabelX)
        Me.SuperTabControlPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel4.Location = New System.Drawing.Point(133, 0)
        Me.SuperTabControlPanel4.Name = "SuperTabControlPanel4"
        Me.SuperTabControlPanel4.Size = New System.Drawing.Size(1140, 683)
        Me.SuperTabControlPanel4.TabIndex = 4
        Me.SuperTabControlPanel4.TabItem = Me.SuperTabItem4
        '
        'BackstageHelpItemPanel
        '
        Me.BackstageHelpItemPanel.BackColor = System.Drawing.Color.Transparent
        Me.BackstageHelpItemPanel.BackgroundStyle.Class = "ItemPanel"
        Me.BackstageHelpItemPanel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.BackstageHelpItemPanel.ContainerControlProcessDialogKey = True
        Me.BackstageHelpItemPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BackstageHelpItemPanel.DragDropSupport = True
        Me.BackstageHelpItemPanel.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.GoToManualsButtonItem, Me.SeeVideosButtonItem, Me.ContactUsButtonItem, Me.StartNetviewerButtonItem})
        Me.BackstageHelpItemPanel.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.BackstageHelpItemPanel.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.BackstageHelpItemPanel.Location = New System.Drawing.Point(0, 27)
        Me.BackstageHelpItemPanel.Name = "BackstageHelpItemPanel"
        Me.BackstageHelpItemPanel.ReserveLeftSpace = False
        Me.BackstageHelpItemPanel.Size = New System.Drawing.Size(1140, 656)
        Me.BackstageHelpItemPanel.TabIndex = 2
        '
        'GoToManualsButtonItem
        '
        Me.GoToManualsButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.GoToManualsButtonItem.Command = Me.AppCommandGoToUrl
        Me.GoToManualsButtonItem.CommandParameter = "https://knowledgebase.example/GartaNia"
        Me.GoToManualsButtonItem.ForeColor = System.Drawing.Color.Black
        Me.GoToManualsButtonItem.Image = CType(resources.GetObject("GoToManualsButtonItem.Image"), System.Drawing.Image)
        Me.GoToManualsButtonItem.Name = "GoToManualsButtonItem"
        Me.GoToManualsButtonItem.Text = "GartaNia Knowledge Base<br/>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "<font color=""Gray"">Browse our online Knowledge Base.</font>"
        '
        'AppCommandGoToUrl
        '
        Me.AppCommandGoToUrl.Name = "AppCommandGoToUrl"
        '
        'SeeVideosButtonItem
        '
        Me.SeeVideosButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.SeeVideosButtonItem.Command = Me.AppCommandGoToUrl
        Me.SeeVideosButtonItem.CommandParameter = "https://webinar.example/enduser-video-gartania"
        Me.SeeVideosButtonItem.ForeColor = System.Drawing.Color.Black
        Me.SeeVideosButtonItem.Image = My.Resources.Resources.HelpVideo
        Me.SeeVideosButtonItem.ImageFixedSize = New System.Drawing.Size(45, 45)
        Me.SeeVideosButtonItem.Name = "SeeVideosButtonItem"
        Me.SeeVideosButtonItem.Text = "GartaNia Video Guide<br/>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "<font color=""Gray"">Visit our Video guide to learn more on how to make the most out o" & _
            "f GartaNia..</font>"
        '
        'ContactUsButtonItem
        '
        Me.ContactUsButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ContactUsButtonItem.Command = Me.AppCommandGoToUrl
        Me.ContactUsButtonItem.CommandParameter = "https://support.example"
        Me.ContactUsButtonItem.ForeColor = System.Drawing.Color.Black
        Me.ContactUsButtonItem.Image = CType(resources.GetObject("ContactUsButtonItem.Image"), System.Drawing.Image)
        Me.ContactUsButtonItem.Name = "ContactUsButtonItem"
        Me.ContactUsButtonItem.Text = "Contact us<br/>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "<font color=""Gray"">Visit our helpdesk page to contact us.</font>"
        '
        'StartNetviewerButtonItem
        '
        Me.StartNetviewerButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.StartNetviewerButtonItem.Command = Me.AppCommandGoToUrl
        Me.StartNetviewerButtonItem.CommandParameter = "https://get.teamviewer.com/HelpdeskViewerQS_en.exe"
        Me.StartNetviewerButtonItem.ForeColor = System.Drawing.Color.Black
        Me.StartNetviewerButtonItem.Image = CType(resources.GetObject("StartNetviewerButtonItem.Image"), System.Drawing.Image)
        Me.StartNetviewerButtonItem.Name = "StartNetviewerButtonItem"
        Me.StartNetviewerButtonItem.Text = "Start TeamViewer<br/>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "<font color=""Gray"">This will initiate a session with our Helpdesk.</font>"""
        '
        'SupportLabelX
        '
        Me.SupportLabelX.BackColor = System.Drawing.Color.White
        Me.SupportLabelX.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.SupportLabelX.BackgroundStyle.BorderBottomColor = System.Drawing.Color.Gray
        Me.SupportLabelX.BackgroundStyle.BorderBottomWidth = 1
        Me.SupportLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SupportLabelX.Dock = System.Windows.Forms.DockStyle.Top
        Me.SupportLabelX.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SupportLabelX.ForeColor = System.Drawing.Color.DimGray
        Me.SupportLabelX.Location = New System.Drawing.Point(0, 0)
        Me.SupportLabelX.Name = "SupportLabelX"
        Me.SupportLabelX.PaddingLeft = 10
        Me.SupportLabelX.PaddingTop = 10
        Me.SupportLabelX.Size = New System.Drawing.Size(1140, 27)
        Me.SupportLabelX.TabIndex = 1
        Me.SupportLabelX.Text = "Support"
        '
        'SuperTabItem4
        '
        Me.SuperTabItem4.AttachedControl = Me.SuperTabControlPanel4
        Me.SuperTabItem4.GlobalItem = False
        Me.SuperTabItem4.KeyTips = "H"
        Me.SuperTabItem4.Name = "SuperTabItem4"
        Me.SuperTabItem4.Text = "Help"
        '
        'SuperTabItem3
        '
        Me.SuperTabItem3.AttachedControl = Me.SuperTabControlPanel3
        Me.SuperTabItem3.GlobalItem = False
        Me.SuperTabItem3.KeyTips = "A"
        Me.SuperTabItem3.Name = "SuperTabItem3"
        Me.SuperTabItem3.Text = "Administration"
        '
        'AboutButtonItem
        '
        Me.AboutButtonItem.ButtonDescription = Nothing
        Me.AboutButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AboutButtonItem.ColorTable = DevComponents.DotNetBar.eButtonColor.Blue
        Me.AboutButtonItem.HelpPath = ""
        Me.AboutButtonItem.Image = CType(resources.GetObject("AboutButtonItem.Image"), System.Drawing.Image)
    End Sub

End Class
End Namespace
