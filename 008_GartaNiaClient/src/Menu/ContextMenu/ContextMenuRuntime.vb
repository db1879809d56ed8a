' The runner of the jobs that the context menus (and the windows that offer the same jobs) start,
' written from its callers in this part.
Namespace Menu.ContextMenu
    ''' <summary>
    ''' Runs a job on the object id/nodeType: Execute hands it to the action of that kind of object
    ''' (document, file, file folder, task list, ...), as New Action(action).Execute does. The further
    ''' arguments the callers give (the tree type, the parent id and type, the explorer, who started
    ''' the job, ...) are taken by their type; a number after the parent id goes to the action's Value.
    ''' </summary>
    Public Class Runtime
        Private ReadOnly _Job As Fundamentals.Enums.Job
        Private ReadOnly _Id As Integer
        Private ReadOnly _NodeType As Fundamentals.Enums.NodeType
        Private ReadOnly _Arguments As Object()

        Public Sub New(job As Fundamentals.Enums.Job, id As Integer, nodeType As Fundamentals.Enums.NodeType,
                       Optional a1 As Object = Nothing, Optional a2 As Object = Nothing, Optional a3 As Object = Nothing, Optional a4 As Object = Nothing, Optional a5 As Object = Nothing, Optional a6 As Object = Nothing, Optional a7 As Object = Nothing, Optional a8 As Object = Nothing, Optional a9 As Object = Nothing, Optional a10 As Object = Nothing, Optional a11 As Object = Nothing, Optional a12 As Object = Nothing, Optional a13 As Object = Nothing, Optional a14 As Object = Nothing, Optional a15 As Object = Nothing, Optional a16 As Object = Nothing, Optional a17 As Object = Nothing)
            _Job = job
            _Id = id
            _NodeType = nodeType
            _Arguments = New Object() {a1, a2, a3, a4, a5, a6, a7, a8, a9, a10, a11, a12, a13, a14, a15, a16, a17}
        End Sub

        ''' <summary>The action that runs jobs on objects of the node type.</summary>
        Private Function CreateAction() As ActionModel.ActionBase
            ' The task jobs run on a task (or make one on the node) whatever the node type.
            Select Case _Job
                Case Fundamentals.Enums.Job.AddTask, Fundamentals.Enums.Job.EditTask, Fundamentals.Enums.Job.Task_Edit
                    Return New ActionModel.TaskListAction()
            End Select
            Select Case _NodeType
                Case Fundamentals.Enums.NodeType.Document : Return New ActionModel.DocumentAction()
                Case Fundamentals.Enums.NodeType.File : Return New ActionModel.FileAction()
                Case Fundamentals.Enums.NodeType.FileFolder : Return New ActionModel.FileFolderAction()
                Case Fundamentals.Enums.NodeType.OU : Return New ActionModel.OUAction()
                Case Fundamentals.Enums.NodeType.OUFolder : Return New ActionModel.OUFolderAction()
                Case Fundamentals.Enums.NodeType.Task : Return New ActionModel.TaskListAction()
                Case Else : Return New ActionModel.ActionBase()
            End Select
        End Function

        Public Function Execute() As DialogResult
            Dim action As ActionModel.ActionBase = CreateAction()
            action.Job = _Job
            action.Id = _Id
            action.Type = _NodeType
            action.OpenerType = ActionModel.Action.OpenerType.ContextMenu
            Dim parentIdTaken As Boolean = False
            For Each argument As Object In _Arguments
                If argument Is Nothing Then Continue For
                If TypeOf argument Is ActionModel.Action.OpenerType Then
                    action.OpenerType = DirectCast(argument, ActionModel.Action.OpenerType)
                ElseIf TypeOf argument Is Integer AndAlso Not parentIdTaken Then
                    action.ParentId = CInt(argument)
                    parentIdTaken = True
                ElseIf TypeOf argument Is Integer AndAlso action.Value Is Nothing Then
                    ' A further number (the task type of a new task ...).
                    action.Value = argument
                ElseIf TypeOf argument Is Fundamentals.Enums.NodeType AndAlso action.ParentType = Fundamentals.Enums.NodeType.None Then
                    action.ParentType = DirectCast(argument, Fundamentals.Enums.NodeType)
                ElseIf TypeOf argument Is String AndAlso String.IsNullOrEmpty(action.Name) Then
                    action.Name = CStr(argument)
                ElseIf TypeOf argument Is DevComponents.AdvTree.AdvTree Then
                    action.Tree = DirectCast(argument, Control)
                ElseIf TypeOf argument Is Control AndAlso action.Explorer Is Nothing Then
                    action.Explorer = DirectCast(argument, Control)
                End If
            Next
            Return New ActionModel.Action(action).Execute()
        End Function
    End Class
End Namespace
