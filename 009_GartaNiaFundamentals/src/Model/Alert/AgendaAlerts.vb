' Two alert kinds about agenda meetings: one says a meeting document (agenda, appendix, minutes or
' journal) is available, the other says an agenda item was journalized. Each is built by a Create
' factory that rejects a null provider and sets the event type. Its fields are flattened into
' CustomData as XML by PackXml and restored by UnpackXml, so PackXml must run after the properties
' are set and UnpackXml after CustomData is filled. MeetingStart is held in UTC, and its formatted
' local form decides which label template AlertMessage picks.
Imports GartaNia.Fundamentals.Utils
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Agenda
Imports System.Xml

Namespace Model.Alert
  Public Class AgendaInternalPublishedDocumentUpdatedAlert
    Inherits Alert

    ''' <summary>
    ''' Only reachable inside the assembly; outside callers go through Create, which checks the
    ''' provider first.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
      Me.SetProvider(provider)
      Me.EventType = AlertEventType.AgendaInternalPublishedDocumentUpdated
    End Sub

    ''' <summary>
    ''' Throws ArgumentNullException for Nothing, so every instance built here has a provider for
    ''' lazy loading.
    ''' </summary>
    Public Shared Function Create(ByVal provider As Provider) As AgendaInternalPublishedDocumentUpdatedAlert
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return New AgendaInternalPublishedDocumentUpdatedAlert(provider)
    End Function

#Region "PROPERTIES"

    Public Property AgendaCommitteeId As Integer

    Public Property AgendaMeetingId As Integer

    Private _AgendaMeeting As AgendaMeeting
    ''' <summary>
    ''' Loads from AgendaMeetingId only when asked, when nothing is cached and when the id is
    ''' positive; with id 0 or loadIfNotLoaded False it returns Nothing or the value set earlier.
    ''' The cache is not reset when AgendaMeetingId changes.
    ''' </summary>
    Public Overloads Property AgendaMeeting(ByVal loadIfNotLoaded As Boolean) As AgendaMeeting
      Get
        If _AgendaMeeting Is Nothing Then
          If loadIfNotLoaded AndAlso Me.AgendaMeetingId > 0 Then
            _AgendaMeeting = Model.Agenda.AgendaMeeting.LoadById(Me.Provider, Me.AgendaMeetingId, False)
          End If
        End If
        Return _AgendaMeeting
      End Get
      Set(ByVal value As AgendaMeeting)
        _AgendaMeeting = value
      End Set
    End Property


    Public Property MeetingTitle As String

    ''' <summary>
    ''' Stored as UTC; set it through MeetingStartLocalTime to get the conversion.
    ''' </summary>
    Public Property MeetingStart As Date?

    Public ReadOnly Property IsMeetingStartDateFilled As Boolean
      Get
        Return IsDateFilled(Me.MeetingStart)
      End Get
    End Property

    ''' <summary>
    ''' Converts both ways. In a UTC+2 zone, setting 14:00 local stores 12:00 UTC, and reading gives
    ''' 14:00 again.
    ''' </summary>
    Public Property MeetingStartLocalTime() As Date?
      Get
        If (Not Me.MeetingStart.HasValue) Then
          Return Nothing
        End If
        Return Me.MeetingStart.Value.ToLocalTime
      End Get
      Set(ByVal value As Date?)
        If Not value.HasValue Then
          Me.MeetingStart = Nothing
          Return
        End If
        Me.MeetingStart = value.Value.ToUniversalTime
      End Set
    End Property

    ''' <summary>
    ''' AlertMessage treats a null or empty result here as an unknown start and picks a template
    ''' without a date.
    ''' </summary>
    Public ReadOnly Property MeetingStart_AsShortDateTimeString() As String
      Get
        Return GetShortDateTimeString(Me.MeetingStartLocalTime)
      End Get
    End Property

    Public Property AgendaDocumentType() As AgendaItemType

    ''' <summary>
    ''' Minutes and Journal share one label; any other type gives an empty string, which then fills
    ''' the first template slot.
    ''' </summary>
    Public ReadOnly Property AgendaDocumentTypeString() As String
      Get
        Select Case Me.AgendaDocumentType
          Case AgendaItemType.Agenda
            Return Label.GetLabel("@Agenda_Label")
          Case AgendaItemType.AgendaAppendix
            Return Label.GetLabel("@Agenda_Appendix")
          Case AgendaItemType.Minutes, AgendaItemType.Journal
            Return Label.GetLabel("@agenda_minutes")
        End Select
        Return String.Empty
      End Get
    End Property

#End Region

    Public Overrides ReadOnly Property Image() As Images
      Get
        Return Images.AgendaMinutesAdded
      End Get
    End Property

    Public Overrides ReadOnly Property AlertMessage() As String
      Get
        Dim result = String.Empty
        If Me.AgendaDocumentType = AgendaItemType.Journal OrElse Me.AgendaDocumentType = AgendaItemType.Minutes Then
          If String.IsNullOrEmpty(Me.MeetingStart_AsShortDateTimeString) Then
            result = Label.GetLabel("@Agenda_XYAreAvailable", Me.AgendaDocumentTypeString, Me.MeetingTitle)
          Else
            result = Label.GetLabel("@Agenda_XYZAreAvailable", Me.AgendaDocumentTypeString, Me.MeetingTitle, Me.MeetingStart_AsShortDateTimeString)
          End If
        Else
          If String.IsNullOrEmpty(Me.MeetingStart_AsShortDateTimeString) Then
            result = Label.GetLabel("@Agenda_XYIsAvailable", Me.AgendaDocumentTypeString, Me.MeetingTitle)
          Else
            result = Label.GetLabel("@Agenda_XYZIsAvailable", Me.AgendaDocumentTypeString, Me.MeetingTitle, Me.MeetingStart_AsShortDateTimeString)
          End If
        End If
        Return result
      End Get
    End Property

    Friend Overrides Sub PackXml()
      Dim doc As New XmlDocument()
      Dim root As XmlElement = doc.CreateElement("object")
      ' The inner element is named after the runtime type, giving
      ' <object><AgendaInternalPublishedDocumentUpdatedAlert .../></object>.
      Dim cls As XmlElement = root.OwnerDocument.CreateElement(Me.GetType.Name)
      root.AppendChild(cls)
      doc.AppendChild(root)

      SetAttribute(cls, "agendaCommitteeId", Me.AgendaCommitteeId)
      SetAttribute(cls, "agendaMeetingId", Me.AgendaMeetingId)
      SetAttribute(cls, "meetingTitle", Me.MeetingTitle)
      ' An unfilled start is left out, so UnpackXml leaves MeetingStart as it was.
      If Me.IsMeetingStartDateFilled Then
        SetAttribute(cls, "meetingStart", Me.MeetingStart)
      End If
      ' Stored as the enum's integer value so it can be read back with GetInteger.
      SetAttribute(cls, "agendaDocumentType", CInt(Me.AgendaDocumentType))

      Me.CustomData = doc.OuterXml
    End Sub

    Friend Overrides Sub UnpackXml()
      Dim doc As New XmlDocument
      ' Malformed CustomData makes LoadXml throw an XmlException.
      doc.LoadXml(Me.CustomData)

      Dim obj As XmlElement = TryCast(doc.SelectSingleNode("object"), XmlElement)
      Dim elem As XmlElement
      ' Reads the first child of an "object" root. If that root is missing or empty, it falls back
      ' to the document element, which reads a flat layout with the attributes on the root itself.
      If obj IsNot Nothing AndAlso obj.HasChildNodes AndAlso obj.ChildNodes.Count > 0 Then
        ' If the first child is not an element (for example, text), TryCast yields Nothing and no
        ' property is read.
        elem = TryCast(obj.ChildNodes(0), XmlElement)
      Else
        elem = TryCast(doc.SelectSingleNode("/*"), XmlElement)
      End If
      If elem IsNot Nothing Then
        ' Each attribute is applied only if present, so missing ones keep the object's current
        ' values.
        If elem.HasAttribute("agendaCommitteeId") Then
          Me.AgendaCommitteeId = GetInteger(elem, "agendaCommitteeId")
        End If
        If elem.HasAttribute("agendaMeetingId") Then
          Me.AgendaMeetingId = GetInteger(elem, "agendaMeetingId")
        End If

        If elem.HasAttribute("meetingTitle") Then
          Me.MeetingTitle = GetString(elem, "meetingTitle")
        End If

        ' The lookup is Nothing when PackXml skipped an unfilled start.
        If elem.Attributes("meetingStart") IsNot Nothing Then
          Me.MeetingStart = GetDate(elem, "meetingStart")
        End If

        If elem.HasAttribute("agendaDocumentType") Then
          ' The integer is put back into the enum. A number with no named member is still stored,
          ' and AgendaDocumentTypeString then returns an empty string.
          Me.AgendaDocumentType = GetInteger(elem, "agendaDocumentType")
        End If

      End If
    End Sub

    ''' <summary>
    ''' This alert kind can always be followed.
    ''' </summary>
    Public Overrides Function IsFollowAllowed() As Boolean
      Return True
    End Function

  End Class

  Public Class AgendaItemJournalizedAlert
    Inherits Alert

    Friend Sub New(ByVal provider As Provider)
      Me.SetProvider(provider)
      Me.EventType = AlertEventType.AgendaItemJournalized
    End Sub

    Public Shared Function Create(ByVal provider As Provider) As AgendaItemJournalizedAlert
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return New AgendaItemJournalizedAlert(provider)
    End Function

