' Organization sort logic values: Alphanumeric 1 and Alphabetic 2; zero has no name.
Namespace Enums
Public Enum OrganizationsortLogic
	Alphanumeric = 1
	Alphabetic = 2
End Enum
End Namespace
