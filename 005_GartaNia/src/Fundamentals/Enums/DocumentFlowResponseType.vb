Namespace Fundamentals.Enums
    ''' <summary>
    ''' Only Unknown is explicit and Positive is 0, so an unset value reads as Positive, not
    ''' Unknown.
    ''' </summary>
    Public Enum DocumentFlowResponseType
        Unknown = -1
        Positive
        PositiveStopFlow
        Negative
        NegativeStopFlow
        ' Further members that callers use, numbered after the last value in order of first use.
        Approved = 4
        Rejected = 5
        StopApproved = 6
        StopRejected = 7
        Undefined = 8
    End Enum
End Namespace
