Namespace Model.Web
''' <summary>
''' Enumeration of types of text alignment for web settings.
''' </summary>
Public Enum WebStyleSheetItemTextAlignType
	''' <summary>
	''' Alias casing does not matter, because the label indexer lowercases before lookup.
	''' </summary>
	<Label("@general_left")>
	Left

	<Label("@dnwe_center")>
	Center

	<Label("@general_right")>
	Right

	<Label("@dnwe_justify")>
	Justify
End Enum
End Namespace
