' Models a digital post shipment that links a document and its version to recipient messages,
' attachments, a status, a delivery time and report ids. Storage goes through the provider's
' DigitalPostShipment object: the shared Load methods and Save call it only after CheckProvider
' rejects a missing provider. Save then passes the returned integer to every cached attachment as
' its ShipmentId and saves it. ToXml and FromXml round-trip the state as short attributes, writing
' only non-default values so that property defaults fill the gaps on reading. Attachments are
' loaded lazily once Id is set, Messages is created on first read, and the image and string
' properties map the enums to display images and labels.
Imports System.Drawing
Imports System.Xml
Imports System.IO

Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Nodes

Namespace Model.DigitalPost
    ''' <summary>
    ''' The provider passed to the constructor reaches the base class, and Me.Provider and the base
    ''' ToXml come from GartaNiaObject.
    ''' </summary>
    Public Class Shipment
        Inherits GartaNiaObject

#Region " Public Constants "
      ''' <summary>
      ''' IsAttachmentSupportedWithoutConversion searches this text for ".ext;", so each entry needs
      ''' its dot and a closing semicolon, for example "*.PPTX;*.DOCX;".
      ''' </summary>
      Public Const SupportedAttachmentExtensionsWithConversion As String = "*.PPTX;"
        ''' <summary>
        ''' Negative, so it cannot match any StatusEnum value, since every member shown is a
        ''' positive power of two.
        ''' </summary>
        Public Const FILTER_ALLSTATUSES As Integer = -2
#End Region

