' Describes a deferred call that is first performed against a WorkflowRuntime and then has its
' result processed, with flags for each stage, validity, attempt count and an identifier.
Imports System.Workflow.Runtime

Public Interface IPostPonedCall
Function PerformCall(ByVal workflowRuntime As System.Workflow.Runtime.WorkflowRuntime) As Boolean
    Property ExecutionResult As String
Property IsPerformed As Boolean
Function ProcessResult(ByVal workflowRuntime As System.Workflow.Runtime.WorkflowRuntime) As Boolean
Property IsProcessed As Boolean
ReadOnly Property ProcessOnHost As Boolean
Property Identifier As Guid
ReadOnly Property HasWorkOnHost As Boolean
Property IsInvalid As Boolean
Property AttemptCount As Integer
End Interface
