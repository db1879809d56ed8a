Namespace Enums
''' <summary>
''' Explicit values 0 to 2; ContextMenu is the unset default.
''' </summary>
Public Enum UserDefinedMenuStyle
	ContextMenu = 0
	PropertiesMenu = 1
	RibbonMenu = 2
End Enum
End Namespace
