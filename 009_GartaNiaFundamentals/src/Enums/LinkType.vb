Namespace Enums
''' <summary>
''' Implicit values 0 to 3; inserting a member shifts the later ones.
''' </summary>
Public Enum LinkType
	FolderPath
	DocumentPath
	URL
	Email
	' Further member that callers use (003: a document that is no link), after the last value.
	None
End Enum
End Namespace
