' Merge output formats numbered from Word 0 to Email 4.
Namespace Enums
Public Enum MergeFormat
	Word
	Excel
	PowerPoint
	Other
	Email
End Enum
End Namespace
