Namespace Model.Nodes
''' <summary>
''' Node for a general notification type. It overrides only the image, so its type names come from
''' NodeBase.
''' </summary>
Public Class GeneralNotificationTypeNode
    Inherits NodeBase

#Region "Constuctors"

    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
        Me.NodeType = Enums.NodeType.GeneralNotificationType
    End Sub

    ''' <summary>
    ''' Create a new general notification type
    ''' </summary>
    ''' <param name="provider">The current provider</param>
    ''' <returns>The new created general notification type</returns>
    Public Shared Function Create(ByVal provider As Provider) As GeneralNotificationTypeNode
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Return New GeneralNotificationTypeNode(provider)
    End Function

#End Region

#Region "NodeBase"

    Public Overrides ReadOnly Property Image() As Enums.Images
        Get
            Return Enums.Images.GeneralNotification
        End Get
    End Property

#End Region

#Region "TreeLevel"
    ''' <summary>
    '''     Load all general notification type child nodes
    ''' </summary>
    ''' <param name="provider">The current provider</param>
    ''' <param name="parentId">The id of the parent node</param>
    ''' <param name="parentType">The type of the parent node</param>
    ''' <returns>A GartaNiaObjectList containing all general notification type nodes</returns>
    Public Shared Function LoadTreeLevel(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As Enums.NodeType) As GartaNiaObjectList(Of NodeBase)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        ' The fixed argument tail matches the other node types' LoadTreeLevel calls. Only parent
        ' id, parent type and the child type GeneralNotificationType differ.
        Return provider.NodeBase.LoadTreeLevel(parentId, parentType, Enums.NodeType.GeneralNotificationType, Enums.TreeType.Standard, 0, 0, Enums.NodeType.None, False, "", -2, 0, Enums.NodeType.None, 0, True, True, False, False, "", False, False, False)
    End Function

#End Region


#Region "VirtualNode"

    ''' <summary>
    ''' Load the root item (virtual node) for the general notification type treelevel
    ''' </summary>
    ''' <param name="provider">The current provider</param>
    ''' <returns>A new VirtualNode object</returns>
    Public Shared Function LoadTreeRoot(ByVal provider As Provider) As VirtualNode
        Dim root As New VirtualNode(provider, Enums.VirtualNodeType.GeneralNotificationTypeRootNode)

        root.Name = Label.GetLabel("@Document_GeneralNotificationType")
        root.HasChildren = True
        ' Parent 26 is used by no other root in these files.
        root.Parent = 26

        Return root
    End Function

#End Region

End Class
End Namespace
