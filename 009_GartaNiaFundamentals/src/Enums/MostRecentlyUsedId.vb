Namespace Enums
''' <summary>
''' Fixed indexes run -1 to 25; None = -1 marks no entry.
''' </summary>
Public Enum MostRecentlyUsedId
	None = -1
	Template = 0
	Document = 1
	Report = 2
	File = 3
	MetaField = 4
	FileOutlook = 5
	FileFolderOutlook = 6
	FileType = 7
	SearchCriteria = 8
	FavouriteFolder = 9
	MoveFileLocation = 10
	MoveFolderLocation = 11
	MoveOULocation = 12
	MoveOUFolderLocation = 13
	Unknown = 14
	KeywordAttachFile = 15
	KeywordAttachDocument = 16
	AddressBookSearchMetaField = 17
	GetDocumentLocation = 18

	' start new indexes
	InvoiceAccount = 19
	InvoiceProject = 20
	Subject = 21
	Account = 22
	SearchTitle = 23
	SearchFreeText = 24
	User = 25


	'----- for actions view use 100 000 000 as base, 001 is an actionId, 00 the view index
	' InvoiceAccountBase = 100000001 +  10000*00 = 100 010 001 is InvoiceAccout for the first view
	InvoiceAccountBase = 100000000 'these are added at runtime, the 001 actionId
	''' <summary>
	''' Runtime ids built on InvoiceAccountBase must stay below 200000000 to be told apart.
	''' </summary>
	InvoiceProjectBase = 200000000
    ' Further members that callers use, numbered after the last value in order of first use.
    DocumentType = 200000001
    FileTypefilter = 200000002
    FunctionIdTypeFilter = 200000003
    MailsImportFolderLocation = 200000004
    MailsImportlocation = 200000005
    Search = 200000006
    WebApplicationParameter = 200000007
    ' Further members that callers use, numbered after the last value in order of first use.
    SearchPhraseTitle = SearchTitle
    SearchPhrase = SearchFreeText
    UserMenu = 200000010
    DocumentTracking = 200000011
    Undefined = None
    SearchOptionsTitle = SearchTitle
    SearchFreeTextInTextFields = SearchFreeText
End Enum
End Namespace
