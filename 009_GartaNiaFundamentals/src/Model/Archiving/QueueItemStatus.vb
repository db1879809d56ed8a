' Archive queue item states: New is 0, then numbered outcomes up to DocumentsMissing 6.
Namespace Model.Archiving
Public Enum QueueItemStatus
	'----------------------------------
	[New] = 0
	ReadyForArchiving = 1
	ExceptionOccured = 2
	UnsupportedDocument = 3
	FileIsAbsentInDS = 4
	CanceledByUser = 5
	DocumentsMissing = 6
End Enum
End Namespace
