Namespace Fundamentals.Enums
    ''' <summary>
    ''' Completed is 1 here but 2 in DocumentFlowActionStatus.
    ''' </summary>
    Public Enum DocumentFlowStatus
        Active = 0
        Completed = 1
        Cancelled = 2
        ' Further members that callers use, numbered after the last value in order of first use.
        InProgress = Active
    End Enum
End Namespace
