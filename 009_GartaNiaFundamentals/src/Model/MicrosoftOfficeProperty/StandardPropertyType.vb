' Names nine standard document properties, numbered 0 to 8 in the order listed.
Namespace Model.MicrosoftOfficeProperty
    Public Enum StandardPropertyType
        Author = 0
        Category = 1
        Comments = 2
        Company = 3
        Keywords = 4
        Manager = 5
        Subject = 6
        Title = 7
        Status = 8
    End Enum
End Namespace
