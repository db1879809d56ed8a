Namespace Enums
''' <summary>
''' Explicit values 0 to 16; None = 0 is what an unset field holds.
''' </summary>
Public Enum NodeKind
	None = 0
	DestinationFolderNode = 1
	MatchingProjectsNode = 2
	LastArchivedNode = 3
	MRUNode = 4
	SearchByNumber = 5
	SearchByContact = 6

	KeywordAttachFile = 7
	KeywordAttachDocument = 8

	MRUFileOnKeywordAttachSelect = 9
	MRUDocumentOnKeywordAttachSelect = 10

	SearchResult = 11
	FavouriteFolder = 12
	DailyMailRootWithDocuments = 13
	ImportAsShortcut = 14

	OrganizationalUnit = 15 'n/i

	SearchByFreeText = 16

	' Further kinds the client's import tree uses, numbered after the last value in order of first use.
	Tab = 17
	Shortcutlist = 18
	NoArchiveFolder = 19
	DraggingDummy = 20
	' Another name of None: a plain location of the tree (the import takes the first checked one as
	' its primary location), as opposed to the special kinds above.
	Folder = None
	Shortcut = 22
    ' Further members that callers use, numbered after the last value in order of first use.
    Managed = 23
    Normal = 24
End Enum
End Namespace
