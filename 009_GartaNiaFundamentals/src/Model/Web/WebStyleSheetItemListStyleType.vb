' Enumerates CSS list-style types for web style settings. Each member carries a localized Label
' alias, and multi-word members add a Description holding the hyphenated CSS spelling that their
' camel-case names cannot express.
Imports System.ComponentModel

Namespace Model.Web
''' <summary>
''' Enumeration of types lists style for web.
''' </summary>
Public Enum WebStyleSheetItemListStyleType
	<Label("@DNWE_Disc")>
	disc

	<Label("@DNWE_Circle")>
	circle

	<Label("@General_Square")>
	square

	''' <summary>
	''' The brackets are required because Decimal is a Visual Basic keyword.
	''' </summary>
	<Label("@DNWE_Decimal")>
	[decimal]

	<Label("@DNWE_Armenian")>
	armenian

	<Description("decimal-leading-zero")>
	<Label("@DNWE_DecimalLeadingZero")>
	decimalLeadingZero

	<Label("@DNWE_Georgian")>
	georgian

	<Description("lower-alpha")>
	<Label("@DNWE_LowerAlpha")>
	lowerAlpha

	<Description("lower-greek")>
	<Label("@DNWE_LowerGreek")>
	lowerGreek

	<Description("lower-latin")>
	<Label("@DNWE_LowerLatin")>
	lowerLatin

	<Description("lower-roman")>
	<Label("@DNWE_LowerRoman")>
	lowerRoman

	<Description("upper-alpha")>
	<Label("@DNWE_UpperAlpha")>
	upperAlpha

	<Description("upper-latin")>
	<Label("@DNWE_UpperLatin")>
	upperLatin

	<Description("upper-roman")>
	<Label("@DNWE_UpperRoman")>
	upperRoman
End Enum
End Namespace
