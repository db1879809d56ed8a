' Holds the settings of one email conversation group: its date period and range, a senders string,
' the id and name of the parent email group, and figures about the latest email in the
' conversation. ToXml writes each property as an attribute on an element supplied by the caller,
' and FromXml reads the same attribute names back into the properties, so the two methods must be
' changed together. The inherited SetAttribute and Get helpers do the conversion, and ToString
' joins the period with the inherited DisplayName.
Imports GartaNia.Fundamentals.Enums
Imports System.Xml

Namespace Model.HierachyItems.Organization

  ''' <summary>Defines functions to find and group email based on users selected period for email.</summary>
  Public Class EmailConversationGroup
    Inherits OrganizationItem

#Region "Private Variables"

    Private _Expanded As Boolean
    ''' <summary>
    ''' Starts as EmailGroupDatePeriod.Undefined from the constructor until a caller or FromXml sets
    ''' it.
    ''' </summary>
    Private _DatePeriod As EmailGroupDatePeriod
    Private _StartDate As Date
    Private _EndDate As Date
    Private _Senders As String
    Private _ParentEmailGroupId As Integer
    Private _ParentEmailGroupName As String
    Private _LatestEmailIdInConversation As Integer
    Private _EmailNumberInConversation As Integer
    Private _LatestEmailDocumentTypeId As Integer

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Constructor for the EmailConversationGroup object
    ''' </summary>
    Public Sub New(provider As Provider)
      MyBase.New(provider)

      ' A new group starts collapsed with an Undefined period. The dates, ids and strings keep
      ' their type defaults (the minimum Date, zero, Nothing) until they are set.
      Expanded = False
      DatePeriod = EmailGroupDatePeriod.Undefined

    End Sub

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Indicates whether the email group is expanded in the UI (if supported)
    ''' </summary>
    Public Property Expanded As Boolean
      Get
        Return _Expanded
      End Get
      Set(value As Boolean)
        _Expanded = value
      End Set
    End Property

    Public Property DatePeriod As EmailGroupDatePeriod
      Get
        Return _DatePeriod
      End Get
      Set(value As EmailGroupDatePeriod)
        _DatePeriod = value
      End Set
    End Property

    Public Property StartDate As Date
      Get
        Return _StartDate
      End Get
      Set(value As Date)
        _StartDate = value
      End Set
    End Property

    Public Property EndDate As Date
      Get
        Return _EndDate
      End Get
      Set(value As Date)
        _EndDate = value
      End Set
    End Property

    Public Property Senders As String
      Get
        Return _Senders
      End Get
      Set(value As String)
        _Senders = value
      End Set
    End Property

    Public Property ParentEmailGroupId As Integer
      Get
        Return _ParentEmailGroupId
      End Get
      Set(value As Integer)
        _ParentEmailGroupId = value
      End Set
    End Property

    Public Property ParentEmailGroupName As String
      Get
        Return _ParentEmailGroupName
      End Get
      Set(value As String)
        _ParentEmailGroupName = value
      End Set
    End Property

    Public Property LatestEmailIdInConversation As Integer
      Get
        Return _LatestEmailIdInConversation
      End Get
      Set(value As Integer)
        _LatestEmailIdInConversation = value
      End Set
    End Property

    Public Property EmailNumberInConversation As Integer
      Get
        Return _EmailNumberInConversation
      End Get
      Set(value As Integer)
        _EmailNumberInConversation = value
      End Set
    End Property

    Public Property LatestEmailDocumentTypeId As Integer
      Get
        Return _LatestEmailDocumentTypeId
      End Get
      Set(value As Integer)
        _LatestEmailDocumentTypeId = value
      End Set
    End Property

#End Region


#Region "Xml handling"

    ''' <summary>
    ''' Creates an Xml element of the present EmailConversationGroup object
    ''' </summary>
    Friend Sub ToXml(ByRef currentElement As System.Xml.XmlElement)
      ' Only attributes are added here; the element itself comes from the caller. Each attribute
      ' name must match the one read in FromXml, or that property will not round-trip.
      SetAttribute(currentElement, "expanded", Expanded)
      ' The enum is stored as its integer value, so renumbering EmailGroupDatePeriod members would
      ' change the meaning of groups already saved.
      SetAttribute(currentElement, "datePeriod", CInt(DatePeriod))
      SetAttribute(currentElement, "startDate", StartDate)
      SetAttribute(currentElement, "endDate", EndDate)
      SetAttribute(currentElement, "senders", Senders)
      SetAttribute(currentElement, "parentEmailGroupId", ParentEmailGroupId)
      SetAttribute(currentElement, "parentEmailGroupName", ParentEmailGroupName)
      SetAttribute(currentElement, "latestEmailIdInConversation", LatestEmailIdInConversation)
      SetAttribute(currentElement, "emailNumberInConversation", EmailNumberInConversation)
      SetAttribute(currentElement, "latestEmailDocumentTypeId", LatestEmailDocumentTypeId)
    End Sub

    ''' <summary>
    ''' Sets properties of the present EmailConversationGroup object from infromation in an Xml element
    ''' </summary>
    Friend Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
      ' Each property reads its own attribute by name, so the order of these lines does not
      ' matter.
      Expanded = GetBoolean(currentElement, "expanded")
      ' CType to an enum does not check the value, so a stored integer with no matching member is
      ' still assigned and later prints as the bare number in ToString.
      DatePeriod = CType(GetInteger(currentElement, "datePeriod"), EmailGroupDatePeriod)
      StartDate = GetDate(currentElement, "startDate")
      EndDate = GetDate(currentElement, "endDate")
      Senders = GetString(currentElement, "senders")
      ParentEmailGroupId = GetInteger(currentElement, "parentEmailGroupId")
      ParentEmailGroupName = GetString(currentElement, "parentEmailGroupName")
      LatestEmailIdInConversation = GetInteger(currentElement, "latestEmailIdInConversation")
      EmailNumberInConversation = GetInteger(currentElement, "emailNumberInConversation")
      LatestEmailDocumentTypeId = GetInteger(currentElement, "latestEmailDocumentTypeId")
    End Sub

#End Region

#Region "Public Functions"

    Public Overrides Function ToString() As String
      ' For example, an Undefined period with DisplayName "Inbox" gives "Undefined | Inbox"; the
      ' enum part uses the member name, not its number.
      Return DatePeriod.ToString & " | " & DisplayName

    End Function

#End Region

  End Class

End Namespace
