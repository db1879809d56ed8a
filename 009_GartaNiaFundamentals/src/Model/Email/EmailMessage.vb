Imports System.Xml

Namespace Model.Email
  ''' <summary>
  ''' Queued outgoing email. Each constructor default is also the value ToXml leaves out and FromXml
  ''' falls back to, so a default and its omission test must change together.
  ''' </summary>
  Public Class EmailMessage : Inherits GartaNiaObject

#Region "Constants"
    ''' <summary>
    ''' For commnad object Workflow the priority value is 1 (used by DNWE)
    ''' Check if the priority value can be changed.
    ''' </summary>
    ''' <remarks></remarks>
    Public Const CONST_DNWE_PASSWORD_RESET_PRIORITY_VALUE As Integer = 1

    ''' <summary>
    ''' For commnad object WebAPI the priority value is 10 (used by DNWE)
    ''' </summary>
    ''' <remarks></remarks>
    Public Const CONST_WEB_API_PRIORITY_VALUE As Integer = 10

    ''' <summary>
    ''' For commnad object TestMessage the priority value is 20 (used by global setting and DNWE)
    ''' </summary>
    ''' <remarks></remarks>
    Public Const CONST_TEST_MESSAGE_PRIORITY_VALUE As Integer = 20

    ''' <summary>
    ''' For commnad object NotificationService the priority value is 30 (used by NotificationService)
    ''' Check if the priority value can be changed.
    ''' </summary>
    ''' <remarks></remarks>
    Public Const CONST_NOTIFICATION_SEND_WARNING_PRIORITY_VALUE As Integer = 30

    ''' <summary>
    ''' For commnad object NotificationService the priority value is 40 (used by NotificationService)
    ''' </summary>
    ''' <remarks></remarks>
    Public Const CONST_NOTIFICATION_PRIORITY_VALUE As Integer = 40

    ''' <summary>
    ''' For commnad object DNWE the priority value is 40 (used by DNWE)
    ''' </summary>
    ''' <remarks></remarks>
    Public Const CONST_DNWE_NOTIFICATION_PRIORITY_VALUE As Integer = 40


    ''' <summary>
    ''' For commnad object EBoks Status the priority value is 40 (used by DNWE)
    ''' </summary>
    ''' <remarks></remarks>
    Public Const CONST_EBOKS_STATUS_NOTIFICATION As Integer = 40

    ''' <summary>
    ''' For commnad object NotificationService the priority value is 50 (used by NotificationService)
    ''' </summary>
    ''' <remarks></remarks>
    Public Const CONST_NOTIFICATION_BLOCKED_USER_OR_IPADDRESS_PRIORITY_VALUE As Integer = 50

    ''' <summary>
    ''' For commnad object GartaNia Storage Manager - product module
    ''' </summary>
    ''' <remarks></remarks>
    Public Const CONST_NOTIFICATION_LOW_DOCUMENTSTOREDISKSPACE_PRIORITY As Integer = 30

    ''' <summary>
    ''' For commnad object Digital Post with
    ''' </summary>
    ''' <remarks></remarks>
    Public Const CONST_DIGITAL_POST_COMPLETED_VALUE As Integer = 40

    ''' <summary>
    ''' For commnad object EmailMessage Maillist send DNO
    ''' </summary>
    ''' <remarks></remarks>
    Public Const CONST_MAILLIST_SEND_DNO As Integer = 40

    ''' <summary>
    ''' Uses the same scale as the priority constants above. Several constants share 30 or 40, so a
    ''' value does not identify a single caller.
    ''' </summary>
    Public Const CONST_CONVERSATION_MENTIONED_USERS As Integer = 30

    ''' <summary>
    ''' For commnad object EmailMessage Maillist send DNO. Email sent at arrival
    ''' </summary>
    ''' <remarks></remarks>
    Public Const CONST_MAILLIST_NOTIFICATION_AT_ARRIVAL As Integer = 40

#End Region

