' Setting types; only User_CacheRefresh is defined, as 1.
Namespace Enums.Settings
Public Enum SettingType
	User_CacheRefresh = 1
End Enum
End Namespace
