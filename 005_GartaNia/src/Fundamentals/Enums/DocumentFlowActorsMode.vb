' Two modes. DocumentFlowType is 0, which makes it the default of an unset field.
Namespace Fundamentals.Enums
    Public Enum DocumentFlowActorsMode
        DocumentFlowType = 0
        DocumentFlow = 1
    End Enum
End Namespace
