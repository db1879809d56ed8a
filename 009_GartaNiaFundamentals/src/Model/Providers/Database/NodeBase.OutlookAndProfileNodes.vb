' Assembles the navigation trees for the Outlook add-in, the phone-type, property-profile,
' saved-search and template-selection views, all as lists of node objects. For the Outlook tree,
' fixed root nodes and root OUs are created first. Every other row from one stored-procedure
' reader becomes a flat node list, which AddNodesRecursively then links under matching parents.
' Names then get child counts, last-archived colour marks are copied onto MRU and matching-project
' entries, empty roots are pruned, and a daily-mail root may be inserted at the front. The other
' loaders each read one level from the database or the profile and criteria models and return it
' unlinked.
Imports System.ComponentModel
Imports System.Drawing
Imports GartaNia.Fundamentals.CommonEnums.FileEnums
Imports GartaNia.Fundamentals.CommonEnums.PropertyProfileEnums
Imports GartaNia.Fundamentals.CommonEnums.TemplateEnums
Imports GartaNia.Fundamentals.CommonEnums.TreeGeneratorEnums
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.ActiveDirectory
Imports GartaNia.Fundamentals.Model.Addins
Imports GartaNia.Fundamentals.Model.Cache
Imports GartaNia.Fundamentals.Model.CollaborationPortal
Imports GartaNia.Fundamentals.Model.Common
Imports GartaNia.Fundamentals.Model.Documents.DocumentEditor
Imports GartaNia.Fundamentals.Model.Documents.EFR
Imports GartaNia.Fundamentals.Model.Files
Imports GartaNia.Fundamentals.Model.HierachyItems
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Fundamentals.Model.License
Imports GartaNia.Fundamentals.Model.ListManagement
Imports GartaNia.Fundamentals.Model.Localization
Imports GartaNia.Fundamentals.Model.MicrosoftOfficeProperty
Imports GartaNia.Fundamentals.Model.Templates
Imports GartaNia.Fundamentals.Model.TreeGeneration

