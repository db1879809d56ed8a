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
        Approved = Positive
        Rejected = Negative
        StopApproved = PositiveStopFlow
        StopRejected = NegativeStopFlow
        Undefined = Unknown
    End Enum
End Namespace
