Imports System.Xml
Namespace Model.Nodes
''' <summary>
''' A user group node. Its image, local and external flags and XML all derive from GroupType and
''' SynchronizeSource.
''' </summary>
Partial Public Class GroupNode
    Inherits NodeBase

#Region "Constuctors"


    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
        Me.NodeType = Enums.NodeType.Group
    End Sub

    ''' <summary>
    '''     Create a new group
    ''' </summary>
    ''' <param name="provider">The current provider</param>
    ''' <returns>The new group node</returns>
    Public Shared Function Create(ByVal provider As Provider) As GroupNode
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Return New GroupNode(provider)
    End Function

    ''' <summary>
    '''     Create a new group with user settings
    ''' </summary>
    ''' <param name="provider">The current provider</param>
    ''' <param name="group">The group</param>
    ''' <returns>The new group node</returns>
    Public Shared Function Create(ByVal provider As Provider, ByVal group As Users.Group) As GroupNode
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        ' Sid is not taken from the group, so it stays Nothing until it is set separately.
        Return New GroupNode(provider) With {.Id = group.GroupId, .GroupType = group.GroupType, .Name = group.Name, .Disabled = group.Disabled, .Description = group.Description, .SynchronizeSource = group.SynchronizeSource, .OrganizationalUnit = group.OrganizationalUnit, .SecurityGroup = group.SecurityGroup, .MailGroup = group.MailGroup}
    End Function

#End Region

#Region "Properties"
    Public Property SynchronizeSource As Enums.SynchronizeSource
    Public Property Sid As String
    Public ReadOnly Property IsLocalGroup As Boolean
        Get
            Return Me.GroupType = Users.Group.GroupTypes.Local
        End Get
    End Property

    ''' <summary>
    ''' New nodes default to AD. Create(provider) leaves it there, so IsLocalGroup is False unless
    ''' GroupType is set.
    ''' </summary>
    Public Property GroupType As Users.Group.GroupTypes = Users.Group.GroupTypes.AD
    Public Overrides ReadOnly Property Image() As Enums.Images
        Get
            ' The icon depends on three values, so changing Disabled, GroupType or
            ' SynchronizeSource changes the image.
            Return Users.Group.Image(Disabled, Me.GroupType, SynchronizeSource)
        End Get
    End Property

    Public ReadOnly Property IsExternalGroup() As Boolean
        Get
            ' This relies on enum order. Every source declared after Gartania counts as external,
            ' so adding a source after it or reordering the enum changes this result.
            Return (Me.SynchronizeSource > Enums.SynchronizeSource.Gartania)
        End Get
    End Property

    Public Property OrganizationalUnit As Boolean
    Public Property SecurityGroup As Boolean
    Public Property MailGroup As Boolean

    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
        Dim result = MyBase.ToXml(parentElement)

        SetAttribute(result, "isLocal", GroupType)
        SetAttribute(result, "synchronizeSource", SynchronizeSource)
        SetAttribute(result, "sid", Sid)
        SetAttribute(result, "organizationalUnit", OrganizationalUnit)
        SetAttribute(result, "securityGroup", SecurityGroup)
        SetAttribute(result, "mailGroup", MailGroup)

        Return result
    End Function

#End Region

#Region "TreeLevel"
    ''' <summary>
    '''     Load all group child nodes
    ''' </summary>
    ''' <param name="provider">The current provider</param>
    ''' <param name="parentId">The id of the parent group</param>
    ''' <param name="parentType">The type of the parent group</param>
    ''' <returns>A GartaNiaObjectList containing all group nodes</returns>
    Public Shared Function LoadTreeLevel(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As Enums.NodeType, Optional ByVal treeType As Enums.TreeType = Enums.TreeType.Standard) As GartaNiaObjectList(Of NodeBase)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        ' Unlike the other node types, the caller can choose the tree type here. The rest of the
        ' argument tail matches the other LoadTreeLevel calls.
        Return provider.NodeBase.LoadTreeLevel(parentId, parentType, Enums.NodeType.Group, treeType, 0, 0, Enums.NodeType.None, False, "", -2, 0, Enums.NodeType.None, 0, True, True, False, False, "", False, False, False)
    End Function

#End Region

