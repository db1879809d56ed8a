Namespace Enums
''' <summary>
''' Explicit values 0 to 2; ContextMenu is the unset default.
''' </summary>
Public Enum UserDefinedMenuStyle
	ContextMenu = 0
	PropertiesMenu = 1
	RibbonMenu = 2
    ' Further members that callers use, numbered after the last value in order of first use.
    ButtonItem = 3
End Enum
End Namespace