#Region "Constructors and Factory Methods"
    ''' <summary>
    ''' Constructor for EmailMessage
    ''' </summary>
    ''' <param name="provider"></param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
      ' DateTime.MinValue marks "not set". ToXml skips it, and the display property returns an
      ' empty string for it.
      Me.Created = DateTime.MinValue
      Me.To = ""
      Me.Subject = ""
      Me.Body = ""
      Me.LastAttemptDate = DateTime.MinValue
      Me.Sent = False
      Me.LastError = ""
      Me.ErrorCount = 0
      ' ToXml omits priority when it is 1, so FromXml relies on this default to restore it.
      ' Changing one without the other alters round-tripped priorities.
      Me.Priority = 1
      Me._IsBodyHtml = False
      Me.Scheduled = False
      Me.ScheduledDate = DateTime.MinValue
      ' None is also the value ToXml omits, so an element without detailsType reads back as None.
      Me.DetailsType = EmailDetailsType.None
    End Sub

    ''' <summary>
    ''' Factory method for EmailMessage
    ''' </summary>
    ''' <param name="provider"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Create(ByVal provider As Provider) As EmailMessage
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return New EmailMessage(provider)
    End Function
#End Region

#Region "Properties"
    ''' <summary>
    ''' Primary key EmailMessageId
    ''' </summary>
    ''' <remarks></remarks>
    Private _EmailMessageId As Integer
    Public Property EmailMessageId() As Integer
      Get
        Return Me._EmailMessageId
      End Get
      Set(ByVal Value As Integer)
        Me._EmailMessageId = Value
      End Set
    End Property

    ''' <summary>
    ''' Created
    ''' </summary>
    ''' <remarks></remarks>
    Private _Created As Date
    Public Property Created() As Date
      Get
        Return Me._Created
      End Get
      Set(ByVal Value As Date)
        Me._Created = Value
      End Set
    End Property
    ''' <summary>
    ''' Created is kept in UTC, and this pair converts at the edges. A value whose Kind is
    ''' Unspecified is taken as UTC by the getter and as local by the setter.
    ''' </summary>
    Public Property Created_LocalTime() As Date
      Get
        Return Created.ToLocalTime()
      End Get
      Set(ByVal Value As Date)
        Created = Value.ToUniversalTime()
      End Set
    End Property
    Public ReadOnly Property Created_LocalTime_Display() As String
      Get
        ' Comparing a Date with Nothing compares it with DateTime.MinValue, the "not set" value
        ' from the constructor.
        If Me.Created = Nothing Then
          Return ""
        Else
          Return Created_LocalTime.ToShortDateString() & " " & Created_LocalTime.ToShortTimeString()
        End If
      End Get
    End Property

    ''' <summary>
    ''' CallerId
    ''' </summary>
    ''' <remarks></remarks>
    Private _CallerId As Caller
    Public Property CallerId() As Caller
      Get
        Return Me._CallerId
      End Get
      Set(ByVal Value As Caller)
        Me._CallerId = Value
      End Set
    End Property

    ''' <summary>
    ''' To
    ''' </summary>
    ''' <remarks></remarks>
    Private _To As String
    Public Property [To]() As String
      Get
        Return Me._To
      End Get
      Set(ByVal Value As String)
        Me._To = Value
      End Set
    End Property

    ''' <summary>
    ''' Subject
    ''' </summary>
    ''' <remarks></remarks>
    Private _Subject As String
    Public Property Subject() As String
      Get
        Return Me._Subject
      End Get
      Set(ByVal Value As String)
        Me._Subject = Value
      End Set
    End Property

    ''' <summary>
    ''' Body
    ''' </summary>
    ''' <remarks></remarks>
    Private _Body As String
    Public Property Body() As String
      Get
        Return Me._Body
      End Get
      Set(ByVal Value As String)
        Me._Body = Value
      End Set
    End Property

    ''' <summary>
    ''' LastAttemptDate
    ''' </summary>
    ''' <remarks></remarks>
    Private _LastAttemptDate As Date
    Public Property LastAttemptDate() As Date
      Get
        Return Me._LastAttemptDate
      End Get
      Set(ByVal Value As Date)
        Me._LastAttemptDate = Value
      End Set
    End Property
    ''' <summary>
    ''' Same UTC/local conversion as Created_LocalTime, because LastAttemptDate is stored in UTC.
    ''' </summary>
    Public Property LastAttemptDate_LocalTime() As Date
      Get
        Return LastAttemptDate.ToLocalTime()
      End Get
      Set(ByVal Value As Date)
        LastAttemptDate = Value.ToUniversalTime()
      End Set
    End Property
    Public ReadOnly Property LastAttemptDate_LocalTime_Display() As String
      Get
        ' Nothing here means DateTime.MinValue, so a message that was never attempted shows an
        ' empty string.
        If Me.LastAttemptDate = Nothing Then
          Return ""
        Else
          Return LastAttemptDate_LocalTime.ToShortDateString() & " " & LastAttemptDate_LocalTime.ToShortTimeString()
        End If
      End Get
    End Property

    ''' <summary>
    ''' Sent
    ''' </summary>
    ''' <remarks></remarks>
    Private _Sent As Boolean
    Public Property Sent() As Boolean
      Get
        Return Me._Sent
      End Get
      Set(ByVal Value As Boolean)
        Me._Sent = Value
      End Set
    End Property

    ''' <summary>
    ''' LastError
    ''' </summary>
    ''' <remarks></remarks>
    Private _LastError As String
    Public Property LastError() As String
      Get
        Return Me._LastError
      End Get
      Set(ByVal Value As String)
        Me._LastError = Value
      End Set
    End Property

    ''' <summary>
    ''' ErrorCount
    ''' </summary>
    ''' <remarks></remarks>
    Private _ErrorCount As Integer
    Public Property ErrorCount() As Integer
      Get
        Return Me._ErrorCount
      End Get
      Set(ByVal Value As Integer)
        Me._ErrorCount = Value
      End Set
    End Property

    ''' <summary>
    ''' Priority. The smaller value the highest priority.
    ''' The priority is changed when the EmailMessage is not handled because the server communication is not working..
    ''' </summary>
    ''' <remarks></remarks>
    Private _Priority As Integer
    Public Property Priority() As Integer
      Get
        Return Me._Priority
      End Get
      Set(ByVal Value As Integer)
        Me._Priority = Value
      End Set
    End Property

    ''' <summary>
    ''' IsBodyHtml. True if the body contains HTML, else False.
    ''' </summary>
    ''' <remarks></remarks>
    Private _IsBodyHtml As Boolean
    Public Property IsBodyHtml() As Boolean
      Get
        Return Me._IsBodyHtml
      End Get
      Set(ByVal Value As Boolean)
        Me._IsBodyHtml = Value
      End Set
    End Property

    ''' <summary>
    ''' Date for sending a message later
    ''' </summary>
    ''' <remarks>
    ''' Created to use it with DEFAULT value for DNWE password reset
    ''' It can be used for another useage. 
    ''' </remarks>
    Private _Scheduled As Boolean
    Public Property Scheduled() As Boolean
      Get
        Return _Scheduled
      End Get
      Set(ByVal value As Boolean)
        _Scheduled = value
      End Set
    End Property

    ''' <summary>
    ''' Date for sending a message later
    ''' </summary>
    ''' <remarks>
    ''' Created to use it with DEFAULT value for DNWE password reset
    ''' It can be used for another useage. 
    ''' </remarks>
    Private _ScheduledDate As Date
    Public Property ScheduledDate() As Date
      Get
        Return _ScheduledDate
      End Get
      Set(ByVal value As Date)
        _ScheduledDate = value
      End Set
    End Property

    ''' <summary>
    '''   Serialized Details object, that will sent in XML format as part of the serialization of the EmailMesasge object.
    ''' </summary>
    ''' <remarks>
    ''' Use the method Details.ToXml() to serialize the object. 
    ''' The Details.ToXml() return a string XML which need to be converted to SQL if store on db (EmailMessageToXML method)
    '''   
    '''   See descriptions in details property serialized.(xxx.details cref to xxx.DetailsType)
    '''   <see cref="DetailsType"  >DetailsType</see>
    ''' </remarks>
    Private _Details As String
    Public Property Details() As String
      Get
        Return Me._Details
      End Get
      Set(ByVal Value As String)
        Me._Details = Value
      End Set
    End Property

    ''' <summary>
    ''' Check type of serialized Detail object
    '''   See descriptions in details property serialized.(xxx.details cref to xxx.DetailsType)
    '''   <see cref="Details" >Details</see>.
    '''   
    '''     This will secure if there are a match between type and serialized string
    '''     When a match call a factory method  to create the type
    '''     and deserialize the  Details to a Detail object in the calling code.
    '''     
    '''     Usage: DetailType.FromXmlElement
    ''' </summary>
    ''' <remarks></remarks>
    Private _DetailsType As EmailDetailsType
    Public Property DetailsType() As EmailDetailsType
      Get
        Return Me._DetailsType
      End Get
      Set(ByVal Value As EmailDetailsType)
        Me._DetailsType = Value
      End Set
    End Property


