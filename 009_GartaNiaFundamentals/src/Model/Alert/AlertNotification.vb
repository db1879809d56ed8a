' Represents a notification alert whose message, body, icon and follow flag are stored as XML in
' the inherited CustomData string. PackXml writes those fields into an
' <object><TypeName/></object> fragment, and UnpackXml reads them back from the first child of
' that root. Values set through SetAlert, SetImage or the properties reach CustomData only after
' PackXml or UpdateCustomData runs. The alert can point at a record through the inherited
' EventRecordId and EventNodeType. NotificationObject loads that record lazily by node type, and
' AlertObjectIcon derives an icon from the same pair and caches it in a field.
Imports GartaNia.Fundamentals.Enums
Imports System.Xml
Namespace Model.Alert
    Public Class AlertNotification
        Inherits Alert

        Public Const MESSAGE_LENGTH As Integer = 500
        Public Const ALERT_EXPIRATION_DAYS As Integer = 30
        Public Const ALERT_FOR_ACTIVE_USERS_EXPIRATION_HOURS As Integer = 24

        Private _AlertMessageBody As String
        Private _AlertMessage As String
        Private _Image As Images = Images.Bell
        Private _Message As String
        Private _Body As String
        Private _IsFolowTypeLocate As Boolean
        Private _NotificationObject As GartaNiaObject
        Private _AlertObjectIcon As Images = Images.NotStarted

        ''' <summary>
        ''' Friend, so callers outside the assembly go through Create, which rejects a null
        ''' provider; the event type is fixed to Notification here.
        ''' </summary>
        Friend Sub New(ByVal provider As Provider)
            SetProvider(provider)
            EventType = Enums.AlertEventType.Notification
        End Sub

        Public Shared Function Create(ByVal provider As Provider) As AlertNotification
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New AlertNotification(provider)
        End Function

        Public Property Message As String
            Get
                Return _AlertMessage
            End Get
            Set(value As String)
                _AlertMessage = value
            End Set
        End Property

        Public Property Body As String
            Get
                Return _AlertMessageBody
            End Get
            Set(value As String)
                _AlertMessageBody = value
            End Set
        End Property

        Public Property IsFolowTypeLocate As Boolean
            Get
                Return _IsFolowTypeLocate
            End Get
            Set(value As Boolean)
                _IsFolowTypeLocate = value
            End Set
        End Property

        ''' <summary>
        ''' Default property taking a flag: with loadIfNotLoaded False it only returns what is
        ''' cached or was assigned. With True and a positive EventRecordId it loads the record by
        ''' EventNodeType and caches it. Node types not listed here, or a load that returns Nothing,
        ''' leave it Nothing, so a later call tries the load again.
        ''' </summary>
        Default Public Property NotificationObject(ByVal loadIfNotLoaded As Boolean) As GartaNiaObject
            Get
                If _NotificationObject Is Nothing AndAlso EventRecordId > 0 Then
                    If loadIfNotLoaded = True Then
                        Select Case EventNodeType
                            Case Enums.NodeType.Document
                                _NotificationObject = Document.LoadById(Provider, EventRecordId, False, False, False, False, False, False, False)
                            Case Enums.NodeType.File
                                _NotificationObject = File.LoadById(Provider, EventRecordId, False, False, True, True, False, False)
                            Case Enums.NodeType.Notification
                                _NotificationObject = Notification.Notification.LoadById(Provider, EventRecordId, False, False, False)
                            Case NodeType.LocalContact, NodeType.OnlineContact
                                _NotificationObject = AddressBook.Contact.LoadById(Provider, EventRecordId, False, False)
                        End Select
                    End If
                End If
                Return _NotificationObject
            End Get
            Set(value As GartaNiaObject)
                _NotificationObject = value
            End Set
        End Property

        Public Overrides ReadOnly Property Image As Enums.Images
            Get
                ' Image is recomputed from AlertObjectIcon on every read and stored in _Image, so
                ' reading it replaces any value from SetImage or UnpackXml, and that derived value
                ' is what a later PackXml saves.
                _Image = AlertObjectIcon
                Return _Image
            End Get
        End Property

        Public Property AlertObjectIcon As Enums.Images
            Get
                ' The icon is resolved only while none is cached (NotStarted) and a record id
                ' exists; with EventRecordId 0 or less the getter returns NotStarted. Once
                ' resolved, the icon stays until the setter changes it.
                If EventRecordId > 0 AndAlso _AlertObjectIcon = Images.NotStarted Then
                    Select Case EventNodeType
                        Case Enums.NodeType.Document
                            ' Loads the document through the default property so its own icon is
                            ' used, falling back to the generic Document icon when it can't be
                            ' loaded.
                            Dim doc As Document = NotificationObject(True)
                            If doc Is Nothing Then
                                _AlertObjectIcon = Images.Document
                            Else
                                _AlertObjectIcon = doc.Image
                            End If
                        Case Enums.NodeType.File
                            _AlertObjectIcon = Images.File
                        Case NodeType.LocalContact
                            _AlertObjectIcon = Images.ContactsLocal
                        Case NodeType.OnlineContact
                            _AlertObjectIcon = Images.ContactsOnline
                        Case NodeType.DocumentConverting
                            _AlertObjectIcon = Images.DocumentConverting
                        Case Else
                            _AlertObjectIcon = Images.Bell
                    End Select
                End If
                Return _AlertObjectIcon
            End Get
            Set(value As Enums.Images)
                _AlertObjectIcon = value
            End Set
        End Property

        Public Overrides ReadOnly Property AlertMessage As String
            Get
                Return _AlertMessage
            End Get
        End Property

        Public Overrides ReadOnly Property AlertMessageBody As String
            Get
                Return _AlertMessageBody
            End Get
        End Property

        Friend Overrides Sub PackXml()
            Dim xmlDoc As New Xml.XmlDocument
            Dim xRootElement As System.Xml.XmlElement = xmlDoc.CreateElement("object")
            ' The element name is the runtime type name; UnpackXml reads the first child of object
            ' without checking this name.
            Dim xUpgradeStatusElement As System.Xml.XmlElement = xRootElement.OwnerDocument.CreateElement(Me.GetType().Name)
            xRootElement.AppendChild(xUpgradeStatusElement)
            xmlDoc.AppendChild(xRootElement)

            ' Null or empty strings are left out rather than written as empty attributes; on
            ' unpack a missing attribute leaves the field unchanged.
            If Not String.IsNullOrEmpty(Me.Body) Then
                Me.SetAttribute(xUpgradeStatusElement, "alertMessageBody", _AlertMessageBody)
            End If

            If Not String.IsNullOrEmpty(Me.Message) Then
                Me.SetAttribute(xUpgradeStatusElement, "alertMessage", _AlertMessage)
            End If

            ' Bell is the field's initial value, so it is omitted here and comes back by default
            ' on unpack. Example: Message "Hi", an empty Body and Bell give one AlertNotification
            ' element inside <object> with only the alertMessage and isFolowTypeLocate attributes.
            If _Image <> Images.Bell Then
                Me.SetAttribute(xUpgradeStatusElement, "image", CType(_Image, Integer))
            End If

            Me.SetAttribute(xUpgradeStatusElement, "isFolowTypeLocate", Me.IsFolowTypeLocate)

            Me.CustomData = xmlDoc.OuterXml
        End Sub

        Friend Overrides Sub UnpackXml()
            Dim currentXmlElement As System.Xml.XmlElement
            Dim xmlDoc As New Xml.XmlDocument
            Dim xRootElement As System.Xml.XmlElement

            ' With no resolver, the parser does not fetch external entities or DTDs referenced by
            ' the stored text; LoadXml throws if CustomData is not well-formed XML.
            xmlDoc.XmlResolver = Nothing
            xmlDoc.LoadXml(Me.CustomData)

            xRootElement = TryCast(xmlDoc.SelectSingleNode("object"), System.Xml.XmlElement)
            ' Data wrapped in object uses its first child; otherwise the document element itself
            ' is read, so a bare element carrying the attributes also loads.
            If xRootElement IsNot Nothing AndAlso xRootElement.HasChildNodes AndAlso xRootElement.ChildNodes.Count > 0 Then
                currentXmlElement = TryCast(xRootElement.ChildNodes(0), System.Xml.XmlElement)
            Else
                currentXmlElement = TryCast(xmlDoc.SelectSingleNode("/*"), System.Xml.XmlElement)
            End If

            If currentXmlElement IsNot Nothing Then
                If currentXmlElement.HasAttribute("alertMessageBody") Then
                    _AlertMessageBody = SerializableObject.GetString(currentXmlElement, "alertMessageBody")
                End If
                If currentXmlElement.HasAttribute("alertMessage") Then
                    _AlertMessage = SerializableObject.GetString(currentXmlElement, "alertMessage")
                End If
                If currentXmlElement.HasAttribute("image") Then
                    _Image = CType(SerializableObject.GetInteger(currentXmlElement, "image"), Images)
                End If
                If currentXmlElement.HasAttribute("isFolowTypeLocate") Then
                    _IsFolowTypeLocate = SerializableObject.GetBoolean(currentXmlElement, "isFolowTypeLocate")
                End If
            End If
        End Sub

        Public Overrides Function IsFollowAllowed() As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Sets the stored strings directly, with no length checks; call UpdateCustomData
        ''' afterwards to write them to CustomData.
        ''' </summary>
        Public Sub SetAlert(ByVal alertMessageBody As String, ByVal alertMessage As String)
            _AlertMessageBody = alertMessageBody
            _AlertMessage = alertMessage
        End Sub

        Public Sub SetImage(ByVal image As Enums.Images)
            _Image = image
        End Sub

        ''' <summary>
        ''' Public entry point to the Friend PackXml, regenerating CustomData from the current
        ''' fields.
        ''' </summary>
        Public Sub UpdateCustomData()
            Me.PackXml()
        End Sub

    End Class
End Namespace
