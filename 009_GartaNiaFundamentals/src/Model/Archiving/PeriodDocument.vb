Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.Model.Archiving.XML.Response
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.XPath
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Archiving
    ''' <summary>
    ''' One archive queue entry for a period. It keeps the processing status, conversion timings,
    ''' size and file list of a document, and passes load, save, upload, download and delete
    ''' requests on to the provider's PeriodDocument handler.
    ''' </summary>
    Public Class PeriodDocument
        Inherits GartaNiaObject
        ''' <summary>
        ''' The maximum length of the description field.
        ''' </summary>
        Public Const Description_MaxLength As Integer = 255

#Region " Constructor and factory method"
        ''' <summary>
        ''' The constructor is Friend, so code outside this assembly obtains instances through
        ''' Create or FromXml.
        ''' </summary>
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
            ' A new entry starts with status New. FromXml builds entries through this constructor,
            ' so an element without a readyForArchiving attribute also reads back as New.
            ReadyForArchiving = QueueItemStatus.[New]
        End Sub

        Public Shared Function Create(ByVal provider As Provider) As PeriodDocument
            Return New PeriodDocument(provider)
        End Function
#End Region
#Region " My constructors"
        Private _QueueId As Int32
        Private _DocumentNumber As String
        Private _DocumentVersionID As Int32
        Private _ImagePath As String
        Private _Processed As Boolean
        Private _FailedAttemptCount As Int32
        Private _DocumentsXML As String
        Private _ConversionStart As Date
        Private _ConversionEnd As Date
        Private _DocumentSize As Long
        Private _ConversionMilliseconds As Int32

        ''' <summary>
        ''' This field stays Nothing until ArchiveDocuments is first read, so code inside the class
        ''' should use the property rather than the field.
        ''' </summary>
        Private _ArchiveDocuments As GartaNiaObjectList(Of ArchiveDocument)
        Private _Obsolete As Boolean
        Private _PeriodId As Integer
        Private _StartDate As Date
        Private _EndDate As Date
        Private _LastTouched As Date
        Private _Description As String
        Private _DocumentId As Integer
        Private _ExceptionMessage As String
        Private _ReadyForArchiving As QueueItemStatus
        Private _Year As Integer
        Private _Month As Integer
        Private _Day As Integer
        Private _Converted As Integer
        Private _Failed As Integer
        Private _Pending As Integer
        Private _DocumentStoreId As Integer
        Private _Extension As String
        Private _Dirty As Boolean
        Private _DocumentName As String
        ''' <summary>
        ''' The id of the archive queue.
        ''' </summary>
        Public Property QueueId As Int32
            Set(value As Int32)
                _QueueId = value
            End Set
            Get
                Return _QueueId
            End Get
        End Property
        ''' <summary>
        ''' Gets or sets the number of the document.
        ''' </summary>
        ''' <returns></returns>
        Public Property DocumentNumber As String
            Set(value As String)
                _DocumentNumber = value
            End Set
            Get
                Return _DocumentNumber
            End Get
        End Property
        ''' <summary>
        ''' The version id of the document.
        ''' </summary>
        Public Property DocumentVersionID As Int32
            Set(value As Int32)
                _DocumentVersionID = value
            End Set
            Get
                Return _DocumentVersionID
            End Get
        End Property
        ''' <summary>
        ''' The last known image to the physical the archive document
        ''' </summary>
        ''' <returns></returns>
        Public Property ImagePath As String
            Set(value As String)
                _ImagePath = value
            End Set
            Get
                Return _ImagePath
            End Get
        End Property
        ''' <summary>
        ''' Variable to know whether the image have been processed by the web application
        ''' </summary>
        ''' <returns></returns>
        Public Property Processed As Boolean
            Set(value As Boolean)
                _Processed = value
            End Set
            Get
                Return _Processed
            End Get
        End Property
        ''' <summary>
        ''' The number of time the image failed
        ''' </summary>
        ''' <returns></returns>
        Public Property FailedAttemptCount As Int32
            Set(value As Int32)
                _FailedAttemptCount = value
            End Set
            Get
                Return _FailedAttemptCount
            End Get
        End Property
        ''' <summary>
        ''' The list of document physically ready to archive
        ''' </summary>
        ''' <returns></returns>
        Public Property DocumentsXML As String
            Set(value As String)
                _DocumentsXML = value
            End Set
            Get
                Return _DocumentsXML
            End Get
        End Property
        ''' <summary>
        ''' The time the conversion started
        ''' </summary>
        ''' <returns></returns>
        Public Property ConversionStart As Date
            Set(value As Date)
                _ConversionStart = value
            End Set
            Get
                Return _ConversionStart
            End Get
        End Property
        ''' <summary>
        ''' The time the conversion ended
        ''' </summary>
        ''' <returns></returns>
        Public Property ConversionEnd As Date
            Set(value As Date)
                _ConversionEnd = value
            End Set
            Get
                Return _ConversionEnd
            End Get
        End Property
        ''' <summary>
        ''' The size of the documents as physically uploaded from the web application
        ''' </summary>
        ''' <returns></returns>
        Public Property DocumentSize As Long
            Set(value As Long)
                _DocumentSize = value
            End Set
            Get
                Return _DocumentSize
            End Get
        End Property
        ''' <summary>
        ''' Returns a string formated document size with suffix i.e KB,MB,GB and place the decimal at the right place
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property DocumentSizeString As String
            Get
                Return Functions.String.FileSizeToString(DocumentSize)
            End Get
        End Property
        ''' <summary>
        ''' Gets and sets the milliseconds between the start and end convert.
        ''' </summary>
        ''' <returns></returns>
        Public Property ConversionMilliseconds As Int32
            Set(value As Int32)
                _ConversionMilliseconds = value
            End Set
            Get
                Return _ConversionMilliseconds
            End Get
        End Property
        ''' <summary>
        ''' Gets a string with the milliseconds it took to convert set document
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property ConversionTimeString As String
            Get
                ' Zero is treated as "not measured". A conversion that really took 0 ms is
                ' therefore also shown as N/A.
                If (ConversionMilliseconds = 0) Then
                    Return "N/A"
                End If
                Return String.Format("{0} ms", ConversionMilliseconds)
            End Get
        End Property
        ''' <summary>
        ''' Returns a list of files linked to the same MDR_Period_Archive_Document
        ''' </summary>
        ''' <returns></returns>
        Public Property ArchiveDocuments As GartaNiaObjectList(Of ArchiveDocument)
            Set(value As GartaNiaObjectList(Of ArchiveDocument))
                _ArchiveDocuments = value
            End Set
            Get
                ' The file list is parsed from DocumentsXML on the first read and then cached.
                ' Assigning DocumentsXML afterwards does not refresh it. Only setting
                ' ArchiveDocuments to Nothing makes the next read parse again.
                If _ArchiveDocuments Is Nothing Then
                    If Not String.IsNullOrEmpty(DocumentsXML) Then
                        _ArchiveDocuments = GartaNiaObjectList(Of ArchiveDocument).FromXmlString(Provider.ArchiveDocument, DocumentsXML)
                    End If
                    ' This getter never returns Nothing. An empty DocumentsXML, or a parse that
                    ' yields Nothing, gives an empty list instead.
                    If _ArchiveDocuments Is Nothing Then
                        _ArchiveDocuments = New GartaNiaObjectList(Of ArchiveDocument)
                    End If
                End If
                Return _ArchiveDocuments
            End Get
        End Property
        ''' <summary>
        ''' The value will determine if the queue item is obsolete
        ''' </summary>
        ''' <returns>True if the queue is obsolete</returns>
        Public Property Obsolete As Boolean
            Get
                Return _Obsolete
            End Get
            Set(ByVal Value As Boolean)
                _Obsolete = Value
            End Set
        End Property
        Public Property PeriodId As Integer
            Get
                Return _PeriodId
            End Get
            Set(ByVal Value As Integer)
                _PeriodId = Value
            End Set
        End Property
        Public Property StartDate As Date
            Get
                Return _StartDate
            End Get
            Set(ByVal Value As Date)
                _StartDate = Value
            End Set
        End Property
        Public Property EndDate As Date
            Get
                Return _EndDate
            End Get
            Set(ByVal Value As Date)
                _EndDate = Value
            End Set
        End Property
        Public Property LastTouched As Date
            Get
                Return _LastTouched
            End Get
            Set(ByVal Value As Date)
                _LastTouched = Value
            End Set
        End Property
        ''' <summary>
        ''' The last time touched in local time
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property LastTouched_LocalTime As Date
            Get
                ' System.DateTime.ToLocalTime treats a value whose Kind is Unspecified as UTC and leaves
                ' a Local value unchanged. The result depends on the Kind that LastTouched
                ' carries.
                Return _LastTouched.ToLocalTime()
            End Get
        End Property
        Public Property Description As String
            Get
                Return _Description
            End Get
            Set(ByVal Value As String)
                _Description = Value
            End Set
        End Property
        Public Property DocumentId As Integer
            Get
                Return _DocumentId
            End Get
            Set(ByVal Value As Integer)
                _DocumentId = Value
            End Set
        End Property
        Public Property ExceptionMessage As String
            Get
                Return _ExceptionMessage
            End Get
            Set(ByVal Value As String)
                _ExceptionMessage = Value
            End Set
        End Property
        Public Property ReadyForArchiving As QueueItemStatus
            Get
                Return _ReadyForArchiving
            End Get
            Set(ByVal Value As QueueItemStatus)
                _ReadyForArchiving = Value
            End Set
        End Property
        Public Property Year As Integer
            Get
                Return _Year
            End Get
            Set(ByVal Value As Integer)
                _Year = Value
            End Set
        End Property
        Public Property Month As Integer
            Get
                Return _Month
            End Get
            Set(ByVal Value As Integer)
                _Month = Value
            End Set
        End Property
        Public Property Day As Integer
            Get
                Return _Day
            End Get
            Set(ByVal Value As Integer)
                _Day = Value
            End Set
        End Property
        Public Property Converted As Integer
            Get
                Return _Converted
            End Get
            Set(ByVal Value As Integer)
                _Converted = Value
            End Set
        End Property
        Public Property Failed As Integer
            Get
                Return _Failed
            End Get
            Set(ByVal Value As Integer)
                _Failed = Value
            End Set
        End Property
        Public Property Pending As Integer
            Get
                Return _Pending
            End Get
            Set(ByVal Value As Integer)
                _Pending = Value
            End Set
        End Property
        ''' <summary>
        ''' Gets or sets the document store id.
        ''' </summary>
        ''' <returns></returns>
        Public Property DocumentStoreId As Integer
            Get
                Return _DocumentStoreId
            End Get
            Set(ByVal Value As Integer)
                _DocumentStoreId = Value
            End Set
        End Property
        ''' <summary>
        ''' Gets or sets the extension.
        ''' </summary>
        ''' <returns></returns>
        Public Property Extension As String
            Get
                Return _Extension
            End Get
            Set(ByVal Value As String)
                _Extension = Value
            End Set
        End Property
        ''' <summary>
        ''' Gets the name of the image from extension
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property Image As Enums.Images
            Get
                Return DocumentExtension.GetImage(Extension, False, False, False)
            End Get
        End Property
        ''' <summary>
        ''' Gets or sets the dirty.
        ''' </summary>
        ''' <returns></returns>
        Public Property Dirty As Boolean
            Get
                Return _Dirty
            End Get
            Set(ByVal Value As Boolean)
                _Dirty = Value
            End Set
        End Property
        ''' <summary>
        ''' Gets the MonthString.
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property MonthString As String
            Get
                ' Only months 1 to 12 are mapped. Any other value, including the unset default 0,
                ' falls through the Select and the property returns Nothing.
                Select Case Month
                    Case 1
                        Return Label.GetLabel("@general_january")
                    Case 2
                        Return Label.GetLabel("@general_february")
                    Case 3
                        Return Label.GetLabel("@general_march")
                    Case 4
                        Return Label.GetLabel("@general_april")
                    Case 5
                        Return Label.GetLabel("@general_may")
                    Case 6
                        Return Label.GetLabel("@general_june")
                    Case 7
                        Return Label.GetLabel("@general_july")
                    Case 8
                        Return Label.GetLabel("@general_august")
                    Case 9
                        Return Label.GetLabel("@general_september")
                    Case 10
                        Return Label.GetLabel("@general_october")
                    Case 11
                        Return Label.GetLabel("@general_november")
                    Case 12
                        Return Label.GetLabel("@general_december")
                End Select
            End Get
        End Property
        ''' <summary>
        ''' Returns the System.DateTime.
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property DateConverted() As System.DateTime
            Get
                Dim dt As System.DateTime

                ' The System.DateTime constructor throws for an impossible date, such as Year 0 on an
                ' unloaded entry, Month 13, or Day 30 with Month 2. The catch then substitutes the
                ' current local time, so such an entry reports today's date rather than failing.
                Try
                    dt = New System.DateTime(Year, Month, Day)
                Catch ex As Exception
                    dt = System.DateTime.Now
                End Try

                Return dt

            End Get
        End Property
        ''' <summary>
        ''' Returns the converted date as a string
        ''' </summary>
        ''' <returns>String date.</returns>
        Public ReadOnly Property DateConvertedString As String
            Get

                Dim dt As System.DateTime

                ' The fallback here differs from DateConverted: an impossible date gives an empty
                ' string, not today. ToShortDateString formats with the current culture.
                Try
                    dt = New System.DateTime(Year, Month, Day)
                    Return dt.ToShortDateString()
                Catch ex As Exception
                    Return String.Empty
                End Try

            End Get
        End Property
        ''' <summary>
        ''' Document name.
        ''' </summary>
        ''' <returns>Document name.</returns>
        Public Property DocumentName As String
            Set(value As String)
                _DocumentName = value
            End Set
            Get
                Return _DocumentName
            End Get
        End Property
        ''' <summary>
        ''' Gets the current status of the document.
        ''' </summary>
        ''' <returns>The current status, otherwise, as exception message.</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property FailReason() As String
            Get
                ' Every status is mapped, New and ReadyForArchiving included, not only failures. A
                ' value outside the listed cases returns Nothing. This can happen when FromXml
                ' receives an unknown number.
                Select Case ReadyForArchiving
                    Case QueueItemStatus.[New]
                        Return Label.GetLabel("@general_new")

                    Case QueueItemStatus.ReadyForArchiving
                        'The document is ready for archiving at this point it is just waiting to be archived?
                        Return Label.GetLabel("@General_Ready")

                    Case QueueItemStatus.ExceptionOccured
                        Return Label.GetLabel("@SQL_ExceptionOccurred")

                    Case QueueItemStatus.UnsupportedDocument
                        'This is an event that could be related to some of the physical documents..
                        'Either the document is possible damaget or encrypted.
                        Return Label.GetLabel("@General_UnsupportedDocument")

                    Case QueueItemStatus.FileIsAbsentInDS
                        'The actual documents that was physically uploaded to a specific
                        'document store for a document from the application is missing. The exact cause
                        'The archive is unknown, possible it is due to human intervention being delete directly from the server
                        Return Label.GetLabel("@General_DocumentIsAbsentInDocumentStore")

                    Case QueueItemStatus.CanceledByUser
                        'Is a situation where by till the timeout of the conversion process they user could terminate it
                        Return Label.GetLabel("@General_CanceledByUser")

                    Case QueueItemStatus.DocumentsMissing
                        Return Label.GetLabel("@General_MissingDocument")

                End Select

            End Get
        End Property
