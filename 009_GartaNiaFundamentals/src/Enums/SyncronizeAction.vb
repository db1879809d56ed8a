' Undefined and NotInUse both equal -1; the rest count up from 0.
Namespace Enums
Public Enum SyncronizeAction
	Undefined = -1 ' another name of NotInUse
	NotInUse = -1
	Syncrhonize
	UpdateOffline
	BothSided
	TakeOffline
	MarkOffline
	UnmarkOffline
	SyncrhonizeOffline
	SyncDocumentStore
End Enum
End Namespace
