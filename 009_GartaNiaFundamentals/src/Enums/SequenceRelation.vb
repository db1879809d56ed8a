' Sequence targets: Document 0, Template 1, File 2.
Namespace Enums
Public Enum SequenceRelation
	Document
	Template
	File
End Enum
End Namespace
