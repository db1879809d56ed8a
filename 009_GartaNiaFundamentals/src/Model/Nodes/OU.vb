' Represents organizational units as permission-bearing nodes of the file tree, and provides the
' queries that load, move and place documents in that tree. Instances come from the Create
' factories, and the Friend constructor always sets NodeType.OU. One factory copies the name, id
' and parent type from an OrganizationalUnit. Each tree query checks the provider and forwards to
' provider.NodeBase, and the queries differ only in TreeType and the parent arguments. The file
' also builds two virtual roots: the per-user OU root, and the daily mail root, whose label can
' carry a document count.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces

Namespace Model.Nodes
    Public Class OU : Inherits NodeBase : Implements IObjectWithPermissions
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
            Me.NodeType = NodeType.OU
        End Sub

        Public Shared Function Create(ByVal provider As Provider) As OU
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New OU(provider)
        End Function

        Public Shared Function Create(ByVal organizationalUnit As OrganizationalUnit) As OU
            ' Rejects both a missing unit and a unit whose Provider is Nothing.
            If organizationalUnit Is Nothing Then Throw New ArgumentNullException("organizationalUnit")
            If organizationalUnit.Provider Is Nothing Then Throw New ArgumentNullException("provider")
            Dim node As OU = New OU(organizationalUnit.Provider)
            node.Name = organizationalUnit.Name
            ' Marked as having children whether or not the unit has any sub-units.
            node.HasChildren = True
            node.Id = organizationalUnit.OrganizationalUnitId
            node.ParentNodeType = organizationalUnit.ParentType
            Return node
        End Function

        ''' <summary>
        ''' Adds no attributes of its own; the element is exactly what NodeBase.ToXml produces.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement

            Dim node As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            Return node
        End Function


        Public Overrides ReadOnly Property Image() As GartaNia.Fundamentals.Enums.Images
            Get
                Dim isOrganization = Me.Disabled
                Dim mImg As Images = Images.OU

                Return mImg
            End Get
        End Property

        ''' <summary>
        ''' Permission data required by IObjectWithPermissions; nothing in this class assigns these,
        ''' so they hold whatever the creator sets.
        ''' </summary>
        Public Property PermissionRootRecordId As Integer Implements IObjectWithPermissions.PermissionRootRecordId
        Public Property PermissionRootTableId As TableId Implements IObjectWithPermissions.PermissionRootTableId
        Public Property PermissionsDisconnected As Boolean Implements IObjectWithPermissions.PermissionsDisconnected


        Public Shared Function LoadTreeLevel(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As NodeType, fileViewId As Integer, nextNodeId As Integer, nextNodeType As NodeType, isOfflineNode As Boolean) As GartaNiaObjectList(Of NodeBase)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' Unlike the other loaders, this one passes the caller's file view id, next-node id
            ' and type, and offline flag through; TreeType stays None.
            Return provider.NodeBase.LoadTreeLevel(parentId, parentType, NodeType.OU, TreeType.None, fileViewId, nextNodeId, nextNodeType, isOfflineNode, "", TreeNodeSearchType.All, 0, NodeType.None, 0, True, True, False, False, "", False, False, False)
        End Function

        ''' <summary>Loads root Nodes of the part of tree containing resources related to a given contact </summary>
        ''' <param name="provider">provider</param>
        ''' <param name="emailAddress">Email Address of contact</param>
        Public Shared Function LoadTreeLevelPart(ByVal provider As Provider, ByVal emailAddress As String, treeType As TreeType, parentId As Integer, parentType As NodeType, ContactTableId As TableId, ContactRecordId As Integer) As GartaNiaObjectList(Of NodeBase)
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            ' The contact is identified by table id and record id as well as the email address;
            ' all of them are passed through unchanged with the OU node type.
            Return provider.NodeBase.LoadTreeLevelPart(NodeType.OU, emailAddress, treeType, parentId, parentType, ContactTableId, ContactRecordId)
        End Function

        Public Shared Function LoadTreeRootPart(ByVal provider As Provider, ByVal emailAddress As String, ContactTableId As TableId, ContactRecordId As Integer) As GartaNiaObjectList(Of NodeBase)
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            ' The root level of the partial tree is requested with TreeType.None, parent id 0 and
            ' parent type NodeType.None.
            Return LoadTreeLevelPart(provider, emailAddress, TreeType.None, 0, NodeType.None, ContactTableId, ContactRecordId)
        End Function

        Public Shared Function LoadTreeRoot(ByVal provider As Provider) As VirtualNode
            Dim root As VirtualNode
            root = New VirtualNode(provider, VirtualNodeType.OURoot)
            ' Provider is dereferenced without a Nothing check, so a null provider raises
            ' NullReferenceException here. The root is labelled with the current user's name
            ' rather than with a label key.
            root.Name = provider.CurrentUser.UserName
            root.HasChildren = True
            root.Parent = VirtualNodeType.FileTree
            Return root
        End Function
        Public Shared Function GetOUPath(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of NodeBase)
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            ' Delegates to GetTreePath with the OU node type; the content and order of the
            ' returned list are decided by provider.NodeBase.
            Return provider.NodeBase.GetTreePath(parentId, parentType, NodeType.OU)
        End Function

        Public Shared Function Move(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of NodeBase)
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            ' Differs from a plain level load only by TreeType.OMove.
            Return provider.NodeBase.LoadTreeLevel(parentId, parentType, NodeType.OU, TreeType.OMove, 0, 0, NodeType.None, False, "", TreeNodeSearchType.All, 0, NodeType.None, 0, True, True, False, False, "", False, False, False)
        End Function
        Public Shared Function DocumentCreateLocation(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of NodeBase)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' Differs from a plain level load only by TreeType.OUCreate.
            Return provider.NodeBase.LoadTreeLevel(parentId, parentType, NodeType.OU, TreeType.OUCreate, 0, 0, NodeType.None, False, "", TreeNodeSearchType.All, 0, NodeType.None, 0, True, True, False, False, "", False, False, False)
        End Function
        Public Overrides ReadOnly Property TypeNameSingle As String
            Get
                Return GartaNia.Fundamentals.Label.GetLabel("@General_Department")
            End Get
        End Property
        Public Overrides ReadOnly Property TypeNamePlural As String
            Get
                Return GartaNia.Fundamentals.Label.GetLabel("@OuTree_Ous")
            End Get
        End Property
        Public Shared Function CreateDailyMailRoot(provider As Provider, loadDailyMailsCount As Boolean, Optional ByVal userId As Integer = -3) As VirtualNode
            Dim mailRoot As VirtualNode
            mailRoot = New VirtualNode(provider, VirtualNodeType.DailyMailRoot)
            ' The count is fetched only when loadDailyMailsCount is True. Any exception while
            ' counting is caught and the plain label is used, so the count never stops the root
            ' from being built. For example, a count of 4 gives the label text followed by " (4)"
            ' and NodeKind DailyMailRootWithDocuments, while a count of 0 keeps the plain label
            ' and leaves NodeKind unchanged.
            If loadDailyMailsCount Then
                Try
                    Dim dailyMailCount As Integer = Model.Document.GetDailyMailDocumentsCount(provider)
                    If dailyMailCount > 0 Then
                        mailRoot.Name = Label.GetLabel("@General_DailyMail", provider) & " (" & dailyMailCount.ToString & ")"
                        mailRoot.NodeKind = NodeKind.DailyMailRootWithDocuments
                    Else
                        mailRoot.Name = Label.GetLabel("@General_DailyMail", provider)
                    End If
                Catch ex As Exception
                    mailRoot.Name = Label.GetLabel("@General_DailyMail", provider)
                End Try
            Else
                mailRoot.Name = Label.GetLabel("@General_DailyMail", provider)
            End If
            ' Built as a leaf with no virtual parent, and its ParentNodeType is set to Document.
            mailRoot.HasChildren = False
            mailRoot.Parent = VirtualNodeType.None
            mailRoot.ParentNodeType = NodeType.Document
            Return mailRoot

        End Function

    End Class

End Namespace
