Namespace Model.Nodes
''' <summary>
''' Icon folder node. Every folder uses the DisabledFolder image whether or not it is disabled.
''' </summary>
Public Class IconFolderNode
    Inherits NodeBase

#Region "Constuctors"


    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
        Me.NodeType = Enums.NodeType.IconFolder
    End Sub

    ''' <summary>
    '''     Create a new iconFolder
    ''' </summary>
    ''' <param name="provider">The current provider</param>
    ''' <returns>The new created iconFolder</returns>
    Public Shared Function Create(ByVal provider As Provider) As IconFolderNode
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Return New IconFolderNode(provider)
    End Function

#End Region

#Region "NodeBase"

    Public Overrides ReadOnly Property Image() As Enums.Images
        Get
            ' This image is fixed. Disabled is not read here, unlike in JournalItemNode.
            Return Enums.Images.DisabledFolder
        End Get
    End Property

#End Region

#Region "TreeLevel"

    ''' <summary>
    '''     Load all iconfolder child nodes
    ''' </summary>
    ''' <param name="provider">The current provider</param>
    ''' <param name="parentId">The id of the parent iconfolder</param>
    ''' <param name="parentType">The type of the parent iconfolder</param>
    ''' <returns>A GartaNiaObjectList containing all iconfolder nodes</returns>
    Public Shared Function LoadTreeLevel(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As Enums.NodeType) As GartaNiaObjectList(Of NodeBase)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        ' Same fixed argument tail as the other LoadTreeLevel calls, with the child type
        ' IconFolder.
        Return provider.NodeBase.LoadTreeLevel(parentId, parentType, Enums.NodeType.IconFolder, Enums.TreeType.Standard, 0, 0, Enums.NodeType.None, False, "", -2, 0, Enums.NodeType.None, 0, True, True, False, False, "", False, False, False)
    End Function

#End Region

#Region "VirtualNode"

    ''' <summary>
    '''     Load the root item (virtual node) for the iconfolder treelevel
    ''' </summary>
    ''' <param name="provider">The current provider</param>
    ''' <returns>A new VirtualNode object</returns>
    Public Shared Function LoadTreeRoot(ByVal provider As Provider) As VirtualNode
        ' The three icon roots share their label and parent 55. They differ only in virtual node
        ' type, which is what tells the three trees apart.
        Dim root As New VirtualNode(provider, Enums.VirtualNodeType.IconFolderRootNode)

        root.Name = Label.GetLabel("@Icon_GartaniaIcons")
        root.HasChildren = True
        root.Parent = 55

        Return root
    End Function

    ''' <summary>
    '''     Load the root item (virtual node) for the iconfolder treelevel
    ''' </summary>
    ''' <param name="provider">The current provider</param>
    ''' <returns>A new VirtualNode object</returns>
    Public Shared Function LoadMoveTreeRoot(ByVal provider As Provider) As VirtualNode
        ' Identical to LoadTreeRoot except for the virtual node type IconMoveIconFoldersNode.
        Dim root As New VirtualNode(provider, Enums.VirtualNodeType.IconMoveIconFoldersNode)

        root.Name = Label.GetLabel("@Icon_GartaniaIcons")
        root.HasChildren = True
        root.Parent = 55

        Return root
    End Function


    ''' <summary>
    ''' Gets the tree root node for icon assignment.
    ''' </summary>
    ''' <param name="provider">The data provider.</param>
    ''' <returns>A Virtual node of type <see cref="Enums.VirtualNodeType.IconAssignRootNode"/></returns>
    Public Shared Function LoadIconAssignTreeRoot(provider As Provider) As VirtualNode
        Dim root As New VirtualNode(provider, Enums.VirtualNodeType.IconAssignRootNode)

        root.Name = Label.GetLabel("@Icon_GartaniaIcons")
        root.HasChildren = True
        root.Parent = 55

        Return root
    End Function

#End Region
End Class
End Namespace
