' Abstract data-access contract for documents in an archiving period, with date drill-down
' loaders, state queries and converted-file storage. XML parsing is concrete and passes this
' provider and the element to the model type's shared FromXml. The loaders narrow step by step,
' from the years of a period to the months of a year to the days of a month, and each returns a
' PeriodDocument list. Converted documents are handled by file name plus the owning
' PeriodDocument, through upload, download, content variants and delete.
Imports GartaNia.Fundamentals.Model.Archiving
Imports System.Xml

Namespace Model.Providers.Archiving

    Public MustInherit Class PeriodDocument
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Archiving.PeriodDocument)

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(ByVal currentElement As XmlElement) As GartaNia.Fundamentals.Model.Archiving.PeriodDocument
            Return GartaNia.Fundamentals.Model.Archiving.PeriodDocument.FromXml(Me.Provider, currentElement)
        End Function

        Public MustOverride Function LoadByDate(ByVal [date] As Date) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Archiving.PeriodDocument)
        Public MustOverride Function LoadYearsByPeriodId(periodId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Archiving.PeriodDocument)
        Public MustOverride Function LoadMonthByPeriodIdYear(periodId As Integer, year As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Archiving.PeriodDocument)
        Public MustOverride Function LoadDayByPeriodIdYearMonth(periodId As Integer, year As Integer, month As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Archiving.PeriodDocument)
        Public MustOverride Function LoadDocumentsByState(periodId As Integer, startDate As Date, endDate As Date, startQueueId As Integer, status As PeriodDocumentStatus, number As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Archiving.PeriodDocument)
        Public MustOverride Function UploadConvertedDocument(ByVal fileName As String, periodDocument As GartaNia.Fundamentals.Model.Archiving.PeriodDocument) As String
        ''' <summary>
        ''' The _Content variants pass or return the document as a String, while plain
        ''' UploadConvertedDocument takes only a file name. All four upload and download methods
        ''' return a String, and DeleteConvertedDocument returns a Boolean.
        ''' </summary>
        Public MustOverride Function UploadConvertedDocumentContent(ByVal content As String, ByVal fileName As String, periodDocument As GartaNia.Fundamentals.Model.Archiving.PeriodDocument) As String
        Public MustOverride Function DownloadConvertedDocument(ByVal fileName As String, periodDocument As GartaNia.Fundamentals.Model.Archiving.PeriodDocument) As String
        Public MustOverride Function DownloadConvertedDocumentContent(ByVal fileName As String, periodDocument As GartaNia.Fundamentals.Model.Archiving.PeriodDocument) As String
        Public MustOverride Function DeleteConvertedDocument(ByVal fileName As String, periodDocument As GartaNia.Fundamentals.Model.Archiving.PeriodDocument) As Boolean
        ''' <summary>
        ''' SaveAs works by queue id and QueueItemStatus, with the documents passed as one XML
        ''' string rather than as PeriodDocument objects.
        ''' </summary>
        Public MustOverride Function SaveAs(queueId As Integer, status As QueueItemStatus, documentsXML As String) As Boolean

    End Class

End Namespace
