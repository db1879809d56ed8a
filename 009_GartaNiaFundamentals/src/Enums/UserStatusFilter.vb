' User status filters: All 0, Disabled 1, Hidden 2.
Namespace Enums
Public Enum UserStatusFilter
	All
	Disabled
	Hidden
End Enum
End Namespace
