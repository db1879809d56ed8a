' The client's tree watcher and search stopwatch, written from their callers in this part (the
' main window refreshes, selects, updates and removes tree nodes through the watcher).

''' <summary>
''' Measures how long a search takes in the client (StartCount ... StopCount); Time is in
''' milliseconds and adds up over several counts until Clear.
''' </summary>
Public NotInheritable Class TimeCounter
    Private Sub New()
    End Sub

    Private Shared ReadOnly _Watch As New Stopwatch()

    Public Shared Sub StartCount()
        _Watch.Start()
    End Sub

    Public Shared Sub StopCount()
        _Watch.Stop()
    End Sub

    Public Shared Sub Clear()
        _Watch.Reset()
    End Sub

    Public Shared ReadOnly Property IsRunning As Boolean
        Get
            Return _Watch.IsRunning
        End Get
    End Property

    ''' <summary>The measured time in milliseconds.</summary>
    Public Shared ReadOnly Property Time As Double
        Get
            Return _Watch.Elapsed.TotalMilliseconds
        End Get
    End Property
End Class

Namespace Watchers
    ''' <summary>
    ''' Keeps the loaded nodes of the client's trees in step with the server after a change: the
    ''' children of a node are loaded again, a node is updated, removed or selected. Only nodes
    ''' that a tree has loaded are touched.
    ''' </summary>
    Partial Public NotInheritable Class GartaniaTreeNodeWatcher
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Instance As New GartaniaTreeNodeWatcher()

        ''' <summary>The loaded node (at any depth) of the object id/nodeType; Nothing when the tree has not loaded it.</summary>
        Public Function FindLoadedNode(nodes As DevComponents.AdvTree.NodeCollection, id As Integer, nodeType As Fundamentals.Enums.NodeType) As DevComponents.AdvTree.Node
            If nodes Is Nothing Then Return Nothing
            For Each node As DevComponents.AdvTree.Node In nodes
                Dim model As Fundamentals.Model.Nodes.NodeBase = TryCast(node.Tag, Fundamentals.Model.Nodes.NodeBase)
                If model IsNot Nothing AndAlso model.Id = id AndAlso model.NodeType = nodeType Then Return node
                Dim found As DevComponents.AdvTree.Node = FindLoadedNode(node.Nodes, id, nodeType)
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function

        ''' <summary>Loads the children of node anew (as the tree loads them when it is expanded).</summary>
        Private Shared Sub ReloadChildren(tree As DevComponents.AdvTree.AdvTree, node As DevComponents.AdvTree.Node)
            If TypeOf tree Is UI.GartaniaTreeView.GartaniaTreeView Then
                DirectCast(tree, UI.GartaniaTreeView.GartaniaTreeView).LoadChildNodes(node)
                Return
            End If
            Dim model As Fundamentals.Model.Nodes.NodeBase = TryCast(node.Tag, Fundamentals.Model.Nodes.NodeBase)
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            If model Is Nothing OrElse provider Is Nothing Then Return
            node.Nodes.Clear()
            For Each child As Fundamentals.Model.Nodes.NodeBase In Fundamentals.Model.Nodes.NodeBase.LoadTreeLevel(provider, model.Id, model.NodeType, Fundamentals.Enums.NodeType.Unknown, Fundamentals.Enums.TreeType.Browse)
                node.Nodes.Add(New DevComponents.AdvTree.Node(child.Name) With {.Tag = child})
            Next
        End Sub

        ''' <summary>
        ''' Loads the children of the node of id/nodeType anew (when the tree has loaded it); expands
        ''' it when expand, selects it when selectNode, and then selects the child childId/childType
        ''' when one is given.
        ''' </summary>
        Public Sub RefreshChildren(id As Integer, nodeType As Fundamentals.Enums.NodeType, tree As DevComponents.AdvTree.AdvTree,
                                   Optional expand As Boolean = True, Optional nodeKind As Fundamentals.Enums.NodeKind = Nothing, Optional selectNode As Boolean = False,
                                   Optional childId As Integer = 0, Optional childType As Fundamentals.Enums.NodeType = Nothing, Optional tag As Long = -1L,
                                   Optional keepSelection As Boolean = True)
            If tree Is Nothing Then Return
            Dim node As DevComponents.AdvTree.Node = FindLoadedNode(tree.Nodes, id, nodeType)
            If node Is Nothing Then Return
            Dim selected As Fundamentals.Model.Nodes.NodeBase = TryCast(tree.SelectedNode?.Tag, Fundamentals.Model.Nodes.NodeBase)
            tree.BeginUpdate()
            Try
                ReloadChildren(tree, node)
                If expand Then node.Expand()
            Finally
                tree.EndUpdate()
            End Try
            If childId > 0 Then
                Dim child As DevComponents.AdvTree.Node = FindLoadedNode(node.Nodes, childId, childType)
                If child IsNot Nothing Then tree.SelectedNode = child : Return
            End If
            If selectNode Then
                tree.SelectedNode = node
            ElseIf keepSelection AndAlso selected IsNot Nothing AndAlso (tree.SelectedNode Is Nothing OrElse tree.SelectedNode.TreeControl Is Nothing) Then
                Dim again As DevComponents.AdvTree.Node = FindLoadedNode(tree.Nodes, selected.Id, selected.NodeType)
                If again IsNot Nothing Then tree.SelectedNode = again
            End If
        End Sub

        ''' <summary>Loads the level of the node of id/nodeType anew: the children of its parent (or the top level).</summary>
        Public Sub RefreshCurrentLevel(id As Integer, nodeType As Fundamentals.Enums.NodeType, tree As DevComponents.AdvTree.AdvTree, Optional nodeKind As Fundamentals.Enums.NodeKind = Nothing)
            If tree Is Nothing Then Return
            Dim node As DevComponents.AdvTree.Node = FindLoadedNode(tree.Nodes, id, nodeType)
            If node Is Nothing OrElse node.Parent Is Nothing Then Return
            ReloadChildren(tree, node.Parent)
        End Sub

        ''' <summary>Shows the object nodeBase in its node (name and object); with refreshChildren its children are loaded anew.</summary>
        Public Sub UpdateNode(tree As DevComponents.AdvTree.AdvTree, nodeBase As Fundamentals.Model.Nodes.NodeBase, refreshChildren As Boolean)
            If tree Is Nothing OrElse nodeBase Is Nothing Then Return
            Dim node As DevComponents.AdvTree.Node = FindLoadedNode(tree.Nodes, nodeBase.Id, nodeBase.NodeType)
            If node Is Nothing Then Return
            node.Tag = nodeBase
            node.Text = nodeBase.Name
            If refreshChildren Then ReloadChildren(tree, node)
        End Sub

        ''' <summary>Takes the node of id/nodeType out of the tree.</summary>
        Public Sub RemoveNode(id As Integer, nodeType As Fundamentals.Enums.NodeType, tree As DevComponents.AdvTree.AdvTree)
            If tree Is Nothing Then Return
            Dim node As DevComponents.AdvTree.Node = FindLoadedNode(tree.Nodes, id, nodeType)
            If node Is Nothing Then Return
            node.Remove()
        End Sub

        ''' <summary>Selects the node of id/nodeType (when the tree has loaded it) and, with ensureVisible, shows it.</summary>
        Public Sub SelectNode(id As Integer, nodeType As Fundamentals.Enums.NodeType, tree As DevComponents.AdvTree.AdvTree, Optional parentNode As DevComponents.AdvTree.Node = Nothing, Optional ensureVisible As Boolean = True)
            If tree Is Nothing Then Return
            Dim node As DevComponents.AdvTree.Node = FindLoadedNode(If(parentNode Is Nothing, tree.Nodes, parentNode.Nodes), id, nodeType)
            If node Is Nothing Then Return
            If ensureVisible Then node.EnsureVisible()
            tree.SelectedNode = node
        End Sub
    End Class
End Namespace
