' Menu types: NotSet is -1, then DocumentMenu 0 through GlobalMenu 3.
Namespace Enums
Public Enum UserDefinedMenuType
	NotSet = -1
	DocumentMenu = 0
	FileMenu = 1
	ContactMenu = 2
	GlobalMenu = 3
End Enum
End Namespace
