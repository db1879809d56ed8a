' Choose whether a group search matches members (0) or non-members (1).
Namespace Enums
Public Enum GroupSearchType
	SearchInGroup
	SearchNotInGroup
End Enum
End Namespace
