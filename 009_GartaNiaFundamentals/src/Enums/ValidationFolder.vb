' Folders to validate, numbered from HomeDirectory 0 to HomeDirectoryCheckOut 3.
Namespace Enums
Public Enum ValidationFolder
	HomeDirectory
	DocumentStore
	HomeDirectoryReadOnly
	HomeDirectoryCheckOut
End Enum
End Namespace
