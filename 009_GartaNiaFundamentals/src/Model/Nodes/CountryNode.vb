' Represents a country in the node tree. Create checks the provider and builds a node tagged
' Country with a globe icon. LoadTreeLevel asks the provider's NodeBase loader for the Country
' children of a given parent, and LoadTreeRoot builds the labelled virtual root that sits above
' them.
Namespace Model.Nodes
    Public Class CountryNode
        Inherits NodeBase

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
            NodeType = Enums.NodeType.Country
        End Sub

        Public Shared Function Create(ByVal provider As Provider) As CountryNode
            ' Create is the public way to build the node, because the constructor is Friend; code
            ' outside the assembly cannot skip this null check.
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New CountryNode(provider)
        End Function

        Public Overrides ReadOnly Property Image() As Enums.Images
            Get
                Return Enums.Images.Globe
            End Get
        End Property

        Public Shared Function LoadTreeLevel(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As Enums.NodeType) As GartaNiaObjectList(Of NodeBase)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.NodeBase.LoadTreeLevel(parentId, parentType, Enums.NodeType.Country)
        End Function

        Public Shared Function LoadTreeRoot(ByVal provider As Provider) As VirtualNode
            Dim node As New VirtualNode(provider, Enums.VirtualNodeType.Country)

            node.Name = Label.GetLabel("@General_Countries")
            node.HasChildren = True
            node.Parent = Enums.VirtualNodeType.Country

            Return node
        End Function
    End Class
End Namespace
