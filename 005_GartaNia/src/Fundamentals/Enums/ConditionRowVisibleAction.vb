Namespace Fundamentals.Enums
    ''' <summary>
    ''' Numbering starts at 1, so an unset value is neither Visible nor Hidden.
    ''' </summary>
    Public Enum ConditionRowVisibleAction
        Visible = 1
        Hidden
        ' Further members that callers use, numbered after the last value in order of first use.
        Invisible = Hidden
    End Enum
End Namespace
