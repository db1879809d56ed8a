Namespace Enums
    Public Enum RoleType
        Import = 1
        Export = 2
        Translation = 3
        GeoFind = 4
        Administrative = 5
        ''' <summary>
        ''' Declared out of numeric order: this member carries 18, so its place in the list says
        ''' nothing about its value. Other values skip numbers (no 8, 12, 14 to 17, 21 or 22).
        ''' </summary>
        RestrictAdministrative = 18
        Template = 6
        AccessBased = 7
        RightC = 9
        AlertConsumer = 10
        BandExplorer = 11
        ImportPdfFromDevice = 13
        Account = 19
        RelateCase = 20
        CopyCase = 23
    End Enum
End Namespace
