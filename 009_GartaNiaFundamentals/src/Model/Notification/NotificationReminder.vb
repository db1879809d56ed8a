' Holds one reminder for a notification: the user, an active flag, a next date, a repeat kind and
' a one-off extra date. Notification and User are loaded on first read from their ids and then
' cached. The _LocalTime properties convert to and from the stored universal-time dates.
' Persistence, lookup by id or by notification, and SetNextReminder go through
' Provider.NotificationReminder. ToXml and FromXml carry the stored fields, not the cached
' objects.
Option Strict On
Option Explicit On
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Notification

  Public Class NotificationReminder
    Inherits GartaNiaObject

    ''' <summary>
    ''' There are no explicit values, so RemindOnce is 0 and RepeatDay, RepeatWeek and RepeatMonth
    ''' are 1 to 3. nextReminderType is stored as these integers, so reordering the members changes
    ''' what stored values mean.
    ''' </summary>
    Public Enum ReminderType

      RemindOnce

      RepeatDay
      RepeatWeek
      RepeatMonth
    End Enum


    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    Private _ReminderId As Integer
    Public Property ReminderId() As Integer
      Get
        Return _ReminderId
      End Get
      Set(ByVal value As Integer)
        _ReminderId = value
      End Set
    End Property

    Private _NotificationId As Integer
    Public Property NotificationId As Integer
      Get
        Return _NotificationId
      End Get
      Set(value As Integer)
        _NotificationId = value
      End Set
    End Property

    Private _Notification As Model.Notification.Notification
    Public Property Notification As Model.Notification.Notification
      Get
        ' Loaded from _NotificationId on first read and kept. Changing NotificationId afterwards
        ' does not drop it; only the setter below replaces it. If the load returns Nothing, it is
        ' retried on the next read.
        If _Notification Is Nothing Then
          _Notification = Provider.Notification.LoadById(_NotificationId, False, False, False)
        End If
        Return _Notification
      End Get
      Set(value As Model.Notification.Notification)
        _Notification = value
      End Set
    End Property

    Private _Active As Boolean
    Public Property Active() As Boolean
      Get
        Return _Active
      End Get
      Set(ByVal value As Boolean)
        _Active = value
      End Set
    End Property

    Private _UserId As Integer
    Public Property UserId() As Integer
      Get
        Return _UserId
      End Get
      Set(ByVal value As Integer)
        ' Clears the cached User only when the id really changes. The next User read then loads
        ' the new user, while setting the same id again keeps the cache.
        If _UserId <> value Then
          _User = Nothing
        End If
        _UserId = value
      End Set
    End Property

    Private _User As UserInformation
    ''' <summary>
    ''' Assigning User does not update UserId, and ToXml writes only UserId, so the caller has to
    ''' keep the two in line.
    ''' </summary>
    Public Property User As UserInformation
      Get
        If _User Is Nothing Then
          _User = UserInformation.LoadById(Provider, _UserId)
        End If
        Return _User
      End Get
      Set(value As UserInformation)
        _User = value
      End Set
    End Property

    Private _NextReminder As Date
    Public Property NextReminder() As Date
      Get
        Return _NextReminder
      End Get
      Set(ByVal value As Date)
        _NextReminder = value
      End Set
    End Property

    ''' <summary>
    ''' Converts on each call and stores nothing itself. In a zone at UTC+2, setting 10:00 local
    ''' stores 08:00 in NextReminder, and reading it back gives 10:00 again.
    ''' </summary>
    Public Property NextReminder_LocalTime() As Date
      Get
        Return NextReminder.ToLocalTime()
      End Get
      Set(ByVal value As Date)
        NextReminder = value.ToUniversalTime
      End Set
    End Property

    Private _NextReminderType As ReminderType
    Public Property NextReminderType() As ReminderType
      Get
        Return _NextReminderType
      End Get
      Set(ByVal value As ReminderType)
        _NextReminderType = value
      End Set
    End Property


    Private _RemindOnceMore As Date
    Public Property RemindOnceMore As Date
      Get
        Return _RemindOnceMore
      End Get
      Set(value As Date)
        _RemindOnceMore = value
      End Set
    End Property

    ''' <summary>
    ''' Same conversion as NextReminder_LocalTime, applied to RemindOnceMore.
    ''' </summary>
    Public Property RemindOnceMore_LocalTime() As Date
      Get
        Return RemindOnceMore.ToLocalTime()
      End Get
      Set(ByVal value As Date)
        RemindOnceMore = value.ToUniversalTime
      End Set
    End Property

    Public Shared Function Create(ByVal provider As Provider) As NotificationReminder
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return New NotificationReminder(provider)

    End Function

    Public Shared Function LoadById(ByVal provider As Provider, ByVal NotificationReminderId As Integer) As NotificationReminder
      ' Id 0 gives Nothing before the provider is checked. Negative ids throw
      ' ArgumentOutOfRangeException.
      If NotificationReminderId = 0 Then
        Return Nothing
      End If

      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      If NotificationReminderId <= 0 Then
        Throw New ArgumentOutOfRangeException("NotificationReminderId", NotificationReminderId, "The parameter has the value of 0 or below")
      End If
      Return provider.NotificationReminder.LoadById(NotificationReminderId)
    End Function


    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim result As System.Xml.XmlElement = MyBase.ToXml(parentElement)
      SetAttribute(result, "reminderId", ReminderId)
      SetAttribute(result, "notificationId", NotificationId)
      SetAttribute(result, "active", Active)
      SetAttribute(result, "userId", UserId)
      SetAttribute(result, "nextReminder", NextReminder)
      SetAttribute(result, "nextReminderType", NextReminderType)
      SetAttribute(result, "remindOnceMore", RemindOnceMore)
      Return result
    End Function

    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As NotificationReminder
      If currentElement.Name <> GetType(NotificationReminder).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", _
        GetType(NotificationReminder).Name, currentElement.Name))
      End If
      Dim result As New NotificationReminder(provider)
      result.ReminderId = GetInteger(currentElement, "reminderId")
      result.NotificationId = GetInteger(currentElement, "notificationId")
      result.Active = GetBoolean(currentElement, "active")
      result.UserId = GetInteger(currentElement, "userId")
      result.NextReminder = GetDate(currentElement, "nextReminder")
      result.NextReminderType = CType(GetInteger(currentElement, "nextReminderType"), ReminderType)
      result.RemindOnceMore = GetDate(currentElement, "remindOnceMore")

      Return result
    End Function


    Public Overrides Sub Reload()

    End Sub

    Public Sub Delete()
      Provider.NotificationReminder.Delete(Me.ReminderId)
    End Sub

    Public Function Save() As Integer
      Return Provider.NotificationReminder.Save(Me)
    End Function

    Public Shared Function LoadByNotificationId(ByVal provider As Provider, ByVal NotificationId As Integer) As GartaNiaObjectList(Of NotificationReminder)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      ' The provider is checked before the 0 shortcut here, the reverse of LoadById, so a Nothing
      ' provider throws even for id 0. Negative ids pass through to the provider.
      If NotificationId = 0 Then
        Return Nothing
      End If

      Return provider.NotificationReminder.LoadByNotificationId(NotificationId)
    End Function

    ''' <summary>
    ''' Only the id reaches the provider, so unsaved changes on an in-memory reminder play no part.
    ''' Reload is empty, so it cannot be used to pick up the result.
    ''' </summary>
    Public Shared Sub SetNextReminder(provider As Provider, reminderId As Integer)

      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      provider.NotificationReminder.SetNextReminder(reminderId)

    End Sub

  End Class


End Namespace
