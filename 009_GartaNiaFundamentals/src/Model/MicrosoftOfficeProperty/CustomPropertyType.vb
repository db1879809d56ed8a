' Names four custom property value types; the brackets escape Visual Basic keywords.
Namespace Model.MicrosoftOfficeProperty
    Public Enum CustomPropertyType
        [String] = 0
        [Date] = 1
        Real = 2
        [Boolean] = 3
    End Enum
End Namespace
