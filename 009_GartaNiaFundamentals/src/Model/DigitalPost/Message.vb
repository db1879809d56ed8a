Imports System.Drawing
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.Part

Namespace Model.DigitalPost
    ''' <summary>
    ''' One digital post message to one recipient within a shipment. Guardian and CC copies are held
    ''' as child Message objects in GuardianMessages, and the whole graph round-trips through
    ''' ToXml/FromXml.
    ''' </summary>
    Public Class Message
        Inherits GartaNiaObject

        Public Const CONST_LetterMergeDistribution As String = "_LetterMergeDistribution" 'Only to be used for the ShipmentId

        <Flags()>
        Public Enum StatusEnum
            DocumentNotPrepared = 1 'Set on the Document, Or Document Conversion/Save to PDF fails And the Message Is thus Not retryable.
            DocumentConvertedToPDF = 2 ' Set on the Document, and Message Is retryable.
            ProcessedWithoutSending = 4 ' Set when recipient is not subscribed to NGDP. NOTE: Contains both cases where a NGDP No info is found, And when the NGDP No info does Not contain an id. That is, the N623 No is found, but not An ID. This means that the Person/Company has a No, but not an ID defined. The No And ID should always be paired.
            TechnicalReceiptReceived = 8
            BusinessReceiptReceived = 16
            Failed = 32
            Printed = 64 ' see BusinessReceiptReceived_RequiresAttention for more info.
            ReportCreated = 128
            BusinessReceiptReceived_RequiresAttention = 256 ' Occurs when a Business receipt is received with an error/ no response containing the error description is available. This status is thus used to signal that there is more to be learned from the Web/ Party/MeMo status check.
            Ignore = 512 'This is used to mark the next message in a multi-page recipient.
        End Enum

        Public Property Id As Integer = 0
        Public Property ContactId As Integer = 0
        ''' <summary>
        ''' This property should only be set/read through the SetContact() function and the ContactIdForArchiveLocation property. 
        ''' Leave any other use of this property to Distribution Archive.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property RelatedContactId As Integer = 0
        ''' <summary>
        ''' Falls back to ContactId when RelatedContactId is zero or negative.
        ''' </summary>
        Public ReadOnly Property ContactIdForArchiveLocation As Integer
            Get
                If RelatedContactId <= 0 Then
                    Return ContactId
                Else
                    Return RelatedContactId
                End If
            End Get
        End Property
        Public Property Contact As Contact
        ''' <summary>
        ''' ContactDisplay name may be altered after the message has been created. Is used for displaying the name of the contact at the time of creation. (Because contact may have changed name since)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ContactDisplayName As String = ""
        ''' <summary>
        ''' ContactPersonalNumber may be altered after the message has been created.  Is used for displaying the PersonalNumber of the contact at the time of creation. (Because contact may have changed PersonalNumber since)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ContactPersonalNumber As String = ""
        Public Property ContactOptions As Contact.OptionsEnum
        Public Property TableId As Enums.TableId
        Public Property RecipientSubscribed As Boolean = False
        Public Property SerializeAdditionalInfo As Boolean = False
        Public Property ShipmentId As Integer

        Public ReadOnly Property MessageIdForLetterMergeRecipient As String
            Get
                Return _MessageIdForLetterMergeRecipient
            End Get
        End Property
        'This setting does not need to be serialized, as the string is not used apart from being part of the message id. And this is set when the message is created.
        Public Sub SetMessageIdForLetterMergeRecipient(index As Integer)
            ' For example, personal number "ABC" with index 2 gives "ABC_2". FromXml does not
            ' restore this value, so it is Nothing on a loaded message until set again.
            _MessageIdForLetterMergeRecipient = ContactPersonalNumber & "_" & index.ToString
        End Sub
        Private _MessageIdForLetterMergeRecipient As String
        Public Property Pages As GartaNiaObjectList(Of Integer)
        Public Property Status As StatusEnum = StatusEnum.DocumentNotPrepared
        Public Property Status_Image As Bitmap

        Public ReadOnly Property StatusString As String
            Get
                Dim value As String = Nothing

                ' Select Case compares the whole value, so a combined flag value (for example 8 Or
                ' 64) matches no case and returns Nothing. Printed and ReportCreated also have no
                ' case and return Nothing.
                Select Case Me.Status
                    Case StatusEnum.DocumentNotPrepared
                        value = Fundamentals.Label.GetLabel("@General_ConvertingToPDF")
                    Case StatusEnum.DocumentConvertedToPDF
                        value = Fundamentals.Label.GetLabel("@General_ConvertedToPDF")
                    Case StatusEnum.ProcessedWithoutSending
                        value = Fundamentals.Label.GetLabel("@General_RecipientIsNotSubscribed")
                    Case StatusEnum.TechnicalReceiptReceived
                        value = Fundamentals.Label.GetLabel("@ngdp_sent")
                    Case StatusEnum.BusinessReceiptReceived
                        value = Fundamentals.Label.GetLabel("@General_TaskCompleted")
                    Case StatusEnum.Failed
                        value = Fundamentals.Label.GetLabel("@General_Failed")
                    Case StatusEnum.BusinessReceiptReceived_RequiresAttention 'Invalid is used to illustrate that a business receipt has been received but it is for a message which is no longer valid. such as having already received a business receipt. 
                        value = Fundamentals.Label.GetLabel("@General_Invalid")
                    Case StatusEnum.Ignore
                        value = Fundamentals.Label.GetLabel("@general_ignore")
                End Select

                Return value
            End Get
        End Property


        Public Property WardContactId As Integer = 0
        Public ReadOnly Property IsContactGuardian() As Boolean
            Get
                Return WardContactId > 0
            End Get
        End Property


        Public ReadOnly Property ContactImage As Enums.Images
            Get
                ' The guardian icon is used only for the person table. Non-person recipients
                ' always show the company icon, even as guardians.
                If Me.TableId = Enums.TableId.PartPersonTable Then
                    If IsContactGuardian Then
                        Return Images.Group32x32
                    Else
                        Return Enums.Images.Person32x32
                    End If
                Else
                    Return Enums.Images.Company32x32
                End If
            End Get
        End Property

        Public ReadOnly Property Contact_PersonalNumber As String
            Get
                ' Returns Nothing when Contact is Nothing or is neither Person nor Company.
                If TypeOf (Contact) Is Person Then
                    Return DirectCast(Contact, Person).CPR
                ElseIf TypeOf (Contact) Is Company Then
                    Return DirectCast(Contact, Company).CVR
                End If
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property Contact_CompanyName As String
            Get
                If TypeOf (Contact) Is Person Then
                    Return DirectCast(Contact, Person).CompanyName
                ElseIf TypeOf (Contact) Is Company Then
                    Return ""
                End If
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' This property is the actual external Id used when communicating with NGDP. It is created automatically when the Message is created, and should not be changed after that.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Const MessageUUID_MaxLength As Integer = 100
        Public Property MessageUUID As String = ""
        ''' <summary>
        ''' contains the shipmentId, together with the personal number. As when shipments are sent to NGDP, they handle each recipient separately. This is routed back to GartaNia as Message.MessageUUID
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Const TechnicalReceipt_MaxLength As Integer = 1000
        Public Property TechnicalReceipt As String = "" 'contains the raw response when sending a message to NGDP.

        Public Property RetryCount As Integer = 0
        'If LastError is Nothing or LastError.Id = 0 then this indicates there was no error connected to the Digitalpost Message (And thus not to the shipment)
        'If LastError.Id <> 0 and LastError.DebugInfoIsEmpty then this indicates that the Message is connected to the shipment was without sucess (or only partial success)
        'this is for example the case when some messages in a shipment was skipped due to them not having ngdp no/id's subscribing.
        'if LastError.DebugInfoIsEmpty = False then it indicates a more serious error has happened and the current input must be incorrect, or need changes.
        Public Property LastError As String = ""
        Public Property DocumentNumber As String = ""

        Public Property LastEdited As Date
        Public Property LastEdited_LocalTime As Date
            Get
                ' LastEdited holds UTC. A Date of Kind Unspecified passed to the setter is treated
                ' as local time by ToUniversalTime.
                Return LastEdited.ToLocalTime()
            End Get
            Set(value As Date)
                LastEdited = value.ToUniversalTime
            End Set
        End Property

        Public Property DocumentId As Integer
        Public Property DocumentTitle As String

        Public Const BusinessReceipt_MaxLength As Integer = 1000
        Public Property BusinessReceipt As String = String.Empty 'This is used as either the UUID of from the business receipt in order to recognize duplicates.

        Private ReadOnly Property Setting_EnableCCRecipient As Boolean
            Get
                ' DirectCast throws InvalidCastException if the setting's value is of another
                ' type.
                Dim value As BooleanValue = DirectCast(Settings.AllSettings(SettingEnum.EnableCCRecipient).Value, BooleanValue)
                Return value.Item(TypeSetting.UserSetting)
            End Get

        End Property

        Private ReadOnly Property Setting_CCRecipientContactPickerId As Integer
            Get
                Dim value As GartaNiaObjectListValue(Of FieldInfo) = DirectCast(Settings.AllSettings(SettingEnum.CCRecipientContactPicker).Value, GartaNiaObjectListValue(Of FieldInfo))

                Return value.Item(TypeSetting.UserSetting)
            End Get
        End Property
        ''' <summary>
        ''' The method name is put into the exception message to identify which call lacked a
        ''' provider.
        ''' </summary>
        Private Shared Sub CheckProvider(provider As Provider, nameOfMethod As String)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider is empty in " & nameOfMethod)
            End If
        End Sub
        Public _GuardianMessages As GartaNiaObjectList(Of Message)
        Public Property GuardianMessages As GartaNiaObjectList(Of Message)
            Get
                ' Lazily created, so the property never returns Nothing even though the public
                ' field may be Nothing.
                If _GuardianMessages Is Nothing Then
                    _GuardianMessages = New GartaNiaObjectList(Of Message)
                End If
                Return _GuardianMessages
            End Get
            Set(ByVal input As GartaNiaObjectList(Of Message))
                _GuardianMessages = input
            End Set
        End Property
        Public Property DistributionArchiveLocations As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.File)
        Public Property DistributionArchiveLocationId As Integer
            Get
                ' Exactly one found location wins over any stored id. Otherwise the stored id is
                ' used, or 0 when none was set, so a set value is hidden while exactly one
                ' location is present.
                If DistributionArchiveLocations IsNot Nothing AndAlso DistributionArchiveLocations.Count = 1 Then
                    Return DistributionArchiveLocations(0).Id
                ElseIf _DistributionArchiveLocationId.HasValue Then
                    Return _DistributionArchiveLocationId.Value
                End If

                Return 0
            End Get
            Set(value As Integer)
                _DistributionArchiveLocationId = value
            End Set
        End Property
        ''' <summary>
        ''' Returns "" when nothing was looked up, the title when exactly one location matched, and
        ''' "-" for zero or several.
        ''' </summary>
        Public ReadOnly Property DistributionArchiveLocationString As String
            Get
                If DistributionArchiveLocations Is Nothing Then
                    Return ""
                End If

                If DistributionArchiveLocations.Count = 1 Then
                    Return DistributionArchiveLocations(0).Title
                Else
                    Return "-"
                End If
            End Get
        End Property

        Public Property DistributionArchiveLocationTitle As String
        ''' <summary>
        ''' No lookup (Nothing) counts as valid. Zero or several matching locations count as
        ''' invalid.
        ''' </summary>
        Public ReadOnly Property DistributionArchiveLocationValidated As Boolean
            Get
                If DistributionArchiveLocations Is Nothing Then
                    Return True
                End If

                If DistributionArchiveLocations.Count = 1 Then
                    Return True
                Else
                    Return False
                End If
            End Get

        End Property


        Private _DistributionArchiveLocationId As Integer?

        Public ReadOnly Property RecipientTypeString As String
            Get
                If IsContactGuardian Then
                    Return Label.GetLabel("@DM_Guardian")
                Else
                    Return Label.GetLabel("@si_recipient")
                End If
            End Get
        End Property

        Public Property DocumentPrinted As Boolean = False

        Public ReadOnly Property DocumentPrintedImage As Images
            Get
                If DocumentPrinted Then
                    Return Enums.Images.Printer16
                Else
                    Return Enums.Images.Empty
                End If
            End Get
        End Property

        Public Property Shipment As Shipment = Nothing
        Public Property Document As Document = Nothing

        Public Overrides ReadOnly Property IsNewObject As Boolean
            Get
                Return Id = 0
            End Get
        End Property

        Public ReadOnly Property SubscriptionValidated As Boolean
            Get
                Return RecipientSubscribed
            End Get

        End Property

        Public ReadOnly Property ValidatedForWarningShow As Boolean
            Get
                If Me.IsContactGuardian = False Then
                    Return SubscriptionValidated AndAlso DistributionArchiveLocationValidated
                Else
                    Return SubscriptionValidated
                End If
            End Get
        End Property

        Public ReadOnly Property ValidatedForShipmentStart As Boolean
            Get
                'The subscription status is not validated for startup as it may affect recipients scheduled for a later date. 
                'And will thus be validated through the latest status information just before sending.
                If Me.IsContactGuardian = False Then
                    Return DistributionArchiveLocationValidated
                Else
                    Return True
                End If
            End Get
        End Property


        ''' <summary>
        ''' The archive location check is tested before subscription, so a location problem hides a
        ''' subscription warning. ValidatedForWarningShowText uses the same order and both must stay
        ''' in step.
        ''' </summary>
        Public ReadOnly Property ValidatedForWarningShowImage As Enums.Images
            Get
                If Me.IsContactGuardian = False Then
                    If DistributionArchiveLocationValidated = False Then
                        Return Enums.Images.GlobePoint24
                    ElseIf SubscriptionValidated = False Then
                        Return Enums.Images.Warning16
                    Else
                        Return Enums.Images.Empty
                    End If
                Else
                    If SubscriptionValidated = False Then
                        Return Enums.Images.Warning16
                    Else
                        Return Enums.Images.Empty
                    End If
                End If
            End Get
        End Property

        Public ReadOnly Property ValidatedForWarningShowText As String
            Get
                If Me.IsContactGuardian = False Then
                    If DistributionArchiveLocationValidated = False Then
                        If DistributionArchiveLocations Is Nothing OrElse DistributionArchiveLocations.Count = 1 Then
                            Return Nothing
                        ElseIf DistributionArchiveLocations.Count = 0 Then
                            Return Label.GetLabel("@DistributionArchive_NoMatchingCasesFound")
                        ElseIf DistributionArchiveLocations.Count > 1 Then
                            Return Label.GetLabel("@DistributionArchive_MoreThanOneCaseFound")
                        End If
                    ElseIf SubscriptionValidated = False Then
                        Return Label.GetLabel("@ngdp_RecipientNotSubscribed")
                    Else
                        Return Nothing
                    End If
                Else
                    If SubscriptionValidated = False Then
                        Return Label.GetLabel("@ngdp_GuardianNotSubscribed")
                    Else
                        Return Nothing
                    End If
                End If
                Return Nothing
            End Get
        End Property

        Public Property ContentBase64 As String

        Public ReadOnly Property IsForPrintUndelivered As Boolean
            Get
                ' This is an exact match like StatusString, so a status that combines one of these
                ' flags with another returns False.
                Select Case Me.Status
                    Case StatusEnum.ProcessedWithoutSending,
                         StatusEnum.Failed,
                         StatusEnum.BusinessReceiptReceived_RequiresAttention

                        Return True
                    Case Else
                        Return False
                End Select
            End Get
        End Property

        Public ReadOnly Property GetPageCountLabel As String
            Get
                ' Throws NullReferenceException when Pages is Nothing. DisplayName checks Pages
                ' before calling this.
                Dim pageCount As Integer = Me.Pages.Count

                Dim pageText As String
                If pageCount = 1 Then
                    pageText = Fundamentals.Label.GetLabel("@sign_page").ToLower
                Else
                    pageText = Fundamentals.Label.GetLabel("@sign_pages").ToLower
                End If

                ' For example, 3 pages gives "3" followed by the lower-cased "@sign_pages" label.
                Return String.Format("{0} {1}", pageCount.ToString, pageText)
            End Get
        End Property


        Public Property Occurance As Integer = 0
        Public ReadOnly Property DisplayName As String
            Get
                If Pages Is Nothing OrElse Pages.Count = 0 Then
                    Return ContactDisplayName
                Else
                    Dim displayedContactName As String
                    ' Occurance 0 or 1 adds no suffix. For example, Occurance 3 gives "Name#3 - 3
                    ' pages".
                    If Me.Occurance >= 2 Then
                        displayedContactName = String.Format("{0}#{1}", Me.ContactDisplayName, Me.Occurance.ToString)
                    Else
                        displayedContactName = Me.ContactDisplayName
                    End If

                    Return String.Format("{0} - {1}", displayedContactName, GetPageCountLabel)
                End If
            End Get
        End Property


        Public Sub New(provider As Provider)
            MyBase.New(provider)
            ' Format "D" gives a 36-character GUID, within MessageUUID_MaxLength. FromXml
            ' overwrites it when "msgUID" is stored.
            MessageUUID = System.Guid.NewGuid.ToString("D") 'Creates the id immediately upon instantiation.
        End Sub
        Public Shared Function Create(provider As Provider) As Message
            Return New Message(provider)
        End Function


        ''' <summary>
        ''' Most attributes are written only when they differ from the default. FromXml leaves the
        ''' default when an attribute is absent, so both methods must change together when a default
        ''' changes.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            If Me.Id <> 0 Then SetAttribute(element, "id", Me.Id)

            If Me.ContactId <> 0 Then SetAttribute(element, "cId", Me.ContactId)
            If Me.ShipmentId > 0 Then SetAttribute(element, "shId", Me.ShipmentId)

            If Not String.IsNullOrEmpty(Me.MessageUUID) Then SetAttribute(element, "msgUID", Me.MessageUUID)

            ' DocumentNotPrepared is the constructor default, so it is omitted here and restored
            ' by default on load.
            If Not Me.Status = StatusEnum.DocumentNotPrepared Then SetAttribute(element, "s", CInt(Me.Status))

            ' Reading GuardianMessages creates an empty list as a side effect. Guardian messages
            ' are nested as an XML string inside the "gM" attribute.
            If Me.GuardianMessages IsNot Nothing AndAlso Me.GuardianMessages.Count > 0 Then SetAttribute(element, "gM", Me.GuardianMessages.ToXmlString())

            If Me.WardContactId <> 0 Then SetAttribute(element, "wId", Me.WardContactId)

            'These additional info is serialized in the Contact within Give Access, however within Distribution Archive the contact is not connected to the Message (Part within the Document) and thus is the Message to be kept on its own.
            'As this is only required for Distribution Archive and CC-settings, this is not set in order not to replace the more efficient serialization of it in the Contact, wherever it is detched. (The link to the Contact from the message is served through Part within the Document)
            If Me.SerializeAdditionalInfo = True Then
                If Not String.IsNullOrEmpty(Me.ContactDisplayName) Then SetAttribute(element, "cDN", ContactDisplayName)
                If Not String.IsNullOrEmpty(Me.ContactPersonalNumber) Then SetAttribute(element, "cPN", Me.ContactPersonalNumber)
                ' Under SerializeAdditionalInfo these two are written even when zero, unlike the
                ' other fields.
                SetAttribute(element, "cOp", CInt(Me.ContactOptions))
                SetAttribute(element, "tId", CInt(Me.TableId))
            End If

            If Me.DocumentPrinted Then SetAttribute(element, "dP", Me.DocumentPrinted)
            ' This getter may return the id of the single found location. On load it is written
            ' back into the stored id, not into the location list.
            If Me.DistributionArchiveLocationId > 0 Then SetAttribute(element, "locId", Me.DistributionArchiveLocationId)
            If Not String.IsNullOrEmpty(LastError) Then SetAttribute(element, "err", Me.LastError)

            ' These two are always written because FromXml reads them without checking
            ' HasAttribute.
            SetAttribute(element, "lastEdited", Me.LastEdited)
            SetAttribute(element, "recipientSubscribed", Me.RecipientSubscribed)

            If Me.DocumentId > 0 Then SetAttribute(element, "dI", DocumentId)
            If Not String.IsNullOrEmpty(Me.DocumentTitle) Then SetAttribute(element, "dT", Me.DocumentTitle)


            If Not String.IsNullOrEmpty(Me.TechnicalReceipt) Then SetAttribute(element, "tR", Me.TechnicalReceipt)
            If Not String.IsNullOrEmpty(Me.BusinessReceipt) Then SetAttribute(element, "bR", Me.BusinessReceipt)

            If Me.Pages IsNot Nothing AndAlso Me.Pages.Count > 0 Then
                ' For example, pages {1, 2, 5} are stored as "1;2;5".
                SetAttribute(element, "p", String.Join(";", Me.Pages))
            End If
            If Me.Occurance <> 0 Then SetAttribute(element, "o", Me.Occurance)

            Return element
        End Function

        ''' <summary>
        ''' Creating the instance generates a fresh MessageUUID. If "msgUID" is absent, the loaded
        ''' message keeps that new GUID rather than an empty value.
        ''' </summary>
        Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As Message
            ' The element name must equal the class name "Message", otherwise ArgumentException is
            ' thrown.
            If currentElement.Name <> GetType(Message).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Message).Name, currentElement.Name))

            Dim value As New Message(provider)

            If currentElement.HasAttribute("id") Then value.Id = SerializableObject.GetInteger(currentElement, "id")

            If currentElement.HasAttribute("cId") Then value.ContactId = SerializableObject.GetInteger(currentElement, "cId")
            If currentElement.HasAttribute("shId") Then value.ShipmentId = SerializableObject.GetInteger(currentElement, "shId")

            If currentElement.HasAttribute("msgUID") Then value.MessageUUID = SerializableObject.GetString(currentElement, "msgUID")

            If currentElement.HasAttribute("s") Then value.Status = CType(SerializableObject.GetInteger(currentElement, "s"), StatusEnum)

            ' provider must not be Nothing when "gM" is present, because
            ' provider.DigitalPostMessage is dereferenced here.
            If currentElement.HasAttribute("gM") Then value.GuardianMessages = GartaNiaObjectList(Of Message).FromXmlString(provider.DigitalPostMessage, SerializableObject.GetString(currentElement, "gM"))

            If currentElement.HasAttribute("wId") Then value.WardContactId = SerializableObject.GetInteger(currentElement, "wId")

            If currentElement.HasAttribute("cDN") Then value.ContactDisplayName = SerializableObject.GetString(currentElement, "cDN")
            If currentElement.HasAttribute("cPN") Then value.ContactPersonalNumber = SerializableObject.GetString(currentElement, "cPN")
            If currentElement.HasAttribute("cOp") Then value.ContactOptions = CType(SerializableObject.GetInteger(currentElement, "cOp"), Contact.OptionsEnum)
            If currentElement.HasAttribute("tId") Then value.TableId = CType(SerializableObject.GetInteger(currentElement, "tId"), Enums.TableId)

            If currentElement.HasAttribute("dP") Then value.DocumentPrinted = SerializableObject.GetBoolean(currentElement, "dP")
            ' The backing field is set directly. When DistributionArchiveLocations later holds
            ' exactly one entry, that entry's id takes precedence on read.
            If currentElement.HasAttribute("locId") Then value._DistributionArchiveLocationId = SerializableObject.GetInteger(currentElement, "locId")
            If currentElement.HasAttribute("err") Then value.LastError = SerializableObject.GetString(currentElement, "err")

            value.LastEdited = SerializableObject.GetDate(currentElement, "lastEdited")
            value.RecipientSubscribed = SerializableObject.GetBoolean(currentElement, "recipientSubscribed")

            If currentElement.HasAttribute("dI") Then value.DocumentId = SerializableObject.GetInteger(currentElement, "dI")
            If currentElement.HasAttribute("dT") Then value.DocumentTitle = SerializableObject.GetString(currentElement, "dT")

            If currentElement.HasAttribute("tR") Then value.TechnicalReceipt = SerializableObject.GetString(currentElement, "tR")
            If currentElement.HasAttribute("bR") Then value.BusinessReceipt = SerializableObject.GetString(currentElement, "bR")

            ' Empty segments are dropped. A non-numeric segment makes Integer.Parse throw
            ' FormatException.
            If currentElement.HasAttribute("p") Then value.Pages = New GartaNiaObjectList(Of Integer)(SerializableObject.GetString(currentElement, "p").Split(";".ToCharArray, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) Integer.Parse(s)).ToList())
            If currentElement.HasAttribute("o") Then value.Occurance = SerializableObject.GetInteger(currentElement, "o")

            Return value
        End Function

        Public Shared Sub Retry(provider As Provider, messageId As Integer)
            ' Throws ArgumentNullException before the provider is used.
            CheckProvider(provider, "Retry")
            provider.DigitalPostMessage.Retry(messageId)
        End Sub
        Public Shared Sub RetryErrored(provider As Provider, shipmentId As Integer)
            CheckProvider(provider, "RetryErrored")
            provider.DigitalPostMessage.RetryErrored(shipmentId)
        End Sub

        Public Function Save() As Integer
            CheckProvider(Me.Provider, "Save")
            Return Provider.DigitalPostMessage.Save(Me)
        End Function


        Public Sub Delete()
            CheckProvider(Me.Provider, "Delete")
            Me.Provider.DigitalPostMessage.Delete(Me.Id)
        End Sub

        Public Shared Function LoadByEmptyBusinessReceipts(provider As Provider, shipmentId As Integer) As GartaNiaObjectList(Of Message)
            Return provider.DigitalPostMessage.LoadByEmptyBusinessReceipts(shipmentId)
        End Function

        Public Shared Sub UpdateBusinessReceipt(provider As Provider, receiptStates As GartaNiaObjectList(Of BusinessReceiptStates))
            provider.DigitalPostMessage.UpdateBusinessReceipt(receiptStates)
        End Sub


        Public Shared Function LoadAllByShipmentId(provider As Provider, shipmentId As Integer) As GartaNiaObjectList(Of Message)
            Return provider.DigitalPostMessage.LoadAllByShipmentId(shipmentId)
        End Function

        Public Shared Function LoadById(provider As Provider, id As Integer) As Message
            Return provider.DigitalPostMessage.LoadById(id)
        End Function

        Public Shared Function LoadByStatus(provider As Provider, statusPattern As StatusEnum) As GartaNiaObjectList(Of Message)
            CheckProvider(provider, "LoadNotSentMessages")
            Return Nothing
        End Function

        ''' <summary>
        ''' Me.Contact must be assigned before ContactPersonalNumber is read, because
        ''' Contact_PersonalNumber takes the number from Me.Contact rather than from newContact. A
        ''' Nothing newContact throws NullReferenceException.
        ''' </summary>
        Public Sub SetContact(newContact As Contact, isGuardian As Boolean)
            Me.Contact = newContact
            Me.ContactId = newContact.ContactId
            Me.ContactDisplayName = newContact.DisplayName
            Me.ContactPersonalNumber = Contact_PersonalNumber
            Me.TableId = newContact.TableId
            Me.Pages = newContact.Pages
            Me.Occurance = newContact.Occurance

            ' Only a boxed Integer Tag is taken. Any other Tag leaves RelatedContactId at its
            ' previous value rather than resetting it.
            If Not newContact.Tag Is Nothing AndAlso TypeOf newContact.Tag Is Integer Then
                Me.RelatedContactId = CInt(newContact.Tag)
            End If

            ' CC copies are created only for a non-guardian call. Each copy calls SetContact with
            ' isGuardian True, so the fan-out stops after one level and ContactChanged is raised
            ' only for the primary recipient.
            If isGuardian = False Then
                'Set for sending to CC recipient

                If Setting_EnableCCRecipient Then

                    Dim recipients As New GartaNiaObjectList(Of Part.Part)
                    ' Only parts whose FormFieldId equals the configured CC contact picker field
                    ' become CC recipients.
                    recipients.AddRange((From item In newContact.Parts(False) Where item.FormFieldId = Setting_CCRecipientContactPickerId Select item))

                    For Each ccRecipient In recipients
                        Dim recipientContact As Contact = Contact.ConvertPartToContact(Me.Provider, ccRecipient, Nothing, True)
                        Dim newMessage As Message = Message.Create(Me.Provider)
                        newMessage.SetContact(recipientContact, True)
                        ' This is assigned after SetContact so that the copy's IsContactGuardian
                        ' becomes True. A ContactId of zero or less would leave it counted as a
                        ' primary recipient.
                        newMessage.WardContactId = newContact.ContactId

                        'As the message is added to the list of Guardian messages on each message that needs to be sent to that guardian (including the current def. Recipient, if he is the guardian of that ward (Ward is CC recipient or def. message recipient)
                        'And list of guardian messages needs to be checked for if the guardian is already entered. In order to avoid none necessary saves of them and the need to reload in order to remove from the GartaNiaListTableControl.
                        If (From n In GuardianMessages Where n.ContactPersonalNumber = newMessage.ContactPersonalNumber).Any Then
                            For i As Integer = 0 To GuardianMessages.Count - 1
                                If GuardianMessages(i).ContactPersonalNumber = newMessage.ContactPersonalNumber Then
                                    GuardianMessages(i) = newMessage
                                    Exit For
                                End If
                            Next

                        Else
                            Me.GuardianMessages.Add(newMessage)
                        End If

                    Next

                End If

                RaiseEvent ContactChanged()
            End If

        End Sub

        Public Shared Function LoadByDocumentId(provider As Provider, documentId As Integer) As Message
            CheckProvider(provider, "LoadByDocumentId")
            Return provider.DigitalPostMessage.LoadByDocumentId(documentId)
        End Function
        Public Event ContactChanged()
    End Class
End Namespace
