
Namespace Model.Alert
    ''' <summary>
    ''' An alert shown to a user about an event on a record (node type and record id). Each kind of
    ''' alert is a subclass that keeps its own data packed as XML in CustomData (PackXml/UnpackXml).
    ''' Written from the subclasses, the alert providers and their callers.
    ''' </summary>
    Partial Public MustInherit Class Alert
        Inherits GartaNiaObject

        Private _User As Users.User
        Private _EventUser As Users.User

        Protected Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#Region " Creation "

        ''' <summary>
        ''' Makes the subclass that belongs to the event type. An event type no subclass handles
        ''' throws NotSupportedException.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider, ByVal eventType As AlertEventType) As Alert
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Select Case eventType
                Case AlertEventType.AgendaInternalPublishedDocumentUpdated
                    Return AgendaInternalPublishedDocumentUpdatedAlert.Create(provider)
                Case AlertEventType.AgendaItemJournalized
                    Return AgendaItemJournalizedAlert.Create(provider)
                Case AlertEventType.GartaniaDrive
                    Return GartaniaDriveAlert.Create(provider)
                Case AlertEventType.Notification
                    Return AlertNotification.Create(provider)
                Case AlertEventType.SigningAlert
                    Return SigningAlert.Create(provider)
                Case AlertEventType.SystemAlert
                    Return SystemAlert.Create(provider)
                Case AlertEventType.UserExpirePassword
                    Return UserExpirePasswordAlert.Create(provider)
                Case Else
                    Throw New NotSupportedException(String.Format("Alert event type {0} is not supported", eventType))
            End Select
        End Function

#End Region

