' Holds the settings of a workflow e-mail and round-trips them through XML attributes. The
' settings are copy recipients, the HTML flag, workflow instance and event numbers, the record and
' table it refers to, what to attach, and options for saving a PDF copy. The constructor is
' private, so instances come from Create, which rejects a null provider, or from FromXml and
' FromXMLString. ToXml writes each property as an attribute on the element produced by the base
' class, storing the document list and attachments as serialized strings. FromXml reads them back
' and treats the PDF, document-list and attachment attributes as optional, so XML without them
' still loads with defaults.
Imports System.Collections.Generic
Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Workflow
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common

Namespace Model.Email

    Public Class WorkflowDetails : Inherits GartaNiaObject

        Public Const DnoLink As String = "[Dno_Link]"
        Public Const DnoLinkTask As String = "[Dno_LinkTask]"
        Public Const AddressEnd As String = "; "

        Private Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' CC
        ''' </summary>
        Private _CC As String
        Public Property CC() As String
            Get
                Return _CC
            End Get
            Set(ByVal value As String)
                _CC = value
            End Set
        End Property

        ''' <summary>
        ''' Bcc
        ''' </summary>
        Private _Bcc As String
        Public Property Bcc() As String
            Get
                Return _Bcc
            End Get
            Set(ByVal value As String)
                _Bcc = value
            End Set
        End Property

        ''' <summary>
        ''' IsHtml
        ''' </summary>
        Private _IsHtml As Boolean
        Public Property IsHtml() As Boolean
            Get
                Return _IsHtml
            End Get
            Set(ByVal value As Boolean)
                _IsHtml = value
            End Set
        End Property

        ''' <summary>
        ''' Created
        ''' </summary>
        Private _Created As DateTime
        Public Property Created() As DateTime
            Get
                Return _Created
            End Get
            Set(ByVal value As DateTime)
                _Created = value
            End Set
        End Property

        ''' <summary>
        ''' WorkflowInstanceId
        ''' </summary>
        Private _WorkflowInstanceId As Integer
        Public Property WorkflowInstanceId() As Integer
            Get
                Return _WorkflowInstanceId
            End Get
            Set(ByVal value As Integer)
                _WorkflowInstanceId = value
            End Set
        End Property

        ''' <summary>
        ''' EventNumber
        ''' </summary>
        Private _EventNumber As Integer?
        ''' <summary>
        ''' Nullable, unlike the other numbers: ToXml passes it as Integer? and FromXml reads it
        ''' with GetIntegerNullable rather than GetInteger.
        ''' </summary>
        Public Property EventNumber() As Integer?
            Get
                Return _EventNumber
            End Get
            Set(ByVal value As Integer?)
                _EventNumber = value
            End Set
        End Property

        ''' <summary>
        ''' NotificationDescription
        ''' </summary>
        Private _NotificationDescription As String
        Public Property NotificationDescription() As String
            Get
                Return _NotificationDescription
            End Get
            Set(ByVal value As String)
                _NotificationDescription = value
            End Set
        End Property

        ''' <summary>
        ''' RecordId
        ''' </summary>
        Private _RecordId As Integer = 0
        ''' <summary>
        ''' Stays 0 until set or read from the recordId attribute.
        ''' </summary>
        Public Property RecordId() As Integer
            Get
                Return _RecordId
            End Get
            Set(ByVal value As Integer)
                _RecordId = value
            End Set
        End Property

        ''' <summary>
        ''' TableId
        ''' </summary>
        Private _TableId As TableId = TableId.Main
        ''' <summary>
        ''' Defaults to TableId.Main until set or read from XML, where it is stored as its integer
        ''' value.
        ''' </summary>
        Public Property TableId() As TableId
            Get
                Return _TableId
            End Get
            Set(ByVal value As TableId)
                _TableId = value
            End Set
        End Property

        ''' <summary>
        ''' WhatToSend
        ''' </summary>
        Private _WhatToSend As GartaniaEmailAttachmentType = GartaniaEmailAttachmentType.None
        ''' <summary>
        ''' Defaults to GartaniaEmailAttachmentType.None until set or read from the whatToSend
        ''' attribute.
        ''' </summary>
        Public Property WhatToSend() As GartaniaEmailAttachmentType
            Get
                Return _WhatToSend
            End Get
            Set(ByVal value As GartaniaEmailAttachmentType)
                _WhatToSend = value
            End Set
        End Property

        ''' <summary>
        ''' WorkflowEmailDocumentList
        ''' </summary>
        Private _WorkflowEmailDocumentList As WorkflowEmailDocumentList
        ''' <summary>
        ''' May be Nothing; ToXml then writes no workflowEmailDocumentList attribute, and FromXml
        ''' only assigns it when that attribute exists.
        ''' </summary>
        Public Property WorkflowEmailDocumentList() As WorkflowEmailDocumentList
            Get
                Return _WorkflowEmailDocumentList
            End Get
            Set(ByVal value As WorkflowEmailDocumentList)
                _WorkflowEmailDocumentList = value
            End Set
        End Property

        ''' <summary>
        ''' List of attachment
        ''' </summary>
        Private _Attachments As List(Of EmailAttachment)
        ''' <summary>
        ''' Lazily created: the getter replaces a Nothing field with a new empty list, so reading
        ''' this property never returns Nothing, even right after it was set to Nothing.
        ''' </summary>
        Public Property Attachments As List(Of EmailAttachment)
            Get
                If _Attachments Is Nothing Then
                    _Attachments = New List(Of EmailAttachment)
                End If
                Return _Attachments
            End Get
            Set(ByVal Value As List(Of EmailAttachment))
                _Attachments = Value
            End Set
        End Property

        ''' <summary>
        ''' Flag to save emails as PDF
        ''' </summary>
        Private _SavePDFCopy As Boolean
        ''' <summary>
        ''' False by default and whenever the savePDFCopy attribute is absent from the XML; the PDF
        ''' location, title pattern and document type properties below are written and read
        ''' alongside it.
        ''' </summary>
        Public Property SavePDFCopy() As Boolean
            Get
                Return _SavePDFCopy
            End Get
            Set(ByVal value As Boolean)
                _SavePDFCopy = value
            End Set
        End Property
        ''' <summary>
        ''' PDF Copy location NodeTypeId
        ''' </summary>
        Private _PDFLocationNodeTypeId As Integer
        Public Property PDFLocationNodeTypeId As Integer
            Get
                Return _PDFLocationNodeTypeId
            End Get
            Set(value As Integer)
                _PDFLocationNodeTypeId = value
            End Set
        End Property
        ''' <summary>
        ''' PDF Copy location NodeId
        ''' </summary>
        Private _PDFLocationNodeId As Integer
        Public Property PDFLocationNodeId As Integer
            Get
                Return _PDFLocationNodeId
            End Get
            Set(value As Integer)
                _PDFLocationNodeId = value
            End Set
        End Property

        ''' <summary>
        ''' Pdf Copy Title Pattern
        ''' </summary>
        Private _PDFCopyTitlePattern As String
        ''' <summary>
        ''' The getter turns Nothing into "" and stores it, so setting Nothing and reading back
        ''' gives "", and ToXml always passes a string for this attribute.
        ''' </summary>
        Public Property PDFCopyTitlePattern As String
            Get
                If String.IsNullOrEmpty(_PDFCopyTitlePattern) Then
                    _PDFCopyTitlePattern = ""
                End If
                Return _PDFCopyTitlePattern
            End Get
            Set(value As String)
                _PDFCopyTitlePattern = value
            End Set
        End Property

        ''' <summary>
        ''' Pdf Copy Document Type
        ''' </summary>
        Private _PDFCopyDocumentType As Integer
        Public Property PDFCopyDocumentType As Integer
            Get
                Return _PDFCopyDocumentType
            End Get
            Set(value As Integer)
                _PDFCopyDocumentType = value
            End Set
        End Property

        ''' <summary>
        ''' The only public way to build an empty instance; a null provider throws
        ''' ArgumentNullException before the private constructor runs.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider) As WorkflowDetails
            If provider Is Nothing Then
                Throw New System.ArgumentNullException("provider")
            End If
            Return New WorkflowDetails(provider)
        End Function

        ''' <summary>
        ''' Attribute names written here must match the ones FromXml reads exactly, since XML
        ''' attribute names are case-sensitive; every property is written except a Nothing document
        ''' list.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim element As XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "cc", CC)
            SetAttribute(element, "bcc", Bcc)
            SetAttribute(element, "isHtml", IsHtml)
            SetAttribute(element, "created", Created)
            SetAttribute(element, "workflowInstanceID", WorkflowInstanceId)
            SetAttribute(element, "eventNumber", EventNumber)
            SetAttribute(element, "notificationDescription", NotificationDescription)
            SetAttribute(element, "recordId", RecordId)
            ' Enums are written as their integer values, so renumbering the TableId or
            ' GartaniaEmailAttachmentType members changes the meaning of XML already stored.
            SetAttribute(element, "tableId", CInt(TableId))
            SetAttribute(element, "whatToSend", CInt(WhatToSend))
            SetAttribute(element, "savePDFCopy", SavePDFCopy)
            SetAttribute(element, "pdfCopyTitlePattern", PDFCopyTitlePattern)
            SetAttribute(element, "pdfCopyDocumentType", PDFCopyDocumentType)
            SetAttribute(element, "pdfLocationNodeId", PDFLocationNodeId)
            SetAttribute(element, "pdfLocationNodeTypeId", PDFLocationNodeTypeId)

            ' The whole document list is serialized to one string and stored as a single attribute
            ' value, which FromXml hands back to WorkflowEmailDocumentList.FromXMLString.
            If WorkflowEmailDocumentList IsNot Nothing Then
                SetAttribute(element, "workflowEmailDocumentList", WorkflowEmailDocumentList.ToXMLString())
            End If
            ' Attachments is read through its lazy getter, so this test always passes and the
            ' attachments attribute is written even when the list is empty.
            If Attachments IsNot Nothing Then
                SetAttribute(element, "attachments", Model.Workflow.EmailAttachment.ToXmlString(Attachments))
            End If
            Return element
        End Function

        ''' <summary>
        ''' Expects the element itself, named after the class ("WorkflowDetails"); any other tag
        ''' name throws ArgumentException before any attribute is read.
        ''' </summary>
        Public Overloads Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As WorkflowDetails
            Dim workflowDetails As WorkflowDetails
            If currentElement.Name <> GetType(WorkflowDetails).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", _
                    GetType(WorkflowDetails).Name, currentElement.Name))
            End If
            workflowDetails = New WorkflowDetails(provider)
            With workflowDetails
                .CC = GetString(currentElement, "cc")
                .Bcc = GetString(currentElement, "bcc")
                .IsHtml = GetBoolean(currentElement, "isHtml")
                .Created = GetDate(currentElement, "created")
                ' The attribute is "workflowInstanceID" with a capital ID, the same spelling ToXml
                ' writes; changing one side alone would lose the value.
                .WorkflowInstanceId = GetInteger(currentElement, "workflowInstanceID")
                .EventNumber = GetIntegerNullable(currentElement, "eventNumber")
                .NotificationDescription = GetString(currentElement, "notificationDescription")
                .RecordId = GetInteger(currentElement, "recordId")
                ' CType from Integer to an enum does no range check, so a number with no matching
                ' TableId or GartaniaEmailAttachmentType member is kept as is rather than
                ' rejected.
                .TableId = CType(GetInteger(currentElement, "tableId"), TableId)
                .WhatToSend = CType(GetInteger(currentElement, "whatToSend"), GartaniaEmailAttachmentType)
                ' Each PDF attribute is read only when present; otherwise its property keeps its
                ' default of False, "" or 0.
                If currentElement.Attributes("savePDFCopy") IsNot Nothing Then
                    .SavePDFCopy = GetBoolean(currentElement, "savePDFCopy")
                End If
                If currentElement.Attributes("pdfCopyTitlePattern") IsNot Nothing Then
                    .PDFCopyTitlePattern = GetString(currentElement, "pdfCopyTitlePattern")
                End If
                If currentElement.Attributes("pdfCopyDocumentType") IsNot Nothing Then
                    .PDFCopyDocumentType = GetInteger(currentElement, "pdfCopyDocumentType")
                End If
                If currentElement.Attributes("pdfLocationNodeId") IsNot Nothing Then
                    .PDFLocationNodeId = GetInteger(currentElement, "pdfLocationNodeId")
                End If
                If currentElement.Attributes("pdfLocationNodeTypeId") IsNot Nothing Then
                    .PDFLocationNodeTypeId = GetInteger(currentElement, "pdfLocationNodeTypeId")
                End If

                ' Without this attribute WorkflowEmailDocumentList stays Nothing, matching a ToXml
                ' call made with no list.
                If currentElement.Attributes(("workflowEmailDocumentList")) IsNot Nothing Then
                    .WorkflowEmailDocumentList = WorkflowEmailDocumentList.FromXMLString((GetString(currentElement, "workflowEmailDocumentList")))
                End If

                ' Without this attribute Attachments is left unset, and its getter will hand out a
                ' fresh empty list.
                If currentElement.Attributes("attachments") IsNot Nothing Then 'Attachments
                    .Attachments = EmailAttachment.FromXmlString(GetString(currentElement, "attachments"))
                End If
            End With
            Return workflowDetails
        End Function

        ''' <summary>
        ''' Parses the whole string and passes the root element's first child to FromXml, so the
        ''' string needs a wrapper root whose first child is the WorkflowDetails element; malformed
        ''' XML makes LoadXml throw XmlException, and a differently named first child makes FromXml
        ''' throw ArgumentException.
        ''' </summary>
        Public Shared Function FromXMLString(ByVal provider As Provider, ByVal emailString As String) As WorkflowDetails
            Dim doc As New XmlDocument
            doc.LoadXml(emailString)
            Return WorkflowDetails.FromXml(provider, doc.DocumentElement.FirstChild)
        End Function
    End Class
End Namespace
