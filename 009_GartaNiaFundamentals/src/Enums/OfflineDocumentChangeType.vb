' NotChanged is -1, so Offline is 0 and each later name counts up by one.
' CreatedInOfflineNoEditRemovedFromOffline ends the list at 13.
Namespace Enums
Public Enum OfflineDocumentChangeType
	NotChanged = -1
	Offline
	Online
	Both
	OfflineNoEdit
	BothNoEdit

	CreatedInOffline
	CreatedInOfflineNoEdit
	CreatedInOfflineNoParent

	CreatedInOfflineAndOnline
	CreatedInOfflineAndOnlineNoEdit

	CreatedInOfflineAndOnlineRemovedFromOffline
	CreatedInOfflineAndOnlineNoEditRemovedFromOffline
	CreatedInOfflineRemovedFromOffline
	CreatedInOfflineNoEditRemovedFromOffline
End Enum
End Namespace
