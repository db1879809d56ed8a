' Represents a document-flow type as a tree node with a fixed document-type icon and no fields of
' its own. Create checks the provider and builds the node. LoadTreeLevel fetches such nodes under
' a given parent, and LoadTreeRoot builds the labelled folder that sits under the root aggregator.
Imports GartaNia.Fundamentals.Enums
Imports System.Xml
Namespace Model.Nodes
    Public Class DocumentFlowTypeNode
        Inherits NodeBase

#Region " Constructor "

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
            Me.NodeType = Enums.NodeType.DocumentFlowType
        End Sub
#End Region

#Region " DataAccess "
        Public Overloads Shared Function Create(ByVal provider As Provider) As DocumentFlowTypeNode
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return New DocumentFlowTypeNode(provider)
        End Function
#End Region

#Region " Properties "

        Public Overrides ReadOnly Property Image() As Enums.Images
            Get
                Return Enums.Images.DocumentType
            End Get
        End Property
#End Region

#Region " Functions / Subs "

#Region " ToXml "
        ''' <summary>
        ''' Adds no attributes, so the serialized element is exactly what the base class produces.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
            Return MyBase.ToXml(parentElement)
        End Function
#End Region

#Region " LoadTreeLevel "
        ''' <summary>
        ''' Only parentId and parentType come from the caller. The requested type is
        ''' DocumentFlowType, and every other argument keeps the fixed defaults shared with the
        ''' sibling node classes.
        ''' </summary>
        Public Shared Function LoadTreeLevel(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As Enums.NodeType) As GartaNiaObjectList(Of NodeBase)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.NodeBase.LoadTreeLevel(parentId, parentType, Enums.NodeType.DocumentFlowType, Enums.TreeType.Undefined, 0, 0, Enums.NodeType.Undefined, False, "", -2, 0, Enums.NodeType.Undefined, 0, True, True, False, False, "", False, False, False)
        End Function
#End Region

#Region " LoadTreeRoot "
        Public Shared Function LoadTreeRoot(ByVal provider As Provider) As VirtualNode
            Dim node As New VirtualNode(provider, Enums.VirtualNodeType.DocumentFlowTypeFolder)
            node.Name = Label.GetLabel("@DocumentFlow_Types")
            node.HasChildren = True
            ' Placing the folder under VirtualNodeAggregator puts it at the top of the tree beside
            ' the other aggregated roots.
            node.Parent = Enums.VirtualNodeType.VirtualNodeAggregator 'root node
            Return node
        End Function
#End Region

#End Region

    End Class
End Namespace
