' Per-document period states: Converted 1, Failed 2, Pending 3.
Namespace Model.Archiving
Public Enum PeriodDocumentStatus
	Converted = 1
	Failed = 2
	Pending = 3
End Enum
End Namespace
