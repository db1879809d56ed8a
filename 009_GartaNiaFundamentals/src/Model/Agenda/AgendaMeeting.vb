' Models one agenda meeting: its schedule, committee, responsible user and members, plus flags for
' the meeting's generated and published documents. Related objects load lazily through the
' Provider only when a getter is called with True, and persistence and queries pass straight to
' provider.AgendaMeeting. ToXml and FromXml carry the object as attributes, and optional
' attributes keep their defaults when absent. IsJobAvailable decides from Status and the flags
' which actions are offered. GetNeededPermissionsForJob maps each action to the permission
' functions it needs, so callers check both before acting.
Imports System.Xml
Imports System.Net.Mail
Imports GartaNia.Fundamentals.Model.Users


Namespace Model.Agenda

  ''' <summary>
  ''' Instances come from Create, FromXml or the provider's load methods; the Friend constructor
  ''' keeps code in other assemblies from building one directly.
  ''' </summary>
  Public Class AgendaMeeting
    Inherits GartaNiaObject

#Region "Constructors"
    ''' <summary>
    ''' Does no null check on provider; Create adds that guard for outside callers.
    ''' </summary>
    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Throws ArgumentNullException for a missing provider, unlike most shared wrappers below,
    ''' which throw a plain ArgumentException.
    ''' </summary>
    Public Shared Function Create(provider As Provider) As AgendaMeeting
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return New AgendaMeeting(provider)
    End Function
#End Region

#Region "Properties"

    ''' <summary>
    ''' Zero marks an unsaved meeting. The instance Save wrapper returns the provider's result
    ''' without writing anything back into this property.
    ''' </summary>
    Public Property AgendaMeetingId As Integer

    Public Overrides ReadOnly Property IsNewObject As Boolean
      Get
        ' Only the exact value 0 counts as new; any other id, negative ones included, is treated
        ' as existing.
        Return AgendaMeetingId = 0
      End Get
    End Property

    Private _MembersList As GartaNiaObjectList(Of AgendaMeetingMember)
    ''' <summary>
    ''' A parameterised Default property, so meeting(True) yields the member list. The load uses the
    ''' current AgendaMeetingId without checking it. Setting Nothing clears the cache, so the next
    ''' call with True loads again.
    ''' </summary>
    Default Public Property MembersList(loadIfNotLoaded As Boolean) As GartaNiaObjectList(Of AgendaMeetingMember)
      Get
        If _MembersList Is Nothing Then
          If loadIfNotLoaded Then
            _MembersList = AgendaMeetingMember.LoadByMeetingId(Provider, AgendaMeetingId)
          End If
        End If
        ' When nothing is loaded and no load is asked, a new empty list is returned without being
        ' cached, so a later call with True still loads. The getter never returns Nothing.
        If _MembersList Is Nothing Then Return New GartaNiaObjectList(Of AgendaMeetingMember)
        Return _MembersList
      End Get
      Set(value As GartaNiaObjectList(Of AgendaMeetingMember))
        _MembersList = value
      End Set
    End Property

    Public Property AgendaCommitteeId As Integer
    Private _AgendaCommittee As Committee
    ''' <summary>
    ''' Loads only when asked and AgendaCommitteeId is positive; otherwise it may return Nothing.
    ''' Changing AgendaCommitteeId does not clear the cached committee, so assign Nothing here to
    ''' force a reload for the new id.
    ''' </summary>
    Public Property AgendaCommitee(loadIfNotLoaded As Boolean) As Committee
      Get
        If _AgendaCommittee Is Nothing Then
          If loadIfNotLoaded AndAlso AgendaCommitteeId > 0 Then
            _AgendaCommittee = Committee.LoadById(Provider, AgendaCommitteeId)
          End If
        End If
        Return _AgendaCommittee
      End Get
      Set(value As Committee)
        _AgendaCommittee = value
      End Set
    End Property


    ''' <summary>
    ''' Nothing in this class checks Title against this limit; callers that enforce it must do so
    ''' themselves.
    ''' </summary>
    Public Const MEETING_TITLE_MAX_LENGTH As Integer = 300
    Public Property Title As String
    Public Property Location As String
    ''' <summary>
    ''' Kept in universal time when set through StartLocalTime. A value with Kind Unspecified is
    ''' treated as UTC by ToLocalTime, so direct assignments should already be UTC.
    ''' </summary>
    Public Property Start As Date

    ''' <summary>
    ''' Any of three lower bounds counts as "not set", including SqlDateTime.MinValue and everything
    ''' before it. An uninitialised Date (year 1) therefore reports False as well.
    ''' </summary>
    Public ReadOnly Property IsStartDateFilled As Boolean
      Get
        If Start <= GartaNia.Fundamentals.General.MIN_DATE Then Return False
        If Functions.DateTime.IsEmptyDate(Start) Then Return False
        If Start <= SqlTypes.SqlDateTime.MinValue.Value Then Return False
        Return True
      End Get
    End Property

    ''' <summary>
    ''' Converts on every access rather than storing a second value, so Start stays the only stored
    ''' field and both views always agree.
    ''' </summary>
    Public Property StartLocalTime As Date
      Get
        Return Start.ToLocalTime
      End Get
      Set(value As Date)
        Start = value.ToUniversalTime
      End Set
    End Property

    ''' <summary>
    ''' Joins the current culture's short date and short time patterns with a space. Under en-US
    ''' this gives the format "M/d/yyyy h:mm tt", applied to the local time.
    ''' </summary>
    Public ReadOnly Property Start_AsShortDateTimeString As String
      Get
        Return StartLocalTime.ToString(System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern & " " & System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern)
      End Get
    End Property

    ''' <summary>
    ''' Planned end, stored in UTC like Start. Unlike Start, no "is filled" check exists for it, and
    ''' ToXml always writes it.
    ''' </summary>
    Public Property [End] As Date
    Public Property EndLocalTime As Date
      Get
        Return [End].ToLocalTime
      End Get
      Set(value As Date)
        [End] = value.ToUniversalTime
      End Set
    End Property

    ''' <summary>
    ''' Holds SqlDateTime.MinValue after CleanClosedTime, which IsEndedTimeFilled reads as "not
    ''' set".
    ''' </summary>
    Public Property Ended As Date


    ''' <summary>
    ''' Same three-bound test as IsStartDateFilled. A False result also controls whether ToXml and
    ''' ToXmlForObjectAlteredCheck write the "ended" attribute.
    ''' </summary>
    Public ReadOnly Property IsEndedTimeFilled As Boolean
      Get
        If Ended <= GartaNia.Fundamentals.General.MIN_DATE Then Return False
        If Functions.DateTime.IsEmptyDate(Ended) Then Return False
        If Ended <= SqlTypes.SqlDateTime.MinValue.Value Then Return False
        Return True
      End Get
    End Property

    ''' <summary>
    ''' The setter's ToUniversalTime treats an Unspecified Kind as local time, so a value read back
    ''' from XML without kind information may shift.
    ''' </summary>
    Public Property EndedLocalTime As Date
      Get
        Return Ended.ToLocalTime
      End Get
      Set(value As Date)
        Ended = value.ToUniversalTime
      End Set
    End Property

    Public ReadOnly Property Ended_AsShortDateTimeString As String
      Get
        Return EndedLocalTime.ToString(System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern & " " & System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern)
      End Get
    End Property

    Public Property Info As String

    Private _Responsible As Integer
    ''' <summary>
    ''' Any assignment, even of the same id, drops the cached user. The next ResponsibleUser(True)
    ''' then loads the user that matches the new id.
    ''' </summary>
    Public Property Responsible As Integer
      Get
        Return _Responsible
      End Get
      Set(value As Integer)
        _Responsible = value
        _ResponsibleUser = Nothing
      End Set
    End Property

    Private _ResponsibleUser As User
    ''' <summary>
    ''' Loads only when Responsible is positive and loading is requested; otherwise it returns
    ''' whatever is cached, which may be Nothing. ToXml calls it with False, so serialising never
    ''' triggers a load.
    ''' </summary>
    Public Property ResponsibleUser(loadIfNotLoaded As Boolean) As User
      Get
        If _ResponsibleUser Is Nothing Then
          If Responsible > 0 Then
            If loadIfNotLoaded Then
              _ResponsibleUser = User.LoadById(Provider, Responsible, False, False)
            End If
          End If
        End If
        Return _ResponsibleUser
      End Get
      Set(ByVal value As User)
        _ResponsibleUser = value
      End Set
    End Property

    ''' <summary>
    ''' New meetings start in MeetingCreated, the state in which IsJobAvailable offers AdjustMeeting
    ''' and, once items exist, AdjustItems and MakeAgenda.
    ''' </summary>
    Public Property Status As AgendaMeetingStatus = AgendaMeetingStatus.MeetingCreated

    ''' <summary>
    ''' Integer view of Status, relying on implicit conversion between the enum and Integer. The
    ''' setter does no range check, so any integer is stored.
    ''' </summary>
    Public Property StatusInt As Integer
      Get
        Return Status
      End Get
      Set(value As Integer)
        Status = value
      End Set
    End Property

    Public Property AgendaType As AgendaMeetingAgendaType = AgendaMeetingAgendaType.NotDefined
    Public ReadOnly Property AgendaTypeString As String
      Get
        Return AgendaMeetingConverter.AgendaTypeToString(AgendaType)
      End Get
    End Property

    Public Property CreatedBy As Integer
    Public Property Created As Date
    Public Property Tag As String = String.Empty

    ''' <summary>
    ''' These flags and the counts below are plain stored values, filled by loads or FromXml.
    ''' Nothing here recomputes them from the actual items.
    ''' </summary>
    Public Property HasAgendaItems As Boolean

    Public Property HasClosedAgendaItems As Boolean


    Public Property HasDoubleClosedAgendaItems As Boolean

    Public Property AgendaItemsCount As Integer

    Public Property HasAppendixItems As Boolean

    Public Property AppendixItemsCount As Integer
    Public Property HasadhocItems As Boolean

    Public Property AdhocItemsCount As Integer
    Public Property DecisionCount As Integer

    ''' <summary>
    ''' True when the three item counts add up exactly to DecisionCount. For example, 3 agenda + 1
    ''' appendix + 0 ad hoc with DecisionCount 4 gives True, and a meeting with no items and no
    ''' decisions also gives True.
    ''' </summary>
    Public ReadOnly Property AllDecisionsAreCreated As Boolean
      Get
        If AgendaItemsCount + AppendixItemsCount + AdhocItemsCount = DecisionCount Then Return True
        Return False
      End Get
    End Property

    ''' <summary>
    ''' May be Nothing when documents were not loaded; GetDocumentByParams and ToXml both check for
    ''' that.
    ''' </summary>
    Public Property MeetingDocuments As GartaNiaObjectList(Of AgendaGeneratedDocument)

    Public Property DecisionsAreJournalized As Boolean = False
    Public Property AgendaIsGenerated As Boolean = False
    Public Property AppendixIsGenerated As Boolean = False
    Public Property MinutesAreGenerated As Boolean = False

    Public Property ExternalAgendaIsGenerated As Boolean = False
    Public Property ExternalAppendixIsGenerated As Boolean = False
    Public Property ExternalMinutesAreGenerated As Boolean = False

    Public Property AgendaPublishedInternally As Boolean = False
    Public Property AppendixPublishedInternally As Boolean = False
    Public Property MinutesPublishedInternally As Boolean = False

    ''' <summary>
    ''' True as soon as any one of the three document kinds is published internally; the two
    ''' properties below follow the same pattern.
    ''' </summary>
    Public ReadOnly Property IsPublishedInternally As Boolean
      Get
        If AgendaPublishedInternally OrElse AppendixPublishedInternally OrElse MinutesPublishedInternally Then
          Return True
        Else
          Return False
        End If
      End Get
    End Property

    Public Property AgendaPublishedExternally As Boolean = False
    Public Property AppendixPublishedExternally As Boolean = False
    Public Property MinutesPublishedExternally As Boolean = False

    Public ReadOnly Property IsPublishedExternally As Boolean
      Get
        If AgendaPublishedExternally OrElse AppendixPublishedExternally OrElse MinutesPublishedExternally Then
          Return True
        Else
          Return False
        End If
      End Get
    End Property

    Public Property AgendaPublishedToFirstAgenda As Boolean = False
    Public Property AppendixPublishedToFirstAgenda As Boolean = False
    Public Property MinutesPublishedToFirstAgenda As Boolean = False

    Public ReadOnly Property IsPublishedToFirstAgenda As Boolean
      Get
        If AgendaPublishedToFirstAgenda OrElse AppendixPublishedToFirstAgenda OrElse MinutesPublishedToFirstAgenda Then
          Return True
        Else
          Return False
        End If
      End Get
    End Property

    ''' <summary>
    ''' Builds a node by copying a subset of fields, with the committee as the parent. ToNodeBase
    ''' does not use this; it goes through GetMeetingNode and AgendaMeetingNode.Create instead.
    ''' </summary>
    Public Function GetNode() As Nodes.AgendaMeetingNode
      Dim node = New Nodes.AgendaMeetingNode(Provider)
      node.Id = AgendaMeetingId
      node.Name = Title
      node.ParentNodeType = Enums.NodeType.AgendaCommittee
      node.Parent = AgendaCommitteeId
      node.AgendaCommitteeId = AgendaCommitteeId
      node.Location = Location
      node.Start = Start
      node.End = [End]
      node.Ended = Ended
      node.Info = Info
      node.Responsible = Responsible
      node.Status = Status
      node.CreatedBy = CreatedBy
      node.Created = Created
      Return node
    End Function

#End Region

#Region "GetFunctions"

    ''' <summary>
    ''' Linear search that returns the first document matching all three criteria. It returns
    ''' Nothing when the list is missing or nothing matches, so callers must handle Nothing.
    ''' </summary>
    Public Function GetDocumentByParams(agendaDocumentType As Enums.AgendaItemType, statusLocked As Enums.AgendaLockedType, isProforma As Boolean) As AgendaGeneratedDocument
      If MeetingDocuments Is Nothing Then Return Nothing
      For Each document In MeetingDocuments
        If document.AgendaDocumentType = agendaDocumentType AndAlso document.LockedStatus = statusLocked AndAlso document.IsProforma = isProforma Then
          Return document
        End If
      Next
      Return Nothing
    End Function

#End Region

#Region "XML - Methods"

    ''' <summary>
    ''' Writes only the core fields, so two outputs compared for alteration differ only when one of
    ''' those fields changed. It writes Tag, which ToXml does not, so a Tag change is detected here
    ''' but is not carried through ToXml and FromXml.
    ''' </summary>
    Public Overrides Function ToXmlForObjectAlteredCheck(parentElement As XmlElement) As XmlElement
      Dim element = MyBase.ToXml(parentElement)
      SetAttribute(element, "agendaMeetingId", AgendaMeetingId)
      SetAttribute(element, "agendaCommitteeId", AgendaCommitteeId)
      SetAttribute(element, "title", Title)
      SetAttribute(element, "location", Location)
      SetAttribute(element, "start", Start)
      SetAttribute(element, "end", [End])
      If IsEndedTimeFilled Then SetAttribute(element, "ended", Ended)
      SetAttribute(element, "info", Info)
      SetAttribute(element, "responsible", Responsible)
      SetAttribute(element, "status", CInt(Status))
      SetAttribute(element, "created", Created)
      SetAttribute(element, "createdBy", CreatedBy)
      SetAttribute(element, "tag", Tag)
      Return element
    End Function

    ''' <summary>
    ''' The nested responsible user is written only if it is already cached. MeetingDocuments goes
    ''' in as a child list when present. Ended is omitted when not filled, so FromXml leaves it at
    ''' its default.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim element = MyBase.ToXml(parentElement)
      SetAttribute(element, "agendaMeetingId", AgendaMeetingId)
      SetAttribute(element, "agendaCommitteeId", AgendaCommitteeId)
      SetAttribute(element, "title", Title)
      SetAttribute(element, "location", Location)
      SetAttribute(element, "start", Start)
      SetAttribute(element, "end", [End])
      If IsEndedTimeFilled Then SetAttribute(element, "ended", Ended)
      SetAttribute(element, "info", Info)
      SetAttribute(element, "responsible", Responsible)
      If ResponsibleUser(False) IsNot Nothing Then
        ResponsibleUser(False).ToXml(element, "responsibleUser")
      End If
      SetAttribute(element, "status", CInt(Status))
      SetAttribute(element, "created", Created)
      SetAttribute(element, "createdBy", CreatedBy)
      SetAttribute(element, "hasAgendaItems", HasAgendaItems)
      SetAttribute(element, "hasAppendixItems", HasAppendixItems)
      SetAttribute(element, "hasAdhocItems", HasadhocItems)
      SetAttribute(element, "hasClosedAgendaItems", HasClosedAgendaItems)
      SetAttribute(element, "hasDoubleClosedAgendaItems", HasDoubleClosedAgendaItems)
      SetAttribute(element, "agendaItemsCount", AgendaItemsCount)
      SetAttribute(element, "appendixItemsCount", AppendixItemsCount)
      SetAttribute(element, "adhocItemsCount", AdhocItemsCount)
      If MeetingDocuments IsNot Nothing Then
        MeetingDocuments.ToXml(element, "meetingDocuments")
      End If
      SetAttribute(element, "decisionCount", DecisionCount)
      SetAttribute(element, "decisionsAreJournalized", DecisionsAreJournalized)
      SetAttribute(element, "minutesAreGenerated", MinutesAreGenerated)
      SetAttribute(element, "agendaIsGenerated", AgendaIsGenerated)
      SetAttribute(element, "appendixIsGenerated", AppendixIsGenerated)
      SetAttribute(element, "externalAgendaIsGenerated", ExternalAgendaIsGenerated)
      SetAttribute(element, "externalAppendixIsGenerated", ExternalAppendixIsGenerated)
      SetAttribute(element, "externalMinutesAreGenerated", ExternalMinutesAreGenerated)
      SetAttribute(element, "agendaPublishedInternally", AgendaPublishedInternally)
      SetAttribute(element, "appendixPublishedInternally", AppendixPublishedInternally)
      SetAttribute(element, "minutesPublishedInternally", MinutesPublishedInternally)
      SetAttribute(element, "agendaPublishedExternally", AgendaPublishedExternally)
      SetAttribute(element, "appendixPublishedExternally", AppendixPublishedExternally)
      SetAttribute(element, "minutesPublishedExternally", MinutesPublishedExternally)
      SetAttribute(element, "agendaPublishedToFirstAgenda", AgendaPublishedToFirstAgenda)
      SetAttribute(element, "appendixPublishedToFirstAgenda", AppendixPublishedToFirstAgenda)
      SetAttribute(element, "minutesPublishedToFirstAgenda", MinutesPublishedToFirstAgenda)
      SetAttribute(element, "agendaType", CInt(AgendaType))
      Return element
    End Function

    ''' <summary>
    ''' Rejects elements whose tag differs from the class name. Attributes tested for presence
    ''' before reading are optional, so XML written without them still loads with the property
    ''' defaults. The others are read unconditionally.
    ''' </summary>
    Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As AgendaMeeting
      If currentElement.Name <> GetType(AgendaMeeting).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.",
                                                 GetType(AgendaMeeting).Name, currentElement.Name))
      End If
      Dim meeting = New AgendaMeeting(provider)
      With meeting
        .AgendaMeetingId = GetInteger(currentElement, "agendaMeetingId")
        .AgendaCommitteeId = GetInteger(currentElement, "agendaCommitteeId")
        .Title = GetString(currentElement, "title")
        .Location = GetString(currentElement, "location")
        .Start = GetDate(currentElement, "start")
        .End = GetDate(currentElement, "end")
        ' When absent, Ended keeps the default Date, which IsEndedTimeFilled reports as not
        ' filled.
        If currentElement.Attributes("ended") IsNot Nothing Then
          .Ended = GetDate(currentElement, "ended")
        End If
        .Info = GetString(currentElement, "info")
        ' Responsible must be set before ResponsibleUser. Its setter clears the cached user, so
        ' the reverse order would discard the user just read from XML.
        .Responsible = GetInteger(currentElement, "responsible")
        ' The indexer here looks up a child element named responsibleUser, not an attribute,
        ' matching how ToXml nests the user.
        If currentElement("responsibleUser") IsNot Nothing Then
          .ResponsibleUser(False) = User.FromXml(provider, currentElement, "responsibleUser")
        End If
        .Status = CType(GetInteger(currentElement, "status"), AgendaMeetingStatus)
        .CreatedBy = GetInteger(currentElement, "createdBy")
        .Created = GetDate(currentElement, "created")
        .HasAgendaItems = GetBoolean(currentElement, "hasAgendaItems")
        .HasAppendixItems = GetBoolean(currentElement, "hasAppendixItems")
        .HasadhocItems = GetBoolean(currentElement, "hasAdhocItems")
        If currentElement.Attributes("hasClosedAgendaItems") IsNot Nothing Then
          .HasClosedAgendaItems = GetBoolean(currentElement, "hasClosedAgendaItems")
        End If
        If currentElement.Attributes("hasDoubleClosedAgendaItems") IsNot Nothing Then
          .HasDoubleClosedAgendaItems = GetBoolean(currentElement, "hasDoubleClosedAgendaItems")
        End If

        .AgendaItemsCount = GetInteger(currentElement, "agendaItemsCount")
        .AppendixItemsCount = GetInteger(currentElement, "appendixItemsCount")
        .AdhocItemsCount = GetInteger(currentElement, "adhocItemsCount")
        ' Uses the provider's AgendaGeneratedDocument member when rebuilding the list, so the
        ' provider passed in must be usable, not just present.
        .MeetingDocuments = GartaNiaObjectList(Of AgendaGeneratedDocument).FromXml(provider.AgendaGeneratedDocument, currentElement, "meetingDocuments")
        .DecisionCount = GetInteger(currentElement, "decisionCount")
        If currentElement.Attributes("decisionsAreJournalized") IsNot Nothing Then
          .DecisionsAreJournalized = GetBoolean(currentElement, "decisionsAreJournalized")
        End If
        If currentElement.Attributes("minutesAreGenerated") IsNot Nothing Then
          .MinutesAreGenerated = GetBoolean(currentElement, "minutesAreGenerated")
        End If
        If currentElement.Attributes("agendaIsGenerated") IsNot Nothing Then
          .AgendaIsGenerated = GetBoolean(currentElement, "agendaIsGenerated")
        End If
        If currentElement.Attributes("appendixIsGenerated") IsNot Nothing Then
          .AppendixIsGenerated = GetBoolean(currentElement, "appendixIsGenerated")
        End If

        If currentElement.Attributes("externalAgendaIsGenerated") IsNot Nothing Then
          .ExternalAgendaIsGenerated = GetBoolean(currentElement, "externalAgendaIsGenerated")
        End If
        If currentElement.Attributes("externalAppendixIsGenerated") IsNot Nothing Then
          .ExternalAppendixIsGenerated = GetBoolean(currentElement, "externalAppendixIsGenerated")
        End If
        If currentElement.Attributes("externalMinutesAreGenerated") IsNot Nothing Then
          .ExternalMinutesAreGenerated = GetBoolean(currentElement, "externalMinutesAreGenerated")
        End If

        If currentElement.Attributes("agendaPublishedInternally") IsNot Nothing Then
          .AgendaPublishedInternally = GetBoolean(currentElement, "agendaPublishedInternally")
        End If
        If currentElement.Attributes("appendixPublishedInternally") IsNot Nothing Then
          .AppendixPublishedInternally = GetBoolean(currentElement, "appendixPublishedInternally")
        End If
        If currentElement.Attributes("minutesPublishedInternally") IsNot Nothing Then
          .MinutesPublishedInternally = GetBoolean(currentElement, "minutesPublishedInternally")
        End If

        If currentElement.Attributes("agendaPublishedExternally") IsNot Nothing Then
          .AgendaPublishedExternally = GetBoolean(currentElement, "agendaPublishedExternally")
        End If
        If currentElement.Attributes("appendixPublishedExternally") IsNot Nothing Then
          .AppendixPublishedExternally = GetBoolean(currentElement, "appendixPublishedExternally")
        End If
        If currentElement.Attributes("minutesPublishedExternally") IsNot Nothing Then
          .MinutesPublishedExternally = GetBoolean(currentElement, "minutesPublishedExternally")
        End If

        ' Without this attribute AgendaType stays NotDefined, its initializer value.
        If currentElement.Attributes("agendaType") IsNot Nothing Then
          .AgendaType = CType(GetInteger(currentElement, "agendaType"), AgendaMeetingAgendaType)
        End If

        If currentElement.Attributes("agendaPublishedToFirstAgenda") IsNot Nothing Then
          .AgendaPublishedToFirstAgenda = GetBoolean(currentElement, "agendaPublishedToFirstAgenda")
        End If
        If currentElement.Attributes("appendixPublishedToFirstAgenda") IsNot Nothing Then
          .AppendixPublishedToFirstAgenda = GetBoolean(currentElement, "appendixPublishedToFirstAgenda")
        End If
        If currentElement.Attributes("minutesPublishedToFirstAgenda") IsNot Nothing Then
          .MinutesPublishedToFirstAgenda = GetBoolean(currentElement, "minutesPublishedToFirstAgenda")
        End If
      End With
      Return meeting
    End Function

#End Region

#Region "Shared functions using provider"

    ''' <summary>
    ''' Each shared method below checks only the provider and then hands its arguments to
    ''' provider.AgendaMeeting unchanged. Validation, if any, happens there.
    ''' </summary>
    Public Shared Function Save(provider As Provider, meeting As AgendaMeeting) As Integer
      If provider Is Nothing Then Throw New ArgumentException("provider is nothing")
      Return provider.AgendaMeeting.Save(meeting)
    End Function

    Public Shared Sub Delete(provider As Provider, meetingId As Integer)
      If provider Is Nothing Then Throw New ArgumentException("provider is nothing")
      provider.AgendaMeeting.Delete(meetingId)
    End Sub

    Public Shared Sub SaveStatus(provider As Provider, meetingId As Integer, status As AgendaMeetingStatus)
      If provider Is Nothing Then Throw New ArgumentException("provider is nothing")
      provider.AgendaMeeting.SaveStatus(meetingId, status)
    End Sub

    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of AgendaMeeting)
      If provider Is Nothing Then Throw New ArgumentException("provider is nothing")
      Return provider.AgendaMeeting.LoadAll
    End Function

    Public Shared Function LoadUpcoming(provider As Provider, committeeId As Integer) As GartaNiaObjectList(Of AgendaMeeting)
      If provider Is Nothing Then Throw New ArgumentException("provider is nothing")
      ' A committee id of zero or less returns an empty list without calling the provider;
      ' LoadCompleted does the same. The other loads pass any id through.
      If committeeId <= 0 Then Return New GartaNiaObjectList(Of AgendaMeeting)
      Return provider.AgendaMeeting.LoadUpcoming(committeeId)
    End Function

    Public Shared Function LoadAvailableForAgendaItemMovement(provider As Provider, committeeId As Integer) As GartaNiaObjectList(Of AgendaMeeting)
      If provider Is Nothing Then Throw New ArgumentException("provider is nothing")
      Return provider.AgendaMeeting.LoadAvailableForAgendaItemMovement(committeeId)
    End Function

    Public Shared Function LoadCompleted(provider As Provider, committeeId As Integer) As GartaNiaObjectList(Of AgendaMeeting)
      If provider Is Nothing Then Throw New ArgumentException("provider is nothing")
      If committeeId <= 0 Then Return New GartaNiaObjectList(Of AgendaMeeting)
      Return provider.AgendaMeeting.LoadCompleted(committeeId)
    End Function

    Public Shared Function LoadYearsByCommitteeId(provider As Provider, committeeId As Integer) As GartaNiaObjectList(Of Integer)
      If provider Is Nothing Then Throw New ArgumentException("provider is nothing")
      Return provider.AgendaMeeting.LoadYearsByCommitteeId(committeeId)
    End Function

    Public Shared Function LoadByCommitteeId(provider As Provider, committeeId As Integer) As GartaNiaObjectList(Of AgendaMeeting)
      If provider Is Nothing Then Throw New ArgumentException("provider is nothing")
      Return provider.AgendaMeeting.LoadByCommitteeId(committeeId)
    End Function

    Public Shared Function LoadByCommitteeIdWithInternalPublishData(provider As Provider, committeeId As Integer, forMobile As Boolean) As GartaNiaObjectList(Of AgendaMeeting)
      If provider Is Nothing Then Throw New ArgumentException("provider is nothing")
      Return provider.AgendaMeeting.LoadByCommitteeIdWithInternalPublishData(committeeId, forMobile)
    End Function
    Public Shared Function LoadByCommitteeAndYear(provider As Provider, committeeId As Integer, year As Integer) As GartaNiaObjectList(Of AgendaMeeting)
      If provider Is Nothing Then Throw New ArgumentException("provider is nothing")
      Return provider.AgendaMeeting.LoadByCommitteeAndYear(committeeId, year)
    End Function

    Public Shared Function LoadById(provider As Provider, meetingId As Integer, loadFilteredMeetingDocuments As Boolean) As AgendaMeeting
      If provider Is Nothing Then Throw New ArgumentException("provider is nothing")
      Return provider.AgendaMeeting.LoadById(meetingId, loadFilteredMeetingDocuments)
    End Function


    ''' <summary>
    ''' Groups by the year of Start as stored, which is UTC, so a meeting close to midnight on New
    ''' Year can fall in a different year than its local display. The result is distinct years,
    ''' newest first; three meetings across two years give a two-item list. A Nothing list makes the
    ''' LINQ call throw.
    ''' </summary>
    Public Shared Function GetMeetingListYears(meetingList As GartaNiaObjectList(Of AgendaMeeting)) As IList(Of Integer)
      Dim list = meetingList _
                          .GroupBy(Function(s) s.Start.Year) _
                          .Select(Function(s) s.Key) _
                          .OrderByDescending(Function(s) s) _
                          .ToList
      Return list
    End Function

    Public Shared Sub GenerateInternalPublishedDocumentUpdatedAlerts(provider As Provider, meetingId As Integer, publishedDocumentType As Enums.NodeType)
      If provider Is Nothing Then Throw New ArgumentException("provider is nothing")
      provider.AgendaMeeting.GenerateInternalPublishedDocumentUpdatedAlerts(meetingId, publishedDocumentType)
    End Sub

    Public Shared Sub UpdateExternalPublishState(provider As Provider, meetingId As Integer, publishAgenda As Boolean, publishAppendix As Boolean, publishMinutes As Boolean)
      If provider Is Nothing Then Throw New ArgumentException("provider is nothing")
      provider.AgendaMeeting.UpdateExternalPublishState(meetingId, publishAgenda, publishAppendix, publishMinutes)

    End Sub
    ''' <summary>
    ''' The timestamp comes from the caller rather than being read here, so one operation can pass
    ''' the same value to several calls.
    ''' </summary>
    Public Shared Sub CopyExternalPdfFilesAndAttachments(provider As Provider, meetingId As Integer, currentDateTime As Date)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      provider.AgendaMeeting.CopyExternalPdfFilesAndAttachments(meetingId, currentDateTime)
    End Sub

    Public Shared Sub UpdateFirstAgendaPublishState(provider As Provider, meetingId As Integer, publishAgenda As Boolean, publishAppendix As Boolean, publishMinutes As Boolean)
      If provider Is Nothing Then Throw New ArgumentException("provider is nothing")
      provider.AgendaMeeting.UpdateFirstAgendaPublishState(meetingId, publishAgenda, publishAppendix, publishMinutes)
    End Sub


    ''' <summary>
    ''' The user ids travel as a single string, in whatever format provider.AgendaMeeting expects.
    ''' </summary>
    Public Shared Sub EmailNotification_SaveForSend(provider As Provider, meetingId As Integer, userIdList As String, publishedDocumentType As Enums.NodeType)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      provider.AgendaMeeting.EmailNotification_SaveForSend(meetingId, userIdList, publishedDocumentType)
    End Sub

    Public Shared Function EmailNotification_LoadForSend(provider As Provider) As GartaNiaObjectList(Of EmailNotification)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.AgendaMeeting.EmailNotification_LoadForSend
    End Function

    ''' <summary>
    ''' The id string is passed through untouched, in the format the provider defines for sent
    ''' notifications.
    ''' </summary>
    Public Shared Sub EmailNotification_DeleteSentItems(provider As Provider, idList As String)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      provider.AgendaMeeting.EmailNotification_DeleteSentItems(idList)
    End Sub

