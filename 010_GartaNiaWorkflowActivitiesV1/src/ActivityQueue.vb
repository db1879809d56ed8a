Imports System.Workflow.ComponentModel
Imports System.Workflow.Runtime
Imports GartaNia.Functions
Imports GartaNia.Workflow.Constants

''' <summary>
''' The workflow queue of one activity, named after its workflow instance and qualified name
''' (WorkflowConstants.POSTPONED_QUEUE_NAME_PATTERN). A postponed server call that the host
''' completes later writes its result here, and the waiting activity reads it in OnEvent.
''' </summary>
Public Class ActivityQueue

    Public Shared Function GetQueueName(ByVal workflowInstanceId As Guid, ByVal qualifiedName As String) As String
        Return String.Format(WorkflowConstants.POSTPONED_QUEUE_NAME_PATTERN, workflowInstanceId, qualifiedName)
    End Function

    ''' <summary>
    ''' Creates the queue unless it exists already; does nothing without a queuing service.
    ''' </summary>
    Public Shared Sub CreateWorkflowQueue(ByVal provider As IServiceProvider, ByVal workflowInstanceId As Guid, ByVal qualifiedName As String)
        Dim service As WorkflowQueuingService = TryCast(provider.GetService(GetType(WorkflowQueuingService)), WorkflowQueuingService)
        If service IsNot Nothing Then
            Dim queueName As String = GetQueueName(workflowInstanceId, qualifiedName)
            If Not service.Exists(queueName) Then service.CreateWorkflowQueue(queueName, True)
        End If
    End Sub

    Public Shared Sub DeleteWorkflowQueue(ByVal provider As IServiceProvider, ByVal workflowInstanceId As Guid, ByVal qualifiedName As String)
        Dim service As WorkflowQueuingService = TryCast(provider.GetService(GetType(WorkflowQueuingService)), WorkflowQueuingService)
        If service IsNot Nothing Then
            Dim queueName As String = GetQueueName(workflowInstanceId, qualifiedName)
            If service.Exists(queueName) Then service.DeleteWorkflowQueue(queueName)
        End If
    End Sub

    Public Shared Sub RegisterForQueueEvents(ByVal executionContext As ActivityExecutionContext, ByVal eventListener As IActivityEventListener(Of QueueEventArgs), ByVal workflowInstanceId As Guid, ByVal qualifiedName As String)
        Dim queue As WorkflowQueue = GetQueue(executionContext, workflowInstanceId, qualifiedName)
        If queue IsNot Nothing Then queue.RegisterForQueueItemAvailable(eventListener)
    End Sub

    Public Shared Sub UnRegisterFromQueueEvents(ByVal executionContext As ActivityExecutionContext, ByVal eventListener As IActivityEventListener(Of QueueEventArgs), ByVal workflowInstanceId As Guid, ByVal qualifiedName As String)
        Dim queue As WorkflowQueue = GetQueue(executionContext, workflowInstanceId, qualifiedName)
        If queue IsNot Nothing Then queue.UnregisterForQueueItemAvailable(eventListener)
    End Sub

    ''' <summary>
    ''' Takes one item off the queue into message. Returns False, leaving message as it was, when
    ''' the queue is missing or empty.
    ''' </summary>
    Public Shared Function HandleQueuedMessage(ByVal executionContext As ActivityExecutionContext, ByVal workflowInstanceId As Guid, ByVal qualifiedName As String, ByRef message As Object) As Boolean
        Dim queue As WorkflowQueue = GetQueue(executionContext, workflowInstanceId, qualifiedName)
        If queue IsNot Nothing AndAlso queue.Count > 0 Then
            message = queue.Dequeue()
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Called on the host: hands the result of a postponed call to the activity's queue. Returns
    ''' False when the instance or its queue cannot take it now; logFailure writes the reason to the
    ''' event log (the caller sets it on its last attempts).
    ''' </summary>
    Public Shared Function WriteToQueue(ByVal workflowRuntime As System.Workflow.Runtime.WorkflowRuntime, ByVal workflowInstanceId As Guid, ByVal qualifiedName As String, ByVal result As String, ByVal logFailure As Boolean) As Boolean
        Try
            Dim instance As WorkflowInstance = workflowRuntime.GetWorkflow(workflowInstanceId)
            instance.EnqueueItem(GetQueueName(workflowInstanceId, qualifiedName), result, Nothing, Nothing)
            Return True
        Catch ex As Exception
            If logFailure Then
                EventViewerLog.WriteLog(ex, EventLogEntryType.Error)
            End If
            Return False
        End Try
    End Function

    Private Shared Function GetQueue(ByVal executionContext As ActivityExecutionContext, ByVal workflowInstanceId As Guid, ByVal qualifiedName As String) As WorkflowQueue
        Dim service As WorkflowQueuingService = executionContext.GetService(Of WorkflowQueuingService)()
        If service IsNot Nothing Then
            Dim queueName As String = GetQueueName(workflowInstanceId, qualifiedName)
            If service.Exists(queueName) Then Return service.GetWorkflowQueue(queueName)
        End If
        Return Nothing
    End Function
End Class
