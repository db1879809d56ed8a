' User access relation: Internal 0, External 1.
Namespace Enums
Public Enum UserAccessRelation
	Internal
	External
End Enum
End Namespace