#End Region

#Region " MDR Serialization"
        ''' <summary>
        ''' The attribute names written here must match the names FromXml reads. The file list is
        ''' not written as elements; it travels only inside documentsXML. Changes made to
        ''' ArchiveDocuments without reassigning DocumentsXML are therefore not serialized.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
            Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(currentElement, "periodId", PeriodId)
            SetAttribute(currentElement, "startDate", StartDate)
            SetAttribute(currentElement, "endDate", EndDate)
            SetAttribute(currentElement, "description", Description)
            SetAttribute(currentElement, "lastTouched", LastTouched)
            SetAttribute(currentElement, "documentId", DocumentId)
            SetAttribute(currentElement, "exceptionMessage", ExceptionMessage)
            ' The enum is written through SetAttribute, and FromXml reads it back with GetInteger.
            ' The stored form must stay readable as an integer for the round trip to work.
            SetAttribute(currentElement, "readyForArchiving", ReadyForArchiving)
            SetAttribute(currentElement, "year", Year)
            SetAttribute(currentElement, "month", Month)
            SetAttribute(currentElement, "day", Day)
            SetAttribute(currentElement, "converted", Converted)
            SetAttribute(currentElement, "documentNumber", DocumentNumber)
            SetAttribute(currentElement, "documentVersionId", DocumentVersionID)
            SetAttribute(currentElement, "queueId", QueueId)
            SetAttribute(currentElement, "imagePath", ImagePath)
            SetAttribute(currentElement, "processed", Processed)
            SetAttribute(currentElement, "failedAttemptCount", FailedAttemptCount)
            SetAttribute(currentElement, "documentsXML", DocumentsXML)
            SetAttribute(currentElement, "obsolete", Obsolete)
            SetAttribute(currentElement, "failed", Failed)
            SetAttribute(currentElement, "pending", Pending)
            SetAttribute(currentElement, "documentName", DocumentName)
            SetAttribute(currentElement, "documentStoreId", DocumentStoreId)
            SetAttribute(currentElement, "extension", Extension)
            SetAttribute(currentElement, "conversionStart", ConversionStart)
            SetAttribute(currentElement, "conversionEnd", ConversionEnd)
            SetAttribute(currentElement, "documentSize", DocumentSize)
            SetAttribute(currentElement, "conversionMilliseconds", ConversionMilliseconds)

            Return currentElement
        End Function

        Public Shared Shadows Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As PeriodDocument
            ' The element name must equal the class name. Renaming the class would make existing
            ' XML fail here with an ArgumentException.
            If currentElement.Name <> GetType(PeriodDocument).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(PeriodDocument).Name, currentElement.Name))
            End If

            ' Each attribute is optional. A missing one leaves the constructor default, so partial
            ' XML still produces an object rather than an error.
            Dim filesToArchive As New PeriodDocument(provider)

            If currentElement.Attributes("periodId") IsNot Nothing Then
                filesToArchive.PeriodId = GetInteger(currentElement, "periodId")
            End If

            If currentElement.Attributes("startDate") IsNot Nothing Then
                filesToArchive.StartDate = GetDate(currentElement, "startDate")
            End If

            If currentElement.Attributes("endDate") IsNot Nothing Then
                filesToArchive.EndDate = GetDate(currentElement, "endDate")
            End If

            If currentElement.Attributes("description") IsNot Nothing Then
                filesToArchive.Description = GetString(currentElement, "description")
            End If

            If currentElement.Attributes("lastTouched") IsNot Nothing Then
                filesToArchive.LastTouched = GetDate(currentElement, "lastTouched")
            End If

            If currentElement.Attributes("documentId") IsNot Nothing Then
                filesToArchive.DocumentId = GetInteger(currentElement, "documentId")
            End If

            If currentElement.Attributes("exceptionMessage") IsNot Nothing Then
                filesToArchive.ExceptionMessage = GetString(currentElement, "exceptionMessage")
            End If

            If currentElement.Attributes("readyForArchiving") IsNot Nothing Then
                ' DirectCast does not check that the number is a defined QueueItemStatus member.
                ' An unknown value is kept as it is.
                filesToArchive.ReadyForArchiving = DirectCast(GetInteger(currentElement, "readyForArchiving"), QueueItemStatus)
            End If

            If currentElement.Attributes("year") IsNot Nothing Then
                filesToArchive.Year = GetInteger(currentElement, "year")
            End If

            If currentElement.Attributes("month") IsNot Nothing Then
                filesToArchive.Month = GetInteger(currentElement, "month")
            End If

            If currentElement.Attributes("day") IsNot Nothing Then
                filesToArchive.Day = GetInteger(currentElement, "day")
            End If

            If currentElement.Attributes("converted") IsNot Nothing Then
                filesToArchive.Converted = GetInteger(currentElement, "converted")
            End If

            If currentElement.Attributes("failed") IsNot Nothing Then
                filesToArchive.Failed = GetInteger(currentElement, "failed")
            End If

            If currentElement.Attributes("pending") IsNot Nothing Then
                filesToArchive.Pending = GetInteger(currentElement, "pending")
            End If

            If currentElement.HasAttribute("documentNumber") Then
                filesToArchive.DocumentNumber = SerializableObject.GetString(currentElement, "documentNumber")
            End If

            If currentElement.Attributes("documentVersionId") IsNot Nothing Then
                filesToArchive.DocumentVersionID = GetInteger(currentElement, "documentVersionId")
            End If

            If currentElement.Attributes("queueId") IsNot Nothing Then
                filesToArchive.QueueId = GetInteger(currentElement, "queueId")
            End If

            If currentElement.Attributes("imagePath") IsNot Nothing Then
                filesToArchive.ImagePath = GetString(currentElement, "imagePath")
            End If

            If currentElement.Attributes("processed") IsNot Nothing Then
                filesToArchive.Processed = GetBoolean(currentElement, "processed")
            End If

            If currentElement.Attributes("failedAttemptCount") IsNot Nothing Then
                filesToArchive.FailedAttemptCount = GetInteger(currentElement, "failedAttemptCount")
            End If

            If currentElement.Attributes("documentsXML") IsNot Nothing Then
                filesToArchive.DocumentsXML = GetString(currentElement, "documentsXML")
            End If

            If currentElement.Attributes("obsolete") IsNot Nothing Then
                filesToArchive.Obsolete = GetBoolean(currentElement, "obsolete")
            End If

            If currentElement.Attributes("documentName") IsNot Nothing Then
                filesToArchive.DocumentName = GetString(currentElement, "documentName")
            End If

            If currentElement.Attributes("documentStoreId") IsNot Nothing Then
                filesToArchive.DocumentStoreId = GetInteger(currentElement, "documentStoreId")
            End If

            If currentElement.Attributes("extension") IsNot Nothing Then
                filesToArchive.Extension = GetString(currentElement, "extension")
            End If

            If currentElement.Attributes("conversionStart") IsNot Nothing Then
                filesToArchive.ConversionStart = GetDate(currentElement, "conversionStart")
            End If

            If currentElement.Attributes("conversionEnd") IsNot Nothing Then
                filesToArchive.ConversionEnd = GetDate(currentElement, "conversionEnd")
            End If

            If currentElement.Attributes("documentSize") IsNot Nothing Then
                filesToArchive.DocumentSize = GetLong(currentElement, "documentSize")
            End If

            If currentElement.Attributes("conversionMilliseconds") IsNot Nothing Then
                filesToArchive.ConversionMilliseconds = GetInteger(currentElement, "conversionMilliseconds")
            End If

            Return filesToArchive
        End Function
