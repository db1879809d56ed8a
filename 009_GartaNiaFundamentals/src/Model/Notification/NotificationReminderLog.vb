' Holds one log entry tied to a notification: the user, a time stamp, an integer result and a
' text. Create builds an empty entry, and Save hands it to Provider.NotificationReminderLog. ToXml
' and FromXml carry the six stored fields as attributes. User is loaded lazily from UserId.
Option Strict On
Option Explicit On
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Notification

  Public Class NotificationReminderLog
    Inherits GartaNiaObject

    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    Private _NotificationReminderLogId As Integer
    Public Property NotificationReminderLogId() As Integer
      Get
        Return _NotificationReminderLogId
      End Get
      Set(ByVal value As Integer)
        _NotificationReminderLogId = value
      End Set
    End Property

    Private _NotificationId As Integer
    Public Property NotificationId() As Integer
      Get
        Return _NotificationId
      End Get
      Set(ByVal value As Integer)
        _NotificationId = value
      End Set
    End Property

    Private _DateTime As Date
    Public Property DateTime() As Date
      Get
        Return _DateTime
      End Get
      Set(ByVal value As Date)
        _DateTime = value
      End Set
    End Property

    ''' <summary>
    ''' Here DateTime means the property above, not the System type. The wrapper converts to local
    ''' time on read and back to universal time on write.
    ''' </summary>
    Public Property DateTime_LocalTime() As Date
      Get
        Return DateTime.ToLocalTime()
      End Get
      Set(ByVal value As Date)
        DateTime = value.ToUniversalTime
      End Set
    End Property

    Private _UserId As Integer
    Public Property UserId() As Integer
      Get
        Return _UserId
      End Get
      Set(ByVal value As Integer)
        _UserId = value
      End Set
    End Property

    Private _User As UserInformation
    Public Property User As UserInformation
      Get
        ' Loaded once from _UserId and cached. The UserId setter does not clear it, so changing
        ' the id after the first read leaves the old user in place.
        If _User Is Nothing Then
          _User = UserInformation.LoadById(Provider, _UserId)
        End If
        Return _User
      End Get
      Set(value As UserInformation)
        _User = value
      End Set
    End Property

    Private _Result As Integer
    Public Property Result() As Integer
      Get
        Return _Result
      End Get
      Set(ByVal value As Integer)
        _Result = value
      End Set
    End Property

    ''' <summary>
    ''' The Text setter stores values as given, so keeping within 255 characters is up to callers.
    ''' </summary>
    Public Const TextMaxLength As Integer = 255
    Private _Text As String
    Public Property Text() As String
      Get
        Return _Text
      End Get
      Set(ByVal value As String)
        _Text = value
      End Set
    End Property

    Public Shared Function Create(ByVal provider As Provider) As NotificationReminderLog
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return New NotificationReminderLog(provider)

    End Function

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim result As System.Xml.XmlElement = MyBase.ToXml(parentElement)
      SetAttribute(result, "notificationReminderLogId", NotificationReminderLogId)
      SetAttribute(result, "notificationId", NotificationId)
      SetAttribute(result, "datetime", DateTime)
      SetAttribute(result, "userId", UserId)
      ' Me. is required here: Visual Basic names are case-insensitive, so a bare Result would
      ' resolve to the local XmlElement named result.
      SetAttribute(result, "result", Me.Result)
      SetAttribute(result, "text", Text)
      Return result
    End Function

    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As NotificationReminderLog
      If currentElement.Name <> GetType(NotificationReminderLog).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", _
        GetType(NotificationReminderLog).Name, currentElement.Name))
      End If
      Dim result As New NotificationReminderLog(provider)
      result.NotificationReminderLogId = GetInteger(currentElement, "notificationReminderLogId")
      result.NotificationId = GetInteger(currentElement, "notificationId")
      ' The attribute names here must match ToXml exactly, including the lower-case "datetime".
      result.DateTime = GetDate(currentElement, "datetime")
      result.UserId = GetInteger(currentElement, "userId")
      result.Result = GetInteger(currentElement, "result")
      result.Text = GetString(currentElement, "text")
      Return result
    End Function

    ''' <summary>
    ''' Empty override, so Reload does not refresh the entry.
    ''' </summary>
    Public Overrides Sub Reload()

    End Sub

    ''' <summary>
    ''' Returns the integer that the provider's Save gives back.
    ''' </summary>
    Public Function Save() As Integer
      Return Provider.NotificationReminderLog.Save(Me)
    End Function

  End Class


End Namespace
