Namespace UserInterface.Forms
Partial Class GartaNiaExplorer
    Inherits BaseClasses.FormBase
    Implements IMessageFilter

    Friend WithEvents TaskLocateDocumentButtonItem As GartaNiaRibbonButton
    Friend WithEvents TaskShowRelatedFilePropertiesButtonItem As GartaNiaRibbonButton
    Friend WithEvents TaskShowRelatedDocumentPropertiesButtonItem As GartaNiaRibbonButton
    Friend WithEvents TaskShowRelatedDocumentButtonItem As GartaNiaRibbonButton

    Friend WithEvents labelItem8 As DevComponents.DotNetBar.LabelItem
    Friend WithEvents OrganizationActionItemContainer2 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ViewLogButtonItem As GartaNiaRibbonButton

    Friend WithEvents EPRibbonPanel As DevComponents.DotNetBar.RibbonPanel
    Friend WithEvents EPPrintRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents EPPrintAsPDFButtonItem As GartaNiaRibbonButton
    Friend WithEvents EPLocateDocumentGartaNiaRibbonButton As GartaNiaRibbonButton
    Friend WithEvents EPHelpRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents EPHelpButtonItem As GartaNiaRibbonButton
    Friend WithEvents EPRibbonTabItem As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents EPRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents EPRepublishMarkedButtonItem As GartaNiaRibbonButton
    Friend WithEvents EPUnpublishMarkedButtonItem As GartaNiaRibbonButton
    Friend WithEvents EPNavigationPanePanel As DevComponents.DotNetBar.NavigationPanePanel
    Friend WithEvents EPButtonItem As GartaNiaRibbonButton

    Friend WithEvents ExternalPublishFilter As ExternalPublish.FilterView
    Friend WithEvents SearchResultViewComboBox As DevComponents.DotNetBar.ComboBoxItem
    Friend WithEvents AppCommandTheme As DevComponents.DotNetBar.Command

    Friend WithEvents buttonChangeStyle As GartaNiaRibbonButton
    Friend WithEvents buttonStyleWindows7Blue As GartaNiaRibbonButton
    Friend WithEvents buttonStyleOffice2007Blue As GartaNiaRibbonButton
    Friend WithEvents buttonStyleOffice2007Black As GartaNiaRibbonButton
    Friend WithEvents buttonStyleOffice2007Silver As GartaNiaRibbonButton
    Friend WithEvents buttonStyleOfficeMetro As GartaNiaRibbonButton
    Friend WithEvents buttonVistaGlass As GartaNiaRibbonButton
    Friend WithEvents buttonVisualStudio2010Blue As GartaNiaRibbonButton
    Friend WithEvents buttonVisualStudio2012Light As GartaNiaRibbonButton
    Friend WithEvents buttonOffice2016 As GartaNiaRibbonButton
    Friend WithEvents buttonVisualStudio2012Dark As GartaNiaRibbonButton

    Friend WithEvents buttonStyleCustom As DevComponents.DotNetBar.ColorPickerDropDown
    Friend WithEvents ManageTabsButtonItem As GartaNiaRibbonButton
    Friend WithEvents AB_SendShortcutButtonItem As GartaNiaRibbonButton
    Friend WithEvents AB_SendShortcutToFileButtonItem As GartaNiaRibbonButton
    Friend WithEvents AB_SendShortcutToEmailButtonItem As GartaNiaRibbonButton
    Friend WithEvents AB_SendShortcutToClipboardButtonItem As GartaNiaRibbonButton
    Friend WithEvents AB_SendShortcutToURLButtonItem As GartaNiaRibbonButton
End Class
End Namespace
