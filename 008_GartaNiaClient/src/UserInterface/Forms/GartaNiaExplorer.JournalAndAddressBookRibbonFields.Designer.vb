Namespace UserInterface.Forms
Partial Class GartaNiaExplorer
    Inherits GartaNia.Client.UserInterface.BaseClasses.FormBase

    Friend WithEvents JournalTree As UI.GartaniaTreeView.JournalTree

    Friend WithEvents ContactTree As UI.GartaniaTreeView.ContactTypeTreeView


    Friend WithEvents OrganizationRibbonPanel As DevComponents.DotNetBar.RibbonPanel
    Friend WithEvents OrganizationActionRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents TaxonomiRibbonPanel As DevComponents.DotNetBar.RibbonPanel
    Friend WithEvents MailListRibbonPanel As DevComponents.DotNetBar.RibbonPanel
    Friend WithEvents JournalRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents JournalEditButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents JournalRefreshButtonItem As GartaNia.Client.GartaNiaRibbonButton

    Friend WithEvents JournalRibbonTabItem As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents MailListRibbonTabItem As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents AddressRibbonPanel As DevComponents.DotNetBar.RibbonPanel
    Friend WithEvents ABActionRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ABSqlViewRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ABSendRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ABFilterRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ABPropertiesButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ABRefreshButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ABCreateRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ABPermissionsRibbonBar As DevComponents.DotNetBar.RibbonBar

    Friend WithEvents AddressBookRibbonTabItem As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents ABCreateCompanyButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ABAddUserToGroupButtonItem As GartaNia.Client.GartaNiaRibbonButton
End Class
End Namespace
