Imports Aspose.Words
Imports DevComponents.DotNetBar
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar.Controls
Imports GartaNia.Client.UserInterface.MailList

Namespace UserInterface.Forms
Partial Class GartaNiaExplorer
    Inherits BaseClasses.FormBase

    Friend WithEvents UserDefinedMenuABRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents UserMenuABItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents UserDefinedMenuABButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ABContactViewsButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ABSendButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ABFilterValidContactsButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ABFilterContactsWithoutAddressButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ABFilterContactsWithoutEmailButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ABFilterContactsWithoutPrimaryPersonButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ABCompanyViewsButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ABShowRelatedProjectsButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ABShowRelatedDocumentsButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents TaskListTree As GartaNia.Client.UI.GartaniaTreeView.TaskListTree
    Friend WithEvents CreateTaskListButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents TaskMoveItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents TaskMoveButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ItemContainer6 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents JournalMoveButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents SearchViewRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ControlContainerItem2 As DevComponents.DotNetBar.ControlContainerItem
    Friend WithEvents ControlContainerItem3 As DevComponents.DotNetBar.ControlContainerItem
    Friend WithEvents SearchListViewContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents SearchListViewButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents SearchDetailedViewButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents MailListPrintRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents MailListPrintAsPDFButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents MailListPrintToPDFButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents DocumentMailListSearchFilter1 As DocumentMailListSearchFilter
    Friend WithEvents ABCreateAttachCompanyButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents AttachPersonButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ABActionAttachDetachItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ABCreateDetachButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents PrintSearchResultsRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents PrintSearchResultsButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents SearchLayoutPanel As TableLayoutPanel
    Friend WithEvents TaskRelatedDocumentsItemContainer As DevComponents.DotNetBar.ItemContainer
End Class
End Namespace
