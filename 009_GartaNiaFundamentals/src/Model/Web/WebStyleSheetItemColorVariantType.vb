' Names four color variants, normal to darker, numbered 0 to 3 with label keys.
Namespace Model.Web
	Public Enum WebStyleSheetItemColorVariantType
		<LabelAttribute("@general_normal")>
		Normal = 0

		<LabelAttribute("@DNWE_Gradient")>
		Gradient = 1

		<LabelAttribute("@dnwe_lighter")>
		Lighter = 2

		<LabelAttribute("@dnwe_darker")>
		Darker = 3
	End Enum
End Namespace
