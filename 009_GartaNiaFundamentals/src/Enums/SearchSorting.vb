Namespace Enums
''' <summary>
''' Ascending and descending pairs are apart; Title_Asc is 1, Title_Desc 6.
''' </summary>
Public Enum SearchSorting
	Relevance = 0
	Title_Asc = 1
	LastEditedBy_Asc = 2
	LastEdited_Desc = 3
	Size_Desc = 4
	Custom = 5
	Title_Desc = 6
	LastEditedBy_Desc = 7
	LastEdited_Asc = 8
	Size_Asc = 9
End Enum
End Namespace