#Region " Constructor "
        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Id stays 0, so the result counts as new until saved, and CreatedBy comes from the
        ''' provider's current user.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider) As Shipment
            Return New Shipment(provider) With {
              .CreatedBy = provider.UserId,
              .Status = StatusEnum.NotStarted
            }
        End Function
#End Region

#Region " Properties "
        Public Property SenderId As String = "12345678"
        Public Property SenderType As String = "CVR"
        Public Property SenderName As String = "Example Sender A/S"
        Public Property Id As Integer = 0
        Public Property DocumentId As Integer = 0
        Public Property Document As Document
        Public Property DocumentTitle As String
        ''' <summary>
        ''' Nothing here is Date.MinValue, which ToXml treats as "not set" and leaves out.
        ''' </summary>
        Public Property Created As Date = Nothing
        ''' <summary>
        ''' Created is kept in UTC and this wrapper converts on each access, so setting 14:00 local
        ''' in UTC+2 stores 12:00. Date.ToLocalTime treats an Unspecified kind as UTC.
        ''' </summary>
        Public Overloads Property Created_LocalTime As Date
            Get
                Return Created.ToLocalTime()
            End Get
            Set(value As Date)
                Created = value.ToUniversalTime()
            End Set
        End Property

        Public Property LastError As String = ""
        Public Property CreatedBy As Integer = 0
        Public Property CreatedBy_Name As String = ""
        Public Property Status As StatusEnum = StatusEnum.NotStarted
        Public ReadOnly Property StatusString As String
            Get
                ' The text comes from EnumValueToLabel for the current Status. StatusEnum members
                ' carry Label attributes such as @general_running.
                Return EnumValueToLabel.EnumValueToString(Status)
            End Get
        End Property

        ''' <summary>
        ''' Only single flag values have a case. A combined value such as Running Or Completed (6),
        ''' or FinishedProcessingDocuments (32), falls to Case Else and gives 0. Aliases share
        ''' values, so Canceled (16) shows Sign_Voided.
        ''' </summary>
        Public ReadOnly Property StatusImage As Images
            Get
                Select Case Status
                    Case Shipment.StatusEnum.NotStarted
                        Return Enums.Images.DigitalPost_NotStarted
                    Case Shipment.StatusEnum.Running
                        Return Enums.Images.DigitalPost_Running
                    Case Shipment.StatusEnum.Completed
                        Return Enums.Images.DigitalPost_Completed
                    Case Shipment.StatusEnum.CompletedWithErrors
                        Return Enums.Images.DigitalPost_CompletedWithErrors
                    Case Shipment.StatusEnum.Aborted
                        Return Enums.Images.Sign_Voided
                    Case Else
                        Return 0
                End Select
            End Get
        End Property
        Public Property Status_Image As Bitmap

        ''' <summary>
        ''' A known HasAttachments wins, which avoids reading Attachments. That read loads from the
        ''' provider when Id &gt; 0. With no attachments the result is Nothing, the enum's zero
        ''' value.
        ''' </summary>
        Public ReadOnly Property AttachmentsImage As Images
            Get
                If HasAttachments.HasValue Then
                    If HasAttachments.Value() = True Then
                        Return Images.DigitalPost_Attachments
                    Else
                        Return Nothing
                    End If
                Else
                    If Not Attachments Is Nothing AndAlso Attachments.Count() > 0 Then
                        Return Enums.Images.DigitalPost_Attachments
                    Else
                        Return Nothing
                    End If
                End If
            End Get
        End Property

        ''' <summary>
        ''' Nothing means unknown and sends AttachmentsImage to the Attachments list. ToXml writes
        ''' "hA" only when a value is present.
        ''' </summary>
        Public Property HasAttachments As Boolean?
        Public Property Attachments_Image As Bitmap

        Public Property ShipmentType As ShipmentTypeEnum = ShipmentTypeEnum.Distribution
        ''' <summary>
        ''' Any value other than the two listed types, including both flags combined (3), yields
        ''' Nothing.
        ''' </summary>
        Public ReadOnly Property ShipmentTypeImage As Images
            Get
                Select Case ShipmentType
                    Case ShipmentTypeEnum.Distribution
                        Return Images.DigitalPost_ShipmentType_Distribution
                    Case ShipmentTypeEnum.SingleShipment
                        Return Images.DigitalPost_ShipmentType_SingleShipment
                    Case Else
                        Return Nothing
                End Select
            End Get
        End Property
        Public Property ShipmentType_Image As Bitmap

        Public Property DocumentStatusIdOnFinished As Integer = 0
        Public Property SenderSystemId As Integer = 0
        Public Property MessageTitle As String = String.Empty
        Public Property AcceptAnswer As Boolean = False
        ''' <summary>
        ''' SendToRecipientsOnly is the zero member, which is why ToXml compares this value against
        ''' 0.
        ''' </summary>
        Public Property SendToCCRecipientMode As SendToGuardiansOption = SendToGuardiansOption.SendToRecipientsOnly
        Public Property ArchiveDocuments As Boolean = False
        Public Property ContactListId As Integer = 0
        Public Property CaseMappingId As Integer = 0
        Public Property FolderName As String = String.Empty
        Public Property DocumentRegistrationId As Integer

        ''' <summary>
        ''' Like Created, the value is held in UTC. Nothing means no scheduled time and is not
        ''' written to XML.
        ''' </summary>
        Public Property DeliverOn As Date = Nothing
        Public Overloads Property DeliverOn_LocalTime As Date
            Get
                Return DeliverOn.ToLocalTime()
            End Get
            Set(value As Date)
                DeliverOn = value.ToUniversalTime()
            End Set
        End Property
        Public Property DistributionOutputAction As DistributionOutputActionEnum = DistributionOutputActionEnum.CreateAndSend
        ''' <summary>
        ''' CreateAndSend is the default and is left out of XML. Unknown values give an empty
        ''' string.
        ''' </summary>
        Public ReadOnly Property DistributionOutputActionString As String
            Get
                Select Case DistributionOutputAction
                    Case DistributionOutputActionEnum.CreateAndSend
                        Return Label.GetLabel("@general_createandsend")
                    Case DistributionOutputActionEnum.Create
                        Return Label.GetLabel("@general_create")
                    Case Else
                        Return ""
                End Select
            End Get
        End Property

        Public Property DocumentVersionId As Integer = 0

        Private _Messages As GartaNiaObjectList(Of Message)
        ''' <summary>
        ''' The getter never returns Nothing: assigning Nothing just makes the next read create a
        ''' fresh empty list.
        ''' </summary>
        Public Property Messages As GartaNiaObjectList(Of Message)
            Get
                If _Messages Is Nothing Then
                    _Messages = New GartaNiaObjectList(Of Message)
                End If

                Return _Messages
            End Get
            Set(value As GartaNiaObjectList(Of Message))
                _Messages = value
            End Set
        End Property

        Public Property IsRemoveExcessiveRecipientData As Boolean = False

        Public Property Attachments_Documents As New GartaNiaObjectList(Of Model.Nodes.Document)

      ''' <summary>
      ''' Id 0 marks an unsaved shipment. The same test stops the Attachments getter from going to
      ''' the provider.
      ''' </summary>
      Public ReadOnly Overrides Property IsNewObject As Boolean
         Get
            Return Id = 0
         End Get
      End Property

      Private _Attachments As GartaNiaObjectList(Of Attachment)
        ''' <summary>
        ''' The first read with Id &gt; 0 loads from the provider and caches the result. When Id is
        ''' 0, or the load returns Nothing, an empty list is cached instead. Assigning Nothing makes
        ''' the next read load again.
        ''' </summary>
        Public Property Attachments As GartaNiaObjectList(Of Attachment)
            Get
                If _Attachments Is Nothing AndAlso Id > 0 Then
                    _Attachments = Attachment.LoadByShipmentId(Me.Provider, Me.Id)
                End If
                If _Attachments Is Nothing Then _Attachments = New GartaNiaObjectList(Of Attachment)
                Return _Attachments
            End Get
            Set(value As GartaNiaObjectList(Of Attachment))
                _Attachments = value
            End Set
        End Property

        Public Property CommonReportId As Integer
        Public Property ErrorReportId As Integer
        Public Property PrintedReportId As Integer

        ''' <summary>
        ''' True when any message, or any of its direct GuardianMessages, is marked for printing
        ''' undelivered. Only one level of guardian messages is checked, and an empty Messages list
        ''' gives False.
        ''' </summary>
        Public ReadOnly Property AnyMessageForPrintUndelivered As Boolean
            Get
                Return Me.Messages.Any(Function(n As Message)
                                           If n.IsForPrintUndelivered = False Then
                                               Return n.GuardianMessages.Any(Function(m As Message)
                                                                                 Return m.IsForPrintUndelivered = True
                                                                             End Function)
                                           Else
                                               Return True
                                           End If
                                       End Function)
            End Get
        End Property

        ''' <summary>
        ''' Neither source document is written by ToXml, so both are lost in an XML round trip.
        ''' </summary>
        Public Property LetterMergeSource As Document
        Public Property SplitByCPRSource As Document

        ''' <summary>
        ''' The flags can combine, for example LetterMergeDistribution Or SplitByCPR = 3, stored as
        ''' "o"=3.
        ''' </summary>
        Public Property Options As OptionsEnum = OptionsEnum.NotSet

        Public Property UsePdfUa As Boolean

#End Region

#Region " ToXml / FromXml "
        ''' <summary>
        ''' Each attribute is written only when it differs from the property's default, so FromXml's
        ''' "If HasAttribute" checks restore the same state. The attribute keys here and in FromXml
        ''' must stay in step.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

            If Me.Id <> 0 Then SetAttribute(currentElement, "id", Me.Id)
            If Me.DocumentId <> 0 Then SetAttribute(currentElement, "dId", Me.DocumentId)
            If Not String.IsNullOrEmpty(Me.DocumentTitle) Then SetAttribute(currentElement, "dT", Me.DocumentTitle)
            ' Compares against Date.MinValue, so an unset Created adds no "c" attribute.
            If Me.Created <> Nothing Then SetAttribute(currentElement, "c", Me.Created)
            If Me.CreatedBy <> 0 Then SetAttribute(currentElement, "cBy", Me.CreatedBy)
            ' NotStarted is both the property default and what FromXml leaves when "s" is absent,
            ' so skipping it loses nothing.
            If Me.Status <> StatusEnum.NotStarted Then SetAttribute(currentElement, "s", CInt(Me.Status))
            If Me.ShipmentType <> ShipmentTypeEnum.Distribution Then SetAttribute(currentElement, "shT", CInt(Me.ShipmentType))
            If Me.DocumentStatusIdOnFinished <> 0 Then SetAttribute(currentElement, "sId", Me.DocumentStatusIdOnFinished)
            ' Only positive ids are written, unlike the <> 0 tests used for the other ids.
            If Me.SenderSystemId > 0 Then SetAttribute(currentElement, "ss", Me.SenderSystemId)
            If Not String.IsNullOrEmpty(Me.MessageTitle) Then SetAttribute(currentElement, "m", Me.MessageTitle)
            If Me.AcceptAnswer Then SetAttribute(currentElement, "aA", Me.AcceptAnswer)
            If Me.SendToCCRecipientMode <> 0 Then SetAttribute(currentElement, "sCC", CInt(Me.SendToCCRecipientMode))
            If Me.ArchiveDocuments Then SetAttribute(currentElement, "aD", Me.ArchiveDocuments)
            If Me.ContactListId <> 0 Then SetAttribute(currentElement, "cLI", Me.ContactListId)
            If Me.CaseMappingId <> 0 Then SetAttribute(currentElement, "mId", Me.CaseMappingId)
            If Me.DocumentRegistrationId <> 0 Then SetAttribute(currentElement, "drId", Me.DocumentRegistrationId)
            If Not String.IsNullOrEmpty(Me.FolderName) Then SetAttribute(currentElement, "fN", Me.FolderName)
            If Me.DeliverOn <> Nothing Then SetAttribute(currentElement, "d", Me.DeliverOn)
            If Me.DistributionOutputAction <> DistributionOutputActionEnum.CreateAndSend Then SetAttribute(currentElement, "dA", CInt(Me.DistributionOutputAction))
            If Me.DocumentVersionId <> 0 Then SetAttribute(currentElement, "dVId", Me.DocumentVersionId)
            ' Reading Attachments here may load them from the provider when Id > 0. They are
            ' written as a child element, not an attribute.
            If Me.Attachments IsNot Nothing AndAlso Me.Attachments.Count > 0 Then Me.Attachments.ToXml(currentElement, "attachments")

            ' The messages become one XML string stored inside the "r" attribute, which FromXml
            ' reads back with FromXmlString.
            If Me.Messages IsNot Nothing AndAlso Me.Messages.Count > 0 Then SetAttribute(currentElement, "r", Me.Messages.ToXmlString())

            If Me.CommonReportId <> 0 Then SetAttribute(currentElement, "cRId", Me.CommonReportId)
            If Me.ErrorReportId <> 0 Then SetAttribute(currentElement, "eRId", Me.ErrorReportId)
            If Me.PrintedReportId <> 0 Then SetAttribute(currentElement, "pRId", Me.PrintedReportId)

            If Not String.IsNullOrEmpty(Me.LastError) Then SetAttribute(currentElement, "lE", Me.LastError)
            ' Writes True or False. A missing "hA" leaves HasAttachments as Nothing on reading.
            If Me.HasAttachments.HasValue Then SetAttribute(currentElement, "hA", Me.HasAttachments)
            If Me.Options <> OptionsEnum.NotSet Then SetAttribute(currentElement, "o", CInt(Me.Options))

            If Me.UsePdfUa = True Then SetAttribute(currentElement, "pUa", True)

            Return currentElement
        End Function

        ''' <summary>
        ''' Rejects an element whose name is not "Shipment" with an ArgumentException. It builds
        ''' with New rather than Create, so CreatedBy stays 0 unless "cBy" is present.
        ''' </summary>
        Public Overloads Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As Shipment
            If currentElement.Name <> GetType(Shipment).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Shipment).Name, currentElement.Name))
            End If

            Dim newObject As New Shipment(provider)

            If currentElement.HasAttribute("id") Then newObject.Id = GetInteger(currentElement, "id")
            If currentElement.HasAttribute("dId") Then newObject.DocumentId = GetInteger(currentElement, "dId")
            If currentElement.HasAttribute("dT") Then newObject.DocumentTitle = GetString(currentElement, "dT")
            If currentElement.HasAttribute("c") Then newObject.Created = GetDate(currentElement, "c")
            If currentElement.HasAttribute("cBy") Then newObject.CreatedBy = GetInteger(currentElement, "cBy")
            ' Integers are converted to the enum implicitly, so any number is accepted, including
            ' combined flags such as 6.
            If currentElement.HasAttribute("s") Then newObject.Status = GetInteger(currentElement, "s")
            If currentElement.HasAttribute("shT") Then newObject.ShipmentType = GetInteger(currentElement, "shT")
            If currentElement.HasAttribute("sId") Then newObject.DocumentStatusIdOnFinished = GetInteger(currentElement, "sId")
            If currentElement.HasAttribute("ss") Then newObject.SenderSystemId = GetInteger(currentElement, "ss")
            If currentElement.HasAttribute("m") Then newObject.MessageTitle = GetString(currentElement, "m")
            If currentElement.HasAttribute("aA") Then newObject.AcceptAnswer = GetBoolean(currentElement, "aA")
            If currentElement.HasAttribute("sCC") Then newObject.SendToCCRecipientMode = GetInteger(currentElement, "sCC")
            If currentElement.HasAttribute("aD") Then newObject.ArchiveDocuments = GetBoolean(currentElement, "aD")
            If currentElement.HasAttribute("cLI") Then newObject.ContactListId = GetInteger(currentElement, "cLI")
            If currentElement.HasAttribute("mId") Then newObject.CaseMappingId = GetInteger(currentElement, "mId")
            If currentElement.HasAttribute("drId") Then newObject.DocumentRegistrationId = GetInteger(currentElement, "drId")
            If currentElement.HasAttribute("fN") Then newObject.FolderName = GetString(currentElement, "fN")
            If currentElement.HasAttribute("d") Then newObject.DeliverOn = GetDate(currentElement, "d")
            If currentElement.HasAttribute("dA") Then newObject.DistributionOutputAction = GetInteger(currentElement, "dA")
            If currentElement.HasAttribute("dVId") Then newObject.DocumentVersionId = GetInteger(currentElement, "dVId")
            ' The messages are rebuilt through provider.DigitalPostMessage from the string ToXml
            ' stored in "r".
            If currentElement.HasAttribute("r") Then newObject.Messages = GartaNiaObjectList(Of Message).FromXmlString(provider.DigitalPostMessage, GetString(currentElement, "r"))
            ' XmlElement's indexer returns the first child element with that name. Without one,
            ' Attachments keeps its lazy load by Id.
            If currentElement("attachments") IsNot Nothing Then newObject.Attachments = GartaNiaObjectList(Of Attachment).FromXml(provider.DigitalPostAttachment, currentElement, "attachments")
            If currentElement.HasAttribute("cRId") Then newObject.CommonReportId = GetInteger(currentElement, "cRId")
            If currentElement.HasAttribute("eRId") Then newObject.ErrorReportId = GetInteger(currentElement, "eRId")
            If currentElement.HasAttribute("pRId") Then newObject.PrintedReportId = GetInteger(currentElement, "pRId")
            If currentElement.HasAttribute("lE") Then newObject.LastError = GetString(currentElement, "lE")
            ' The nullable read keeps the three states ToXml distinguishes.
            If currentElement.HasAttribute("hA") Then newObject.HasAttachments = GetBooleanNullable(currentElement, "hA")
            If currentElement.HasAttribute("o") Then newObject.Options = GetInteger(currentElement, "o")
            If currentElement.HasAttribute("pUa") Then newObject.UsePdfUa = GetBoolean(currentElement, "pUa")

            Return newObject
        End Function
#End Region

      Private Sub RemoveExcessiveRecipientData()
         For Each m As Message In Me.Messages
         Next
      End Sub

        ''' <summary>
        ''' Builds a fresh Document for each attachment through Document.Create, copying number,
        ''' title and extension. It uses AttachmentDestinationDocumentId as the Id. Reading
        ''' Attachments may trigger the provider load, and no attachments give an empty list.
        ''' </summary>
        Public Function AttachmentsToNodeBaseList() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.Document)

            Dim nodeBaseList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.Document)()

            For Each currentAttachment As Attachment In Me.Attachments

                Dim attachmentBase As GartaNia.Fundamentals.Model.Nodes.Document = GartaNia.Fundamentals.Model.Nodes.Document.Create(Me.Provider)
                attachmentBase.DocumentNumber = currentAttachment.Number
                attachmentBase.Title = currentAttachment.Title
                attachmentBase.Extension = currentAttachment.Extension
                attachmentBase.Id = currentAttachment.AttachmentDestinationDocumentId

                nodeBaseList.Add(attachmentBase)
            Next

            Return nodeBaseList

        End Function

