' Enumerates the sections and HTML elements by which a web style sheet is edited, each with a
' Label that is either an alias beginning with @ or literal text. Members marked with
' WebStyleSheetItemMandatoryAttribute are set apart from the rest, and the underlying values
' follow declaration order, starting at zero.
Namespace Model.Web
''' <summary>
''' Enumeration of types of web style sheet items.
''' </summary>
Public Enum WebStyleSheetItemType
	<Label("@general_layout")>
	Layout

	<Label("@DNWE_Colors")>
	Colors

	<Label("@dnwe_backgrounds")>
	Backgrounds

	''' <summary>
	''' Page is the first member that carries the mandatory marker; Layout, Colors and Backgrounds
	''' above it do not.
	''' </summary>
	<Label("@dnwe_page")>
	<WebStyleSheetItemMandatoryAttribute>
	Page

	<Label("@general_canvas")>
	<WebStyleSheetItemMandatoryAttribute>
	Canvas

	<Label("@note_text")>
	Text

	<Label("@workflow_body")>
	<WebStyleSheetItemMandatoryAttribute>
	Body

	<Label("@DNWE_Heading1")>
	<WebStyleSheetItemMandatoryAttribute>
	Heading1

	<Label("@DNWE_Heading2")>
	<WebStyleSheetItemMandatoryAttribute>
	Heading2

	<Label("@DNWE_Heading3")>
	<WebStyleSheetItemMandatoryAttribute>
	Heading3

	<Label("@DNWE_Heading4")>
	<WebStyleSheetItemMandatoryAttribute>
	Heading4

	<Label("@DNWE_Heading5")>
	<WebStyleSheetItemMandatoryAttribute>
	Heading5

	<Label("@DNWE_Heading6")>
	<WebStyleSheetItemMandatoryAttribute>
	Heading6

	<Label("@DNWE_Paragraph")>
	<WebStyleSheetItemMandatoryAttribute>
	Paragraph

	<Label("@DNWE_Links")>
	<WebStyleSheetItemMandatoryAttribute>
	Links

	<Label("@DNWE_Classes")>
	Classes

	<Label("@DNWE_CustomClass1")>
	Customclass1

	<Label("@DNWE_CustomClass2")>
	Customclass2

	<Label("@DNWE_Elements")>
	Elements

	''' <summary>
	''' These Labels have no @ prefix, so LabelHashTable.GetLabelIfIsLabel returns them unchanged
	''' instead of looking them up.
	''' </summary>
	<Label("hr")>
	<WebStyleSheetItemMandatoryAttribute>
	hr

	<Label("img")>
	<WebStyleSheetItemMandatoryAttribute>
	img

	<Label("ul")>
	<WebStyleSheetItemMandatoryAttribute>
	ul

	<Label("ol")>
	<WebStyleSheetItemMandatoryAttribute>
	ol

	''' <summary>
	''' Unlike most of the element entries around it, blockquote has no mandatory marker, and
	''' neither does fieldset.
	''' </summary>
	<Label("blockquote")>
	blockquote

	<Label("@DNWE_Table")>
	<WebStyleSheetItemMandatoryAttribute>
	table

	<Label("thead")>
	<WebStyleSheetItemMandatoryAttribute>
	thead

	<Label("tbody")>
	<WebStyleSheetItemMandatoryAttribute>
	tbody

	<Label("tfooter")>
	<WebStyleSheetItemMandatoryAttribute>
	tfooter

	<Label("td")>
	<WebStyleSheetItemMandatoryAttribute>
	td

	<Label("th")>
	<WebStyleSheetItemMandatoryAttribute>
	th

	<Label("@DNWE_FieldsetLegend")>
	fieldset

	<Label("CSS")>
	<WebStyleSheetItemMandatoryAttribute>
	Css
End Enum
End Namespace
