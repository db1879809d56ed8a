' The base of the client's trees (moved here from 008 so that the organisation tree OU, which 003
' holds, is one of them): each tree node holds its model node (NodeBase) in Tag, and the children of
' a node are loaded from the provider when the node is expanded.
Namespace Global.GartaNia.Client.UI.GartaniaTreeView

    ''' <summary>
    ''' The client's tree view.
    ''' </summary>
    Partial Public Class GartaniaTreeView
        Inherits DevComponents.AdvTree.AdvTree

        Protected Const DummyNodeName As String = "__dummy__"

        ''' <summary>Raised when the user deletes (Delete key) the selected node.</summary>
        Public Event RemoveNode(nodeData As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
        ''' <summary>Raised when Tab is pressed in the tree, to move the focus on.</summary>
        Public Event TabKeyPressed(shiftPressed As Boolean)

        Public Sub New()
            AddHandler BeforeExpand, AddressOf LoadChildrenOnExpand
        End Sub

        Public Sub New(crumbBar As DevComponents.DotNetBar.CrumbBar)
            Me.New()
            Me.CrumbBar = crumbBar
        End Sub

        ''' <summary>
        ''' The tree has the focus of its window: it is focused, or it is where its window keeps the focus while the
        ''' window is not active again after a dialog closed (a click on the tree puts it there, as Windows gives it back).
        ''' </summary>
        Public Overrides ReadOnly Property Focused As Boolean
            Get
                Dim window As System.Windows.Forms.Form = FindForm()
                Return MyBase.Focused OrElse (window IsNot Nothing AndAlso window.ActiveControl Is Me)
            End Get
        End Property

        ''' <summary>The path bar that shows the path of the selected node.</summary>
        Public Property CrumbBar As DevComponents.DotNetBar.CrumbBar

        ' The designer's settings of the tree.
        Public Property DragDropNodeCopyEnabled As Boolean
        Public Property FormattingEnabled As Boolean = True
        Public Property IsStylesSupported As Boolean = True
        Public Property NodeIsFound As Boolean
        Public Property NodeIsSearchResult As Boolean
        Public Property SupportOutlookScroll As Boolean

        ''' <summary>The kind of tree the children are loaded for.</summary>
        Public Property TreeType As Global.GartaNia.Fundamentals.Enums.TreeType = Global.GartaNia.Fundamentals.Enums.TreeType.Browse

        Protected Shared ReadOnly Property Provider As Global.GartaNia.Fundamentals.Model.Provider
            Get
                Return Global.GartaNia.Client.Common.MyApplication.Provider
            End Get
        End Property

        ''' <summary>The model node of the selected tree node; Nothing when none is selected.</summary>
        Public ReadOnly Property SelectedNodeBase As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase
            Get
                Return If(SelectedNode Is Nothing, Nothing, TryCast(SelectedNode.Tag, Global.GartaNia.Fundamentals.Model.Nodes.NodeBase))
            End Get
        End Property

        ''' <summary>A tree node for model, with a "not loaded" child when model has children.</summary>
        Public Overridable Function CreateTreeNode(model As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase) As DevComponents.AdvTree.Node
            Dim node As New DevComponents.AdvTree.Node(model.Name) With {.Tag = model, .DataKey = model.NodeType.ToString() & ":" & model.Id}
            node.Image = Global.GartaNia.Client.Images.GetBitmap(model.Image)
            EnableTooltip(node)
            If model.HasChildren Then node.Nodes.Add(New DevComponents.AdvTree.Node() With {.Name = DummyNodeName})
            Return node
        End Function

        ''' <summary>The children of model, as the provider gives them for this tree.</summary>
        Protected Overridable Function LoadChildren(model As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase) As IEnumerable(Of Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
            Return Global.GartaNia.Fundamentals.Model.Nodes.NodeBase.LoadTreeLevel(Provider, model.Id, model.NodeType, Global.GartaNia.Fundamentals.Enums.NodeType.Unknown, TreeType)
        End Function

        ''' <summary>Fills the children of node from the provider, replacing the old ones.</summary>
        Public Sub LoadChildNodes(node As DevComponents.AdvTree.Node)
            Dim model As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase = TryCast(node?.Tag, Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
            If model Is Nothing OrElse Provider Is Nothing Then Return
            node.Nodes.Clear()
            For Each child As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase In LoadChildren(model)
                node.Nodes.Add(CreateTreeNode(child))
            Next
        End Sub

        Private Sub LoadChildrenOnExpand(sender As Object, e As DevComponents.AdvTree.AdvTreeNodeCancelEventArgs)
            ' The location trees (FileLocationTreeView and the organisation tree OU) load their levels themselves.
            If TypeOf Me Is FileLocationTreeView Then Return
            If e.Node IsNot Nothing AndAlso e.Node.Nodes.Count = 1 AndAlso e.Node.Nodes(0).Name = DummyNodeName Then
                LoadChildNodes(e.Node)
            End If
        End Sub

        ''' <summary>The node (at any depth) whose model has the given id and type; loads the levels on the way.</summary>
        Public Function FindNode(collection As DevComponents.AdvTree.NodeCollection, match As Func(Of Global.GartaNia.Fundamentals.Model.Nodes.NodeBase, Boolean), Optional maxDepth As Integer = 4) As DevComponents.AdvTree.Node
            For Each node As DevComponents.AdvTree.Node In collection
                Dim model As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase = TryCast(node.Tag, Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
                If model IsNot Nothing AndAlso match(model) Then Return node
            Next
            If maxDepth <= 0 Then Return Nothing
            For Each node As DevComponents.AdvTree.Node In collection
                If node.Nodes.Count = 1 AndAlso node.Nodes(0).Name = DummyNodeName Then LoadChildNodes(node)
                Dim found As DevComponents.AdvTree.Node = FindNode(node.Nodes, match, maxDepth - 1)
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function

        ''' <summary>True when node holds the model object of the given type and id.</summary>
        Private Shared Function HoldsObject(node As DevComponents.AdvTree.Node, nodeType As Global.GartaNia.Fundamentals.Enums.NodeType, id As Integer) As Boolean
            Dim model As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase = TryCast(node?.Tag, Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
            Return model IsNot Nothing AndAlso model.NodeType = nodeType AndAlso model.Id = id
        End Function

        ''' <summary>The children of node, loaded first when they are not yet.</summary>
        Private Function LoadedChildNodes(node As DevComponents.AdvTree.Node) As DevComponents.AdvTree.NodeCollection
            If node.Nodes.Count = 1 AndAlso node.Nodes(0).Name = DummyNodeName Then LoadChildNodes(node)
            Return node.Nodes
        End Function

        ''' <summary>
        ''' Follows path (the model nodes from the top down) through the tree, loading the levels on the
        ''' way, to the node of the object (nodeType, id); with selectNode the node reached is selected.
        ''' At the first step a node whose id is excludeFirstParentId is passed over when
        ''' another one fits too. NodeIsFound tells whether the object itself was reached.
        ''' </summary>
        Public Overridable Sub LocateNode(path As Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.Nodes.NodeBase),
                                          nodeType As Global.GartaNia.Fundamentals.Enums.NodeType, id As Integer,
                                          Optional selectNode As Boolean = True, Optional excludeFirstParentId As Integer = 0)
            NodeIsFound = False
            If path Is Nothing OrElse path.Count = 0 Then Return
            Dim level As IEnumerable(Of DevComponents.AdvTree.Node) = Nodes.Cast(Of DevComponents.AdvTree.Node)()
            Dim reached As DevComponents.AdvTree.Node = Nothing
            Dim isFirstStep As Boolean = True
            For Each stepNode As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase In path
                Dim matches As List(Of DevComponents.AdvTree.Node) = level.Where(Function(n) HoldsObject(n, stepNode.NodeType, stepNode.Id)).ToList()
                If matches.Count = 0 AndAlso reached Is Nothing Then
                    matches = level.SelectMany(Function(n) LoadedChildNodes(n).Cast(Of DevComponents.AdvTree.Node)()).Where(Function(n) HoldsObject(n, stepNode.NodeType, stepNode.Id)).ToList()
                End If
                If isFirstStep AndAlso excludeFirstParentId > 0 AndAlso matches.Count > 1 Then
                    matches.RemoveAll(Function(n) DirectCast(n.Tag, Global.GartaNia.Fundamentals.Model.Nodes.NodeBase).Id = excludeFirstParentId)
                End If
                isFirstStep = False
                If matches.Count = 0 Then Continue For
                reached = matches(0)
                If HoldsObject(reached, nodeType, id) Then
                    NodeIsFound = True
                    Exit For
                End If
                level = LoadedChildNodes(reached).Cast(Of DevComponents.AdvTree.Node)().ToList()
                reached.Expand()
            Next
            If Not NodeIsFound AndAlso reached IsNot Nothing Then
                Dim target As DevComponents.AdvTree.Node = LoadedChildNodes(reached).Cast(Of DevComponents.AdvTree.Node)().FirstOrDefault(Function(n) HoldsObject(n, nodeType, id))
                If target IsNot Nothing Then
                    reached = target
                    NodeIsFound = True
                End If
            End If
            If reached IsNot Nothing AndAlso selectNode Then SelectAndShowNode(reached)
        End Sub

        ''' <summary>Selects node and shows it (its parents expanded).</summary>
        Protected Function SelectAndShowNode(node As DevComponents.AdvTree.Node) As Boolean
            If node Is Nothing Then Return False
            node.EnsureVisible()
            SelectedNode = node
            Return True
        End Function

        ''' <summary>The tooltip of node is the tooltip of its model.</summary>
        Public Sub EnableTooltip(node As DevComponents.AdvTree.Node)
            Dim model As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase = TryCast(node?.Tag, Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
            If model IsNot Nothing Then node.Tooltip = model.ToolTip
        End Sub

        ''' <summary>Deselects node when it is the selected one (the action may be left out).</summary>
        Public Sub DeselectNode(node As DevComponents.AdvTree.Node, Optional action As DevComponents.AdvTree.eTreeAction = DevComponents.AdvTree.eTreeAction.Code)
            If node IsNot Nothing AndAlso SelectedNode Is node Then SelectedNode = Nothing
        End Sub

        ''' <summary>The visible node whose row holds the client y coordinate.</summary>
        Public Overloads Function GetNodeAt(y As Integer) As DevComponents.AdvTree.Node
            Return MyBase.GetNodeAt(Math.Max(Indent, 1), y)
        End Function

        ''' <summary>Shows the tree's context menu under the selected node.</summary>
        Public Sub BuildAndShowContextMenuForSelectedNode(screenPoint As Point)
            If SelectedNode Is Nothing OrElse ContextMenuStrip Is Nothing Then Return
            ContextMenuStrip.Show(screenPoint)
        End Sub

        Protected Overrides Sub OnAfterSelect(e As TreeViewEventArgs)
            MyBase.OnAfterSelect(e)
            If CrumbBar IsNot Nothing AndAlso SelectedNode IsNot Nothing Then CrumbBar.Text = SelectedNode.FullPath
        End Sub

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
            If (keyData And Keys.KeyCode) = Keys.Tab AndAlso TabKeyPressedEvent IsNot Nothing Then
                RaiseEvent TabKeyPressed((keyData And Keys.Shift) = Keys.Shift)
                Return True
            End If
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode = Keys.Delete AndAlso SelectedNodeBase IsNot Nothing Then
                RaiseEvent RemoveNode(SelectedNodeBase)
            End If
        End Sub
    End Class

End Namespace
