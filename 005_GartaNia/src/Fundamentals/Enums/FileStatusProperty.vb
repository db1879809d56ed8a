Namespace Fundamentals.Enums
    ''' <summary>
    ''' The obsolete members keep 3 to 6 taken, so new properties go after HideStatusInFilter = 9.
    ''' </summary>
    Public Enum FileStatusProperty
        None = 0
        SetAtCreation = 1
        CannotManageFile = 2
        <Obsolete("This item is no longer used")> DocumentPropertiesNotSetByUser = 3
        <Obsolete("This item is no longer used")> CannotManageDocuments = 4
        <Obsolete("This item is no longer used")> CannotManageFolders = 5
        <Obsolete("This item is no longer used")> StatusNotChangeableByUser = 6
        StatusNotSetByUser = 7
        HideProjectInSearch = 8
        HideStatusInFilter = 9
        ' Further members that callers use, numbered after the last value in order of first use.
        FileIsLocked = 10
    End Enum
End Namespace
