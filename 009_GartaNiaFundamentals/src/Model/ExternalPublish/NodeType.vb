Namespace Model.ExternalPublish
''' <summary>
''' TelleRaRoot starts at 1 and the rest follow by one, so FtpList is 7.
''' </summary>
Public Enum NodeType

	TelleRaRoot = 1
	TelleRaSharedFolder
	TelleRaFolder

	SharePointRoot
	SharePointList

	FtpRoot
	FtpList
	Root
End Enum
End Namespace
