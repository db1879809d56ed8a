Namespace UserInterface.Forms
Partial Class GartaNiaExplorer
    Inherits GartaNia.Client.UserInterface.BaseClasses.FormBase

    Friend WithEvents AgendaStartMeetingButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents AgendaGenerateMinutesButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents AgendaGenerateProformaAgendaButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents AgendaGenerateProformaAppendixButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents AgendaGenerateProformaMinutesButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents AgendaUnlockAgendaGartaNiaRibbonButton As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents AgendaGenerateCommonButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents AgendaJournalizeDecisionsButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents AgendaPublishButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents AgendaFunctionsRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents AgendaFunctionsContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents AgendaFunctionsPropertiesButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents AgendaFunctionsDeleteButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents AgendaFunctionsRefreshButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents AgendaFunctionsContainer2 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents AgendaFunctionsMoveButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents SigningHelpRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents SigningMainRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents SigningFunctionsAbortButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents SigningFunctionsActivitiesButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents SigningFunctionsReactivateButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents SigningFunctionsHelpButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents buttonOldStyles As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents SearchResultNumberSettingContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents SearchResultNumberLabel As DevComponents.DotNetBar.LabelItem
    Friend WithEvents ShowHideViewBarPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents LayoutControlForViewBarAndCrumbBar As TableLayoutPanel
    Friend WithEvents AlertNotificationsButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ControlContainerItem5 As DevComponents.DotNetBar.ControlContainerItem
    Friend WithEvents AlertNotificationPanelEx As DevComponents.DotNetBar.PanelEx
    Friend WithEvents OrganizationMainActionsBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents CheckOutButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents ShowVersionButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents PropertiesButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents VersionsButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents PdfButtonItem As GartaNia.Client.GartaNiaRibbonButton
End Class
End Namespace
