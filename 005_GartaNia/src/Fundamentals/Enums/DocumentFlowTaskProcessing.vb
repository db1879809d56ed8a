' Parallel is 0, the default of an unset field; Sequential is 1.
Namespace Fundamentals.Enums
    Public Enum DocumentFlowTaskProcessing
        Parallel = 0
        Sequential = 1
    End Enum
End Namespace