Namespace Model.Providers.Database
    Partial Public Class NodeBase
        Inherits GartaNia.Fundamentals.Model.Providers.Nodes.NodeBase

        ''' <summary>
        ''' Links the flat nodeList under each node of parentNodeList, then descends into the
        ''' children just attached, so the whole tree is built from one flat list. Each parent scans
        ''' the entire flat list, so the cost grows with parents times rows.
        ''' </summary>
        Private Sub AddNodesRecursively(parentNodeList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase), nodeList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase), userId As Integer)
            ' A userId of -3 is replaced by the provider's own user id when that id is positive.
            ' GetCurrentUserId returns -2, not -3, when there is no current user, so from
            ' Outlook_LoadTreeLevel the passed value stays unchanged in that case. The possibly
            ' replaced value is what every recursive call receives.
            If DatabaseProvider.UserId > 0 And DatabaseProvider.UserId <> userId And userId = -3 Then
                userId = DatabaseProvider.UserId
            End If
            For Each parentNode As GartaNia.Fundamentals.Model.Nodes.NodeBase In parentNodeList
                For Each generalNode As GartaNia.Fundamentals.Model.Nodes.NodeBase In nodeList
                    ' A folder under a file takes the file's lock state from the already built
                    ' parent node. This happens before the full parent match below, so only the id
                    ' and the two types have to fit.
                    If TypeOf generalNode Is GartaNia.Fundamentals.Model.Nodes.FileFolder AndAlso TypeOf parentNode Is GartaNia.Fundamentals.Model.Nodes.File AndAlso generalNode.Parent = parentNode.Id Then
                        DirectCast(generalNode, GartaNia.Fundamentals.Model.Nodes.FileFolder).ParentFileIsLocked = parentNode.Locked()
                    End If
                    ' A child must match its parent's id, its parent's node type and its node
                    ' kind. The node kind keeps the same record from being attached under every
                    ' section root that shares the id and type.
                    If generalNode.Parent = parentNode.Id AndAlso generalNode.ParentNodeType = parentNode.NodeType AndAlso generalNode.NodeKind() = parentNode.NodeKind Then
                        Dim fileNode As GartaNia.Fundamentals.Model.Nodes.File = TryCast(generalNode, GartaNia.Fundamentals.Model.Nodes.File)
                        ' Only file nodes that are both general archives and of the last-archived
                        ' kind are left out. Every non-file node and every other file is attached.
                        ' The Contains check stops a node from being added twice when the same
                        ' parent is visited again.
                        If fileNode Is Nothing OrElse (Not fileNode.IsGeneralArchive OrElse Not generalNode.NodeKind() = NodeKind.LastArchivedNode) Then
                            parentNode.HasChildren = True
                            If Not parentNode.ChildNodes.Contains(generalNode) Then
                                parentNode.ChildNodes.Add(generalNode)
                            End If
                        End If
                    End If
                Next

                ' Sorting happens before the recursion, so the children are also descended into in
                ' their sorted order.
                SortNodes(parentNode)
                Select Case parentNode.NodeType
                    Case NodeType.CompanyType, NodeType.PersonType
                        If parentNode.ParentNodeType = NodeType.OutlookSearchByContactRootType Then parentNode.Expanded = False
                    Case NodeType.OutlookDestinationFolderRootType
                        ' An empty destination-folder root is hidden rather than removed, unlike
                        ' the other roots that Outlook_LoadTreeLevel prunes.
                        parentNode.Visible = parentNode.ChildNodes.Count > 0
                    Case Else
                        ' When the reader supplied no children for a node, the node is flagged so
                        ' its level is fetched later on demand instead of showing as empty.
                        parentNode.IsNeedLoadTreeLevel = parentNode.ChildNodes.Count = 0
                End Select
                AddNodesRecursively(parentNode.ChildNodes, nodeList, userId)
            Next
        End Sub

        ''' <summary>
        ''' Writes child counts into node names, using the children attached by AddNodesRecursively,
        ''' so it must run after that step. It walks the whole tree depth-first.
        ''' </summary>
        Private Sub UpdateNodesNames(nodeList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase))
            If Not nodeList Is Nothing AndAlso nodeList.Count > 0 Then
                For Each node As GartaNia.Fundamentals.Model.Nodes.NodeBase In nodeList
                    Select Case node.NodeType
                        Case NodeType.CompanyType, NodeType.PersonType
                            If node.ParentNodeType = NodeType.OutlookSearchByContactRootType Then
                                ' The singular label is used whenever the count ends in 1. For
                                ' example, 1, 11 and 21 children take "@general_file", while 3 or
                                ' 12 take "@file_files". Labels are lowercased before they are
                                ' inserted after the count.
                                If node.ChildNodes.Count Mod 10 = 1 Then
                                    ' Contact-search company and person nodes keep their own name
                                    ' with the count appended. Running this twice on the same list
                                    ' would append a second count.
                                    node.Name = node.Name & String.Format(" ({0} " & Label.GetLabel("@general_file", Me.DatabaseProvider).ToLower & ")", node.ChildNodes.Count)
                                Else
                                    node.Name = node.Name & String.Format(" ({0} " & Label.GetLabel("@file_files", Me.DatabaseProvider).ToLower & ")", node.ChildNodes.Count)
                                End If
                            End If
                        Case NodeType.OutlookSearchByNumberRootType
                            ' The search root names are replaced outright, so their count has no
                            ' file label and no singular or plural choice.
                            node.Name = String.Format(Label.GetLabel("@Outlook_SearchedFiles", Me.DatabaseProvider) & " ({0})", node.ChildNodes.Count)
                        Case NodeType.OutlookSearchByContactRootType
                            node.Name = String.Format(Label.GetLabel("@Outlook_SearchedContacts", Me.DatabaseProvider) & " ({0})", node.ChildNodes.Count)
                        Case NodeType.OutlookMatchingProjectsRootType
                            If node.ChildNodes.Count Mod 10 = 1 Then
                                node.Name = String.Format(Label.GetLabel("@General_MatchingProjects", Me.DatabaseProvider) & " ({0} " & Label.GetLabel("@general_file", Me.DatabaseProvider).ToLower & ")", node.ChildNodes.Count)
                            Else
                                node.Name = String.Format(Label.GetLabel("@General_MatchingProjects", Me.DatabaseProvider) & " ({0} " & Label.GetLabel("@file_files", Me.DatabaseProvider).ToLower & ")", node.ChildNodes.Count)
                            End If
                        Case NodeType.OutlookLastArchivedRootType
                            If node.ChildNodes.Count Mod 10 = 1 Then
                                node.Name = String.Format(Label.GetLabel("@General_LastArchieved", Me.DatabaseProvider) & " ({0} " & Label.GetLabel("@general_file", Me.DatabaseProvider).ToLower & ")", node.ChildNodes.Count)
                            Else
                                node.Name = String.Format(Label.GetLabel("@General_LastArchieved", Me.DatabaseProvider) & " ({0} " & Label.GetLabel("@file_files", Me.DatabaseProvider).ToLower & ")", node.ChildNodes.Count)
                            End If
                        Case NodeType.OutlookMRURootType
                            If node.ChildNodes.Count Mod 10 = 1 Then
                                node.Name = String.Format(Label.GetLabel("@general_mru", Me.DatabaseProvider) & " ({0} " & Label.GetLabel("@general_file", Me.DatabaseProvider).ToLower & ")", node.ChildNodes.Count)
                            Else
                                node.Name = String.Format(Label.GetLabel("@general_mru", Me.DatabaseProvider) & " ({0} " & Label.GetLabel("@file_files", Me.DatabaseProvider).ToLower & ")", node.ChildNodes.Count)
                            End If
                    End Select
                    ' The recursion lets nested company and person nodes under the contact search
                    ' root receive their counts too.
                    UpdateNodesNames(node.ChildNodes)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Builds the complete Outlook add-in tree in one pass and returns only the top-level
        ''' nodes, with the descendants reachable through ChildNodes. The order in which roots are
        ''' added here is their order in the returned list, apart from the daily-mail root inserted
        ''' at the front.
        ''' </summary>
        Private Function Outlook_LoadTreeLevel(searchText As String, partId As Integer, parentId As Integer, parentType As NodeType, numberOfMru As Integer, recordIdString As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            Dim nodeList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)

            '1. Add default nodes
            Dim destinationRoot As GartaNia.Fundamentals.Model.Nodes.NodeBase = GartaNia.Fundamentals.Model.Nodes.OutlookBase.CreateDestinationFolderRoot(Me.Provider)
            nodeList.Add(destinationRoot)
            nodeList.Add(GartaNia.Fundamentals.Model.Nodes.OutlookBase.CreateSearchByNumberRoot(Me.Provider))
            nodeList.Add(GartaNia.Fundamentals.Model.Nodes.OutlookBase.CreateSearchByContactRoot(Me.Provider))
            Dim matchingProjects As GartaNia.Fundamentals.Model.Nodes.NodeBase = GartaNia.Fundamentals.Model.Nodes.OutlookBase.CreateMatchingProjectsRoot(Me.Provider)
            nodeList.Add(matchingProjects)
            ' Taken once and reused both for linking and for the daily-mail root.
            Dim currentUserId As Integer = GetCurrentUserId()

            Dim favouritesRoot As GartaNia.Fundamentals.Model.Nodes.NodeBase = GartaNia.Fundamentals.Model.Nodes.OutlookBase.CreateFavouriteFolderRoot(Me.Provider)
            nodeList.Add(favouritesRoot)

            '2. Add OU roots
            Dim dr1 As New NodeBase.GetRootOU(Me.GetRootOU_DR)
            ' Each root OU gets the OU overload of FillProperties, which places it at parent 0,
            ' collapsed and expandable.
            While dr1.Read
                Dim ouNode As New GartaNia.Fundamentals.Model.Nodes.OU(Me.DatabaseProvider)
                FillProperties(ouNode, dr1)
                nodeList.Add(ouNode)
            End While
            dr1.Close()

            '3. add last archived root into the tree to get the related marks
            Dim lastArchivedNode As GartaNia.Fundamentals.Model.Nodes.NodeBase = GartaNia.Fundamentals.Model.Nodes.OutlookBase.CreateLastArchivedRoot(Me.Provider)
            ' The last-archived root is always added so its children get linked and can feed the
            ' colour marks in step 7. It is removed again below if nothing was attached to it.
            nodeList.Add(lastArchivedNode)
            Dim mruNode As GartaNia.Fundamentals.Model.Nodes.NodeBase = GartaNia.Fundamentals.Model.Nodes.OutlookBase.CreateMRURoot(Me.Provider)
            nodeList.Add(mruNode)

            Dim dr As NodeBase.GetOutlookAddinTree
            ' If building the reader with the search text throws, the call is retried with an
            ' empty search text. A failure on the retry is not caught and propagates to the
            ' caller.
            Try
                dr = New NodeBase.GetOutlookAddinTree(Me.GetOutlookAddinTree_DR(searchText, partId, parentId, parentType, numberOfMru, recordIdString))
            Catch
                dr = New NodeBase.GetOutlookAddinTree(Me.GetOutlookAddinTree_DR("", partId, parentId, parentType, numberOfMru, recordIdString))
            End Try

            Dim allChildNodes As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            While dr.Read()
                ' GetNode returns Nothing for node types it does not handle, and those rows are
                ' skipped without being filled.
                Dim node As GartaNia.Fundamentals.Model.Nodes.NodeBase = GetNode(dr)
                If Not node Is Nothing Then
                    FillProperties(node, dr)
                    allChildNodes.Add(node)
                End If
            End While
            dr.Close()

            '5. add all nodes into the list recursively
            AddNodesRecursively(nodeList, allChildNodes, currentUserId)

            '6. update node names
            UpdateNodesNames(nodeList)

            '7. update last archived marks
            If lastArchivedNode.ChildNodes.Count = 0 Then
                ' With no last-archived children there are no marks to copy, so the root is simply
                ' dropped.
                nodeList.Remove(lastArchivedNode)
            Else
                ' Each MRU or matching-project child is compared against all last-archived
                ' children. UpdateNodeMarks changes only the children that share an id and node
                ' type with one of them.
                If mruNode.ChildNodes.Count > 0 Then
                    For Each child As GartaNia.Fundamentals.Model.Nodes.NodeBase In mruNode.ChildNodes
                        UpdateNodeMarks(child, lastArchivedNode)
                    Next
                End If
                If matchingProjects.ChildNodes.Count > 0 Then
                    For Each child As GartaNia.Fundamentals.Model.Nodes.NodeBase In matchingProjects.ChildNodes
                        UpdateNodeMarks(child, lastArchivedNode)
                    Next
                End If
            End If

            ' Matching projects, MRU and favourites roots are dropped when empty. The two search
            ' roots always stay, and the destination root was only hidden by AddNodesRecursively.
            If matchingProjects.ChildNodes.Count = 0 Then nodeList.Remove(matchingProjects)
            If mruNode.ChildNodes.Count = 0 Then nodeList.Remove(mruNode)

            If favouritesRoot.ChildNodes.Count = 0 Then nodeList.Remove(favouritesRoot)

            ' Runs last so the daily-mail root lands at index 0, ahead of all the roots added
            ' above.
            AddDailyMailRootNode(nodeList, currentUserId)

            Return nodeList
        End Function

        ''' <summary>
        ''' Returns -2 when the provider has no current user, otherwise that user's id.
        ''' </summary>
        Private Function GetCurrentUserId() As Integer
            If Me.DatabaseProvider.CurrentUser Is Nothing Then
                Return -2
            Else
                Return Me.DatabaseProvider.CurrentUser.UserId
            End If
        End Function

        ''' <summary>
        ''' Root OUs are placed at parent 0 with OU parent type, and marked as having children but
        ''' collapsed. The user can expand them and their contents load later.
        ''' </summary>
        Private Sub FillProperties(ByRef OU As GartaNia.Fundamentals.Model.Nodes.OU, GetRootDR As GartaNia.Fundamentals.Model.Providers.Database.NodeBase.GetRootOU)
            If Not OU Is Nothing Then
                OU.Id = GetRootDR.Id
                OU.Name = GetRootDR.Name
                OU.Parent = 0
                OU.ParentNodeType = NodeType.OUType
                OU.ToolTip = ""
                OU.HasChildren = True
                OU.IsOverrideExpanded = True
                OU.Expanded = False
            End If
        End Sub

        ''' <summary>
        ''' Creates the typed node for a reader row and copies only its type-specific columns. The
        ''' shared columns are set afterwards by FillProperties. Any node type not listed here
        ''' yields Nothing.
        ''' </summary>
        Private Function GetNode(getOutlookAddinTree As NodeBase.GetOutlookAddinTree) As GartaNia.Fundamentals.Model.Nodes.NodeBase
            Dim node As GartaNia.Fundamentals.Model.Nodes.NodeBase = Nothing
            Select Case getOutlookAddinTree.NodeType
                Case NodeType.CompanyType
                    node = New GartaNia.Fundamentals.Model.Nodes.CompanyNode(DatabaseProvider)
                Case NodeType.PersonType
                    node = New GartaNia.Fundamentals.Model.Nodes.PersonNode(DatabaseProvider)
                Case NodeType.OUType
                    node = New GartaNia.Fundamentals.Model.Nodes.OU(DatabaseProvider)
                    node.HasChildren = getOutlookAddinTree.HasChildFilesOrFolders
                    Dim ouNode As GartaNia.Fundamentals.Model.Nodes.OU = DirectCast(node, GartaNia.Fundamentals.Model.Nodes.OU)
                Case NodeType.OUFolderType
                    node = New GartaNia.Fundamentals.Model.Nodes.OUFolder(DatabaseProvider)
                    node.HasChildren = getOutlookAddinTree.HasChildFilesOrFolders
                Case NodeType.FileType
                    node = New GartaNia.Fundamentals.Model.Nodes.File(DatabaseProvider)
                    Dim fileNode As GartaNia.Fundamentals.Model.Nodes.File = DirectCast(node, GartaNia.Fundamentals.Model.Nodes.File)
                    ' A file carries its lock, status, document and child flags, its type, its
                    ' real parent and its permission-root fields from the current row.
                    fileNode.Locked = getOutlookAddinTree.Locked
                    fileNode.Status = getOutlookAddinTree.FileStatusId
                    fileNode.HasChildDocuments = getOutlookAddinTree.HasDocumentsOrDocumentShortCuts
                    fileNode.HasChildren = getOutlookAddinTree.HasChildFilesOrFolders
                    fileNode.FileTypeId = getOutlookAddinTree.TypeId
                    fileNode.HasWebPage = getOutlookAddinTree.HasWebPage
                    fileNode.RealParentId = getOutlookAddinTree.RealParentId
                    fileNode.RealParentType = getOutlookAddinTree.RealParentNodeType
                    fileNode.PACReferenceId = getOutlookAddinTree.PACReferenceId

                    fileNode.PermissionRootRecordId = getOutlookAddinTree.PermissionRootRecordId
                    fileNode.PermissionRootTableId = getOutlookAddinTree.PermissionRootTableId
                    fileNode.PermissionsDisconnected = getOutlookAddinTree.PermissionsDisconnected

                Case NodeType.FileFolderType
                    node = New GartaNia.Fundamentals.Model.Nodes.FileFolder(DatabaseProvider)
                    Dim folderNode As GartaNia.Fundamentals.Model.Nodes.FileFolder = DirectCast(node, GartaNia.Fundamentals.Model.Nodes.FileFolder)
                    ' A folder's ParentFileIsLocked is first set from the row's lock value.
                    ' AddNodesRecursively later sets it again from the linked parent file.
                    folderNode.ParentFileIsLocked = getOutlookAddinTree.Locked
                    folderNode.FileId = getOutlookAddinTree.FileId
                    folderNode.FileStatusId = getOutlookAddinTree.FileStatusId
                    folderNode.FolderType = getOutlookAddinTree.IsImageFolder
                    folderNode.HasChildDocuments = getOutlookAddinTree.HasDocumentsOrDocumentShortCuts
                    folderNode.HasChildren = getOutlookAddinTree.HasChildFilesOrFolders
                    folderNode.Type = getOutlookAddinTree.TypeId
                    folderNode.IsOutlookDestinationFolder = getOutlookAddinTree.IsOutlookDestinationFolder
                    folderNode.PACReferenceId = getOutlookAddinTree.PACReferenceId

                    folderNode.PermissionRootRecordId = getOutlookAddinTree.PermissionRootRecordId
                    folderNode.PermissionRootTableId = getOutlookAddinTree.PermissionRootTableId
                    folderNode.PermissionsDisconnected = getOutlookAddinTree.PermissionsDisconnected

                Case NodeType.FavouriteFolderNodeType
                    node = New GartaNia.Fundamentals.Model.Nodes.FavouriteFolderNode(DatabaseProvider)
                    node.HasChildren = getOutlookAddinTree.HasChildFilesOrFolders
                    DirectCast(node, GartaNia.Fundamentals.Model.Nodes.FavouriteFolderNode).TableId = getOutlookAddinTree.FileId

            End Select
            Return node
        End Function

        ''' <summary>
        ''' Copies the columns every Outlook node shares and must run after GetNode. A Nothing node
        ''' is ignored, matching GetNode's result for unknown types.
        ''' </summary>
        Private Sub FillProperties(ByRef node As GartaNia.Fundamentals.Model.Nodes.NodeBase, getOutlookAddinTree As NodeBase.GetOutlookAddinTree)
            If Not node Is Nothing Then
                node.Id = getOutlookAddinTree.Id
                node.NodeType = getOutlookAddinTree.NodeType
                node.Parent = getOutlookAddinTree.Parent
                node.ParentNodeType = getOutlookAddinTree.ParentNodeType
                node.Name = getOutlookAddinTree.Name
                If node.NodeType = NodeType.FileType Then
                    ' For a file with a negative parent, the stored name is a label key that is
                    ' localized first. Every file name is then formatted with its number and
                    ' display pattern.
                    If node.Parent < 0 Then
                        node.Name = Label.GetLabel(node.Name, Me.DatabaseProvider)
                    End If

                    node.Name = OUItemNameFormatter.GetFileName(node.Name, getOutlookAddinTree.Number, getOutlookAddinTree.DisplayNamePattern)
                End If
                node.ToolTip = getOutlookAddinTree.ToolTip
                node.Expanded = getOutlookAddinTree.Expanded
                node.IsOverrideExpanded = True

                ' Red or locked rows override the default colour, but only red rows are flagged as
                ' special. All nodes are given the special colour, and the override flag decides
                ' whether it applies.
                node.IsOverrideColor = getOutlookAddinTree.IsRed() OrElse getOutlookAddinTree.Locked
                node.HasSpecialOutlookColor = getOutlookAddinTree.IsRed()
                node.Color = Me.SpecialOutlookColor

                node.NodeKind = getOutlookAddinTree.NodeKind
                node.LastUsed = getOutlookAddinTree.LastUsed
                node.TreeNodeFontString = getOutlookAddinTree.TreeNodeFont
            End If
        End Sub

        ''' <summary>
        ''' Adds the daily-mail root only when the list exists and the license includes the document
        ''' editor module. Otherwise the list is left unchanged.
        ''' </summary>
        Private Sub AddDailyMailRootNode(ByRef allRootNodes As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase), currentUserId As Integer)
            If allRootNodes Is Nothing OrElse Not Me.License.HasModule(LicenseType.DocumentEditor) Then Exit Sub
            allRootNodes.Insert(0, GartaNia.Fundamentals.Model.Nodes.OU.CreateDailyMailRoot(Me.DatabaseProvider, False, currentUserId))
        End Sub

        ''' <summary>
        ''' Sometimes the last archived node contains some of the mru node, if so, we have to show that node in its original, not last archived color
        ''' </summary>
        Private Sub UpdateNodeMarks(ByRef node As GartaNia.Fundamentals.Model.Nodes.NodeBase, lastArchivedNode As GartaNia.Fundamentals.Model.Nodes.NodeBase)
            ' Matches by both id and node type, so records of different types that share an id are
            ' not confused.
            For Each lastArchivedChild As GartaNia.Fundamentals.Model.Nodes.NodeBase In lastArchivedNode.ChildNodes
                If node.Id = lastArchivedChild.Id AndAlso node.NodeType = lastArchivedChild.NodeType Then
                    node.HasSpecialOutlookColor = lastArchivedChild.HasSpecialOutlookColor
                    ' A gray node keeps its own colour even when the last-archived entry is marked
                    ' special. Only its special flag is updated.
                    If node.Color <> Color.Gray AndAlso node.HasSpecialOutlookColor Then
                        node.IsOverrideColor = True
                        node.Color = Me.SpecialOutlookColor
                    End If

                    ' The matched node takes the last-archived child's load flag and child list,
                    ' so it expands the same way as that entry.
                    node.IsNeedLoadTreeLevel = lastArchivedChild.IsNeedLoadTreeLevel
                    node.ChildNodes = lastArchivedChild.ChildNodes
                End If
            Next
        End Sub

        ''' <summary>
        ''' Phone-type nodes are produced only under the OU with id 16. Any other parent gets an
        ''' empty list.
        ''' </summary>
        Private Function PhoneTypeNode_LoadTreeLevel(parentId As Integer, parentType As NodeType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            Dim nodeList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            If parentType = NodeType.OUType AndAlso parentId = 16 Then
                Dim dr As New NodeBase.GetPhoneTypeRoots(GetPhoneTypeRoots_DR)
                While dr.Read()
                    Dim node As New GartaNia.Fundamentals.Model.Nodes.PhoneTypeNode(DatabaseProvider)
                    node.Id = dr.TypeId
                    ' Names beginning with "@" are label keys and are localized. Other names are
                    ' shown as stored.
                    If dr.Name.StartsWith("@") Then
                        node.Name = Label.GetLabel(dr.Name, Me.DatabaseProvider)
                    Else
                        node.Name = dr.Name
                    End If
                    node.Parent = parentId
                    node.ParentNodeType = parentType
                    node.ToolTip = ""
                    node.Disabled = dr.Locked
                    node.HasChildren = False
                    nodeList.Add(node)
                End While
                dr.Close()
            End If

            ' Sorting by Name happens after localization, so the order follows the displayed text.
            nodeList.Sort("Name", ListSortDirection.Ascending)
            Return nodeList
        End Function

        ''' <summary>
        ''' The connection opens here and the reader is returned with CloseConnection. Closing the
        ''' reader therefore also closes the connection, and the caller must close it when finished.
        ''' </summary>
        Private Function GetPhoneTypeRoots_DR() As Microsoft.Data.SqlClient.SqlDataReader
            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmGetPhoneTypeRoots As New Microsoft.Data.SqlClient.SqlCommand("PhoneType_GetPhoneTypeRoots", cn)
            cmGetPhoneTypeRoots.CommandType = CommandType.StoredProcedure

            cn.Open()

            Return cmGetPhoneTypeRoots.ExecuteReader(System.Data.CommandBehavior.CloseConnection)
        End Function
        ''' <summary>
        ''' When the parent is an OU, its id is read as a VirtualNodeType value. Any non-OU parent,
        ''' or an id matching none of the cases, returns an empty list.
        ''' </summary>
        Private Function Profile_LoadTreeLevel(parentId As Integer, parentType As NodeType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            Dim nodeList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            If parentType = NodeType.OUType Then
                Select Case CType(parentId, VirtualNodeType)
                    Case VirtualNodeType.DocumentTypeProperty
                        ' Each document-type property profile becomes a leaf node, with the
                        ' profile id as the node id.
                        Dim virtualNodes As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile) = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile.LoadByType(Me.DatabaseProvider, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfileType.DocumentType)
                        For Each virtualNode As GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile In virtualNodes
                            Dim profile As New GartaNia.Fundamentals.Model.Nodes.ProfileDocumentTypeNode(Me.DatabaseProvider)

                            profile.Id = virtualNode.PropertyProfileId
                            profile.Name = virtualNode.Name
                            profile.Parent = parentId
                            profile.ParentNodeType = parentType
                            profile.ToolTip = ""
                            profile.HasChildren = False

                            nodeList.Add(profile)
                        Next
                    Case VirtualNodeType.FileTypeProperty
                        Dim virtualNodes As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile) = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile.LoadByType(Me.DatabaseProvider, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfileType.FileType)
                        For Each virtualNode As GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile In virtualNodes
                            Dim profile As New GartaNia.Fundamentals.Model.Nodes.ProfileFileTypeNode(Me.DatabaseProvider)

                            profile.Id = virtualNode.PropertyProfileId
                            profile.Name = virtualNode.Name
                            profile.Parent = parentId
                            profile.ParentNodeType = parentType
                            profile.ToolTip = ""
                            profile.HasChildren = False

                            nodeList.Add(profile)
                        Next
                    Case VirtualNodeType.DocumentsFiles
                        ' The documents-and-files level yields two expandable virtual nodes, one
                        ' for each property type handled by the cases above. Expanding one of them
                        ' is what reaches those cases.
                        Dim virtualNode As GartaNia.Fundamentals.Model.Nodes.VirtualNode = GartaNia.Fundamentals.Model.Nodes.VirtualNode.Create(Me.DatabaseProvider, VirtualNodeType.DocumentTypeProperty)
                        virtualNode.Name = Label.GetLabel("@General_Documents", Me.DatabaseProvider)
                        virtualNode.HasChildren = True
                        virtualNode.Parent = parentId
                        nodeList.Add(virtualNode)

                        virtualNode = GartaNia.Fundamentals.Model.Nodes.VirtualNode.Create(Me.DatabaseProvider, VirtualNodeType.FileTypeProperty)
                        virtualNode.Name = Label.GetLabel("@File_Files", Me.DatabaseProvider)
                        virtualNode.HasChildren = True
                        virtualNode.Parent = parentId
                        nodeList.Add(virtualNode)
                End Select
            End If

            Return nodeList
        End Function

        Private Function SearchCriteria_LoadTreeLevel() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            Dim nodeList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)

            ' When no criteria come back, whether Nothing or an empty list, the method returns an
            ' empty list.
            Dim searchCriterias As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchCriteria) = Me.DatabaseProvider.SearchCriteria.LoadMySearchCriteria(1)
            If Not searchCriterias Is Nothing AndAlso searchCriterias.Count > 0 Then
                For Each criteria As GartaNia.Fundamentals.Model.SearchCriteria In searchCriterias
                    Dim searchCriteriaNode As GartaNia.Fundamentals.Model.Nodes.SearchCriteriaNode = GartaNia.Fundamentals.Model.Nodes.SearchCriteriaNode.Create(Me.DatabaseProvider)
                    searchCriteriaNode.Id = criteria.SearchCriteriaId
                    searchCriteriaNode.Name = criteria.Name
                    ' Every criterion node is placed under the OU with id 72, whatever level was
                    ' requested, because this method takes no parent arguments.
                    searchCriteriaNode.Parent = 72
                    searchCriteriaNode.ParentNodeType = NodeType.OUType
                    searchCriteriaNode.ToolTip = ""
                    searchCriteriaNode.HasChildren = False
                    nodeList.Add(searchCriteriaNode)
                Next
            End If

            Return nodeList
        End Function

        Private Function SelectTemplate_LoadTreeLevel(parentId As Integer, parentType As NodeType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            Dim nodeList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            Dim dr As NodeBase.SelectTemplate_GetLevelOU = Nothing
            ' The OU with id 3 shows a virtual level restricted to document templates instead of
            ' database folders.
            If parentType = NodeType.OUType AndAlso parentId = 3 Then
                nodeList = Template_LoadVirtualLevel(LoadType.LoadOnlyDocumentTemplates)
            ElseIf parentType = NodeType.RecycleBinType Then
                'We don't see any node in the recyclebin for select template.
                Template_LoadRecycleBin(parentId, parentType)
            Else
                ' Any other parent reads template folders from the database, and every folder is
                ' marked as having children so it stays expandable. The Finally block closes the
                ' reader even if reading throws, and the Nothing check covers a failure while
                ' creating the reader.
                Try
                    dr = New NodeBase.SelectTemplate_GetLevelOU(Me.SelectTemplate_GetLevelOU_DR(parentId, parentType))
                    While dr.Read()
                        Dim levelNodeType As Integer = dr.NodeType
                        Dim node As New GartaNia.Fundamentals.Model.Nodes.TemplateFolder(Me.DatabaseProvider)
                        node.Id = dr.Id
                        node.Name = dr.Name
                        node.Parent = parentId
                        node.ParentNodeType = parentType
                        node.ToolTip = ""
                        node.HasChildren = True
                        nodeList.Add(node)
                    End While
                Finally
                    If dr IsNot Nothing Then dr.Close()
                End Try
            End If
            Return nodeList
        End Function

    End Class
End Namespace
