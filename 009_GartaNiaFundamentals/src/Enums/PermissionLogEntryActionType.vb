' Permission log actions: Unknown is -1, then Allowed 0 through InheritanceActivated 5.
Namespace Enums
Public Enum PermissionLogEntryActionType
	Unknown = -1
	Allowed = 0
	Deleted = 1
	Created = 2
	Disallowed = 3
	InheritanceDeactivated = 4
	InheritanceActivated = 5
End Enum
End Namespace
