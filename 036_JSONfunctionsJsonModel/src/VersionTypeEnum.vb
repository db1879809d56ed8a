''' <summary>
''' Distinguishes draft versions from published versions.
''' </summary>
Public Enum VersionTypeEnum
	Draft
	Published
End Enum
