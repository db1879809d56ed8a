Namespace Enums
''' <summary>
''' NotUse = 0, so Asc is 1 and Desc 2.
''' </summary>
Public Enum SortMode
	NotUse = 0
	Asc
	Desc
End Enum
End Namespace
