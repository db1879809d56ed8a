' ZIP results: Done is 0, and value 4 has no name.
Namespace Model.GeneralZIP
Public Enum ResultType
	Done					= 0
	PathsRetrived			= 1
	MoreThenMaxLevel		= 2
	MoreThenMaxSize			= 3
	NameSizeSettingsConflict = 5
	TotalDocSizeExceedToMaxSize = 6
End Enum
End Namespace
