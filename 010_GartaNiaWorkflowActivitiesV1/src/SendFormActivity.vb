' Atomic activity that sends form task data (subject, body, recipients, e-mail notifications) to
' the server through the shared web service and then waits for a reply delivered to the workflow.
' On execution it calls the server and listens, through OnEvent, on an event queue named
' SendMessage plus a three-digit event number. WriteToSendFormQueue is the shared helper that
' posts field arrays onto that same queue, and OnEvent copies their system fields into activity
' properties. After a reply it stores the activity log; when StoreActivityLogOnServer returns
' False, it waits on a second per-instance log queue before closing. A failed server call is
' handed to PostPonedExecutionManager, and State records this so that later steps take their
' postponed branches.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Linq
Imports System.CodeDom
Imports System.Workflow.Activities
Imports System.Workflow.ComponentModel
Imports System.Workflow.ComponentModel.Compiler
Imports System.Workflow.ComponentModel.Design
Imports System.Workflow.ComponentModel.Serialization
Imports System.Workflow.Runtime
Imports System.Workflow.Runtime.Hosting
Imports GartaNia.Workflow.ActivityDataV1
Imports GartaNia.Workflow.Common

<ToolboxBitmap(GetType(BaseSequenceActivity), "window_gear.png")> _
<ActivityValidator(GetType(GartaniaActivityValidator))> _
Public Class SendFormActivity
    Inherits AtomicActivity(Of SendFormActivityData)
    Implements IGartaNiaEventActivity
    Implements ICustomCodeContainer
    Implements IActivityEventListener(Of QueueEventArgs)

    ''' <summary>
    ''' Holds the members that AddCode put into the generated type declaration, so RemoveCode can
    ''' delete exactly those and then forget them.
    ''' </summary>
    Private _CodeTypeMemberCollection As CodeTypeMemberCollection = New CodeTypeMemberCollection

#Region "Public members"

    Public ReadOnly Property QueueName() As IComparable Implements IGartaNiaEventActivity.QueueName
        Get
            ' The name is derived from EventNumber: event 7 gives SendMessage007, and a new
            ' activity (-1) gives SendMessage-001. It must match the name WriteToSendFormQueue
            ' builds, or posted items never reach this activity.
            Return String.Format("SendMessage{0:D3}", EventNumber)
        End Get
    End Property

    ''' <summary>
    ''' Delegates both ways to the base property, so the interface member keeps the base rules: it
    ''' reads -1 while new, and values above 999 are rejected.
    ''' </summary>
    Public Overrides Property EventNumber() As Integer? Implements IGartaNiaEventActivity.EventNumber
        Get
            Return MyBase.EventNumber
        End Get
        Set(ByVal value As Integer?)
            MyBase.EventNumber = value
        End Set
    End Property

#End Region

