' Controls that the main window places around its explorers, written from their callers in this part.
Namespace UserControls

    ''' <summary>
    ''' A splitter that lets the colour of the window behind it show through.
    ''' </summary>
    Public Class TransparentSplitter
        Inherits DevComponents.DotNetBar.ExpandableSplitter

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            BackColor = Color.Transparent
        End Sub

        ''' <summary>
        ''' True: the splitter takes the main window's colours instead of its own.
        ''' </summary>
        Public Property UseGartaniaExplorerColor As Boolean
    End Class

    ''' <summary>
    ''' The navigation pane of the main window, drawn without a border.
    ''' </summary>
    Public Class BorderlessNavigationPane
        Inherits DevComponents.DotNetBar.NavigationPane

        Public Sub New()
            Padding = New Padding(0)
        End Sub
    End Class

End Namespace

Namespace Controls

    ''' <summary>
    ''' Back and forward through the tree nodes the user has visited. The back stack holds the
    ''' visited nodes with the current one on top; going back moves the current node to the forward
    ''' stack. The mouse's back and forward buttons do the same.
    ''' </summary>
    Public Class BackForwardNavigation
        Inherits UserControl

        ''' <summary>
        ''' Raised with the node to show after a back or forward step.
        ''' </summary>
        Public Event NavigationClicked(sender As Object, nodeTree As DevComponents.AdvTree.Node)

        Private WithEvents BackButton As Button
        Private WithEvents ForwardButton As Button

        Public ReadOnly Property BackStack As New Stack(Of DevComponents.AdvTree.Node)
        Public ReadOnly Property ForwardStack As New Stack(Of DevComponents.AdvTree.Node)

        ''' <summary>True while a stack is being rebuilt.</summary>
        Public Property InRearrangeNodes As Boolean
        ''' <summary>True while the mouse's back button is pressed.</summary>
        Public Property BackButtonXPressed As Boolean
        ''' <summary>True while the mouse's forward button is pressed.</summary>
        Public Property ForwardButtonXPressed As Boolean

        Public Sub New()
            BackButton = New Button() With {.Text = "<", .Width = 28, .Dock = DockStyle.Left}
            ForwardButton = New Button() With {.Text = ">", .Width = 28, .Dock = DockStyle.Left}
            Controls.Add(ForwardButton)
            Controls.Add(BackButton)
            Size = New Size(60, 26)
            UpdateButtons()
        End Sub

        ''' <summary>
        ''' Records node as the current one; a new visit ends the way forward.
        ''' </summary>
        Public Sub BackStackPushNode(node As DevComponents.AdvTree.Node)
            If node Is Nothing Then Return
            If BackStack.Count > 0 AndAlso BackStack.Peek() Is node Then Return
            BackStack.Push(node)
            ForwardStack.Clear()
            UpdateButtons()
        End Sub

        ''' <summary>
        ''' Takes node out of stack (a node that no longer exists), keeping the order of the others.
        ''' </summary>
        Public Sub RemoveNodeFromStack(stack As Stack(Of DevComponents.AdvTree.Node), node As DevComponents.AdvTree.Node)
            InRearrangeNodes = True
            Try
                Dim kept As List(Of DevComponents.AdvTree.Node) = stack.Where(Function(n) n IsNot node).Reverse().ToList()
                stack.Clear()
                For Each n As DevComponents.AdvTree.Node In kept
                    stack.Push(n)
                Next
            Finally
                InRearrangeNodes = False
            End Try
            UpdateButtons()
        End Sub

        Public Sub GoBack()
            If BackStack.Count < 2 Then Return
            ForwardStack.Push(BackStack.Pop())
            UpdateButtons()
            RaiseEvent NavigationClicked(Me, BackStack.Peek())
        End Sub

        Public Sub GoForward()
            If ForwardStack.Count = 0 Then Return
            Dim node As DevComponents.AdvTree.Node = ForwardStack.Pop()
            BackStack.Push(node)
            UpdateButtons()
            RaiseEvent NavigationClicked(Me, node)
        End Sub

        ''' <summary>
        ''' The main window's mouse: the back button goes back, the forward button forward.
        ''' </summary>
        Public Sub OnMainFormMouseDown(sender As Object, e As MouseEventArgs)
            If e Is Nothing Then Return
            If e.Button = MouseButtons.XButton1 Then
                GoBack()
            ElseIf e.Button = MouseButtons.XButton2 Then
                GoForward()
            End If
        End Sub

        Private Sub UpdateButtons()
            BackButton.Enabled = BackStack.Count > 1
            ForwardButton.Enabled = ForwardStack.Count > 0
        End Sub

        Private Sub BackButton_Click(sender As Object, e As EventArgs) Handles BackButton.Click
            GoBack()
        End Sub

        Private Sub ForwardButton_Click(sender As Object, e As EventArgs) Handles ForwardButton.Click
            GoForward()
        End Sub
    End Class

End Namespace
