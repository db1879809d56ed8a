Namespace Fundamentals.Enums
    ''' <summary>
    ''' Values are powers of two so they combine with Or, e.g. DocumentFlow_Completed Or
    ''' DocumentFlowAction_Assigned = 5. Test with And, because HasFlag(DocumentFlow_NoSend) is
    ''' always True.
    ''' </summary>
    <Flags>
    Public Enum DocumentFlowTypeNotification
        DocumentFlow_NoSend = 0
        DocumentFlow_Completed = 1
        DocumentFlow_Canceled = 2
        DocumentFlowAction_Assigned = 4
        DocumentFlowAction_Completed = 8
        ' Further members that callers use, numbered after the last value in order of first use.
        DocumentFlow = 16
    End Enum
End Namespace
