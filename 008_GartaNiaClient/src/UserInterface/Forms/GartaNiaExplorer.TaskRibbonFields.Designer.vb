Namespace UserInterface.Forms
Partial Class GartaNiaExplorer
    Inherits GartaNia.Client.UserInterface.BaseClasses.FormBase

    Friend WithEvents ComboItem1 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem2 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem3 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem4 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem5 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem7 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem8 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem9 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem10 As DevComponents.Editors.ComboItem
    Friend WithEvents TaskRibbonPanel As DevComponents.DotNetBar.RibbonPanel
    Friend WithEvents TaskTabItem As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents TaskPanel As DevComponents.DotNetBar.NavigationPanePanel
    Friend WithEvents MailListPanel As DevComponents.DotNetBar.NavigationPanePanel
    Friend WithEvents AgendaPanel As DevComponents.DotNetBar.NavigationPanePanel
    Friend WithEvents SigningPanel As DevComponents.DotNetBar.NavigationPanePanel
    Friend WithEvents TaskButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents MailListButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents AgendaButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents SigningButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents OneDrivePanel As DevComponents.DotNetBar.NavigationPanePanel
    Friend WithEvents OneDriveButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents TaskEditRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents TaskEditButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents TaskDeleteButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents RefreshTasksButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents OrganizationActionItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents TaxonomyCreateRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents MailListImportRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents JournalCreateButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents MailListImportToMailListButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ItemContainer16 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents SelectPageLabelItem As DevComponents.DotNetBar.LabelItem
    Friend WithEvents ABActionPropRefrDelContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents AddressCreateItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ABPermissionContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents TaskRelatedItemsRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents TaskRelatedFilesItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents TaskLocateFileButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents TaskCreateRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents TaskAddGeneralButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents TaskEditItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ButtonItem1 As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ButtonItem3 As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents SendTaskRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents TaskSendToButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents TaskSendToFileButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents TaskSendToURLButtonItem As GartaNia.Client.GartaNiaRibbonButton
End Class
End Namespace
