' Tool strip item display modes: Image 0, ImageAndText 1, Text 2.
Namespace Enums.Menu.ToolStrip
Public Enum ItemDisplayStyle
	Image
	ImageAndText
	Text
End Enum
End Namespace
