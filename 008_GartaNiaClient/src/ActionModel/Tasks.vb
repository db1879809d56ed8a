' The task jobs of the main window (a new task on a node, a task's form, a task list made or renamed)
' and the form of a task, written from their callers in this part (GartaNiaExplorer.StyleAndTaskList/.TaskButtons/.TaskRefresh.vb, the
' task buttons, grids and the task list tree); tasks and task lists are made, loaded and saved through
' the model of 009.
Namespace ActionModel

    Partial Public Class TaskListAction

        ''' <summary>
        ''' AddTask makes a task of the task type in Value on the node Id/Type (a document or a file; with
        ''' type None, the item chosen for it in NotificationTreeSelect, whose id is ParentId) and opens
        ''' its form; EditTask and Task_Edit open the form of the task Id. OK when the task was saved;
        ''' ActionId then holds its id.
        ''' </summary>
        Protected Overrides Function ExecuteJob() As DialogResult
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            Dim task As Fundamentals.Model.Notification.Notification
            Select Case Job
                Case Fundamentals.Enums.Job.AddTask
                    Dim newTask As Fundamentals.Model.Notification.TaskNotification = CType(Fundamentals.Model.Notification.Notification.Create(provider, Fundamentals.Model.Notification.Notification.NotificationType.TaskNotification), Fundamentals.Model.Notification.TaskNotification)
                    If TypeOf Value Is Integer Then newTask.TaskTypeId = CInt(Value)
                    newTask.StartDate = Date.UtcNow
                    newTask.DueDate = Date.UtcNow.Date.AddDays(7)
                    newTask.Priority = Fundamentals.Model.Notification.Notification.PriorityType.Normal
                    If Type = Fundamentals.Enums.NodeType.None AndAlso UserInterface.Forms.NotificationTreeSelect.LastTarget?.Id = ParentId Then Id = ParentId : Type = UserInterface.Forms.NotificationTreeSelect.LastTarget.NodeType
                    If Type = Fundamentals.Enums.NodeType.Document OrElse Type = Fundamentals.Enums.NodeType.File Then
                        newTask.ReferenceTableId = If(Type = Fundamentals.Enums.NodeType.Document, Fundamentals.Enums.TableId.Document, Fundamentals.Enums.TableId.File)
                        newTask.ReferenceId = Id
                    End If
                    task = newTask
                Case Fundamentals.Enums.Job.EditTask, Fundamentals.Enums.Job.Task_Edit
                    task = Fundamentals.Model.Notification.Notification.LoadById(provider, Id)
                Case Fundamentals.Enums.Job.CreateNewNoteObject, Fundamentals.Enums.Job.EditTaskList
                    Return SaveTaskList(provider)
                Case Else
                    Return DialogResult.Cancel
            End Select
            If task Is Nothing Then Return DialogResult.Cancel
            Using field As New UserInterface.Task.TaskEditField(task)
                Dim result As DialogResult = CommonFunctions.OpenGartaniaObjectDocument(field.Key, field, Client.Label.GetLabel("@Task_Task"))
                If result = DialogResult.OK Then
                    ActionId = task.NotificationId
                    If TypeOf Explorer Is UserInterface.Task.TaskExplorer Then DirectCast(Explorer, UserInterface.Task.TaskExplorer).RefreshTaskList()
                    If TypeOf Explorer Is UserInterface.Task.NotificationExplorer Then DirectCast(Explorer, UserInterface.Task.NotificationExplorer).RefreshList()
                End If
                Return result
            End Using
        End Function

        ''' <summary>
        ''' CreateNewNoteObject makes a task list under the tree's node Id/Type (its first root),
        ''' EditTaskList renames the task list Id: the name asked with the client's name dialog (one
        ''' another list has is refused with the client's message), the list saved, and the task lists
        ''' of the tree loaded again with it selected. OK when saved; ActionId then holds its id.
        ''' </summary>
        Private Function SaveTaskList(provider As Fundamentals.Model.Provider) As DialogResult
            Dim list As Fundamentals.Model.Notification.TaskList = If(Job = Fundamentals.Enums.Job.CreateNewNoteObject, Fundamentals.Model.Notification.TaskList.Create(provider), Fundamentals.Model.Notification.TaskList.LoadById(provider, Id))
            If list Is Nothing Then Return DialogResult.Cancel
            Dim name As String = UserInterface.Contact.NameDialog.AskFreeName(TryCast(Owner, Form), Client.Label.GetLabel("@TaskListNode_Tasklists"), list.Name, Function(n) Fundamentals.Model.Notification.TaskList.CheckName(provider, list.TaskListId, n))
            If name Is Nothing Then Return DialogResult.Cancel
            list.Name = name
            ActionId = list.Save()
            Dim taskListTree As UI.GartaniaTreeView.TaskListTree = TryCast(Tree, UI.GartaniaTreeView.TaskListTree)
            Dim node As DevComponents.AdvTree.Node = taskListTree?.FindNode(taskListTree.Nodes, Function(m) m.Id = Id AndAlso m.NodeType = Type, 1)
            Dim parent As DevComponents.AdvTree.Node = If(Job = Fundamentals.Enums.Job.CreateNewNoteObject, node, node?.Parent)
            If parent IsNot Nothing Then
                taskListTree.LoadChildNodes(parent)
                parent.Expand()
                taskListTree.SelectedNode = taskListTree.FindNode(parent.Nodes, Function(m) m.NodeType = Fundamentals.Enums.NodeType.TaskList AndAlso m.Id = ActionId, 0)
            End If
            Return DialogResult.OK
        End Function
    End Class

End Namespace

Namespace UserInterface.Task

    ''' <summary>
    ''' The form of a task: its subject, who it is assigned to, its due date, status and text.
    ''' Saving writes the task; a completed task is fulfilled and finished now.
    ''' </summary>
    Public Class TaskEditField
        Inherits BaseClasses.GartaNiaObjectDocumentBase

        Private ReadOnly _SubjectBox As New TextBox() With {.Dock = DockStyle.Top, .MaxLength = Fundamentals.Model.Notification.Notification.SubjectMaxLength}
        Private ReadOnly _AssignedToBox As New ComboBox() With {.Dock = DockStyle.Top, .DropDownStyle = ComboBoxStyle.DropDownList, .DisplayMember = "UserName"}
        Private ReadOnly _DueDatePicker As New DateTimePicker() With {.Dock = DockStyle.Top}
        Private ReadOnly _StatusBox As New ComboBox() With {.Dock = DockStyle.Top, .DropDownStyle = ComboBoxStyle.DropDownList}
        Private ReadOnly _TextBox As New TextBox() With {.Dock = DockStyle.Fill, .Multiline = True}

        Public Sub New(task As Fundamentals.Model.Notification.Notification)
            Me.Task = task
            ObjectData = task
            Key = "Task_" & If(task.NotificationId > 0, task.NotificationId.ToString(), Guid.NewGuid().ToString())
            Size = New Size(480, 360)
            Dim saveButton As New Button() With {.Dock = DockStyle.Bottom, .Text = Client.Label.GetLabel("@General_Save")}
            Controls.Add(_TextBox)
            AddLabel("@General_Description")
            Controls.Add(_StatusBox)
            AddLabel("@General_Status")
            Controls.Add(_DueDatePicker)
            AddLabel("@General_DueDate")
            Controls.Add(_AssignedToBox)
            AddLabel("@Task_AssignedTo")
            Controls.Add(_SubjectBox)
            AddLabel("@General_Subject")
            Controls.Add(saveButton)
            ' Docked last, so the base's title panel (docked at the top) does not cover the text's first lines.
            _TextBox.BringToFront()

            ' No one (an empty entry) or one of the users.
            _AssignedToBox.Items.Add(String.Empty)
            For Each user As Fundamentals.Model.Users.User In If(Fundamentals.Model.Users.User.LoadAll(Provider), New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Users.User))
                _AssignedToBox.Items.Add(user)
            Next
            For Each status As Fundamentals.Model.Notification.Notification.StatusType In [Enum].GetValues(GetType(Fundamentals.Model.Notification.Notification.StatusType))
                _StatusBox.Items.Add(status)
            Next

            _SubjectBox.Text = task.Subject
            _TextBox.Text = task.Text
            Dim taskItem As Fundamentals.Model.Notification.TaskNotification = TryCast(task, Fundamentals.Model.Notification.TaskNotification)
            If taskItem IsNot Nothing Then
                _AssignedToBox.SelectedItem = _AssignedToBox.Items.OfType(Of Fundamentals.Model.Users.User)().FirstOrDefault(Function(u) u.UserId = taskItem.AssignedToId)
                If _AssignedToBox.SelectedIndex < 0 Then _AssignedToBox.SelectedIndex = 0
                If taskItem.DueDate > Date.MinValue Then _DueDatePicker.Value = taskItem.DueDate.ToLocalTime()
                _StatusBox.SelectedItem = taskItem.Status
            End If
            AddHandler saveButton.Click, Sub(sender As Object, e As EventArgs) SaveAndClose()
        End Sub

        Public ReadOnly Property Task As Fundamentals.Model.Notification.Notification

        Private Sub AddLabel(labelKey As String)
            Controls.Add(New System.Windows.Forms.Label() With {.Dock = DockStyle.Top, .Text = Client.Label.GetLabel(labelKey)})
        End Sub

        Protected Overrides Function ObjectIsInDatabase() As Boolean
            Return Task.NotificationId > 0
        End Function

        ''' <summary>A task without a subject is not saved: the subject box says it must be filled in.</summary>
        Public Overrides Function ValidateAndSave() As Boolean
            If IsReadOnly Then Return False
            If String.IsNullOrWhiteSpace(_SubjectBox.Text) Then
                DocumentBaseErrorProvider.SetError(_SubjectBox, Client.Label.GetLabel("@General_TaskSubjectMustBeFilledIn"))
                IsValidated = False
                Return False
            End If
            DocumentBaseErrorProvider.SetError(_SubjectBox, String.Empty)
            Task.Subject = _SubjectBox.Text.Trim()
            Task.Text = _TextBox.Text
            Dim taskItem As Fundamentals.Model.Notification.TaskNotification = TryCast(Task, Fundamentals.Model.Notification.TaskNotification)
            If taskItem IsNot Nothing Then
                Dim assignedTo As Fundamentals.Model.Users.User = TryCast(_AssignedToBox.SelectedItem, Fundamentals.Model.Users.User)
                taskItem.AssignedToId = If(assignedTo Is Nothing, 0, assignedTo.UserId)
                taskItem.DueDate = _DueDatePicker.Value.Date.ToUniversalTime()
                Dim status As Fundamentals.Model.Notification.Notification.StatusType = If(_StatusBox.SelectedItem Is Nothing, Fundamentals.Model.Notification.Notification.StatusType.NotStarted, CType(_StatusBox.SelectedItem, Fundamentals.Model.Notification.Notification.StatusType))
                If status = Fundamentals.Model.Notification.Notification.StatusType.Completed AndAlso taskItem.Status <> status Then
                    taskItem.Fulfilled = 100
                    taskItem.FinishDate = Date.UtcNow
                End If
                taskItem.Status = status
            End If
            Task.Save()
            IsValidated = True
            AfterSaveSuccess()
            Return True
        End Function
    End Class

End Namespace
