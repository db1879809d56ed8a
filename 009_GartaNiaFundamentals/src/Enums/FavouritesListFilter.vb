Namespace Enums
''' <summary>
''' Values start at 1, so zero matches no member.
''' </summary>
Public Enum FavouritesListFilter As Integer
    All = 1
    ByBusinessUnits = 2
    ByArchiveCabinets = 3
    ByCases = 4
    ByFolders = 5
    ByDocuments = 6
End Enum
End Namespace
