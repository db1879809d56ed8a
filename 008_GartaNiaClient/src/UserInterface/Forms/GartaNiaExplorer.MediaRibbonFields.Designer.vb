Namespace UserInterface.Forms
Partial Class GartaNiaExplorer
    Inherits BaseClasses.FormBase

    Friend WithEvents Media_ImportButton As Client.GartaNiaRibbonButton
    Friend WithEvents Media_EditRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents Media_CheckOutButton As Client.GartaNiaRibbonButton
    Friend WithEvents Media_ShowButton As Client.GartaNiaRibbonButton
    Friend WithEvents Media_PropertiesButton As Client.GartaNiaRibbonButton
    Friend WithEvents Media_VersionsButton As Client.GartaNiaRibbonButton
    Friend WithEvents Media_ShareButton As Client.GartaNiaRibbonButton
    Friend WithEvents Media_ShareShortcutToPcButton As Client.GartaNiaRibbonButton
    Friend WithEvents Media_ShareShortcutToEmailButton As Client.GartaNiaRibbonButton
    Friend WithEvents Media_ShareShortcutToClipboardButton As Client.GartaNiaRibbonButton
    Friend WithEvents Media_ShareUrlToClipboardButton As Client.GartaNiaRibbonButton
    Friend WithEvents Medi_SharePortlaLinkButton As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents Media_SharePortalLinkToClipboardButton As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents Media_SharePortalLinkToContactButton As Client.GartaNiaRibbonButton
    Friend WithEvents Media_SharePortalLocateLinkToContactButton As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents Media_SharePortalLocateLinkToClipboardButton As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents Media_ShareNumberToClipboardButton As Client.GartaNiaRibbonButton
    Friend WithEvents Media_ShareToPcButton As Client.GartaNiaRibbonButton
    Friend WithEvents Media_ShareToEmailButton As Client.GartaNiaRibbonButton
    Friend WithEvents Media_ShareToEmailTemplateButton As Client.GartaNiaRibbonButton
    Friend WithEvents Media_ShareToWindowsClipboardButton As Client.GartaNiaRibbonButton
    Friend WithEvents Media_ShareToContactButton As Client.GartaNiaRibbonButton
    Friend WithEvents Media_ShareToPrinterButton As Client.GartaNiaRibbonButton
    Friend WithEvents Media_ExternalPublishButton As Client.GartaNiaRibbonButton
    Friend WithEvents Media_ExternalPublishToButton As Client.GartaNiaRibbonButton
    Friend WithEvents Media_ExternalRepublishButton As Client.GartaNiaRibbonButton
    Friend WithEvents Media_ExternalUnpublishButton As Client.GartaNiaRibbonButton
    Friend WithEvents Media_SendToOneDriveButton As Client.GartaNiaRibbonButton
    Friend WithEvents Media_ActionRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents Media_ViewButton As Client.GartaNiaRibbonButton
    Friend WithEvents Media_View_MediumIconsButton As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents Media_View_LargeIconsButton As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents Media_View_FilmstripButton As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents Media_SortButton As Client.GartaNiaRibbonButton
    Friend WithEvents Media_SortByNameButton As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents Media_SortByDateTakenButton As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents Media_SortByCreatedButton As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents Media_SortByLastEditedButton As DevComponents.DotNetBar.ButtonItem

End Class

End Namespace