#Region " Properties "

        Public Property AlertId As Integer
        Public Property UserId As Integer
        Public Property EventNodeType As NodeType
        Public Property EventRecordId As Integer
        Public Property EventType As AlertEventType
        Public Property EventUserId As Integer
        Public Property Occurred As Date
        Public Property Expire As Date?
        Public Property ShowTime As Date?
        Public Property Completed As Date?
        Public Property Pinned As Boolean
        Public Property IsFromConversationControl As Boolean
        Public Property ListedByUser As Date?
        Public Property LinkFollowedByUser As Date?
        Public Property DeskTopAlert As Boolean
        Public Property MobileAlert As Boolean
        ''' <summary>
        ''' The subclass data as XML; PackXml fills it before a save, UnpackXml reads it after a load.
        ''' </summary>
        Public Property CustomData As String
        ''' <summary>
        ''' Set while an alert is being reactivated, so its save leaves ListedByUser alone.
        ''' </summary>
        Public Property ReactivateAlert As Boolean
        ''' <summary>
        ''' Where alerts of one type are grouped, the id of the first alert of the group and the
        ''' number of alerts in it.
        ''' </summary>
        Public Property FirstChildAlertId As Integer
        Public Property ChildItemsCount As Integer

        ''' <summary>
        ''' The user the alert is for, loaded by UserId on first read when loadIfNotLoaded is True.
        ''' </summary>
        Public Property User(Optional ByVal loadIfNotLoaded As Boolean = True) As Users.User
            Get
                If _User Is Nothing AndAlso loadIfNotLoaded AndAlso UserId > 0 AndAlso Provider IsNot Nothing Then
                    _User = Users.User.LoadById(Provider, UserId, False, False)
                End If
                Return _User
            End Get
            Set(ByVal value As Users.User)
                _User = value
            End Set
        End Property

        ''' <summary>
        ''' The user who caused the event, loaded by EventUserId on first read when loadIfNotLoaded
        ''' is True.
        ''' </summary>
        Public Property EventUser(Optional ByVal loadIfNotLoaded As Boolean = True) As Users.User
            Get
                If _EventUser Is Nothing AndAlso loadIfNotLoaded AndAlso EventUserId > 0 AndAlso Provider IsNot Nothing Then
                    _EventUser = Users.User.LoadById(Provider, EventUserId, False, False)
                End If
                Return _EventUser
            End Get
            Set(ByVal value As Users.User)
                _EventUser = value
            End Set
        End Property

        Public ReadOnly Property IsOccurredDateFilled As Boolean
            Get
                Return Occurred <> Date.MinValue
            End Get
        End Property

        Public ReadOnly Property IsExpireDateFilled As Boolean
            Get
                Return Expire.HasValue
            End Get
        End Property

        Public ReadOnly Property IsShowTimeDateFilled As Boolean
            Get
                Return ShowTime.HasValue
            End Get
        End Property

        Public ReadOnly Property IsCompletedDateFilled As Boolean
            Get
                Return Completed.HasValue
            End Get
        End Property

        Public ReadOnly Property IsListedByUserDateFilled As Boolean
            Get
                Return ListedByUser.HasValue
            End Get
        End Property

        Public ReadOnly Property IsLinkFollowedByUserDateFilled As Boolean
            Get
                Return LinkFollowedByUser.HasValue
            End Get
        End Property

        Public MustOverride ReadOnly Property Image As Images
        Public MustOverride ReadOnly Property AlertMessage As String

        Public Overridable ReadOnly Property AlertMessageBody As String
            Get
                Return String.Empty
            End Get
        End Property

        Public Overridable ReadOnly Property AlertMessageHeader As String
            Get
                Return String.Empty
            End Get
        End Property

#End Region

#Region " Behaviour "

        Public MustOverride Function IsFollowAllowed() As Boolean

        ''' <summary>
        ''' Writes the subclass data into CustomData.
        ''' </summary>
        Friend MustOverride Sub PackXml()

        ''' <summary>
        ''' Reads the subclass data from CustomData.
        ''' </summary>
        Friend MustOverride Sub UnpackXml()

        Public Function Save() As Integer
            Me.AlertId = Provider.Alert.Save(Me)
            Return Me.AlertId
        End Function

        Public Shared Function LoadById(ByVal provider As Provider, ByVal alertId As Integer) As Alert
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.Alert.LoadById(alertId)
        End Function

#End Region

#Region " Serialization "

        ''' <summary>
        ''' The element is named "Alert" whatever the subclass, so FromXml can read it back and make
        ''' the subclass from eventType.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As System.Xml.XmlElement = parentElement.OwnerDocument.CreateElement(GetType(Alert).Name)
            parentElement.AppendChild(element)
            PackXml()
            SetAttribute(element, "alertId", AlertId)
            SetAttribute(element, "userId", UserId)
            SetAttribute(element, "eventNodeType", CInt(EventNodeType))
            SetAttribute(element, "eventRecordId", EventRecordId)
            SetAttribute(element, "eventType", CInt(EventType))
            SetAttribute(element, "eventUserId", EventUserId)
            If IsOccurredDateFilled Then SetAttribute(element, "occurred", Occurred)
            If IsExpireDateFilled Then SetAttribute(element, "expire", Expire.Value)
            If IsShowTimeDateFilled Then SetAttribute(element, "showTime", ShowTime.Value)
            If IsCompletedDateFilled Then SetAttribute(element, "completed", Completed.Value)
            If IsListedByUserDateFilled Then SetAttribute(element, "listedByUser", ListedByUser.Value)
            If IsLinkFollowedByUserDateFilled Then SetAttribute(element, "linkFollowedByUser", LinkFollowedByUser.Value)
            SetAttribute(element, "pinned", Pinned)
            SetAttribute(element, "isFromConversationControl", IsFromConversationControl)
            SetAttribute(element, "deskTopAlert", DeskTopAlert)
            SetAttribute(element, "mobileAlert", MobileAlert)
            SetAttribute(element, "reactivateAlert", ReactivateAlert)
            SetAttribute(element, "firstChildAlertId", FirstChildAlertId)
            SetAttribute(element, "childItemsCount", ChildItemsCount)
            If Not String.IsNullOrEmpty(CustomData) Then SetAttribute(element, "customData", CustomData)
            Return element
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As Alert
            If currentElement Is Nothing Then Throw New ArgumentNullException("currentElement")
            Dim result As Alert = Create(provider, CType(GetInteger(currentElement, "eventType"), AlertEventType))
            result.AlertId = GetInteger(currentElement, "alertId")
            result.UserId = GetInteger(currentElement, "userId")
            result.EventNodeType = CType(GetInteger(currentElement, "eventNodeType"), NodeType)
            result.EventRecordId = GetInteger(currentElement, "eventRecordId")
            result.EventUserId = GetInteger(currentElement, "eventUserId")
            If currentElement.HasAttribute("occurred") Then result.Occurred = GetDate(currentElement, "occurred")
            If currentElement.HasAttribute("expire") Then result.Expire = GetDate(currentElement, "expire")
            If currentElement.HasAttribute("showTime") Then result.ShowTime = GetDate(currentElement, "showTime")
            If currentElement.HasAttribute("completed") Then result.Completed = GetDate(currentElement, "completed")
            If currentElement.HasAttribute("listedByUser") Then result.ListedByUser = GetDate(currentElement, "listedByUser")
            If currentElement.HasAttribute("linkFollowedByUser") Then result.LinkFollowedByUser = GetDate(currentElement, "linkFollowedByUser")
            result.Pinned = GetBoolean(currentElement, "pinned")
            result.IsFromConversationControl = GetBoolean(currentElement, "isFromConversationControl")
            result.DeskTopAlert = GetBoolean(currentElement, "deskTopAlert")
            result.MobileAlert = GetBoolean(currentElement, "mobileAlert")
            result.ReactivateAlert = GetBoolean(currentElement, "reactivateAlert")
            result.FirstChildAlertId = GetInteger(currentElement, "firstChildAlertId")
            result.ChildItemsCount = GetInteger(currentElement, "childItemsCount")
            If currentElement.HasAttribute("customData") Then
                result.CustomData = GetString(currentElement, "customData")
                result.UnpackXml()
            End If
            Return result
        End Function

#End Region

    End Class
End Namespace
