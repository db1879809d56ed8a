Imports System.ComponentModel
Imports System.Workflow.ComponentModel
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Workflow.ActivitiesV1.WebService
Imports GartaNia.Workflow.Common

''' <summary>
''' Base for activities that run one step on the central server. If the server call fails, the
''' step is queued and the activity stays Executing until a queue message brings the result.
''' </summary>
Public MustInherit Class AtomicActivity(Of TData As {IActivityData, New})
    Inherits SimpleActivity
    Implements IActivityDataContainer(Of TData)
    Implements IActivityEventListener(Of QueueEventArgs)

    Private _Data As TData
    Private _DataSerialized As String
    Protected ExecuteOnServerResult As String = Nothing

    Public ReadOnly Property Data As TData Implements IActivityDataContainer(Of TData).Data
        Get
            ' Deserialized from DataSerialized when one was set, otherwise a new default
            ' instance. The object is cached until DataSerialized is assigned again.
            If _Data Is Nothing Then
                If _DataSerialized Is Nothing Then
                    _Data = Activator.CreateInstance(Of TData)()
                Else
                    _Data = ActivityData.Deserialize(Of TData)(_DataSerialized)
                End If
            End If
            Return _Data
        End Get
    End Property

    ReadOnly Property DataObject As IActivityData Implements IActivityDataContainer.DataObject
        Get
            ' Reads the field without the lazy creation in Data, so this is Nothing until Data
            ' has been read.
            Return _Data
        End Get
    End Property

    <Browsable(False)>
    Public Property DataSerialized As String
        Get
            ' Re-serializes on every read so that edits made through Data are included. If
            ' Data was never read, the stored string is returned as it was set.
            If Not _Data Is Nothing Then
                _DataSerialized = ActivityData.Serialize(_Data)
            End If
            Return _DataSerialized
        End Get
        Set(value As String)
            _DataSerialized = value
            ' Dropping the cached object makes the next read of Data deserialize the new
            ' string.
            _Data = Nothing
        End Set
    End Property

    Protected Overrides Sub Initialize(provider As IServiceProvider)
        MyBase.Initialize(provider)
        ' The queue is keyed by instance id and qualified name. It must exist before Execute
        ' or OnEvent registers for its events, and Uninitialize deletes it.
        ActivityQueue.CreateWorkflowQueue(provider, WorkflowInstanceId, QualifiedName)
    End Sub

    ''' <summary>
    ''' BeforeExecute runs first so that changes made by subclasses are part of the serialized
    ''' data sent to the server.
    ''' </summary>
    Protected Overrides Function Execute(executionContext As ActivityExecutionContext) As ActivityExecutionStatus
        ' Execute operations before the data is serialized
        BeforeExecute()

        Data.WorkflowBaseId = RecordId
        Data.WorkflowBaseTableId = CType(TableId, TableId)
        Data.WorkflowStarterId = WorkFlowStarter
        Dim serializedData = ActivityData.Serialize(Me.Data)
        ' True means the server ran the step and its result is in ExecuteOnServerResult. False
        ' means the serialized data is retried later and the result arrives through the queue.
        If WebService.Shared.ExecuteAtomicActivity(WorkflowInstanceId.ToString(), EventNumber, serializedData, ExecuteOnServerResult) Then
            ' Execute operations after the execute on the server
            AfterExecute()
            If StoreActivityLogOnServer() Then
                ' Simply continue the workflow if there are no log entries
                Return ActivityExecutionStatus.Closed
            Else
                ' Register with the queue service to receive notifications once the log entry is processed
                ActivityQueue.RegisterForQueueEvents(executionContext, Me, WorkflowInstanceId, QualifiedName)
                ' State tells OnEvent which stage to resume when the queue message arrives.
                State = ActivityExecutionState.ExecuteLogCodeActivityPostPoned
                Return ActivityExecutionStatus.Executing
            End If
        Else
            ' Register with the queue service to receive notifications with the execute result
            ActivityQueue.RegisterForQueueEvents(executionContext, Me, WorkflowInstanceId, QualifiedName)
            ' Register to call the web service postponed
            PostPonedExecutionManager.RegisterForPostPonedExecution(New PostPonedAtomic(WorkflowInstanceId, QualifiedName, serializedData))
            State = ActivityExecutionState.ExecuteCodeActivityPostPoned
            Return ActivityExecutionStatus.Executing
        End If
    End Function

    Protected Overrides Sub Uninitialize(provider As IServiceProvider)
        MyBase.Uninitialize(provider)
        ActivityQueue.DeleteWorkflowQueue(provider, WorkflowInstanceId, QualifiedName)
    End Sub

    Protected Overridable Sub BeforeExecute()
    End Sub

    Protected Overridable Sub AfterExecute()
    End Sub

    ''' <summary>
    ''' Returns True when nothing is pending, either because there are no log entries or because
    ''' they were stored right away. Returns False after queuing the entries for a retry.
    ''' </summary>
    Protected Function StoreActivityLogOnServer() As Boolean
        If Data.ActivityLogEntries.Length > 0 Then
            ' Create instance of the data to execute
            Data.WorkflowBaseId = RecordId
            Data.WorkflowBaseTableId = CType(TableId, TableId)
            Data.WorkflowStarterId = WorkFlowStarter

            ' Replace local tags
            With Data
                Dim definition As WorkflowActivityLogEntryDefinition
                For Each definition In .ActivityLogEntries
                    definition.Text = ApplyLocalTags(definition.Text)
                Next
            End With

            ' Serialize the instance
            Dim serializedData = ActivityData.Serialize(Me.Data)

            ' Call the web service method and register for postponed execution, when the call failed
            If Not WebService.Shared.StoreActivityLog(WorkflowInstanceId.ToString(), EventNumber, serializedData, Nothing) Then
                PostPonedExecutionManager.RegisterForPostPonedExecution(New PostPonedLog(WorkflowInstanceId, EventNumber.Value, serializedData, QualifiedName))
                State = ActivityExecutionState.ExecuteLogCodeActivityPostPoned
                Return False
            End If
        End If
        Return True
    End Function

    Public Sub OnEvent(sender As Object, e As QueueEventArgs) Implements IActivityEventListener(Of QueueEventArgs).OnEvent
        ' Messages that arrive when the activity is not executing are ignored.
        If ExecutionStatus = ActivityExecutionStatus.Executing Then
            Dim executecontext = CType(sender, ActivityExecutionContext)
            If State = ActivityExecutionState.ExecuteLogCodeActivityPostPoned Then
                ' Handle the message from the message queue
                Dim message As Object = Nothing
                ' If no message could be taken, the registration stays so that a later event
                ' can close the activity.
                If ActivityQueue.HandleQueuedMessage(executecontext, WorkflowInstanceId, QualifiedName, message) Then
                    ActivityQueue.UnRegisterFromQueueEvents(executecontext, Me, WorkflowInstanceId, QualifiedName)
                    executecontext.CloseActivity()
                End If
            ElseIf State = ActivityExecutionState.ExecuteCodeActivityPostPoned Then
                ' Handle the message from the message queue
                Dim message As Object = Nothing
                If ActivityQueue.HandleQueuedMessage(executecontext, WorkflowInstanceId, QualifiedName, message) Then
                    ' The queued message carries the server result, so it takes the place of
                    ' the value the direct call would have filled.
                    ExecuteOnServerResult = CStr(message)
                    ActivityQueue.UnRegisterFromQueueEvents(executecontext, Me, WorkflowInstanceId, QualifiedName)

                    ' Execute operations after the execute on the server
                    AfterExecute()

                    ' Follows the same order as Execute's success path. If the log entries are
                    ' postponed, the activity waits again instead of closing.
                    If StoreActivityLogOnServer() Then
                        ' Simply continue the workflow if there are no log entries
                        executecontext.CloseActivity()
                    Else
                        ' Register with the queue service to receive notifications once the log entry is processed
                        ActivityQueue.RegisterForQueueEvents(executecontext, Me, WorkflowInstanceId, QualifiedName)
                        State = ActivityExecutionState.ExecuteLogCodeActivityPostPoned
                    End If
                End If
            End If
        End If
    End Sub

End Class
