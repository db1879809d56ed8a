' The task views of the main window (the tasks of a task list, the notification and document flow
' folders), written from their callers in this part; tasks are loaded and saved through the provider.
Namespace UserInterface.Task

    ''' <summary>
    ''' The status filter of a task list (all, completed, overdue ...).
    ''' </summary>
    Public Class TaskFilterControl
        Inherits UserControl

        ''' <summary>Raised when the user picks another filter.</summary>
        Public Event FilterChanged As EventHandler

        Private ReadOnly _Combo As New ComboBox() With {.Dock = DockStyle.Fill, .DropDownStyle = ComboBoxStyle.DropDownList}

        Public Sub New()
            Height = 24
            For Each value As Fundamentals.Model.Notification.Notification.FilterType In [Enum].GetValues(GetType(Fundamentals.Model.Notification.Notification.FilterType))
                _Combo.Items.Add(value)
            Next
            _Combo.SelectedItem = Fundamentals.Model.Notification.Notification.FilterType.All
            Controls.Add(_Combo)
            AddHandler _Combo.SelectionChangeCommitted, Sub(sender As Object, e As EventArgs) RaiseEvent FilterChanged(Me, EventArgs.Empty)
        End Sub

        Public ReadOnly Property Filter As Fundamentals.Model.Notification.Notification.FilterType
            Get
                Return If(_Combo.SelectedItem Is Nothing, Fundamentals.Model.Notification.Notification.FilterType.All, CType(_Combo.SelectedItem, Fundamentals.Model.Notification.Notification.FilterType))
            End Get
        End Property

        ''' <summary>Shows filter as the chosen one.</summary>
        Public Sub FillFilter(filter As Fundamentals.Model.Notification.Notification.FilterType)
            _Combo.SelectedItem = filter
        End Sub
    End Class

    ''' <summary>
    ''' A grid of notifications (tasks) with the selection members the main window uses.
    ''' </summary>
    Public Class NotificationGridExplorer
        Inherits BaseClasses.ItemGridExplorer(Of Fundamentals.Model.Notification.Notification)

        Public Sub New()
            AddColumn("Subject", "@General_Subject", True)
        End Sub

        Public ReadOnly Property TaskItem As Fundamentals.Model.Notification.Notification
            Get
                Return SelectedItem
            End Get
        End Property

        Public Function SelectedTasksCount() As Integer
            Return SelectedRowsCount
        End Function

        ''' <summary>Tasks may be deleted when at least one is selected.</summary>
        Public ReadOnly Property CanDeleteSelection As Boolean
            Get
                Return SelectedRowsCount > 0
            End Get
        End Property

        Public ReadOnly Property CanMoveSelection As Boolean
            Get
                Return SelectedRowsCount > 0
            End Get
        End Property

        Public Function SelectNotificationById(notificationId As Integer) As Boolean
            Return SelectWhere(Function(n) n.NotificationId = notificationId)
        End Function
    End Class

    Partial Public Class TaskExplorer

        Public Event GridSelectionChanged(item As Fundamentals.Model.Notification.Notification, node As DevComponents.AdvTree.Node)
        Public Event GridDoubleClick(explorer As BaseClasses.ExplorerBase, item As Fundamentals.Model.Notification.Notification)

        Private ReadOnly _Tasks As New NotificationGridExplorer() With {.Dock = DockStyle.Fill}
        Public ReadOnly TaskFilter As New TaskFilterControl() With {.Dock = DockStyle.Top}
        Private _RefreshManager As General.ExecutingManager

        Public Sub New(taskListTree As UI.GartaniaTreeView.TaskListTree)
            Me.TaskListTree = taskListTree
            Controls.Add(_Tasks)
            Controls.Add(TaskFilter)
            AddHandler TaskFilter.FilterChanged, Sub(sender As Object, e As EventArgs) RefreshTaskList()
            AddHandler _Tasks.MainGrid.SelectionChanged, Sub(sender As Object, e As EventArgs) If NeedRaiseEvents Then RaiseEvent GridSelectionChanged(TaskItem, TaskListNode)
            AddHandler _Tasks.MainGrid.CellDoubleClick, Sub(sender As Object, e As DataGridViewCellEventArgs) If e.RowIndex >= 0 Then RaiseEvent GridDoubleClick(Me, TaskItem)
        End Sub

        Private ReadOnly Property NeedRaiseEvents As Boolean
            Get
                Return _RefreshManager Is Nothing OrElse _RefreshManager.IsDisposed
            End Get
        End Property

        ''' <summary>The task tree whose selected task list is shown.</summary>
        Public Property TaskListTree As UI.GartaniaTreeView.TaskListTree

        ''' <summary>The tree node of the task list shown (the selected node of the task tree).</summary>
        Public ReadOnly Property TaskListNode As DevComponents.AdvTree.Node
            Get
                Return TaskListTree?.SelectedNode
            End Get
        End Property

        ''' <summary>When True, the next refresh selects the moved tasks again.</summary>
        Public Property NeedSetMovedTasksSelected As Boolean

        Public ReadOnly Property TaskDataGridView As BaseClasses.ExplorerDataGridView
            Get
                Return _Tasks.MainGrid
            End Get
        End Property

        Public ReadOnly Property TaskItem As Fundamentals.Model.Notification.Notification
            Get
                Return _Tasks.TaskItem
            End Get
        End Property

        Public ReadOnly Property SelectedTasksCount As Integer
            Get
                Return _Tasks.SelectedTasksCount()
            End Get
        End Property

        Public ReadOnly Property CanDeleteSelection As Boolean
            Get
                Return _Tasks.CanDeleteSelection
            End Get
        End Property

        Public Overrides ReadOnly Property SelectedObject As Object
            Get
                Return TaskItem
            End Get
        End Property

        ''' <summary>While manager is alive the explorer raises no selection events.</summary>
        Public Sub SetRefreshExplorerManager(manager As General.ExecutingManager)
            _RefreshManager = manager
        End Sub

        ''' <summary>The id of the task list whose tasks are listed (the selected task list node).</summary>
        Private ReadOnly Property TaskListId As Integer
            Get
                Dim model As Fundamentals.Model.Nodes.NodeBase = TryCast(TaskListNode?.Tag, Fundamentals.Model.Nodes.NodeBase)
                Return If(TypeOf model Is Fundamentals.Model.Nodes.TaskListNode, model.Id, 0)
            End Get
        End Property

        ''' <summary>Lists the tasks of the task list again, with the chosen filter.</summary>
        Public Sub RefreshTaskList()
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            If provider Is Nothing Then Return
            Dim selectedIds As List(Of Integer) = _Tasks.SelectedItems.Select(Function(n) n.NotificationId).ToList()
            _Tasks.SetItems(Fundamentals.Model.Notification.Notification.LoadAllByList(provider, TaskListId, Fundamentals.Model.Notification.Notification.NotificationType.TaskNotification,
                                                                                      TaskFilter.Filter, Fundamentals.Enums.TableId.None, 0))
            If NeedSetMovedTasksSelected OrElse selectedIds.Count > 0 Then
                For Each id As Integer In selectedIds
                    _Tasks.SelectNotificationById(id)
                Next
                NeedSetMovedTasksSelected = False
            End If
        End Sub

        ''' <summary>Moves the task to the task list target.</summary>
        Public Sub MoveItem(target As Fundamentals.Model.Nodes.NodeBase, dragged As Fundamentals.Model.Notification.Notification)
            If target Is Nothing OrElse dragged Is Nothing Then Return
            dragged.TaskListId = target.Id
            dragged.Save()
            RefreshTaskList()
        End Sub

        ''' <summary>Moves the selected tasks to the task list with id targetId.</summary>
        Public Sub MoveSelectedItems(targetId As Integer)
            For Each task As Fundamentals.Model.Notification.Notification In _Tasks.SelectedItems
                task.TaskListId = targetId
                task.Save()
            Next
            RefreshTaskList()
        End Sub

        ''' <summary>Selects the task folder of the given document flow folder type; False when not listed.</summary>
        Public Function FindAndLocateFolderByFolderTypes(folderType As Fundamentals.Model.Notification.DocumentFlowFolder.FolderTypes) As Boolean
            Return LocateFolder(Function(m) TypeOf m Is Fundamentals.Model.Nodes.DocumentFlowFolderNode AndAlso m.Id = CInt(folderType))
        End Function

        Public Function FindAndLocateFolderByFolderTypes(folderType As Fundamentals.Model.Notification.NotificationFolder.FolderTypes) As Boolean
            Return LocateFolder(Function(m) TypeOf m Is Fundamentals.Model.Nodes.NotificationFolderNode AndAlso m.Id = CInt(folderType))
        End Function

        Private Function LocateFolder(match As Func(Of Fundamentals.Model.Nodes.NodeBase, Boolean)) As Boolean
            Dim tree As UI.GartaniaTreeView.GartaniaTreeView = TaskListTree
            If tree Is Nothing Then Return False
            Dim found As DevComponents.AdvTree.Node = tree.FindNode(tree.Nodes, match, 3)
            If found Is Nothing Then Return False
            tree.SelectedNode = found
            Return True
        End Function

        Public Overrides Sub FocusGrid()
            _Tasks.FocusGrid()
        End Sub
    End Class

    ''' <summary>
    ''' Lists the tasks of a notification folder (assigned to me, by me ...).
    ''' </summary>
    Public Class NotificationFolderExplorer
        Inherits NotificationGridExplorer

        Public Property FolderType As Fundamentals.Model.Notification.NotificationFolder.FolderTypes = Fundamentals.Model.Notification.NotificationFolder.FolderTypes.AssignedToMe
        Public Property StatusFilterType As Fundamentals.Model.Notification.Notification.FilterType = Fundamentals.Model.Notification.Notification.FilterType.All
        ''' <summary>The task lists (ids separated by ";") whose tasks are listed; empty for all.</summary>
        Public Property TaskListIdList As String = String.Empty

        Public Sub FillFilter(filter As Fundamentals.Model.Notification.Notification.FilterType, taskListIdList As String)
            StatusFilterType = filter
            Me.TaskListIdList = If(taskListIdList, String.Empty)
        End Sub

        ''' <summary>Loads the tasks of the folder with the status filter.</summary>
        Public Sub RefreshList()
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            If provider Is Nothing Then Return
            Dim lists As HashSet(Of Integer) = New HashSet(Of Integer)(TaskListIdList.Split(";"c).Where(Function(s) IsNumeric(s)).Select(Function(s) CInt(s)))
            Dim tasks As IEnumerable(Of Fundamentals.Model.Notification.Notification) = Fundamentals.Model.Notification.Notification.LoadAllByType(provider, Fundamentals.Model.Notification.Notification.NotificationType.TaskNotification, StatusFilterType, Fundamentals.Enums.TableId.None, 0)
            If lists.Count > 0 Then tasks = tasks.Where(Function(n) lists.Contains(n.TaskListId))
            SetItems(tasks)
        End Sub
    End Class

    ''' <summary>
    ''' Lists the document flows of a document flow folder.
    ''' </summary>
    Public Class DocumentFlowFolderExplorer
        Inherits BaseClasses.ItemGridExplorer(Of Fundamentals.Model.DocumentFlow)

        Public Sub New()
            AddColumn("DocumentFlowId", "@General_Id")
        End Sub

        Public Function SelectedDocumentFlowCount() As Integer
            Return SelectedRowsCount
        End Function

        Public Sub RefreshList()
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            If provider Is Nothing Then Return
            SetItems(Fundamentals.Model.DocumentFlow.LoadAll(provider, Fundamentals.Model.DocumentFlow.FilterType.All, provider.UserId))
        End Sub
    End Class

    Partial Public Class NotificationExplorer

        Public Event GridNotificationSelectionChanged(item As Fundamentals.Model.Notification.Notification, node As DevComponents.AdvTree.Node)
        Public Event GridDocumentFlowSelectionChanged(item As Fundamentals.Model.DocumentFlow, node As DevComponents.AdvTree.Node)
        Public Event GridDoubleClick(explorer As BaseClasses.ExplorerBase, item As Fundamentals.Model.Notification.Notification)
        ''' <summary>Asks the main window to select the tree node of a located task's folder.</summary>
        Public Event SelectTreeEvent(node As Fundamentals.Model.Nodes.NodeBase)

        Public ReadOnly NotificationFolderExplorer As New NotificationFolderExplorer() With {.Dock = DockStyle.Fill}
        Public ReadOnly DocumentFlowFolderExplorer As New DocumentFlowFolderExplorer() With {.Dock = DockStyle.Fill, .Visible = False}

        Public Sub New(taskListTree As UI.GartaniaTreeView.TaskListTree)
            Me.TaskListTree = taskListTree
            Controls.Add(NotificationFolderExplorer)
            Controls.Add(DocumentFlowFolderExplorer)
            AddHandler NotificationFolderExplorer.MainGrid.SelectionChanged, Sub(sender As Object, e As EventArgs) RaiseEvent GridNotificationSelectionChanged(NotificationFolderExplorer.TaskItem, FolderNode)
            AddHandler NotificationFolderExplorer.MainGrid.CellDoubleClick, Sub(sender As Object, e As DataGridViewCellEventArgs) If e.RowIndex >= 0 Then RaiseEvent GridDoubleClick(Me, NotificationFolderExplorer.TaskItem)
            AddHandler DocumentFlowFolderExplorer.MainGrid.SelectionChanged, Sub(sender As Object, e As EventArgs) RaiseEvent GridDocumentFlowSelectionChanged(DocumentFlowFolderExplorer.SelectedItem, FolderNode)
        End Sub

        ''' <summary>The task tree whose selected folder is shown.</summary>
        Public Property TaskListTree As UI.GartaniaTreeView.TaskListTree

        ''' <summary>The tree node of the folder shown (the selected node of the task tree).</summary>
        Public ReadOnly Property FolderNode As DevComponents.AdvTree.Node
            Get
                Return TaskListTree?.SelectedNode
            End Get
        End Property

        ''' <summary>Shows the notification or the document flow list, as the folder node asks.</summary>
        Public Sub UpdateExplorerTypeAfterTreeSelectionChanged()
            Dim isDocumentFlowFolder As Boolean = TypeOf FolderNode?.Tag Is Fundamentals.Model.Nodes.DocumentFlowFolderNode
            DocumentFlowFolderExplorer.Visible = isDocumentFlowFolder
            NotificationFolderExplorer.Visible = Not isDocumentFlowFolder
            RefreshList()
        End Sub

        Public Sub RefreshList()
            If DocumentFlowFolderExplorer.Visible Then
                DocumentFlowFolderExplorer.RefreshList()
            Else
                NotificationFolderExplorer.RefreshList()
            End If
        End Sub

        ''' <summary>Selects the task in the notification list; False when it is not listed.</summary>
        Public Function FindAndLocateTask(task As Fundamentals.Model.Notification.Notification) As Boolean
            If task Is Nothing Then Return False
            If Not NotificationFolderExplorer.Visible Then
                DocumentFlowFolderExplorer.Visible = False
                NotificationFolderExplorer.Visible = True
                NotificationFolderExplorer.RefreshList()
            End If
            Return NotificationFolderExplorer.SelectNotificationById(task.NotificationId)
        End Function

        ''' <summary>Selects the document flow in the document flow list; False when it is not listed.</summary>
        Public Function FindAndLocateDocumentFlow(documentFlow As Fundamentals.Model.DocumentFlow) As Boolean
            If documentFlow Is Nothing Then Return False
            If Not DocumentFlowFolderExplorer.Visible Then
                NotificationFolderExplorer.Visible = False
                DocumentFlowFolderExplorer.Visible = True
                DocumentFlowFolderExplorer.RefreshList()
            End If
            Return DocumentFlowFolderExplorer.SelectWhere(Function(d) d.DocumentFlowId = documentFlow.DocumentFlowId)
        End Function

        Public Overrides ReadOnly Property SelectedObject As Object
            Get
                If DocumentFlowFolderExplorer.Visible Then Return DocumentFlowFolderExplorer.SelectedItem
                Return NotificationFolderExplorer.TaskItem
            End Get
        End Property
    End Class

End Namespace