#End Region

#Region "Clone"
    ''' <summary>
    ''' Shadows the base Clone to return the typed object. DirectCast throws InvalidCastException if
    ''' the base clone is not an AgendaMeeting.
    ''' </summary>
    Public Shadows Function Clone() As AgendaMeeting
      Return DirectCast(MyBase.Clone, AgendaMeeting)
    End Function

    Public Overrides Function ToNodeBase() As Nodes.NodeBase
      Return GetMeetingNode()
    End Function

    Public Function GetMeetingNode() As Nodes.AgendaMeetingNode
      Return Nodes.AgendaMeetingNode.Create(Me)
    End Function

    ''' <summary>
    ''' Writes the SqlDateTime.MinValue sentinel instead of clearing the field. IsEndedTimeFilled
    ''' then reports False, and the XML methods stop writing "ended".
    ''' </summary>
    Public Sub CleanClosedTime()
      Ended = SqlTypes.SqlDateTime.MinValue.Value
    End Sub

#End Region

#Region "WrapperFunctions"
    ''' <summary>
    ''' These wrappers supply this instance's Provider and AgendaMeetingId. For an unsaved meeting
    ''' the id is 0, and that value still reaches the provider.
    ''' </summary>
    Public Function Save() As Integer
      Return Save(Provider, Me)
    End Function

    Public Sub GenerateInternalPublishedDocumentUpdatedAlerts(publishedDocumentType As Enums.NodeType)
      GenerateInternalPublishedDocumentUpdatedAlerts(Provider, AgendaMeetingId, publishedDocumentType)
    End Sub

    Public Sub UpdateExternalPublishState(publishAgenda As Boolean, publishAppendix As Boolean, publishMinutes As Boolean)
      UpdateExternalPublishState(Provider, AgendaMeetingId, publishAgenda, publishAppendix, publishMinutes)
    End Sub
    Public Sub CopyExternalPdfFilesAndAttachments(currentDateTime As Date)
      CopyExternalPdfFilesAndAttachments(Provider, AgendaMeetingId, currentDateTime)
    End Sub
    Public Sub UpdateFirstAgendaPublishState(publishAgenda As Boolean, publishAppendix As Boolean, publishMinutes As Boolean)
      UpdateFirstAgendaPublishState(Provider, AgendaMeetingId, publishAgenda, publishAppendix, publishMinutes)
    End Sub