#Region "Protected Methods"

    ''' <summary>
    ''' Creates both queues this activity listens on. The event queue is created as transactional,
    ''' and only when it does not already exist. The per-instance log queue is created through
    ''' ActivityQueue.
    ''' </summary>
    Protected Overrides Sub Initialize(ByVal provider As IServiceProvider)
        MyBase.Initialize(provider)

        Dim service As WorkflowQueuingService = provider.GetService(GetType(WorkflowQueuingService))
        If Not service Is Nothing Then
            If Not service.Exists(Me.QueueName) Then service.CreateWorkflowQueue(Me.QueueName, True)
        End If

        ActivityQueue.CreateWorkflowQueue(provider, Me.WorkflowInstanceId, Me.QualifiedName)
    End Sub

    Protected Overrides Function Execute(ByVal executionContext As ActivityExecutionContext) As ActivityExecutionStatus
        ' When an earlier server call was postponed, PostPonedExecutionManager is consulted with
        ' ExecuteOnServerResult before the queue is examined.
        If Me.State = ActivityExecutionState.ExecuteCodeActivityPostPoned Then
            PostPonedExecutionManager.GetPostPonedSendFormResult(Me.WorkflowInstanceId, Me.EventNumber, Me.ExecuteOnServerResult)
        End If

        ' If a reply is already queued, it is applied and the log is stored: the activity closes
        ' at once, or stays Executing and waits on the log queue. With no reply yet, Subscribe
        ' sends the form and waits on the event queue.
        If HandleQueuedMessage(executionContext) Then
            If StoreActivityLogOnServer() Then
                Return ActivityExecutionStatus.Closed
            Else
                RegisterForLogQueueEvents(executionContext, Me)
                Return ActivityExecutionStatus.Executing
            End If
        Else
            Subscribe(executionContext, Me)
            Return ActivityExecutionStatus.Executing
        End If
    End Function

    ''' <summary>
    ''' Sends first, then listens. ExecuteCode runs the server call or postpones it on failure, and
    ''' only afterwards is the handler registered on the event queue. Registration is skipped
    ''' silently if the service or the queue is missing.
    ''' </summary>
    Public Overloads Sub Subscribe(ByVal parentContext As ActivityExecutionContext, ByVal parentEventHandler As IActivityEventListener(Of QueueEventArgs)) Implements IGartaNiaEventActivity.Subscribe
        'Execute code
        ExecuteCode(Nothing, Nothing)
        RegisterForQueueEvents(parentContext, parentEventHandler)
    End Sub

    ''' <summary>
    ''' Withdraws the task by resending Data with Method set to disable. In normal flow this happens
    ''' at once. After a postponed call it happens only when PostPonedExecutionManager returns True,
    ''' and in any other state nothing is sent. The handler is unregistered in every case, and
    ''' Method stays disable on Data afterwards.
    ''' </summary>
    Public Overloads Sub Unsubscribe(ByVal parentContext As ActivityExecutionContext, ByVal parentEventHandler As IActivityEventListener(Of QueueEventArgs)) Implements IGartaNiaEventActivity.Unsubscribe
        If State = ActivityExecutionState.NormalFlow Then
            Data.Method = "disable"
            'Execute code
            ExecuteCode(Nothing, Nothing)
        ElseIf Me.State = ActivityExecutionState.ExecuteCodeActivityPostPoned Then
            If PostPonedExecutionManager.GetPostPonedSendFormResult(Me.WorkflowInstanceId, Me.EventNumber, Me.ExecuteOnServerResult) Then
                Data.Method = "disable"
                'Execute code
                ExecuteCode(Nothing, Nothing)
            End If
        End If

        UnRegisterFromQueueEvents(parentContext, parentEventHandler)
    End Sub

    ''' <summary>
    ''' Mirror of Initialize: it removes the event queue if it exists, and the per-instance log
    ''' queue.
    ''' </summary>
    Protected Overrides Sub Uninitialize(ByVal provider As IServiceProvider)
        MyBase.Uninitialize(provider)

        Dim service As WorkflowQueuingService = provider.GetService(GetType(WorkflowQueuingService))
        If Not service Is Nothing Then
            If service.Exists(Me.QueueName) Then service.DeleteWorkflowQueue(Me.QueueName)
        End If

        ActivityQueue.DeleteWorkflowQueue(provider, Me.WorkflowInstanceId, Me.QualifiedName)
    End Sub

    ''' <summary>
    ''' Overrides the obsolete base value, marking this activity as WakeMeUp instead of the base
    ''' GetGartaNiaData.
    ''' </summary>
    Protected Overrides ReadOnly Property HandleActivity() As SimpleActivity.HandleActivityType
        Get
            Return SimpleActivity.HandleActivityType.WakeMeUp
        End Get
    End Property

#End Region

