' Permission log subjects: Unknown 0, User 1, Group 2.
Namespace Enums
Public Enum PermissionLogEntryType
	Unknown = 0
	User = 1
	Group = 2
End Enum
End Namespace
