Namespace Enums
''' <summary>
''' No zero member: an unset field holds 0, neither Group nor User.
''' </summary>
Public Enum PermissionType
	Group = 1
	User = 2
    ' Further members that callers use, numbered after the last value in order of first use.
    View = 3
End Enum
End Namespace