#Region "Protected Methods Must Be Overriden"

    ''' <summary>
    ''' Runs from ExecuteCode just before serialization. It copies the workflow record, table and
    ''' starter into Data, then expands publisher data and local tags in the task fields and in each
    ''' e-mail notification, so every send reflects the current run.
    ''' </summary>
    Protected Overrides Sub BeforeExecute()
        'Fill whole activity data
        Data.WorkflowBaseId = RecordId
        Data.WorkflowBaseTableId = TableId
        Data.WorkflowStarterId = WorkFlowStarter

        ApplyLocalPublisherData(Data.TaskRecipients)
        Data.TaskSubject = ApplyLocalTags(Data.TaskSubject)
        Data.TaskBody = ApplyLocalTags(Data.TaskBody)
        ' Each notification object is updated in place; no new list is built.
        For Each _EmailNotification As UITypeEditors.Common.EmailNotification In Data.EmailNotificationList
            ApplyLocalPublisherData(_EmailNotification.EmailRecipients)
            _EmailNotification.Subject = ApplyLocalTags(_EmailNotification.Subject)
            _EmailNotification.Body = ApplyLocalTags(_EmailNotification.Body)
        Next
    End Sub

    Protected Overrides Sub AfterExecute()
        ' The reply is compared with False ignoring case, so "false" or "FALSE" throws, while any
        ' other text counts as success. The exception propagates out of ExecuteCode to its caller.
        If Me.ExecuteOnServerResult.ToLower() = System.Boolean.FalseString.ToLower() Then
            Throw New System.Exception("Failed to perform SendFormActivity: " & Me.Name)
        End If
    End Sub

    Public Overrides Function GetValidationErrors() As ValidationError()
        Dim ValidationErrorCollection As New List(Of ValidationError)
        ' All required task settings report under one Properties error. For example, FormId 5 with
        ' TaskType 0 and no recipients still yields exactly one entry. DueDateValue fails only at
        ' 0.
        If Data.FormId <= 0 OrElse Data.TaskType <= 0 OrElse Data.TaskList <= 0 OrElse Data.DueDateValue = 0 OrElse String.IsNullOrEmpty(Data.TaskSubject) OrElse Data.TaskRecipients Is Nothing OrElse Data.TaskRecipients.Count = 0 Then
            ValidationErrorCollection.Add(ValidationError.GetNotSetValidationError("Properties"))
        End If
        Return ValidationErrorCollection.ToArray()
    End Function

#End Region

#Region "Obsolete members"

    ''' <summary>
    ''' Serializes Data after BeforeExecute has filled it and sends it for this instance and event
    ''' number. On success, AfterExecute checks the reply. On failure, the same serialized string is
    ''' registered for postponed execution, flagged as an unsubscribe when Method is disable, and
    ''' State becomes ExecuteCodeActivityPostPoned.
    ''' </summary>
    Protected Sub ExecuteCode(ByVal sender As Object, ByVal e As EventArgs)
        BeforeExecute()

        Dim strActivityData As String = ActivityData.Serialize(Me.Data)
        Dim res = WebService.[Shared].ExecuteAtomicActivity(WorkflowInstanceId.ToString(), Me.EventNumber, strActivityData, Me.ExecuteOnServerResult)
        If res Then
            AfterExecute()
            Return
        End If

        PostPoneExecution(strActivityData, Data.Method = "disable")
    End Sub

#Region "Queue related methods"

    ''' <summary>
    ''' Hooks the listener to the event queue. Nothing happens when the queuing service or the queue
    ''' is absent.
    ''' </summary>
    Private Sub RegisterForQueueEvents(ByVal activityExecutionContext As ActivityExecutionContext, ByVal eventHandler As IActivityEventListener(Of QueueEventArgs))
        Dim workflowQueueingService As WorkflowQueuingService = activityExecutionContext.GetService(GetType(WorkflowQueuingService))
        If Not workflowQueueingService Is Nothing Then
            If workflowQueueingService.Exists(Me.QueueName) Then
                workflowQueueingService.GetWorkflowQueue(Me.QueueName).RegisterForQueueItemAvailable(eventHandler)
            End If
        End If
    End Sub

    Private Sub UnRegisterFromQueueEvents(ByVal activityExecutionContext As ActivityExecutionContext, ByVal eventHandler As IActivityEventListener(Of QueueEventArgs))
        Dim workflowQueueingService As WorkflowQueuingService = activityExecutionContext.GetService(GetType(WorkflowQueuingService))
        If Not workflowQueueingService Is Nothing Then
            If workflowQueueingService.Exists(Me.QueueName) Then
                workflowQueueingService.GetWorkflowQueue(Me.QueueName).UnregisterForQueueItemAvailable(eventHandler)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Consumes at most one item. The item must be a GartaNiaField array, or the cast throws.
    ''' Returns True whenever an item was consumed, even if no field matched.
    ''' </summary>
    Private Function HandleQueuedMessage(ByVal executionContext As ActivityExecutionContext) As Boolean
        Dim queueingService As WorkflowQueuingService = DirectCast(executionContext.GetService(GetType(WorkflowQueuingService)), WorkflowQueuingService)

        If Not queueingService Is Nothing AndAlso queueingService.Exists(Me.QueueName) Then
            'Dequeue the item from the workflow queue of pending requests
            Dim inputQueue As WorkflowQueue = queueingService.GetWorkflowQueue(Me.QueueName)

            'Do we have something in the queue
            If inputQueue.Count > 0 Then
                'Read what we have from the input queue
                Dim fieldArray() As GartaNiaField = CType(inputQueue.Dequeue(), GartaNiaField())
                ' Only fields whose names mark them as system activity properties are applied,
                ' with the prefix removed before the property is set; other fields are passed
                ' over.
                For Each _GartaNiaField As IGartaNiaField In fieldArray
                    If GartaNiaField.IsSystemActivityProperty(_GartaNiaField.FieldName) Then
                        SetActivitySystemProperty(GartaNiaField.CutPrefixFromActivityProperty(_GartaNiaField.FieldName), _GartaNiaField.FiledValue)
                    End If
                Next
                Return True
            End If
        End If

        Return False
    End Function

#End Region

#Region "LogQueue related methods"

    ''' <summary>
    ''' Same pattern as RegisterForQueueEvents, but on the log queue, whose name ActivityQueue
    ''' derives from the instance id and QualifiedName.
    ''' </summary>
    Private Sub RegisterForLogQueueEvents(ByVal activityExecutionContext As ActivityExecutionContext, ByVal eventHandler As IActivityEventListener(Of QueueEventArgs))
        Dim workflowQueueingService As WorkflowQueuingService = activityExecutionContext.GetService(GetType(WorkflowQueuingService))
        If Not workflowQueueingService Is Nothing Then
            If workflowQueueingService.Exists(ActivityQueue.GetQueueName(Me.WorkflowInstanceId, Me.QualifiedName)) Then
                workflowQueueingService.GetWorkflowQueue(ActivityQueue.GetQueueName(Me.WorkflowInstanceId, Me.QualifiedName)).RegisterForQueueItemAvailable(eventHandler)
            End If
        End If
    End Sub

    Private Sub UnRegisterFromLogQueueEvents(ByVal activityExecutionContext As ActivityExecutionContext, ByVal eventHandler As IActivityEventListener(Of QueueEventArgs))
        Dim workflowQueueingService As WorkflowQueuingService = activityExecutionContext.GetService(GetType(WorkflowQueuingService))
        If Not workflowQueueingService Is Nothing Then
            If workflowQueueingService.Exists(ActivityQueue.GetQueueName(Me.WorkflowInstanceId, Me.QualifiedName)) Then
                workflowQueueingService.GetWorkflowQueue(ActivityQueue.GetQueueName(Me.WorkflowInstanceId, Me.QualifiedName)).UnregisterForQueueItemAvailable(eventHandler)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True as soon as one item has been dequeued from the log queue. The item is read as a
    ''' string, and its content does not affect the result.
    ''' </summary>
    Private Function HandleLogQueuedMessage(ByVal executionContext As ActivityExecutionContext) As Boolean
        Dim queueingService As WorkflowQueuingService = DirectCast(executionContext.GetService(GetType(WorkflowQueuingService)), WorkflowQueuingService)

        If Not queueingService Is Nothing AndAlso queueingService.Exists(ActivityQueue.GetQueueName(Me.WorkflowInstanceId, Me.QualifiedName)) Then
            'Dequeue the item from the workflow queue of pending requests
            Dim inputQueue As WorkflowQueue = queueingService.GetWorkflowQueue(ActivityQueue.GetQueueName(Me.WorkflowInstanceId, Me.QualifiedName))

            'Do we have something in the queue
            If inputQueue.Count > 0 Then
                'Read what we have from the input queue
                Dim str As String = CStr(inputQueue.Dequeue())
                Return True
            End If
        End If

        Return False
    End Function

#End Region

    ''' <summary>
    ''' Adds approverId and approverName properties for this activity to the generated code, but
    ''' only once an event number of 0 or more is set. A new activity reads -1 and adds nothing. The
    ''' added members are remembered for RemoveCode.
    ''' </summary>
    Public Sub AddCode(ByVal codeTypeDeclaration As CustomCodeTypeDeclaration) Implements ICustomCodeContainer.AddCode
        If Me.EventNumber.HasValue AndAlso EventNumber > -1 Then
            _CodeTypeMemberCollection.AddRange(codeTypeDeclaration.AddActivityProperty(Me.Name, "approverId", GetType(Int32)))
            _CodeTypeMemberCollection.AddRange(codeTypeDeclaration.AddActivityProperty(Me.Name, "approverName", GetType(String)))
        End If
    End Sub

    Public Sub RemoveCode(ByVal codeTypeDeclaration As CustomCodeTypeDeclaration) Implements ICustomCodeContainer.RemoveCode
        codeTypeDeclaration.DeleteMemberList(_CodeTypeMemberCollection)
        _CodeTypeMemberCollection.Clear()
    End Sub

    ''' <summary>
    ''' Listener for both queues, branching on State. In normal or code-postponed flow, it applies a
    ''' reply from the event queue, unregisters, stores the log, and either closes or moves to the
    ''' log queue. In the log-postponed state, it closes once a log item arrives. Events are ignored
    ''' unless ExecutionStatus is Executing, and an event with nothing dequeued leaves the
    ''' registration in place.
    ''' </summary>
    Public Sub OnEvent(ByVal sender As Object, ByVal e As System.Workflow.ComponentModel.QueueEventArgs) Implements System.Workflow.ComponentModel.IActivityEventListener(Of System.Workflow.ComponentModel.QueueEventArgs).OnEvent
        Dim executionContext As ActivityExecutionContext = CType(sender, ActivityExecutionContext)

        If Me.State = ActivityExecutionState.NormalFlow Then
            If Me.ExecutionStatus = ActivityExecutionStatus.Executing AndAlso HandleQueuedMessage(executionContext) Then
                UnRegisterFromQueueEvents(executionContext, Me)
                If StoreActivityLogOnServer() Then
                    CType(sender, ActivityExecutionContext).CloseActivity()
                    Return
                Else
                    RegisterForLogQueueEvents(executionContext, Me)
                    Return
                End If
            End If
        ElseIf Me.State = ActivityExecutionState.ExecuteCodeActivityPostPoned Then
            ' In the postponed state, PostPonedExecutionManager is consulted again before each
            ' reply is handled.
            PostPonedExecutionManager.GetPostPonedSendFormResult(Me.WorkflowInstanceId, Me.EventNumber, Me.ExecuteOnServerResult)
            If Me.ExecutionStatus = ActivityExecutionStatus.Executing AndAlso HandleQueuedMessage(executionContext) Then
                UnRegisterFromQueueEvents(executionContext, Me)
                If StoreActivityLogOnServer() Then
                    CType(sender, ActivityExecutionContext).CloseActivity()
                    Return
                Else
                    RegisterForLogQueueEvents(executionContext, Me)
                    Return
                End If
            End If
        ElseIf Me.State = ActivityExecutionState.ExecuteLogCodeActivityPostPoned Then
            If Me.ExecutionStatus = ActivityExecutionStatus.Executing AndAlso HandleLogQueuedMessage(executionContext) Then
                UnRegisterFromLogQueueEvents(executionContext, Me)
                CType(sender, ActivityExecutionContext).CloseActivity()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Registers a PostPonedSendForm carrying the serialized data and the unsubscribe flag, then
    ''' switches State so that Execute, Unsubscribe and OnEvent take their postponed branches.
    ''' </summary>
    Public Sub PostPoneExecution(ByVal activityData As String, Optional ByVal unsubscribe As Boolean = False)
        'Register for post poned execution
        PostPonedExecutionManager.RegisterForPostPonedExecution(New PostPonedSendForm(Me.WorkflowInstanceId, Me.EventNumber.Value, Me.QualifiedName, activityData, unsubscribe))
        Me.State = ActivityExecutionState.ExecuteCodeActivityPostPoned
    End Sub

    ''' <summary>
    ''' Lets the host deliver fields to a running instance. The queue name is built exactly as
    ''' QueueName does, so eventId 12 targets SendMessage012.
    ''' </summary>
    Public Overloads Shared Sub WriteToSendFormQueue(ByVal workflowRuntime As System.Workflow.Runtime.WorkflowRuntime, ByVal workflowInstanceGuid As Guid, ByVal eventId As Integer, ByVal fields() As IGartaNiaField)
        Dim instance As WorkflowInstance = workflowRuntime.GetWorkflow(workflowInstanceGuid)
        instance.EnqueueItem(String.Format("SendMessage{0:D3}", eventId), fields, Nothing, Nothing)
    End Sub

#End Region
End Class
