Namespace Enums
''' <summary>
''' Implicit values 0 to 3; inserting a member shifts the later ones.
''' </summary>
Public Enum LinkType
	FolderPath
	DocumentPath
	URL
	Email
End Enum
End Namespace