#Region "VirtualNode"

    ''' <summary>
    '''     Load the root item (virtual node) for the group treelevel
    ''' </summary>
    ''' <param name="provider">The current provider</param>
    ''' <returns>A new VirtualNode object</returns>
    Public Shared Function LoadTreeRoot(ByVal provider As Provider) As VirtualNode
        Dim root As New VirtualNode(provider, Enums.VirtualNodeType.GroupRootNode)

        root.Name = Label.GetLabel("@General_Groups")
        root.HasChildren = True
        ' Only the main group root uses 9. The local, AD, Entra ID and contact roots below all use
        ' 58.
        root.Parent = 9

        Return root
    End Function

    ''' <summary>
    '''     Load the root item (virtual node) for the local group treelevel
    ''' </summary>
    ''' <param name="provider">The current provider</param>
    ''' <returns>A new VirtualNode object</returns>
    Public Shared Function LoadTreeRootLocalGroup(ByVal provider As Provider) As VirtualNode
        Dim root As New VirtualNode(provider, Enums.VirtualNodeType.GroupLocalGroupsNode)

        root.Name = Label.GetLabel("@General_LocalGroups")
        root.HasChildren = True
        root.Parent = 58

        Return root
    End Function

    ''' <summary>
    '''     Load the root item (virtual node) for the ad group treelevel
    ''' </summary>
    ''' <param name="provider">The current provider</param>
    ''' <returns>A new VirtualNode object</returns>
    Public Shared Function LoadTreeRootADGroup(ByVal provider As Provider) As VirtualNode
        Dim root As New VirtualNode(provider, Enums.VirtualNodeType.GroupADGroupsNode)

        root.Name = Label.GetLabel("@General_ADGroups")
        root.HasChildren = True
        root.Parent = 58

        Return root
    End Function

    ''' <summary>
    '''     Load the root item (virtual node) for the Entra ID group treelevel
    ''' </summary>
    ''' <param name="provider">The current provider</param>
    ''' <returns>A new VirtualNode object</returns>
    Public Shared Function LoadTreeRootEntryIdGroup(ByVal provider As Provider) As VirtualNode
        Dim root As New VirtualNode(provider, Enums.VirtualNodeType.GroupEntryIdGroup)

        root.Name = Label.GetLabel("@EntraId_Groups")
        root.HasChildren = True
        root.Parent = 58
        ' This is the only root in these files that sets Expanded or IsOverrideExpanded; the two
        ' are set together.
        root.Expanded = False
        root.IsOverrideExpanded = True

        Return root
    End Function

    ''' <summary>
    '''     Load the root for the group treelevel
    ''' </summary>
    ''' <param name="provider">The current provider</param>
    ''' <returns>A new VirtualNode object</returns>
    Public Shared Function LoadContactGroupTreeRoot(ByVal provider As Provider) As VirtualNode
        ' The contact tree's top root uses JournalGroupsNode rather than GroupRootNode, with the
        ' same label as the plain group root.
        Dim root As New VirtualNode(provider, Enums.VirtualNodeType.JournalGroupsNode)

        root.Name = Label.GetLabel("@General_Groups")
        root.HasChildren = True
        root.Parent = 58

        Return root
    End Function

    ''' <summary>
    '''     Load the root for the local group treelevel
    ''' </summary>
    ''' <param name="provider">The current provider</param>
    ''' <returns>A new VirtualNode object</returns>
    Public Shared Function LoadContactLocalGroupTreeRoot(ByVal provider As Provider) As VirtualNode
        ' Builds exactly the same node as LoadTreeRootLocalGroup.
        Dim root As New VirtualNode(provider, Enums.VirtualNodeType.GroupLocalGroupsNode)

        root.Name = Label.GetLabel("@General_LocalGroups")
        root.HasChildren = True
        root.Parent = 58

        Return root
    End Function

    ''' <summary>
    '''     Load the root for the ad group treelevel
    ''' </summary>
    ''' <param name="provider">The current provider</param>
    ''' <returns>A new VirtualNode object</returns>
    Public Shared Function LoadContactADGroupTreeRoot(ByVal provider As Provider) As VirtualNode
        ' Builds exactly the same node as LoadTreeRootADGroup.
        Dim root As New VirtualNode(provider, Enums.VirtualNodeType.GroupADGroupsNode)

        root.Name = Label.GetLabel("@General_ADGroups")
        root.HasChildren = True
        root.Parent = 58

        Return root
    End Function
#End Region
End Class
End Namespace