#End Region

#Region " MDR specific functions"

        ''' <summary>
        ''' Loads files this kinda load.
        ''' </summary>
        ''' <param name="provider"></param>
        ''' <param name="date"></param>
        ''' <returns></returns>
        ''' <remarks>[Obsolete]</remarks>
        <Obsolete("Method is obsolete", True)>
        Public Shared Function LoadDocumentsByDate(ByVal provider As Provider, ByVal [date] As Date) As GartaNiaObjectList(Of PeriodDocument)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.PeriodDocument.LoadByDate([date])
        End Function

        ''' <summary>
        ''' Uploads the converted document.
        ''' </summary>
        ''' <param name="content">The content.</param>
        ''' <param name="fileName">Name of the file.</param>
        ''' <returns>The url path to be used for downloading the document.</returns>
        Public Function UploadConvertedDocumentContent(ByVal content As String, ByVal fileName As String) As String
            ' Each request below goes to the provider's PeriodDocument handler together with this
            ' instance. The provider is read from the base object, and a missing one is reported
            ' as a null "provider" argument.
            If Me.Provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            ' The content string is passed through unchanged. DownloadConvertedDocumentContent
            ' describes its counterpart as Base64.
            Return Me.Provider.PeriodDocument.UploadConvertedDocumentContent(content, fileName, Me)
        End Function

        ''' <summary>
        ''' Uploads the converted document.
        ''' </summary>
        ''' <param name="fileName">Name of the file.</param>
        ''' <returns>The url path to be used for downloading the document.</returns>
        Public Function UploadConvertedDocument(ByVal fileName As String) As String
            If Me.Provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return Me.Provider.PeriodDocument.UploadConvertedDocument(fileName, Me)
        End Function

        ''' <summary>
        ''' Downloads the converted document.
        ''' </summary>
        ''' <param name="fileName">Name of the file.</param>
        ''' <returns>The local path to the document.</returns>
        Public Function DownloadConvertedDocument(ByVal fileName As String) As String
            If Me.Provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return Me.Provider.PeriodDocument.DownloadConvertedDocument(fileName, Me)
        End Function

        ''' <summary>
        ''' Downloads the converted document as a Base64 encoded stream.
        ''' </summary>
        ''' <param name="fileName">Name of the file.</param>
        ''' <returns>The stream.</returns>
        Public Function DownloadConvertedDocumentContent(ByVal fileName As String) As String
            If Me.Provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return Me.Provider.PeriodDocument.DownloadConvertedDocumentContent(fileName, Me)
        End Function

        ''' <summary>
        ''' Deletes the converted document.
        ''' </summary>
        ''' <param name="fileName">Name of the file.</param>
        ''' <returns></returns>
        Public Function DeleteConvertedDocument(ByVal fileName As String) As Boolean
            If Me.Provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return Me.Provider.PeriodDocument.DeleteConvertedDocument(fileName, Me)
        End Function
        ''' <summary>
        ''' Creates a copy of the current object and inserts the details into the ArchiveQueue
        ''' when the Archiving processing will be executed.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function SaveAs(queueId As Integer, status As QueueItemStatus) As PeriodDocument
            If Me.Provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            ' SaveAs changes this instance in place and returns it. It does not return a copy.
            ' Files whose Converted flag is false are removed from the cached list. The loop runs
            ' backwards so that RemoveAt does not shift the indexes still to be visited. For
            ' example, with items 0..3 where 1 and 3 are not converted, 3 is removed first and
            ' then 1, and items 0 and 2 keep their places.
            For counter As Integer = (ArchiveDocuments.Count - 1) To 0 Step -1
                If Not ArchiveDocuments.Item(counter).Converted Then
                    ArchiveDocuments.RemoveAt(counter)
                End If
            Next
            ' DocumentsXML is rewritten from the trimmed list before the provider is called. If
            ' the provider's SaveAs returns False, the unconverted files are already gone from
            ' this object while the status stays unchanged.
            DocumentsXML = ArchiveDocuments.ToXmlString()
            ' The queueId argument goes only to the provider. The QueueId property of this
            ' instance is left as it was.
            If Me.Provider.PeriodDocument.SaveAs(queueId, status, DocumentsXML) Then
                ' The status is changed only when the provider reports success, so a failed save
                ' leaves ReadyForArchiving at its previous value.
                Me.ReadyForArchiving = status
            End If
            Return Me

        End Function

        ''' <summary>
        ''' Loads the year documents in PeriodDocument. 
        ''' </summary>
        ''' <param name="provider"></param>
        ''' <param name="periodId"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function LoadYearsByPeriodId(ByVal provider As Provider, ByVal periodId As Integer) As GartaNiaObjectList(Of PeriodDocument)
            ' The load methods below only check the provider and delegate. The filtering by
            ' period, year, month, day or state is done by the provider.
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.PeriodDocument.LoadYearsByPeriodId(periodId)

        End Function
        ''' <summary>
        ''' Loads the month per year documents in PeriodDocument.
        ''' </summary>
        ''' <param name="provider"></param>
        ''' <param name="periodId"></param>
        ''' <param name="year"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function LoadMonthByPeriodIdYear(ByVal provider As Provider, ByVal periodId As Integer, ByVal year As Integer) As GartaNiaObjectList(Of PeriodDocument)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.PeriodDocument.LoadMonthByPeriodIdYear(periodId, year)

        End Function
        ''' <summary>
        ''' Loads the days per year per month documents in PeriodDocument.
        ''' </summary>
        ''' <param name="provider"></param>
        ''' <param name="periodId"></param>
        ''' <param name="year"></param>
        ''' <param name="month"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function LoadDayByPeriodIdYearMonth(ByVal provider As Provider, ByVal periodId As Integer, ByVal year As Integer, ByVal month As Integer) As GartaNiaObjectList(Of PeriodDocument)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.PeriodDocument.LoadDayByPeriodIdYearMonth(periodId, year, month)

        End Function

        Public Shared Function LoadDocumentsByState(ByVal provider As Provider, ByVal periodId As Integer, ByVal startDate As Date, ByVal endDate As Date, ByVal startQueueId As Integer, ByVal status As PeriodDocumentStatus, ByVal number As String) As GartaNiaObjectList(Of PeriodDocument)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.PeriodDocument.LoadDocumentsByState(periodId, startDate, endDate, startQueueId, status, number)

        End Function

#End Region

#Region " Provider Delegates"

        Public Overrides Sub Reload()

        End Sub

#End Region
    End Class


End Namespace
