' Mail list part roles numbered from Attention 0 to DailyMailGroup 4.
Namespace Enums
Public Enum PartMailListType
	Attention
	CopyTo
	Department
	DailyMailUser
	DailyMailGroup
End Enum
End Namespace
