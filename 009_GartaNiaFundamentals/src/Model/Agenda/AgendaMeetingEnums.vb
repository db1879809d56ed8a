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
End Enum
Public Enum AgendaMeetingAgendaType
	NotDefined = -1
	Planned
	Agenda
	Appendix
	Minutes
End Enum
End Namespace
