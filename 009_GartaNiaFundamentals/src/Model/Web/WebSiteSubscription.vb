' Holds one user's notification subscription to a record, with audit fields, and moves it between
' the provider and XML. The shared Create, LoadById, LoadByRecordId, Delete and Save methods
' reject a Nothing provider and then hand the work to provider.WebSiteSubscription. The instance
' Save uses the provider the object was built with. ToXml and FromXml map the fields to attributes
' of the same names. MarkUserCanBeNotifiedByRecordId chains LoadByRecordId, a filter on
' provider.CurrentUser and the instance Save to reset one flag.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Base

Namespace Model.Web
  ''' <summary>
  ''' A user's subscription to notifications about one record, identified by RecordId together with
  ''' TableId. SMS and email delivery are chosen separately.
  ''' </summary>
  Public Class WebSiteSubscription : Inherits GartaNiaObject
    ''' <summary>
    ''' The numbers are written out, so reordering the members does not change the values that
    ''' LoadByRecordId passes to the provider.
    ''' </summary>
    Enum SubscriptionType
      OnPublish = 0
      OnStreamChanged = 1
      NotAskToSubscribe = 2
    End Enum

    Private _WebSiteSubscriptionId As Integer
    Private _UserId As Integer
    Private _RecordId As Integer
    ''' <summary>
    ''' Stored as the TableId enum, but exported by ToXml as its integer value and set again from an
    ''' integer in FromXml.
    ''' </summary>
    Private _TableId As TableId
    Private _Created As Date
    Private _CreatedBy As Integer
    Private _LastEdited As Date
    Private _LastEditedBy As Integer
    Private _BySms As Boolean
    Private _ByEmail As Boolean
    ''' <summary>
    ''' A new subscription is OnPublish and has no notification sent yet.
    ''' </summary>
    Private _Type As SubscriptionType = SubscriptionType.OnPublish
    ''' <summary>
    ''' MarkUserCanBeNotifiedByRecordId resets this to False for the current user, and ToXml exports
    ''' it as notificationSent.
    ''' </summary>
    Private _NotificationSent As Boolean = False

#Region "Constructors"
    ''' <summary>
    ''' The constructor is Friend, so code outside this assembly gets instances through Create,
    ''' FromXml or the load methods rather than New.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub
#End Region ' Constructors

#Region "Properties"
    Public Property WebSiteSubscriptionId() As Integer
      Get
        Return _WebSiteSubscriptionId
      End Get
      Set(ByVal value As Integer)
        _WebSiteSubscriptionId = value
      End Set
    End Property

    Public Property UserId As Integer
      Get
        Return _UserId
      End Get
      Set(value As Integer)
        _UserId = value
      End Set
    End Property

    Public Property RecordId As Integer
      Get
        Return _RecordId
      End Get
      Set(value As Integer)
        _RecordId = value
      End Set
    End Property

    Public Property TableId As TableId
      Get
        Return _TableId
      End Get
      Set(value As TableId)
        _TableId = value
      End Set
    End Property

    Public Property Created As Date
      Get
        Return _Created
      End Get
      Set(value As Date)
        _Created = value
      End Set
    End Property

    Public Property CreatedBy As Integer
      Get
        Return _CreatedBy
      End Get
      Set(value As Integer)
        _CreatedBy = value
      End Set
    End Property

    Public Property LastEdited As Date
      Get
        Return _LastEdited
      End Get
      Set(value As Date)
        _LastEdited = value
      End Set
    End Property

    Public Property LastEditedBy As Integer
      Get
        Return _LastEditedBy
      End Get
      Set(value As Integer)
        _LastEditedBy = value
      End Set
    End Property

    Public Property BySms As Boolean
      Get
        Return _BySms
      End Get
      Set(value As Boolean)
        _BySms = value
      End Set
    End Property

    Public Property ByEmail As Boolean
      Get
        Return _ByEmail
      End Get
      Set(value As Boolean)
        _ByEmail = value
      End Set
    End Property

    Public Property Type As SubscriptionType
      Get
        Return _Type
      End Get
      Set(value As SubscriptionType)
        _Type = value
      End Set
    End Property

    Public Property NotificationSent As Boolean
      Get
        Return _NotificationSent
      End Get
      Set(value As Boolean)
        _NotificationSent = value
      End Set
    End Property
#End Region ' Properties

#Region "Create"
    Public Shared Function Create(provider As Provider) As WebSiteSubscription
      ' A Nothing provider fails here with ArgumentNullException, before any object is built.
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New WebSiteSubscription(provider)
    End Function
#End Region ' Create

#Region "Reload"
    Public Overrides Sub Reload()
    End Sub
#End Region ' Reload

