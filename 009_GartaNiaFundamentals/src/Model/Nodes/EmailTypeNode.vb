' Represents an e-mail type as a tree node shown with the administration icon. Create validates
' the provider. LoadTreeLevel asks the provider's NodeBase loader for EMailType nodes under a
' given parent. LoadTreeRoot builds the labelled e-mail types folder, placed under the address
' book virtual node rather than the root aggregator.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Nodes
    Public Class EmailTypeNode
        Inherits NodeBase

#Region " Constructor "
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
            ' Uses the EMailType member as spelled in the enum, the same one LoadTreeLevel
            ' requests.
            Me.NodeType = Enums.NodeType.EMailType
        End Sub
#End Region

#Region " DataAccess "
        Public Overloads Shared Function Create(ByVal provider As Provider) As EmailTypeNode
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return New EmailTypeNode(provider)
        End Function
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
        ''' <summary>
        ''' Throws ArgumentNullException before touching provider.NodeBase. The other arguments are
        ''' the fixed defaults shared with the sibling classes.
        ''' </summary>
        Public Shared Function LoadTreeLevel(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As Enums.NodeType) As GartaNiaObjectList(Of NodeBase)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.NodeBase.LoadTreeLevel(parentId, parentType, Enums.NodeType.EMailType, Enums.TreeType.Undefined, 0, 0, Enums.NodeType.Undefined, False, "", -2, 0, Enums.NodeType.Undefined, 0, True, True, False, False, "", False, False, False)
        End Function
#End Region

#Region " LoadTreeRoot "
        Public Shared Function LoadTreeRoot(ByVal provider As Provider) As VirtualNode
            Dim node As New VirtualNode(provider, Enums.VirtualNodeType.EmailTypesFolder)
            ' The label lookup is given the provider along with the key.
            node.Name = Label.GetLabel("@AddressBook_EmailTypes", provider)
            node.HasChildren = True
            node.Parent = Enums.VirtualNodeType.AddressBook

            Return node
        End Function
#End Region
#End Region

    End Class
End Namespace
