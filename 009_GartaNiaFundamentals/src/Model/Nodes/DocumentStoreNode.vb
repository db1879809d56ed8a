' Represents a document store as a tree node with a fixed icon. Create validates the provider and
' constructs the node. LoadTreeLevel asks the provider's NodeBase loader for DocumentStore nodes
' under a given parent, and LoadTreeRoot builds the virtual folder that heads them under the root
' aggregator.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Nodes
    Public Class DocumentStoreNode
        Inherits NodeBase

#Region " Constructor "
        ''' <summary>
        ''' Every instance is typed DocumentStore. The class has no ToXml override, so serialization
        ''' is left entirely to the base class.
        ''' </summary>
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
            Me.NodeType = Enums.NodeType.DocumentStore
        End Sub
#End Region

#Region " DataAccess "
        Public Shared Function Create(ByVal provider As Provider) As DocumentStoreNode
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return New DocumentStoreNode(provider)
        End Function
#End Region

#Region " Properties "

        Public Overrides ReadOnly Property Image() As Enums.Images
            Get
                Return Enums.Images.documentstore
            End Get
        End Property
#End Region

#Region " Functions / Subs "

#Region " LoadTreeLevel "
        Public Shared Function LoadTreeLevel(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As Enums.NodeType) As GartaNiaObjectList(Of NodeBase)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            ' Throws ArgumentNullException before touching provider.NodeBase. Only the parent id
            ' and type vary, and the rest are the shared fixed arguments.
            Return provider.NodeBase.LoadTreeLevel(parentId, parentType, Enums.NodeType.DocumentStore, Enums.TreeType.Undefined, 0, 0, Enums.NodeType.Undefined, False, "", -2, 0, Enums.NodeType.Undefined, 0, True, True, False, False, "", False, False, False)
        End Function
#End Region

#Region " LoadTreeRoot "


        Public Shared Function LoadTreeRoot(ByVal provider As Provider) As VirtualNode
            Dim node As New VirtualNode(provider, Enums.VirtualNodeType.DocumentStores)
            ' Unlike several sibling classes, this label lookup is given the provider as well as
            ' the key.
            node.Name = Label.GetLabel("@Document_DocumentStores", provider)
            node.HasChildren = True
            node.Parent = Enums.VirtualNodeType.VirtualNodeAggregator 'root node
            Return node
        End Function
#End Region

#End Region

    End Class
End Namespace
