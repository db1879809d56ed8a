' Builds tree nodes for a database-backed node provider from several sources: recently used
' keyword attachments, organization hierarchy searches, single-node lookups, the current user's
' organizational units, currencies, note types and number series. Most methods follow one pattern:
' load domain objects through a provider or model loader, create the matching Model.Nodes subtype,
' copy fields across, and append it to a new list. LoadByIdAndType delegates to
' OU_LoadNodeByIdAndType, which reads one row from the Tree_GetNodeByIdAndType stored procedure
' opened by LoadNodeByIdAndType_DR. The data reader owns the connection, so disposing the reader
' also closes the connection. Number series levels are chosen by a VirtualNodeType value carried
' in the parent id rather than by a record id.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.HierachyItems
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Model.UsageLists
Imports GartaNia.Fundamentals.Model.Users
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Currency

Namespace Model.Providers.Database
Partial Public Class NodeBase
    Inherits Providers.Nodes.NodeBase

#Region "Load child nodes"

    ''' <summary>
    ''' Adds the most recently used keyword attached nodes.
    ''' </summary>
    ''' <param name="MRUAttachedObjectList"> List of attached objects.</param>
    ''' <param name="nodeList"> List of child nodes.</param>
    Private Sub AddMRUKeywordAttachedNodes(ByVal MRUAttachedObjectList As GartaNiaObjectList(Of MostRecentlyUsedKeywordAttach), ByVal nodeList As GartaNiaObjectList(Of Model.Nodes.NodeBase))
        ' Declared once outside the loop and reassigned on every pass; the Case Else branch sets
        ' it to Nothing so a node from an earlier entry is never added a second time.
        Dim attachedObjectNode As Model.Nodes.NodeBase

        ' A Nothing list adds nothing; nodeList belongs to the caller and is only appended to,
        ' never cleared.
        If MRUAttachedObjectList IsNot Nothing Then
            For Each attachedObjectUsageEntry As MostRecentlyUsedKeywordAttach In MRUAttachedObjectList
                ' TableId picks the node subtype; entries from any other table fall to Case Else
                ' and are skipped.
                Select Case attachedObjectUsageEntry.TableId
                    Case TableId.AttachFile
                        attachedObjectNode = New Model.Nodes.File(DatabaseProvider)
                        attachedObjectNode.NodeType = NodeType.File
                        attachedObjectNode.NodeKind = NodeKind.KeywordAttachFile
                        ' A direct CType, so an AttachFile entry that is not a
                        ' MostRecentlyUsedKeywordAttachFile raises InvalidCastException here.
                        attachedObjectNode.Description = CType(attachedObjectUsageEntry, MostRecentlyUsedKeywordAttachFile).Description
                        With CType(attachedObjectNode, Model.Nodes.File)
                            .HasWebPage = CType(attachedObjectUsageEntry, MostRecentlyUsedKeywordAttachFile).HasWebPage
                            .Status = CType(attachedObjectUsageEntry, MostRecentlyUsedKeywordAttachFile).StatusId
                            .FileTypeId = CType(attachedObjectUsageEntry, MostRecentlyUsedKeywordAttachFile).TypeId
                        End With
                    Case TableId.AttachDocument
                        attachedObjectNode = New Model.Nodes.Document(DatabaseProvider)
                        attachedObjectNode.NodeType = NodeType.Document
                        attachedObjectNode.NodeKind = NodeKind.KeywordAttachDocument
                        ' TryCast instead of CType: if the entry is not the document subtype, the
                        ' node is still added, just without Extension, Link and LinkType.
                        Dim T As MostRecentlyUsedKeywordAttachDocument = TryCast(attachedObjectUsageEntry, MostRecentlyUsedKeywordAttachDocument)

                        If T IsNot Nothing Then
                            With CType(attachedObjectNode, Model.Nodes.Document)
                                .Extension = T.Extension
                                .Link = T.Link
                                .LinkType = T.LinkType
                            End With
                        End If
                    Case Else
                        attachedObjectNode = Nothing
                End Select

                If attachedObjectNode IsNot Nothing Then
                    ' Fields shared by both kinds are copied after the Select; the base entry's
                    ' Description is assigned last, so it is the value the node keeps.
                    attachedObjectNode.Id = attachedObjectUsageEntry.RecordId
                    attachedObjectNode.Name = attachedObjectUsageEntry.DisplayName
                    attachedObjectNode.Description = attachedObjectUsageEntry.Description

                    nodeList.Add(attachedObjectNode)
                End If
            Next
        End If
    End Sub


#End Region

    ''' <summary>
    ''' Searches the file folders.
    ''' </summary>
    ''' <param name="search">The search.</param>
    ''' <returns>GartaNiaObjectList(Of NodeBase).</returns>
    Public Overrides Function SearchFileFolders(ByVal search As GartaNia.Fundamentals.Model.Search, ByVal recordIdString As String) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
        ' recordIdString goes in PerformSearch's fifth argument here; SearchOuFolders passes it in
        ' the sixth.
        Dim fullNodeList As GartaNiaObjectList(Of Model.Nodes.NodeBase) = New GartaNiaObjectList(Of Model.Nodes.NodeBase)()

        Dim hierarchy As GartaNiaObjectList(Of HierarchyItem) = Provider.OrganizationHierachy.PerformSearch(search, "", "", "", recordIdString, "")

        If hierarchy IsNot Nothing Then
            ' The first entry of the search result is dropped before conversion; a non-null but
            ' empty result would make RemoveAt throw.
            hierarchy.RemoveAt(0)
            Dim fileFolderNode As Model.Nodes.NodeBase

            For Each Item As HierarchyItem In hierarchy
                ' Every remaining item is cast to the organization FileFolder hierarchy type
                ' below, so the search is expected to return only folder items after the first.
                fileFolderNode = Model.Nodes.FileFolder.Create(DatabaseProvider)
                fileFolderNode.Id = Item.Id
                'Set Parent to match folder list
                fileFolderNode.Parent = 64
                fileFolderNode.Name = Item.DisplayName
                ' Marked expandable without checking for content, and kept collapsed, so children
                ' load only when the user opens the folder.
                fileFolderNode.HasChildren = True
                fileFolderNode.AutoExpand = False

                fileFolderNode.Description = CType(Item, HierachyItems.Organization.FileFolder).Description

                ' One GetPathString call per result, so large result sets cost one path lookup
                ' each.
                fileFolderNode.Path = Model.PathElement.GetPathString(DatabaseProvider, Item.Id, NodeType.FileFolder, False, False)

                With CType(fileFolderNode, Model.Nodes.FileFolder)
                    .FileId = CType(Item, HierachyItems.Organization.FileFolder).FileId
                    .FolderType = CType(Item, HierachyItems.Organization.FileFolder).FolderType
                    .IsOffline = CType(Item, HierachyItems.Organization.FileFolder).IsOffline

                    ' OfflineState is copied only for offline folders; otherwise it is reset to
                    ' NotSet so online folders never carry a leftover state.
                    If .IsOffline Then
                        .OfflineState = CType(Item, HierachyItems.Organization.FileFolder).OfflineState
                    Else
                        .OfflineState = OfflineState.NotSet
                    End If

                    .HasChildDocuments = CType(Item, HierachyItems.Organization.FileFolder).HasChildDocuments
                    .Type = CType(Item, HierachyItems.Organization.FileFolder).FileFolderType
                    .PermissionRootRecordId = Item.PermissionRootRecordId
                    .PermissionRootTableId = Item.PermissionRootTableId
                    .PermissionsDisconnected = Item.PermissionsDisconnected
                    .PACReferenceId = CType(Item, HierachyItems.Organization.FileFolder).PACReferenceId
                End With

                fullNodeList.Add(fileFolderNode)
            Next
        End If

        Return fullNodeList
    End Function

    Public Overrides Function SearchOuFolders(search As GartaNia.Fundamentals.Model.Search, recordIdString As String) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
        Dim fullNodeList As GartaNiaObjectList(Of Model.Nodes.NodeBase) = New GartaNiaObjectList(Of Model.Nodes.NodeBase)()

        ' Same search as SearchFileFolders, but recordIdString is passed as the sixth argument.
        Dim hierarchy As GartaNiaObjectList(Of HierarchyItem) = Provider.OrganizationHierachy.PerformSearch(search, "", "", "", "", recordIdString)

        If hierarchy IsNot Nothing Then
            ' As in SearchFileFolders, the first result entry is discarded before the loop.
            hierarchy.RemoveAt(0)
            Dim oueFolderNode As Model.Nodes.NodeBase

            For Each Item As HierarchyItem In hierarchy
                ' Only organizational unit folder items become nodes; every other hierarchy item
                ' in the result is skipped.
                If TypeOf (Item) Is HierachyItems.Organization.OrganizationalUnitFolder Then
                    oueFolderNode = Model.Nodes.OUFolder.Create(DatabaseProvider)
                    oueFolderNode.Id = Item.Id
                    'Set Parent to match folder list
                    oueFolderNode.Parent = 64
                    oueFolderNode.Name = Item.DisplayName
                    oueFolderNode.HasChildren = True
                    oueFolderNode.AutoExpand = False

                    oueFolderNode.Description = CType(Item, HierachyItems.Organization.FileFolder).Description

                    ' The path is requested with NodeType.FileFolder even though the node is an OU
                    ' folder.
                    oueFolderNode.Path = Model.PathElement.GetPathString(DatabaseProvider, Item.Id, NodeType.FileFolder, False, False)

                    With CType(oueFolderNode, Model.Nodes.OUFolder)
                        .OUID = CType(Item, HierachyItems.Organization.OrganizationalUnitFolder).OUId
                    End With

                    fullNodeList.Add(oueFolderNode)
                End If
            Next
        End If

        Return fullNodeList
    End Function

    ''' <summary>
    ''' Public entry point; all the work happens in OU_LoadNodeByIdAndType.
    ''' </summary>
    Public Overrides Function LoadByIdAndType(id As Integer, nodeType As NodeType, isShortcut As Boolean) As Model.Nodes.NodeBase
        Return OU_LoadNodeByIdAndType(id, nodeType, isShortcut)
    End Function

    Private Function OU_LoadNodeByIdAndType(id As Integer, requestedType As NodeType, isShortcut As Boolean) As Model.Nodes.NodeBase
        Try
            ' The wrapper is built over a reader opened with CloseConnection, so leaving the Using
            ' block disposes the reader and closes the database connection with it.
            Using reader As LoadNodeByIdAndType = New LoadNodeByIdAndType(LoadNodeByIdAndType_DR(id, requestedType, isShortcut))
                ' Only the first row is used; when the procedure returns no rows, execution falls
                ' through to the Nothing return at the end.
                If reader.Read() Then
                    Dim node As Model.Nodes.NodeBase

                    ' The node subtype comes from the requested type, not from any column, so the
                    ' row is expected to match the type that was asked for.
                    Select Case requestedType
                        Case NodeType.File
                            node = New Model.Nodes.File(DatabaseProvider)

                            With CType(node, Model.Nodes.File)
                                ' The column is numeric; any non-zero value counts as a shortcut.
                                ' For example IsShortCut = 1 gives IsShortCut True and NodeType
                                ' FileShortCut, while 0 leaves NodeType unchanged.
                                .IsShortCut = (reader.IsShortCut <> 0)

                                If .IsShortCut Then
                                    .NodeType = NodeType.FileShortCut
                                End If

                                .IsOffline = reader.IsOffline
                                ' Same rule as for folders: OfflineState is taken from FullOffline
                                ' only when the item is offline, otherwise it is NotSet.
                                If .IsOffline Then
                                    .OfflineState = reader.FullOffline
                                Else
                                    .OfflineState = OfflineState.NotSet
                                End If

                                .FileTypeId = reader.TypeId
                                .Status = reader.Status
                                .DisplayNamePattern = reader.DisplayNamePattern
                                .Title = reader.Name
                                .Number = reader.Number
                                .HasChildren = reader.HasChildNodes
                                .HasChildDocuments = reader.HasDocumentsOrDocumentShortCuts
                                .FileId = reader.FileId
                                .HasWebPage = reader.HasWebPage
                                .PermissionRootRecordId = reader.PermissionRootRecordId
                                .PermissionRootTableId = reader.PermissionRootTableId
                                .PermissionsDisconnected = reader.PermissionsDisconnected
                                .PACReferenceId = reader.PACReferenceId
                                .Locked = reader.Locked
                                .HasShortcut = reader.HasShortCut
                                .HasNotes = reader.HasNotes
                            End With
                        Case NodeType.FileFolder
                            node = New Model.Nodes.FileFolder(DatabaseProvider)

                            With CType(node, Model.Nodes.FileFolder)
                                ' For folders the IsShortCut column is reused and converted to the
                                ' FolderTypes enum instead of being read as a flag.
                                .FolderType = CType(reader.IsShortCut, Model.FileFolder.FolderTypes)
                                .FileId = reader.FileId
                                .IsOffline = reader.IsOffline
                                If .IsOffline Then
                                    .OfflineState = reader.FullOffline
                                Else
                                    .OfflineState = OfflineState.NotSet
                                End If

                                ' The status column holds the owning file's status here, so it
                                ' fills FileStatusId rather than a folder status.
                                .FileStatusId = reader.Status
                                .ParentFileIsLocked = reader.ParentFileIsLocked
                                .HasChildren = reader.HasChildNodes
                                .HasChildDocuments = reader.HasDocumentsOrDocumentShortCuts
                                .FileFileId = reader.FileFileId
                                .FileTitle = reader.FileTitle
                                .FileNumber = reader.FileNumber
                                .PermissionRootRecordId = reader.PermissionRootRecordId
                                .PermissionRootTableId = reader.PermissionRootTableId
                                .PermissionsDisconnected = reader.PermissionsDisconnected
                                .Type = reader.TypeId
                                .HasNotes = reader.HasNotes
                                .HasChildFolders = reader.HasChildFolders
                            End With
                        Case NodeType.OU
                            node = New Model.Nodes.OU(DatabaseProvider)

                            ' OU nodes get only their permission root fields; name, description
                            ' and parent are filled after the Select like every other type.
                            With CType(node, Model.Nodes.OU)
                                .PermissionRootRecordId = reader.PermissionRootRecordId
                                .PermissionRootTableId = reader.PermissionRootTableId
                                .PermissionsDisconnected = reader.PermissionsDisconnected
                            End With
                        Case NodeType.OuFolder
                            node = New Model.Nodes.OUFolder(DatabaseProvider)

                            With CType(node, Model.Nodes.OUFolder)
                                .PermissionRootRecordId = reader.PermissionRootRecordId
                                .PermissionRootTableId = reader.PermissionRootTableId
                                .PermissionsDisconnected = reader.PermissionsDisconnected
                                .OUID = reader.OUId
                            End With
                        ' The template types take no type-specific columns; only the common fields
                        ' set after the Select apply to them.
                        Case NodeType.TemplateOu
                            node = New Model.Nodes.TemplateOU(DatabaseProvider)
                        Case NodeType.Template
                            node = New Model.Nodes.TemplateFolder(DatabaseProvider)
                        Case NodeType.TemplatePersonal
                            node = New Model.Nodes.TemplatePersonal(DatabaseProvider)
                        Case NodeType.TemplateFileType
                            node = New Model.Nodes.TemplateFileType(DatabaseProvider)
                        Case NodeType.FormFolder
                            node = New Model.Nodes.FormFolder(DatabaseProvider)
                            ' Form folders copy only the owning file's id, status and lock state
                            ' from the row.
                            With CType(node, Model.Nodes.FormFolder)
                                .FileId = reader.FileId
                                .FileStatusId = reader.Status
                                .ParentFileIsLocked = reader.ParentFileIsLocked
                            End With

                        Case NodeType.Document
                            node = New Model.Nodes.Document(DatabaseProvider)

                            With CType(node, Model.Nodes.Document)
                                .Extension = reader.Extension
                                .FileId = reader.FileId

                                .IsOffline = reader.IsOffline
                                If .IsOffline Then
                                    .OfflineState = reader.FullOffline
                                Else
                                    .OfflineState = OfflineState.NotSet
                                End If

                                .PermissionRootRecordId = reader.PermissionRootRecordId
                                .PermissionRootTableId = reader.PermissionRootTableId
                                .PermissionsDisconnected = reader.PermissionsDisconnected
                                .PACReferenceId = reader.PACReferenceId
                                .Locked = reader.Locked
                                .ParentFileIsLocked = reader.ParentFileIsLocked
                                .HasShortcut = reader.HasShortCut
                                .HasNotes = reader.HasNotes
                            End With
                        Case Else
                            ' Any type without a case throws, including FileShortCut passed
                            ' directly as requestedType; shortcuts are expected to arrive as File
                            ' with isShortcut set.
                            Throw New Exception("Uh no... Missing implementation in TreeLoaderOU")
                    End Select
                    ' Identity and parent link are copied for every type after the type-specific
                    ' fields.
                    node.Id = reader.Id
                    node.Parent = reader.ParentId
                    node.ParentNodeType = reader.ParentType

                    ' The test uses requestedType, so a File row that turned out to be a shortcut
                    ' still gets the formatted name. The raw name is stored first and then passed
                    ' to GetFileName together with Number and DisplayNamePattern.
                    If requestedType = NodeType.File Then
                        node.Name = reader.Name
                        node.Name = OUItemNameFormatter.GetFileName(node.Name, reader.Number, reader.DisplayNamePattern)
                    Else
                        node.Name = reader.Name
                    End If

                    ' The tooltip is always cleared for nodes loaded by id.
                    node.ToolTip = ""

                    ' Container-like types are always marked expandable. File and FileFolder keep
                    ' the HasChildNodes value read above, and Document is left as it is.
                    If requestedType <> NodeType.Document AndAlso requestedType <> NodeType.FileFolder AndAlso requestedType <> NodeType.File AndAlso requestedType <> NodeType.FileShortCut Then
                        node.HasChildren = True
                    End If

                    node.Description = reader.Description
                    node.TreeNodeFontString = reader.TreeNodeFont

                    ' Called last, once every field of the node has been filled.
                    node.SetADGroup()

                    Return node
                End If
            End Using
        Finally
        End Try
        Return Nothing
    End Function

    Private Function LoadNodeByIdAndType_DR(ByVal id As Integer, ByVal requestedType As NodeType, ByVal isShortcut As Boolean) As SqlDataReader
        ' The connection is not wrapped in Using because ownership passes to the returned reader
        ' through CommandBehavior.CloseConnection; the caller must dispose that reader.
        Dim connection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)

        ' The SQL text is the name of a stored procedure; the command type is set below, before
        ' execution.
        Dim command As SqlCommand = New SqlCommand("Tree_GetNodeByIdAndType", connection)
        command.Parameters.Add("@Id", SqlDbType.Int).Value = id
        ' The NodeType enum is sent as its integer value.
        command.Parameters.Add("@NodeType", SqlDbType.Int).Value = requestedType
        command.Parameters.Add("@IsShortcut", SqlDbType.Bit).Value = isShortcut
        Dim userId As Integer

        ' When no user is logged on, -2 is sent as the user id so the parameter always has a
        ' value.
        If DatabaseProvider.CurrentUser Is Nothing Then
            userId = -2
        Else
            userId = DatabaseProvider.CurrentUser.UserId
        End If
        command.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
        command.CommandType = CommandType.StoredProcedure
        Try
            connection.Open()

            ' CloseConnection ties the connection's lifetime to the reader, so closing the reader
            ' also closes the connection.
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            ' If opening or executing fails, no reader exists to own the connection, so the
            ' command and connection are disposed here before the exception is rethrown to the
            ' caller.
            command.Dispose()
            connection.Dispose()
            Throw
        End Try
    End Function
    ''' <summary>
    ''' LoadMyOrganizationalUnits.
    ''' </summary>
    ''' <returns> Returns the list of organizational units.</returns>
    Private Function FillMyOrganizationalUnits() As GartaNiaObjectList(Of Model.Nodes.NodeBase)
        ' Returned unchanged when the group lookup yields Nothing, so callers always receive a
        ' list.
        Dim nodeList As GartaNiaObjectList(Of Model.Nodes.NodeBase) = New GartaNiaObjectList(Of Model.Nodes.NodeBase)()

        Dim groupList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group) = GartaNia.Fundamentals.Model.Users.Group.LoadOrganizationalUnitsForCurrentUser(Provider)

        If groupList IsNot Nothing Then
            ' Collapse the OU node if the current user only belongs to one OU (don't show the OU node)
            If groupList.Count = 1 Then
                ' With exactly one organizational unit, that unit's files replace the list and
                ' appear at this level directly, with no OU node above them.
                nodeList = FillMyOrganizationalUnitFiles(groupList(0).GroupId)
            Else
                ' Reached for two or more groups and also for an empty group list, which leaves
                ' nodeList empty.
                For Each Item As GartaNia.Fundamentals.Model.Users.Group In groupList
                    Dim loadedGroupNode As GroupNode = GroupNode.Create(Provider, Item)

                    ' NodeKind marks these group nodes as organizational units; they stay
                    ' collapsed and expandable so their files load on demand.
                    loadedGroupNode.NodeKind = NodeKind.OrganizationalUnit
                    loadedGroupNode.AutoExpand = False
                    loadedGroupNode.HasChildren = True
                    nodeList.Add(loadedGroupNode)
                Next
            End If
        End If

        Return nodeList
    End Function

    ''' <summary>
    ''' LoadMyOrganizationalUnitFiles.
    ''' </summary>
    ''' <param name="groupId">The group identifier.</param>
    ''' <returns>GartaNiaObjectList(Of Nodes.NodeBase).</returns>
    Private Function FillMyOrganizationalUnitFiles(ByVal groupId As Integer) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
        Dim nodeList As GartaNiaObjectList(Of Model.Nodes.NodeBase) = New GartaNiaObjectList(Of Model.Nodes.NodeBase)()

        ' Files are loaded by the group id of the organizational unit.
        Dim loadedFilesList As GartaNiaObjectList(Of Model.Nodes.NodeBase) = Model.File.LoadFilesByOrganizationalUnit(Provider, groupId)

        If loadedFilesList IsNot Nothing Then
            For Each fileNode As Model.Nodes.NodeBase In loadedFilesList
                ' Every loaded node is cast to Model.Nodes.File below, so the loader must return
                ' file nodes only. Because HasChildren is set to True first, the OR with
                ' HasChildDocuments keeps it True, and every file is shown as expandable.
                fileNode.AutoExpand = False
                fileNode.HasChildren = True

                ' If we have child documents, then we can expand the node anyway...
                fileNode.HasChildren = fileNode.HasChildren Or CType(fileNode, Model.Nodes.File).HasChildDocuments

                nodeList.Add(fileNode)
            Next
        End If

        Return nodeList
    End Function

    Private Function GetCurrencyList() As GartaNiaObjectList(Of Model.Nodes.NodeBase)
        Dim nodeList As GartaNiaObjectList(Of Model.Nodes.NodeBase) = New GartaNiaObjectList(Of Model.Nodes.NodeBase)()

        ' The result is iterated directly, without a Nothing check.
        Dim list As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Currency.Currency) = GartaNia.Fundamentals.Model.Currency.Currency.LoadAll(DatabaseProvider)

        For Each Item As GartaNia.Fundamentals.Model.Currency.Currency In list
            Dim T As Model.Nodes.CurrencyNode = Model.Nodes.CurrencyNode.Create(DatabaseProvider)
            ' The currency code, not a display name, becomes the node text.
            T.Name = Item.CurrencyCode
            T.Id = Item.CurrencyId
            T.HasRate = Item.HasCurrencyRate
            T.IsQuoteCurrency = Item.IsQuoteCurrency
            ' The model stores a Disabled flag, so it is inverted to get Enabled.
            T.Enabled = Not Item.Disabled
            nodeList.Add(T)
        Next

        Return nodeList
    End Function


    ''' <summary>
    ''' Lists every note type as a flat level; the parent and tree arguments do not affect the
    ''' result.
    ''' </summary>
    Private Function NoteTypeNode_LoadTreeLevel(parentId As Integer, parentType As NodeType, treeType As TreeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
        Dim noteTypeList As GartaNiaObjectList(Of Model.Nodes.NodeBase) = New GartaNiaObjectList(Of Model.Nodes.NodeBase)()

        Dim loadedNoteTypeList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.NoteType) = GartaNia.Fundamentals.Model.NoteType.LoadAll(DatabaseProvider)

        ' A Nothing or empty result from LoadAll gives an empty list rather than Nothing.
        If loadedNoteTypeList IsNot Nothing AndAlso loadedNoteTypeList.Count > 0 Then
            For Each loadedNoteType As GartaNia.Fundamentals.Model.NoteType In loadedNoteTypeList
                noteTypeList.Add(Model.Nodes.NoteTypeNode.Create(loadedNoteType))
            Next
        End If

        Return noteTypeList
    End Function


    ''' <summary>
    ''' Builds two levels of the number series tree. At the group level it returns three category
    ''' nodes; at a category level it returns that category's series.
    ''' </summary>
    Private Function NumberSeriesNode_LoadTreeLevel(parentId As Integer, parentType As NodeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
        Dim activitiesList As GartaNiaObjectList(Of Model.Nodes.NodeBase) = New GartaNiaObjectList(Of Model.Nodes.NodeBase)()

        ' Any other parent type returns an empty list.
        If parentType = NodeType.NumberSeriesGroup Then
            ' At this level parentId carries a VirtualNodeType value, not a database id. For
            ' example, parentId = CInt(VirtualNodeType.NumberSeriesFile) selects the file category
            ' and loads file number series.
            Dim parentVirtualType As VirtualNodeType = CType(parentId, VirtualNodeType)

            Select Case parentVirtualType
                Case VirtualNodeType.NumberSeriesGroup
                    ' The three category nodes get localized labels and are marked expandable so
                    ' that opening one calls this method again with the category's virtual type.
                    Dim documentNode As Model.Nodes.VirtualNode = Model.Nodes.VirtualNode.Create(DatabaseProvider, VirtualNodeType.NumberSeriesDocument)
                    documentNode.Name = Label.GetLabel("@General_Document", DatabaseProvider)
                    documentNode.HasChildren = True
                    ' Parent stores the group's virtual type value so that each category points
                    ' back to the group level.
                    documentNode.Parent = CInt(VirtualNodeType.NumberSeriesGroup)
                    activitiesList.Add(documentNode)

                    Dim fileNode As Model.Nodes.VirtualNode = Model.Nodes.VirtualNode.Create(DatabaseProvider, VirtualNodeType.NumberSeriesFile)
                    fileNode.Name = Label.GetLabel("@General_File", DatabaseProvider)
                    fileNode.HasChildren = True
                    fileNode.Parent = CInt(VirtualNodeType.NumberSeriesGroup)
                    activitiesList.Add(fileNode)

                    Dim templateNode As Model.Nodes.VirtualNode = Model.Nodes.VirtualNode.Create(DatabaseProvider, VirtualNodeType.NumberSeriesTemplate)
                    templateNode.Name = Label.GetLabel("@General_Template", DatabaseProvider)
                    templateNode.HasChildren = True
                    templateNode.Parent = CInt(VirtualNodeType.NumberSeriesGroup)
                    activitiesList.Add(templateNode)

                Case VirtualNodeType.NumberSeriesDocument
                    ' LoadByType filters by series type; each series becomes a leaf node with no
                    ' children.
                    Dim loadedNumberSeriesList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.NumberSeries) = DatabaseProvider.NumberSeries.LoadByType(GartaNia.Fundamentals.Model.NumberSeries.NumberSeriesType.Document)

                    For Each numberSerie As GartaNia.Fundamentals.Model.NumberSeries In loadedNumberSeriesList
                        Dim numberSeriesNode As Model.Nodes.NumberSeriesNode = New Model.Nodes.NumberSeriesNode(DatabaseProvider)

                        numberSeriesNode.Id = numberSerie.NumberSeriesId
                        numberSeriesNode.Name = numberSerie.DisplayName
                        ' Parent and ParentNodeType echo the request, so each series node points
                        ' at the category (virtual type value and NumberSeriesGroup) it was loaded
                        ' under.
                        numberSeriesNode.Parent = parentId
                        numberSeriesNode.ParentNodeType = parentType
                        numberSeriesNode.ToolTip = ""
                        numberSeriesNode.HasChildren = False

                        activitiesList.Add(numberSeriesNode)
                    Next
                Case VirtualNodeType.NumberSeriesFile
                    ' Same as the document category, filtered to file number series.
                    Dim loadedNumberSeriesList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.NumberSeries) = DatabaseProvider.NumberSeries.LoadByType(GartaNia.Fundamentals.Model.NumberSeries.NumberSeriesType.File)

                    For Each numberSerie As GartaNia.Fundamentals.Model.NumberSeries In loadedNumberSeriesList
                        Dim numberSeriesNode As Model.Nodes.NumberSeriesNode = New Model.Nodes.NumberSeriesNode(DatabaseProvider)
                        numberSeriesNode.Id = numberSerie.NumberSeriesId
                        numberSeriesNode.Name = numberSerie.DisplayName
                        numberSeriesNode.Parent = parentId
                        numberSeriesNode.ParentNodeType = parentType
                        numberSeriesNode.ToolTip = ""
                        numberSeriesNode.HasChildren = False

                        activitiesList.Add(numberSeriesNode)
                    Next
                Case VirtualNodeType.NumberSeriesTemplate
                    ' Same as the document category, filtered to template number series.
                    Dim loadedNumberSeriesList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.NumberSeries) = DatabaseProvider.NumberSeries.LoadByType(GartaNia.Fundamentals.Model.NumberSeries.NumberSeriesType.Template)

                    For Each numberSerie As GartaNia.Fundamentals.Model.NumberSeries In loadedNumberSeriesList
                        Dim numberSeriesNode As Model.Nodes.NumberSeriesNode = New Model.Nodes.NumberSeriesNode(DatabaseProvider)
                        numberSeriesNode.Id = numberSerie.NumberSeriesId
                        numberSeriesNode.Name = numberSerie.DisplayName
                        numberSeriesNode.Parent = parentId
                        numberSeriesNode.ParentNodeType = parentType
                        numberSeriesNode.ToolTip = ""
                        numberSeriesNode.HasChildren = False

                        activitiesList.Add(numberSeriesNode)
                    Next
            End Select
        End If

        Return activitiesList
    End Function

End Class

End Namespace
