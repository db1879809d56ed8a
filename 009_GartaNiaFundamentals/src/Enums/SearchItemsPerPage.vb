' Each value is the page size itself, e.g. TwentyItems equals 20.
Namespace Enums
Public Enum SearchItemsPerPage
	FiveItems = 5
	TenItems = 10
	TwentyItems = 20
	FiftyItems = 50
	HundredItems = 100
End Enum
End Namespace
