Namespace Enums
''' <summary>
''' Explicit values 0 and 1; GartaNia is the unset default.
''' </summary>
Public Enum UserType
	GartaNia = 0
	Web = 1
End Enum
End Namespace