#Region " Summary "
        ''' <summary>
        ''' Counters for one shipment, converted to and from an XML string with XmlSerializer.
        ''' </summary>
        <Serializable()> _
        Public Structure Summary
            Public PreparedMessages As Integer
            Public SentMessages As Integer
            Public FailedMessages As Integer
            Public BusinessReceiptsReceived As Integer
            Public Function Serialize() As String
                Dim serializer As New Xml.Serialization.XmlSerializer(GetType(Shipment.Summary))
                Using sw As New StringWriter()
                    serializer.Serialize(sw, Me)
                    Return sw.ToString()
                End Using
            End Function
            ''' <summary>
            ''' XmlSerializer throws InvalidOperationException on text it cannot read. The Object it
            ''' returns is converted to Summary implicitly.
            ''' </summary>
            Public Shared Function Deserialize(serializedStruct As String) As Shipment.Summary
                Dim serializer As New Xml.Serialization.XmlSerializer(GetType(Shipment.Summary))
                Using sr As New StringReader(serializedStruct)
                    Return serializer.Deserialize(sr)
                End Using
            End Function
        End Structure

        ''' <summary>
        ''' A null or empty string from the provider gives a Summary with all counters at zero,
        ''' instead of calling Deserialize.
        ''' </summary>
        Public Shared Function LoadSummary(ByVal provider As Provider, ByVal shipmentId As Integer) As Summary
            CheckProvider(provider, "LoadSummary")
            Dim loadedSummary As New Summary()
            Dim summaryXml As String = provider.DigitalPostShipment.LoadSummary(shipmentId)
            If Not String.IsNullOrEmpty(summaryXml) Then loadedSummary = Summary.Deserialize(summaryXml)
            Return loadedSummary
        End Function
#End Region

        ''' <summary>
        ''' syncMessages goes to the provider unchanged. Only attachments already cached in
        ''' _Attachments are stamped with the returned id and saved, so an unread list is not loaded
        ''' just to be saved.
        ''' </summary>
        Public Function Save(ByVal syncMessages As Boolean) As Integer
            CheckProvider(Me.Provider, "Save")
            Dim result As Integer = Me.Provider.DigitalPostShipment.Save(Me, syncMessages)

            If Me._Attachments IsNot Nothing Then
                For Each currentAttachment As Attachment In Me._Attachments
                    currentAttachment.ShipmentId = result
                    currentAttachment.Save()
                Next
            End If

            Return result
        End Function

        ''' <summary>
        ''' shipmentId defaults to 0 and is passed to the provider as is.
        ''' </summary>
        Public Shared Sub MarkShipmentsAsCompleted(ByVal provider As Provider, Optional ByVal shipmentId As Integer = 0)
            CheckProvider(provider, "MarkShipmentsAsCompleted")
            provider.DigitalPostShipment.MarkShipmentsAsCompleted(shipmentId)
        End Sub

        ''' <summary>
        ''' Like the other Load methods, it only checks the provider and delegates the query.
        ''' </summary>
        Public Shared Function LoadBySearchQuery(ByVal provider As Provider, ByVal searchQuery As SearchQuery) As GartaNiaObjectList(Of Shipment)
            CheckProvider(provider, "LoadBySearchQuery")
            Return provider.DigitalPostShipment.LoadBySearchQuery(searchQuery)
        End Function

        ''' <summary>
        ''' Document, DocumentId and DocumentVersionId are set together, the version coming from the
        ''' document's active version. A Nothing argument throws at document.Id after Me.Document is
        ''' already cleared, and the event is then not raised.
        ''' </summary>
        Public Sub SetDocument(ByVal document As Document)
            Me.Document = document
            Me.DocumentId = document.Id
            Me.DocumentVersionId = document.ActiveVersion.Id

            RaiseEvent DocumentChanged()
        End Sub

        Public Shared Function LoadById(ByVal provider As Provider, ByVal id As Integer) As Shipment
            CheckProvider(provider, "LoadById")
            Return provider.DigitalPostShipment.LoadById(id)
        End Function

        Public Shared Function LoadByDocumentId(ByVal provider As Provider, ByVal documentId As Integer, ByVal options As OptionsEnum) As Shipment
            CheckProvider(provider, "LoadByDocumentId")
            Return provider.DigitalPostShipment.LoadByDocumentId(documentId, options)
        End Function

        Public Shared Function LoadByStatus(ByVal provider As Provider, ByVal status As Shipment.StatusEnum) As GartaNiaObjectList(Of Shipment)
            CheckProvider(provider, "LoadByStatus")
            Return provider.DigitalPostShipment.LoadByStatus(status)
        End Function

        ''' <summary>
        ''' Empty or Nothing gives False. Otherwise the extension gets a leading dot and ".ext;" is
        ''' searched without regard to case. "pptx" becomes ".pptx;", found at index 2, so False.
        ''' "pdf" becomes ".pdf;", not found, so True.
        ''' </summary>
        Public Shared Function IsAttachmentSupportedWithoutConversion(ByVal extension As String) As Boolean
            Dim result As Boolean = False
            If String.IsNullOrEmpty(extension) Then
                Return False
            End If


            If Not extension.StartsWith(".") Then
                extension = "." & extension
            End If

            If Shipment.SupportedAttachmentExtensionsWithConversion.IndexOf(extension & ";", StringComparison.OrdinalIgnoreCase) = -1 Then result = True

            Return result
        End Function

        ''' <summary>
        ''' The method name goes into the exception message to show which call lacked a provider.
        ''' </summary>
        Private Shared Sub CheckProvider(ByVal provider As Provider, ByVal nameOfMethod As String)
            If provider Is Nothing Then Throw New ArgumentNullException("provider is empty in " & nameOfMethod)
        End Sub

        ''' <summary>
        ''' Raised only by SetDocument, after all three document fields are updated.
        ''' </summary>
        Public Event DocumentChanged()

        ''' <summary>
        ''' Implicit values 0, 1 and 2 are stored as integers in "sCC", so reordering members
        ''' changes the meaning of saved data.
        ''' </summary>
        Public Enum SendToGuardiansOption
            SendToRecipientsOnly
            SendToRecipientsAndGuardians
            SendToGuardiansOnly
        End Enum

      ''' <summary>
      ''' Each main status is a distinct power of two. The aliases below reuse those values, so they
      ''' store, compare and map to images exactly like the members they name.
      ''' </summary>
      <Flags()>
      Public Enum StatusEnum
            <Label("@general_notstarted")> NotStarted = 1
            <Label("@general_running")> Running = 2
            <Label("@si_completed")> Completed = 4
            <Label("@DigitalMail_CompletedWithErrors")> CompletedWithErrors = 8
            <Label("@sign_voided")> Aborted = 16
            ' Further members that callers use, numbered after the last value in order of first use.
            FinishedProcessingDocuments = 32
            <Label("@general_running")> InProgress = Running
            <Label("@sign_voided")> Canceled = Aborted
            <Label("@DigitalMail_CompletedWithErrors")> FinishedWithErrors = CompletedWithErrors
            <Label("@si_completed")> ManuallyFinished = Completed
        End Enum

        ''' <summary>
        ''' NotSet is 0, the default that ToXml leaves out, and the other members are single bits.
        ''' </summary>
        <Flags()>
        Public Enum OptionsEnum
            NotSet = 0
            LetterMergeDistribution = 1
            SplitByCPR = 2
        End Enum

        ''' <summary>
        ''' Distribution is the default and is not written to XML. SingleShipment is stored as
        ''' "shT"=2.
        ''' </summary>
        <Flags()>
        Public Enum ShipmentTypeEnum
            Distribution = 1
            SingleShipment = 2
        End Enum

        ''' <summary>
        ''' Starts at 1, so a value of 0 matches no member and its label is an empty string.
        ''' </summary>
        Public Enum DistributionOutputActionEnum
            CreateAndSend = 1
            Create = 2
        End Enum
    End Class
End Namespace
