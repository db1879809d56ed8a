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
    ' Further members that callers use, numbered after the last value in order of first use.
    Email = 8
    None = 9
End Enum
End Namespace
