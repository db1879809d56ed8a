' The data key tag of a tree node as the meta forms explorer passes it to RefreshChildren
' (MetaFormsExplorerForm.ToolButtons.vb), written from that caller.

Namespace Watchers
    Partial Public NotInheritable Class GartaniaTreeNodeWatcher
        ''' <summary>The tag that stands for the node's data (its node type and id) in a refresh.</summary>
        Public Shared Function GetTagForDataKey(node As Fundamentals.Model.Nodes.NodeBase) As Integer
            If node Is Nothing Then Return -1
            Return (CInt(node.NodeType) * 397) Xor node.Id
        End Function
    End Class
End Namespace
