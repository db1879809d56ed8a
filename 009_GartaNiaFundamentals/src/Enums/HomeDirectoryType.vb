' Choose the home directory source: ActiveDirectory (0), Fixed (1) or GlobalSetting (2).
Namespace Enums
Public Enum HomeDirectoryType
	ActiveDirectory
	Fixed
	GlobalSetting
End Enum
End Namespace
