' Handles the ribbon commands for the task area of the explorer form: opening the task view,
' showing the task list for whatever item is selected elsewhere, editing, deleting and moving
' tasks or document flows, and working out permissions for items related to a task. The grid
' selection and double-click handlers store the current item in the shared Notification and
' DocumentFlow fields. The edit, delete and move handlers then act on that stored item. For that
' reason a grid selection must have been reported before those buttons do anything.
' TaskList_IsLocked is held True while the task button rebuilds the view and is always reset in a
' Finally block. Most actions are passed to Menu.ContextMenu.Runtime with a Job value and the ids
' of the chosen item.
Imports System.Messaging
Imports System.Runtime.InteropServices
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.SuperGrid
Imports GartaNia.Client.UserInterface.General
Imports GartaNia.Client.Menu.Printing
Imports GartaNia.Client.UserInterface.Task
Imports GartaNia.Fundamentals.Constants

Namespace UserInterface.Forms
    Partial Public Class GartaNiaExplorer
        Inherits BaseClasses.FormBase
        Implements IMessageFilter
        Implements IHiddableForm
        Implements IHotKeysDefinable

#Region "Events Task GartaNia"

        ''' <summary>
        ''' Task Ribbon button to launch workflow explorer.
        ''' </summary>
        Private Sub TaskButtonItem_Click(sender As Object, e As EventArgs) Handles TaskButtonItem.Click
            ' Checking the task tab first switches the ribbon to the task page before any explorer
            ' is built or shown.
            TaskTabItem.Checked = True
            ' The result records whether the tree was just built. It is kept until the end of the
            ' Try block, where it decides whether the folder nodes still need reloading.
            Dim NewNodesCreated As Boolean = CheckCreateTaskListTree()

            Me.MainRibbon.Refresh()
            ' Set before any explorer work and cleared in the Finally block, so an exception in
            ' the branches below cannot leave the flag stuck at True.
            TaskList_IsLocked = True
            Try
                ' select first node if no node selected yet
                If TaskListTree IsNot Nothing AndAlso TaskListTree.SelectedNode Is Nothing AndAlso TaskListTree.Nodes.Count > 0 Then
                    ' Gives the tree a selection when it has nodes but none is chosen. The
                    ' agenda/alert/task branch below depends on which node is selected.
                    TaskListTree.SelectedNode = TaskListTree.Nodes(0)
                End If
                CheckTaskFilterState()
                ' Exactly one of three views is shown. An agenda node hides both the task and
                ' alert explorers, an alert node shows and refreshes the alert explorer, and any
                ' other node shows the task explorer.
                If IsAgendaTreeNodeSelected Then
                    HideTaskExplorer()
                    HideAlertExplorer()
                ElseIf IsAlertTreeNodeSelected Then
                    HideTaskExplorer()
                    CreateAlertExplorerIfNotExists()
                    ShowAlertExplorer()
                    If AlertExplorer IsNot Nothing Then
                        AlertExplorer.RefreshList()
                    End If
                    ReloadAndUpdateAlertsInfo()
                Else
                    ' The ExecutingManager is disposed at the end of the Using block, so it only
                    ' spans the creation and first display of the task explorer.
                    Using ExecutingManager As New ExecutingManager("GartaNiaExplorerTask.TaskButtonItem_Click")
                        TaskList = CreateTaskExplorerIfNotExists(ExecutingManager)
                        If TaskList IsNot Nothing Then
                            TaskList.Show()
                            ' Reports the explorer's current item and the selected tree node, as
                            ' if the grid selection had changed. This sets the shared Notification
                            ' field and the ribbon state to match the freshly shown list.
                            TaskList_GridSelectionChanged(TaskList.TaskItem, TaskListTree.SelectedNode)
                        End If
                    End Using
                End If
                ' Focus is requested, but the Focused check below still decides, because a focus
                ' request does not guarantee that the control receives focus.
                TaskListTree.Focus()
                If TaskListTree.Focused Then
                    If IsAgendaTreeNodeSelected OrElse IsAlertTreeNodeSelected Then

                    Else
                        ' Only in the task-list view are the grid rows marked unfocused, so the
                        ' tree appears to be the active control. The agenda and alert views leave
                        ' their grids alone.
                        TaskList.TaskDataGridView.SetRowsAsUnFocused()
                    End If
                End If

                ' Reload changed/new nodes only when we did not created new ones
                If NewNodesCreated = False Then
                    ' Runs only when CheckCreateTaskListTree reported no new nodes, since a newly
                    ' built tree already holds current folder nodes.
                    ReloadNotificationFolderExplorerNodes()
                    ReloadDocumentFlowFolderExplorerNodes()
                End If
            Finally
                TaskList_IsLocked = False
            End Try

            ' Runs after the lock is released and only for the task-list view. It makes sure the
            ' notification explorer exists, is refreshed and is shown next to the task list.
            If Not IsAgendaTreeNodeSelected AndAlso Not IsAlertTreeNodeSelected AndAlso TaskList IsNot Nothing Then
                CreateNotificationExplorerIfNotExists()
                If NotificationExplorer IsNot Nothing Then
                    NotificationExplorer.RefreshList()
                End If
                ShowNotificationExplorer()
                If NotificationExplorer IsNot Nothing Then
                    ' Passes Nothing as the item, so the ribbon is updated for the selected node
                    ' alone, without a notification chosen.
                    GartaNiaExplorerTask_CheckRibbonForNotification(Nothing, TaskListTree.SelectedNode)
                End If
            End If
        End Sub

        Private Sub ShowTaskListButtonItem_Click(sender As Object, e As EventArgs)
            ' Each branch names a different source for the item whose task list is wanted. In
            ' order these are: the focused OU tree, a visible OU or hierarchy item explorer, the
            ' daily mail explorer, the focused search results grid, the media explorer, and the
            ' start page's recently used files or documents. Only the first matching branch runs,
            ' and when none matches nothing happens.
            If OUTree.Focused AndAlso OUTree.SelectedNode IsNot Nothing Then
                ' The OU tree stores the node model in the Tag, which supplies the id, type and
                ' parent sent to the ShowTaskList job.
                Dim NodeBase = CType(OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase)
                Call New Menu.ContextMenu.Runtime(
                    Fundamentals.Enums.Job.ShowTaskList,
                    NodeBase.Id,
                    NodeBase.NodeType,
                    Fundamentals.Enums.TreeType.OUTree,
                    NodeBase.Parent).Execute()
            ElseIf (CurrentOUTreeExplorer IsNot Nothing AndAlso CurrentOUTreeExplorer.Visible OrElse IsHierarchyItemExplorerSelected) AndAlso OUItem IsNot Nothing Then
                ' start action to show the tasklist for selected OU Item explorer.
                Call New Menu.ContextMenu.Runtime(
                    Fundamentals.Enums.Job.ShowTaskList,
                    OUItem.Id,
                    OUItem.Type,
                    Fundamentals.Enums.TreeType.OUTree,
                    OUItem.ParentId).Execute
            ElseIf DailyMailExplorer IsNot Nothing AndAlso DailyMailExplorer.Visible AndAlso OUItem IsNot Nothing Then
                ' Uses the shared OUItem, as the explorer branch above does, because the daily
                ' mail explorer selects an item through that same field.
                Call New Menu.ContextMenu.Runtime(
                    Fundamentals.Enums.Job.ShowTaskList,
                    OUItem.Id,
                    OUItem.Type,
                    Fundamentals.Enums.TreeType.OUTree,
                    OUItem.ParentId).Execute()
            ElseIf _ListSearchResults IsNot Nothing AndAlso _ListSearchResults.GridIsFocused AndAlso OUItem IsNot Nothing Then
                ' Only when the search results grid holds focus, so a search list that is visible
                ' but unfocused does not capture the command.
                Call New Menu.ContextMenu.Runtime(
                    Fundamentals.Enums.Job.ShowTaskList,
                    OUItem.Id,
                    OUItem.Type,
                    Fundamentals.Enums.TreeType.OUTree,
                    OUItem.ParentId).Execute
            ElseIf IsMediaExplorerSelected Then
                ' The media explorer's selected control holds its own OUItem, which is used here
                ' instead of the shared OUItem field.
                Call New Menu.ContextMenu.Runtime(
                    Fundamentals.Enums.Job.ShowTaskList,
                    Me.MediaExplorer.SelectedControl.OUItem.Id,
                    Me.MediaExplorer.SelectedControl.OUItem.Type,
                    Fundamentals.Enums.TreeType.OUTree,
                    Me.MediaExplorer.SelectedControl.OUItem.ParentId).Execute

            ElseIf StartUpPage IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedFile.IsActive
                ' A recently used file is sent with its RecordId and NodeType.File. Nothing runs
                ' when the list is active but has no file selected.
                Dim mFile = StartUpPage.MostRecentlyUsedFile.SelectedFile
                If mFile IsNot Nothing Then
                    Call New Menu.ContextMenu.Runtime(
                        Fundamentals.Enums.Job.ShowTaskList,
                        mFile.RecordId,
                        Fundamentals.Enums.NodeType.File,
                        Fundamentals.Enums.TreeType.OUTree,
                        mFile.ParentId).Execute()
                End If
            ElseIf StartUpPage IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument.IsActive
                ' Same as the file branch, but for the recently used documents list, sent with
                ' NodeType.Document.
                Dim mFile = StartUpPage.MostRecentlyUsedDocument.SelectedDocument
                If mFile IsNot Nothing Then
                    Call New Menu.ContextMenu.Runtime(
                        Fundamentals.Enums.Job.ShowTaskList,
                        mFile.RecordId,
                        Fundamentals.Enums.NodeType.Document,
                        Fundamentals.Enums.TreeType.OUTree,
                        mFile.ParentId).Execute()
                End If

        End If
        End Sub


        ''' <summary>
        ''' preload task types
        ''' </summary>
        Private Sub TaskAddGeneralButtonItem_MouseDown(sender As Object, e As MouseEventArgs) Handles TaskAddGeneralButtonItem.MouseDown
            ' Runs on MouseDown, which comes before the click. This lets the task type buttons be
            ' rebuilt before the user picks one.
            RefreshTaskTypeButtons()
        End Sub


        Private Sub EditTaskButtonItem_Click(sender As Object, e As EventArgs) Handles TaskEditButtonItem.Click
            ' Which control has focus decides the action. The task grid edits the stored
            ' Notification with TaskList as the opener. The notification folder grid edits it with
            ' the folder explorer as the opener. The task list tree edits the selected task list
            ' itself.
            If TaskList IsNot Nothing AndAlso (TaskList.Focused OrElse TaskList.TaskDataGridView.Focused) Then
                If TaskList IsNot Nothing And Notification IsNot Nothing Then
                    ' The Notification edited is the one last set by a selection or double-click
                    ' handler. Its subject and text travel with the job together with its id.
                    Call New Menu.ContextMenu.Runtime(
                        Fundamentals.Enums.Job.EditTask,
                        Notification.NotificationId,
                        Fundamentals.Enums.NodeType.Task,
                        0,
                        Nothing,
                        TaskList,
                        Client.ActionModel.Action.OpenerType.Grid,
                        Nothing,
                        0,
                        Notification.Subject,
                        0,
                        Notification.Text).Execute()
                End If
            ElseIf NotificationExplorer.NotificationFolderExplorer.MainGrid.Focused Then
                If TaskList IsNot Nothing And Notification IsNot Nothing Then
                    ' Identical job to the task grid branch except the opener, so whatever refresh
                    ' the edit triggers is aimed at the notification folder explorer.
                    Call New Menu.ContextMenu.Runtime(
                        Fundamentals.Enums.Job.EditTask,
                        Notification.NotificationId,
                        Fundamentals.Enums.NodeType.Task,
                        0,
                        Nothing,
                        CurrentNotificationFolderExplorer,
                        Client.ActionModel.Action.OpenerType.Grid,
                        Nothing,
                        0,
                        Notification.Subject,
                        0,
                        Notification.Text).Execute()
                End If
            ElseIf TaskListTree.Focused Then
                ' Only a TaskListNode tag leads to an edit here. Other node types in the task list
                ' tree, such as folders, do nothing.
                If TaskListTree.SelectedNode IsNot Nothing AndAlso
                        TaskListTree.SelectedNode.Tag IsNot Nothing AndAlso
                         TypeOf TaskListTree.SelectedNode.Tag Is Fundamentals.Model.Nodes.TaskListNode Then
                    ' The cast result is checked for Nothing below, so a tag that is not a
                    ' NodeBase ends the handler quietly.
                    Dim NodeBase = TryCast(TaskListTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase)
                    If NodeBase IsNot Nothing Then
                        ' The task list is edited through a TaskListAction with a Tree opener. The
                        ' tree and the task explorer are attached so both can be updated after the
                        ' edit.
                        Dim TaskListActionItem As New Client.ActionModel.TaskListAction
                        TaskListActionItem.Id = NodeBase.Id
                        TaskListActionItem.Name = NodeBase.Name
                        TaskListActionItem.Type = NodeBase.NodeType
                        TaskListActionItem.Job = Fundamentals.Enums.Job.EditTaskList
                        TaskListActionItem.OpenerType = (Client.ActionModel.Action.OpenerType.Tree)
                        TaskListActionItem.Tree = TaskListTree
                        TaskListActionItem.Explorer = TaskList
                        Call New Client.ActionModel.Action(TaskListActionItem).Execute()
                    End If
                End If

            End If
        End Sub

        Private Sub TaskList_GridDoubleClick(explorer As BaseClasses.ExplorerBase, Item As Fundamentals.Model.Notification.Notification) Handles TaskList.GridDoubleClick
            If Item IsNot Nothing Then
                ' Stored in the shared field before the edit, so later ribbon commands act on the
                ' row that was double-clicked.
                Notification = Item
                Call New Menu.ContextMenu.Runtime(
                            Fundamentals.Enums.Job.EditTask,
                            Notification.NotificationId,
                            Fundamentals.Enums.NodeType.Task,
                            0,
                            Nothing,
                            TaskList,
                            Client.ActionModel.Action.OpenerType.Grid,
                            Nothing,
                            0,
                            Notification.Subject,
                            0,
                            Notification.Text).Execute()
            End If
        End Sub

        Private Sub NotificationExplorer_GridDoubleClick(explorer As BaseClasses.ExplorerBase, Item As Fundamentals.Model.Notification.Notification) Handles NotificationExplorer.GridDoubleClick
            If Item IsNot Nothing Then
                Notification = Item


                ' The id is captured before the edit runs. After the tree reload the same row is
                ' reselected by this id, even if the shared Notification field has changed in the
                ' meantime.
                Dim TempNotificationId = Notification.NotificationId

                Call New Menu.ContextMenu.Runtime(
                            Fundamentals.Enums.Job.EditTask,
                            Notification.NotificationId,
                            Fundamentals.Enums.NodeType.Task,
                            0,
                            Nothing,
                            NotificationExplorer,
                            Client.ActionModel.Action.OpenerType.Grid,
                            Nothing,
                            0,
                            Notification.Subject,
                            0,
                            Notification.Text).Execute()

                If TaskListTree.SelectedNode IsNot Nothing Then
                    If TypeOf (TaskListTree.SelectedNode.Tag) Is Fundamentals.Model.Nodes.NotificationFolderNode Then
                        ' Tree nodes are rebuilt by the reload, so the selected node is remembered
                        ' by its DataKey and looked up again afterwards. When no node with that
                        ' key exists any more, the tree keeps whatever selection the reload left.
                        Dim DataKey = TaskListTree.SelectedNode.DataKey
                        ReloadNotificationFolderExplorerNodes()
                        Dim FoundNode = TaskListTree.FindNodeByDataKey(DataKey)
                        If FoundNode IsNot Nothing Then
                            TaskListTree.SelectedNode = FoundNode
                        End If
                    End If
                End If

                ' Restores the grid selection to the edited notification after the edit and any
                ' tree reload.
                NotificationExplorer.NotificationFolderExplorer.SelectNotificationById(TempNotificationId)
            End If
        End Sub

        Private Sub TaskDeleteButtonItem_Click(sender As Object, e As EventArgs) Handles TaskDeleteButtonItem.Click
            ' The visible grid decides whether a task or a document flow is deleted. When neither
            ' grid is visible, the click does nothing.
            If NotificationExplorer.NotificationFolderExplorer.MainGrid.Visible Then
                If Notification IsNot Nothing Then
                    Dim Runtime As Menu.ContextMenu.Runtime
                    ' With more than one task selected the DeleteTask job is used, otherwise
                    ' SimpleDeleteTask. Both receive the stored Notification's id, workflow
                    ' instance id and subject.
                    If NotificationExplorer.NotificationFolderExplorer.SelectedTasksCount() > 1 Then
                        Runtime = New Menu.ContextMenu.Runtime(
                            Fundamentals.Enums.Job.DeleteTask,
                            Notification.NotificationId,
                            Fundamentals.Enums.NodeType.Base,
                            Fundamentals.Enums.TreeType.Base,
                            Notification.WorkflowInstanceId,
                            Nothing,
                            Fundamentals.Enums.NodeType.Base,
                            Notification.Subject)
                    Else
                        Runtime = New Menu.ContextMenu.Runtime(
                            Fundamentals.Enums.Job.SimpleDeleteTask,
                            Notification.NotificationId,
                            Fundamentals.Enums.NodeType.Base,
                            Fundamentals.Enums.TreeType.Base,
                            Notification.WorkflowInstanceId,
                            Nothing,
                            Fundamentals.Enums.NodeType.Base,
                            Notification.Subject)
                    End If
                    Runtime.Execute()
                    ' After the delete, the selected folder's count is refreshed only when it is a
                    ' notification folder node.
                    If TypeOf (TaskListTree.SelectedNode.Tag) Is Fundamentals.Model.Nodes.NotificationFolderNode Then
                        Dim Source = CType(TaskListTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NotificationFolderNode)
                        RefreshNotificationCountForNode(Source)
                    End If
                End If
            ElseIf NotificationExplorer.DocumentFlowFolderExplorer.MainGrid.Visible Then
                If DocumentFlow IsNot Nothing Then
                    Dim Runtime As Menu.ContextMenu.Runtime = Nothing
                    ' A document flow is deleted only when exactly one is selected. For zero or
                    ' several, Runtime stays Nothing, nothing is executed, but the folder count
                    ' below is still refreshed.
                    If NotificationExplorer.DocumentFlowFolderExplorer.SelectedDocumentFlowCount = 1 Then
                        ' An empty title is used when the flow has no document attached.
                        Dim Title = ""
                        If DocumentFlow.Document IsNot Nothing Then
                            Title = DocumentFlow.Document.Title
                        End If
                        Runtime = New Menu.ContextMenu.Runtime(
                            Fundamentals.Enums.Job.DeleteDocumentFlow,
                            DocumentFlow.DocumentFlowId,
                            Fundamentals.Enums.NodeType.Base,
                            Fundamentals.Enums.TreeType.Base,
                            Nothing,
                            Nothing,
                            Fundamentals.Enums.NodeType.Base,
                            Title)
                    End If
                    If Runtime IsNot Nothing Then
                        Runtime.Execute()
                    End If

                    If TypeOf (TaskListTree.SelectedNode.Tag) Is Fundamentals.Model.Nodes.DocumentFlowFolderNode Then
                        Dim Source = CType(TaskListTree.SelectedNode.Tag, Fundamentals.Model.Nodes.DocumentFlowFolderNode)
                        RefreshDocumentFlowCountForNode(Source)
                    End If
                End If
            End If


        End Sub


        Private Sub TaskMoveButtonItem_Click(sender As Object, e As EventArgs) Handles TaskMoveButtonItem.Click
            ' The first branch covers the task grid when the tree is not focused. The second
            ' covers the notification folder grid when the task list is not focused. Both check
            ' visibility rather than focus on the grid itself.
            If TaskListTree.Focused = False AndAlso TaskList.TaskDataGridView.Visible Then
                If Notification IsNot Nothing Then
                    Dim Runtime As Menu.ContextMenu.Runtime
                    ' As with delete, a multi-row selection uses MoveTask and a single row
                    ' SimpleMoveTask. The current task list id is passed so the job knows where
                    ' the task comes from.
                    If TaskList.SelectedTasksCount > 1 Then
                        Runtime = New Menu.ContextMenu.Runtime(
                            Fundamentals.Enums.Job.MoveTask,
                            Notification.NotificationId,
                            Fundamentals.Enums.NodeType.Base,
                            Fundamentals.Enums.TreeType.Base,
                            Notification.TaskListId,
                            Nothing,
                            Fundamentals.Enums.NodeType.Base,
                            Notification.Subject)
                    Else
                        Runtime = New Menu.ContextMenu.Runtime(
                            Fundamentals.Enums.Job.SimpleMoveTask,
                            Notification.NotificationId,
                            Fundamentals.Enums.NodeType.Base,
                            Fundamentals.Enums.TreeType.Base,
                            Notification.TaskListId,
                            Nothing,
                            Fundamentals.Enums.NodeType.Base,
                            Notification.Subject)
                    End If
                    Runtime.Execute()
                End If
                ' Called with Nothing, which clears the shared Notification and resets the ribbon,
                ' because the moved task may no longer be in this list. This runs even when no
                ' notification was stored.
                TaskList_GridSelectionChanged(Nothing, Nothing)
                TaskList.Focus()
            ElseIf TaskList.Focused = False AndAlso NotificationExplorer.NotificationFolderExplorer.MainGrid.Visible Then
                If Notification IsNot Nothing Then
                    Dim Runtime As Menu.ContextMenu.Runtime
                    If NotificationExplorer.NotificationFolderExplorer.SelectedTasksCount > 1 Then
                        Runtime = New Menu.ContextMenu.Runtime(
                            Fundamentals.Enums.Job.MoveTask,
                            Notification.NotificationId,
                            Fundamentals.Enums.NodeType.Base,
                            Fundamentals.Enums.TreeType.Base,
                            Notification.TaskListId,
                            Nothing,
                            Fundamentals.Enums.NodeType.Base,
                            Notification.Subject)
                    Else
                        Runtime = New Menu.ContextMenu.Runtime(
                            Fundamentals.Enums.Job.SimpleMoveTask,
                            Notification.NotificationId,
                            Fundamentals.Enums.NodeType.Base,
                            Fundamentals.Enums.TreeType.Base,
                            Notification.TaskListId,
                            Nothing,
                            Fundamentals.Enums.NodeType.Base,
                            Notification.Subject)
                    End If
                    Runtime.Execute()
                End If
                ' Same reset for the notification folder grid after a move.
                NotificationExplorer_GridSelectionChanged(Nothing, Nothing)
                NotificationExplorer.NotificationFolderExplorer.Focus()
            End If
        End Sub

        Private Sub TaskList_GridSelectionChanged(item As Fundamentals.Model.Notification.Notification, node As Node) Handles TaskList.GridSelectionChanged
            ' Every task grid selection replaces the shared Notification, including with Nothing,
            ' before the ribbon is rechecked for that item and node.
            Notification = item
            GartaNiaExplorerTask_CheckRibbon(item, node)
        End Sub
        Private Sub NotificationExplorer_GridSelectionChanged(item As Fundamentals.Model.Notification.Notification, node As Node) Handles NotificationExplorer.GridNotificationSelectionChanged
            Notification = item
            GartaNiaExplorerTask_CheckRibbonForNotification(item, node)
        End Sub
        Private Sub DocumentFlowExplorer_GridSelectionChanged(item As Fundamentals.Model.DocumentFlow, node As Node) Handles NotificationExplorer.GridDocumentFlowSelectionChanged
            ' Document flow selections go to their own shared field, so delete can tell a selected
            ' flow apart from a selected task.
            DocumentFlow = item
            GartaNiaExplorerTask_CheckRibbonForDocumentFlow(item, node)
        End Sub

        ''' <summary>
        ''' Results are returned through ByRef flags. Locating uses the file-level
        ''' LocateTreeViewFile function, while showing properties checks ShowPropertiesDocument
        ''' against the same file permission.
        ''' </summary>
        Public Sub TaskGetPermissionsForRelatedFile(fileId As Integer, ByRef permissionForLocateInTree As Boolean, ByRef permissionForShowProperties As Boolean)
            'permission values are required in the popup menu
            Dim Permission = Client.CommonFunctions.FilePermission(fileId)
            permissionForLocateInTree = Permission.HasPermission(Fundamentals.Enums.[Function].LocateTreeViewFile)
            permissionForShowProperties = Permission.HasPermission(Fundamentals.Enums.[Function].ShowPropertiesDocument)
        End Sub

        Public Sub TaskGetPermissionsForRelatedDocument(item As Fundamentals.Model.Notification.Notification, documentId As Integer, isLinkedDocument As Boolean, ByRef permissionForLocateInTree As Boolean, ByRef permissionForShowProperties As Boolean, ByRef permissionForShowDocument As Boolean)
            ' All three flags start False, so any case not covered below, such as an agenda
            ' reference without the MeetingPrepare module or no reference at all, denies
            ' everything.
            permissionForLocateInTree = False
            permissionForShowProperties = False
            permissionForShowDocument = False
            ' An agenda item reference counts only when no document file is referenced. For
            ' example, agenda id 5 with file id 0 takes this branch, but agenda id 5 with file id
            ' 12 falls to the document branch.
            If item.ReferenceAgendaItemId > 0 AndAlso item.ReferenceDocumentFileId <= 0 Then
                If Common.MyApplication.License.HasModule(Fundamentals.Model.License.LicenseType.MeetingPrepare) Then
                    ' Locating and showing both come from CanShowAgendaItem, while properties come
                    ' from CanEditAgendaItem, all applied to the item's referenced document.
                    permissionForLocateInTree = Client.ActionModel.DocumentAction.CanShowAgendaItem(item.ReferenceDocument(True))
                    permissionForShowProperties = Client.ActionModel.DocumentAction.CanEditAgendaItem(item.ReferenceDocument(True))
                    permissionForShowDocument = Client.ActionModel.DocumentAction.CanShowAgendaItem(item.ReferenceDocument(True))
                End If
            ElseIf item.ReferenceDocumentFileId > 0 Then
                ' The permission is read for the documentId argument, not the file id on the
                ' notification, which only chooses this branch.
                Dim Permission = Client.CommonFunctions.DocumentPermission(documentId)
                permissionForLocateInTree = Permission.HasPermission(Fundamentals.Enums.[Function].LocateTreeViewDocument)
                permissionForShowProperties = Permission.HasPermission(Fundamentals.Enums.[Function].ShowPropertiesDocument)
                ' The document may be shown only when it can be located and is not linked. For
                ' example, locate True with isLinkedDocument True gives False.
                permissionForShowDocument = permissionForLocateInTree And (Not isLinkedDocument)
            End If
        End Sub

#End Region ' Events Task GartaNia

    End Class
End Namespace
