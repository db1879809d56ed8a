' Builds tree nodes for a database-backed node provider: group folders, icon folders, journal
' items, letter mailing lists, mail list types, and the structure tree along the path to a chosen
' node. Each loader calls a small *_DR helper that runs a stored procedure and returns a
' SqlDataReader opened with CommandBehavior.CloseConnection. The loader wraps that reader in a
' typed row reader, maps each row to a node, and closes the reader, which also closes the
' connection. GetTreeToNode reads a flat list of nodes, sorts it, treats each node whose parent is
' not in the list as top level, and lets BuildHierarchy attach children recursively by matching
' Parent and ParentNodeType. The License property loads the license on first access under
' LockObject and caches it in _License.
Imports System.ComponentModel
Imports Microsoft.Data
Imports GartaNia.Fuma.StringHelp.Functions
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Fundamentals.Model.HierachyItems.Template
Imports GartaNia.Fundamentals.Model.License
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.Model.DocumentViews
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Providers.Database
    Partial Public Class NodeBase
        Inherits GartaNia.Fundamentals.Model.Providers.Nodes.NodeBase

        ''' <summary>
        ''' The parameter is typed as the database Provider, which is the type that DatabaseProvider
        ''' later casts the base Provider back to; every loader in this class goes through that
        ''' cast.
        ''' </summary>
        Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Providers.Database.Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property DatabaseProvider As GartaNia.Fundamentals.Model.Providers.Database.Provider
            Get
                ' DirectCast performs no conversion, so this throws an InvalidCastException if the
                ' base Provider is any other provider type.
                Return DirectCast(Provider, GartaNia.Fundamentals.Model.Providers.Database.Provider)
            End Get
        End Property

#Region "    License    "
        ''' <summary>
        ''' Loads the license only on first use and caches it in _License, so later reads skip the
        ''' database calls.
        ''' </summary>
        Private ReadOnly Property License As GartaNia.Fundamentals.Model.License.License
            Get
                ' The lock makes the null check and the load one step, so two threads reading at
                ' the same time cannot both run the reload and overwrite each other's license.
                SyncLock LockObject
                    ' The cache counts as filled only once _License is non-Nothing. If the setting
                    ' is missing or is not a StringValue, _License stays Nothing, and the reload
                    ' and synchronize calls run again on every access.
                    If Me._License Is Nothing Then
                        GartaNia.Fundamentals.Model.License.License.ReloadLicense(Me.DatabaseProvider)
                        Settings.SynchronizeCountConcurentUsers(Me.DatabaseProvider)
                        Dim correctKey As GartaNia.Fundamentals.Model.License.License.TypeCorrectLicenseKey = GartaNia.Fundamentals.Model.License.License.TypeCorrectLicenseKey.Unknown
                        Dim correctKeyInfoMessage As String = String.Empty
                        ' The license text is stored as the AddlicenseKey setting; GetLicense
                        ' below builds the license object from that text.
                        Dim settingValue As GartaNia.Fundamentals.Model.Setting.Value = GartaNia.Fundamentals.Model.Setting.Value.LoadById(Me.DatabaseProvider, GartaNia.Fundamentals.Model.Setting.SettingEnum.AddlicenseKey)
                        If settingValue IsNot Nothing Then
                            Dim stringSetting As GartaNia.Fundamentals.Model.Setting.StringValue = TryCast(settingValue, GartaNia.Fundamentals.Model.Setting.StringValue)
                            If stringSetting IsNot Nothing Then
                                ' The string value is read through the setting's indexer with
                                ' TypeSetting.UserSetting and False before it is handed to
                                ' GetLicense.
                                Dim licenseTxt As String = stringSetting(GartaNia.Fundamentals.Model.Setting.TypeSetting.UserSetting, False)
                                Me._License = GartaNia.Fundamentals.Model.License.License.GetLicense(Me.DatabaseProvider, licenseTxt, correctKey, correctKeyInfoMessage)
                            End If
                        End If
                    End If
                    ' The provider is reassigned on every access, including cache hits, so the
                    ' returned license always points at this instance's database provider.
                    If Me._License IsNot Nothing Then
                        Me._License.Provider = Me.DatabaseProvider
                    End If
                    ' Callers must handle Nothing, which is returned when no usable license key
                    ' setting was found.
                    Return Me._License
                End SyncLock
            End Get
        End Property
#End Region

#Region "    Internal Methods   "
        ''' <summary>
        '''     A Function that includes several actions:
        '''     a.	Gets the parentId der parameter "Id", which should be the NodeType "Groupfolder"
        '''     b.	Gets all elements
        ''' </summary> 
        Private Function GroupNode_LoadTreeLevel(ByVal parentId As Integer, ByVal parentType As NodeType, ByVal loadDisabledGroups As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            ' The result list is filled by one of two paths: the root path for the listed group
            ' folder ids, or the default path that loads the direct children of parentId.
            Dim nodeList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)

            ' Only a Groupfolder parent with one of these five ids takes the root path; every
            ' other combination, including these ids with another node type, falls through to the
            ' single-level load below.
            If parentType = NodeType.Groupfolder AndAlso
               (parentId = 9 _
               OrElse parentId = 104 _
               OrElse parentId = 103 _
               OrElse parentId = 52 _
               OrElse parentId = 112) Then

                ' First reads every group's parent id into memory so HasChildren can be answered
                ' per group without a query per row. This reader is read to the end and closed
                ' before the next one opens, so only one connection is open at a time.
                Dim groupParents As New GetGroupParents(Me.GetGroupParents_DR)
                ' ArrayList.Contains is a linear search, so marking children costs roughly the
                ' number of groups multiplied by the number of parent entries.
                Dim parentIds As New ArrayList
                Try
                    Do While groupParents.Read
                        parentIds.Add(groupParents.ParentId)
                    Loop
                Finally
                    ' Closing the reader in Finally also closes its connection, because the reader
                    ' was opened with CloseConnection.
                    groupParents.Close()
                End Try

                ' Ids 104, 103 and 112 are passed on as @NodeTypeId, while 9 and 52 send the
                ' default 0. For example, parentId 104 runs Group_GetGroupRoots with @NodeTypeId =
                ' 104, and parentId 9 runs it with 0.
                Dim idForRoots As Integer = 0
                If parentId = 104 OrElse parentId = 103 OrElse parentId = 112 Then
                    idForRoots = parentId
                End If

                ' The root query does not take parentId as a parent filter; it only receives
                ' idForRoots.
                Dim groupSubLevel As New GetGroupRoots(Me.GetGroupRoots_DR(idForRoots))
                Try

                Do While groupSubLevel.Read
                    Dim groupNode As New GroupNode(Me.DatabaseProvider)
                    groupNode.Id = groupSubLevel.Id
                    groupNode.Name = groupSubLevel.Name
                    ' Parent is the folder that was opened, not a value from the row, so the root
                    ' groups appear directly beneath that folder in the tree.
                    groupNode.Parent = parentId
                    groupNode.ParentNodeType = NodeType.Groupfolder
                    groupNode.ToolTip = ""
                    groupNode.Disabled = groupSubLevel.Disabled
                    groupNode.GroupType = groupSubLevel.Local
                    groupNode.SynchronizeSource = groupSubLevel.SynchronizeSource
                    groupNode.OrganizationalUnit = groupSubLevel.OrganizationalUnit
                    groupNode.SecurityGroup = groupSubLevel.SecurityGroup
                    groupNode.MailGroup = groupSubLevel.MailGroup
                    groupNode.Sid = groupSubLevel.Sid
                    ' A group gets an expander only if its id occurs as a parent in
                    ' Group_GetGroupParents. A group with no subgroups gets HasChildren = False.
                    If parentIds.Contains(groupNode.Id) Then
                        groupNode.HasChildren = True
                    Else
                        groupNode.HasChildren = False
                    End If

                    ' Disabled groups are added only when the caller requests them; enabled groups
                    ' are always added.
                    If groupNode.Disabled Then
                        If loadDisabledGroups Then
                            nodeList.Add(groupNode)
                        End If
                    Else
                        nodeList.Add(groupNode)
                    End If
                Loop

                Finally
                    ' The reader is closed even if mapping a row throws, which frees the
                    ' connection before the exception reaches the caller.
                    groupSubLevel.Close()
                End Try


                ' Returns early, so the default single-level load below never runs for the root
                ' folder ids.
                Return nodeList
            End If
            ' Same parent scan as in the root path, repeated for the default path so HasChildren
            ' is computed the same way.
            Dim groupParentsDefault As New GetGroupParents(Me.GetGroupParents_DR)
            Dim parentIdsDefault As New ArrayList
            Try
                Do While groupParentsDefault.Read
                    parentIdsDefault.Add(groupParentsDefault.ParentId)
                Loop
            Finally
                groupParentsDefault.Close()
            End Try

            ' Loads only the groups whose parent is parentId; deeper levels are loaded when the
            ' user expands a child node.
            Dim groupSubLevelDefault As New GetGroupSingleLevel(Me.GetGroupSingleLevel_DR(parentId))
            Try

            Do While groupSubLevelDefault.Read
                Dim groupNode As New GroupNode(Me.DatabaseProvider)
                groupNode.Id = groupSubLevelDefault.Id
                groupNode.Name = groupSubLevelDefault.Name
                ' Unlike the root path, Parent comes from the row, while ParentNodeType is taken
                ' from the caller's parentType.
                groupNode.Parent = groupSubLevelDefault.ParentId
                groupNode.ParentNodeType = parentType
                groupNode.ToolTip = ""
                groupNode.Disabled = groupSubLevelDefault.Disabled
                groupNode.GroupType = groupSubLevelDefault.Local
                groupNode.SynchronizeSource = groupSubLevelDefault.SynchronizeSource
                groupNode.OrganizationalUnit = groupSubLevelDefault.OrganizationalUnit
                groupNode.SecurityGroup = groupSubLevelDefault.SecurityGroup
                groupNode.MailGroup = groupSubLevelDefault.MailGroup
                groupNode.Sid = groupSubLevelDefault.Sid
                ' Same HasChildren rule as in the root path: true only when this group's id
                ' appears in the parent list.
                If parentIdsDefault.Contains(groupNode.Id) Then
                    groupNode.HasChildren = True
                Else
                    groupNode.HasChildren = False
                End If

                ' Same disabled filter as in the root path.
                If groupNode.Disabled Then
                    If loadDisabledGroups Then
                        nodeList.Add(groupNode)
                    End If
                Else
                    nodeList.Add(groupNode)
                End If
            Loop

            Finally
                ' Closes the reader, and with it the connection, on both success and failure.
                groupSubLevelDefault.Close()
            End Try

            Return nodeList
        End Function
        ''' <summary>
        ''' Creates a SqlDataReader using a SqlCommand for the Stored Procedure "[Group_GetGroupParents]"
        ''' </summary> 
        Private Function GetGroupParents_DR() As SqlClient.SqlDataReader
            ' The connection is neither disposed nor closed here. Ownership passes to the returned
            ' reader through CloseConnection, so every caller must Close that reader.
            Dim con As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim com As New SqlClient.SqlCommand("Group_GetGroupParents", con)
            com.CommandType = CommandType.StoredProcedure
            con.Open()
            ' Execute the command
            Dim sqlDr As SqlClient.SqlDataReader
            ' CloseConnection ties the connection's lifetime to the reader. Closing the reader
            ' closes the connection.
            sqlDr = com.ExecuteReader(CommandBehavior.CloseConnection)
            Return sqlDr
        End Function

        ''' <summary>
        ''' Creates a SqlDataReader using a SqlCommand for the Stored Procedure "[Group_GetGroupRoots]"
        ''' </summary> 
        Private Function GetGroupRoots_DR(Optional ByVal nodeTypeId As Integer = 0) As SqlClient.SqlDataReader
            ' Opens a fresh connection per call, using the same ownership rule as
            ' GetGroupParents_DR: the caller's Close on the reader releases it.
            Dim con As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim com As New SqlClient.SqlCommand("Group_GetGroupRoots", con)
            ' With the optional argument omitted, @NodeTypeId is 0, which is also what
            ' GroupNode_LoadTreeLevel sends for ids 9 and 52.
            com.Parameters.Add("@NodeTypeId", SqlDbType.Int).Value = nodeTypeId
            com.CommandType = CommandType.StoredProcedure
            con.Open()
            ' Execute the command
            Dim sqlDr As SqlClient.SqlDataReader
            ' Returned open; GroupNode_LoadTreeLevel closes it in its Finally block.
            sqlDr = com.ExecuteReader(CommandBehavior.CloseConnection)
            Return sqlDr
        End Function

        ''' <summary>
        ''' Creates a SqlDataReader using a SqlCommand for the Stored Procedure "[Group_GetGroupSingleLevel]"
        ''' </summary>
        Private Function GetGroupSingleLevel_DR(ByVal parentId As Integer) As SqlClient.SqlDataReader
            ' Connection lifetime is handed to the returned reader, as in the other *_DR helpers.
            Dim con As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim com As New SqlClient.SqlCommand("Group_GetGroupSingleLevel", con)
            ' @ParentId selects the level whose direct children are returned.
            com.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
            com.CommandType = CommandType.StoredProcedure
            con.Open()
            ' Execute the command
            Dim sqlDr As SqlClient.SqlDataReader
            sqlDr = com.ExecuteReader(CommandBehavior.CloseConnection)
            Return sqlDr
        End Function

        ''' <summary>
        '''     A Function that includes several actions:
        '''     a.	Gets the parentId der parameter "Id", which should be the NodeType "IconFolder"
        '''     b.	Gets all elements
        ''' </summary> 
        Private Function IconFolder_LoadTreeLevel(ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            ' The list created here is replaced by the result of one of the two loaders below.
            Dim nodeList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)

            ' A Groupfolder parent with id 43, 51 or 54 loads the icon folder roots; any other
            ' parent loads the icon folders directly below parentId.
            If parentType = NodeType.Groupfolder AndAlso
                (parentId = 43 _
                OrElse parentId = 51 _
                OrElse parentId = 54) Then
                nodeList = IconFolder_LoadRoots(parentId, parentType)
            Else
                nodeList = IconFolder_LoadLevel(parentId, parentType)
            End If

            Return nodeList
        End Function

        ''' <summary>
        ''' Each root icon folder is placed under the requesting parentId and parentType, so the
        ''' roots attach to the group folder that was expanded.
        ''' </summary>
        Private Function IconFolder_LoadRoots(ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            Dim nodeList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            Dim sqlDataReader As GetIconFolderRoots
            ' An error raised while reading closes the reader and is passed on to the caller.
            Try
                ' The reader is created inside Try. If GetIconFolderRoots_DR throws, sqlDataReader
                ' is still Nothing and the Catch block skips Close.
                sqlDataReader = New GetIconFolderRoots(Me.GetIconFolderRoots_DR)
                Do While sqlDataReader.Read
                    Dim node As New IconFolderNode(Me.DatabaseProvider)
                    node.Id = sqlDataReader.Id
                    node.Name = sqlDataReader.Name
                    node.Parent = parentId
                    node.ParentNodeType = parentType
                    node.ToolTip = ""
                    ' Every icon folder gets an expander without a child check; whether it really
                    ' has children is known only once it is expanded.
                    node.HasChildren = True
                    nodeList.Add(node)
                Loop
                ' On success the reader is closed here; on failure the Catch block below closes
                ' it, so the connection is released on both paths.
                sqlDataReader.Close()
            Catch
                If sqlDataReader IsNot Nothing Then
                    sqlDataReader.Close()
                End If
                ' A bare Throw rethrows the original exception with its stack trace intact.
                Throw
            End Try
            Return nodeList
        End Function

        ''' <summary>
        ''' Loads one level of icon folders below parentId, using the same mapping and
        ''' close-on-both-paths handling as IconFolder_LoadRoots.
        ''' </summary>
        Private Function IconFolder_LoadLevel(ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            Dim nodeList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            Dim sqlDataReader As GetIconFolderSingleLevel
            Try
                ' A failure inside the _DR call leaves sqlDataReader as Nothing, so the Catch
                ' block only rethrows.
                sqlDataReader = New GetIconFolderSingleLevel(Me.GetIconFolderSingleLevel_DR(parentId))
                Do While sqlDataReader.Read
                    Dim node As New IconFolderNode(Me.DatabaseProvider)
                    node.Id = sqlDataReader.Id
                    node.Name = sqlDataReader.Name
                    ' Parent and ParentNodeType come from the caller rather than the row, so every
                    ' node in the result hangs directly under the node that was expanded.
                    node.Parent = parentId
                    node.ParentNodeType = parentType
                    node.ToolTip = ""
                    ' As with the roots, every folder is marked as expandable without a child
                    ' query.
                    node.HasChildren = True
                    nodeList.Add(node)
                Loop
                sqlDataReader.Close()
            Catch
                If sqlDataReader IsNot Nothing Then
                    sqlDataReader.Close()
                End If
                Throw
            End Try
            Return nodeList
        End Function


        ''' <summary>
        ''' GetIconFolderRoots will return a SqlDataReader by calling the GetIconFolderRoots_DR function
        ''' </summary>
        Private Function GetIconFolderRoots_DR() As SqlClient.SqlDataReader
            ' IconFolder_GetTreeRoots takes no parameters. The parentId used for roots only
            ' affects how the nodes are labeled in IconFolder_LoadRoots.
            Dim con As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim com As New SqlClient.SqlCommand("IconFolder_GetTreeRoots", con)
            com.CommandType = CommandType.StoredProcedure
            con.Open()
            ' Execute the command
            Dim sqlDr As SqlClient.SqlDataReader
            ' The returned reader owns the connection; IconFolder_LoadRoots closes it.
            sqlDr = com.ExecuteReader(CommandBehavior.CloseConnection)

            Return sqlDr
        End Function


        ''' <summary>
        ''' Creates a SqlDataReader using a SqlCommand for the Stored Procedure "[IconFolder_GetTreeLevel]"
        ''' </summary>
        Private Function GetIconFolderSingleLevel_DR(ByVal parentId As Integer) As SqlClient.SqlDataReader
            Dim con As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            ' The procedure name is IconFolder_GetTreeLevel, even though the helper and reader
            ' types are named SingleLevel.
            Dim com As New SqlClient.SqlCommand("IconFolder_GetTreeLevel", con)
            com.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
            com.CommandType = CommandType.StoredProcedure
            con.Open()
            ' Execute the command
            Dim sqlDr As SqlClient.SqlDataReader
            ' The returned reader owns the connection; IconFolder_LoadLevel closes it.
            sqlDr = com.ExecuteReader(CommandBehavior.CloseConnection)

            Return sqlDr
        End Function

        ''' <summary>
        ''' Loads the journal items below parentId. As with the icon folder loaders, errors propagate
        ''' to the caller, and Finally still closes the reader and with it the connection.
        ''' </summary>
        Private Function JournalItemNode_LoadTreeLevel(ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            ' Each journal row becomes a JournalItemNode placed under parentId.
            Dim nodeList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            Dim journalItemReader As JournalItems
            Try
                journalItemReader = New JournalItems(Me.JournalItems_DR(parentId))
                Do While journalItemReader.Read

                    Dim node As New JournalItemNode(Me.DatabaseProvider)
                    ' The node id is the row's JournalId, so Id values here are journal ids.
                    node.Id = journalItemReader.JournalId
                    node.Alias = journalItemReader.Alias
                    node.Name = journalItemReader.Name
                    ' The journal description is shown as the tooltip. Most other loaders here set
                    ' an empty tooltip.
                    node.ToolTip = journalItemReader.Description
                    node.Parent = parentId
                    ' Every journal item is marked as expandable; its children are loaded through
                    ' this same method when it is opened.
                    node.HasChildren = True
                    ' A row the user is not allowed to use still appears in the tree, but as a
                    ' disabled node.
                    node.Disabled = Not journalItemReader.Allowed
                    nodeList.Add(node)

                Loop
            Finally
                If journalItemReader IsNot Nothing Then
                    journalItemReader.Close()
                End If
            End Try
            Return nodeList
        End Function

        ''' <summary>
        ''' Opens the connection before executing, so an error at Open leaves nothing to clean up
        ''' beyond the unopened objects.
        ''' </summary>
        Private Function JournalItems_DR(ByVal parentId As Integer) As SqlClient.SqlDataReader
            Dim Con As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim Com As New SqlClient.SqlCommand("JournalTree_SelectByParentId", Con)

            Com.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
            Com.CommandType = CommandType.StoredProcedure

            Con.Open()
            ' Execute the command
            Dim Dr As SqlClient.SqlDataReader
            ' If ExecuteReader throws, there is no reader yet to own the connection. The command
            ' and connection are therefore disposed here before the error is rethrown.
            Try
                ' On success the reader owns the connection through CloseConnection, and
                ' JournalItemNode_LoadTreeLevel closes it in its Finally block.
                Dr = Com.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                Com.Dispose()
                Con.Dispose()
                Throw
            End Try

            Return Dr
        End Function

        ''' <summary>
        ''' Builds the chain of journal nodes from the root of the document structure tree down to
        ''' the given id, returned as a flat list in the order GetTreePath yields.
        ''' </summary>
        Private Function JournalItemNode_GetTreePath(ByVal id As Integer, ByVal nodeType As NodeType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)

            Dim nodeList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)

            ' The path is resolved against TreeType.Document_Structure, so only path elements from
            ' that tree are returned.
            Dim parentPath As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.PathElement) = Global.GartaNia.Fundamentals.Model.PathElement.GetTreePath(Me.DatabaseProvider, id, nodeType, TreeType.Document_Structure)

            For Each prt As GartaNia.Fundamentals.Model.PathElement In parentPath
                Dim node As JournalItemNode
                ' Only Journal elements are accepted. Any other type in the path throws, so the
                ' whole path must consist of journal items.
                Select Case prt.Type
                    Case NodeType.Journal
                        node = New JournalItemNode(Me.DatabaseProvider)
                    Case Else
                        Throw New Exception("Not implemented type for Templates")
                End Select
                node.Id = prt.Id
                node.Name = prt.Name
                ' Parent and ParentNodeType come from each path element, which links the returned
                ' nodes to one another as a chain.
                node.Parent = prt.ParentId
                node.ParentNodeType = prt.ParentType
                node.ToolTip = ""
                ' Every node on the path is expandable, so the tree can open each step down to the
                ' target.
                node.HasChildren = True
                nodeList.Add(node)
            Next

            Return nodeList
        End Function

        ''' <summary>
        ''' Loads the letter mailing lists of the current user as leaf nodes under one fixed group
        ''' folder; there are no parameters because the placement never changes.
        ''' </summary>
        Private Function LetterMailingList_LoadTreeLevel() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            Dim nodeList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)

            ' The lists are selected by the provider's UserId, so each user sees only the lists
            ' returned for that id.
            Dim letterMailingListList = Me.DatabaseProvider.LetterMailingList.LoadByUserId(Me.DatabaseProvider.UserId)
            ' A Nothing or empty result gives an empty node list rather than an error.
            If letterMailingListList IsNot Nothing AndAlso letterMailingListList.Count > 0 Then
                For Each letterMailingList As Model.LetterMailing.LetterMailingList In letterMailingListList
                    Dim node As New LetterMailingListNode(Me.DatabaseProvider)
                    node.Id = letterMailingList.LetterMailingListId
                    node.Name = letterMailingList.Name
                    ' Every list is placed under group folder 70 of type Groupfolder, whatever
                    ' node the caller expanded.
                    node.Parent = 70
                    node.ParentNodeType = Fundamentals.Enums.NodeType.Groupfolder
                    ' IsShared is copied through so the tree can tell shared lists apart from the
                    ' user's own.
                    node.IsShared = letterMailingList.IsShared
                    node.ToolTip = ""
                    node.HasChildren = False
                    nodeList.Add(node)
                Next
            End If

            Return nodeList
        End Function

        ''' <summary>
        ''' Produces mail list type nodes only for a Groupfolder parent with id 42.
        ''' </summary>
        Private Function MailListTypeNode_LoadTreeLevel(ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            If parentType = NodeType.Groupfolder AndAlso parentId = 42 Then

                ' LoadAll is called with CheckPermission.No and False, so the list is not filtered
                ' by a permission check in this call.
                Dim mailListTypeList = Me.DatabaseProvider.MailListType.LoadAll(Model.MailList.MailListType.CheckPermission.No, False)
                Dim nodeList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)

                For Each mailListType As Model.MailList.MailListType In mailListTypeList
                    Dim node As New MailListTypeNode(Me.DatabaseProvider)
                    node.Id = mailListType.MailListTypeId
                    node.Name = mailListType.Name
                    node.Parent = parentId
                    node.ParentNodeType = parentType
                    node.ToolTip = ""
                    ' Mail list types are leaves in the tree, so no expander is shown.
                    node.HasChildren = False

                    nodeList.Add(node)
                Next

                Return nodeList
            End If
        End Function

        ''' <summary>
        ''' Appends recursively all nodes of the list that are subordinated to the given node as its child nodes.
        ''' </summary>
        Private Sub BuildHierarchy(ByVal topLevelNode As GartaNia.Fundamentals.Model.Nodes.NodeBase, ByVal parentNodeList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase))
            ' A node counts as a child only if both its Parent id and its ParentNodeType match the
            ' parent's Id and NodeType. An equal id of a different node type is therefore not
            ' linked. Children are appended in list order, so a list sorted beforehand keeps that
            ' order in the tree.
            topLevelNode.ChildNodes.AddRange(parentNodeList.Where(Function(node)
                                                                      Return node.Parent = topLevelNode.Id AndAlso node.ParentNodeType = topLevelNode.NodeType
                                                                  End Function))
            ' Recursion stops at nodes with no matching children. Calling this twice on the same
            ' node appends the same children a second time, because AddRange does not check for
            ' existing entries.
            For Each childNode As GartaNia.Fundamentals.Model.Nodes.NodeBase In topLevelNode.ChildNodes
                Me.BuildHierarchy(childNode, parentNodeList)
            Next
        End Sub

        ''' <summary>
        ''' Loads all folders and files of the structure tree along the path of the passed OU, folder or file.
        ''' </summary>
        ''' <param name="id">The identifier of the node down to which all child folders and files are to be loaded..</param>
        ''' <param name="treeNodeType">The node type of the file to reach.</param>
        ''' <param name="isShortcut">if set to <c>true</c> this method will deliver a value <c>true</c> in the node objects if they are shortcuts.</param>
        ''' <returns>
        ''' Returns a list of Node objects covering the structure tree path down to the selected OU/folder or file and all their child folders and files 
        ''' </returns>
        Public Overrides Function GetTreeToNode(ByVal id As Integer, _
                                                     ByVal treeNodeType As NodeType, _
                                                     ByVal isShortcut As Boolean, _
                                                     ByVal fileViewId As Integer, _
                                                     ByVal nextNodeId As Integer, _
                                                     ByVal nextNodeType As NodeType, _
                                                     ByVal isOfflineNode As Boolean,
                                                     ByVal showFormFolders As Boolean,
                                                     ByVal showShortCuts As Boolean,
                                                     ByVal showDocuments As Boolean) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            'Create variables.
            Dim nodes As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            ' These typed variables are aliases of currentNode, used to reach subtype properties
            ' while one row is being mapped.
            Dim currentNode As GartaNia.Fundamentals.Model.Nodes.NodeBase
            Dim file As GartaNia.Fundamentals.Model.Nodes.File
            Dim fileFolder As GartaNia.Fundamentals.Model.Nodes.FileFolder
            Dim document As GartaNia.Fundamentals.Model.Nodes.Document

            'Load all ancestors until the topmost OU so that the user is able to browse back the whole tree.
            'Execute the stored procedure and go through all ancestor OUs and read out all information.
            Dim treeLoader As New LoadTreeToNode(Me.LoadTreeToNode_DR(id, _
                                                                     treeNodeType, _
                                                                     isShortcut, _
                                                                     fileViewId, _
                                                                     nextNodeId, _
                                                                     nextNodeType,
                                                                     isOfflineNode,
                                                                     showFormFolders,
                                                                     showShortCuts,
                                                                     showDocuments))
            ' Every row of Tree_GetTreeToNode becomes one node. Rows arrive as a flat list and are
            ' linked into a hierarchy only after the reader is closed.
            Try
                Do While treeLoader.Read()
                    ' The numeric NodeType of the row selects which node subclass is created and
                    ' which extra columns are copied.
                    Select Case CType(treeLoader.NodeType, NodeType)
                        'If the ancestor is a file, then create a new file instance, otherwise a outer unit.
                        Case NodeType.File
                            ' Files carry shortcut, offline, status, lock and numbering data from
                            ' the row.
                            currentNode = New GartaNia.Fundamentals.Model.Nodes.File(Me.DatabaseProvider)
                            'Set the further properties of the file.
                            file = currentNode
                            file.IsShortCut = treeLoader.IsShortCut
                            If file.IsShortCut Then
                                ' A shortcut file changes its NodeType to FileShortcut. Because
                                ' BuildHierarchy compares a child's ParentNodeType with this
                                ' NodeType, children attach to a shortcut file only if their
                                ' ParentType is FileShortcut.
                                file.NodeType = Enums.NodeType.FileShortcut
                            End If

                            file.IsOffline = treeLoader.IsOffline
                            If file.IsOffline Then
                                ' FullOffline is used only when the row is offline; otherwise the
                                ' state is reset to NotSet, so a stale value cannot appear on a
                                ' node that is online.
                                file.OfflineState = CType(treeLoader.FullOffline, Enums.OfflineState)
                            Else
                                file.OfflineState = Enums.OfflineState.NotSet
                            End If
                            file.FileTypeId = treeLoader.TypeId
                            file.Status = treeLoader.Status
                            file.Locked = treeLoader.Locked
                            file.DisplayNamePattern = treeLoader.DisplayNamePattern
                            file.Title = treeLoader.Name
                            file.Number = treeLoader.Number
                            file.FileId = treeLoader.FileId
                            ' This value is overwritten to True further down, because File is
                            ' neither a Document nor a Folder.
                            file.HasChildren = treeLoader.HasChildNodes
                            file.HasChildDocuments = treeLoader.HasDocumentsOrDocumentShortCuts

                            ' Clears the typed alias only; the object is still held by currentNode
                            ' and is finished below.
                            file = Nothing
                        Case NodeType.Folder
                            ' Folders copy the owning file's id, title, number and lock state, so
                            ' a folder node can show its file context without another query.
                            currentNode = New GartaNia.Fundamentals.Model.Nodes.FileFolder(Me.DatabaseProvider)
                            'Set the further properties of the folder.
                            fileFolder = currentNode
                            fileFolder.FolderType = treeLoader.IsShortCut
                            fileFolder.FileId = treeLoader.FileId
                            fileFolder.IsOffline = treeLoader.IsOffline
                            If fileFolder.IsOffline Then
                                fileFolder.OfflineState = CType(treeLoader.FullOffline, Enums.OfflineState)
                            Else
                                fileFolder.OfflineState = Enums.OfflineState.NotSet
                            End If
                            fileFolder.FileStatusId = treeLoader.Status
                            fileFolder.ParentFileIsLocked = treeLoader.ParentFileIsLocked
                            ' Folders are excluded from the HasChildren override below, so this
                            ' value from the row is what the tree shows.
                            fileFolder.HasChildren = treeLoader.HasChildNodes
                            fileFolder.HasChildDocuments = treeLoader.HasDocumentsOrDocumentShortCuts
                            fileFolder.FileFileId = treeLoader.FileFileId
                            fileFolder.FileTitle = treeLoader.FileTitle
                            fileFolder.FileNumber = treeLoader.FileNumber
                            fileFolder = Nothing
                        Case NodeType.Outerunit
                            currentNode = New GartaNia.Fundamentals.Model.Nodes.OU(Me.DatabaseProvider)
                        Case NodeType.Outerunitfolder
                            currentNode = New GartaNia.Fundamentals.Model.Nodes.OUFolder(Me.DatabaseProvider)
                            ' OU folders also record the id of the OU they belong to.
                            CType(currentNode, GartaNia.Fundamentals.Model.Nodes.OUFolder).OUID = treeLoader.OUId
                        Case NodeType.TemplateOU
                            currentNode = New GartaNia.Fundamentals.Model.Nodes.TemplateOU(Me.DatabaseProvider)
                        Case NodeType.TemplateFolder
                            currentNode = New GartaNia.Fundamentals.Model.Nodes.TemplateFolder(Me.DatabaseProvider)
                        Case NodeType.TemplatePersonal
                            currentNode = New GartaNia.Fundamentals.Model.Nodes.TemplatePersonal(Me.DatabaseProvider)
                        Case NodeType.TemplateFiletype
                            currentNode = New GartaNia.Fundamentals.Model.Nodes.TemplateFileType(Me.DatabaseProvider)
                        Case NodeType.FormFolder
                            currentNode = New GartaNia.Fundamentals.Model.Nodes.FormFolder(Me.DatabaseProvider)
                            Dim formFolder As GartaNia.Fundamentals.Model.Nodes.FormFolder
                            ' Form folders copy the file id, status and parent lock state, like
                            ' file folders, but no offline data.
                            formFolder = currentNode
                            formFolder.FileId = treeLoader.FileId
                            formFolder.FileStatusId = treeLoader.Status
                            formFolder.ParentFileIsLocked = treeLoader.ParentFileIsLocked
                        Case NodeType.Document
                            ' Documents keep their default HasChildren, because the override below
                            ' skips Document.
                            currentNode = New GartaNia.Fundamentals.Model.Nodes.Document(Me.DatabaseProvider)
                            'Set the further properties of the document.
                            document = currentNode
                            document.Extension = treeLoader.Extension
                            document.FileId = treeLoader.FileId
                            document.Locked = treeLoader.Locked
                            document.ParentFileIsLocked = treeLoader.ParentFileIsLocked
                            document.IsOffline = treeLoader.IsOffline
                            ' Same offline rule as for files and folders: FullOffline only when
                            ' IsOffline, otherwise NotSet.
                            If document.IsOffline Then
                                document.OfflineState = CType(treeLoader.FullOffline, Enums.OfflineState)
                            Else
                                document.OfflineState = Enums.OfflineState.NotSet
                            End If
                            document = Nothing
                        Case Else
                            ' An unhandled node type aborts the whole load. The Finally block
                            ' still closes the reader and its connection.
                            Throw New Exception("Uh no... Missing implementation in TreeLoaderOU")
                    End Select

                    'Set properties of the node.
                    currentNode.Id = treeLoader.Id
                    'For the Files take a formatted name to display it in the tree view
                    If CType(treeLoader.NodeType, NodeType) = NodeType.File Then
                        ' File names are built from title and number through OUItemNameFormatter,
                        ' so the label differs from the raw Name column stored in Title.
                        currentNode.Name = OUItemNameFormatter.GetFileName(treeLoader.Name, treeLoader.Number, "")
                    Else
                        currentNode.Name = treeLoader.Name
                    End If
                    ' ParentId and ParentType from the row are the keys that the top-level search
                    ' and BuildHierarchy use to link the nodes.
                    currentNode.Parent = treeLoader.ParentId
                    currentNode.ParentNodeType = treeLoader.ParentType
                    currentNode.ToolTip = ""
                    ' All types except Document and Folder are forced to show an expander. A File
                    ' with HasChildNodes = False still ends up with HasChildren = True.
                    If CType(treeLoader.NodeType, NodeType) <> NodeType.Document AndAlso CType(treeLoader.NodeType, NodeType) <> NodeType.Folder Then
                        currentNode.HasChildren = True
                    End If
                    currentNode.Description = treeLoader.Description

                    'Add the current ancestor to the list of all nodes.
                    nodes.Add(currentNode)
                Loop
                'When querying is done, then sort the list of descendants by the column "SortValue"
                nodes.Sort("SortValue", System.ComponentModel.ListSortDirection.Ascending)
            Finally
                ' Closing the reader also closes the connection opened in LoadTreeToNode_DR, on
                ' success or error.
                treeLoader.Close()
            End Try

            'Traverse the list of ancestors to find out which nodes are directly subordinated to the OU id or FileId delivered by parameter id. 
            Dim toplevelNodes As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            'Check for each node if it appears as child node on any other node in the list of ancestor nodes.
            For Each searchedParentNode As GartaNia.Fundamentals.Model.Nodes.NodeBase In nodes

                'Check for each parent node if the Parent identifier of one of all nodes in the list is equal to the identifier of the OU which we found the path to.
                'If this is not the case, then remember this parent node as being a top level node.
                If Not nodes.Any(Function(node)
                                     ' Matching on id and type together means a parent only counts
                                     ' as present if a node with that exact id and type is in the
                                     ' list. This check compares every node with every other node,
                                     ' so the cost grows with the square of the row count.
                                     Return node.Id = searchedParentNode.Parent AndAlso node.NodeType = searchedParentNode.ParentNodeType
                                 End Function) Then
                    ' For example, rows OU 5 (parent 0), Folder 12 (parent OU 5) and File 30
                    ' (parent Folder 12) give only OU 5 as top level. BuildHierarchy then places
                    ' 12 under 5 and 30 under 12.
                    toplevelNodes.Add(searchedParentNode)
                End If

            Next

            'Go through all candidates to recursively append their child node hierarchy .
            For Each topLevelNode As GartaNia.Fundamentals.Model.Nodes.NodeBase In toplevelNodes
                'Build up recursively the child node structure for every node being directly subordinated to the OU given by parameter.
                Me.BuildHierarchy(topLevelNode, nodes)
            Next

            ' Only the top-level nodes are returned; every other node is reachable through their
            ' ChildNodes. A node whose parent is missing from the result becomes an extra root.
            Return toplevelNodes
        End Function


        Private Function LoadTreeToNode_DR(ByVal id As Integer, _
                                        ByVal nodeType As NodeType, _
                                        ByVal isShortcut As Boolean, _
                                        ByVal fileViewId As Integer, _
                                        ByVal nextNodeId As Integer, _
                                        ByVal nextNodeType As NodeType, _
                                        ByVal isOfflineNode As Boolean, _
                                        ByVal showFormFolders As Boolean,
                                        ByVal showShortCuts As Boolean,
                                        ByVal showDocuments As Boolean) As SqlClient.SqlDataReader
            'Create SQL parts to execute the Stored Procedure. 
            Dim con As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            ' The connection is handed to the returned reader through CloseConnection, and
            ' GetTreeToNode closes it in its Finally block.
            Dim com As New SqlClient.SqlCommand("Tree_GetTreeToNode", con)
            'Set parameters.
            com.Parameters.Add("@Id", SqlDbType.Int).Value = id
            com.Parameters.Add("@NodeType", SqlDbType.Int).Value = nodeType
            com.Parameters.Add("@IsShortCut", SqlDbType.Bit).Value = isShortcut
            ' The current user's id is always sent, so the rows returned depend on the signed-in
            ' user as well as on the requested node.
            com.Parameters.Add("@UserId", SqlDbType.Int).Value = Me.DatabaseProvider.CurrentUser.UserId
            com.Parameters.Add("@ViewId", SqlDbType.Int).Value = fileViewId
            com.Parameters.Add("@NextNodeId", SqlDbType.Int).Value = nextNodeId
            com.Parameters.Add("@NextNodeType", SqlDbType.Int).Value = nextNodeType
            com.Parameters.Add("@IsOfflineNode", SqlDbType.Bit).Value = isOfflineNode
            ' @LoadType and @loadEmptyFolders are fixed values, so every caller of GetTreeToNode
            ' sends the same load mode and empty-folder setting.
            com.Parameters.Add("@LoadType", SqlDbType.Int).Value = 1
            com.Parameters.Add("@loadEmptyFolders", SqlDbType.Bit).Value = True
            com.Parameters.Add("@ShowFormFolders", SqlDbType.Bit).Value = showFormFolders
            com.Parameters.Add("@ShowShortCuts", SqlDbType.Bit).Value = showShortCuts
            com.CommandType = CommandType.StoredProcedure
            ' The connection is opened here rather than in the caller, because the returned reader
            ' needs an open connection and is responsible for closing it.
            con.Open()
            ' Execute the command
            Return com.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

#End Region

    End Class
End Namespace
