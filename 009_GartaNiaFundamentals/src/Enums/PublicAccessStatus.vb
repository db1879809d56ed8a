' The listed order differs from the values: Zipped is 1 although it is listed last.
Namespace Enums
Public Enum PublicAccessStatus
	Active = 0
	Censored = 2
	CensoredAndChanged = 3
	ConvertedToPDF = 4
	Zipped = 1
End Enum
End Namespace
