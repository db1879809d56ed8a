Namespace UserInterface.Forms
Partial Class GartaNiaExplorer
    Inherits GartaNia.Client.UserInterface.BaseClasses.FormBase
    Implements System.Windows.Forms.IMessageFilter, IHiddableForm, IHotKeysDefinable

    Friend WithEvents SigningRibbonPanel As DevComponents.DotNetBar.RibbonPanel
    Friend WithEvents SigningRibbonTabItem As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents OneDriveRibbonPanel As DevComponents.DotNetBar.RibbonPanel
    Friend WithEvents OneDriveRibbonTabItem As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents AgendaTree As GartaNia.Client.UI.GartaniaTreeView.AgendaTree
    Friend WithEvents UserOptionsItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents UserOptionsLabelItem As DevComponents.DotNetBar.LabelItem
    Friend WithEvents UserOptionsSeparatorItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents AgendaCommitteeAddGartaNiaRibbonButton As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents AgendaCreateRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents AgendaCreateItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents AgendaCreateItemContainer2 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents AgendaFolderAddGartaNiaRibbonButton As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents AgendaSortingRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ItemContainer3 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents AgendaSortByNameGartaNiaRibbonButton As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents AgendaSortMoveUpGartaNiaRibbonButton As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents AgendaSortMoveDownGartaNiaRibbonButton As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents DocumentPreviewButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents DocumentPreviewDocumentButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents DocumentPreviewPropertiesButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents AgendaMeetingRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents AgendaMeetingItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents AgendaMeetingCreateButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents AgendaMeetingPresenceButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents AgendaMeetingModeButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents AgendaItemRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents AgendaItemCreateButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents AgendaMeetingGetFixedItemsButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents AgendaItemEditItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents AgendaItemCheckOutButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents AgendaItemCheckInButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents AgendaItemUndoCheckOutButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents AgendaMeetingManagementRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents AgendaMeetingManagementItemContainer1 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents AgendaLockAgendaButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents AgendaGenerateAgendaButtonItem As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents AgendaMeetingManagementItemContainer2 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents AgendaGenerateAppendixButtonItem As GartaNia.Client.GartaNiaRibbonButton
End Class
End Namespace
