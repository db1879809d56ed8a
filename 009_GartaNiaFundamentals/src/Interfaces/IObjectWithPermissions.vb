Namespace Interfaces
''' <summary>
''' An object whose permissions come from a root object (table and record), unless its own
''' permissions are disconnected from that root. Written from the members its implementers and
''' callers use.
''' </summary>
Public Interface IObjectWithPermissions
	Property PermissionRootTableId As Enums.TableId
	Property PermissionRootRecordId As Integer
	Property PermissionsDisconnected As Boolean
End Interface
End Namespace
