Namespace Enums
''' <summary>
''' NotSet = -1 makes List 0, so an unset field reads as List.
''' </summary>
Public Enum ResultDisplayMode
	NotSet = -1
	List
	Detailed
    ' Further members that callers use, numbered after the last value in order of first use.
    Summary = 2
    Undefined = 3
End Enum
End Namespace