#Region "PROPERTIES"

    Public Property AgendaMeetingId As Integer

    Private _AgendaMeeting As AgendaMeeting
    ''' <summary>
    ''' Same lazy, cached loading as the other alert: it loads only on request, with a positive id
    ''' and an empty cache.
    ''' </summary>
    Public Property AgendaMeeting(ByVal loadIfNotLoaded As Boolean) As AgendaMeeting
      Get
        If _AgendaMeeting Is Nothing Then
          If loadIfNotLoaded AndAlso Me.AgendaMeetingId > 0 Then
            _AgendaMeeting = Model.Agenda.AgendaMeeting.LoadById(Me.Provider, Me.AgendaMeetingId, False)
          End If
        End If
        Return _AgendaMeeting
      End Get
      Set(ByVal value As AgendaMeeting)
        _AgendaMeeting = value
      End Set
    End Property

    Public Property MeetingTitle As String

    Public Property MeetingStart As Date?

    Public ReadOnly Property IsMeetingStartDateFilled As Boolean
      Get
        Return IsDateFilled(Me.MeetingStart)
      End Get
    End Property

    ''' <summary>
    ''' Same UTC storage and local conversion as in the document alert.
    ''' </summary>
    Public Property MeetingStartLocalTime() As Date?
      Get
        If (Not Me.MeetingStart.HasValue) Then
          Return Nothing
        End If
        Return Me.MeetingStart.Value.ToLocalTime
      End Get
      Set(ByVal value As Date?)
        If Not value.HasValue Then
          Me.MeetingStart = Nothing
          Return
        End If
        Me.MeetingStart = value.Value.ToUniversalTime
      End Set
    End Property

    Public ReadOnly Property MeetingStart_AsShortDateTimeString() As String
      Get
        Return GetShortDateTimeString(Me.MeetingStartLocalTime)
      End Get
    End Property

    Public Property AgendaItemTitle As String

#End Region

    Public Overrides ReadOnly Property Image() As Images
      Get
        Return Images.AgendaMinutesJournalized
      End Get
    End Property

    ''' <summary>
    ''' Only two templates, since this alert has no document type; the date form is used whenever
    ''' the formatted local start is non-empty.
    ''' </summary>
    Public Overrides ReadOnly Property AlertMessage() As String
      Get
        Dim result = String.Empty
        If String.IsNullOrEmpty(Me.MeetingStart_AsShortDateTimeString) Then
          result = Label.GetLabel("@Agenda_ItemXJournalized", Me.AgendaItemTitle, Me.MeetingTitle)
        Else
          result = Label.GetLabel("@Agenda_ItemXYJournalized", Me.AgendaItemTitle, Me.MeetingTitle, Me.MeetingStart_AsShortDateTimeString)
        End If
        Return result
      End Get
    End Property


    ''' <summary>
    ''' Same &lt;object&gt;&lt;TypeName/&gt;&lt;/object&gt; layout. It carries no committee id or
    ''' document type, but adds agendaItemTitle.
    ''' </summary>
    Friend Overrides Sub PackXml()
      Dim doc As New XmlDocument()
      Dim root As XmlElement = doc.CreateElement("object")
      Dim cls As XmlElement = root.OwnerDocument.CreateElement(Me.GetType.Name)
      root.AppendChild(cls)
      doc.AppendChild(root)

      SetAttribute(cls, "agendaMeetingId", Me.AgendaMeetingId)
      SetAttribute(cls, "meetingTitle", Me.MeetingTitle)
      ' An unfilled start is omitted, as in the document alert.
      If Me.IsMeetingStartDateFilled Then
        SetAttribute(cls, "meetingStart", Me.MeetingStart)
      End If
      SetAttribute(cls, "agendaItemTitle", Me.AgendaItemTitle)

      Me.CustomData = doc.OuterXml
    End Sub

    ''' <summary>
    ''' Same root fallback and present-only attribute reads as the document alert, so older flat
    ''' payloads still load.
    ''' </summary>
    Friend Overrides Sub UnpackXml()
      Dim doc As New XmlDocument
      doc.LoadXml(Me.CustomData)

      Dim obj As XmlElement = TryCast(doc.SelectSingleNode("object"), XmlElement)
      Dim elem As XmlElement
      If obj IsNot Nothing AndAlso obj.HasChildNodes AndAlso obj.ChildNodes.Count > 0 Then
        elem = TryCast(obj.ChildNodes(0), XmlElement)
      Else
        elem = TryCast(doc.SelectSingleNode("/*"), XmlElement)
      End If
      If elem IsNot Nothing Then
        If elem.HasAttribute("agendaMeetingId") Then
          Me.AgendaMeetingId = GetInteger(elem, "agendaMeetingId")
        End If

        If elem.HasAttribute("meetingTitle") Then
          Me.MeetingTitle = GetString(elem, "meetingTitle")
        End If

        ' Absent when PackXml saw no filled start; MeetingStart is then left unchanged.
        If elem.Attributes("meetingStart") IsNot Nothing Then
          Me.MeetingStart = GetDate(elem, "meetingStart")
        End If

        If elem.HasAttribute("agendaItemTitle") Then
          Me.AgendaItemTitle = GetString(elem, "agendaItemTitle")
        End If
      End If
    End Sub

    ''' <summary>
    ''' Following is always allowed for journalized-item alerts.
    ''' </summary>
    Public Overrides Function IsFollowAllowed() As Boolean
      Return True
    End Function

  End Class

End Namespace
