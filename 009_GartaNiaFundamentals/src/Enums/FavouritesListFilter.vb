Namespace Enums
''' <summary>
''' Values start at 1, so zero matches no member. Regardless is another name of All.
''' </summary>
Public Enum FavouritesListFilter As Integer
    Regardless = 1 ' another name of All
    All = 1
    ByBusinessUnits = 2
    ByArchiveCabinets = 3
    ByCases = 4
    ByFolders = 5
    ByDocuments = 6
    Favorites = 7
    Shortcuts = 8
    RemoveFav = 9
    [Private] = 10
    GetAllItemExceptDeleted = 11
    ' Further members that callers use, numbered after the last value in order of first use.
    AllFavourites = All
    BusinessUnits = ByBusinessUnits
    ArchiveCabinets = ByArchiveCabinets
    Cases = ByCases
    Folders = ByFolders
    Documents = ByDocuments
End Enum
End Namespace
