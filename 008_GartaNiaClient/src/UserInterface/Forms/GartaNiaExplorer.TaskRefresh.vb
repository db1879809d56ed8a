' Runs the task ribbon of the explorer form. It refreshes whichever task view is showing, opens or
' locates the document or file that the current notification points to, and starts new tasks of a
' chosen task type. A refresh click is routed to one of three paths: agenda, alert, or
' notification/task list. The folder helpers reload a folder from MyApplication.Provider and send
' its new name and colour through GartaniaTreeNodeWatcher, which also removes nodes whose folder
' no longer loads. Task creation goes through Menu.ContextMenu.Runtime, with the task type read
' from the clicked ButtonItem's Tag, which RefreshTaskTypeButtons sets when it rebuilds the
' submenu.
Option Strict On

Imports DevComponents.DotNetBar
Imports GartaNia.Client.ActionModel
Imports GartaNia.Client.Common
Imports GartaNia.Client.Forms.TreeOrganization
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Task
Imports GartaNia.Client.Watchers
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Notification
Imports GartaNia.Fundamentals.Model.UsageLists
Imports GartaNia.Fundamentals.WebService

Namespace UserInterface.Forms

Partial Public Class GartaNiaExplorer
    Inherits FormBase

    ''' <summary>
    ''' Takes exactly one path based on the current selection. Agenda does nothing. Alert shows and
    ''' refreshes the alert explorer and then reloads alert info. Anything else refreshes the
    ''' visible task list and notification explorer, followed by the counts of the selected folder
    ''' node.
    ''' </summary>
    Private Sub RefreshTasksButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles RefreshTasksButtonItem.Click

        If IsAgendaTreeNodeSelected Then
            Exit Sub
        ElseIf IsAlertTreeNodeSelected Then
            ' The null check comes after ShowAlertExplorer, so RefreshList runs only if an
            ' AlertExplorer exists once it has been shown. ReloadAndUpdateAlertsInfo runs in
            ' either case.
            ShowAlertExplorer()
            If AlertExplorer IsNot Nothing Then
                AlertExplorer.RefreshList()
            End If
            ReloadAndUpdateAlertsInfo()
            Exit Sub
        Else
            ' A virtual node whose Id equals MAX_NOTIFICATION_MARK_NUMBER only has its children
            ' rebuilt, and none of the list refreshes below run. AndAlso keeps the CType from
            ' running on a null selection or on a tag of another type.
            If (TaskListTree.SelectedNode IsNot Nothing) AndAlso (TypeOf TaskListTree.SelectedNode.Tag Is VirtualNode) _
                                                            AndAlso
                                                             (CType(TaskListTree.SelectedNode.Tag, VirtualNode).Id =
                                                             Me.MAX_NOTIFICATION_MARK_NUMBER) Then
                ReloadNotificationFolderExplorerNodes()
                Exit Sub
            End If

            ' Each view is checked on its own, so a single click can refresh both the task list
            ' and the notification explorer. A hidden view is skipped.
            If TaskList IsNot Nothing Then
                If TaskList.Visible Then
                    TaskList.RefreshTaskList()
                End If
            End If

            If NotificationExplorer IsNot Nothing Then
                If NotificationExplorer.Visible Then
                    NotificationExplorer.RefreshList()
                End If
            End If

            ' Only the selected folder node is recounted. Sibling folders keep their current
            ' labels until they are selected and refreshed.
            If TaskListTree.SelectedNode IsNot Nothing AndAlso TypeOf TaskListTree.SelectedNode.Tag Is NotificationFolderNode Then
                Dim folderNode = CType(TaskListTree.SelectedNode.Tag, NotificationFolderNode)
                Me.RefreshNotificationCountForNode(folderNode)
            End If

            If TaskListTree.SelectedNode IsNot Nothing AndAlso TypeOf TaskListTree.SelectedNode.Tag Is DocumentFlowFolderNode Then
                Dim flowFolderNode = CType(TaskListTree.SelectedNode.Tag, DocumentFlowFolderNode)
                Me.RefreshDocumentFlowCountForNode(flowFolderNode)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Reloads the folder by casting node.Id to NotificationFolder.FolderTypes, so the node's Id
    ''' must be one of those enum values. When a folder loads, its name and overdue state are copied
    ''' onto the node object and the watcher redraws it. When nothing loads, the watcher removes the
    ''' node by Id and NodeType.NotificationFolder.
    ''' </summary>
    Private Sub RefreshNotificationCountForNode(ByRef node As NotificationFolderNode)

        Dim folder As NotificationFolder = NotificationFolder.LoadByType(
                                                            MyApplication.Provider,
                                                            CType(node.Id, NotificationFolder.FolderTypes))

        If folder IsNot Nothing Then
            node.Name = folder.FolderNameInTreeAndExplorer
            ' IsOverrideColor is written on every refresh, true or false. Color is assigned only
            ' when the folder is overdue, so an earlier Red value stays on the node after the
            ' folder stops being overdue.
            node.IsOverrideColor = folder.OverDue
            If folder.OverDue Then
                node.Color = Drawing.Color.Red
            End If
            GartaniaTreeNodeWatcher.Instance.UpdateNode(TaskListTree, node, False)
        Else
            GartaniaTreeNodeWatcher.Instance.RemoveNode(node.Id, NodeType.NotificationFolder, TaskListTree)
        End If
    End Sub

    ''' <summary>
    ''' Same flow as RefreshNotificationCountForNode, but for document flow folders. It casts
    ''' through DocumentFlowFolder.FolderTypes and removes the node with NodeType.DocumentFlowFolder
    ''' when the folder cannot be loaded.
    ''' </summary>
    Private Sub RefreshDocumentFlowCountForNode(ByRef node As DocumentFlowFolderNode)

        Dim flowFolder As DocumentFlowFolder = DocumentFlowFolder.LoadByType(
                                                            MyApplication.Provider,
                                                            CType(node.Id, DocumentFlowFolder.FolderTypes))

        If flowFolder IsNot Nothing Then
            node.Name = flowFolder.FolderNameInTreeAndExplorer
            node.IsOverrideColor = flowFolder.OverDue
            If flowFolder.OverDue Then
                node.Color = Drawing.Color.Red
            End If
            GartaniaTreeNodeWatcher.Instance.UpdateNode(TaskListTree, node, False)
        Else
            GartaniaTreeNodeWatcher.Instance.RemoveNode(node.Id, NodeType.DocumentFlowFolder, TaskListTree)
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds the children of the virtual node MAX_NOTIFICATION_MARK_NUMBER. selectForEditing is
    ''' true only when TaskListTree has focus and that same virtual node is selected, so the request
    ''' is passed on only when the user is on the node being rebuilt.
    ''' </summary>
    Private Sub ReloadNotificationFolderExplorerNodes()

        Dim selectForEditing As Boolean = False
        If TaskListTree.Focused Then
            If TaskListTree.SelectedNode IsNot Nothing Then
                If TypeOf TaskListTree.SelectedNode.Tag Is VirtualNode Then
                    If CType(TaskListTree.SelectedNode.Tag, VirtualNode).Id = _
                        MAX_NOTIFICATION_MARK_NUMBER Then
                        selectForEditing = True
                    End If
                End If
            End If
        End If

        ' The node Id and NodeType.VirtualNode identify the parent whose children the watcher
        ' reloads in TaskListTree.
        GartaniaTreeNodeWatcher.Instance.RefreshChildren(
                                            MAX_NOTIFICATION_MARK_NUMBER,
                                            NodeType.VirtualNode,
                                            TaskListTree,
                                            True,
                                            NodeKind.Managed,
                                            selectForEditing)
    End Sub

    ''' <summary>
    ''' Refreshes three subtrees in a fixed order: virtual node 102, then document flow folders 1
    ''' and 2. Before each call the flag is reset and recomputed, so it is true for a call only when
    ''' that call's own node is the focused selection.
    ''' </summary>
    Private Sub ReloadDocumentFlowFolderExplorerNodes()

        Dim selectForEditing As Boolean = False
        If TaskListTree.Focused Then
            If TaskListTree.SelectedNode IsNot Nothing Then
                If TypeOf TaskListTree.SelectedNode.Tag Is VirtualNode Then
                    If CType(TaskListTree.SelectedNode.Tag, VirtualNode).Id = _
                        102 Then
                        selectForEditing = True
                    End If
                End If
            End If
        End If

        GartaniaTreeNodeWatcher.Instance.RefreshChildren(
                                            102,
                                            NodeType.VirtualNode,
                                            TaskListTree,
                                            True,
                                            NodeKind.Managed,
                                            selectForEditing)

        ' Reset here because the value from the virtual node check must not carry over to the
        ' folder calls.
        selectForEditing = False
        If TaskListTree.Focused Then
            If TaskListTree.SelectedNode IsNot Nothing Then
                ' Only a DocumentFlowFolderNode tag matches here; a VirtualNode with Id 1 does
                ' not. Example: with the tree focused on document flow folder 2, the three calls
                ' receive False, False and True.
                If TypeOf TaskListTree.SelectedNode.Tag Is DocumentFlowFolderNode Then
                    If CType(TaskListTree.SelectedNode.Tag, DocumentFlowFolderNode).Id = _
                        1 Then
                        selectForEditing = True
                    End If
                End If
            End If
        End If

        GartaniaTreeNodeWatcher.Instance.RefreshChildren(
                                            1,
                                            NodeType.DocumentFlowFolder,
                                            TaskListTree,
                                            True,
                                            NodeKind.Managed,
                                            selectForEditing)

        selectForEditing = False
        If TaskListTree.Focused Then
            If TaskListTree.SelectedNode IsNot Nothing Then
                If TypeOf TaskListTree.SelectedNode.Tag Is DocumentFlowFolderNode Then
                    If CType(TaskListTree.SelectedNode.Tag, DocumentFlowFolderNode).Id = _
                        2 Then
                        selectForEditing = True
                    End If
                End If
            End If
        End If

        GartaniaTreeNodeWatcher.Instance.RefreshChildren(
                                            2,
                                            NodeType.DocumentFlowFolder,
                                            TaskListTree,
                                            True,
                                            NodeKind.Managed,
                                            selectForEditing)

    End Sub


    ''' <summary>
    ''' One handler serves three buttons and tells them apart by comparing the sender reference. It
    ''' acts only when the current Notification refers to a Document row with a positive
    ''' ReferenceId; in every other case the click does nothing.
    ''' </summary>
    Private Sub TaskAttachedDocumentButtonItemClickHandles(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    TaskLocateDocumentButtonItem.Click, TaskShowRelatedDocumentPropertiesButtonItem.Click, TaskShowRelatedDocumentButtonItem.Click

        If Notification IsNot Nothing Then
            If Notification.ReferenceTableId = TableId.Document AndAlso Notification.ReferenceId > 0 Then
                If sender Is TaskLocateDocumentButtonItem Then
                    ' Locating needs no loaded document. The notification id, the document id as
                    ' reference and the notification subject as display text are passed straight
                    ' to Runtime.
                    Call New Menu.ContextMenu.Runtime(Job.LocateDocument, Notification.NotificationId, NodeType.Document,
                                                      TreeType.None, Notification.ReferenceId, Nothing, , Notification.Subject).Execute()
                ElseIf sender Is TaskShowRelatedDocumentPropertiesButtonItem Then
                    ' The document is loaded with all seven flags False before its properties are
                    ' shown, so an unloadable document produces a message instead of a Runtime
                    ' call. Its Title is used both as the name and as the last argument.
                    Dim relatedDocument As Fundamentals.Model.Document = Fundamentals.Model.Document.LoadById(My.MyApplication.Provider, Notification.ReferenceId,
                                                                        False, False, False, False, False, False, False)
                    If relatedDocument Is Nothing Then
                        MsgBox(Label.GetLabel("@General_DocumentCannotBeRetrieved"), MsgBoxStyle.Exclamation,
                               "GartaNia")
                        Exit Sub
                    End If
                    Call New Menu.ContextMenu.Runtime(Job.ShowRelatedDocumentProperties, Notification.NotificationId,
                                                      NodeType.Document,
                                                      Notification.ReferenceId, Nothing, Nothing, ActionModel.Action.OpenerType.Menu, Nothing, , relatedDocument.Title, 0, relatedDocument.Title).Execute()
                ElseIf sender Is TaskShowRelatedDocumentButtonItem Then
                    ' The Try covers store validation, loading and the action's Execute, so a
                    ' ServerException from any of these reaches the handler below.
                    Try
                        ' The document store is validated only when it has not been validated yet.
                        ' If validation fails, the click ends without a message.
                        If Not My.Application.IsDirectoryValidated Then
                            If Not My.Application.ValidateDocumentStore() Then Exit Sub
                        End If
                        Dim relatedDocument As Fundamentals.Model.Document = Fundamentals.Model.Document.LoadById(My.MyApplication.Provider, Notification.ReferenceId,
                                                                            False, False, False, False, False, False, False)
                        If relatedDocument Is Nothing Then
                            MsgBox(Label.GetLabel("@General_DocumentCannotBeRetrieved"), MsgBoxStyle.Exclamation,
                                   "GartaNia")
                            Exit Sub
                        End If
                        ' This action is built by setting properties instead of through Runtime.
                        ' Id holds the notification while ParentId holds the document id, with no
                        ' parent type.
                        Dim taskAction As ActionBase = New NotificationAction
                        taskAction.Job = Job.ShowRelatedDocument
                        taskAction.Tree = TaskListTree
                        taskAction.Explorer = Me.CurrentExplorer
                        taskAction.OpenerType = ActionModel.Action.OpenerType.Menu
                        taskAction.Id = Notification.NotificationId
                        taskAction.Type = NodeType.Document
                        taskAction.Name = relatedDocument.Title
                        taskAction.ParentId = Notification.ReferenceId
                        taskAction.ParentType = NodeType.None
                        Call New ActionModel.Action(taskAction).Execute()
                    Catch ex As ServerException
                        ' Only CannotFindDocumentException becomes a user message. Any other
                        ' server exception type is rethrown with Throw, which keeps the original
                        ' stack.
                        Select Case ex.ServerException.ExceptionType
                            Case "CannotFindDocumentException"
                                MsgBox(Label.GetLabel("@Document_NeitherDraftNorPublishedVersionAvail"), MsgBoxStyle.OkOnly, Label.GetLabel("@General_ConflictWithDoc"))
                            Case Else
                                Throw
                        End Select
                    End Try
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' File counterpart of the document handler, for two buttons, which runs only when the
    ''' Notification refers to a File row with a positive ReferenceId. Its properties call passes
    ''' TaskList where the document version passes Nothing.
    ''' </summary>
    Private Sub TaskAttachedFileButtonItemClickHandles(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    TaskLocateFileButtonItem.Click, TaskShowRelatedFilePropertiesButtonItem.Click

        If Notification IsNot Nothing Then
            If Notification.ReferenceTableId = TableId.File AndAlso Notification.ReferenceId > 0 Then
                If sender Is TaskLocateFileButtonItem Then
                    Call New Menu.ContextMenu.Runtime(Job.LocateFile, Notification.NotificationId, NodeType.File,
                                                      TreeType.None, Notification.ReferenceId, , , Notification.Subject).Execute()
                ElseIf sender Is TaskShowRelatedFilePropertiesButtonItem Then
                    ' The file is loaded with its third and fourth flags True. If it cannot be
                    ' loaded, a message is shown and the properties window is not opened.
                    Dim relatedFile As Fundamentals.Model.File = Fundamentals.Model.File.LoadById(My.MyApplication.Provider, Notification.ReferenceId,
                                                            False, False, True, True, False, False)
                    If relatedFile Is Nothing Then
                        MsgBox(Label.GetLabel("@General_FileCannotBeRetrieved"), MsgBoxStyle.Exclamation,
                               "GartaNia")
                        Exit Sub
                    End If
                    Call New Menu.ContextMenu.Runtime(Job.ShowRelatedFileProperties, Notification.NotificationId,
                                                      NodeType.File,
                                                      Notification.ReferenceId, Nothing, TaskList, ActionModel.Action.OpenerType.Menu, Nothing, , relatedFile.Title, 0, relatedFile.Title).Execute()
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Click handler for the buttons in the TaskAddGeneralButtonItem submenu. The user first picks
    ''' a target in NotificationTreeSelect, and cancelling creates nothing. The task is added with
    ''' Id 0 and NodeType.None, using the picked node's Id as parent. Afterwards the selected
    ''' notification folder's label and colour are refreshed.
    ''' </summary>
    Private Sub AddGeneralTaskClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If TypeOf sender Is ButtonItem Then
            Dim selectForm As New NotificationTreeSelect
            If selectForm.ShowDialog() = Windows.Forms.DialogResult.OK Then

                ' Tag must hold a TaskType, as RefreshTaskTypeButtons sets it; any other tag makes
                ' CType throw.
                Dim selectedTaskType As TaskType = CType(CType(sender, ButtonItem).Tag, TaskType)
                Call New Menu.ContextMenu.Runtime(Job.AddTask, 0, NodeType.None, TreeType.None, selectForm.TargetNode.Id,,,,
                                                  selectedTaskType.TaskTypeId).Execute()

                If TaskListTree.SelectedNode IsNot Nothing AndAlso TypeOf TaskListTree.SelectedNode.Tag Is NotificationFolderNode Then
                    Dim folderNode = CType(TaskListTree.SelectedNode.Tag, NotificationFolderNode)
                    Me.RefreshNotificationCountForNode(folderNode)
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Finds the item the new task attaches to by testing sources in this order: focused OU tree
    ''' selection, OU explorer or hierarchy item explorer, daily mail explorer, media explorer,
    ''' start page recent file, recent document, and focused search grid. The first source that
    ''' matches creates the task, and if none matches no task is created.
    ''' </summary>
    Private Sub AddTaskClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If TypeOf sender Is ButtonItem Then
            Dim selectedTaskType As TaskType = CType(CType(sender, ButtonItem).Tag, TaskType)

            If OUTree IsNot Nothing AndAlso OUTree.Focused AndAlso OUTree.SelectedNode IsNot Nothing Then
                ' The CType assumes every node tag in OUTree is a NodeBase. The parent passed on
                ' is selectedNodeBase.Parent.
                Dim selectedNodeBase As NodeBase = CType(OUTree.SelectedNode.Tag, NodeBase)
                Call New Menu.ContextMenu.Runtime(Job.AddTask, selectedNodeBase.Id, selectedNodeBase.NodeType, TreeType.OrganizationUnit,
                                                  selectedNodeBase.Parent,,,, selectedTaskType.TaskTypeId).Execute()
                Exit Sub
            End If

            ' If the OU explorer is visible but OUItem is Nothing, control falls through to the
            ' later sources instead of exiting.
            If (CurrentOUTreeExplorer IsNot Nothing AndAlso CurrentOUTreeExplorer.Visible) OrElse IsHierarchyItemExplorerSelected _
              Then
                If OUItem IsNot Nothing Then
                    Call New Menu.ContextMenu.Runtime(Job.AddTask, OUItem.Id, OUItem.Type, TreeType.OrganizationUnit,
                                                      OUItem.ParentId,,,, selectedTaskType.TaskTypeId).Execute()
                    Exit Sub
                End If
            End If

            If DailyMailExplorer IsNot Nothing AndAlso DailyMailExplorer.Visible AndAlso OUItem IsNot Nothing Then
                Call New Menu.ContextMenu.Runtime(Job.AddTask, OUItem.Id, OUItem.Type, TreeType.OrganizationUnit,
                                                  OUItem.ParentId,,,, selectedTaskType.TaskTypeId).Execute()
                Exit Sub
            End If

            If IsMediaExplorerSelected() Then
                ' The item comes from the media explorer's selected control, not from OUItem, so
                ' SelectedControl must be set whenever IsMediaExplorerSelected is true.
                Call New Menu.ContextMenu.Runtime(Job.AddTask, Me.MediaExplorer.SelectedControl.OUItem.Id,
                                                  Me.MediaExplorer.SelectedControl.OUItem.Type, TreeType.OrganizationUnit,
                                                  Me.MediaExplorer.SelectedControl.OUItem.ParentId,,,,
                                                  selectedTaskType.TaskTypeId).Execute()
                Exit Sub
            End If

            ' The recent file, recent document and search grid branches exclude each other. An
            ' active recent list with no selected entry creates nothing and does not go on to the
            ' search grid.
            If StartUpPage IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedFile.IsActive Then
                Dim recentFile As MostRecentlyUsedFile = StartUpPage.MostRecentlyUsedFile.SelectedFile
                If recentFile IsNot Nothing Then
                    Call New Menu.ContextMenu.Runtime(Job.AddTask, recentFile.RecordId, NodeType.File, TreeType.OrganizationUnit,
                                                      recentFile.ParentId,,,, selectedTaskType.TaskTypeId).Execute()
                End If

            ElseIf StartUpPage IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument.IsActive Then
                Dim recentDocument As MostRecentlyUsedDocument = StartUpPage.MostRecentlyUsedDocument.SelectedDocument
                If recentDocument IsNot Nothing Then
                    Call New Menu.ContextMenu.Runtime(Job.AddTask, recentDocument.RecordId, NodeType.Document,
                                                      TreeType.OrganizationUnit, recentDocument.ParentId,,,,
                                                      selectedTaskType.TaskTypeId).Execute()
                End If

            ElseIf _ListSearchResults IsNot Nothing AndAlso _ListSearchResults.GridIsFocused And
              OUItem IsNot Nothing Then
                ' The search result path reuses OUItem, the same context the OU and daily mail
                ' branches use, and runs only while the results grid has focus.
                Call New Menu.ContextMenu.Runtime(Job.AddTask, OUItem.Id, OUItem.Type, TreeType.OrganizationUnit,
                                                  OUItem.ParentId,,,, selectedTaskType.TaskTypeId).Execute()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the TaskAddGeneralButtonItem submenu from TaskType.LoadAll. The submenu is cleared
    ''' first, so repeated calls replace the entries instead of adding to them, and a Nothing result
    ''' leaves it empty. Each button's Tag holds its TaskType, which the click handlers read back.
    ''' </summary>
    Private Sub RefreshTaskTypeButtons()
        Dim taskTypes As GartaNiaObjectList(Of TaskType)
        Dim TaskTypeB As TaskType
        Dim TaskTypeButtonItem As ButtonItem
        taskTypes = TaskType.LoadAll(My.MyApplication.Provider)
        Me.TaskAddGeneralButtonItem.SubItems().Clear()
        If taskTypes IsNot Nothing Then
            For Each TaskTypeB In taskTypes
                TaskTypeButtonItem = New ButtonItem
                TaskTypeButtonItem.Tag = TaskTypeB
                TaskTypeButtonItem.Text = TaskTypeB.Name
                Me.TaskAddGeneralButtonItem.SubItems().Add(TaskTypeButtonItem)
                ' Each rebuilt button is wired to AddGeneralTaskClick, so every entry in the
                ' submenu goes through the NotificationTreeSelect target picker.
                AddHandler TaskTypeButtonItem.Click, AddressOf AddGeneralTaskClick
            Next
            For Each TaskTypeB In taskTypes
                TaskTypeButtonItem = New ButtonItem
                TaskTypeButtonItem.Tag = TaskTypeB
                TaskTypeButtonItem.Text = TaskTypeB.Name
                AddHandler TaskTypeButtonItem.Click, AddressOf AddTaskClick
            Next
        End If
    End Sub

End Class


End Namespace
