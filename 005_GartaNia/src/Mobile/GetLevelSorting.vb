Namespace Mobile
''' <summary>
''' Sorting Types.
''' </summary>
Public Enum GetLevelSorting
    ''' <summary>
    ''' None.
    ''' </summary>
    None = -1
    ''' <summary>
    ''' Title.
    ''' </summary>
    Title = 0
    ''' <summary>
    ''' Last Edited.
    ''' </summary>
    LastEdited
    ''' <summary>
    ''' Extension.
    ''' </summary>
    Extension
End Enum
End Namespace
