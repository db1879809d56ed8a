' Holds one entry pairing a user, an e-mail kind, a send date, a notification and a record/table
' key, and moves it between memory, XML and the provider's store. Instances come from Create or
' FromXml, because the constructor is Friend. Save and LoadLast both go through
' Provider.NotificationEmailSentDates, which owns the actual storage. ToXml and FromXml use the
' same eight attribute names, so renaming an attribute on one side breaks the round trip.
' CurrentServerDate travels with the object but does not appear in the debugger display.
Option Strict On
Option Explicit On
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Model.Part

Namespace Model.Notification

  <System.Diagnostics.DebuggerDisplay("NotificationEmailSentDatesId-{NotificationEmailSentDatesId}; UserId-{UserId}; EmailType-{EmailType}; SendDate-{SendDate}; NotificationId-{NotificationId}; RecordId-{RecordId}; TableId-{TableId}")>
  Public Class NotificationEmailSentDates
    Inherits GartaNiaObject

    ''' <summary>
    ''' Members have no explicit values, so they count up from 0 in declared order: ReminderMail is
    ''' 7 and EmailCreator_TaskCompleted is 17. The emailType attribute carries these integers, so
    ''' inserting or reordering a member changes what already stored numbers decode to.
    ''' </summary>
    Public Enum EmailTypes
      StatusOverdueAssignedToMeSingleMail
      StatusOverdueAssignedByMeSingleMail
      StatusOverdueNotAssignedSingleMail

      StatusOverdueAssignedToMeList
      StatusOverdueAssignedByMeList
      StatusOverdueNotAssignedList

      StatusNextSevenDays
      ReminderMail

      DocumentFlow_Completed
      DocumentFlow_Canceled

      DocumentFlowAction_Assigned
      DocumentFlowAction_Completed

      ' Further members that 016's e-mail bodies use, appended so stored values keep their meaning.
      AssignedSingleMail
      AssignedList
      AssignedToUserList
      Assigned_to_user
      EmailSimple
      EmailCreator_TaskCompleted

    End Enum

    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    Private _NotificationEmailSentDatesId As Integer
    Public Property NotificationEmailSentDatesId() As Integer
      Get
        Return _NotificationEmailSentDatesId
      End Get
      Set(ByVal value As Integer)
        _NotificationEmailSentDatesId = value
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

    Private _EmailType As EmailTypes
    Public Property EmailType() As EmailTypes
      Get
        Return _EmailType
      End Get
      Set(ByVal value As EmailTypes)
        _EmailType = value
      End Set
    End Property

    Private _SendDate As Date
    Public Property SendDate() As Date
      Get
        Return _SendDate
      End Get
      Set(ByVal value As Date)
        _SendDate = value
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

    Private _CurrentServerDate As Date
    Public Property CurrentServerDate() As Date
      Get
        Return _CurrentServerDate
      End Get
      Set(ByVal value As Date)
        _CurrentServerDate = value
      End Set
    End Property

    ''' <summary>
    ''' RecordId starts at -1 and TableId at enum value 99 until assigned, so an instance saved or
    ''' serialized without setting them carries these numbers rather than 0.
    ''' </summary>
    Private _RecordId As Integer = -1
    Public Property RecordId As Integer
      Get
        Return _RecordId
      End Get
      Set(ByVal value As Integer)
        _RecordId = value
      End Set
    End Property

    Private _TableId As Fundamentals.Enums.TableId = CType(99, Fundamentals.Enums.TableId)
    Public Property TableId As Fundamentals.Enums.TableId
      Get
        Return _TableId
      End Get
      Set(ByVal value As Fundamentals.Enums.TableId)
        _TableId = value
      End Set
    End Property

    ''' <summary>
    ''' Rejects a Nothing provider up front. The returned object has every other field at its
    ''' default, including the RecordId and TableId starting values above.
    ''' </summary>
    Public Shared Function Create(ByVal provider As Provider) As NotificationEmailSentDates

      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return New NotificationEmailSentDates(provider)

    End Function

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim result As System.Xml.XmlElement = MyBase.ToXml(parentElement)
      SetAttribute(result, "notificationEmailSentDatesId", NotificationEmailSentDatesId)
      SetAttribute(result, "userId", UserId)
      SetAttribute(result, "emailType", EmailType)
      SetAttribute(result, "sendDate", SendDate)
      SetAttribute(result, "notificationId", NotificationId)
      SetAttribute(result, "currentServerDate", CurrentServerDate)
      SetAttribute(result, "recordId", RecordId)
      SetAttribute(result, "tableId", TableId)
      Return result
    End Function

    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As NotificationEmailSentDates
      ' The element's tag must equal the class name, or ArgumentException is thrown before any
      ' attribute is read.
      If currentElement.Name <> GetType(NotificationEmailSentDates).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", _
      GetType(NotificationEmailSentDates).Name, currentElement.Name))
      End If
      Dim result As New NotificationEmailSentDates(provider)
      result.NotificationEmailSentDatesId = GetInteger(currentElement, "notificationEmailSentDatesId")
      result.UserId = GetInteger(currentElement, "userId")
      ' Enum-typed values are read back as integers and cast, and CType on an enum does not check
      ' membership, so an unknown number is kept as it is rather than rejected.
      result.EmailType = CType(GetInteger(currentElement, "emailType"), EmailTypes)
      result.SendDate = GetDate(currentElement, "sendDate")
      result.NotificationId = GetInteger(currentElement, "notificationId")
      result.CurrentServerDate = GetDate(currentElement, "currentServerDate")
      result.RecordId = GetInteger(currentElement, "recordId")
      result.TableId = CType(GetInteger(currentElement, "tableId"), Fundamentals.Enums.TableId)

      Return result
    End Function

    ''' <summary>
    ''' Empty override: calling Reload leaves every field as it is.
    ''' </summary>
    Public Overrides Sub Reload()

    End Sub


    ''' <summary>
    ''' Hands the whole object to the provider's store and returns whatever integer that store gives
    ''' back.
    ''' </summary>
    Public Function Save() As Integer
      Return Provider.NotificationEmailSentDates.Save(Me)
    End Function

    ''' <summary>
    ''' Checks only the provider. The five keys go to Provider.NotificationEmailSentDates.LoadLast
    ''' unchanged, and its result is returned directly.
    ''' </summary>
    Public Shared Function LoadLast(ByVal provider As Provider, userId As Integer, ByVal emailType As EmailTypes, ByVal notificationId As Integer, ByVal recordId As Integer, ByVal tableId As Fundamentals.Enums.TableId) As NotificationEmailSentDates
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.NotificationEmailSentDates.LoadLast(userId, emailType, notificationId, recordId, tableId)
    End Function
  End Class

End Namespace
