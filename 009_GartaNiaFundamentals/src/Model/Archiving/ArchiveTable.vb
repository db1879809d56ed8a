Namespace Model.Archiving
''' <summary>
''' Each value must stay equal to the V1000 table id noted on its member; values run 1 to 13, so
''' zero names no table.
''' </summary>
Public Enum ArchiveTable
	Document = 1										' matches with V1000 Table Id
	File = 2											' matches with V1000 Table Id
	Company = 3											' matches with V1000 Table Id
	Person = 4											' matches with V1000 Table Id
	Location = 5										' matches with V1000 Table Id
	LocationType = 6									' matches with V1000 Table Id
	FileStatus = 7										' matches with V1000 Table Id
	FileType = 8										' matches with V1000 Table Id
	FileNote = 9										' matches with V1000 Table Id
	User = 10											' matches with V1000 Table Id
	DocumentNote = 11									' matches with V1000 Table Id
	DocumentStatus = 12									' matches with V1000 Table Id
	DocumentType = 13									' matches with V1000 Table Id
End Enum
End Namespace
