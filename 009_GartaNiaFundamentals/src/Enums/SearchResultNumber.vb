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
    ReturnedResults200 = TwoHundred
    ReturnedResults500 = FiveHundred
    ReturnedResults1000 = Thousand
    ReturnedResults2000 = TwoThousand
    ReturnedResults3000 = ThreeThousand
    All = 10255
    Fifty = 10256
End Enum
End Namespace
