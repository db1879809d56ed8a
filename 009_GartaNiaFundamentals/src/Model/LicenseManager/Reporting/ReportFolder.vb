Imports GartaNia.V1000

Namespace Model.LicenseManager.Reporting
''' <summary>
''' To get full path to report file and RDLC file directory
''' </summary>
''' <remarks>
''' If group is visible to read for public, the folder will be 
''' a subfolder OU's root folder,
''' if the file is only for certain group/groups then FileGroup used and
''' only single folders avaible for reading for the user.
''' ObjectType = Location_Type combination is for folders under special folders
''' </remarks>
Public Class ReportFolder
	''' <summary>
	''' Public fields with no checks; an unset integer field stays 0.
	''' </summary>
	Public FileFolderId As Integer
	Public ReportsFolderName As String
	Public RootFolderName As String
	''' <summary>
	''' ReadAllow and searchChildren stay False until set.
	''' </summary>
	Public ReadAllow As Boolean
	Public searchChildren As Boolean
	Public RootId As Integer
	' Used to find RDLCs in a folder corresponding to this folder and subfolders
	Public ObjectTypeId As TableId
	' Pointer to the folder in other database if DB fragmentation is applied.
	Public StoreId As String
	' Legacy: Needed for selecting in RDLC file
	Public FolderPath As String

End Class
End Namespace
