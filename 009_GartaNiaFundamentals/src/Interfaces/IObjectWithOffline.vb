Namespace Interfaces
''' <summary>
''' An object that can be marked for offline use. Written from the members its implementers use.
''' </summary>
Public Interface IObjectWithOffline
	Property IsOffline As Boolean
	Property OfflineState As Enums.OfflineState
End Interface
End Namespace
