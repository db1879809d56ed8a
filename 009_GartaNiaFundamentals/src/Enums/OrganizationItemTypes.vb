Namespace Enums

    ''' <summary>
    ''' The ids of the configuration roots (nodes of type Config) under which the document stores,
    ''' document types, e-mail types, favourite folders and file types are listed. The numbers
    ''' only tell the roots apart.
    ''' </summary>
    Public Enum OrganizationItemTypes
        DocumentStoreRoot = 1
        DocumentTypeRoot = 2
        EmailTypeRoot = 3
        FavouriteFolderRoot = 4
        FileTypeRoot = 5
    End Enum

End Namespace
