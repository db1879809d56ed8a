Namespace UserInterface.Forms
Partial Class GartaNiaExplorer
    Inherits GartaNia.Client.UserInterface.BaseClasses.FormBase

    Friend WithEvents ABAttachGroupButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ABDetachGroupButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ABCreateGroupButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ABCreateWebUserButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ABCreatePersonButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ABModulePermissionsButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ABAddressBookPermissionsButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ButtonItem4 As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents MainNavigationPane As GartaNia.Client.UserControls.BorderlessNavigationPane
    Friend WithEvents OrganizationPanel As DevComponents.DotNetBar.NavigationPanePanel
    Friend WithEvents OrganizationButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents AddressBookPanel As DevComponents.DotNetBar.NavigationPanePanel
    Friend WithEvents AddressBookButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents JournalPanel As DevComponents.DotNetBar.NavigationPanePanel
    Friend WithEvents JournalButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents NavigationPanePanel1 As DevComponents.DotNetBar.NavigationPanePanel
    Friend WithEvents ExpandableSplitter1 As GartaNia.Client.UserControls.TransparentSplitter
    Friend WithEvents DocumentAreaTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ExplorerTreeViewPathSelector As DevComponents.DotNetBar.CrumbBar
    Friend WithEvents BackForwardNavigationControl As GartaNia.Client.Controls.BackForwardNavigation
    Friend WithEvents SearchRibbonPanel As DevComponents.DotNetBar.RibbonPanel
    Friend WithEvents MainStartContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents UpperStartContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents RightMainStartContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents BottomStartContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents OptionsButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ExitButton As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents SearchNavigationRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents SelectPageResultSearchItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents SearchSettingsRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ItemsPerPageContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ItemsPerPageLabel As DevComponents.DotNetBar.LabelItem
    Friend WithEvents SearchResultSortSettingContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents SortByLabel As DevComponents.DotNetBar.LabelItem
End Class
End Namespace
