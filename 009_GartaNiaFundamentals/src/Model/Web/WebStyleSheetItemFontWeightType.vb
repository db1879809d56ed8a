' Enumerates CSS font-weight choices for style sheet settings. Keyword members carry only a
' localized Label alias, while the numeric weights also carry a Description with the digits,
' because a member name cannot begin with a digit.
Imports System.ComponentModel

Namespace Model.Web
''' <summary>
''' Enumeration of types of fonts weight for web settings.
''' </summary>
Public Enum WebStyleSheetItemFontWeightType
	<Label("@General_Normal")>
	normal

	<Label("@DNWE_Bold")>
	bold

	<Label("@DNWE_Bolder")>
	bolder

	<Label("@DNWE_Lighter")>
	lighter

	<Description("100")>
	<Label("100")>
	oneHundred

	<Description("200")>
	<Label("200")>
	twoHundred

	<Description("300")>
	<Label("300")>
	threeHundred

	<Description("400")>
	<Label("400")>
	fourHundred

	<Description("500")>
	<Label("500")>
	fiveHundred

	<Description("600")>
	<Label("600")>
	sixHundred

	<Description("700")>
	<Label("700")>
	sevenHundred

	<Description("800")>
	<Label("800")>
	eightHundred

	<Description("900")>
	<Label("900")>
	nineHundred
End Enum
End Namespace
