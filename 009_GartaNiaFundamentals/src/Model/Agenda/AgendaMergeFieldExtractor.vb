' Fills merge-field values for a committee's agenda, appendix, minutes and related generated
' documents. A caller builds the extractor with either a single-meeting context or a
' committee-and-year context, then calls FillProperties. FillProperties walks the supplied
' AgendaMergeProperty tree and writes each PropertyValue in place, choosing a handler from the
' numeric range of PropertyField. The document-level LockedStatus and each agenda item's own
' LockedType together decide which titles, case numbers, content paths and attachment links
' appear, and whether internal or external committee labels and formats are used. Both
' constructors and the shared GetAgendaGeneratedDocumentName change the current thread's culture,
' which later date formatting depends on.
Imports System.Collections.Generic
Imports Gartania.StringHelperFunctions
Imports GartaNia.Fundamentals.Enums


Namespace Model.Agenda
''' <summary>
''' One instance holds the context for one merge run. Lazily cached values such as the filtered
''' committee members and the custom culture are computed once per instance, so changed inputs need
''' a new extractor.
''' </summary>
Public Class AgendaMergeFieldExtractor

#Region "Properties"

	''' <summary>
	''' When True, GetMeetingType moves the meeting status one step ahead and prefixes the proforma
	''' label. The constructor copies the flag in, but callers can change it before FillProperties.
	''' </summary>
	Public Property IsProforma As Boolean

	''' <summary>
	''' Base address for internal attachment links built by CreateLinkToDocument. Only the first
	''' constructor sets it; when it is empty, internal links come out empty.
	''' </summary>
	Private Property DocumentServiceUrl As String

	Private _CurrentAgendaVersion As String
	''' <summary>
	''' The getter turns Nothing into an empty string, so GetAgendaVersion never returns Nothing.
	''' </summary>
	Private Property CurrentAgendaVersion() As String
		Get
			If _CurrentAgendaVersion Is Nothing Then
				_CurrentAgendaVersion = String.Empty
			End If
			Return _CurrentAgendaVersion
		End Get
		Set(value As String)
			_CurrentAgendaVersion = value
		End Set
	End Property
	Private _Meeting As AgendaMeeting
	''' <summary>
	''' Default meeting for meeting-level fields. The committee/year constructor leaves it Nothing,
	''' so fields that read it directly (decision, outbox, external links) need the first
	''' constructor.
	''' </summary>
	Private Property Meeting() As AgendaMeeting
		Get
			Return _Meeting
		End Get
		Set(value As AgendaMeeting)
			_Meeting = value
		End Set
	End Property
	Private _Committee As Committee
	Private Property Committee() As Committee
		Get
			Return _Committee
		End Get
		Set(value As Committee)
			_Committee = value
		End Set
	End Property
	Private _AgendaType As AgendaItemType
	''' <summary>
	''' Kind of document being produced. It picks between the agenda, supplement and minutes labels
	''' in GetMeetingType, and between the two link styles in CreateHyperlink.
	''' </summary>
	Private Property AgendaType() As AgendaItemType
		Get
			Return _AgendaType
		End Get
		Set(value As AgendaItemType)
			_AgendaType = value
		End Set
	End Property
	Private _LockedStatus As AgendaLockedType
	''' <summary>
	''' Visibility level of the whole document. Compared with each item's LockedType, it decides
	''' what item data is exposed, and External switches every label and format to the committee's
	''' external set.
	''' </summary>
	Private Property LockedStatus() As AgendaLockedType
		Get
			Return _LockedStatus
		End Get
		Set(value As AgendaLockedType)
			_LockedStatus = value
		End Set
	End Property
	Private _AgendaMergePropertyList As GartaNiaObjectList(Of AgendaMergeProperty)
	''' <summary>
	''' The getter creates an empty list when none was supplied, so FillProperties on a Nothing list
	''' iterates nothing instead of failing.
	''' </summary>
	Private Property AgendaMergePropertyList() As GartaNiaObjectList(Of AgendaMergeProperty)
		Get
			If _AgendaMergePropertyList Is Nothing Then
				_AgendaMergePropertyList = New GartaNiaObjectList(Of AgendaMergeProperty)
			End If
			Return _AgendaMergePropertyList
		End Get
		Set(value As GartaNiaObjectList(Of AgendaMergeProperty))
			_AgendaMergePropertyList = value
		End Set
	End Property
	Private _MembersList As GartaNiaObjectList(Of AgendaMeetingMember)
	''' <summary>
	''' Attendance records for the meeting. The attendee getters filter it by status and function
	''' and return an empty string when it is Nothing or empty.
	''' </summary>
	Private Property MembersList() As GartaNiaObjectList(Of AgendaMeetingMember)
		Get
			Return _MembersList
		End Get
		Set(value As GartaNiaObjectList(Of AgendaMeetingMember))
			_MembersList = value
		End Set
	End Property
	Private _CommitteeMembersList As GartaNiaObjectList(Of CommitteeMember)
	Private Property CommitteeMembersList() As GartaNiaObjectList(Of CommitteeMember)
		Get
			Return _CommitteeMembersList
		End Get
		Set(value As GartaNiaObjectList(Of CommitteeMember))
			_CommitteeMembersList = value
		End Set
	End Property
	Private _FilteredCommitteeMembersList As GartaNiaObjectList(Of CommitteeMember)
	''' <summary>
	''' Built on first access from CommitteeMembersList, keeping only members whose MemberType is
	''' Active, and then cached. Later changes to CommitteeMembersList are not picked up. It is
	''' never Nothing, only possibly empty.
	''' </summary>
	Private ReadOnly Property FilteredCommitteeMembersList() As GartaNiaObjectList(Of CommitteeMember)
		Get
			If _FilteredCommitteeMembersList Is Nothing Then
				_FilteredCommitteeMembersList = New GartaNiaObjectList(Of CommitteeMember)
				If CommitteeMembersList IsNot Nothing AndAlso CommitteeMembersList.Count > 0 Then
					For Each member As CommitteeMember In CommitteeMembersList
						If member.MemberType = AgendaMemberType.Active Then
							_FilteredCommitteeMembersList.Add(member)
						End If
					Next
				End If
			End If
			Return _FilteredCommitteeMembersList
		End Get
	End Property
	Private _Year As Integer
	''' <summary>
	''' Only the committee/year constructor sets this; otherwise it stays 0, which
	''' CreateLinkToExternalDocument treats as "use the meeting start year".
	''' </summary>
	Private Property Year() As Integer
		Get
			Return _Year
		End Get
		Set(value As Integer)
			_Year = value
		End Set
	End Property
	Private _MeetingLinkTemplate As String
	''' <summary>
	''' Returned unchanged by GetMeetingLinkToPDF for externally published meetings;
	''' MeetingNoLinkTemplate is used otherwise. Both getters turn Nothing into an empty string.
	''' </summary>
	Private Property MeetingLinkTemplate() As String
		Get
			If _MeetingLinkTemplate Is Nothing Then
				_MeetingLinkTemplate = String.Empty
			End If
			Return _MeetingLinkTemplate
		End Get
		Set(value As String)
			_MeetingLinkTemplate = value
		End Set
	End Property
	Private _MeetingNoLinkTemplate As String
	Private Property MeetingNoLinkTemplate() As String
		Get
			If _MeetingNoLinkTemplate Is Nothing Then
				_MeetingNoLinkTemplate = String.Empty
			End If
			Return _MeetingNoLinkTemplate
		End Get
		Set(value As String)
			_MeetingNoLinkTemplate = value
		End Set
	End Property
	Private _CultureName As String
	''' <summary>
	''' Stored only by the committee/year constructor. GetLinkToPDF passes it on to
	''' GetAgendaGeneratedDocumentName, which skips the culture change when it is Nothing or empty.
	''' </summary>
	Private Property CultureName() As String
		Get
			Return _CultureName
		End Get
		Set(value As String)
			_CultureName = value
		End Set
	End Property
	Private _CurrentDateTime As Date
	''' <summary>
	''' Timestamp passed in by the caller, used for external document names instead of the system
	''' clock.
	''' </summary>
	Private Property CurrentDateTime() As Date
		Get
			Return _CurrentDateTime
		End Get
		Set(value As Date)
			_CurrentDateTime = value
		End Set
	End Property
	Private _CultureLCID As Integer
	''' <summary>
	''' When greater than 0, CustomCulture looks up the specific culture with this LCID; 0 or less
	''' leaves formatting to the thread culture.
	''' </summary>
	Public Property CultureLCID() As Integer
		Get
			Return _CultureLCID
		End Get
		Set(value As Integer)
			_CultureLCID = value
		End Set
	End Property

	Private _AllSupportedCultures As System.Globalization.CultureInfo()
	''' <summary>
	''' Lazily loaded list of all specific cultures, replaced by an empty array if the call returns
	''' Nothing, so the LINQ lookup in CustomCulture can always enumerate it.
	''' </summary>
	Protected ReadOnly Property AllSupportedCultures() As System.Globalization.CultureInfo()
		Get
			If _AllSupportedCultures Is Nothing Then
				_AllSupportedCultures = System.Globalization.CultureInfo.GetCultures(System.Globalization.CultureTypes.SpecificCultures)
				If _AllSupportedCultures Is Nothing Then
					_AllSupportedCultures = {}
				End If
			End If
			Return _AllSupportedCultures
		End Get
	End Property

	Private _CustomCulture As System.Globalization.CultureInfo
	''' <summary>
	''' First specific culture whose LCID equals CultureLCID, or Nothing. A failed lookup is not
	''' cached, so it is retried on each access. When it is Nothing, DateTime.ToString receives a
	''' null provider and formats with the current thread culture.
	''' </summary>
	Private ReadOnly Property CustomCulture() As System.Globalization.CultureInfo
		Get
			If _CustomCulture Is Nothing AndAlso CultureLCID > 0 Then
				_CustomCulture = AllSupportedCultures.Where(Function(o) o.LCID = CultureLCID).FirstOrDefault()
			End If
			Return _CustomCulture
		End Get
	End Property

	Private _DnweString As String
	''' <summary>
	''' Base address for attachment links in Complete and invitation-type documents that are not
	''' External; see CreateDnweLinkToDocument.
	''' </summary>
	Private Property DnweString() As String
		Get
			Return _DnweString
		End Get
		Set(value As String)
			_DnweString = value
		End Set
	End Property
	Private _ExternalAgendaLink As String
	''' <summary>
	''' Base address for external attachment links; when empty, CreateLinkToExternalDocument returns
	''' the bare external file name.
	''' </summary>
	Private Property ExternalAgendaLink() As String
		Get
			Return _ExternalAgendaLink
		End Get
		Set(value As String)
			_ExternalAgendaLink = value
		End Set
	End Property
