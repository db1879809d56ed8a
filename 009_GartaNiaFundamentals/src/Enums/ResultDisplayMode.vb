Namespace Enums
''' <summary>
''' NotSet = -1 makes List 0, so an unset field reads as List.
''' </summary>
Public Enum ResultDisplayMode
	NotSet = -1
	List
	Detailed
End Enum
End Namespace
