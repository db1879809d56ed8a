Namespace Enums
''' <summary>
''' NotUse = 0, so Asc is 1 and Desc 2.
''' </summary>
Public Enum SortMode
	NotUse = 0
	' The name callers use for a column that takes no part in sorting.
	Undefined = NotUse
	Asc
	Desc
End Enum
End Namespace
