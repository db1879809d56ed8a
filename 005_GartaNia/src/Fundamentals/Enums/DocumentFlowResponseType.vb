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
    End Enum
End Namespace
