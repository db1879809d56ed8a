Namespace Enums
''' <summary>
''' Obsolete OUSearchTemplate keeps value 2; removing it would shift later templates.
''' </summary>
Public Enum SearchCriteriaType
	Search
	AddressBook
	<Obsolete("Not in use - use File-, Document-, Folder-, OUFolder-, CommonSearchTemplate instead", False)>
	OUSearchTemplate
	FileSearchTemplate
	DocumentSearchTemplate
	FolderSearchTemplate
	OUFolderSearchTemplate
	CommonSearchTemplate
End Enum
End Namespace
