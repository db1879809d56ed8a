Imports AddinExpress.MSO
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports AddinExpress.OL
Imports System.ComponentModel

Partial Public Class AddinModule
    Inherits AddinExpress.MSO.ADXAddinModule

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AddinModule))
        Me.GartaNiaAdxRibbonTab = New AddinExpress.MSO.ADXRibbonTab(Me.components)
        Me.GartaNiaAdxRibbonGroup = New AddinExpress.MSO.ADXRibbonGroup(Me.components)
        Me.SaveAdxRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.ImageList_16x16 = New System.Windows.Forms.ImageList(Me.components)
        Me.SaveAndSendAdxRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.AttachmentAdxRibbonMenu = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.PhraseLibraryOutlookRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.ImageList_32x32 = New System.Windows.Forms.ImageList(Me.components)
        Me.AttchGartaNiaItemAdxRibbonSplitButton1 = New AddinExpress.MSO.ADXRibbonSplitButton(Me.components)
        Me.DocumentAdxRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.DnoLinkAdxRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.UrlToDocumentAdxRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.GartaNiaReadAdxRibbonTab = New AddinExpress.MSO.ADXRibbonTab(Me.components)
        Me.GartaNiaReadAdxRibbonGroup = New AddinExpress.MSO.ADXRibbonGroup(Me.components)
        Me.SaveReadAdxRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.EmailInformationAdxRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.FinishEditingAdxRibbonMenu = New AddinExpress.MSO.ADXRibbonMenu(Me.components)
        Me.CheckInPublishedAdxRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.CheckInDraftAdxRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.CheckinDraftAndContinueEditingAdxRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.CheckInAdxRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.UndoEditAdxRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.PublishWordAsPDF = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.PublishAndSignAdxRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.PublishAndSignAdxRibbonMenu = New AddinExpress.MSO.ADXRibbonMenu(Me.components)
        Me.SignElectronicallyAdxRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.SignWithNemIDAdxRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.SignWithBankIDAdxRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.ShowPropertiesRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.PdfUaAdxRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.MSOErrorAdxRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.SwitchToEditModeAdxRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.PhraseLibraryAdxRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.SigningAdxRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.DistributionMergeAdxRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.SaveAsPDFAdxRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.SaveAndSendReadAdxRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.adxOutlookEvents = New AddinExpress.MSO.ADXOutlookAppEvents(Me.components)
        Me.SecurityManager = New AddinExpress.Outlook.SecurityManager()
        Me.GartaniaRibbonTab = New AddinExpress.MSO.ADXRibbonTab(Me.components)
        Me.GartaniaRibbonGroup = New AddinExpress.MSO.ADXRibbonGroup(Me.components)
        Me.SaveToGartaniaExplorerRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.EmailInformationRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.ErrorInLoadingAddinRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.adxWordEvents = New AddinExpress.MSO.ADXWordAppEvents(Me.components)
        Me.adxExcelEvents = New AddinExpress.MSO.ADXExcelAppEvents(Me.components)
        Me.adxPowerPointEvents = New AddinExpress.MSO.ADXPowerPointAppEvents(Me.components)
        Me.adxProjectEvents = New AddinExpress.MSO.ADXProjectAppEvents(Me.components)
        Me.adxVisioEvents = New AddinExpress.MSO.ADXVisioAppEvents(Me.components)
        Me.GartaNiaAdxWordTaskPanesManager = New AddinExpress.WD.ADXWordTaskPanesManager(Me.components)
        Me.GartaNiaAdxExcelTaskPanesManager = New AddinExpress.XL.ADXExcelTaskPanesManager(Me.components)
        Me.GartaNiaAppointmentAdxRibbonTab = New AddinExpress.MSO.ADXRibbonTab(Me.components)
        Me.AdxRibbonGroup1 = New AddinExpress.MSO.ADXRibbonGroup(Me.components)
        Me.AdxRibbonMenu1 = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.AttchGartaNiaItemAppointmentAdxRibbonSplitButton = New AddinExpress.MSO.ADXRibbonSplitButton(Me.components)
        Me.DocumentAppointmentAdxRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.DnoLinkAppointmentAdxRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.UrlToDocumentAppointmentAdxRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.ExtensionsImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.AttachAdxRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.AttachToAppointmentAdxRibbonButton = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.DocuoNoteAdxOlFormsManager = New AddinExpress.OL.ADXOlFormsManager(Me.components)
        '
        'GartaNiaAdxRibbonTab
        '
        Me.GartaNiaAdxRibbonTab.Caption = "GartaNia"
        Me.GartaNiaAdxRibbonTab.Controls.Add(Me.GartaNiaAdxRibbonGroup)
        Me.GartaNiaAdxRibbonTab.Id = "adxRibbonTab_2b4032cc1e324f26acd5ff1660762a5f"
        Me.GartaNiaAdxRibbonTab.KeyTip = "D"
        Me.GartaNiaAdxRibbonTab.Ribbons = CType(65674L, AddinExpress.MSO.ADXRibbons)
        '
        'GartaNiaAdxRibbonGroup
        '
        Me.GartaNiaAdxRibbonGroup.Caption = "GartaNia"
        Me.GartaNiaAdxRibbonGroup.Controls.Add(Me.SaveAdxRibbonButton)
        Me.GartaNiaAdxRibbonGroup.Controls.Add(Me.SaveAndSendAdxRibbonButton)
        Me.GartaNiaAdxRibbonGroup.Controls.Add(Me.AttachmentAdxRibbonMenu)
        Me.GartaNiaAdxRibbonGroup.Controls.Add(Me.PhraseLibraryOutlookRibbonButton)
        Me.GartaNiaAdxRibbonGroup.Id = "adxRibbonGroup_deb7eb3e6caa4f8a871b5e8458e7b81d"
        Me.GartaNiaAdxRibbonGroup.Image = 32
        Me.GartaNiaAdxRibbonGroup.ImageList = Me.ImageList_32x32
        Me.GartaNiaAdxRibbonGroup.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.GartaNiaAdxRibbonGroup.InsertAfterIdMso = "GroupSend"
        Me.GartaNiaAdxRibbonGroup.KeyTip = "DN"
        Me.GartaNiaAdxRibbonGroup.Ribbons = CType(65674L, AddinExpress.MSO.ADXRibbons)
        '
        'SaveAdxRibbonButton
        '
        Me.SaveAdxRibbonButton.Caption = "Save in GartaNia"
        Me.SaveAdxRibbonButton.Id = "adxRibbonButton_4c6bbb413bd5467fa77218c92d24fc7a"
        Me.SaveAdxRibbonButton.Image = 1
        Me.SaveAdxRibbonButton.ImageList = Me.ImageList_16x16
        Me.SaveAdxRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SaveAdxRibbonButton.Ribbons = CType(65674L, AddinExpress.MSO.ADXRibbons)
        '
        'ImageList_16x16
        '
        Me.ImageList_16x16.ImageStream = CType(resources.GetObject("ImageList_16x16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList_16x16.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList_16x16.Images.SetKeyName(0, "Delete_16x16.png")
        Me.ImageList_16x16.Images.SetKeyName(1, "save_16x16.png")
        Me.ImageList_16x16.Images.SetKeyName(2, "error.png")
        Me.ImageList_16x16.Images.SetKeyName(3, "Mail_Attach_Item_16x16.png")
        Me.ImageList_16x16.Images.SetKeyName(4, "ShortCut_16x16.png")
        Me.ImageList_16x16.Images.SetKeyName(5, "Document_16x16.png")
        Me.ImageList_16x16.Images.SetKeyName(6, "Link_16x16.png")
        Me.ImageList_16x16.Images.SetKeyName(7, "invoice_2_16x16.png")
        Me.ImageList_16x16.Images.SetKeyName(8, "OK_16x16.png")
        Me.ImageList_16x16.Images.SetKeyName(9, "Save_Office_AddIn_16x16.png")
        Me.ImageList_16x16.Images.SetKeyName(10, "check2.png")
        Me.ImageList_16x16.Images.SetKeyName(11, "Delete.png")
        Me.ImageList_16x16.Images.SetKeyName(12, "text_16x16.png")
        Me.ImageList_16x16.Images.SetKeyName(13, "Contact_Forward_16x16.png")
        Me.ImageList_16x16.Images.SetKeyName(14, "About_16x16.png")
        Me.ImageList_16x16.Images.SetKeyName(15, "About_16x16.png")
        Me.ImageList_16x16.Images.SetKeyName(16, "Document_Certificate_16x16.png")
        Me.ImageList_16x16.Images.SetKeyName(17, "DocumentCheckOut_16x16.png")
        Me.ImageList_16x16.Images.SetKeyName(18, "Save_As_Published_16x16.png")
        Me.ImageList_16x16.Images.SetKeyName(19, "Save_As_Draft_16x16.png")
        Me.ImageList_16x16.Images.SetKeyName(20, "Check_In_16x16.png")
        Me.ImageList_16x16.Images.SetKeyName(21, "Undo_16x16.png")
        Me.ImageList_16x16.Images.SetKeyName(22, "Publish_And_Request_Signing_16x16.png")
        Me.ImageList_16x16.Images.SetKeyName(23, "pdf_16x16.png")
        Me.ImageList_16x16.Images.SetKeyName(24, "Link_16x16.png")
        Me.ImageList_16x16.Images.SetKeyName(25, "GartaNia_16x16.png")
        Me.ImageList_16x16.Images.SetKeyName(26, "SignNemID_16X16.png")
        Me.ImageList_16x16.Images.SetKeyName(27, "SignBankID_16X16png.png")
        Me.ImageList_16x16.Images.SetKeyName(28, "SignElectronically_16X16png.png")
        Me.ImageList_16x16.Images.SetKeyName(29, "GartaNia_Info_16x16.png")
        Me.ImageList_16x16.Images.SetKeyName(30, "Save_As_Draft_and_Continue_16x16.png")
        Me.ImageList_16x16.Images.SetKeyName(31, "TelleRa_cirkel_black_blue_RGB 16x16.png")
        Me.ImageList_16x16.Images.SetKeyName(32, "Properties_16x16.png")
        '
        'SaveAndSendAdxRibbonButton
        '
        Me.SaveAndSendAdxRibbonButton.Caption = "Save in GartaNia and send"
        Me.SaveAndSendAdxRibbonButton.Id = "adxRibbonButton_ef5f1cd996f9478a90a8962e688dafb7"
        Me.SaveAndSendAdxRibbonButton.Image = 1
        Me.SaveAndSendAdxRibbonButton.ImageList = Me.ImageList_16x16
        Me.SaveAndSendAdxRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SaveAndSendAdxRibbonButton.Ribbons = CType(65674L, AddinExpress.MSO.ADXRibbons)
        '
        'AttachmentAdxRibbonMenu
        '
        Me.AttachmentAdxRibbonMenu.Caption = "Attach GartaNia item"
        Me.AttachmentAdxRibbonMenu.Id = "adxRibbonMenu_eecbe5ccddba4bc58b0ceec3b596a1bc"
        Me.AttachmentAdxRibbonMenu.Image = 3
        Me.AttachmentAdxRibbonMenu.ImageList = Me.ImageList_16x16
        Me.AttachmentAdxRibbonMenu.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AttachmentAdxRibbonMenu.Ribbons = CType(65674L, AddinExpress.MSO.ADXRibbons)
        '
        'PhraseLibraryOutlookRibbonButton
        '
        Me.PhraseLibraryOutlookRibbonButton.Caption = "Phrase Library"
        Me.PhraseLibraryOutlookRibbonButton.Id = "adxRibbonButton_733591a7047643cd92fa8396f13f3bcd"
        Me.PhraseLibraryOutlookRibbonButton.Image = 12
        Me.PhraseLibraryOutlookRibbonButton.ImageList = Me.ImageList_32x32
        Me.PhraseLibraryOutlookRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.PhraseLibraryOutlookRibbonButton.Ribbons = CType(65674L, AddinExpress.MSO.ADXRibbons)
        Me.PhraseLibraryOutlookRibbonButton.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        Me.PhraseLibraryOutlookRibbonButton.Visible = False
        '
        'ImageList_32x32
        '
        Me.ImageList_32x32.ImageStream = CType(resources.GetObject("ImageList_32x32.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList_32x32.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList_32x32.Images.SetKeyName(0, "Delete_32x32.png")
        Me.ImageList_32x32.Images.SetKeyName(1, "Save_32x32.png")
        Me.ImageList_32x32.Images.SetKeyName(2, "exit_32x32.png")
        Me.ImageList_32x32.Images.SetKeyName(3, "mail_attachment32x32.png")
        Me.ImageList_32x32.Images.SetKeyName(4, "ShortCut_32x32.png")
        Me.ImageList_32x32.Images.SetKeyName(5, "Document_32x32.png")
        Me.ImageList_32x32.Images.SetKeyName(6, "Link_32x32.png")
        Me.ImageList_32x32.Images.SetKeyName(7, "invoice_32x32.png")
        Me.ImageList_32x32.Images.SetKeyName(8, "OK_16x16.png")
        Me.ImageList_32x32.Images.SetKeyName(9, "Save_OfficeAddIn_32x32.png")
        Me.ImageList_32x32.Images.SetKeyName(10, "OK_32x32.png")
        Me.ImageList_32x32.Images.SetKeyName(11, "Delete_32x32.png")
        Me.ImageList_32x32.Images.SetKeyName(12, "text_32x32.png")
        Me.ImageList_32x32.Images.SetKeyName(13, "Contact-Forward_32x32.png")
        Me.ImageList_32x32.Images.SetKeyName(14, "Info_32x32.png")
        Me.ImageList_32x32.Images.SetKeyName(15, "About_32x32.png")
        Me.ImageList_32x32.Images.SetKeyName(16, "DocumentSigning_32x32.png")
        Me.ImageList_32x32.Images.SetKeyName(17, "Document-Edit_32x32.png")
        Me.ImageList_32x32.Images.SetKeyName(18, "Save_As_Published_32x32.png")
        Me.ImageList_32x32.Images.SetKeyName(19, "Save_As_Draft_32x32.png")
        Me.ImageList_32x32.Images.SetKeyName(20, "Check_in_16x16.png")
        Me.ImageList_32x32.Images.SetKeyName(21, "Undo_32x32.png")
        Me.ImageList_32x32.Images.SetKeyName(22, "Publish_And_Request_Signing_32x32.png")
        Me.ImageList_32x32.Images.SetKeyName(23, "DocumentPdf_32x32.png")
        Me.ImageList_32x32.Images.SetKeyName(24, "Link_32x32.png")
        Me.ImageList_32x32.Images.SetKeyName(25, "GartaNia_32x32.png")
        Me.ImageList_32x32.Images.SetKeyName(26, "Sign_With_NemID_32x32.png")
        Me.ImageList_32x32.Images.SetKeyName(27, "Sign_With_BankID_32x32.png")
        Me.ImageList_32x32.Images.SetKeyName(28, "Sign_Electronically_32x32.png")
        Me.ImageList_32x32.Images.SetKeyName(29, "GartaNia_Info_32x32.png")
        Me.ImageList_32x32.Images.SetKeyName(30, "Save_As_Draft_and_Edit_32x32.png")
        Me.ImageList_32x32.Images.SetKeyName(31, "DocumentPdf_32x32.png")
        Me.ImageList_32x32.Images.SetKeyName(32, "TelleRa_cirkel_black_blue_RGB 32x32.png")
        '
        'AttchGartaNiaItemAdxRibbonSplitButton1
        '
        Me.AttchGartaNiaItemAdxRibbonSplitButton1.Caption = "Attach GartaNia item"
        Me.AttchGartaNiaItemAdxRibbonSplitButton1.Id = "adxRibbonSplitButton_e02458b1f5964a919b6b952963965e7c"
        Me.AttchGartaNiaItemAdxRibbonSplitButton1.Image = 3
        Me.AttchGartaNiaItemAdxRibbonSplitButton1.ImageList = Me.ImageList_16x16
        Me.AttchGartaNiaItemAdxRibbonSplitButton1.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AttchGartaNiaItemAdxRibbonSplitButton1.Ribbons = CType(98959L, AddinExpress.MSO.ADXRibbons)
        '
        'DocumentAdxRibbonButton
        '
        Me.DocumentAdxRibbonButton.Caption = "Document"
        Me.DocumentAdxRibbonButton.Id = "adxRibbonButton_22fe5a28ecc649d0b793c3947e850c5d"
        Me.DocumentAdxRibbonButton.Image = 5
        Me.DocumentAdxRibbonButton.ImageList = Me.ImageList_16x16
        Me.DocumentAdxRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.DocumentAdxRibbonButton.Ribbons = CType(98959L, AddinExpress.MSO.ADXRibbons)
        '
        'DnoLinkAdxRibbonButton
        '
        Me.DnoLinkAdxRibbonButton.Caption = "DNO link"
        Me.DnoLinkAdxRibbonButton.Id = "adxRibbonButton_5057be660024475abc1be7c178ff5596"
        Me.DnoLinkAdxRibbonButton.Image = 6
        Me.DnoLinkAdxRibbonButton.ImageList = Me.ImageList_16x16
        Me.DnoLinkAdxRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.DnoLinkAdxRibbonButton.Ribbons = CType(98959L, AddinExpress.MSO.ADXRibbons)
        '
        'UrlToDocumentAdxRibbonButton
        '
        Me.UrlToDocumentAdxRibbonButton.Caption = "URL to document"
        Me.UrlToDocumentAdxRibbonButton.Id = "adxRibbonButton_73fe1b46304f43c9ad96668fd680abe2"
        Me.UrlToDocumentAdxRibbonButton.Image = 4
        Me.UrlToDocumentAdxRibbonButton.ImageList = Me.ImageList_16x16
        Me.UrlToDocumentAdxRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.UrlToDocumentAdxRibbonButton.Ribbons = CType(98959L, AddinExpress.MSO.ADXRibbons)
        '
        'GartaNiaReadAdxRibbonTab
        '
        Me.GartaNiaReadAdxRibbonTab.Caption = "GartaNia"
        Me.GartaNiaReadAdxRibbonTab.Controls.Add(Me.GartaNiaReadAdxRibbonGroup)
        Me.GartaNiaReadAdxRibbonTab.Id = "adxRibbonTab_eff70d99b7e04c6ca378900831e567dc"
        Me.GartaNiaReadAdxRibbonTab.IdMso = "TabReadMessage"
        Me.GartaNiaReadAdxRibbonTab.Ribbons = CType(25775669917L, AddinExpress.MSO.ADXRibbons)
        '
        'GartaNiaReadAdxRibbonGroup
        '
        Me.GartaNiaReadAdxRibbonGroup.Caption = "GartaNia"
        Me.GartaNiaReadAdxRibbonGroup.Controls.Add(Me.SaveReadAdxRibbonButton)
        Me.GartaNiaReadAdxRibbonGroup.Controls.Add(Me.EmailInformationAdxRibbonButton)
        Me.GartaNiaReadAdxRibbonGroup.Controls.Add(Me.FinishEditingAdxRibbonMenu)
        Me.GartaNiaReadAdxRibbonGroup.Controls.Add(Me.MSOErrorAdxRibbonButton)
        Me.GartaNiaReadAdxRibbonGroup.Controls.Add(Me.SwitchToEditModeAdxRibbonButton)
        Me.GartaNiaReadAdxRibbonGroup.Controls.Add(Me.PhraseLibraryAdxRibbonButton)
        Me.GartaNiaReadAdxRibbonGroup.Controls.Add(Me.SigningAdxRibbonButton)
        Me.GartaNiaReadAdxRibbonGroup.Controls.Add(Me.DistributionMergeAdxRibbonButton)
        Me.GartaNiaReadAdxRibbonGroup.Controls.Add(Me.SaveAsPDFAdxRibbonButton)
        Me.GartaNiaReadAdxRibbonGroup.Id = "adxRibbonGroup_bedbf8309dc347ed9f9b734a04511ae3"
        Me.GartaNiaReadAdxRibbonGroup.Image = 32
        Me.GartaNiaReadAdxRibbonGroup.ImageList = Me.ImageList_32x32
        Me.GartaNiaReadAdxRibbonGroup.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.GartaNiaReadAdxRibbonGroup.InsertAfterIdMso = "GroupRespond"
        Me.GartaNiaReadAdxRibbonGroup.Ribbons = CType(25775669917L, AddinExpress.MSO.ADXRibbons)
        Me.GartaNiaReadAdxRibbonGroup.Visible = False
        '
        'SaveReadAdxRibbonButton
        '
        Me.SaveReadAdxRibbonButton.Caption = "Save in Gartania"
        Me.SaveReadAdxRibbonButton.Id = "adxRibbonButton_8c4f95ecad9f457598f402bfff8296c0"
        Me.SaveReadAdxRibbonButton.Image = 1
        Me.SaveReadAdxRibbonButton.ImageList = Me.ImageList_32x32
        Me.SaveReadAdxRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SaveReadAdxRibbonButton.Ribbons = CType(25775669917L, AddinExpress.MSO.ADXRibbons)
        Me.SaveReadAdxRibbonButton.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'EmailInformationAdxRibbonButton
        '
        Me.EmailInformationAdxRibbonButton.Caption = "Email information"
        Me.EmailInformationAdxRibbonButton.Id = "adxRibbonButton_a8386fd9887747ca929b0c8dbe84d8e7"
        Me.EmailInformationAdxRibbonButton.Image = 29
        Me.EmailInformationAdxRibbonButton.ImageList = Me.ImageList_32x32
        Me.EmailInformationAdxRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.EmailInformationAdxRibbonButton.Ribbons = CType(98973L, AddinExpress.MSO.ADXRibbons)
        Me.EmailInformationAdxRibbonButton.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'FinishEditingAdxRibbonMenu
        '
        Me.FinishEditingAdxRibbonMenu.Caption = "Finish editing"
        Me.FinishEditingAdxRibbonMenu.Controls.Add(Me.CheckInPublishedAdxRibbonButton)
        Me.FinishEditingAdxRibbonMenu.Controls.Add(Me.CheckInDraftAdxRibbonButton)
        Me.FinishEditingAdxRibbonMenu.Controls.Add(Me.CheckinDraftAndContinueEditingAdxRibbonButton)
        Me.FinishEditingAdxRibbonMenu.Controls.Add(Me.CheckInAdxRibbonButton)
        Me.FinishEditingAdxRibbonMenu.Controls.Add(Me.UndoEditAdxRibbonButton)
        Me.FinishEditingAdxRibbonMenu.Controls.Add(Me.PublishWordAsPDF)
        Me.FinishEditingAdxRibbonMenu.Controls.Add(Me.PublishAndSignAdxRibbonButton)
        Me.FinishEditingAdxRibbonMenu.Controls.Add(Me.PublishAndSignAdxRibbonMenu)
        Me.FinishEditingAdxRibbonMenu.Controls.Add(Me.ShowPropertiesRibbonButton)
        Me.FinishEditingAdxRibbonMenu.Controls.Add(Me.PdfUaAdxRibbonButton)
        Me.FinishEditingAdxRibbonMenu.Dynamic = True
        Me.FinishEditingAdxRibbonMenu.Id = "adxRibbonMenu_0eec404ea2d1461087e2ccf765e391da"
        Me.FinishEditingAdxRibbonMenu.Image = 10
        Me.FinishEditingAdxRibbonMenu.ImageList = Me.ImageList_32x32
        Me.FinishEditingAdxRibbonMenu.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.FinishEditingAdxRibbonMenu.Ribbons = CType(25775669917L, AddinExpress.MSO.ADXRibbons)
        Me.FinishEditingAdxRibbonMenu.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        Me.FinishEditingAdxRibbonMenu.Visible = False
        '
        'CheckInPublishedAdxRibbonButton
        '
        Me.CheckInPublishedAdxRibbonButton.Caption = "Check in published"
        Me.CheckInPublishedAdxRibbonButton.Id = "adxRibbonButton_3efc4899a0fa4d81a83b2b3a0db2953d"
        Me.CheckInPublishedAdxRibbonButton.Image = 18
        Me.CheckInPublishedAdxRibbonButton.ImageList = Me.ImageList_16x16
        Me.CheckInPublishedAdxRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.CheckInPublishedAdxRibbonButton.Ribbons = CType(25775669917L, AddinExpress.MSO.ADXRibbons)
        '
        'CheckInDraftAdxRibbonButton
        '
        Me.CheckInDraftAdxRibbonButton.Caption = "Check in draft"
        Me.CheckInDraftAdxRibbonButton.Id = "adxRibbonButton_73e75f84f9614b0fbc71e758a8e68484"
        Me.CheckInDraftAdxRibbonButton.Image = 19
        Me.CheckInDraftAdxRibbonButton.ImageList = Me.ImageList_16x16
        Me.CheckInDraftAdxRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.CheckInDraftAdxRibbonButton.Ribbons = CType(25775669917L, AddinExpress.MSO.ADXRibbons)
        '
        'CheckinDraftAndContinueEditingAdxRibbonButton
        '
        Me.CheckinDraftAndContinueEditingAdxRibbonButton.Caption = "Check in draft and continue"
        Me.CheckinDraftAndContinueEditingAdxRibbonButton.Id = "adxRibbonButton_67955946c64645b09a1132c04ce3c53f"
        Me.CheckinDraftAndContinueEditingAdxRibbonButton.Image = 30
        Me.CheckinDraftAndContinueEditingAdxRibbonButton.ImageList = Me.ImageList_16x16
        Me.CheckinDraftAndContinueEditingAdxRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.CheckinDraftAndContinueEditingAdxRibbonButton.Ribbons = CType(25775669917L, AddinExpress.MSO.ADXRibbons)
        '
        'CheckInAdxRibbonButton
        '
        Me.CheckInAdxRibbonButton.Caption = "Check in"
        Me.CheckInAdxRibbonButton.Id = "adxRibbonButton_becfc09cc8fc43128e810ed6b7b84462"
        Me.CheckInAdxRibbonButton.Image = 20
        Me.CheckInAdxRibbonButton.ImageList = Me.ImageList_16x16
        Me.CheckInAdxRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.CheckInAdxRibbonButton.Ribbons = CType(25775669917L, AddinExpress.MSO.ADXRibbons)
        Me.CheckInAdxRibbonButton.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'UndoEditAdxRibbonButton
        '
        Me.UndoEditAdxRibbonButton.Caption = "Undo Edit"
        Me.UndoEditAdxRibbonButton.Id = "adxRibbonButton_c72b7da3b8534cd8a564dfaff2fa6e9f"
        Me.UndoEditAdxRibbonButton.Image = 21
        Me.UndoEditAdxRibbonButton.ImageList = Me.ImageList_16x16
        Me.UndoEditAdxRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.UndoEditAdxRibbonButton.Ribbons = CType(25775669917L, AddinExpress.MSO.ADXRibbons)
        '
        'PublishWordAsPDF
        '
        Me.PublishWordAsPDF.Caption = "Publish as PDF"
        Me.PublishWordAsPDF.Id = "adxRibbonButton_becfc09cc8fc43128e810ed6b7b84464"
        Me.PublishWordAsPDF.Image = 23
        Me.PublishWordAsPDF.ImageList = Me.ImageList_16x16
        Me.PublishWordAsPDF.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.PublishWordAsPDF.Ribbons = CType(25775669917L, AddinExpress.MSO.ADXRibbons)
        Me.PublishWordAsPDF.Visible = False
        '
        'PublishAndSignAdxRibbonButton
        '
        Me.PublishAndSignAdxRibbonButton.Caption = "Publish and request signing"
        Me.PublishAndSignAdxRibbonButton.Id = "adxRibbonButton_becfc09cc8fc43128e810ed6b7b84463"
        Me.PublishAndSignAdxRibbonButton.Image = 22
        Me.PublishAndSignAdxRibbonButton.ImageList = Me.ImageList_16x16
        Me.PublishAndSignAdxRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.PublishAndSignAdxRibbonButton.Ribbons = CType(25775669917L, AddinExpress.MSO.ADXRibbons)
        Me.PublishAndSignAdxRibbonButton.Visible = False
        '
        'PublishAndSignAdxRibbonMenu
        '
        Me.PublishAndSignAdxRibbonMenu.Caption = "Publish and request signing"
        Me.PublishAndSignAdxRibbonMenu.Controls.Add(Me.SignElectronicallyAdxRibbonButton)
        Me.PublishAndSignAdxRibbonMenu.Controls.Add(Me.SignWithNemIDAdxRibbonButton)
        Me.PublishAndSignAdxRibbonMenu.Controls.Add(Me.SignWithBankIDAdxRibbonButton)
        Me.PublishAndSignAdxRibbonMenu.Id = "adxRibbonMenu_fbb7a5f35d4f4898a27c39796409c226"
        Me.PublishAndSignAdxRibbonMenu.Image = 22
        Me.PublishAndSignAdxRibbonMenu.ImageList = Me.ImageList_16x16
        Me.PublishAndSignAdxRibbonMenu.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.PublishAndSignAdxRibbonMenu.Ribbons = CType(25775669917L, AddinExpress.MSO.ADXRibbons)
        Me.PublishAndSignAdxRibbonMenu.Visible = False
        '
        'SignElectronicallyAdxRibbonButton
        '
        Me.SignElectronicallyAdxRibbonButton.Caption = "!Sign electronically"
        Me.SignElectronicallyAdxRibbonButton.Id = "adxRibbonButton_5941a36b3cb94097b376dc3220ac7b1e"
        Me.SignElectronicallyAdxRibbonButton.Image = 28
        Me.SignElectronicallyAdxRibbonButton.ImageList = Me.ImageList_16x16
        Me.SignElectronicallyAdxRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SignElectronicallyAdxRibbonButton.Ribbons = CType(25775669917L, AddinExpress.MSO.ADXRibbons)
        Me.SignElectronicallyAdxRibbonButton.Visible = False
        '
        'SignWithNemIDAdxRibbonButton
        '
        Me.SignWithNemIDAdxRibbonButton.Caption = "!Sign with NemID"
        Me.SignWithNemIDAdxRibbonButton.Id = "adxRibbonButton_197fb53b654548738bc322b9b946634a"
        Me.SignWithNemIDAdxRibbonButton.Image = 26
        Me.SignWithNemIDAdxRibbonButton.ImageList = Me.ImageList_16x16
        Me.SignWithNemIDAdxRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SignWithNemIDAdxRibbonButton.Ribbons = CType(25775669917L, AddinExpress.MSO.ADXRibbons)
        Me.SignWithNemIDAdxRibbonButton.Visible = False
        '
        'SignWithBankIDAdxRibbonButton
        '
        Me.SignWithBankIDAdxRibbonButton.Caption = "!Sign with BankID"
        Me.SignWithBankIDAdxRibbonButton.Id = "adxRibbonButton_f98ab05714fe4ba08fe87cfc5371ab72"
        Me.SignWithBankIDAdxRibbonButton.Image = 27
        Me.SignWithBankIDAdxRibbonButton.ImageList = Me.ImageList_16x16
        Me.SignWithBankIDAdxRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SignWithBankIDAdxRibbonButton.Ribbons = CType(25775669917L, AddinExpress.MSO.ADXRibbons)
        Me.SignWithBankIDAdxRibbonButton.Visible = False
        '
        'ShowPropertiesRibbonButton
        '
        Me.ShowPropertiesRibbonButton.Caption = "Properties"
        Me.ShowPropertiesRibbonButton.Id = "adxRibbonButton_becfc09cc8fc43128e810ed6b7b84569"
        Me.ShowPropertiesRibbonButton.Image = 32
        Me.ShowPropertiesRibbonButton.ImageList = Me.ImageList_16x16
        Me.ShowPropertiesRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ShowPropertiesRibbonButton.Ribbons = CType(25775669917L, AddinExpress.MSO.ADXRibbons)
        '
        'PdfUaAdxRibbonButton
        '
        Me.PdfUaAdxRibbonButton.Caption = "!Test Accessibility PDF/UA"
        Me.PdfUaAdxRibbonButton.Id = "adxRibbonButton_807F4C8791A149CCAAE26D223285746C"
        Me.PdfUaAdxRibbonButton.Image = 31
        Me.PdfUaAdxRibbonButton.ImageList = Me.ImageList_32x32
        Me.PdfUaAdxRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.PdfUaAdxRibbonButton.Ribbons = CType(1048576L, AddinExpress.MSO.ADXRibbons)
        Me.PdfUaAdxRibbonButton.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        Me.PdfUaAdxRibbonButton.Visible = False
        '
        'MSOErrorAdxRibbonButton
        '
        Me.MSOErrorAdxRibbonButton.Caption = "No connection"
        Me.MSOErrorAdxRibbonButton.Id = "adxRibbonButton_2352b61ca0264981958709436c7f3aaf"
        Me.MSOErrorAdxRibbonButton.Image = 22
        Me.MSOErrorAdxRibbonButton.ImageList = Me.ImageList_32x32
        Me.MSOErrorAdxRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MSOErrorAdxRibbonButton.Ribbons = CType(25775669917L, AddinExpress.MSO.ADXRibbons)
        Me.MSOErrorAdxRibbonButton.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        Me.MSOErrorAdxRibbonButton.Visible = False
        '
        'SwitchToEditModeAdxRibbonButton
        '
        Me.SwitchToEditModeAdxRibbonButton.Caption = "Switch to Edit mode"
        Me.SwitchToEditModeAdxRibbonButton.Id = "adxRibbonButton_be6cee226c8348c8a86c0ebb5addf37f"
        Me.SwitchToEditModeAdxRibbonButton.Image = 17
        Me.SwitchToEditModeAdxRibbonButton.ImageList = Me.ImageList_32x32
        Me.SwitchToEditModeAdxRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SwitchToEditModeAdxRibbonButton.Ribbons = CType(25775669917L, AddinExpress.MSO.ADXRibbons)
        Me.SwitchToEditModeAdxRibbonButton.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        Me.SwitchToEditModeAdxRibbonButton.Visible = False
        '
        'PhraseLibraryAdxRibbonButton
        '
        Me.PhraseLibraryAdxRibbonButton.Caption = "Connecting..."
        Me.PhraseLibraryAdxRibbonButton.Id = "adxRibbonButton_50e6c9bbaacc4a4ea47a3e4aa74c22d4"
        Me.PhraseLibraryAdxRibbonButton.Image = 12
        Me.PhraseLibraryAdxRibbonButton.ImageList = Me.ImageList_32x32
        Me.PhraseLibraryAdxRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.PhraseLibraryAdxRibbonButton.Ribbons = CType(25775669917L, AddinExpress.MSO.ADXRibbons)
        Me.PhraseLibraryAdxRibbonButton.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        Me.PhraseLibraryAdxRibbonButton.Visible = False
        '
        'SigningAdxRibbonButton
        '
        Me.SigningAdxRibbonButton.Caption = "Connecting..."
        Me.SigningAdxRibbonButton.Id = "adxRibbonButton_1aa08408f5784847bae5e234686a6b1a"
        Me.SigningAdxRibbonButton.Image = 16
        Me.SigningAdxRibbonButton.ImageList = Me.ImageList_32x32
        Me.SigningAdxRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SigningAdxRibbonButton.Ribbons = CType(1671837L, AddinExpress.MSO.ADXRibbons)
        Me.SigningAdxRibbonButton.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        Me.SigningAdxRibbonButton.Visible = False
        '
        'DistributionMergeAdxRibbonButton
        '
        Me.DistributionMergeAdxRibbonButton.Caption = "Connecting..."
        Me.DistributionMergeAdxRibbonButton.Id = "adxRibbonButton_62ebd4f9a54f4af49ab11f7d4324814b"
        Me.DistributionMergeAdxRibbonButton.Image = 13
        Me.DistributionMergeAdxRibbonButton.ImageList = Me.ImageList_32x32
        Me.DistributionMergeAdxRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.DistributionMergeAdxRibbonButton.Ribbons = CType(25775669917L, AddinExpress.MSO.ADXRibbons)
        Me.DistributionMergeAdxRibbonButton.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        Me.DistributionMergeAdxRibbonButton.Visible = False
        '
        'SaveAsPDFAdxRibbonButton
        '
        Me.SaveAsPDFAdxRibbonButton.Caption = "Save as PDF in GartaNia"
        Me.SaveAsPDFAdxRibbonButton.Id = "adxRibbonButton_960a2a1fc9ff49af97eb032a5b4e6fa0"
        Me.SaveAsPDFAdxRibbonButton.Image = 31
        Me.SaveAsPDFAdxRibbonButton.ImageList = Me.ImageList_32x32
        Me.SaveAsPDFAdxRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SaveAsPDFAdxRibbonButton.Ribbons = CType(25775669917L, AddinExpress.MSO.ADXRibbons)
        Me.SaveAsPDFAdxRibbonButton.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        Me.SaveAsPDFAdxRibbonButton.Visible = False
        '
        'SaveAndSendReadAdxRibbonButton
        '
        Me.SaveAndSendReadAdxRibbonButton.Caption = "Save in GartaNia and send"
        Me.SaveAndSendReadAdxRibbonButton.Id = "adxRibbonButton_a3625479a6a7401e804f15c498b13911"
        Me.SaveAndSendReadAdxRibbonButton.Image = 1
        Me.SaveAndSendReadAdxRibbonButton.ImageList = Me.ImageList_16x16
        Me.SaveAndSendReadAdxRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SaveAndSendReadAdxRibbonButton.Ribbons = CType(66202L, AddinExpress.MSO.ADXRibbons)
        '
        'adxOutlookEvents
        '
        Me.adxOutlookEvents.HandleEvents = New AddinExpress.MSO.ADXOutlookAppEvents.HandledOutlookEvents(False, False, False)
        '
        'GartaniaRibbonTab
        '
        Me.GartaniaRibbonTab.Caption = "Gartania"
        Me.GartaniaRibbonTab.Controls.Add(Me.GartaniaRibbonGroup)
        Me.GartaniaRibbonTab.Id = "AFE628DC-4383-4803-B14E-4B3E9C2969AE"
        Me.GartaniaRibbonTab.IdMso = "TabMail"
        Me.GartaniaRibbonTab.Ribbons = CType(16777216L, AddinExpress.MSO.ADXRibbons)
        '
        'GartaniaRibbonGroup
        '
        Me.GartaniaRibbonGroup.Caption = "Gartania"
        Me.GartaniaRibbonGroup.Controls.Add(Me.SaveToGartaniaExplorerRibbonButton)
        Me.GartaniaRibbonGroup.Controls.Add(Me.EmailInformationRibbonButton)
        Me.GartaniaRibbonGroup.Controls.Add(Me.ErrorInLoadingAddinRibbonButton)
        Me.GartaniaRibbonGroup.Id = "adxRibbonGroup_80a319212f2d4160a96827f153269227"
        Me.GartaniaRibbonGroup.Image = 25
        Me.GartaniaRibbonGroup.ImageList = Me.ImageList_16x16
        Me.GartaniaRibbonGroup.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.GartaniaRibbonGroup.InsertAfterIdMso = "GroupMailRespond"
        Me.GartaniaRibbonGroup.Ribbons = CType(16777216L, AddinExpress.MSO.ADXRibbons)
        '
        'SaveToGartaniaExplorerRibbonButton
        '
        Me.SaveToGartaniaExplorerRibbonButton.Caption = "Save in GartaNia"
        Me.SaveToGartaniaExplorerRibbonButton.Id = "adxRibbonButton_5da48fed66b241599c01ab04a32fb1b8"
        Me.SaveToGartaniaExplorerRibbonButton.Image = 1
        Me.SaveToGartaniaExplorerRibbonButton.ImageList = Me.ImageList_16x16
        Me.SaveToGartaniaExplorerRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SaveToGartaniaExplorerRibbonButton.Ribbons = CType(16777216L, AddinExpress.MSO.ADXRibbons)
        '
        'EmailInformationRibbonButton
        '
        Me.EmailInformationRibbonButton.Caption = "Email information"
        Me.EmailInformationRibbonButton.Id = "adxRibbonButton_03268fb5a6064f5ba8bc4fc751e8616b"
        Me.EmailInformationRibbonButton.Image = 29
        Me.EmailInformationRibbonButton.ImageList = Me.ImageList_16x16
        Me.EmailInformationRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.EmailInformationRibbonButton.Ribbons = CType(16777216L, AddinExpress.MSO.ADXRibbons)
        '
        'ErrorInLoadingAddinRibbonButton
        '
        Me.ErrorInLoadingAddinRibbonButton.Caption = "No connection"
        Me.ErrorInLoadingAddinRibbonButton.Id = "adxRibbonButton_b99856473f2044dfba5092fba0ea9545"
        Me.ErrorInLoadingAddinRibbonButton.Image = 0
        Me.ErrorInLoadingAddinRibbonButton.ImageList = Me.ImageList_16x16
        Me.ErrorInLoadingAddinRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ErrorInLoadingAddinRibbonButton.Ribbons = CType(16777216L, AddinExpress.MSO.ADXRibbons)
        Me.ErrorInLoadingAddinRibbonButton.Visible = False
        '
        'GartaNiaAdxWordTaskPanesManager
        '
        Me.GartaNiaAdxWordTaskPanesManager.SetOwner(Me)
        '
        'GartaNiaAdxExcelTaskPanesManager
        '
        Me.GartaNiaAdxExcelTaskPanesManager.SetOwner(Me)
        '
        'GartaNiaAppointmentAdxRibbonTab
        '
        Me.GartaNiaAppointmentAdxRibbonTab.Caption = "GartaNia"
        Me.GartaNiaAppointmentAdxRibbonTab.Controls.Add(Me.AdxRibbonGroup1)
        Me.GartaNiaAppointmentAdxRibbonTab.Id = "adxRibbonTab_2b4032cc1e324f26acd5ff1660762a5f"
        Me.GartaNiaAppointmentAdxRibbonTab.KeyTip = "D"
        Me.GartaNiaAppointmentAdxRibbonTab.Ribbons = CType(16L, AddinExpress.MSO.ADXRibbons)
        '
        'AdxRibbonGroup1
        '
        Me.AdxRibbonGroup1.Caption = "GartaNia"
        Me.AdxRibbonGroup1.Controls.Add(Me.AdxRibbonMenu1)
        Me.AdxRibbonGroup1.Id = "adxRibbonGroup_deb7eb3e6caa4f8a871b5e8458e7b81d"
        Me.AdxRibbonGroup1.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonGroup1.InsertAfterIdMso = "GroupActions"
        Me.AdxRibbonGroup1.KeyTip = "DN"
        Me.AdxRibbonGroup1.Ribbons = CType(16L, AddinExpress.MSO.ADXRibbons)
        '
        'AdxRibbonMenu1
        '
        Me.AdxRibbonMenu1.Caption = "Attach GartaNia item"
        Me.AdxRibbonMenu1.Id = "adxRibbonMenu_eecbe5ccddba4bc58b0ceec3b596a2bc"
        Me.AdxRibbonMenu1.Image = 3
        Me.AdxRibbonMenu1.ImageList = Me.ImageList_32x32
        Me.AdxRibbonMenu1.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonMenu1.Ribbons = CType(16L, AddinExpress.MSO.ADXRibbons)
        Me.AdxRibbonMenu1.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'AttchGartaNiaItemAppointmentAdxRibbonSplitButton
        '
        Me.AttchGartaNiaItemAppointmentAdxRibbonSplitButton.Caption = "Attach GartaNia item"
        Me.AttchGartaNiaItemAppointmentAdxRibbonSplitButton.Id = "adxRibbonSplitButton_e02458b1f5964a919b6b952963965e7d"
        Me.AttchGartaNiaItemAppointmentAdxRibbonSplitButton.Image = 3
        Me.AttchGartaNiaItemAppointmentAdxRibbonSplitButton.ImageList = Me.ImageList_16x16
        Me.AttchGartaNiaItemAppointmentAdxRibbonSplitButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AttchGartaNiaItemAppointmentAdxRibbonSplitButton.Ribbons = CType(16L, AddinExpress.MSO.ADXRibbons)
        Me.AttchGartaNiaItemAppointmentAdxRibbonSplitButton.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'DocumentAppointmentAdxRibbonButton
        '
        Me.DocumentAppointmentAdxRibbonButton.Caption = "Document"
        Me.DocumentAppointmentAdxRibbonButton.Id = "adxRibbonButton_22fe5a28ecc649d0b793c3947e850c5d"
        Me.DocumentAppointmentAdxRibbonButton.Image = 5
        Me.DocumentAppointmentAdxRibbonButton.ImageList = Me.ImageList_16x16
        Me.DocumentAppointmentAdxRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.DocumentAppointmentAdxRibbonButton.Ribbons = CType(16L, AddinExpress.MSO.ADXRibbons)
        '
        'DnoLinkAppointmentAdxRibbonButton
        '
        Me.DnoLinkAppointmentAdxRibbonButton.Caption = "DNO link"
        Me.DnoLinkAppointmentAdxRibbonButton.Id = "adxRibbonButton_5057be660024475abc1be7c178ff5596"
        Me.DnoLinkAppointmentAdxRibbonButton.Image = 6
        Me.DnoLinkAppointmentAdxRibbonButton.ImageList = Me.ImageList_16x16
        Me.DnoLinkAppointmentAdxRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.DnoLinkAppointmentAdxRibbonButton.Ribbons = CType(16L, AddinExpress.MSO.ADXRibbons)
        '
        'UrlToDocumentAppointmentAdxRibbonButton
        '
        Me.UrlToDocumentAppointmentAdxRibbonButton.Caption = "URL to document"
        Me.UrlToDocumentAppointmentAdxRibbonButton.Id = "adxRibbonButton_73fe1b46304f43c9ad96668fd680abe2"
        Me.UrlToDocumentAppointmentAdxRibbonButton.Image = 4
        Me.UrlToDocumentAppointmentAdxRibbonButton.ImageList = Me.ImageList_16x16
        Me.UrlToDocumentAppointmentAdxRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.UrlToDocumentAppointmentAdxRibbonButton.Ribbons = CType(16L, AddinExpress.MSO.ADXRibbons)
        '
        'ExtensionsImageList
        '
        Me.ExtensionsImageList.ImageStream = CType(resources.GetObject("ExtensionsImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ExtensionsImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ExtensionsImageList.Images.SetKeyName(0, "docx_16x16.png")
        Me.ExtensionsImageList.Images.SetKeyName(1, "docm_16x16.png")
        Me.ExtensionsImageList.Images.SetKeyName(2, "word12_16x16.png")
        Me.ExtensionsImageList.Images.SetKeyName(3, "xlsx_16x16.png")
        Me.ExtensionsImageList.Images.SetKeyName(4, "xlsm_16x16.png")
        Me.ExtensionsImageList.Images.SetKeyName(5, "Mail_16x16.png")
        Me.ExtensionsImageList.Images.SetKeyName(6, "pptx_16x16.png")
        Me.ExtensionsImageList.Images.SetKeyName(7, "pptm_16x16.png")
        Me.ExtensionsImageList.Images.SetKeyName(8, "visio12_16x16.png")
        Me.ExtensionsImageList.Images.SetKeyName(9, "DocumentVisio_16x16.png")
        Me.ExtensionsImageList.Images.SetKeyName(10, "xps_16x16.png")
        Me.ExtensionsImageList.Images.SetKeyName(11, "browser_16x16.png")
        Me.ExtensionsImageList.Images.SetKeyName(12, "AutoCad_16x16.png")
        Me.ExtensionsImageList.Images.SetKeyName(13, "DocumentMSProject_mpp_16x16.png")
        Me.ExtensionsImageList.Images.SetKeyName(14, "DocumentPdf_16x16.png")
        Me.ExtensionsImageList.Images.SetKeyName(15, "MindManager_map_16x16.png")
        Me.ExtensionsImageList.Images.SetKeyName(16, "OneNote_16x16.png")
        Me.ExtensionsImageList.Images.SetKeyName(17, "Photoshop_16x16.png")
        Me.ExtensionsImageList.Images.SetKeyName(18, "UnknownExtension_16x16.PNG")
        '
        'AttachAdxRibbonButton
        '
        Me.AttachAdxRibbonButton.Caption = "Attach GartaNia item"
        Me.AttachAdxRibbonButton.Id = "adxRibbonButton_d5de50c1598e4871b7394c078bab3ec5"
        Me.AttachAdxRibbonButton.Image = 3
        Me.AttachAdxRibbonButton.ImageList = Me.ImageList_16x16
        Me.AttachAdxRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AttachAdxRibbonButton.Ribbons = CType(98959L, AddinExpress.MSO.ADXRibbons)
        '
        'AttachToAppointmentAdxRibbonButton
        '
        Me.AttachToAppointmentAdxRibbonButton.Caption = "Attach GartaNia item"
        Me.AttachToAppointmentAdxRibbonButton.Id = "adxRibbonButton_83b0889c853343c2bccf5f7e6ff22e14"
        Me.AttachToAppointmentAdxRibbonButton.Image = 3
        Me.AttachToAppointmentAdxRibbonButton.ImageList = Me.ImageList_32x32
        Me.AttachToAppointmentAdxRibbonButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AttachToAppointmentAdxRibbonButton.Ribbons = CType(16L, AddinExpress.MSO.ADXRibbons)
        Me.AttachToAppointmentAdxRibbonButton.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'DocuoNoteAdxOlFormsManager
        '
        Me.DocuoNoteAdxOlFormsManager.SetOwner(Me)
        '
        'AddinModule
        '
        Me.AddinName = "GartaNia Add In"
        Me.Description = "GartaNia Com AddIn "
        Me.PageTitle = "GartaNia"
        Me.RegisterForAllUsers = True
        Me.SupportedApps = CType((((((AddinExpress.MSO.ADXOfficeHostApp.ohaExcel Or AddinExpress.MSO.ADXOfficeHostApp.ohaWord) _
            Or AddinExpress.MSO.ADXOfficeHostApp.ohaOutlook) _
            Or AddinExpress.MSO.ADXOfficeHostApp.ohaPowerPoint) _
            Or AddinExpress.MSO.ADXOfficeHostApp.ohaProject) _
            Or AddinExpress.MSO.ADXOfficeHostApp.ohaVisio), AddinExpress.MSO.ADXOfficeHostApp)

    End Sub

End Class
