Namespace UserInterface.Forms
Partial Class GartaNiaExplorer
    Inherits BaseClasses.FormBase

    Friend WithEvents ShareButtonItem As GartaNiaRibbonButton
    Friend WithEvents SaveToFileButtonItem As GartaNiaRibbonButton
    Friend WithEvents SendByEmailButtonItem As GartaNiaRibbonButton
    Friend WithEvents CopyToClipBoardButtonItem As GartaNiaRibbonButton

    Friend WithEvents RequestSigningButtonItem As GartaNiaRibbonButton
    Friend WithEvents RibbonDesignerButtonItem As GartaNiaRibbonButton
    Friend WithEvents OrganizationCreateBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents NewItemsButton As GartaNiaRibbonButton
    Friend WithEvents OUCreateButtonItem As GartaNiaRibbonButton
    Friend WithEvents FolderOUCreateButton As GartaNiaRibbonButton

    Friend WithEvents FileCreateButtonItem As GartaNiaRibbonButton
    Friend WithEvents FileShortCutCreateButton As GartaNiaRibbonButton
    Friend WithEvents NewMediaFolderButtonItem As GartaNiaRibbonButton
    Friend WithEvents NewFormFolderButtonItem As GartaNiaRibbonButton
    Friend WithEvents NewAgendaFolderButtonItem As GartaNiaRibbonButton
    Friend WithEvents DocumentFromTemplateButton As GartaNiaRibbonButton
    Friend WithEvents UploadDocumentButton As GartaNiaRibbonButton
    Friend WithEvents CreateLetterMergeDocumentButton As GartaNiaRibbonButton
    Friend WithEvents DocumentShortCutButton As GartaNiaRibbonButton
    Friend WithEvents LinkedDocumentButtonItem As GartaNiaRibbonButton
    Friend WithEvents DocumentRegistrationButtonItem As GartaNiaRibbonButton
    Friend WithEvents ComposePDFButton As GartaNiaRibbonButton
    Friend WithEvents UploadEmailButton As GartaNiaRibbonButton
    Friend WithEvents CreateAgendaItemButton As GartaNiaRibbonButton
    Friend WithEvents CheckInButtonItem As GartaNiaRibbonButton
    Friend WithEvents SendDocumentToFileButtonItem As GartaNiaRibbonButton
    Friend WithEvents SendDocumentToContactButtonItem As GartaNiaRibbonButton
End Class
End Namespace
