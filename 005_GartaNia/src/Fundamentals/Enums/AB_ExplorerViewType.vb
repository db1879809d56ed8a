Namespace Fundamentals.Enums
    ''' <summary>
    ''' Companies = 0 and Persons = 1 by position, so Companies is the default.
    ''' </summary>
    Public Enum AB_ExplorerViewType
        Companies
        Persons
    End Enum
End Namespace
