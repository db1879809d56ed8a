' What an action does to the tree it was started from (ActionBase.Tree, "refreshed after the job"),
' written for the client's actions in this part and in 008.
Namespace Global.GartaNia.Client.ActionModel
    ''' <summary>Shows a job's result in the tree it was started from.</summary>
    Public NotInheritable Class ActionTree
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Loads the children of the node id/nodeType anew from the server, where tree has loaded
        ''' that node (and expands it); nothing when it has not.
        ''' </summary>
        Public Shared Sub RefreshChildren(tree As System.Windows.Forms.Control, id As Integer, nodeType As Global.GartaNia.Fundamentals.Enums.NodeType)
            Dim gartaniaTree As Global.GartaNia.Client.UI.GartaniaTreeView.GartaniaTreeView = TryCast(tree, Global.GartaNia.Client.UI.GartaniaTreeView.GartaniaTreeView)
            If gartaniaTree Is Nothing Then Return
            Dim node As DevComponents.AdvTree.Node = FindLoaded(gartaniaTree.Nodes, id, nodeType)
            If node Is Nothing Then Return
            Dim locationTree As Global.GartaNia.Client.UI.GartaniaTreeView.FileLocationTreeView = TryCast(gartaniaTree, Global.GartaNia.Client.UI.GartaniaTreeView.FileLocationTreeView)
            If locationTree IsNot Nothing Then
                locationTree.UpdateChildNodes(node, True)
            Else
                gartaniaTree.LoadChildNodes(node)
                node.Expand()
            End If
        End Sub

        ''' <summary>Loads anew the children of the parent of the loaded tree node of the object id/nodeType (after it was renamed).</summary>
        Public Shared Sub RefreshParentOf(tree As System.Windows.Forms.Control, id As Integer, nodeType As Global.GartaNia.Fundamentals.Enums.NodeType)
            Dim advTree As DevComponents.AdvTree.AdvTree = TryCast(tree, DevComponents.AdvTree.AdvTree)
            Dim node As DevComponents.AdvTree.Node = If(advTree Is Nothing, Nothing, FindLoaded(advTree.Nodes, id, nodeType))
            Dim parent As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase = If(node Is Nothing OrElse node.Parent Is Nothing, Nothing, TryCast(node.Parent.Tag, Global.GartaNia.Fundamentals.Model.Nodes.NodeBase))
            If parent IsNot Nothing Then RefreshChildren(tree, parent.Id, parent.NodeType)
        End Sub

        ''' <summary>The loaded tree node (at any depth) of the object id/nodeType; Nothing when none is loaded.</summary>
        Public Shared Function FindLoaded(nodes As DevComponents.AdvTree.NodeCollection, id As Integer, nodeType As Global.GartaNia.Fundamentals.Enums.NodeType) As DevComponents.AdvTree.Node
            For Each node As DevComponents.AdvTree.Node In nodes
                Dim model As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase = TryCast(node.Tag, Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
                If model IsNot Nothing AndAlso model.Id = id AndAlso model.NodeType = nodeType Then Return node
                Dim found As DevComponents.AdvTree.Node = FindLoaded(node.Nodes, id, nodeType)
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function
    End Class
End Namespace
