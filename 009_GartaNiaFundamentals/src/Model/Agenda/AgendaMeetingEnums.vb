Namespace Model.Agenda
Public Enum AgendaMeetingMemberStatus
	Present			=	0
	Apologies		=	1
	Absent			=	2
End Enum
''' <summary>
''' NotDefined = -1 keeps MeetingCreated at 0, the value an unset status holds.
''' </summary>
Public Enum AgendaMeetingStatus
	NotDefined		=	-1
	MeetingCreated	=	0
	AgendaLocked	=	1
	AppendixLocked	=	2
	MeetingStarted	=	3
	MeetingEnded	=	4
	MinutesLocked	=	5
	MeetingCancelled = 6	'meetingCancalled depricated
    ' Names callers use, as the stage of the meeting they stand for, so that the order
    ' comparisons (>=, <) keep their sense: created/planned/draft, ready (agenda locked), held,
    ' completed (ended) and closed (minutes locked).
    Created = MeetingCreated
    Plan = MeetingCreated
    Draft = MeetingCreated
    ReadyForApproval = AgendaLocked
    ForcedInMeeting = MeetingStarted
    Completed = MeetingEnded
    Closed = MinutesLocked
    ' Further members that callers use, numbered after the last value in order of first use.
    MINUTES_INCOMPLETE = 7
    MINUTES_COMPLETE = 8
    INPROGRESS = MeetingStarted
    [NEW] = MeetingCreated
    AGENDA = AgendaLocked
    APPENDIX = AppendixLocked
End Enum
Public Enum AgendaMeetingAgendaType
	NotDefined = -1
	Planned
	Agenda
	Appendix
	Minutes
End Enum
End Namespace
