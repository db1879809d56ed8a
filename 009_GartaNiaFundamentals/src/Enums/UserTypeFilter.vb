' User type filters from All 0 to External 5.
Namespace Enums
Public Enum UserTypeFilter
	All = 0
	Client
	Web
	Mobile
	Internal
	External
End Enum
End Namespace
