Namespace Enums
''' <summary>
''' NotDefined = -1 and Locate = 0; the rest follow as 1 to 5.
''' </summary>
Public Enum TypeDNOShortcutAction
	NotDefined = -1
	Locate = 0
	View			' script view in by Xml
	Properties
	MailListTab
	Open
	StartSlideShow
End Enum
End Namespace
