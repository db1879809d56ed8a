' The task lists of the client's Tasks tab behind the licence checks: demo makes and renames
' them with the mouse and keys (UserInput) in the client's own process (ExplorerTry.RunInOwnProcess), and
' a new log-in shows them again.
Public Class TaskListTests

    <Fact>
    Public Sub TaskLists_TwoAreMadeOneIsRenamedANameInUseIsRefusedAndANewLogInShowsThem()
        Dim port = ServerStandIn.FreePort()
        Dim server = ServerStandIn.Start(port, ServerStandIn.CopyData(), ServerStandIn.LogTo("TaskListTests.server.log"))
        Try
            Dim output = ExplorerTry.RunInOwnProcess(port, "TaskLists")
            Assert.DoesNotContain("failed", output)
            Assert.Contains("name in use: GartaNia: @General_AnItemWithThatNameAlreadyExist", output)
            Assert.Contains("task lists: Case work, Follow-ups, Board matters" & vbLf, output)
            Assert.Contains("after the rename: Case work, Follow-ups 2026, Board matters" & vbLf, output)
            output = ExplorerTry.RunInOwnProcess(port, "TaskListTree")
            Assert.Contains("task lists: Case work, Follow-ups 2026, Board matters" & vbLf, output)
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
    End Sub
End Class

''' <summary>
''' Makes two task lists with the Tasks tab's create-task-list button (the second first under the name of
''' the data's list: the client's message), then renames the first from the Properties button with it
''' selected in the tree.
''' </summary>
Public Module TaskListsTry
    Public Sub Run(explorer As System.Windows.Forms.Form)
        Dim tree = TaskListTreeTry.Open(explorer)
        For Each name In {"Follow-ups", "Case work", "Board matters"}
            EnterName(CType(Member(explorer, "CreateTaskListButtonItem"), DevComponents.DotNetBar.BaseItem), name)
            If name = "Case work" Then
                Dim box = WaitForForm("MessageBoxForm")
                Console.WriteLine("name in use: " & OnUi(box, Function() box.Text & ": " & CStr(Member(box, "msgbox_text"))))
                UserInput.Press(OnUi(box, Function() box.Controls.OfType(Of System.Windows.Forms.Button)().Single()))
            End If
        Next
        Console.WriteLine("task lists: " & TaskListTreeTry.Names(explorer, tree))
        ' The main window takes the keyboard focus back, as its window manager gives it when a dialog closes (Xvfb runs none).
        Using focus = Process.Start("xdotool", "windowfocus --sync " & OnUi(explorer, Function() explorer.Handle.ToInt64()))
            focus.WaitForExit()
        End Using
        Dim followUps = OnUi(explorer, Function() tree.Nodes(0).Nodes.Cast(Of DevComponents.AdvTree.Node)().First(Function(n) n.Text = "Follow-ups").Bounds)
        UserInput.ClickAt(tree, New Drawing.Point(followUps.X + 10, followUps.Y + followUps.Height \ 2))
        EnterName(CType(Member(explorer, "TaskEditButtonItem"), DevComponents.DotNetBar.BaseItem), "Follow-ups 2026")
        Console.WriteLine("after the rename: " & TaskListTreeTry.Names(explorer, tree))
    End Sub

    ''' <summary>Presses button, types name into the name dialog it opens and presses its OK button.</summary>
    Private Sub EnterName(button As DevComponents.DotNetBar.BaseItem, name As String)
        UserInput.Press(button)
        Dim dialog = WaitForForm("NameDialog")
        UserInput.TypeInto(CType(Member(dialog, "_NameBox"), System.Windows.Forms.Control), name)
        UserInput.Press(CType(Member(dialog, "_OkButton"), System.Windows.Forms.Control))
        Threading.Thread.Sleep(2000)
    End Sub
End Module

''' <summary>Opens the Tasks tab and prints the task lists of its tree (after a new log-in).</summary>
Public Module TaskListTreeTry
    Public Sub Run(explorer As System.Windows.Forms.Form)
        Console.WriteLine("task lists: " & Names(explorer, Open(explorer)))
    End Sub

    ''' <summary>Presses the Tasks button and opens the task lists' root with a double click; the tree.</summary>
    Public Function Open(explorer As System.Windows.Forms.Form) As DevComponents.AdvTree.AdvTree
        UserInput.Press(CType(Member(explorer, "TaskButtonItem"), DevComponents.DotNetBar.BaseItem))
        Threading.Thread.Sleep(3000)
        Dim tree = CType(Member(explorer, "TaskListTree"), DevComponents.AdvTree.AdvTree)
        Dim root = OnUi(explorer, Function() tree.Nodes(0).Bounds)
        UserInput.ClickAt(tree, New Drawing.Point(root.X + 10, root.Y + root.Height \ 2), twice:=True)
        Threading.Thread.Sleep(2000)
        Return tree
    End Function

    Public Function Names(explorer As System.Windows.Forms.Form, tree As DevComponents.AdvTree.AdvTree) As String
        Return OnUi(explorer, Function() String.Join(", ", tree.Nodes(0).Nodes.Cast(Of DevComponents.AdvTree.Node)().Select(Function(n) n.Text)))
    End Function
End Module
