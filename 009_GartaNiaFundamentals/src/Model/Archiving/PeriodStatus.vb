' Archiving period states run from New 1 to Approved 6.
Namespace Model.Archiving
Public Enum PeriodStatus
	'----------------------------------
	[New] = 1
	Activated = 2
	Queued = 3
	Validated = 4
	Sent = 5
	Approved = 6
End Enum
End Namespace
