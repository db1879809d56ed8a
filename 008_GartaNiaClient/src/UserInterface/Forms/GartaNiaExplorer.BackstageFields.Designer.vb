Namespace UserInterface.Forms
Partial Class GartaNiaExplorer
     Inherits GartaNia.Client.UserInterface.BaseClasses.FormBase

    Friend WithEvents EPMakeUnpublishedMarkedButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ABEnableDisableContactButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ItemContainer1 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ABHideUserButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ABSetPropertiesForMLContactsButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents CopyCutPasteNotifyIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents buttonStyleOffice2010silver As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents buttonStyleOffice2010blue As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ButtonStyleOffice2010Black As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents AB_NewLetterMailingListButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents SuperTabControl1 As DevComponents.DotNetBar.SuperTabControl
    Friend WithEvents SuperTabControlPanel3 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents AdministrationSuperTab As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents SuperTabItem1 As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents SuperTabControlPanel4 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents SuperTabItem4 As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents OptionsNewButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ExitNewButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents SuperTabItem3 As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents AdministrationPanel As GartaNia.Client.AdministrationPanel
    Friend WithEvents AboutButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ABUserManageResponsibleRibbonButton As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ABUserOpenVCardButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents SupportLabelX As DevComponents.DotNetBar.LabelX
    Private WithEvents AppCommandGoToUrl As DevComponents.DotNetBar.Command
    Friend WithEvents BackstageHelpItemPanel As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents GoToManualsButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ContactUsButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents StartNetviewerButtonItem As DevComponents.DotNetBar.ButtonItem
End Class
End Namespace