#End Region

#Region "Methods"
    ''' <summary>
    ''' Save this EmailMessage
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Save() As Integer
      ' The provider's return value becomes the key, so after saving a new message EmailMessageId
      ' holds the id assigned by the store.
      EmailMessageId = Provider.EmailMessage.Save(Me)
      Return EmailMessageId
    End Function

    ''' <summary>
    ''' Load all EmailMessages
    ''' </summary>
    ''' <param name="ascOrder">Indicating if EmailMessages should be sorted in ascendant order</param>
    ''' <param name="number">The maximum number of EmailMessages that should be returned</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function LoadAll(ByVal provider As Provider, ByVal ascOrder As Boolean, ByVal number As Integer) As GartaNiaObjectList(Of EmailMessage)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Dim args As New GartaNiaObjectList(Of EmailMessage)
      args = provider.EmailMessage.LoadAll(ascOrder, number)
      Return args
    End Function

    ''' <summary>
    ''' Load EmailMessages for send
    ''' </summary>
    ''' <param name="numberOfItems">The maximum number of EmailMessages that should be returned</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function LoadForSend(ByVal provider As Provider, ByVal numberOfItems As Integer) As GartaNiaObjectList(Of EmailMessage)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Dim args As New GartaNiaObjectList(Of EmailMessage)
      args = provider.EmailMessage.LoadForSend(numberOfItems)
      Return args
    End Function

    ''' <summary>
    ''' A thin wrapper like LoadForSend. Which messages count as workflow emails is decided by the
    ''' provider.
    ''' </summary>
    Public Shared Function LoadWorkflowEmailsForSend(ByVal provider As Provider) As GartaNiaObjectList(Of EmailMessage)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Dim args As New GartaNiaObjectList(Of EmailMessage)
      args = provider.EmailMessage.LoadWorkflowEmailsForSend()
      Return args
    End Function
    ''' <summary>
    ''' Verifies if exist any email message that is Scheduled by the caller type EmailMessage.Caller.Workflow
    ''' </summary>
    ''' <param name="callerId">The caller type EmailMessage.Caller to verify</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ExistScheduledMessages(ByVal provider As Provider, ByVal callerId As EmailMessage.Caller) As Boolean
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.EmailMessage.ExistScheduledMessages(callerId)
    End Function

    ''' <summary>
    ''' Mark as ready to send, thos Emal Messages that where Scheduled by the caller type EmailMessage.Caller.Workflow
    ''' </summary>
    ''' <param name="callerId">The caller type EmailMessage.Caller to verify</param>
    ''' <remarks></remarks>
    Public Shared Sub MarkScheduledReadyToSend(ByVal provider As Provider, ByVal callerId As EmailMessage.Caller)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      provider.EmailMessage.MarkScheduledReadyToSend(callerId)
    End Sub

    ''' <summary>
    ''' Retrieves the proxy host from the setting 'EBoksProxyAddress' in the database.
    ''' If the setting does not exist an empty string is returned
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetEBoksProxyURL(ByVal provider As Provider) As String
      ' Also returns an empty string when the setting exists but is not a StringValue.
      Dim xxxEBoksProxyAddress As Model.Setting.Value = Setting.Value.LoadById(provider, Setting.SettingEnum.xxJustForTestxxxEBoksProxyAddress)
      If Not xxxEBoksProxyAddress Is Nothing AndAlso TypeOf xxxEBoksProxyAddress Is Setting.StringValue Then
        Return DirectCast(xxxEBoksProxyAddress, Model.Setting.StringValue).AdminValue
      Else
        Return ""
      End If
    End Function

    ''' <summary>
    ''' Adds the specified error message to the body of the current mail. The error message will be added at the end of the body.
    ''' </summary>
    ''' <param name="errorMessage">Error message to append to the body</param>
    ''' <remarks></remarks>
    Public Sub AppendErrorMessage(ByVal errorMessage As String)
      If Me.IsBodyHtml Then
        Dim format As String = "<div style='color:red'><br/>------------------------------<br/>{0}</div>"
        Dim joint As String = String.Format(format, errorMessage)
        ' Inserts the red block with zero-width matches: before each "</body>"; failing that,
        ' before "</html>" when no "</body>" precedes it; failing both, at the end of the text.
        ' Example: "<html><body>Hi</body></html>" becomes "<html><body>Hi<div
        ' ...>...</div></body></html>". Matching is case-sensitive, and with Singleline the "."
        ' crosses line breaks, so the lookbehinds see the whole text before the match.
        Me.Body = System.Text.RegularExpressions.Regex.Replace(Me.Body, "(?=\<\/body\>)|(?<!\<\/body\>.*)(?=\<\/html\>)|(?<!\<\/body\>.*)(?<!\<\/html\>.*)\z", joint, System.Text.RegularExpressions.RegexOptions.Singleline)
      Else
        ' Plain-text bodies get the separator and the message after two line breaks, with no
        ' search for a closing tag.
        Dim joint As String = vbCrLf & vbCrLf & "------------------------------" & vbCrLf & errorMessage

        Me.Body = Me.Body & joint
      End If

    End Sub

