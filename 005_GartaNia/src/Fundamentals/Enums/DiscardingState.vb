Namespace Fundamentals.Enums
    ''' <summary>
    ''' Discarded is 1 and DiscardedAsChild is 2 by position; None = 0 is the default.
    ''' </summary>
    Public Enum DiscardingState
        None = 0
        Discarded
        DiscardedAsChild
        ' Further members that callers use, numbered after the last value in order of first use.
        Removed = 3
        UnderDefinition = 4
        Available = None
        UserSelected = Discarded
        ParentFolderSelected = DiscardedAsChild
        NotDiscarded = None
        Final = 9
        Scheduled = 10
        Unknown = 11
        Undefined = 12
    End Enum
End Namespace
