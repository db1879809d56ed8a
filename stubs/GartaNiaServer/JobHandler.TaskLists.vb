' Stands in for the task list jobs of the GartaNia application server beside those of JobHandler.Tabs.vb:
' the task lists as the level of the client's task list tree, whether a name is free, and
' whether a list holds tasks. Each answers from the TaskList and TaskNotification records of the data file.
Partial Public Class JobHandler

    Private Const NODETYPE_TASKLIST As String = "48"

    ''' <summary>
    ''' The task list jobs of RunJob's Select.
    ''' </summary>
    Private Function RunTaskListJob(ByVal name As String, ByVal p As Dictionary(Of String, String)) As String
        Select Case name
            Case "TaskList_CheckName"
                ' True when no other list has the name.
                Return (Not _Data.Records("TaskList").Any(Function(l) Attr(l, "taskListId") <> Argument(p, "taskListId") AndAlso String.Equals(Attr(l, "name"), Argument(p, "name"), StringComparison.OrdinalIgnoreCase))).ToString()
            Case "TaskList_InUse"
                ' In use while a task is in the list.
                Return Notifications().Any(Function(n) Attr(n, "taskListId") = Argument(p, "taskListId")).ToString()
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' A level of task lists (nodeType TaskList): every task list, a leaf under the parent asked;
    ''' Nothing when the level asked is not one of task lists.
    ''' </summary>
    Private Function TaskListTreeLevel(ByVal p As Dictionary(Of String, String)) As IEnumerable(Of XElement)
        If Argument(p, "nodeType") <> NODETYPE_TASKLIST Then Return Nothing
        Return _Data.Records("TaskList").Select(Function(l) New XElement("TaskListNode",
            New XAttribute("id", Attr(l, "taskListId")), New XAttribute("name", Attr(l, "name")),
            New XAttribute("parent", Argument(p, "parentId")), New XAttribute("parentNodeType", Argument(p, "parentType")), New XAttribute("nodeType", NODETYPE_TASKLIST),
            New XAttribute("hasChildren", "0"), New XAttribute("inUseByNotifications", If(Notifications().Any(Function(n) Attr(n, "taskListId") = Attr(l, "taskListId")), "1", "0")))).ToList()
    End Function

End Class
