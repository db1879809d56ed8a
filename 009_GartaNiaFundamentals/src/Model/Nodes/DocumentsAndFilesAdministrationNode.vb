' Represents the documents-and-files administration entry as a tree node with the administration
' icon. It has no Create factory and no ToXml override. LoadTreeLevel loads such nodes under a
' parent and, unlike its siblings, passes the caller's tree type through. LoadTreeRoot builds a
' labelled aggregator node that is itself parented to the aggregator.
Imports GartaNia.Fundamentals.Enums
Namespace Model.Nodes
    Public Class DocumentsAndFilesAdministrationNode
        Inherits NodeBase

#Region " Constructor "
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
            Me.NodeType = Enums.NodeType.DocumentsAndFilesAdministration
        End Sub
#End Region

#Region " Properties "

        Public Overrides ReadOnly Property Image() As Enums.Images
            Get
                Return Enums.Images.administration
            End Get
        End Property
#End Region

#Region " Functions / Subs "

#Region " LoadTreeLevel "
        Public Shared Function LoadTreeLevel(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As Enums.NodeType, ByVal treeType As Enums.TreeType) As GartaNiaObjectList(Of NodeBase)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            ' treeType is the only argument besides the parent that comes from the caller; the
            ' sibling classes pass TreeType.Undefined in this position.
            Return provider.NodeBase.LoadTreeLevel(parentId, parentType, Enums.NodeType.DocumentsAndFilesAdministration, treeType, 0, 0, Enums.NodeType.Undefined, False, "", -2, 0, Enums.NodeType.Undefined, 0, True, True, False, False, "", False, False, False)
        End Function
#End Region

#Region " LoadTreeRoot "
        Public Shared Function LoadTreeRoot(ByVal provider As Provider) As VirtualNode
            ' Uses VirtualNodeAggregator both as the node's own virtual type and as its parent,
            ' rather than a type specific to this entry.
            Dim node As New VirtualNode(provider, Enums.VirtualNodeType.VirtualNodeAggregator)
            node.Name = Label.GetLabel("@General_Administration")
            node.HasChildren = True
            node.Parent = Enums.VirtualNodeType.VirtualNodeAggregator 'root node
            Return node
        End Function
#End Region

#End Region

    End Class
End Namespace
