' Search sort orders. The first ten names take 0 to 9. Several later names are aliases that share
' a value with an earlier one.
Namespace Enums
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
    ' Further members that callers use, numbered after the last value in order of first use.
    CreatedAscending = 10
    CreatedDescending = 11
    ''' <summary>
    ''' An alias equals its target, so ModifiedAscending and LastEdited_Asc are both 8 and compare
    ''' equal in Select Case or in an equality test.
    ''' </summary>
    ModifiedAscending = LastEdited_Asc
    ModifiedDescending = LastEdited_Desc
    TitleAscending = Title_Asc
    TitleDescending = Title_Desc
    ''' <summary>
    ''' The explicit numbers continue from 16; 12 to 15 stay unnamed.
    ''' </summary>
    NumberAscending = 16
    NumberDescending = 17
    Score = 18
    None = 19
    Text_Ascending = Title_Asc
    Relevance_Descending = Relevance
    CreationDate_Ascending = 22
    CreationDate_Descending = 23
    DocumentDate_Descending = 24
    ModificationDate_Ascending = LastEdited_Asc
    ModificationDate_Descending = LastEdited_Desc
    Text_Descending = Title_Desc
    Relevance_Ascending = 28
    SearchSortingList = 29
End Enum
End Namespace