#End Region
#Region "Constructors & Public Methods"
	''' <summary>
	''' Meeting-context constructor, used for agenda, appendix and minutes merges. It does not store
	''' cultureName, so CultureName stays Nothing, and Year stays 0.
	''' </summary>
	Public Sub New(documentServiceUrl As String, currentAgendaVersion As String, meeting As AgendaMeeting, committee As Committee, agendaType As AgendaItemType, lockedStatus As AgendaLockedType, agendaMergePropertyList As GartaNiaObjectList(Of AgendaMergeProperty), members As GartaNiaObjectList(Of AgendaMeetingMember), committeeMembers As GartaNiaObjectList(Of CommitteeMember), cultureName As String, isProforma As Boolean, currentDateTime As DateTime, cultureLCID As Integer, dnweString As String, externalUrl As String)
		Me.DocumentServiceUrl = documentServiceUrl
		Me.CurrentAgendaVersion = currentAgendaVersion
		Me.Meeting = meeting
		Me.Committee = committee
		Me.AgendaType = agendaType
		Me.LockedStatus = lockedStatus
		Me._AgendaMergePropertyList = agendaMergePropertyList
		Me.MembersList = members
		Me.CommitteeMembersList = committeeMembers
		Me.IsProforma = isProforma
		Me.CurrentDateTime = currentDateTime
		Me.CultureLCID = cultureLCID
		Me.DnweString = dnweString
		Me.ExternalAgendaLink = externalUrl
		' Replaces the culture of the calling thread, not just of this object. Every later
		' culture-dependent formatting on that thread is affected, including the fallback when
		' CustomCulture is Nothing.
		System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo(cultureName)
	End Sub

	''' <summary>
	''' Committee-and-year constructor. It has no meeting, members or service URLs, so only fields
	''' that tolerate a missing Meeting or read the committee and year produce values.
	''' </summary>
	Public Sub New(committee As Committee, agendaMergePropertyList As GartaNiaObjectList(Of AgendaMergeProperty), committeeMembers As GartaNiaObjectList(Of CommitteeMember), year As Integer, cultureName As String, meetingLinkTemplate As String, meetingNoLinkTemplate As String, currentDateTime As Date)
		Me.Committee = committee
		Me._AgendaMergePropertyList = agendaMergePropertyList
		Me.CommitteeMembersList = committeeMembers
		Me.Year = year
		Me.MeetingLinkTemplate = meetingLinkTemplate
		Me.MeetingNoLinkTemplate = meetingNoLinkTemplate
		' -1 is outside the named AgendaItemType cases tested here, so no AgendaType branch in
		' GetMeetingType matches and CreateHyperlink takes its second branch.
		Me.AgendaType = CType(-1, AgendaItemType)
		Me.LockedStatus = AgendaLockedType.External
		Me.CultureName = cultureName
		System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo(cultureName)
		Me.CurrentDateTime = currentDateTime
	End Sub

	''' <summary>
	''' Entry point. Only top-level properties of the three listed value types are filled; their
	''' sub-items are handled recursively by FillAgendaMergeProperty, which also accepts
	''' ReplaceItemWithContent and NotInUse. Results are written into the list's own objects, so the
	''' caller reads them back from the list it passed in.
	''' </summary>
	Public Sub FillProperties()
		For Each aMergeProperty As AgendaMergeProperty In AgendaMergePropertyList
			If aMergeProperty.PropertyValueType = AgendaMergeValueType.SimpleField _
				OrElse aMergeProperty.PropertyValueType = AgendaMergeValueType.LoopBasedOnProperiesList _
				OrElse aMergeProperty.PropertyValueType = AgendaMergeValueType.LoopBasedOnCollection Then
				FillAgendaMergeProperty(aMergeProperty)
			End If
		Next
	End Sub
	''' <summary>
	''' Builds a file-safe document title from committee labels, the meeting and the locked status.
	''' It is shared so that document names and GetLinkToPDF's default PDF name agree. A non-empty
	''' cultureName resets the thread culture first, and committee must not be Nothing.
	''' </summary>
	Public Shared Function GetAgendaGeneratedDocumentName(committee As Committee, meeting As AgendaMeeting, agendaType As AgendaItemType, lockedStatus As AgendaLockedType, isProforma As Boolean, cultureName As String, currentDateTime As Date) As String
		If Not String.IsNullOrEmpty(cultureName) Then
			System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo(cultureName)
		End If
		Dim fileName As String = String.Empty
		If lockedStatus <> AgendaLockedType.External Then
			Dim meetingName As String = String.Empty
			If meeting IsNot Nothing Then
				' For internal documents the name is label + "  -  " + title + " " + start, with "
				' - " + end appended when the end time is filled. For example, label "Agenda" and
				' title "Board" give "Agenda  -  Board <start>". An agendaType other than the
				' three handled leaves the base name empty.
				meetingName = "  -  " + meeting.Title + " " + meeting.Start_AsShortDateTimeString
				If meeting.IsEndedTimeFilled Then
					meetingName = meetingName + " - " + meeting.Ended_AsShortDateTimeString
				End If
			End If
			If agendaType = AgendaItemType.Agenda Then
				fileName = committee.InternalAgendaLabel + meetingName
			ElseIf agendaType = AgendaItemType.Appendix Then
				fileName = committee.InternalAgendaSupplementLabel + meetingName
			ElseIf agendaType = AgendaItemType.Minutes Then
				fileName = committee.InternalMinutesLabel + meetingName
			End If
		Else
			' External names use the committee's external date format applied to currentDateTime,
			' not to the meeting start, in the culture set above. Example: "<external label> -
			' <committee name> <formatted date>".
			Dim externalDate As String = currentDateTime.ToString(committee.ExternalDateFormat, System.Globalization.CultureInfo.CurrentCulture)
			If agendaType = AgendaItemType.Agenda Then
				fileName = committee.ExternalAgendaLabel + " " + "-" + " " + committee.Name + " " + externalDate
			ElseIf agendaType = AgendaItemType.Appendix Then
				fileName = committee.ExternalAgendaSupplementLabel + " " + "-" + " " + committee.Name + " " + externalDate
			ElseIf agendaType = AgendaItemType.Minutes Then
				fileName = committee.ExternalMinutesLabel + " " + "-" + " " + committee.Name + " " + externalDate
			End If
		End If
		' Trimmed before the suffix is added so that an empty base name does not leave a leading
		' blank.
		fileName = fileName.Trim()
		' Only Open, Closed and DoubleClosed add a suffix, and the suffix always comes from the
		' internal label set; External adds nothing.
		If lockedStatus = AgendaLockedType.Open Then
			fileName = fileName + " " + committee.InternalOpenLabel
		ElseIf lockedStatus = AgendaLockedType.Closed Then
			fileName = fileName + " " + committee.InternalClosedLabel
		ElseIf lockedStatus = AgendaLockedType.DoubleClosed Then
			fileName = fileName + " " + committee.InternalDoubleClosedLabel
		End If
		fileName = fileName.Trim()
		' The proforma label goes in front after the locked-status suffix, so a proforma open
		' agenda reads "<proforma> <agenda label>  -  ... <open label>".
		If isProforma Then
			fileName = GartaNia.Fundamentals.Label.GetLabel("@Agenda_Proforma") + " " + fileName
		End If
		' FixFileName is applied last, after all parts are joined, so the inserted labels also
		' pass through it; the final Trim removes any blanks it leaves.
		fileName = Gartania.StringHelperFunctions.String.FixFileName(fileName, True)
		Return fileName.Trim()
	End Function
#End Region
#Region "Private Methods"
	''' <summary>
	''' Fills one property and then its sub-items recursively. PropertyField ranges are exclusive on
	''' both ends: 2005 goes to the agenda-item handler, while 2000 or 2999 matches no range and
	''' gets no value, though its sub-items are still visited.
	''' </summary>
	Private Sub FillAgendaMergeProperty(ByRef agendaMergeProperty As AgendaMergeProperty)
		If agendaMergeProperty.PropertyField > 1000 AndAlso agendaMergeProperty.PropertyField < 1999 Then
			FillAgendaTotalMergeProperty(agendaMergeProperty)
		ElseIf agendaMergeProperty.PropertyField > 2000 AndAlso agendaMergeProperty.PropertyField < 2999 Then
			FillAgendaItemMergeProprty(agendaMergeProperty)
		ElseIf agendaMergeProperty.PropertyField > 3000 AndAlso agendaMergeProperty.PropertyField < 3999 Then
			FillAgendaDecisionMergeProperty(agendaMergeProperty)
		ElseIf agendaMergeProperty.PropertyField > 4000 AndAlso agendaMergeProperty.PropertyField < 4999 Then
			FillAgendaOutboxMergeProperty(agendaMergeProperty)
		ElseIf agendaMergeProperty.PropertyField > 5000 AndAlso agendaMergeProperty.PropertyField < 5999 Then
			FillAgendaExternalMergeProperty(agendaMergeProperty)
		End If
		' Sub-items are filled after their parent and accept two more value types than the top
		' level. This lets a parent's loop structure carry child fields whose own AgendaItem or
		' Meeting is already set.
		If agendaMergeProperty.SubItems IsNot Nothing AndAlso agendaMergeProperty.SubItems.Count > 0 Then
			For Each aSubitem As AgendaMergeProperty In agendaMergeProperty.SubItems
				If aSubitem.PropertyValueType = AgendaMergeValueType.SimpleField _
					OrElse aSubitem.PropertyValueType = AgendaMergeValueType.LoopBasedOnProperiesList _
					OrElse aSubitem.PropertyValueType = AgendaMergeValueType.LoopBasedOnCollection _
					OrElse aSubitem.PropertyValueType = AgendaMergeValueType.ReplaceItemWithContent _
					OrElse aSubitem.PropertyValueType = AgendaMergeValueType.NotInUse Then
					FillAgendaMergeProperty(aSubitem)
				End If
			Next
		End If
	End Sub
	''' <summary>
	''' Fills meeting-level fields (range 1001 to 1998). Meeting-dependent fields return an empty
	''' string when no meeting is available, while committee and member fields do not need a
	''' meeting.
	''' </summary>
	Private Sub FillAgendaTotalMergeProperty(ByRef agendaMergeProperty As AgendaMergeProperty)
		Dim meeting As AgendaMeeting = Me.Meeting
		' A property's own Meeting takes precedence over the constructor meeting, so one extractor
		' can fill fields for several meetings in the same tree.
		If agendaMergeProperty.Meeting IsNot Nothing Then
			meeting = agendaMergeProperty.Meeting
		End If
		Select Case agendaMergeProperty.PropertyField
			Case AgendaMergeField.Meeting_MeetingType
				agendaMergeProperty.PropertyValue = GetMeetingType(meeting)
			Case AgendaMergeField.Meeting_UtvID
				' Meeting_UtvID is filled with the committee name rather than an identifier;
				' Committee must be set.
				agendaMergeProperty.PropertyValue = Committee.Name
			Case AgendaMergeField.Meeting_AgendaMeetingID
				If meeting IsNot Nothing Then
					agendaMergeProperty.PropertyValue = meeting.AgendaMeetingId.ToString()
				Else
					agendaMergeProperty.PropertyValue = String.Empty
				End If
			Case AgendaMergeField.Meeting_Title
				If meeting IsNot Nothing Then
					agendaMergeProperty.PropertyValue = meeting.Title
				Else
					agendaMergeProperty.PropertyValue = String.Empty
				End If
			Case AgendaMergeField.Meeting_Location
				If meeting IsNot Nothing Then
					agendaMergeProperty.PropertyValue = meeting.Location
				Else
					agendaMergeProperty.PropertyValue = String.Empty
				End If
			Case AgendaMergeField.Meeting_Weekday
				agendaMergeProperty.PropertyValue = GetMeetingWeekday(meeting)
			Case AgendaMergeField.Meeting_Date
				agendaMergeProperty.PropertyValue = GetMeetingDate(meeting)
			Case AgendaMergeField.Meeting_Hours
				agendaMergeProperty.PropertyValue = GetMeetingHours(meeting)
			Case AgendaMergeField.Meeting_Year
				agendaMergeProperty.PropertyValue = GetMeetingYear(meeting)
			Case AgendaMergeField.Meeting_Info
				If meeting IsNot Nothing Then
					agendaMergeProperty.PropertyValue = meeting.Info
				Else
					agendaMergeProperty.PropertyValue = String.Empty
				End If
			' These two fields are always cleared to an empty string.
			Case AgendaMergeField.Meeting_DeliveredDate
				agendaMergeProperty.PropertyValue = String.Empty
			Case AgendaMergeField.Meeting_ClosedArticle
				agendaMergeProperty.PropertyValue = String.Empty
			Case AgendaMergeField.Meeting_ClosedDate
				agendaMergeProperty.PropertyValue = GetMeetingClosedDate(meeting)
			Case AgendaMergeField.Meeting_AttendeesAbsent
				agendaMergeProperty.PropertyValue = GetAttendeesAbsent()
			Case AgendaMergeField.Meeting_AttendeesApologies
				agendaMergeProperty.PropertyValue = GetAttendeesApologies()
			Case AgendaMergeField.Meeting_AttendeesPresent
				agendaMergeProperty.PropertyValue = GetAttendeesPresent()
			Case AgendaMergeField.Meeting_Version
				agendaMergeProperty.PropertyValue = GetAgendaVersion()
			Case AgendaMergeField.Meeting_PresentMembers
				agendaMergeProperty.PropertyValue = GetPresentMembers()
			Case AgendaMergeField.Meeting_PresentGuests
				agendaMergeProperty.PropertyValue = GetPresentGuests()
			Case AgendaMergeField.Meeting_AttendeesAbsentApologies
				agendaMergeProperty.PropertyValue = GetAttendeesAbsentApologies()
			Case AgendaMergeField.Meeting_CommitteeMembers
				agendaMergeProperty.PropertyValue = GetCommitteeMembers()
			Case AgendaMergeField.Meeting_CommitteemembersTable
				agendaMergeProperty.PropertyValue = GetCommitteeMembersTable()
			Case AgendaMergeField.Meeting_CommitteeFunctionsTable
				agendaMergeProperty.PropertyValue = GetCommitteeMembersFunctionTable()
			Case AgendaMergeField.Meeting_LinkToPdfAccordingPublici
				agendaMergeProperty.PropertyValue = GetMeetingLinkToPDF(meeting)
			Case AgendaMergeField.Meeting_LinkToPDF
				agendaMergeProperty.PropertyValue = GetLinkToPDF(meeting)
			' PublishingDate is left untouched, so whatever value the property already holds
			' remains.
			Case AgendaMergeField.Meeting_PublishingDate
				'nothing to fill
		End Select
	End Sub
	''' <summary>
	''' Chooses the document-type label from meeting status, document kind and internal/external
	''' mode. MeetingCreated without proforma matches no case and yields an empty label.
	''' </summary>
	Private Function GetMeetingType(meeting As AgendaMeeting) As String
		If meeting Is Nothing Then
			Return String.Empty
		End If
		Dim meetingType As String = String.Empty
		Dim meetingStatus As AgendaMeetingStatus = meeting.Status
		' Proforma previews the next stage: MeetingCreated→AgendaLocked,
		' AgendaLocked→AppendixLocked, MeetingStarted→MeetingEnded, MeetingEnded→MinutesLocked.
		' AppendixLocked and MinutesLocked stay as they are. Only the local copy changes;
		' meeting.Status is not modified.
		If IsProforma Then
			Select Case meeting.Status
				Case AgendaMeetingStatus.MeetingCreated
					meetingStatus = AgendaMeetingStatus.AgendaLocked
				Case AgendaMeetingStatus.AgendaLocked
					meetingStatus = AgendaMeetingStatus.AppendixLocked
				Case AgendaMeetingStatus.MeetingStarted
					meetingStatus = AgendaMeetingStatus.MeetingEnded
				Case AgendaMeetingStatus.MeetingEnded
					meetingStatus = AgendaMeetingStatus.MinutesLocked
			End Select
		End If
		' Locked statuses fix the label. Started and ended meetings take it from AgendaType, and
		' in the internal set Complete also maps to minutes. In the external set Complete matches
		' no case and the label stays empty.
		If LockedStatus <> AgendaLockedType.External Then
			Select Case meetingStatus
				Case AgendaMeetingStatus.AgendaLocked
					meetingType = Committee.InternalAgendaLabel
				Case AgendaMeetingStatus.AppendixLocked
					meetingType = Committee.InternalAgendaSupplementLabel
				Case AgendaMeetingStatus.MeetingStarted
					Select Case AgendaType
						Case AgendaItemType.Agenda
							meetingType = Committee.InternalAgendaLabel
						Case AgendaItemType.Appendix
							meetingType = Committee.InternalAgendaSupplementLabel
						Case AgendaItemType.Minutes, AgendaItemType.MinutesDecisions, AgendaItemType.Complete
							meetingType = Committee.InternalMinutesLabel
					End Select
				Case AgendaMeetingStatus.MeetingEnded
					Select Case AgendaType
						Case AgendaItemType.Agenda
							meetingType = Committee.InternalAgendaLabel
						Case AgendaItemType.Appendix
							meetingType = Committee.InternalAgendaSupplementLabel
						Case AgendaItemType.Minutes, AgendaItemType.MinutesDecisions, AgendaItemType.Complete
							meetingType = Committee.InternalMinutesLabel
					End Select
				Case AgendaMeetingStatus.MinutesLocked
					meetingType = Committee.InternalMinutesLabel
			End Select
		Else
			Select Case meetingStatus
				Case AgendaMeetingStatus.AgendaLocked
					meetingType = Committee.ExternalAgendaLabel
				Case AgendaMeetingStatus.AppendixLocked
					meetingType = Committee.ExternalAgendaSupplementLabel
				Case AgendaMeetingStatus.MeetingStarted
					Select Case AgendaType
						Case AgendaItemType.Agenda
							meetingType = Committee.ExternalAgendaLabel
						Case AgendaItemType.Appendix
							meetingType = Committee.ExternalAgendaSupplementLabel
						Case AgendaItemType.Minutes, AgendaItemType.MinutesDecisions
							meetingType = Committee.ExternalMinutesLabel
					End Select
				Case AgendaMeetingStatus.MeetingEnded
					Select Case AgendaType
						Case AgendaItemType.Agenda
							meetingType = Committee.ExternalAgendaLabel
						Case AgendaItemType.Appendix
							meetingType = Committee.ExternalAgendaSupplementLabel
						Case AgendaItemType.Minutes, AgendaItemType.MinutesDecisions
							meetingType = Committee.ExternalMinutesLabel
					End Select
				Case AgendaMeetingStatus.MinutesLocked
					meetingType = Committee.ExternalMinutesLabel
			End Select
		End If
		' Proforma gets the proforma label alone when no label was found, otherwise
		' "<proforma>-<label>". Example: a proforma internal meeting in MeetingCreated gives
		' "<proforma>-<internal agenda label>".
		If IsProforma Then
			If String.IsNullOrEmpty(meetingType) Then
				meetingType = GartaNia.Fundamentals.Label.GetLabel("@Agenda_Proforma")
			Else
				meetingType = GartaNia.Fundamentals.Label.GetLabel("@Agenda_Proforma") + "-" + meetingType
			End If
		End If
		Return meetingType
	End Function
	''' <summary>
	''' Formats the meeting's local start time with the committee weekday format (external or
	''' internal). When CustomCulture is Nothing the thread culture set in the constructor applies,
	''' because a null provider means the current culture.
	''' </summary>
	Private Function GetMeetingWeekday(meeting As AgendaMeeting) As String
		If meeting Is Nothing Then
			Return String.Empty
		End If
		Dim weekday As String = String.Empty
		If CustomCulture Is Nothing Then
			If LockedStatus = AgendaLockedType.External Then
				weekday = meeting.StartLocalTime.ToString(Committee.ExternalWeekDayFormat, CustomCulture)
			Else
				weekday = meeting.StartLocalTime.ToString(Committee.InternalWeekDayFormat, CustomCulture)
			End If
		Else
			If LockedStatus = AgendaLockedType.External Then
				weekday = meeting.StartLocalTime.ToString(Committee.ExternalWeekDayFormat, CustomCulture)
			Else
				weekday = meeting.StartLocalTime.ToString(Committee.InternalWeekDayFormat, CustomCulture)
			End If
		End If
		Return weekday
	End Function
	''' <summary>
	''' Same pattern as GetMeetingWeekday, using the committee date formats on the local start time;
	''' it returns an empty string without a meeting.
	''' </summary>
	Private Function GetMeetingDate(meeting As AgendaMeeting) As String
		If meeting Is Nothing Then
			Return String.Empty
		End If
		Dim meetingDate As String = String.Empty
		If CustomCulture Is Nothing Then
			If LockedStatus = AgendaLockedType.External Then
				meetingDate = meeting.StartLocalTime.ToString(Committee.ExternalDateFormat, CustomCulture)
			Else
				meetingDate = meeting.StartLocalTime.ToString(Committee.InternalDateFormat, CustomCulture)
			End If
		Else
			If LockedStatus = AgendaLockedType.External Then
				meetingDate = meeting.StartLocalTime.ToString(Committee.ExternalDateFormat, CustomCulture)
			Else
				meetingDate = meeting.StartLocalTime.ToString(Committee.InternalDateFormat, CustomCulture)
			End If
		End If
		Return meetingDate
	End Function
	''' <summary>
	''' Same pattern, using the committee hours formats on the local start time.
	''' </summary>
	Private Function GetMeetingHours(meeting As AgendaMeeting) As String
		If meeting Is Nothing Then
			Return String.Empty
		End If
		Dim meetingHours As String = String.Empty
		If CustomCulture Is Nothing Then
			If LockedStatus = AgendaLockedType.External Then
				meetingHours = meeting.StartLocalTime.ToString(Committee.ExternalHoursFormat, CustomCulture)
			Else
				meetingHours = meeting.StartLocalTime.ToString(Committee.InternalHoursFormat, CustomCulture)
			End If
		Else
			If LockedStatus = AgendaLockedType.External Then
				meetingHours = meeting.StartLocalTime.ToString(Committee.ExternalHoursFormat, CustomCulture)
			Else
				meetingHours = meeting.StartLocalTime.ToString(Committee.InternalHoursFormat, CustomCulture)
			End If
		End If
		Return meetingHours
	End Function
	''' <summary>
	''' The year comes from the local start time and does not depend on culture.
	''' </summary>
	Private Function GetMeetingYear(meeting As AgendaMeeting) As String
		If meeting Is Nothing Then
			Return String.Empty
		End If
		Return meeting.StartLocalTime.Year.ToString()
	End Function
	''' <summary>
	''' Formats the local end time with the committee hours format, and returns an empty string when
	''' there is no meeting or no filled end time.
	''' </summary>
	Private Function GetMeetingClosedDate(meeting As AgendaMeeting) As String
		If meeting Is Nothing Then
			Return String.Empty
		End If
		Dim meetingClosedDate As String = String.Empty
		If meeting.IsEndedTimeFilled Then
			If CustomCulture Is Nothing Then
				If LockedStatus = AgendaLockedType.External Then
					meetingClosedDate = meeting.EndedLocalTime.ToString(Committee.ExternalHoursFormat, CustomCulture)
				Else
					meetingClosedDate = meeting.EndedLocalTime.ToString(Committee.InternalHoursFormat, CustomCulture)
				End If
			Else
				If LockedStatus = AgendaLockedType.External Then
					meetingClosedDate = meeting.EndedLocalTime.ToString(Committee.ExternalHoursFormat, CustomCulture)
				Else
					meetingClosedDate = meeting.EndedLocalTime.ToString(Committee.InternalHoursFormat, CustomCulture)
				End If
			End If
		End If
		Return meetingClosedDate
	End Function
	''' <summary>
	''' Only External documents get a value. Meetings published externally get MeetingLinkTemplate
	''' and others get MeetingNoLinkTemplate, both returned as stored without substitution.
	''' </summary>
	Private Function GetMeetingLinkToPDF(meeting As AgendaMeeting) As String
		If meeting Is Nothing Then
			Return String.Empty
		End If
		If LockedStatus <> AgendaLockedType.External Then
			Return String.Empty
		End If
		Dim meetingLinkToPDF As String = String.Empty
		If Not meeting.IsPublishedExternally Then
			meetingLinkToPDF = MeetingNoLinkTemplate
		Else
			meetingLinkToPDF = MeetingLinkTemplate
		End If
		Return meetingLinkToPDF
	End Function
	''' <summary>
	''' Builds a relative PDF link "./Meeting_&lt;id&gt;/&lt;name&gt;.pdf" for externally published
	''' meetings in External documents, and returns an empty string in every other case.
	''' </summary>
	Private Function GetLinkToPDF(meeting As AgendaMeeting) As String
		If meeting Is Nothing Then
			Return String.Empty
		End If
		If LockedStatus <> AgendaLockedType.External Then
			Return String.Empty
		End If
		Dim meetingLinkToPDF As String = String.Empty
		If meeting.IsPublishedExternally Then
			Dim agendaType As AgendaItemType = CType(-1, AgendaItemType)
			' The most advanced published stage wins: minutes before appendix before agenda. With
			' none set the type stays -1, which matches none of GetAgendaGeneratedDocumentName's
			' label branches.
			If meeting.MinutesPublishedExternally Then
				agendaType = AgendaItemType.Minutes
			ElseIf meeting.AppendixPublishedExternally Then
				agendaType = AgendaItemType.Appendix
			ElseIf meeting.AgendaPublishedExternally Then
				agendaType = AgendaItemType.Agenda
			End If
			' Reloads the meeting's generated documents and overwrites meeting.MeetingDocuments on
			' the shared meeting object. Any load failure is replaced by an empty list, so the
			' link falls back to the computed name.
			Try
				meeting.MeetingDocuments = AgendaGeneratedDocument.LoadFilteredByMeetingId(meeting.Provider, meeting.AgendaMeetingId)
			Catch ex As Exception
				meeting.MeetingDocuments = New GartaNiaObjectList(Of AgendaGeneratedDocument)
			End Try
			' Picks the first generated document of the chosen type whose own LockedStatus is
			' External.
			Dim doc As AgendaGeneratedDocument = meeting.MeetingDocuments.Where(Function(x) x.AgendaDocumentType = agendaType AndAlso x.LockedStatus = AgendaLockedType.External).FirstOrDefault()
			' The default name is built as a non-proforma External name from the meeting's
			' committee, using CultureName and CurrentDateTime; a loaded document's Title replaces
			' it when one exists.
			Dim documentName As String = AgendaMergeFieldExtractor.GetAgendaGeneratedDocumentName(meeting.AgendaCommitee(True), meeting, agendaType, AgendaLockedType.External, False, CultureName, CurrentDateTime)
			If doc IsNot Nothing Then
				Dim loadedDocument As Document = Document.LoadById(meeting.Provider, doc.DocumentId, False, False, False, False, False, False, False)
				If loadedDocument IsNot Nothing Then
					documentName = loadedDocument.Title
				End If
			End If
			' Example: meeting 42 with document title "Minutes - Board" gives
			' "./Meeting_42/Minutes - Board.pdf"; the title is used as stored, without
			' FixFileName.
			Dim fileName As String = documentName + ".pdf"
			Dim folderName As String = "Meeting_" + meeting.AgendaMeetingId.ToString()
			meetingLinkToPDF = "./" + folderName + "/" + fileName
		End If
		Return meetingLinkToPDF
	End Function
	''' <summary>
	''' The attendee getters share one pattern: return an empty string for a missing or empty list,
	''' else filter by status and join names with FormStringFromMembersCollection.
	''' </summary>
	Private Function GetAttendeesAbsent() As String
		If MembersList Is Nothing OrElse MembersList.Count = 0 Then
			Return String.Empty
		End If
		Dim attendeesAbsent As IEnumerable = MembersList.Where(Function(Member) Member.Status = AgendaMeetingMemberStatus.Absent)
		Return FormStringFromMembersCollection(attendeesAbsent)
	End Function
	Private Function GetAttendeesApologies() As String
		If MembersList Is Nothing OrElse MembersList.Count = 0 Then
			Return String.Empty
		End If
		Dim attendeesApologies As IEnumerable = MembersList.Where(Function(Member) Member.Status = AgendaMeetingMemberStatus.Apologies)
		Return FormStringFromMembersCollection(attendeesApologies)
	End Function
	Private Function GetAttendeesPresent() As String
		If MembersList Is Nothing OrElse MembersList.Count = 0 Then
			Return String.Empty
		End If
		Dim attendeesPresent As IEnumerable = MembersList.Where(Function(Member) Member.Status = AgendaMeetingMemberStatus.Present)
		Return FormStringFromMembersCollection(attendeesPresent)
	End Function
	Private Function GetPresentMembers() As String
		If MembersList Is Nothing OrElse MembersList.Count = 0 Then
			Return String.Empty
		End If
		' Present members exclude guests, and GetPresentGuests below keeps only guests, so
		' together they split GetAttendeesPresent.
		Dim attendeesPresent As IEnumerable = MembersList.Where(Function(Member) Member.Status = AgendaMeetingMemberStatus.Present AndAlso Member.FunctionId <> AgendaMeetingMemberFunctionType.Guest)
		Return FormStringFromMembersCollection(attendeesPresent)
	End Function
	Private Function GetPresentGuests() As String
		If MembersList Is Nothing OrElse MembersList.Count = 0 Then
			Return String.Empty
		End If
		Dim attendeesPresent As IEnumerable = MembersList.Where(Function(Member) Member.Status = AgendaMeetingMemberStatus.Present AndAlso Member.FunctionId = AgendaMeetingMemberFunctionType.Guest)
		Return FormStringFromMembersCollection(attendeesPresent)
	End Function
	Private Function GetAttendeesAbsentApologies() As String
		If MembersList Is Nothing OrElse MembersList.Count = 0 Then
			Return String.Empty
		End If
		' Keeps the list order, so absent and apologising members stay interleaved as stored
		' rather than grouped by status.
		Dim attendeesAbsentApologies As IEnumerable = MembersList.Where(Function(Member) Member.Status = AgendaMeetingMemberStatus.Absent OrElse Member.Status = AgendaMeetingMemberStatus.Apologies)
		Return FormStringFromMembersCollection(attendeesAbsentApologies)
	End Function

	Private Function GetAgendaVersion() As String
		Return CurrentAgendaVersion
	End Function

	''' <summary>
	''' Joins the names of active committee members with ", ". Example: A and B build "A, B, " and
	''' the last two characters are removed, giving "A, B".
	''' </summary>
	Private Function GetCommitteeMembers() As String
		Dim committeeMembers As String = String.Empty
		If FilteredCommitteeMembersList IsNot Nothing AndAlso FilteredCommitteeMembersList.Count > 0 Then
			Dim committeeMembersBuilder As New System.Text.StringBuilder
			For Each member As CommitteeMember In FilteredCommitteeMembersList
				committeeMembersBuilder.Append(member.MemberName)
				committeeMembersBuilder.Append(", ")
			Next
			committeeMembers = committeeMembersBuilder.ToString()
			If Not String.IsNullOrEmpty(committeeMembers) Then
				committeeMembers = committeeMembers.Substring(0, committeeMembers.Length - 2)
			End If
		End If
		Return committeeMembers
	End Function

	''' <summary>
	''' Joins active member names with a line feed (character 10) and removes the trailing one,
	''' giving one name per line for a table.
	''' </summary>
	Private Function GetCommitteeMembersTable() As String
		Dim committeeMembers As String = String.Empty
		If FilteredCommitteeMembersList IsNot Nothing AndAlso FilteredCommitteeMembersList.Count > 0 Then
			Dim committeeMembersBuilder As New System.Text.StringBuilder
			For Each member As CommitteeMember In FilteredCommitteeMembersList
				committeeMembersBuilder.Append(member.MemberName)
				committeeMembersBuilder.Append(ChrW(10))
			Next
			committeeMembers = committeeMembersBuilder.ToString()
			If Not String.IsNullOrEmpty(committeeMembers) Then
				committeeMembers = committeeMembers.Substring(0, committeeMembers.Length - 1)
			End If
		End If
		Return committeeMembers
	End Function

	''' <summary>
	''' One "Name, Function" line per active member, separated by line feeds, with the final line
	''' feed removed.
	''' </summary>
	Private Function GetCommitteeMembersFunctionTable() As String
		Dim committeeMembers As String = String.Empty
		If FilteredCommitteeMembersList IsNot Nothing AndAlso FilteredCommitteeMembersList.Count > 0 Then
			Dim committeeMembersBuilder As New System.Text.StringBuilder
			For Each member As CommitteeMember In FilteredCommitteeMembersList
				committeeMembersBuilder.Append(member.MemberName + ", " + member.FunctionName)
				committeeMembersBuilder.Append(ChrW(10))
			Next
			committeeMembers = committeeMembersBuilder.ToString()
			If Not String.IsNullOrEmpty(committeeMembers) Then
				committeeMembers = committeeMembers.Substring(0, committeeMembers.Length - 1)
			End If
		End If
		Return committeeMembers
	End Function

	''' <summary>
	''' Joins member names with ", " and removes the final separator. An empty sequence gives an
	''' empty string, because the Substring step is skipped.
	''' </summary>
	Private Function FormStringFromMembersCollection(members As IEnumerable) As String
		If members Is Nothing Then
			Return String.Empty
		End If
		Dim membersString As String = String.Empty
		Dim membersStringBuilder As New System.Text.StringBuilder
		' Each element is cast to AgendaMeetingMember, so the sequence must contain only that
		' type.
		For Each member As AgendaMeetingMember In members
			membersStringBuilder.Append(member.MemberName)
			membersStringBuilder.Append(", ")
		Next
		membersString = membersStringBuilder.ToString()
		If Not String.IsNullOrEmpty(membersString) Then
			membersString = membersString.Substring(0, membersString.Length - 2)
		End If
		Return membersString
	End Function

	''' <summary>
	''' Fills agenda-item fields (range 2001 to 2998). Item-specific fields are skipped when
	''' AgendaItem is Nothing, leaving their previous value. Attendee and committee fields ignore
	''' the item and give the same text for every item.
	''' </summary>
	Private Sub FillAgendaItemMergeProprty(ByRef agendaMergeProperty As AgendaMergeProperty)
		Select Case agendaMergeProperty.PropertyField
			Case AgendaMergeField.AgendaItem_Number
				If agendaMergeProperty.AgendaItem IsNot Nothing Then
					agendaMergeProperty.PropertyValue = agendaMergeProperty.AgendaItem.IndexNumber.ToString()
				End If
			Case AgendaMergeField.AgendaItem_FileNumber
				If agendaMergeProperty.AgendaItem IsNot Nothing Then
					agendaMergeProperty.PropertyValue = GetAgendaItemCaseNumber(agendaMergeProperty.AgendaItem)
				End If
			Case AgendaMergeField.AgendaItem_Title
				If agendaMergeProperty.AgendaItem IsNot Nothing Then
					agendaMergeProperty.PropertyValue = GetAgendaItemTitle(agendaMergeProperty.AgendaItem)
				End If
			Case AgendaMergeField.AgendaItem_Type
				' No guard is needed here, because GetAgendaItemType returns an empty string for a
				' missing item.
				agendaMergeProperty.PropertyValue = GetAgendaItemType(agendaMergeProperty.AgendaItem)
			Case AgendaMergeField.AgendaItem_ResponsibleUser
				If agendaMergeProperty.AgendaItem IsNot Nothing Then
					agendaMergeProperty.PropertyValue = agendaMergeProperty.AgendaItem.ResponsibleUserName
				End If
			Case AgendaMergeField.AgendaItem_ResponsibleUserInitials
				If agendaMergeProperty.AgendaItem IsNot Nothing Then
					agendaMergeProperty.PropertyValue = agendaMergeProperty.AgendaItem.ResponsibleUserInitails
				End If
			Case AgendaMergeField.AgendaItem_ResponsibleUserAccount
				If agendaMergeProperty.AgendaItem IsNot Nothing Then
					agendaMergeProperty.PropertyValue = agendaMergeProperty.AgendaItem.ResponsibleUserAccount
				End If
			Case AgendaMergeField.AgendaItem_Content
				If agendaMergeProperty.AgendaItem IsNot Nothing Then
					agendaMergeProperty.PropertyValue = GetAgendaItemContent(agendaMergeProperty.AgendaItem)
				End If
			Case AgendaMergeField.AgendaItem_DocContent
				If agendaMergeProperty.AgendaItem IsNot Nothing Then
					agendaMergeProperty.PropertyValue = GetAgendaItemDecisionContent(agendaMergeProperty.AgendaItem)
				End If
			Case AgendaMergeField.AgendaItem_Attachments
				If agendaMergeProperty.AgendaItem IsNot Nothing Then
					agendaMergeProperty.PropertyValue = GetAgendaItemAttachments(agendaMergeProperty.AgendaItem)
				End If
			Case AgendaMergeField.AgendaItem_AttendeesAbsent
				agendaMergeProperty.PropertyValue = GetAttendeesAbsent()
			Case AgendaMergeField.AgendaItem_AttendeesApologies
				agendaMergeProperty.PropertyValue = GetAttendeesApologies()
			Case AgendaMergeField.AgendaItem_AttendeesPresent
				agendaMergeProperty.PropertyValue = GetAttendeesPresent()
			Case AgendaMergeField.AgendaItem_PresentMembers
				agendaMergeProperty.PropertyValue = GetPresentMembers()
			Case AgendaMergeField.AgendaItem_PresentGuests
				agendaMergeProperty.PropertyValue = GetPresentGuests()
			Case AgendaMergeField.AgendaItem_AttendeesAbsentApologies
				agendaMergeProperty.PropertyValue = GetAttendeesAbsentApologies()
			Case AgendaMergeField.AgendaItem_CommitteeMembers
				agendaMergeProperty.PropertyValue = GetCommitteeMembers()
			Case AgendaMergeField.AgendaItem_CommitteemembersTable
				agendaMergeProperty.PropertyValue = GetCommitteeMembersTable()
			Case AgendaMergeField.AgendaItem_CommitteeFunctionsTable
				agendaMergeProperty.PropertyValue = GetCommitteeMembersFunctionTable()
			' Unlike the other item fields, this one reads AgendaItem without a check, so the
			' property must carry an item.
			Case AgendaMergeField.AgendaItem_PageBrake
				agendaMergeProperty.PropertyValue = agendaMergeProperty.AgendaItem.PageBreak.ToString()
		End Select
	End Sub
	''' <summary>
	''' Visibility matrix shared with the case number, attachment and content getters. An item more
	''' restricted than the document shows its restricted form; otherwise the real value shows.
	''' Example: a Closed item in an Open or External document shows ClosedTitle, and in a Closed
	''' document shows Title. An unmatched item type gives an empty string.
	''' </summary>
	Private Function GetAgendaItemTitle(agendaItem As AgendaItemForMerge) As String
		If agendaItem Is Nothing Then
			Return String.Empty
		End If
		Dim agendaItemTitle As String = String.Empty
		Select Case LockedStatus
			Case AgendaLockedType.Open, AgendaLockedType.External
				Select Case agendaItem.LockedType
					Case AgendaLockedType.Open
						agendaItemTitle = agendaItem.Title
					Case AgendaLockedType.Closed
						agendaItemTitle = agendaItem.ClosedTitle
					Case AgendaLockedType.DoubleClosed
						agendaItemTitle = agendaItem.ClosedTitle
				End Select
			Case AgendaLockedType.Closed
				Select Case agendaItem.LockedType
					Case AgendaLockedType.Open
						agendaItemTitle = agendaItem.Title
					Case AgendaLockedType.Closed
						agendaItemTitle = agendaItem.Title
					Case AgendaLockedType.DoubleClosed
						agendaItemTitle = agendaItem.ClosedTitle
				End Select
			Case AgendaLockedType.DoubleClosed
				Select Case agendaItem.LockedType
					Case AgendaLockedType.Open, AgendaLockedType.Closed
						agendaItemTitle = agendaItem.Title
					Case AgendaLockedType.DoubleClosed
						agendaItemTitle = agendaItem.Title
				End Select
		End Select
		Return agendaItemTitle
	End Function
	''' <summary>
	''' Same matrix as GetAgendaItemTitle, except that a hidden item gives an empty case number
	''' instead of a substitute text.
	''' </summary>
	Private Function GetAgendaItemCaseNumber(agendaItem As AgendaItemForMerge) As String
		If agendaItem Is Nothing Then
			Return String.Empty
		End If
		Dim agendaItemFileNumber As String = String.Empty
		Select Case LockedStatus
			Case AgendaLockedType.Open, AgendaLockedType.External
				Select Case agendaItem.LockedType
					Case AgendaLockedType.Open
						agendaItemFileNumber = agendaItem.FileNumber
					Case AgendaLockedType.Closed
						agendaItemFileNumber = String.Empty
					Case AgendaLockedType.DoubleClosed
						agendaItemFileNumber = String.Empty
				End Select
			Case AgendaLockedType.Closed
				Select Case agendaItem.LockedType
					Case AgendaLockedType.Open
						agendaItemFileNumber = agendaItem.FileNumber
					Case AgendaLockedType.Closed
						agendaItemFileNumber = agendaItem.FileNumber
					Case AgendaLockedType.DoubleClosed
						agendaItemFileNumber = String.Empty
				End Select
			Case AgendaLockedType.DoubleClosed
				Select Case agendaItem.LockedType
					Case AgendaLockedType.Open, AgendaLockedType.Closed
						agendaItemFileNumber = agendaItem.FileNumber
					Case AgendaLockedType.DoubleClosed
						agendaItemFileNumber = agendaItem.FileNumber
				End Select
		End Select
		Return agendaItemFileNumber
	End Function
	''' <summary>
	''' The label comes only from the item's own LockedType; the document's LockedStatus only
	''' chooses between the external and internal label sets.
	''' </summary>
	Private Function GetAgendaItemType(agendaItem As AgendaItemForMerge) As String
		If agendaItem Is Nothing Then
			Return String.Empty
		End If
		Dim agendaItemType As String = String.Empty
		If LockedStatus = AgendaLockedType.External Then
			Select Case agendaItem.LockedType
				Case AgendaLockedType.Open
					agendaItemType = Committee.ExternalOpenLabel
				Case AgendaLockedType.Closed
					agendaItemType = Committee.ExternalClosedLabel
				Case AgendaLockedType.DoubleClosed
					agendaItemType = Committee.ExternalDoubleClosedLabel
			End Select
		Else
			Select Case agendaItem.LockedType
				Case AgendaLockedType.Open
					agendaItemType = Committee.InternalOpenLabel
				Case AgendaLockedType.Closed
					agendaItemType = Committee.InternalClosedLabel
				Case AgendaLockedType.DoubleClosed
					agendaItemType = Committee.InternalDoubleClosedLabel
			End Select
		End If
		Return agendaItemType
	End Function
	''' <summary>
	''' Attachments follow the same visibility matrix. Hidden items, or items with no attachments,
	''' still return the serialized form of an empty hyperlink list rather than an empty string.
	''' </summary>
	Private Function GetAgendaItemAttachments(agendaItem As AgendaItemForMerge) As String
		If agendaItem Is Nothing Then
			Return String.Empty
		End If
		Dim attachments As GartaNiaObjectList(Of AgendaAttachmentForMerge) = Nothing
		Dim urlList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Merge.Hyperlink)
		Select Case LockedStatus
			Case AgendaLockedType.Open, AgendaLockedType.External
				Select Case agendaItem.LockedType
					Case AgendaLockedType.Open
						attachments = agendaItem.Attachments
					Case AgendaLockedType.Closed
						attachments = Nothing
					Case AgendaLockedType.DoubleClosed
						attachments = Nothing
				End Select
			Case AgendaLockedType.Closed
				Select Case agendaItem.LockedType
					Case AgendaLockedType.Open
						attachments = agendaItem.Attachments
					Case AgendaLockedType.Closed
						attachments = agendaItem.Attachments
					Case AgendaLockedType.DoubleClosed
						attachments = Nothing
				End Select
			Case AgendaLockedType.DoubleClosed
				Select Case agendaItem.LockedType
					Case AgendaLockedType.Open, AgendaLockedType.Closed
						attachments = agendaItem.Attachments
					Case AgendaLockedType.DoubleClosed
						attachments = agendaItem.Attachments
				End Select
		End Select
		If attachments IsNot Nothing AndAlso attachments.Count > 0 Then
			For Each attachment As AgendaAttachmentForMerge In attachments
				urlList.Add(CreateHyperlink(attachment))
			Next
		End If
		Return urlList.ToXmlString()
	End Function
	''' <summary>
	''' Builds the hyperlink for one attachment. Text is title plus extension with exactly one dot:
	''' "Report" with "pdf" or ".pdf" both give "Report.pdf". Extension must not be Nothing, because
	''' StartsWith is called on it.
	''' </summary>
	Private Function CreateHyperlink(attachment As AgendaAttachmentForMerge) As GartaNia.Fundamentals.Model.Merge.Hyperlink
		Dim url As New GartaNia.Fundamentals.Model.Merge.Hyperlink
		' Complete and invitation-type documents use the raw external file name or a DnweString
		' document link. All other kinds go through CreateLinkToExternalDocument or the
		' document-service link.
		If AgendaType = AgendaItemType.Complete _
			OrElse AgendaType = AgendaItemType.Invitation _
			OrElse AgendaType = AgendaItemType.InvitationSupplement _
			OrElse AgendaType = AgendaItemType.InvitationMergeDocument Then
			If attachment.Extension.StartsWith(".") Then
				url.HyperlinkText = attachment.Title + attachment.Extension
			Else
				url.HyperlinkText = attachment.Title + "." + attachment.Extension
			End If
			If LockedStatus = AgendaLockedType.External Then
				url.Url = attachment.ExternalFileName
			Else
				url.Url = CreateDnweLinkToDocument(attachment.DocumentNumber)
			End If

		Else
			If attachment.Extension.StartsWith(".") Then
				url.HyperlinkText = attachment.Title + attachment.Extension
			Else
				url.HyperlinkText = attachment.Title + "." + attachment.Extension
			End If
			If LockedStatus = AgendaLockedType.External Then
				url.Url = CreateLinkToExternalDocument(attachment.ExternalFileName)
			Else
				url.Url = CreateLinkToDocument(attachment.DocumentNumber, attachment.Extension)
			End If
		End If
		Return url
	End Function

	''' <summary>
	''' Returns "&lt;DocumentServiceUrl&gt;?number=&lt;documentNumber&gt;", or an empty string when
	''' either part is missing. The extension argument does not affect the result.
	''' </summary>
	Private Function CreateLinkToDocument(documentNumber As String, documentExtension As String) As String
		If (Not String.IsNullOrEmpty(documentNumber)) AndAlso (Not String.IsNullOrEmpty(DocumentServiceUrl)) Then
			Return String.Format("{0}?number={1}", DocumentServiceUrl, documentNumber)
		End If
		Return String.Empty
	End Function

	''' <summary>
	''' Without ExternalAgendaLink the bare external file name is returned. Otherwise, with
	''' committee 7, meeting 42 and base "B/", the result is
	''' "B/Committee_7/&lt;year&gt;/Meeting_42/file.pdf". Trailing slashes are trimmed so that
	''' exactly one slash separates the parts.
	''' </summary>
	Private Function CreateLinkToExternalDocument(externalFileName As String) As String
		If String.IsNullOrEmpty(ExternalAgendaLink) Then
			Return externalFileName
		Else
			Dim year As Integer = Me.Year
			' Year 0, as left by the meeting constructor, falls back to the meeting's start year;
			' Meeting must then be set.
			If year = 0 Then
				year = Meeting.Start.Year
			End If
			Return String.Format("{0}/Committee_{1}/{2}/Meeting_{3}/{4}", ExternalAgendaLink.TrimEnd("/"c), Committee.Id, year, Meeting.AgendaMeetingId, externalFileName)
		End If
	End Function

	''' <summary>
	''' Ensures exactly one slash before "document/": "base/" and "base" both give
	''' "base/document/123" for document 123. It returns an empty string when the number or base is
	''' missing.
	''' </summary>
	Private Function CreateDnweLinkToDocument(documentNumber As String) As String
		If (Not String.IsNullOrEmpty(documentNumber)) AndAlso (Not String.IsNullOrEmpty(DnweString)) Then
			If DnweString.EndsWith("/") Then
				Return String.Format("{0}document/{1}", DnweString, documentNumber)
			Else
				Return String.Format("{0}/document/{1}", DnweString, documentNumber)
			End If
		End If
		Return String.Empty
	End Function

	''' <summary>
	''' Case-insensitive suffix test, so ".DOCX", "docx" and "msg" all return True, while "pdf",
	''' empty or Nothing return False. Any text ending in these letters also matches, since no dot
	''' is required.
	''' </summary>
	Private Shared Function AttachmentCanBeConvertedToPdf(extension As String) As Boolean
		If String.IsNullOrEmpty(extension) Then
			Return False
		End If
		extension = extension.ToLower()
		If extension.EndsWith("doc") OrElse extension.EndsWith("docx") Then
			Return True
		End If
		If extension.EndsWith("ppt") OrElse extension.EndsWith("pptx") Then
			Return True
		End If
		If extension.EndsWith("msg") Then
			Return True
		End If
		Return False
	End Function


	''' <summary>
	''' Returns the item's DocumentFullPath under the same visibility matrix as GetAgendaItemTitle,
	''' with an empty string for hidden items.
	''' </summary>
	Private Function GetAgendaItemContent(agendaItem As AgendaItemForMerge) As String
		If agendaItem Is Nothing Then
			Return String.Empty
		End If
		Dim agendaItemCaseNumber As String = String.Empty
		Select Case LockedStatus
			Case AgendaLockedType.Open, AgendaLockedType.External
				Select Case agendaItem.LockedType
					Case AgendaLockedType.Open
						agendaItemCaseNumber = agendaItem.DocumentFullPath
					Case AgendaLockedType.Closed
						agendaItemCaseNumber = String.Empty
					Case AgendaLockedType.DoubleClosed
						agendaItemCaseNumber = String.Empty
				End Select
			Case AgendaLockedType.Closed
				Select Case agendaItem.LockedType
					Case AgendaLockedType.Open
						agendaItemCaseNumber = agendaItem.DocumentFullPath
					Case AgendaLockedType.Closed
						agendaItemCaseNumber = agendaItem.DocumentFullPath
					Case AgendaLockedType.DoubleClosed
						agendaItemCaseNumber = String.Empty
				End Select
			Case AgendaLockedType.DoubleClosed
				Select Case agendaItem.LockedType
					Case AgendaLockedType.Open, AgendaLockedType.Closed
						agendaItemCaseNumber = agendaItem.DocumentFullPath
					Case AgendaLockedType.DoubleClosed
						agendaItemCaseNumber = agendaItem.DocumentFullPath
				End Select
		End Select
		Return agendaItemCaseNumber
	End Function
	''' <summary>
	''' Same matrix applied to DecisionFullPath; it is shared by AgendaItem_DocContent and
	''' Decision_DecisionDocument.
	''' </summary>
	Private Function GetAgendaItemDecisionContent(agendaItem As AgendaItemForMerge) As String
		If agendaItem Is Nothing Then
			Return String.Empty
		End If
		Dim agendaItemCaseNumber As String = String.Empty
		Select Case LockedStatus
			Case AgendaLockedType.Open, AgendaLockedType.External
				Select Case agendaItem.LockedType
					Case AgendaLockedType.Open
						agendaItemCaseNumber = agendaItem.DecisionFullPath
					Case AgendaLockedType.Closed
						agendaItemCaseNumber = String.Empty
					Case AgendaLockedType.DoubleClosed
						agendaItemCaseNumber = String.Empty
				End Select
			Case AgendaLockedType.Closed
				Select Case agendaItem.LockedType
					Case AgendaLockedType.Open
						agendaItemCaseNumber = agendaItem.DecisionFullPath
					Case AgendaLockedType.Closed
						agendaItemCaseNumber = agendaItem.DecisionFullPath
					Case AgendaLockedType.DoubleClosed
						agendaItemCaseNumber = String.Empty
				End Select
			Case AgendaLockedType.DoubleClosed
				Select Case agendaItem.LockedType
					Case AgendaLockedType.Open, AgendaLockedType.Closed
						agendaItemCaseNumber = agendaItem.DecisionFullPath
					Case AgendaLockedType.DoubleClosed
						agendaItemCaseNumber = agendaItem.DecisionFullPath
				End Select
		End Select
		Return agendaItemCaseNumber
	End Function

	''' <summary>
	''' Decision fields (range 3001 to 3998) read the constructor Meeting and Committee directly,
	''' not a per-property meeting, so both must be set for title and location.
	''' </summary>
	Private Sub FillAgendaDecisionMergeProperty(ByRef agendaMergeProperty As AgendaMergeProperty)
		Select Case agendaMergeProperty.PropertyField
			Case AgendaMergeField.Decision_UtvID
				agendaMergeProperty.PropertyValue = Committee.Name
			Case AgendaMergeField.Decision_Title
				agendaMergeProperty.PropertyValue = Meeting.Title
			Case AgendaMergeField.Decision_Location
				agendaMergeProperty.PropertyValue = Meeting.Location
			Case AgendaMergeField.Decision_Weekday
				agendaMergeProperty.PropertyValue = GetMeetingWeekday(Meeting)
			Case AgendaMergeField.Decision_Date
				agendaMergeProperty.PropertyValue = GetMeetingDate(Meeting)
			Case AgendaMergeField.Decision_Hours
				agendaMergeProperty.PropertyValue = GetMeetingHours(Meeting)
			Case AgendaMergeField.Decision_DecisionDocument
				If agendaMergeProperty.AgendaItem IsNot Nothing Then
					agendaMergeProperty.PropertyValue = GetAgendaItemDecisionContent(agendaMergeProperty.AgendaItem)
				End If
		End Select
	End Sub
	''' <summary>
	''' Outbox fields (range 4001 to 4998) follow the same pattern as decision fields and also need
	''' the constructor Meeting.
	''' </summary>
	Private Sub FillAgendaOutboxMergeProperty(ByRef agendaMergeProperty As AgendaMergeProperty)
		Select Case agendaMergeProperty.PropertyField
			Case AgendaMergeField.Outbox_UtvID
				agendaMergeProperty.PropertyValue = Committee.Name
			Case AgendaMergeField.Outbox_Title
				agendaMergeProperty.PropertyValue = Meeting.Title
			Case AgendaMergeField.Outbox_Location
				agendaMergeProperty.PropertyValue = Meeting.Location
			Case AgendaMergeField.Outbox_Weekday
				agendaMergeProperty.PropertyValue = GetMeetingWeekday(Meeting)
			Case AgendaMergeField.Outbox_Date
				agendaMergeProperty.PropertyValue = GetMeetingDate(Meeting)
			Case AgendaMergeField.Outbox_Hours
				agendaMergeProperty.PropertyValue = GetMeetingHours(Meeting)
			Case AgendaMergeField.Outbox_CaseNumber
				If agendaMergeProperty.AgendaItem IsNot Nothing Then
					' The case number comes straight from DecisionFullPath, without the visibility
					' matrix that GetAgendaItemDecisionContent applies.
					agendaMergeProperty.PropertyValue = agendaMergeProperty.AgendaItem.DecisionFullPath
				End If
		End Select
	End Sub
	''' <summary>
	''' External fields (range 5001 to 5998) need only the committee, members and year, so they work
	''' with the committee/year constructor.
	''' </summary>
	Private Sub FillAgendaExternalMergeProperty(ByRef agendaMergeProperty As AgendaMergeProperty)
		Select Case agendaMergeProperty.PropertyField
			Case AgendaMergeField.External_UtvID
				agendaMergeProperty.PropertyValue = Committee.Name
			Case AgendaMergeField.External_CommitteeMembers
				agendaMergeProperty.PropertyValue = GetCommitteeMembers()
			Case AgendaMergeField.External_Year
				' Year is formatted as a plain integer; after the meeting constructor it is still
				' 0, so this field reads "0".
				agendaMergeProperty.PropertyValue = Year.ToString()
		End Select
	End Sub

#End Region

End Class
End Namespace
