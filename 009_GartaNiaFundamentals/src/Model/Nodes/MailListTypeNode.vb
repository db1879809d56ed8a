Namespace Model.Nodes
''' <summary>
''' Node for a mailing list type. Its level and root are called the maillist category tree.
''' </summary>
Public Class MailListTypeNode
    Inherits NodeBase

#Region "Constuctors"


    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
        Me.NodeType = Enums.NodeType.MailListType
    End Sub

    ''' <summary>
    '''     Create a new mailing list type
    ''' </summary>
    ''' <param name="provider">The current provider</param>
    ''' <returns>The new created mailing list type</returns>
    Public Shared Function Create(ByVal provider As Provider) As MailListTypeNode
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Return New MailListTypeNode(provider)
    End Function

#End Region

#Region "NodeBase"

    Public Overrides ReadOnly Property Image() As Enums.Images
        Get
            Return Enums.Images.MailListType
        End Get
    End Property

#End Region

#Region "TreeLevel"

    ''' <summary>
    '''     Load all maillist category child nodes
    ''' </summary>
    ''' <param name="provider">The current provider</param>
    ''' <param name="parentId">The id of the parent maillist category</param>
    ''' <param name="parentType">The type of the parent maillist category</param>
    ''' <returns>A GartaNiaObjectList containing all maillist category nodes</returns>
    Public Shared Function LoadTreeLevel(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As Enums.NodeType) As GartaNiaObjectList(Of NodeBase)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        ' The child type is fixed to MailListType, unlike the letter mailing list loaders, which
        ' pass parentType.
        Return provider.NodeBase.LoadTreeLevel(parentId, parentType, Enums.NodeType.MailListType, Enums.TreeType.Standard, 0, 0, Enums.NodeType.None, False, "", -2, 0, Enums.NodeType.None, 0, True, True, False, False, "", False, False, False)
    End Function

#End Region

#Region "VirtualNode"

    ''' <summary>
    '''     Load the root item (virtual node) for the maillist category treelevel
    ''' </summary>
    ''' <param name="provider">The current provider</param>
    ''' <returns>A new VirtualNode object</returns>
    Public Shared Function LoadTreeRoot(ByVal provider As Provider) As VirtualNode
        Dim root As New VirtualNode(provider, Enums.VirtualNodeType.MailListCategoryRootNolde)

        root.Name = Label.GetLabel("@general_maillist")
        root.HasChildren = True
        ' Parent 42 is used by no other root in these files.
        root.Parent = 42

        Return root
    End Function

#End Region
End Class
End Namespace
