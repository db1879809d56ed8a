Imports System.Runtime.Serialization
Imports GartaNia.Workflow.ActivitiesV1.WebService

''' <summary>
''' An atomic activity whose server call failed. The host performs the call again and writes the
''' server's result to the activity's queue, where AtomicActivity.OnEvent picks it up.
''' </summary>
<Serializable(), DataContract()>
Public Class PostPonedAtomic
    Inherits PostPonedCall
    Implements IInstanceRelatedCall

    Public Sub New(ByVal guid As Guid, ByVal qualifiedName As String, ByVal data As String)
        MyClass.New()
        WorkflowInstanceId = guid
        Me.QualifiedName = qualifiedName
        Me.Data = data
    End Sub

    ''' <summary>
    ''' Create a empty PostPonedAtomic. Mainly used as container for serialized data.
    ''' </summary>
    Sub New()

    End Sub

    Public Overrides Function PerformCall(ByVal workflowRuntime As System.Workflow.Runtime.WorkflowRuntime) As Boolean
        IsPerformed = [Shared].ExecuteAtomicActivity(WorkflowInstanceId.ToString, Nothing, Data, ExecutionResult)
        Return IsPerformed
    End Function

    Public Overrides Function ProcessResult(ByVal workflowRuntime As System.Workflow.Runtime.WorkflowRuntime) As Boolean
        If ActivityQueue.WriteToQueue(workflowRuntime, WorkflowInstanceId, QualifiedName, ExecutionResult, AttemptCount >= 10) Then
            IsProcessed = True
        Else
            AttemptCount += 1
            If AttemptCount > 10 Then
                IsInvalid = True
            End If
        End If
        Return IsProcessed
    End Function

    <DataMember()>
    Public Property WorkflowInstanceId() As Guid

    <DataMember()>
    Public Property QualifiedName() As String

    <DataMember()>
    Public Property Data() As String

    Public Function GetWorkflowInstanceId() As System.Guid Implements IInstanceRelatedCall.GetWorkflowInstanceId
        Return WorkflowInstanceId
    End Function

End Class
