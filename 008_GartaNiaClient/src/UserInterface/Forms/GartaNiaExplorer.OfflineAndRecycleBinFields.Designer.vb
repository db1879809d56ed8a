Namespace UserInterface.Forms
Partial Class GartaNiaExplorer
    Inherits GartaNia.Client.UserInterface.BaseClasses.FormBase
    Implements IMessageFilter, IHiddableForm, IHotKeysDefinable

    Friend WithEvents TaskSendToEmailButtonItem As GartaNiaRibbonButton

    Friend WithEvents TaskSendToClipBoardButtonItem As GartaNiaRibbonButton

    Friend WithEvents TaskSendEmailButtonItem As GartaNiaRibbonButton
    Friend WithEvents OrganizationOfflineItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents TakeOfflineButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents SynchronizeGroupButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents SynchronizeButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents UpdateOfflineButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents BothSidedButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents GlobalSynchronozationButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents StartButton As DevComponents.DotNetBar.Office2007StartButton
    Friend WithEvents ExitGartaNiaButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents MainContextMenuBar As DevComponents.DotNetBar.ContextMenuBar
    Friend WithEvents MainRibbonContextButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents MinimizeRibbonButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents GartaNiaExplorerNotifyIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents SearchRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents DebugFormWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents RecycleBinRibbonPanel As DevComponents.DotNetBar.RibbonPanel
    Friend WithEvents RecycleBinRibbonTabItem As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents RecycleBinRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents EmptyRecycleBinButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents RestoreButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents RestoreNewButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents DeletePermanentlyButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents MRUItemContainer As DevComponents.DotNetBar.ItemContainer

    Friend WithEvents DocumentViewButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents FileViewButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ABMoveVCardMergeUsersAddAttDettContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ABPrimaryPrsnRelateProjContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ABDisabledDeleteUserContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents AddressSqlViewItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ABSendItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ABFilterItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ABFilterItemContainer2 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ABMoveButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ABCreatePersonToCompanyButtonItem As GartaNiaRibbonButton
    Friend WithEvents OpenVCardButtonItem As GartaNiaRibbonButton
    Friend WithEvents CompanyMergeButtonItem As GartaNiaRibbonButton

    Friend WithEvents ABPrimaryPersonButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents UserMenuOrgItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents GlobalMenuButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents UserDefinedOrgButtonItem As GartaNiaRibbonButton
End Class
End Namespace
