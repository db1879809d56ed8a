Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' The steps a user takes on the client's screen that the address book, tab and administration jobs
''' share, each done through UserInput: a tree node clicked (scrolled into view first, as the user
''' scrolls to it) and expanded with its plus sign, a grid row clicked, a button pressed by its text, a
''' message box read and answered.
''' </summary>
Public Module ScreenSteps

    ''' <summary>Clicks the node in its tree (twice: a double-click).</summary>
    Public Sub ClickNode(node As DevComponents.AdvTree.Node, Optional twice As Boolean = False)
        Dim tree As Control = node.TreeControl
        Dim where = OnUi(tree, Function()
                                   node.EnsureVisible()
                                   Dim bounds = node.Bounds
                                   Return New Point(bounds.X + Math.Min(bounds.Width \ 2, 20), bounds.Y + bounds.Height \ 2)
                               End Function)
        UserInput.ClickAt(tree, where, twice)
        ' The click selects the node; what its selection shows is loaded with it.
        DocumentJobsTry.WaitUntil(Function() OnUi(tree, Function() CType(tree, DevComponents.AdvTree.AdvTree).SelectedNode Is node), 60)
    End Sub

    ''' <summary>Clicks the node and expands it with a click on its plus sign (left of its text); its children once loaded.</summary>
    Public Function ExpandNode(node As DevComponents.AdvTree.Node) As List(Of DevComponents.AdvTree.Node)
        ClickNode(node)
        If Not OnUi(node.TreeControl, Function() node.Expanded) Then
            Dim tree As Control = node.TreeControl
            UserInput.ClickAt(tree, OnUi(tree, Function()
                                                   Dim level = 0
                                                   Dim parent = node.Parent
                                                   While parent IsNot Nothing
                                                       level += 1
                                                       parent = parent.Parent
                                                   End While
                                                   Return New Point(9 + level * CType(tree, TreeView).Indent, node.Bounds.Y + node.Bounds.Height \ 2)
                                               End Function))
        End If
        DocumentJobsTry.WaitUntil(Function() OnUi(node.TreeControl, Function() node.Expanded AndAlso Not node.Nodes.Cast(Of DevComponents.AdvTree.Node)().Any(Function(n) n.Name = "__dummy__")), 60)
        Return OnUi(node.TreeControl, Function() node.Nodes.Cast(Of DevComponents.AdvTree.Node)().ToList())
    End Function

    ''' <summary>Expands node, prints its children ("children of ...") and clicks the one named name.</summary>
    Public Function OpenChild(node As DevComponents.AdvTree.Node, name As String) As DevComponents.AdvTree.Node
        Dim children = ExpandNode(node)
        Console.WriteLine("children of {0}: {1}", OnUi(node.TreeControl, Function() node.Text), String.Join(", ", children.Select(Function(c) OnUi(node.TreeControl, Function() c.Text))))
        Dim child = children.First(Function(c) OnUi(node.TreeControl, Function() c.Text) = name)
        ClickNode(child)
        Return child
    End Function

    ''' <summary>Clicks the grid's row (its first shown cell), scrolled into view first.</summary>
    Public Sub ClickRow(grid As DataGridView, index As Integer, Optional twice As Boolean = False)
        Dim where = OnUi(grid, Function()
                                   If Not grid.Rows(index).Displayed Then grid.FirstDisplayedScrollingRowIndex = index
                                   Dim row = grid.GetRowDisplayRectangle(index, True)
                                   Dim column = grid.Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).First()
                                   Dim cell = grid.GetCellDisplayRectangle(column.Index, index, True)
                                   Return New Point(cell.X + Math.Min(cell.Width \ 2, 30), row.Y + row.Height \ 2)
                               End Function)
        UserInput.ClickAt(grid, where, twice)
        DocumentJobsTry.WaitUntil(Function() OnUi(grid, Function() index < grid.Rows.Count AndAlso (grid.Rows(index).Selected OrElse grid.CurrentCellAddress.Y = index)), 60)
    End Sub

    ''' <summary>Right-clicks the grid's row and clicks the entry labelled text of the context menu it opens.</summary>
    Public Sub ChooseFromRowMenu(grid As DataGridView, index As Integer, text As String)
        Dim where = OnUi(grid, Function()
                                   Dim row = grid.GetRowDisplayRectangle(index, True)
                                   Return New Point(row.X + 30, row.Y + row.Height \ 2)
                               End Function)
        Dim p = UserInput.PointOf(grid, where)
        Xdotool($"mousemove --sync {p.X} {p.Y} click 3")
        Dim menu = grid.ContextMenuStrip
        For wait = 1 To 10
            If OnUi(grid, Function() menu.Visible) Then Exit For
            Threading.Thread.Sleep(300)
        Next
        Dim entry = OnUi(grid, Function()
                                   Dim item = menu.Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = text)
                                   Dim bounds = item.Bounds
                                   Return menu.PointToScreen(New Point(bounds.X + bounds.Width \ 2, bounds.Y + bounds.Height \ 2))
                               End Function)
        Xdotool($"mousemove --sync {entry.X} {entry.Y} click 1")
        ' The entry's job has run (or opened its window) once its menu closed.
        DocumentJobsTry.WaitUntil(Function() OnUi(grid, Function() Not menu.Visible), 60)
        UserInput.WaitForInputTaken()
    End Sub

    Private Sub Xdotool(arguments As String)
        UserInput.SpaceClicks()
        Using run = Process.Start(New ProcessStartInfo("xdotool", arguments) With {.UseShellExecute = False})
            run.WaitForExit(30000)
        End Using
        UserInput.SpaceClicks(clicked:=True)
        UserInput.WaitForInputTaken()
    End Sub

    ''' <summary>Presses the button of the window (or control) labelled text.</summary>
    Public Sub PressButton(owner As Control, text As String)
        UserInput.Press(OnUi(owner, Function() AllControls(owner).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = text)))
    End Sub

    ''' <summary>Waits for the client's message box, presses its button labelled answer; its title and text.</summary>
    Public Function AnswerMessage(Optional answer As String = Nothing) As String
        Dim box = ExplorerTry.WaitForForm("MessageBoxForm")
        Dim said = OnUi(box, Function() box.Text & ": " & CStr(Member(box, "msgbox_text")))
        Dim button = OnUi(box, Function() AllControls(box).OfType(Of Button)().First(Function(b) answer Is Nothing OrElse b.Text.Replace("&", "") = answer))
        UserInput.Press(button)
        ' The box closed, and what its answer started on the UI thread has run.
        DocumentJobsTry.WaitClosed(box, 60)
        UserInput.WaitForInputTaken()
        Return said
    End Function
End Module
