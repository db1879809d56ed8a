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
End Enum
End Namespace
