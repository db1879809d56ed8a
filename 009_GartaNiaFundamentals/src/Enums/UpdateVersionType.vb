Namespace Enums
''' <summary>
''' Unknown = -1 leaves DraftVersion at 0, an unset field's value.
''' </summary>
Public Enum UpdateVersionType
	Unknown = -1
	DraftVersion = 0
	PublishVersion = 1
	NewDocument = 2			' the new version of document at step 1 in wizard - upload files
End Enum
End Namespace