#End Region

#Region "ToXML - FromXML"

    ''' <summary>
    ''' Converts this EmailMessage object to its equivalent XML element.
    ''' </summary>
    ''' <returns>The XML element representing the EmailMessage object</returns>
    ''' <remarks></remarks>
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

      ' emailMessageId and callerId are always written. The remaining attributes are written only
      ' when they differ from the constructor defaults.
      SetAttribute(currentElement, "emailMessageId", Me.EmailMessageId)

      If Me.Created > DateTime.MinValue Then
        SetAttribute(currentElement, "created", Me.Created)
      End If
      ' An unset CallerId is written as 0, which is not a member of Caller.
      SetAttribute(currentElement, "callerId", CInt(Me.CallerId))
      ' Nothing and "" are both omitted, and FromXml then keeps the constructor's "". So a Nothing
      ' recipient, subject or body comes back as "".
      If Not String.IsNullOrEmpty(Me.To) Then
        SetAttribute(currentElement, "to", Me.To)
      End If
      If Not String.IsNullOrEmpty(Me.Subject) Then
        SetAttribute(currentElement, "subject", Me.Subject)
      End If
      If Not String.IsNullOrEmpty(Me.Body) Then
        SetAttribute(currentElement, "body", Me.Body)
      End If
      If Me.LastAttemptDate > DateTime.MinValue Then
        SetAttribute(currentElement, "lastAttemptDate", Me.LastAttemptDate)
      End If
      ' Booleans are written only when True. A missing attribute reads back as the constructor's
      ' False.
      If Me.Sent Then
        SetAttribute(currentElement, "sent", Me.Sent)
      End If
      If Not String.IsNullOrEmpty(Me.LastError) Then
        SetAttribute(currentElement, "lastError", Me.LastError)
      End If
      If Me.ErrorCount > 0 Then
        SetAttribute(currentElement, "errorCount", Me.ErrorCount)
      End If
      If Me.Priority <> 1 Then
        SetAttribute(currentElement, "priority", Me.Priority)
      End If
      If Me.IsBodyHtml Then
        SetAttribute(currentElement, "isBodyHtml", Me.IsBodyHtml)
      End If
      If Me.Scheduled Then
        SetAttribute(currentElement, "scheduled", Me.Scheduled)
      End If
      If Me.ScheduledDate > DateTime.MinValue Then
        SetAttribute(currentElement, "scheduledDate", Me.ScheduledDate)
      End If

      If Me.DetailsType <> EmailDetailsType.None Then
        SetAttribute(currentElement, "detailsType", CInt(Me.DetailsType))
      End If
      ' Details has no constructor default, so an empty Details is omitted and reads back as
      ' Nothing.
      If Not String.IsNullOrEmpty(Me.Details) Then
        SetAttribute(currentElement, "details", Me.Details)
      End If
      Return currentElement
    End Function

    ''' <summary>
    ''' Creates a new instance of the EmailMessage based on the xml element that is passed
    ''' </summary>
    ''' <param name="provider">Instance of Provider class</param>
    ''' <param name="currentElement">XmlElement containing information about the EmailMessage</param>
    ''' <returns>EmailMessage instance</returns>
    ''' <remarks></remarks>
    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As EmailMessage
      ' The constructor sets the defaults that stand in for every attribute ToXml left out.
      Dim EmailMessage As New EmailMessage(provider)

      ' The element must be named after this class. Renaming the class makes previously written
      ' XML unreadable here.
      If currentElement.Name <> GetType(EmailMessage).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(EmailMessage).Name, currentElement.Name))
      End If

      With EmailMessage
        .EmailMessageId = SerializableObject.GetInteger(currentElement, "emailMessageId")
        If currentElement.HasAttribute("created") Then
          .Created = SerializableObject.GetDate(currentElement, "created")
        End If
        ' CType accepts any integer, including the obsolete values 7 and 8 that code can no longer
        ' name, so messages stored with those callers still load.
        .CallerId = CType(SerializableObject.GetInteger(currentElement, "callerId"), EmailMessage.Caller)
        If currentElement.HasAttribute("to") Then
          .To = SerializableObject.GetString(currentElement, "to")
        End If
        If currentElement.HasAttribute("subject") Then
          .Subject = SerializableObject.GetString(currentElement, "subject")
        End If
        If currentElement.HasAttribute("body") Then
          .Body = SerializableObject.GetString(currentElement, "body")
        End If
        If currentElement.HasAttribute("lastAttemptDate") Then
          .LastAttemptDate = SerializableObject.GetDate(currentElement, "lastAttemptDate")
        End If
        If currentElement.HasAttribute("sent") Then
          .Sent = SerializableObject.GetBoolean(currentElement, "sent")
        End If
        If currentElement.HasAttribute("lastError") Then
          .LastError = SerializableObject.GetString(currentElement, "lastError")
        End If
        If currentElement.HasAttribute("errorCount") Then
          .ErrorCount = SerializableObject.GetInteger(currentElement, "errorCount")
        End If
        If currentElement.HasAttribute("priority") Then
          .Priority = SerializableObject.GetInteger(currentElement, "priority")
        End If
        If currentElement.HasAttribute("isBodyHtml") Then
          .IsBodyHtml = SerializableObject.GetBoolean(currentElement, "isBodyHtml")
        End If
        If currentElement.HasAttribute("scheduled") Then
          .Scheduled = SerializableObject.GetBoolean(currentElement, "scheduled")
        End If
        If currentElement.HasAttribute("scheduledDate") Then
          .ScheduledDate = SerializableObject.GetDate(currentElement, "scheduledDate")
        End If
        ' Details and DetailsType are read independently. Nothing here checks that the string
        ' matches the declared type.
        If currentElement.HasAttribute("details") Then
          .Details = SerializableObject.GetString(currentElement, "details")
        End If
        If currentElement.HasAttribute("detailsType") Then
          .DetailsType = CType(SerializableObject.GetInteger(currentElement, "detailsType"), EmailDetailsType)
        End If
      End With

      Return EmailMessage
    End Function

