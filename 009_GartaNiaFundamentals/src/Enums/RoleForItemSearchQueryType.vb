' Role search scope: Both 0, User 1, Group 2.
Namespace Enums
Public Enum RoleForItemSearchQueryType
	Both = 0
	User = 1
	[Group] = 2
End Enum
End Namespace
