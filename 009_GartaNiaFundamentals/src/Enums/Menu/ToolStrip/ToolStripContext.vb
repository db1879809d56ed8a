' Tool strip contexts numbered from File 0 to LetterMailingList 7.
Namespace Enums.Menu.ToolStrip
Public Enum ToolStripContext
	File
	Document
	Task
	Company
	Person

	'----------- new
	FormData
	User
	LetterMailingList
End Enum
End Namespace
