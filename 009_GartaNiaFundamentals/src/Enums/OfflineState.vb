Namespace Enums
''' <summary>
''' NotSet = -1 makes Marked 0 and shifts the later members.
''' </summary>
Public Enum OfflineState
	NotSet = -1
	Marked
	FullOffline
	Deleted
	Unknown
	CorruptedWhileSynchronization
End Enum
End Namespace
