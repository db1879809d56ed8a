Namespace Fundamentals.Enums
    ''' <summary>
    ''' Discarded is 1 and DiscardedAsChild is 2 by position; None = 0 is the default.
    ''' </summary>
    Public Enum DiscardingState
        None = 0
        Discarded
        DiscardedAsChild
    End Enum
End Namespace
