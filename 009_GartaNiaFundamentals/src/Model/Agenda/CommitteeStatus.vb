' Committee states: Active 0, Inactive 1, Discontinued 2.
Namespace Model.Agenda
Public Enum CommitteeStatus
	Active
	Inactive
	Discontinued
End Enum
End Namespace
