Namespace Enums
''' <summary>
''' NotInUse = -1 makes Syncrhonize 0, the unset default.
''' </summary>
Public Enum SyncronizeAction
	NotInUse = -1
	Syncrhonize
	UpdateOffline
	BothSided
	TakeOffline
	MarkOffline
	UnmarkOffline
	SyncrhonizeOffline
End Enum
End Namespace
