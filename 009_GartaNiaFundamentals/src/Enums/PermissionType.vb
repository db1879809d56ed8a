Namespace Enums
''' <summary>
''' No zero member: an unset field holds 0, neither Group nor User.
''' </summary>
Public Enum PermissionType
	Group = 1
	User = 2
End Enum
End Namespace
