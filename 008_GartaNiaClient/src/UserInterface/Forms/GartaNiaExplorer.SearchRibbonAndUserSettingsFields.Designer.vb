Imports CommonClasses

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits BaseClasses.FormBase

    Friend WithEvents CustomExplorerViewButton As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents DefaultSortingButton As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents MailListHelpRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents MailListHelpButtonItem As Client.GartaNiaRibbonButton
    Friend WithEvents ExtractedTextComboItem As DevComponents.Editors.ComboItem
    Friend WithEvents ImagePreviewComboItem As DevComponents.Editors.ComboItem
    Friend WithEvents OSHandlerComboItem As DevComponents.Editors.ComboItem
    Friend WithEvents ABSearchRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ABActionSearchPropContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ABDeleteSearchButtonItem As Client.GartaNiaRibbonButton
    Friend WithEvents ABRunSearchButtonItem As Client.GartaNiaRibbonButton
    Friend WithEvents ABRefreshSearchButtonItem As Client.GartaNiaRibbonButton
    Friend WithEvents ControlContainerItem1 As DevComponents.DotNetBar.ControlContainerItem
    Friend WithEvents ABAdvancedSearchRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ABAdvancedSearchButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents SearchHelpRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents SearchHelpButtonItem As Client.GartaNiaRibbonButton
    Friend WithEvents SearchStatisticsRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents SearchStatisticsButtonItem As Client.GartaNiaRibbonButton
    Friend WithEvents ABDeleteUserButtonItem As Client.GartaNiaRibbonButton
    Friend WithEvents ButtonUserBasicSettings As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonBasicSettingsImage As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents BasicSettingsItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents BasicSettingsControlContainer As DevComponents.DotNetBar.ControlContainerItem
    Friend WithEvents ChangePasswordItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents SwitchAccountItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ChangePasswordLabelItem As DevComponents.DotNetBar.LabelItem
    Friend WithEvents ChangeCurrrentUserImageItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ChangeCurrrentUserImageLabelItem As DevComponents.DotNetBar.LabelItem
    Friend WithEvents ChangeCurrrentUserImageSeparatorItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents SwitchAccountLabelItem As DevComponents.DotNetBar.LabelItem
    Friend WithEvents SeparatorItemContainer1 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents SeparatorItemContainer2 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents DummyButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents SeparatorItemContainer3 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents EditHDItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents EditHDLabelItem As DevComponents.DotNetBar.LabelItem
    Friend WithEvents SeparatorItemContainer4 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents EditEmailsItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents EditEmailsLabelItem As DevComponents.DotNetBar.LabelItem
    Friend WithEvents AgendaRibbonPanel As DevComponents.DotNetBar.RibbonPanel
    Friend WithEvents AgendaRibbonTabItem As DevComponents.DotNetBar.RibbonTabItem

End Class
End Namespace