#End Region

#Region "Types"
    ''' <summary>
    ''' Caller
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum Caller
      ''' <summary>
      ''' These numbers are written through CInt into the callerId attribute. Renumbering a member
      ''' changes how existing XML is read.
      ''' </summary>
      TestSMTP = 1
      GartaNiaWebAPI = 2
      NotificationService = 3
      DNWENotificationService = 4
      NotificationFromServerApp = 5
      DNWE = 6
      ''' <summary>
      ''' Marked obsolete as an error, so naming the member fails to compile. The number stays
      ''' reserved and still deserializes.
      ''' </summary>
      <ObsoleteAttribute("obsolete since 6.3", True)>
      DistributeToEBoks = 7
      <ObsoleteAttribute("obsolete since 6.3", True)>
      SendDocumentToEBoks = 8
      BlockedUser = 9
      BlockedIPAddress = 10
      DocumentStoreLowDiskSpace = 11
      DigitalPost = 12
      Workflow = 13
      MailList_SendDNO = 14
      MentionedUsersNotification = 15
      MailList_NotificationAtArrival = 16
    End Enum

    ''' <summary>
    ''' Indicates if the property details have any serialized object
    ''' </summary>
    ''' <remarks>The serialized object is serialized in the class the user creates or uses.
    ''' When using this property the code needs to deserialize to the required type. 
    ''' Also, if documentation is needed the code that performs the serialization should provide details.
    ''' </remarks>
    Public Enum EmailDetailsType
      ''' <summary>
      ''' Stored as an integer in the detailsType attribute, so existing numbers must stay stable.
      ''' </summary>
      None = 0
      Workflow = 1
      DNO = 2
      ''' <summary>
      ''' Same as xxx.DNODetails.SerializablePart.DNO but the Conversation tab are selected when open the document
      ''' </summary>
      ''' <remarks></remarks>
      DNOWithConversationTabAsDefault = 3
    End Enum

#End Region

  End Class
End Namespace
