' Status of a document flow action. Active is 0, so it is the type's default value.
Namespace Fundamentals.Enums
    Public Enum DocumentFlowActionStatus
        Active = 0
        Withdrawn = 1
        Completed = 2
        Cancelled = 3
    End Enum
End Namespace