#End Region

#Region "Job section"
    ''' <summary>
    ''' Rebuilds the full list of offered jobs on each call and then tests membership. Status blocks
    ''' add jobs; ChangeResponsible, UpdateVotes, RequestAssignTags and Delete are added in every
    ''' status. Permissions are not checked here. Example: in AgendaLocked with HasAppendixItems and
    ''' a generated but unpublished agenda, the list gains MakeAppendix, MakeMinutes,
    ''' ManageAttachments, GenerateMeetingDocuments, CreateAppendix, Publish and CopyToOutbox.
    ''' </summary>
    Public Function IsJobAvailable(job As Enums.Job) As Boolean
      Dim joblist = New List(Of Enums.Job)
      ' Delegates to IsAllowedToUseMeetingModeByStatus, so meeting mode is offered only in
      ' MeetingStarted.
      If IsAllowedToUseMeetingModeByStatus() Then
        joblist.Add(Enums.Job.UseMeetingMode)
      End If
      ' AdjustItems and MakeAgenda need at least one agenda item; AdjustMeeting does not.
      If Status = AgendaMeetingStatus.MeetingCreated Then
        If HasAgendaItems Then
          joblist.Add(Enums.Job.AdjustItems)
          joblist.Add(Enums.Job.MakeAgenda)
        End If
        joblist.Add(Enums.Job.AdjustMeeting)
      End If

      If Status = AgendaMeetingStatus.AgendaLocked Then
        If HasAppendixItems Then
          joblist.Add(Enums.Job.MakeAppendix)
        End If
        joblist.Add(Enums.Job.MakeMinutes)
        joblist.Add(Enums.Job.ManageAttachments)
        joblist.Add(Enums.Job.GenerateMeetingDocuments)
        If AgendaIsGenerated AndAlso HasAppendixItems Then joblist.Add(Enums.Job.CreateAppendix)
        If AgendaIsGenerated AndAlso Not AgendaPublishedInternally Then joblist.Add(Enums.Job.Publish)
        If AgendaIsGenerated AndAlso AgendaPublishedInternally Then joblist.Add(Enums.Job.UpdatePublish)
        If AgendaIsGenerated Then joblist.Add(Enums.Job.CopyToOutbox)
      End If

      If Status = AgendaMeetingStatus.AppendixLocked Then
        joblist.Add(Enums.Job.ManageAttachments)
        joblist.Add(Enums.Job.GenerateMeetingDocuments)
        If AgendaIsGenerated AndAlso HasAppendixItems Then joblist.Add(Enums.Job.CreateMinutes)

        joblist.Add(Enums.Job.MakeAdhocItems)
        ' The agenda and appendix are judged separately. When one is published and the other is
        ' not, both Publish and UpdatePublish are offered.
        If (AgendaIsGenerated AndAlso Not AgendaPublishedInternally) OrElse (AppendixIsGenerated AndAlso Not AppendixPublishedInternally) Then joblist.Add(Enums.Job.Publish)
        If (AgendaIsGenerated AndAlso AgendaPublishedInternally) OrElse (AppendixIsGenerated AndAlso AppendixPublishedInternally) Then joblist.Add(Enums.Job.UpdatePublish)
        If AgendaIsGenerated OrElse AppendixIsGenerated Then joblist.Add(Enums.Job.CopyToOutbox)
      End If


      ' With appendix items, ad hoc items are offered; without them, MakeMinutes is offered
      ' instead.
      If Status = AgendaMeetingStatus.MeetingStarted Then
        If HasAppendixItems Then
          joblist.Add(Enums.Job.MakeAdhocItems)
        Else
          joblist.Add(Enums.Job.MakeMinutes)
        End If
        joblist.Add(Enums.Job.EditDecisions)
        joblist.Add(Enums.Job.GenerateMeetingDocuments)
        If AgendaIsGenerated AndAlso HasAppendixItems Then joblist.Add(Enums.Job.CreateMinutes)
        If (AgendaIsGenerated AndAlso Not AgendaPublishedInternally) OrElse (AppendixIsGenerated AndAlso Not AppendixPublishedInternally) Then joblist.Add(Enums.Job.Publish)
        If (AgendaIsGenerated AndAlso AgendaPublishedInternally) OrElse (AppendixIsGenerated AndAlso AppendixPublishedInternally) Then joblist.Add(Enums.Job.UpdatePublish)
        If AgendaIsGenerated OrElse AppendixIsGenerated Then joblist.Add(Enums.Job.CopyToOutbox)
      End If

      If Status = AgendaMeetingStatus.MeetingEnded Then
        joblist.Add(Enums.Job.ManageAttachments)
        joblist.Add(Enums.Job.ChangeEndedTime)
        joblist.Add(Enums.Job.NavigateToDirectives)
      End If

      ' FinalizeMinutes and SendToJournal disappear once DecisionsAreJournalized is set, while the
      ' publish jobs below remain in MinutesLocked.
      If Status = AgendaMeetingStatus.MinutesLocked AndAlso Not DecisionsAreJournalized Then
        joblist.Add(Enums.Job.FinalizeMinutes)
        joblist.Add(Enums.Job.SendToJournal)
      End If
      If Status = AgendaMeetingStatus.MinutesLocked Then
        If MinutesAreGenerated AndAlso Not MinutesPublishedInternally Then joblist.Add(Enums.Job.Publish)
        If MinutesAreGenerated AndAlso MinutesPublishedInternally Then joblist.Add(Enums.Job.UpdatePublish)
        If MinutesAreGenerated() Then joblist.Add(Enums.Job.CopyToOutbox)

      End If

      joblist.Add(Enums.Job.ChangeResponsible)

      joblist.Add(Enums.Job.UpdateVotes)
      joblist.Add(Enums.Job.RequestAssignTags)

      joblist.Add(Enums.Job.Delete)

      ' Offered only while minutes are locked and generated but decisions are not yet journalized.
      If Status = AgendaMeetingStatus.MinutesLocked AndAlso Not DecisionsAreJournalized AndAlso MinutesAreGenerated Then
        joblist.Add(Enums.Job.DeleteInnerDocByMeeting)
      End If

      ' Depends only on the three counts, not on Status, so an empty meeting offers EmptyMeeting
      ' in every status.
      If AgendaItemsCount = 0 AndAlso AppendixItemsCount = 0 AndAlso AdhocItemsCount = 0 Then
        joblist.Add(Enums.Job.EmptyMeeting)
      End If


      If joblist.Contains(job) Then Return True
      Return False
    End Function

    Public Function IsJobAvailableForModuleAdmin(job As Enums.Job) As Boolean
      Return False
    End Function
    ''' <summary>
    ''' Returns the permission functions for one job; a job matched by no branch yields an empty
    ''' list. Branches are independent If statements, so the list can hold more than one entry.
    ''' </summary>
    Public Function GetNeededPermissionsForJob(job As Enums.Job) As List(Of Enums.Function)
      Dim functionNames As New List(Of Enums.Function)

      If job = Enums.Job.AdjustItems Then functionNames.Add(Enums.Function.Agenda_Agenda_AgendaManager)
      If job = Enums.Job.GenerateMeetingDocuments Then functionNames.Add(Enums.Function.Agenda_Agenda_AgendaManager)
      If job = Enums.Job.MakeAppendix Then functionNames.Add(Enums.Function.Agenda_Agenda_AgendaManager)
      If job = Enums.Job.CreateMinutes Then functionNames.Add(Enums.Function.Agenda_Agenda_AgendaManager)
      If job = Enums.Job.MakeAdhocItems Then functionNames.Add(Enums.Function.Agenda_Agenda_AgendaManager)

      If job = Enums.Job.ManageAttachments Then functionNames.Add(Enums.Function.Agenda_Agenda_EnterDecisionsAndLockMinutes)
      If job = Enums.Job.EditDecisions Then functionNames.Add(Enums.Function.Agenda_Agenda_EnterDecisionsAndLockMinutes)
      If job = Enums.Job.ChangeEndedTime Then functionNames.Add(Enums.Function.Agenda_Agenda_EnterDecisionsAndLockMinutes)
      If job = Enums.Job.SendToJournal Then functionNames.Add(Enums.Function.Agenda_Agenda_EnterDecisionsAndLockMinutes)

      If job = Enums.Job.MakeAgenda Then functionNames.Add(Enums.Function.Agenda_Agenda_AgendaManager)

      If job = Enums.Job.CreateAppendix Then functionNames.Add(Enums.Function.Agenda_Agenda_AgendaManager)

      If job = Enums.Job.NavigateToDirectives Then functionNames.Add(Enums.Function.Agenda_Agenda_EnterDecisionsAndLockMinutes)

      If job = Enums.Job.MakeMinutes Then functionNames.Add(Enums.Function.Agenda_Agenda_AgendaManager)

      If job = Enums.Job.FinalizeMinutes Then functionNames.Add(Enums.Function.Agenda_Agenda_EnterDecisionsAndLockMinutes)

      ' EmptyMeeting matches this branch and the next one, so its list contains CreateEditMeetings
      ' twice.
      If (job = Enums.Job.Delete) OrElse (job = Enums.Job.EmptyMeeting) Then
        functionNames.Add(Enums.Function.Agenda_Agenda_CreateEditMeetings)
      End If
      If (job = Enums.Job.EmptyMeeting) Then
        functionNames.Add(Enums.Function.Agenda_Agenda_CreateEditMeetings)
      End If
      If (job = Enums.Job.ChangeResponsible) Then
        functionNames.Add(Enums.Function.Agenda_Agenda_CreateEditMeetings)
      End If


      ' These two jobs get NotDefined rather than an empty list, so a caller still receives one
      ' entry for them.
      If (job = Enums.Job.RequestAssignTags) Or (job = Enums.Job.UpdateVotes) Then
        functionNames.Add(Enums.Function.NotDefined)
      End If

      If job = Enums.Job.AdjustMeeting Then functionNames.Add(Enums.Function.Agenda_Agenda_AgendaManager)
      If job = Enums.Job.DeleteInnerDocByMeeting Then functionNames.Add(Enums.Function.Agenda_Agenda_EnterDecisionsAndLockMinutes)

      If job = Enums.Job.UseMeetingMode Then
        'Make XOR of all functions that are allowed to use meeting mode.
        functionNames.Add(Enums.Function.Agenda_Agenda_AgendaManager)
        functionNames.Add(Enums.Function.Agenda_Agenda_EnterDecisionsAndLockMinutes)
      End If

      ' The required permission follows Status. In MinutesLocked the publish jobs concern the
      ' minutes and need EnterDecisionsAndLockMinutes; in every other status they need
      ' AgendaManager.
      If job = Enums.Job.Publish OrElse job = Enums.Job.UpdatePublish OrElse job = Enums.Job.CopyToOutbox Then
        If Status = AgendaMeetingStatus.MinutesLocked Then
          functionNames.Add(Enums.Function.Agenda_Agenda_EnterDecisionsAndLockMinutes)
        Else
          functionNames.Add(Enums.Function.Agenda_Agenda_AgendaManager)
        End If
      End If

      Return functionNames
    End Function

    ''' <summary>
    ''' Decision editing is tied to MeetingStarted, the same status in which IsJobAvailable offers
    ''' EditDecisions.
    ''' </summary>
    Public Function IsAllowedToEditDecisionByStatus() As Boolean
      Return Status = AgendaMeetingStatus.MeetingStarted
    End Function

    ''' <summary>
    ''' Narrower than IsJobAvailable, which also offers CopyToOutbox in AgendaLocked, AppendixLocked
    ''' and MeetingStarted once documents are generated.
    ''' </summary>
    Public Function IsAllowedToCopyToOutboxByStatus() As Boolean
      Return Status = AgendaMeetingStatus.MinutesLocked
    End Function

    Public Function IsAllowedToUseMeetingModeByStatus() As Boolean
      Return Status = AgendaMeetingStatus.MeetingStarted
    End Function

#End Region


  End Class

End Namespace
