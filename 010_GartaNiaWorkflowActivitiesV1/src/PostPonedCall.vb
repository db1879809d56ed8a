Imports System.Runtime.Serialization

''' <summary>
''' Base of the calls that PostPonedExecutionManager keeps on disk and retries on the host. A call
''' is first performed (PerformCall, the server call that failed at first), then, where
''' ProcessOnHost, its result is processed on the host (ProcessResult); a processed call leaves
''' the list.
''' </summary>
<Serializable(), DataContract()>
Public MustInherit Class PostPonedCall
    Implements IPostPonedCall

    Protected Sub New()
        Identifier = Guid.NewGuid()
    End Sub

    Public MustOverride Function PerformCall(ByVal workflowRuntime As System.Workflow.Runtime.WorkflowRuntime) As Boolean Implements IPostPonedCall.PerformCall

    Public MustOverride Function ProcessResult(ByVal workflowRuntime As System.Workflow.Runtime.WorkflowRuntime) As Boolean Implements IPostPonedCall.ProcessResult

    <DataMember()>
    Public Property ExecutionResult As String Implements IPostPonedCall.ExecutionResult

    <DataMember()>
    Public Property IsPerformed As Boolean Implements IPostPonedCall.IsPerformed

    <DataMember()>
    Public Property IsProcessed As Boolean Implements IPostPonedCall.IsProcessed

    <DataMember()>
    Public Property Identifier As Guid Implements IPostPonedCall.Identifier

    ''' <summary>
    ''' Set when the call gave up; the manager then leaves it alone.
    ''' </summary>
    <DataMember()>
    Public Property IsInvalid As Boolean Implements IPostPonedCall.IsInvalid

    <DataMember()>
    Public Property AttemptCount As Integer Implements IPostPonedCall.AttemptCount

    ''' <summary>
    ''' True when the result is processed on the host; calls whose result is fetched by someone
    ''' else (the activity itself) return False.
    ''' </summary>
    Public Overridable ReadOnly Property ProcessOnHost As Boolean Implements IPostPonedCall.ProcessOnHost
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' The host has something to do: perform the call, process its result, or remove it once it
    ''' is processed.
    ''' </summary>
    Public ReadOnly Property HasWorkOnHost As Boolean Implements IPostPonedCall.HasWorkOnHost
        Get
            If IsInvalid Then Return False
            Return Not IsPerformed OrElse IsProcessed OrElse ProcessOnHost
        End Get
    End Property

End Class
