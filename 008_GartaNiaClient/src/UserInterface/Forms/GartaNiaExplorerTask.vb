' Manages the task side of the explorer form: it creates the task list, notification and alert
' explorers on first use, switches them between shown and hidden, and keeps the task ribbon
' buttons in step with the current selection. Each ribbon check starts from
' GartaNiaExplorerTask_DisableRibbonButtons, which turns the buttons off, and then turns them back
' on from the selected item, the selected tree node, whether the grid has focus, and how many rows
' are selected. The Task and Notification variants follow the same logic. They differ only in
' where they read the selection count and focus: TaskList for the task variants, and
' NotificationExplorer.NotificationFolderExplorer for the notification variants. Every explorer is
' built on TaskListTree, so CheckCreateTaskListTree runs before any explorer constructor.
Imports GartaNia.Fundamentals
Imports GartaNia.Functions
Imports DevComponents.DotNetBar
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar.SuperGrid
Imports GartaNia.Client.Common.UserInterface.Task
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Task
Imports GartaNia.Client.UserInterface.General
Imports GartaNia.Client.UserInterface.Alert
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Permission
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Notification

Namespace UserInterface.Forms

Partial Public Class GartaNiaExplorer
    Inherits FormBase
    Implements IMessageFilter
    Implements IHiddableForm
    Implements IHotKeysDefinable

    ''' <summary>
    ''' Decides whether the task filter strip is shown for the tree node currently selected. The
    ''' branches are tested in order, so a TaskNotification node or the user node whose Id is 41
    ''' shows the filter even if an agenda or alert flag is also set. If no node is selected, the
    ''' filter is hidden. Nothing happens until TaskList exists.
    ''' </summary>
    Private Sub CheckTaskFilterState()
        If (TaskList IsNot Nothing) Then

            If Me.SelectedTaskTreeNode IsNot Nothing Then
                If SelectedTaskTreeNode.NodeType = NodeType.TaskNotification Then
                    TaskList.TaskFilter.Visible = True
                ElseIf SelectedTaskTreeNode.NodeType = NodeType.UserNode AndAlso SelectedTaskTreeNode.Id = 41 Then
                    TaskList.TaskFilter.Visible = True
                ElseIf IsAgendaTreeNodeSelected Then
                    TaskList.TaskFilter.Visible = False
                ElseIf IsAlertTreeNodeSelected Then
                    TaskList.TaskFilter.Visible = False
                Else
                    TaskList.TaskFilter.Visible = True
                End If
            Else
                TaskList.TaskFilter.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Callers may pass the manager before the task list exists. In that case the task list is
    ''' created with the manager instead of receiving it afterwards.
    ''' </summary>
    Public Sub SetRefreshExplorerManager(ByVal refreshTaskExplorerManager As ExecutingManager)
        If TaskList IsNot Nothing Then
            TaskList.SetRefreshExplorerManager(refreshTaskExplorerManager)
        Else
            CreateTaskExplorerIfNotExists(refreshTaskExplorerManager)
        End If
    End Sub

    ''' <summary>
    ''' Visible and Enabled are switched together so a hidden list cannot take input. If the list
    ''' has not been created yet, this does nothing.
    ''' </summary>
    Private Sub HideTaskExplorer()
        If TaskList IsNot Nothing Then
            TaskList.Visible = False
            TaskList.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Counterpart of HideTaskExplorer. It does nothing if TaskList has not been created.
    ''' </summary>
    Private Sub ShowTaskExplorer()
        If TaskList IsNot Nothing Then
            TaskList.Visible = True
            TaskList.Enabled = True
        End If
    End Sub


    ''' <summary>
    ''' Builds the notification explorer only once. Later calls find it already assigned and return
    ''' without doing anything.
    ''' </summary>
    Private Sub CreateNotificationExplorerIfNotExists()
        If NotificationExplorer Is Nothing Then
            ' The tree must exist before the constructor runs, because the constructor receives
            ' Me.TaskListTree.
            CheckCreateTaskListTree()
            NotificationExplorer = New GartaNia.Client.UserInterface.Task.NotificationExplorer(Me.TaskListTree)
            ' Loads the saved filter and task list ids into the folder explorer before it is added
            ' to the document area.
            NotificationExplorer.NotificationFolderExplorer.FillFilter(TaskPreferences.Filter, TaskPreferences.TaskListIdList)
            HideExplorerInDocumentArea(NotificationExplorer)
            NotificationExplorer.Dock = DockStyle.Fill
            AddExplorerToDocumentArea(NotificationExplorer)
        End If
    End Sub


    Private Sub HideNotificationExplorer()
        If NotificationExplorer IsNot Nothing Then
            NotificationExplorer.Visible = False
            NotificationExplorer.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' After the explorer is made visible and enabled, it is passed to HideExplorerInDocumentArea.
    ''' That is the same call made before it is first added.
    ''' </summary>
    Private Sub ShowNotificationExplorer()
        If NotificationExplorer IsNot Nothing Then
            NotificationExplorer.Visible = True
            NotificationExplorer.Enabled = True
            HideExplorerInDocumentArea(NotificationExplorer)
        End If
    End Sub

    ''' <summary>
    ''' If the alert explorer does not exist yet, it is created instead of refreshed. No RefreshList
    ''' call follows creation here.
    ''' </summary>
    Public Sub RefreshAlertExplorer()
        If AlertExplorer IsNot Nothing Then
            AlertExplorer.RefreshList()
        Else
            CreateAlertExplorerIfNotExists()
        End If
    End Sub


    ''' <summary>
    ''' Creates the alert explorer only once, on the shared TaskListTree, using the same hide, dock
    ''' and add sequence as the notification explorer.
    ''' </summary>
    Private Sub CreateAlertExplorerIfNotExists()
        If AlertExplorer Is Nothing Then
            CheckCreateTaskListTree()
            AlertExplorer = New AlertExplorer(Me.TaskListTree)
            HideExplorerInDocumentArea(AlertExplorer)
            AlertExplorer.Dock = DockStyle.Fill
            AddExplorerToDocumentArea(AlertExplorer)
        End If
    End Sub

    Private Sub HideAlertExplorer()
        If AlertExplorer IsNot Nothing Then
            AlertExplorer.Visible = False
            AlertExplorer.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Uses the same show sequence as ShowNotificationExplorer.
    ''' </summary>
    Private Sub ShowAlertExplorer()
        If AlertExplorer IsNot Nothing Then
            AlertExplorer.Visible = True
            AlertExplorer.Enabled = True
            HideExplorerInDocumentArea(AlertExplorer)
        End If
    End Sub

    ''' <summary>
    ''' Works out the ribbon state for a task list selection. item is the notification under the
    ''' cursor, or Nothing, and node is the tree node that triggered the call.
    ''' </summary>
    Private Sub GartaNiaExplorerTask_CheckRibbon(ByVal item As GartaNia.Fundamentals.Model.Notification.Notification, ByVal node As Node)
        ' All buttons are reset first, so every later step only needs to turn buttons on. That
        ' reset also leaves RefreshTasksButtonItem enabled.
        GartaNiaExplorerTask_DisableRibbonButtons()
        ' When an agenda or alert node is selected, or no task list exists, the reset state is
        ' kept.
        If TaskList Is Nothing OrElse IsAgendaTreeNodeSelected OrElse IsAlertTreeNodeSelected Then
            Exit Sub
        End If

        CreateTaskListButtonItem.Enabled = True
        Dim hasFocus As Boolean

        ' Grid focus decides whether the per-item actions below are available.
        hasFocus = TaskList.TaskDataGridView.Focused

        ' With no item, delete and move depend only on the current selection, and the per-item
        ' actions stay off.
        If item Is Nothing Then
            TaskEditButtonItem.Enabled = False
            TaskDeleteButtonItem.Enabled = TaskList.CanDeleteSelection
            TaskSendToButtonItem.Enabled = False
            TaskSendEmailButtonItem.Enabled = False
            TaskMoveButtonItem.Enabled = TaskList.SelectedTasksCount > 0

        Else
            TaskSendToButtonItem.Enabled = hasFocus And TaskList.SelectedTasksCount >= 1
            ' The last argument is True only when exactly one task is selected, which limits the
            ' child items of the send-to button to a single selection.
            SetEnabledControlsWithChildren(TaskSendToButtonItem, TaskSendToButtonItem.Enabled, True, True, TaskList.SelectedTasksCount = 1)
            SetPropertiesButtonEnabled(TaskEditButtonItem, hasFocus)
            TaskMoveButtonItem.Enabled = hasFocus
            TaskDeleteButtonItem.Enabled = TaskList.CanDeleteSelection And hasFocus
            GartaNiaExplorerTask_CheckRibbonForReferencedDocument(item)
            GartaNiaExplorerTask_CheckRibbonForReferencedFile(item)
            GartaNiaExplorerTask_CheckTaskSendEmailButtonItem(item)
        End If
        ' The add button follows the type of the selected tree node. For a UserNode, it is enabled
        ' only when the node is a NotificationFolder virtual node; otherwise it stays False from
        ' the reset.
        If Not TaskListTree.SelectedNodeBase Is Nothing Then
            Select Case TaskListTree.SelectedNodeBase.NodeType
                Case Fundamentals.Enums.NodeType.TaskNotification
                    TaskAddGeneralButtonItem.Enabled = True
                Case Fundamentals.Enums.NodeType.AgendaNotification
                    TaskAddGeneralButtonItem.Enabled = True
                Case NodeType.UserNode
                    If CType(TaskListTree.SelectedNodeBase, Fundamentals.Model.Nodes.VirtualNode).VirtualNodeType = VirtualNodeType.NotificationFolder Then
                        TaskAddGeneralButtonItem.Enabled = True
                    End If
                Case Else
                    TaskAddGeneralButtonItem.Enabled = False
            End Select
            RefreshTasksButtonItem.Enabled = True
        Else
            TaskAddGeneralButtonItem.Enabled = False
        End If

        ' Edit needs exactly one selected task. For example, with 2 selected it is disabled, and
        ' with 1 selected it follows grid focus.
        If (TaskList.SelectedTasksCount > 1) OrElse TaskList.SelectedTasksCount = 0 Then
            TaskEditButtonItem.Enabled = False
        Else
            SetPropertiesButtonEnabled(TaskEditButtonItem, hasFocus)
        End If
        ' When a tagged tree node is passed in, the tree's selected node overrides the grid-based
        ' decisions. Move is always disabled in this case.
        If node IsNot Nothing AndAlso node.Tag IsNot Nothing Then
            Dim nb As NodeBase = CType(TaskListTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase)
            TaskMoveButtonItem.Enabled = False
            Select Case nb.NodeType
                Case NodeType.TaskList
                    TaskAddGeneralButtonItem.Enabled = True
                    ' A task list can be deleted only when the dependency cache reports that its
                    ' id is not in use.
                    TaskDeleteButtonItem.Enabled = Not DependencyCache.InUse(My.MyApplication.Provider, NodeType.TaskList, Common.MyApplication.DependenceList, nb.Id, "")
                    SetPropertiesButtonEnabled(TaskEditButtonItem, True)
                Case NodeType.AgendaNotification
                    TaskAddGeneralButtonItem.Enabled = True
                    Exit Sub
                ' For any other node type, delete and edit are turned off, whatever the grid
                ' selection set them to.
                Case Else
                    TaskDeleteButtonItem.Enabled = False
                    TaskEditButtonItem.Enabled = False
            End Select

        End If

    End Sub

    ''' <summary>
    ''' This mirrors GartaNiaExplorerTask_CheckRibbon, but reads the notification folder grid and
    ''' refreshes the ribbon at the end.
    ''' </summary>
    Private Sub GartaNiaExplorerTask_CheckRibbonForNotification(ByVal item As GartaNia.Fundamentals.Model.Notification.Notification, ByVal node As Node)

        GartaNiaExplorerTask_DisableRibbonButtons()
        If NotificationExplorer Is Nothing OrElse IsAgendaTreeNodeSelected OrElse IsAlertTreeNodeSelected Then
            Exit Sub
        End If

        CreateTaskListButtonItem.Enabled = True
        Dim hasFocus As Boolean

        hasFocus = NotificationExplorer.NotificationFolderExplorer.MainGrid.Focused

        If item Is Nothing Then
            TaskEditButtonItem.Enabled = False
            ' The delete button's text and image are reset here. The document flow check changes
            ' them to an abort action, and this puts them back.
            TaskDeleteButtonItem.Text = Label.GetLabel("@General_Delete")
            TaskDeleteButtonItem.Image = My.Resources.Resources.Delete_16x16
            TaskDeleteButtonItem.Enabled = NotificationExplorer.NotificationFolderExplorer.CanDeleteSelection
            TaskSendToButtonItem.Enabled = False
            TaskSendEmailButtonItem.Enabled = False
            TaskMoveButtonItem.Enabled = NotificationExplorer.NotificationFolderExplorer.SelectedTasksCount > 0

        Else
            ' AndAlso means the selection count is read only when the grid has focus.
            TaskSendToButtonItem.Enabled = hasFocus AndAlso (NotificationExplorer.NotificationFolderExplorer.SelectedTasksCount >= 1)
            SetEnabledControlsWithChildren(TaskSendToButtonItem, TaskSendToButtonItem.Enabled, True, True, NotificationExplorer.NotificationFolderExplorer.SelectedTasksCount = 1)

            ' Move needs the selection to be movable and the grid to have focus. If
            ' CanMoveSelection is False, the result is False whatever the focus.
            TaskMoveButtonItem.Enabled = If(Not NotificationExplorer.NotificationFolderExplorer.CanMoveSelection, False, hasFocus)
            TaskDeleteButtonItem.Text = Label.GetLabel("@General_Delete")
            TaskDeleteButtonItem.Image = My.Resources.Resources.Delete_16x16
            TaskDeleteButtonItem.Enabled = NotificationExplorer.NotificationFolderExplorer.CanDeleteSelection And hasFocus
            GartaNiaExplorerNotification_CheckRibbonForReferencedDocument(item)
            GartaNiaExplorerNotification_CheckRibbonForReferencedFile(item)
            GartaNiaExplorerNotification_CheckTaskSendEmailButtonItem(item)

        End If
        If Not TaskListTree.SelectedNodeBase Is Nothing Then

            Select Case TaskListTree.SelectedNodeBase.NodeType
                Case Fundamentals.Enums.NodeType.TaskNotification
                    TaskAddGeneralButtonItem.Enabled = True
                Case Fundamentals.Enums.NodeType.AgendaNotification
                    TaskAddGeneralButtonItem.Enabled = True
                Case NodeType.UserNode
                    If CType(TaskListTree.SelectedNodeBase, Fundamentals.Model.Nodes.VirtualNode).VirtualNodeType = VirtualNodeType.NotificationFolder Then
                        TaskAddGeneralButtonItem.Enabled = True
                    End If
                Case Else
                    TaskAddGeneralButtonItem.Enabled = False

            End Select
            RefreshTasksButtonItem.Enabled = True
        Else
            TaskAddGeneralButtonItem.Enabled = False
        End If

        If (NotificationExplorer.NotificationFolderExplorer.SelectedTasksCount > 1) OrElse NotificationExplorer.NotificationFolderExplorer.SelectedTasksCount = 0 Then
            TaskEditButtonItem.Enabled = False
        Else
            ' Edit also needs a non-null item that is not a recurring notification. For example, a
            ' single selected recurring item leaves edit disabled even when the grid has focus.
            SetPropertiesButtonEnabled(TaskEditButtonItem, hasFocus AndAlso item IsNot Nothing AndAlso Not item.Type = Notification.NotificationType.Recurring)

        End If
        ' There is no AgendaNotification case here, unlike the task variant. A tagged agenda node
        ' therefore falls into Case Else and disables delete and edit.
        If node IsNot Nothing AndAlso node.Tag IsNot Nothing Then
            Dim nb As NodeBase = CType(TaskListTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase)
            TaskMoveButtonItem.Enabled = False
            Select Case nb.NodeType
                Case NodeType.TaskList
                    TaskAddGeneralButtonItem.Enabled = True
                    TaskDeleteButtonItem.Enabled = Not DependencyCache.InUse(My.MyApplication.Provider, NodeType.TaskList, Common.MyApplication.DependenceList, nb.Id, "")
                    SetPropertiesButtonEnabled(TaskEditButtonItem, True)

                Case Else
                    TaskDeleteButtonItem.Enabled = False
                    TaskEditButtonItem.Enabled = False
            End Select

        End If
        ' Redraws the ribbon so that the changed Enabled, Text and Image values appear at once.
        MainRibbon.Refresh()
    End Sub

    ''' <summary>
    ''' Ribbon state for a document flow row. The delete button becomes an abort action, and
    ''' editing, moving and sending stay disabled.
    ''' </summary>
    Private Sub GartaNiaExplorerTask_CheckRibbonForDocumentFlow(ByVal item As GartaNia.Fundamentals.Model.DocumentFlow, ByVal node As Node)
        GartaNiaExplorerTask_DisableRibbonButtons()
        If NotificationExplorer Is Nothing OrElse IsAgendaTreeNodeSelected OrElse IsAlertTreeNodeSelected Then
            Exit Sub
        End If

        CreateTaskListButtonItem.Enabled = True
        Dim hasFocus As Boolean

        hasFocus = NotificationExplorer.DocumentFlowFolderExplorer.MainGrid.Focused

        If item Is Nothing Then
            TaskEditButtonItem.Enabled = False
            ' The delete button is relabelled as abort with a stop icon even when no item is
            ' selected, but it stays disabled.
            TaskDeleteButtonItem.Text = Label.GetLabel("@general_abort")
            TaskDeleteButtonItem.Image = My.Resources.Resources.DocumentFlowStop_16x16
            TaskDeleteButtonItem.Enabled = False
            TaskSendToButtonItem.Enabled = False
            TaskSendEmailButtonItem.Enabled = False
            TaskMoveButtonItem.Enabled = False
        Else
            TaskSendToButtonItem.Enabled = False
            ' Send-to was just set to False, so this call passes False for its children. The
            ' single-selection flag is still read from the notification folder grid.
            SetEnabledControlsWithChildren(TaskSendToButtonItem, TaskSendToButtonItem.Enabled, True, True, NotificationExplorer.NotificationFolderExplorer.SelectedTasksCount = 1)
            SetPropertiesButtonEnabled(TaskEditButtonItem, False)

            TaskMoveButtonItem.Enabled = False
            TaskDeleteButtonItem.Text = Label.GetLabel("@general_abort")
            TaskDeleteButtonItem.Image = My.Resources.Resources.DocumentFlowStop_16x16
            ' Abort is enabled only for a flow whose status is InProgress. The flow must also have
            ' been started by the current user, or the user must hold the
            ' DefaultDocumentFlowEmployee permission.
            TaskDeleteButtonItem.Enabled = DocumentFlow.Status = DocumentFlowStatus.InProgress AndAlso (DocumentFlow.StartedByUserId = Common.MyApplication.Provider.UserId OrElse CommonFunctions.GeneralPermission.HasPermission(Fundamentals.Enums.Function.DefaultDocumentFlowEmployee))
            ' Passing Nothing makes each helper return at once. The related document, file and
            ' email buttons therefore stay disabled from the reset.
            GartaNiaExplorerNotification_CheckRibbonForReferencedDocument(Nothing)
            GartaNiaExplorerNotification_CheckRibbonForReferencedFile(Nothing)
            GartaNiaExplorerNotification_CheckTaskSendEmailButtonItem(Nothing)
        End If

        ' Edit is forced off for document flows, whichever branch ran above.
        SetPropertiesButtonEnabled(TaskEditButtonItem, False)
        MainRibbon.Refresh()
    End Sub

    ''' <summary>
    ''' Shared reset used at the start of every ribbon check. The related-items bar and the send-to
    ''' children are disabled with their children. Refresh is turned back on at the end so the user
    ''' can always reload.
    ''' </summary>
    Private Sub GartaNiaExplorerTask_DisableRibbonButtons()
        SetEnabledControlsWithChildren(TaskRelatedItemsRibbonBar, False, True, True, True)
        TaskAddGeneralButtonItem.Enabled = False
        CreateTaskListButtonItem.Enabled = False
        TaskEditButtonItem.Enabled = False
        TaskDeleteButtonItem.Enabled = False
        TaskSendToButtonItem.Enabled = False
        SetEnabledControlsWithChildren(TaskSendToButtonItem, False, True, True, True)
        TaskSendEmailButtonItem.Enabled = False
        TaskMoveButtonItem.Enabled = False
        SetPropertiesButtonEnabled(TaskEditButtonItem, False)

        TaskLocateDocumentButtonItem.Enabled = False
        TaskShowRelatedDocumentPropertiesButtonItem.Enabled = False
        TaskShowRelatedDocumentButtonItem.Enabled = False
        TaskLocateFileButtonItem.Enabled = False
        TaskShowRelatedFilePropertiesButtonItem.Enabled = False
        SetEnabledControlsWithChildren(TaskRelatedItemsRibbonBar, False, True, True, True)
        RefreshTasksButtonItem.Enabled = True

    End Sub

    ''' <summary>
    ''' Acts only on notifications that reference a document. The related-file container is disabled
    ''' first, because a notification refers to a document or a file, not both.
    ''' </summary>
    Private Sub GartaNiaExplorerTask_CheckRibbonForReferencedDocument(ByVal item As GartaNia.Fundamentals.Model.Notification.Notification)
        If item Is Nothing OrElse Not item.ReferenceTableId = TableId.Document Then Exit Sub
        SetEnabledControlsWithChildren(TaskRelatedFilesItemContainer, False, True, True, True)
        Dim canAccess, canDisplayProperties, canDisplay As Boolean
        canAccess = False
        canDisplayProperties = False
        canDisplay = False
        ' Permissions are looked up only for a single selection. With several rows selected, the
        ' three flags stay False.
        If TaskList.SelectedTasksCount = 1 Then
            TaskGetPermissionsForRelatedDocument(item, item.ReferenceId, item.ReferenceDocumentIsLinked, canAccess, canDisplayProperties, canDisplay)
        End If
        ' Each permission also requires the referenced document's discarding state to be
        ' Available. For example, if the user has all three rights but the state is not Available,
        ' all three buttons are disabled.
        canAccess = canAccess AndAlso item.ReferenceAutomaticDiscardingState = DiscardingState.Available
        canDisplayProperties = canDisplayProperties AndAlso item.ReferenceAutomaticDiscardingState = DiscardingState.Available
        canDisplay = canDisplay AndAlso item.ReferenceAutomaticDiscardingState = DiscardingState.Available
        TaskLocateDocumentButtonItem.Enabled = canAccess
        TaskShowRelatedDocumentPropertiesButtonItem.Enabled = canDisplayProperties
        ' Showing the document is also blocked for external mirroring documents, even when display
        ' is allowed.
        TaskShowRelatedDocumentButtonItem.Enabled = canDisplay AndAlso Not item.ReferenceDocumentType = Fundamentals.Enums.DocumentType.ExternalDocumentMirroring
    End Sub

    ''' <summary>
    ''' Same as GartaNiaExplorerTask_CheckRibbonForReferencedDocument, except that the
    ''' single-selection test reads the notification folder grid.
    ''' </summary>
    Private Sub GartaNiaExplorerNotification_CheckRibbonForReferencedDocument(ByVal item As GartaNia.Fundamentals.Model.Notification.Notification)
        If item Is Nothing OrElse Not item.ReferenceTableId = TableId.Document Then Exit Sub
        SetEnabledControlsWithChildren(TaskRelatedFilesItemContainer, False, True, True, True)
        Dim canAccess, canDisplayProperties, canDisplay As Boolean
        canAccess = False
        canDisplayProperties = False
        canDisplay = False
        If NotificationExplorer.NotificationFolderExplorer.SelectedTasksCount = 1 Then
            TaskGetPermissionsForRelatedDocument(item, item.ReferenceId, item.ReferenceDocumentIsLinked, canAccess, canDisplayProperties, canDisplay)
        End If
        canAccess = canAccess AndAlso item.ReferenceAutomaticDiscardingState = DiscardingState.Available
        canDisplayProperties = canDisplayProperties AndAlso item.ReferenceAutomaticDiscardingState = DiscardingState.Available
        canDisplay = canDisplay AndAlso item.ReferenceAutomaticDiscardingState = DiscardingState.Available
        TaskLocateDocumentButtonItem.Enabled = canAccess
        TaskShowRelatedDocumentPropertiesButtonItem.Enabled = canDisplayProperties
        TaskShowRelatedDocumentButtonItem.Enabled = canDisplay AndAlso Not item.ReferenceDocumentType = Fundamentals.Enums.DocumentType.ExternalDocumentMirroring
    End Sub

    ''' <summary>
    ''' The file version of the referenced-document check. It clears the related-documents
    ''' container, asks for file permissions only with one row selected, and requires the reference
    ''' to be Available.
    ''' </summary>
    Private Sub GartaNiaExplorerTask_CheckRibbonForReferencedFile(ByVal item As GartaNia.Fundamentals.Model.Notification.Notification)
        If item Is Nothing OrElse Not item.ReferenceTableId = TableId.File Then Exit Sub
        SetEnabledControlsWithChildren(TaskRelatedDocumentsItemContainer, False, True, True, True)
        Dim canAccess, canDisplayProperties As Boolean
        canAccess = False
        canDisplayProperties = False
        If Me.TaskList.SelectedTasksCount = 1 Then
            TaskGetPermissionsForRelatedFile(item.ReferenceId, canAccess, canDisplayProperties)
        End If
        canDisplayProperties = canDisplayProperties AndAlso item.ReferenceAutomaticDiscardingState = DiscardingState.Available
        canAccess = canAccess AndAlso item.ReferenceAutomaticDiscardingState = DiscardingState.Available
        TaskLocateFileButtonItem.Enabled = canAccess
        TaskShowRelatedFilePropertiesButtonItem.Enabled = canDisplayProperties
    End Sub

    ''' <summary>
    ''' Same as GartaNiaExplorerTask_CheckRibbonForReferencedFile, except that the selection count
    ''' comes from the notification folder grid.
    ''' </summary>
    Private Sub GartaNiaExplorerNotification_CheckRibbonForReferencedFile(ByVal item As GartaNia.Fundamentals.Model.Notification.Notification)
        If item Is Nothing OrElse Not item.ReferenceTableId = TableId.File Then Exit Sub
        SetEnabledControlsWithChildren(TaskRelatedDocumentsItemContainer, False, True, True, True)
        Dim canAccess, canDisplayProperties As Boolean
        canAccess = False
        canDisplayProperties = False
        If NotificationExplorer.NotificationFolderExplorer.SelectedTasksCount = 1 Then
            TaskGetPermissionsForRelatedFile(item.ReferenceId, canAccess, canDisplayProperties)
        End If
        canDisplayProperties = canDisplayProperties AndAlso item.ReferenceAutomaticDiscardingState = DiscardingState.Available
        canAccess = canAccess AndAlso item.ReferenceAutomaticDiscardingState = DiscardingState.Available
        TaskLocateFileButtonItem.Enabled = canAccess
        TaskShowRelatedFilePropertiesButtonItem.Enabled = canDisplayProperties
    End Sub
    ''' <summary>
    ''' Enables send-email for task notifications only. Other notification types return early, so
    ''' the button stays disabled from the reset.
    ''' </summary>
    Private Sub GartaNiaExplorerTask_CheckTaskSendEmailButtonItem(ByVal item As GartaNia.Fundamentals.Model.Notification.Notification)
        If item Is Nothing Then Exit Sub

        Dim selectedTask As TaskNotification = TryCast(item, TaskNotification)

        If selectedTask Is Nothing Then Exit Sub
        ' The creator branch is tested first, so a task that the current user created and assigned
        ' to themselves takes this branch. AssignedToId > 0 excludes unassigned tasks.
        If selectedTask.AssignedToId > 0 AndAlso selectedTask.CreatedById = My.MyApplication.Provider.UserId Then
            If Me.TaskList.SelectedTasksCount = 1 AndAlso selectedTask.AssignedTo IsNot Nothing Then
                ' Whether the email may be sent is checked against the assignee's user id. The Tag
                ' records which email job the button will run.
                TaskSendEmailButtonItem.Enabled = CommonFunctions.CheckAllowSendEmailByTaskNotification(selectedTask, selectedTask.AssignedTo.UserId)
            Else
                TaskSendEmailButtonItem.Enabled = False
            End If
            TaskSendEmailButtonItem.Tag = Job.SendEmailByTaskPreferences
            'if I have selected a task assigned to me.
        ElseIf selectedTask.AssignedToId = My.MyApplication.Provider.UserId Then
            'Checking permission: am I allowed to send this task?
            If Me.TaskList.SelectedTasksCount = 1 Then
                ' Here the assignee is the current user, so the check uses AssignedToId directly
                ' and does not need the AssignedTo object.
                TaskSendEmailButtonItem.Enabled = CommonFunctions.CheckAllowSendEmailByTaskNotification(selectedTask, selectedTask.AssignedToId)
            Else
                TaskSendEmailButtonItem.Enabled = False
            End If
            TaskSendEmailButtonItem.Tag = Job.SendEmailByTaskPreferencesAssignedTo
        Else
            ' Tasks that are neither created by nor assigned to the current user disable the
            ' button. The Tag is left as it was.
            TaskSendEmailButtonItem.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' Same as GartaNiaExplorerTask_CheckTaskSendEmailButtonItem, except that the single-selection
    ''' tests read the notification folder grid.
    ''' </summary>
    Private Sub GartaNiaExplorerNotification_CheckTaskSendEmailButtonItem(ByVal item As GartaNia.Fundamentals.Model.Notification.Notification)
        If item Is Nothing Then Exit Sub

        Dim selectedTask As TaskNotification = TryCast(item, TaskNotification)

        If selectedTask Is Nothing Then Exit Sub
        If selectedTask.AssignedToId > 0 AndAlso selectedTask.CreatedById = My.MyApplication.Provider.UserId Then
            If NotificationExplorer.NotificationFolderExplorer.SelectedTasksCount = 1 AndAlso selectedTask.AssignedTo IsNot Nothing Then
                TaskSendEmailButtonItem.Enabled = CommonFunctions.CheckAllowSendEmailByTaskNotification(selectedTask, selectedTask.AssignedTo.UserId)
            Else
                TaskSendEmailButtonItem.Enabled = False
            End If
            TaskSendEmailButtonItem.Tag = Job.SendEmailByTaskPreferences
            'if I have selected a task assigned to me.
        ElseIf selectedTask.AssignedToId = My.MyApplication.Provider.UserId Then
            'Checking permission: am I allowed to send this task?
            If NotificationExplorer.NotificationFolderExplorer.SelectedTasksCount = 1 Then
                TaskSendEmailButtonItem.Enabled = CommonFunctions.CheckAllowSendEmailByTaskNotification(selectedTask, selectedTask.AssignedToId)
            Else
                TaskSendEmailButtonItem.Enabled = False
            End If
            TaskSendEmailButtonItem.Tag = Job.SendEmailByTaskPreferencesAssignedTo
        Else
            TaskSendEmailButtonItem.Enabled = False
        End If

    End Sub

End Class
End Namespace
