' Distinguishes property profiles by document type or by file type, from zero.
Namespace Model.MicrosoftOfficeProperty
    Public Enum PropertyProfileType
        DocumentType = 0
        FileType = 1
    End Enum
End Namespace
