Namespace Enums
''' <summary>
''' Values are not the counts the names give; TwoHundred is 10083.
''' </summary>
Public Enum SearchResultNumber
	TwoHundred = 10083
	FiveHundred = 10084
	Thousand = 10085
	TwoThousand=10248
	ThreeThousand=10249
    ' Further members that callers use, numbered after the last value in order of first use.
    ReturnedResults200 = 10250
    ReturnedResults500 = 10251
    ReturnedResults1000 = 10252
    ReturnedResults2000 = 10253
    ReturnedResults3000 = 10254
    All = 10255
    Fifty = 10256
End Enum
End Namespace
