Namespace Enums
''' <summary>
''' Explicit values 0 and 1; GartaNia is the unset default.
''' </summary>
Public Enum UserType
	GartaNia = 0
	Web = 1
    ' Further members that callers use, numbered after the last value in order of first use.
    Anonymous = 2
    ' Further members that callers use, numbered after the last value in order of first use.
    Local = 3
    Admin = 4
End Enum
End Namespace
