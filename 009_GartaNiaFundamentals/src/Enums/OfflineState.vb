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
	' Further members that callers use, numbered after the last value in order of first use.
	[ReadOnly] = 5
	SmartOffline = 6
	AmendmentWait = 7
	DoneWait = 8
	NotCheckedIn = 9
	VersionWait = 10
	NotSupported = 11
	Offline = 12
	OfflineUnuploadedSynced = 13
	OfflineUnuploadedUnsynced = 14
	OfflineUploaded = 15
	Undefined = 16
    ' Further members that callers use, numbered after the last value in order of first use.
    Source = 17
    ' Further members that callers use, numbered after the last value in order of first use.
    Online = 18
End Enum
End Namespace