#Region "LoadById"

    ''' <summary>
    ''' This returns a list because several users can subscribe to the same record, and
    ''' MarkUserCanBeNotifiedByRecordId later picks one of them by UserId. The subscription type is
    ''' part of the filter, so subscriptions of other types for the same record are not returned.
    ''' </summary>
    Public Shared Function LoadByRecordId(provider As Provider, recordId As Integer, tableId As TableId, subscriptionType As SubscriptionType) As GartaNiaObjectList(Of WebSiteSubscription)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.WebSiteSubscription.LoadByRecordId(recordId, tableId, subscriptionType)
    End Function

    Public Shared Function LoadById(ByVal provider As Provider, ByVal WebSiteSubscriptionId As Integer) As WebSiteSubscription
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.WebSiteSubscription.LoadById(WebSiteSubscriptionId)
    End Function
#End Region ' LoadById

#Region "LoadAll"
    Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of WebSiteSubscription)
      Throw New NotImplementedException("Exception Occured")
    End Function
#End Region ' LoadAll

#Region "Delete"
    ''' <summary>
    ''' The subscription is removed by id through the provider, and no loaded instance is needed.
    ''' </summary>
    Public Shared Sub Delete(ByVal provider As Provider, ByVal WebSiteSubscriptionId As Integer)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      provider.WebSiteSubscription.Delete(WebSiteSubscriptionId)
    End Sub
#End Region ' Delete

#Region "Save"
    Public Shared Function Save(ByVal provider As Provider, ByVal WebSiteSubscription As WebSiteSubscription) As Integer
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      ' The id returned by the provider is handed back to the caller but not stored in the passed
      ' object. The instance Save below does store it.
      Return provider.WebSiteSubscription.Save(WebSiteSubscription)
    End Function 'Save

    ''' <summary>
    ''' This overload takes no provider argument and uses the Provider the object was created with.
    ''' </summary>
    Public Sub Save()
      ' The id returned by the provider is stored back, so a new subscription knows its id after
      ' saving.
      WebSiteSubscriptionId = Provider.WebSiteSubscription.Save(Me)
    End Sub
#End Region ' Save

#Region "ToXml"
    ''' <summary>
    ''' Type is not written here, so an element read back by FromXml gets the default, OnPublish.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)

      ' These attribute names must match the ones FromXml reads, or the values will not survive a
      ' round trip.
      SetAttribute(element, "webSiteSubscriptionId", WebSiteSubscriptionId)
      SetAttribute(element, "userId", UserId)
      SetAttribute(element, "recordId", RecordId)
      ' The enum is written as its integer value, for example a TableId whose value is 3 is
      ' written as "3".
      SetAttribute(element, "tableId", CInt(TableId))
      SetAttribute(element, "bySms", BySms)
      SetAttribute(element, "byEmail", ByEmail)
      SetAttribute(element, "created", Created)
      SetAttribute(element, "createdBy", CreatedBy)
      SetAttribute(element, "lastEdited", LastEdited)
      SetAttribute(element, "lastEditedBy", LastEditedBy)
      SetAttribute(element, "notificationSent", NotificationSent)

      Return element
    End Function
#End Region ' ToXml

#Region "FromXml"
    Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As WebSiteSubscription
      ' The element name must equal the class name.
      If currentElement.Name <> GetType(WebSiteSubscription).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WebSiteSubscription).Name, currentElement.Name))
      ' The values come from the same attribute names that ToXml writes. NotificationSent and the
      ' audit fields are restored along with the ids.
      Return New WebSiteSubscription(provider) With
        {
          .WebSiteSubscriptionId = GetInteger(currentElement, "webSiteSubscriptionId"),
          .UserId = GetInteger(currentElement, "userId"),
          .RecordId = GetInteger(currentElement, "recordId"),
          .TableId = GetInteger(currentElement, "tableId"),
          .BySms = GetBoolean(currentElement, "bySms"),
          .ByEmail = GetBoolean(currentElement, "byEmail"),
          .Created = GetDate(currentElement, "created"),
          .CreatedBy = GetInteger(currentElement, "createdBy"),
          .LastEdited = GetDate(currentElement, "lastEdited"),
          .LastEditedBy = GetInteger(currentElement, "lastEditedBy"),
          .NotificationSent = GetBoolean(currentElement, "notificationSent")
        }
    End Function

#End Region ' FromXml

    ''' <summary>
    ''' Allows the current user to be notified again about a record. Their OnStreamChanged
    ''' subscription gets NotificationSent cleared and is saved. provider.CurrentUser must be set
    ''' whenever such subscriptions exist.
    ''' </summary>
    Public Shared Sub MarkUserCanBeNotifiedByRecordId(provider As Provider, recordId As Integer, tableId As TableId)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      ' Only OnStreamChanged subscriptions are loaded, so OnPublish and NotAskToSubscribe
      ' subscriptions for the same record are never reset here.
      Dim webUserSubscriptions As GartaNiaObjectList(Of WebSiteSubscription) = LoadByRecordId(provider, recordId, tableId, SubscriptionType.OnStreamChanged)
      ' If the result is Nothing or an empty list, no one has subscribed, so nothing is changed.
      If webUserSubscriptions IsNot Nothing AndAlso webUserSubscriptions.Count >= 1 Then
        ' Only the current user's first match is updated. Any other subscriptions of that user
        ' stay as they are.
        Dim userSubscription As WebSiteSubscription = webUserSubscriptions.FirstOrDefault(Function(s) s.UserId = provider.CurrentUser.UserId)
        ' If the current user has no OnStreamChanged subscription for the record, nothing is
        ' saved.
        If userSubscription IsNot Nothing Then
          userSubscription.NotificationSent = False
          ' Only NotificationSent changes. LastEdited and LastEditedBy are saved as loaded,
          ' because they are not updated here.
          userSubscription.Save()
        End If
      End If
    End Sub
  End Class
End Namespace
