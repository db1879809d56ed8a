Namespace Enums
''' <summary>
''' Values are explicit and not in listed order: Custom1 to Custom3 take 101 to 103, above the 0 to
''' 27 range.
''' </summary>
Public Enum SynchronizeSource
	NoSyncronized = 0
	' Names callers use for the unsynchronised state.
	None = NoSyncronized
	Gartania = NoSyncronized
	AD = 1
	TelleRaCRM = 2
	Navision = 3

	Custom1 = 101
	Custom2 = 102
	Custom3 = 103

	MSCrm = 4
	Access = 5
	Maconomy = 6
	MSExchange = 7
	KMD_FAS = 8
	Axapta = 9
	OIS = 10
	SonWin = 11
	Siteloom = 12
	DocuLive = 13
	Galop = 14
	ScanNote = 15
	Acadre = 16
	Xellent = 17
	GartaNiaWorkflow = 18
	SAP = 19
	CVRDataBase = 20
	CPRDataBase = 21
	OptagelseDK = 22
	Lectio = 23
	MapCentia = 24
	Uniconta = 25

	EntraId = 26 'SyncronizeSource = 26 is used for EntraId sync source. This is not a real sync source, but it is used to identify the source of the update from EntraId.
	CVRPUnit = 27 ' A production unit (P-number) read from the CVR register.
End Enum
End Namespace
