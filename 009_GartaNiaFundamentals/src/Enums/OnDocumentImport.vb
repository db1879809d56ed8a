' Import naming: the title field (0) or the document type's create pattern (1).
Namespace Enums
Public Enum OnDocumentImport
	UseDocumentTitleField
	UseCreatePatternOnDocumentType
End Enum
End Namespace
