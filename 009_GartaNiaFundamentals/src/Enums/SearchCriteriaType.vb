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
    ' Further members that callers use, numbered after the last value in order of first use.
    ContactFilterCriteria = 10
    ProjectFilterCriteria = 11
    PublicationFilterCriteria = 12
    JournalFilterCriteria = 13
    RequestFilterCriteria = 14
    DocumentType = 15
    Document = DocumentSearchTemplate
    File = FileSearchTemplate
    All = CommonSearchTemplate
    Files = FileSearchTemplate
    Documents = DocumentSearchTemplate
    FileFolders = FolderSearchTemplate
    OrganisationUnitFolders = OUFolderSearchTemplate
    FileSearch = FileSearchTemplate
    DocumentSearch = DocumentSearchTemplate
End Enum
End Namespace
