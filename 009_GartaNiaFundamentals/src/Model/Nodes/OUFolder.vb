' Represents a folder inside an organizational unit as a permission-bearing tree node that keeps
' the id of the OU it belongs to. A node is built either blank or by copying the name, id, OU id
' and parent type from the OUFolder model, and ToXml then writes that OU id as an extra attribute.
' Move loads a tree level in the OUFolderMove variant. Search wraps a text in search preferences
' and a Search object, then asks provider.NodeBase for matching OU folders.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces

Namespace Model.Nodes
    Public Class OUFolder : Inherits NodeBase : Implements IObjectWithPermissions

        ''' <summary>
        ''' Id of the OU containing this folder, copied from the model's OUId and written out as the
        ''' OUID attribute.
        ''' </summary>
        Public Property OUID As Integer

        Public Property PermissionRootRecordId As Integer Implements IObjectWithPermissions.PermissionRootRecordId
        Public Property PermissionRootTableId As TableId Implements IObjectWithPermissions.PermissionRootTableId
        Public Property PermissionsDisconnected As Boolean Implements IObjectWithPermissions.PermissionsDisconnected

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
            Me.NodeType = NodeType.OUFolder
        End Sub

        Public Shared Function Create(ByVal provider As Provider) As OUFolder
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New OUFolder(provider)
        End Function

        Public Shared Function Create(ByVal ouFolder As Global.GartaNia.Fundamentals.Model.OUFolder) As OUFolder
            If ouFolder Is Nothing Then Throw New ArgumentNullException("fileFolder")
            If ouFolder.Provider Is Nothing Then Throw New ArgumentNullException("provider")
            Dim node As OUFolder = New OUFolder(ouFolder.Provider)
            node.Name = ouFolder.Name
            node.Id = ouFolder.OUFolderId
            node.OUID = ouFolder.OUId
            node.ParentNodeType = ouFolder.ParentType
            ' Always marked as having children, without checking for subfolders.
            node.HasChildren = True
            Return node
        End Function

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim node As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            Me.SetAttribute(node, "OUID", OUID)
            Return node
        End Function

        Public Shared Function Move(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of NodeBase)
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            ' Differs from a plain level load only by the OUFolderMove tree type; every other
            ' argument is the shared fixed default set.
            Return provider.NodeBase.LoadTreeLevel(parentId, parentType, NodeType.OUFolder, TreeType.OUFolderMove, 0, 0, NodeType.None, False, "", TreeNodeSearchType.All, 0, NodeType.None, 0, True, True, False, False, "", False, False, False)
        End Function

        Public Shared Function Search(ByVal provider As Provider, ByVal searchString As String) As GartaNiaObjectList(Of NodeBase)
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            ' New preferences are created on each call and only SearchText is set, so every other
            ' search option keeps whatever value Create gives it.
            Dim searchPreferences As Global.GartaNia.Fundamentals.Model.Preferences.SearchUserPreferences = Global.GartaNia.Fundamentals.Model.Preferences.SearchUserPreferences.Create(provider)
            searchPreferences.SearchText = searchString
            ' The two zero arguments here and the empty string passed to SearchOuFolders are
            ' fixed, and callers cannot change them.
            Dim folderSearch As Global.GartaNia.Fundamentals.Model.Search = Global.GartaNia.Fundamentals.Model.Search.Create(provider, searchPreferences, 0, 0)
            Return provider.NodeBase.SearchOuFolders(folderSearch, "")
        End Function

        Public Overrides ReadOnly Property Image() As GartaNia.Fundamentals.Enums.Images
            Get
                Return Images.OUFolder
            End Get
        End Property

        Public Overrides ReadOnly Property TypeNameSingle As String
            Get
                Return GartaNia.Fundamentals.Label.GetLabel("@OUFolder")
            End Get
        End Property

        Public Overrides ReadOnly Property TypeNamePlural As String
            Get
                Return GartaNia.Fundamentals.Label.GetLabel("@OuTree_OuFolders")
            End Get
        End Property

    End Class

End Namespace
