Namespace Enums

    ''' <summary>
    ''' Which parts a tree level is loaded for; passed as the part id of LoadTreeLevel. All is the
    ''' part id LoadTreeLevel takes when none is given (-2): no part narrows the level.
    ''' </summary>
    Public Enum TreeNodeSearchType
        All = -2
    End Enum

End Namespace
