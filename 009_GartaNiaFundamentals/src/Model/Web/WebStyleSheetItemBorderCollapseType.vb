' Gives separate (0) or collapse (1) border modes, each with a label key.
Namespace Model.Web
	Public Enum WebStyleSheetItemBorderCollapseType As Integer
		<LabelAttribute("@DNWE_Separate")>
		Separate = 0

		<LabelAttribute("@note_collapse")>
		Collapse = 1
	End Enum
End Namespace
