Namespace Model.Agenda
''' <summary>
''' Function ids of meeting members that the code names. Guest is the id
''' AgendaMeetingMember.AGENDA_MEMBER_GUEST_FUNCTION_ID holds.
''' </summary>
Public Enum AgendaMeetingMemberFunctionType
	Guest = AgendaMeetingMember.AGENDA_MEMBER_GUEST_FUNCTION_ID
End Enum
End Namespace
