Namespace Enums
''' <summary>
''' Each value equals its page size, so it serves directly as a count.
''' </summary>
Public Enum SearchItemsPerPage
	FiveItems = 5
	TenItems = 10
	TwentyItems = 20
	FiftyItems = 50
	HundredItems = 100
    ' Further members that callers use, numbered after the last value in order of first use.
    Twenty = 101
End Enum
End Namespace
