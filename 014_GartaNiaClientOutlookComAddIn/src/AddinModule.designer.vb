Partial Public Class AddinModule
	Inherits AddinExpress.MSO.ADXAddinModule
	
	#Region "Add-in Express automatic code"
	
	#Region "Add-in Express objects"
	
	Friend WithEvents CheckInDraftAdxRibbonButton As AddinExpress.MSO.ADXRibbonButton
	Friend WithEvents CheckInAdxRibbonButton As AddinExpress.MSO.ADXRibbonButton
	Friend WithEvents PublishAndSignAdxRibbonButton As AddinExpress.MSO.ADXRibbonButton
	Friend WithEvents ShowPropertiesRibbonButton As AddinExpress.MSO.ADXRibbonButton
	Friend WithEvents PublishWordAsPDF As AddinExpress.MSO.ADXRibbonButton
	Friend WithEvents UndoEditAdxRibbonButton As AddinExpress.MSO.ADXRibbonButton
	Friend WithEvents ExtensionsImageList As System.Windows.Forms.ImageList
	Friend WithEvents AttachAdxRibbonButton As AddinExpress.MSO.ADXRibbonButton
	Friend WithEvents AttachToAppointmentAdxRibbonButton As AddinExpress.MSO.ADXRibbonButton
	Friend WithEvents PublishAndSignAdxRibbonMenu As AddinExpress.MSO.ADXRibbonMenu
	Friend WithEvents SignElectronicallyAdxRibbonButton As AddinExpress.MSO.ADXRibbonButton
	Friend WithEvents SignWithNemIDAdxRibbonButton As AddinExpress.MSO.ADXRibbonButton
	Friend WithEvents SignWithBankIDAdxRibbonButton As AddinExpress.MSO.ADXRibbonButton
	Public WithEvents EmailInformationRibbonButton As AddinExpress.MSO.ADXRibbonButton
	Friend WithEvents CheckinDraftAndContinueEditingAdxRibbonButton As AddinExpress.MSO.ADXRibbonButton
	Public WithEvents EmailInformationAdxRibbonButton As AddinExpress.MSO.ADXRibbonButton
	Private WithEvents DocuoNoteAdxOlFormsManager As AddinExpress.OL.ADXOlFormsManager
	Public WithEvents OutlookPhraseMergeCollectionItem As AddinExpress.OL.ADXOlFormsCollectionItem
	Public WithEvents PhraseLibraryOutlookRibbonButton As AddinExpress.MSO.ADXRibbonButton
	Friend WithEvents SaveAsPDFAdxRibbonButton As AddinExpress.MSO.ADXRibbonButton
	Public WithEvents PdfUaAdxRibbonButton As AddinExpress.MSO.ADXRibbonButton
	Friend WithEvents ImageList_16x16 As System.Windows.Forms.ImageList
	Friend WithEvents ImageList_32x32 As System.Windows.Forms.ImageList
	
	#End Region
	
	#End Region
	
End Class
