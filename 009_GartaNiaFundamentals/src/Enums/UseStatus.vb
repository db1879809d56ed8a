Namespace Enums
''' <summary>
''' NotInUse = 0 is the unset default; 1 and 2 are both in use.
''' </summary>
Public Enum UseStatus
	NotInUse = 0
	UsedCanBeDeleted = 1
	UsedCanNotBeDeleted = 2
    ' Further members that callers use, numbered after the last value in order of first use.
    FalseEvenChildren = 3
    InUse = 4
End Enum
End Namespace
