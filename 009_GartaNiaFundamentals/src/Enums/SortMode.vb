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
    ' Further members that callers use, numbered after the last value in order of first use.
    Ascending = Asc
End Enum
End Namespace
