' Declares, as part of the add-in module class, the fields that hold its ribbon controls and its
' Word and Excel task pane managers. Each field is WithEvents, so any handler in the class that
' names it in a Handles clause is attached whenever the field is assigned.
Imports System.ComponentModel
Imports AddinExpress.OL

Partial Public Class AddinModule
    Inherits AddinExpress.MSO.ADXAddinModule

    ''' <summary>
    ''' These are Public, so code outside the class can reach them. Assigning a new control moves
    ''' handlers off the old one.
    ''' </summary>
    Public WithEvents SaveToGartaniaExplorerRibbonButton As AddinExpress.MSO.ADXRibbonButton
    Public WithEvents AttchGartaNiaItemAdxRibbonSplitButton1 As AddinExpress.MSO.ADXRibbonSplitButton
    Public WithEvents AttachmentAdxRibbonMenu As AddinExpress.MSO.ADXRibbonButton
    Public WithEvents DocumentAdxRibbonButton As AddinExpress.MSO.ADXRibbonButton
    Public WithEvents DnoLinkAdxRibbonButton As AddinExpress.MSO.ADXRibbonButton
    Public WithEvents UrlToDocumentAdxRibbonButton As AddinExpress.MSO.ADXRibbonButton

    ''' <summary>
    ''' Private, unlike the ribbon fields, so only this class can reach these managers.
    ''' </summary>
    Private WithEvents GartaNiaAdxWordTaskPanesManager As AddinExpress.WD.ADXWordTaskPanesManager
    Private WithEvents GartaNiaAdxExcelTaskPanesManager As AddinExpress.XL.ADXExcelTaskPanesManager

#Region "Ribbon designer variables"

    ''' <summary>
    ''' The appointment set has its own fields and therefore its own events, apart from the similar
    ''' controls above.
    ''' </summary>
    Public WithEvents GartaNiaAppointmentAdxRibbonTab As AddinExpress.MSO.ADXRibbonTab
    Public WithEvents AdxRibbonGroup1 As AddinExpress.MSO.ADXRibbonGroup
    Public WithEvents AdxRibbonMenu1 As AddinExpress.MSO.ADXRibbonButton
    Public WithEvents AttchGartaNiaItemAppointmentAdxRibbonSplitButton As AddinExpress.MSO.ADXRibbonSplitButton
    Public WithEvents DocumentAppointmentAdxRibbonButton As AddinExpress.MSO.ADXRibbonButton
    Public WithEvents DnoLinkAppointmentAdxRibbonButton As AddinExpress.MSO.ADXRibbonButton
    Public WithEvents UrlToDocumentAppointmentAdxRibbonButton As AddinExpress.MSO.ADXRibbonButton
    Public WithEvents PhraseLibraryAdxRibbonButton As AddinExpress.MSO.ADXRibbonButton
    Public WithEvents DistributionMergeAdxRibbonButton As AddinExpress.MSO.ADXRibbonButton
    Public WithEvents SigningAdxRibbonButton As AddinExpress.MSO.ADXRibbonButton

#End Region

End Class
