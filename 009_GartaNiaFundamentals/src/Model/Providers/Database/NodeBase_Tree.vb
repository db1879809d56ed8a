' Loads tree levels and Outlook search trees for the database-backed node provider by running SQL
' Server stored procedures. Each helper ending in _DR opens its own connection, adds the current
' user's id to the stored procedure parameters, and returns a reader opened with CloseConnection,
' so the caller owns the connection and must close the reader. The building methods wrap that
' reader in a typed reader class and map each row to a node subclass by its NodeType. The search
' methods first collect a flat list, then pass it to AddNodesRecursively under a freshly created
' root and return that root. SpecialOutlookColor caches a colour setting that the search methods
' apply to every node they build, and SortNodes orders a node's children in place.
Imports GartaNia.Fundamentals.Enums
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
    Partial Public Class NodeBase
        Inherits GartaNia.Fundamentals.Model.Providers.Nodes.NodeBase

        ''' <summary>
        ''' Reader helper for OUFolder_MoveToGetSingleLevel: sends the parent id, the current user
        ''' id and the parent node type as its integer value. Because of CloseConnection, the
        ''' connection stays open until the caller closes the returned reader.
        ''' </summary>
        Private Function GetOUFolderMoveSingleLevel_DR(parentId As Integer, parentType As NodeType) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("OUFolder_MoveToGetSingleLevel", cn)

            cmd.Parameters.Add("@ParentId", Data.SqlDbType.Int).Value = parentId
            cmd.Parameters.Add("@UserId", Data.SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId

            cmd.Parameters.Add("@ParentNodeType", Data.SqlDbType.Int).Value = CInt(parentType)

            cmd.CommandType = CommandType.StoredProcedure
            cn.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Builds one level of OU nodes for picking a move target. Each row becomes an OU with
        ''' HasChildren forced to True, so every entry can be expanded without asking the database
        ''' first.
        ''' </summary>
        Private Function OUMove(parentId As Integer, parentType As NodeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim GartaNiaObjects As New GartaNiaObjectList(Of Model.Nodes.NodeBase)
            ' DR starts as Nothing outside the Try so that the Finally can tell whether a reader
            ' was ever created; if the query or the wrapper constructor throws, there is nothing
            ' to close.
            Dim DR As GetOUMoveSingleLevel = Nothing
            Try
                DR = New GetOUMoveSingleLevel(GetOUMoveSingleLevel_DR(parentId))
                While DR.Read
                    Dim ou As New GartaNia.Fundamentals.Model.Nodes.OU(DatabaseProvider)
                    ou.HasChildren = True
                    ou.Name = DR.Name
                    ou.Id = DR.Id
                    ' A row the user may not move to is still listed but shown as disabled;
                    ' PermissionToMoveToThis False gives Disabled True.
                    ou.Disabled = Not DR.PermissionToMoveToThis
                    GartaNiaObjects.Add(ou)
                End While
            Finally
                If DR IsNot Nothing Then
                    DR.Close()
                End If
            End Try
            Return GartaNiaObjects
        End Function
        ''' <summary>
        ''' Same pattern as the folder helper above, but it calls OU_MoveToGetSingleLevel and sends
        ''' no node type.
        ''' </summary>
        Private Function GetOUMoveSingleLevel_DR(parentId As Integer) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("OU_MoveToGetSingleLevel", cn)

            cmd.Parameters.Add("@ParentId", Data.SqlDbType.Int).Value = parentId
            cmd.Parameters.Add("@UserId", Data.SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId

            cmd.CommandType = CommandType.StoredProcedure
            cn.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Loads the children of one node in the OU part tree. An Inbox parent yields the root OUs.
        ''' Any other parent yields the rows of GetLevelOUPart_DR for that parent, email address and
        ''' contact table/record, each turned into the node subclass that matches its NodeType.
        ''' </summary>
        Private Function OUPart_LoadTreeLevelPart(emailAddress As String, treeType As TreeType, parentId As Integer, parentType As NodeType, ContactTableId As TableId, ContactRecordId As Integer) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim results As New GartaNiaObjectList(Of Model.Nodes.NodeBase)

            If parentType = NodeType.Inbox Then
                Dim VirtualNodeType As VirtualNodeType = parentId

                With New Model.Nodes.VirtualNode(DatabaseProvider)
                    .ParentNodeType = NodeType.Inbox
                    .Parent = VirtualNodeType
                    .VirtualNodeType = VirtualNodeType.Inbox
                    .Name = Label.GetLabel("@General_Inbox", DatabaseProvider)
                End With

                With New Model.Nodes.VirtualNode(DatabaseProvider)
                    .ParentNodeType = NodeType.Inbox
                    .Parent = VirtualNodeType
                    .VirtualNodeType = VirtualNodeType.Activities
                    .Name = Label.GetLabel("@General_Activities", DatabaseProvider)
                End With

                ' Root OUs get Parent 0 and ParentNodeType Inbox, which places them as top-level
                ' children of the Inbox.
                Using DR As New GetRootOU(GetRootOU_DR)

                    While DR.Read

                        Dim OrganizationalUnitOld As New Model.Nodes.OU(DatabaseProvider)

                        With OrganizationalUnitOld
                            .Id = DR.Id
                            .Name = DR.Name
                            .Parent = 0
                            .ParentNodeType = NodeType.Inbox
                            .ToolTip = ""
                            .HasChildren = True
                            results.Add(OrganizationalUnitOld)
                        End With

                    End While

                End Using

            Else
                ' Using disposes the typed reader on every exit, including the exception thrown
                ' below for an unlisted node type.
                Using DR As New GetLevelOUPart(GetLevelOUPart_DR(parentId, parentType, emailAddress, ContactTableId, ContactRecordId))
                    While DR.Read
                        Dim FoundNodeType As NodeType = DR.NodeType
                        Dim FoundNodeCasted As Model.Nodes.NodeBase
                        Select Case FoundNodeType
                            Case NodeType.Document
                                FoundNodeCasted = New Model.Nodes.Document(DatabaseProvider)

                                With CType(FoundNodeCasted, Model.Nodes.Document)
                                    .CheckedOutTo = DR.CheckedOutTo
                                    .FileSize = DR.FileSize
                                    .Extension = DR.Extension
                                    .IsShortCut = DR.IsShortCut
                                    .IsOffline = DR.IsOffline
                                    ' FullOffline is read only when the row is marked offline; an
                                    ' online row gets NotSet whatever FullOffline holds. The File
                                    ' and FileFolder cases follow the same rule.
                                    If .IsOffline Then
                                        .OfflineState = DR.FullOffline
                                    Else
                                        .OfflineState = OfflineState.NotSet
                                    End If
                                End With

                            Case NodeType.File
                                FoundNodeCasted = New Model.Nodes.File(DatabaseProvider)

                                With CType(FoundNodeCasted, Model.Nodes.File)
                                    .IsShortCut = DR.IsShortCut
                                    .IsOffline = DR.IsOffline
                                    If .IsOffline Then
                                        .OfflineState = DR.FullOffline
                                    Else
                                        .OfflineState = OfflineState.NotSet
                                    End If
                                    .HasWebPage = DR.HasWebPage
                                End With

                            Case NodeType.FileFolder
                                FoundNodeCasted = New Model.Nodes.FileFolder(DatabaseProvider)

                                With CType(FoundNodeCasted, Model.Nodes.FileFolder)
                                    .IsOffline = DR.IsOffline
                                    If .IsOffline Then
                                        .OfflineState = DR.FullOffline
                                    Else
                                        .OfflineState = OfflineState.NotSet
                                    End If
                                End With

                            ' OU, OUFolder and the template node types receive only the common
                            ' fields set after the Select.
                            Case NodeType.OU
                                FoundNodeCasted = New Model.Nodes.OU(DatabaseProvider)

                            Case NodeType.OUFolder
                                FoundNodeCasted = New Model.Nodes.OUFolder(DatabaseProvider)

                            Case NodeType.TemplateOU
                                FoundNodeCasted = New Model.Nodes.TemplateOU(DatabaseProvider)

                            Case NodeType.TemplateFolder
                                FoundNodeCasted = New Model.Nodes.TemplateFolder(DatabaseProvider)

                            Case NodeType.TemplatePersonal
                                FoundNodeCasted = New Model.Nodes.TemplatePersonal(DatabaseProvider)

                            Case NodeType.TemplateFileType
                                FoundNodeCasted = New Model.Nodes.TemplateFileType(DatabaseProvider)

                            Case Else
                                ' Any node type not listed here aborts the whole level load, so a
                                ' new type returned by the procedure needs its own Case before it
                                ' can appear in this tree.
                                Throw New Exception("Uh no... Missing implementation in TreeLoaderOU")
                        End Select

                        ' Parent and ParentNodeType come from the method arguments rather than the
                        ' row, so every child points at the node being expanded. HasChildren is
                        ' always True here, so expanding a leaf is still attempted.
                        With FoundNodeCasted
                            .Id = DR.Id
                            .Name = DR.Name
                            .Parent = parentId
                            .ParentNodeType = parentType
                            .ToolTip = ""
                            .HasChildren = True
                            results.Add(FoundNodeCasted)
                        End With
                    End While
                End Using
            End If

            Return results
        End Function

        ''' <summary>
        ''' Resolves the colour lazily: first the user setting, then the setting's default value,
        ''' and the result is cached in the field so later reads skip both loads. If both loads
        ''' return Nothing, the colour is red and the field stays Nothing, so the next read tries
        ''' both loads again.
        ''' </summary>
        Public ReadOnly Property SpecialOutlookColor() As System.Drawing.Color
            Get
                If _LastArchievedLocationColorSettingValue Is Nothing Then
                    _LastArchievedLocationColorSettingValue = Model.Setting.Setting.LoadBySettingId(DatabaseProvider, Model.Setting.SettingEnum.LastArchievedOutlookSearchColor)
                End If
                If _LastArchievedLocationColorSettingValue Is Nothing Then
                    _LastArchievedLocationColorSettingValue = Global.GartaNia.Fundamentals.Model.Setting.Value.GetDefaultValue(DatabaseProvider, Model.Setting.SettingEnum.LastArchievedOutlookSearchColor)
                End If

                If Not (_LastArchievedLocationColorSettingValue Is Nothing) Then
                    ' The cached value is read as a ColourValue and its user-setting colour is
                    ' returned.
                    Return CType(_LastArchievedLocationColorSettingValue, Model.Setting.ColourValue).Color(Model.Setting.TypeSetting.UserSetting)
                Else
                    Return System.Drawing.Color.Red
                End If
            End Get
        End Property

        ''' <summary>
        ''' Runs the contact search and maps company, person, file and file-folder rows to nodes. It
        ''' then nests them under a search-by-contact root, drops the root's direct children that
        ''' have no children of their own, and returns the root.
        ''' </summary>
        Public Overrides Function OutlookSearchByContact(searchText As String, partId As Integer, Optional recordIdString As String = "", Optional skipFuzzinessSearch As Boolean = False) As Model.Nodes.NodeBase
            Dim results As New GartaNiaObjectList(Of Model.Nodes.NodeBase)

            Dim DR As OutlookSearchByContactDR = Nothing
            Try
                ' If the search with the given text throws, it is repeated with an empty search
                ' string and the same part and record ids. If that second attempt also throws, DR
                ' stays Nothing and the exception escapes once the Finally has run.
                Try
                    DR = New OutlookSearchByContactDR(OutlookSearchByContact_DR(searchText, partId, recordIdString))
                Catch ex As Exception
                    DR = New OutlookSearchByContactDR(OutlookSearchByContact_DR("", partId, recordIdString))
                End Try
                While DR.Read
                    Dim FoundNodeCasted As Model.Nodes.NodeBase = Nothing

                    ' Rows of any other node type leave FoundNodeCasted as Nothing and are skipped
                    ' by the check below.
                    Select Case DR.NodeType
                        Case NodeType.CompanyNode
                            FoundNodeCasted = New Model.Nodes.CompanyNode(DatabaseProvider)

                            ' Company and person nodes are flagged with IsNeedLoadTreeLevel False;
                            ' file and folder nodes keep whatever value their constructors set.
                            FoundNodeCasted.IsNeedLoadTreeLevel = False


                        Case NodeType.PersonNode
                            FoundNodeCasted = New Model.Nodes.PersonNode(DatabaseProvider)
                            FoundNodeCasted.IsNeedLoadTreeLevel = False

                        Case NodeType.File
                            FoundNodeCasted = New Model.Nodes.File(DatabaseProvider)

                            With CType(FoundNodeCasted, Model.Nodes.File)
                                .Locked = DR.Locked
                                .Status = DR.FileStatusId
                                .DisplayNamePattern = DR.DisplayNamePattern
                                ' Here HasChildren comes from the row flag, unlike in the OU part
                                ' loader, where it is always True.
                                .HasChildren = DR.HasChildFilesOrFolders
                                .HasWebPage = DR.HasWebPage
                            End With

                        Case NodeType.FileFolder
                            FoundNodeCasted = New Model.Nodes.FileFolder(DatabaseProvider)

                            With CType(FoundNodeCasted, Model.Nodes.FileFolder)
                                .ParentFileIsLocked = DR.ParentFileIsLocked
                                .FileId = DR.FileId
                                .FileStatusId = DR.FileStatusId
                                .FolderType = DR.IsImageFolder
                                .HasChildren = DR.HasChildFilesOrFolders
                            End With

                    End Select


                    If Not (FoundNodeCasted Is Nothing) Then
                        With FoundNodeCasted
                            .Id = DR.Id
                            .NodeType = DR.NodeType
                            ' A file's display name comes from GetFileName, which is given the raw
                            ' name, the file number and the DisplayNamePattern; every other type
                            ' shows the raw Name.
                            If .NodeType <> NodeType.File Then
                                .Name = DR.Name
                            Else
                                .Name = Model.HierachyItems.Organization.OUItemNameFormatter.GetFileName(DR.Name, DR.Number, DR.DisplayNamePattern)
                            End If
                            .Parent = DR.Parent
                            .ParentNodeType = DR.ParentNodeType
                            .ToolTip = DR.ToolTip
                            .Expanded = DR.Expanded
                            .NodeKind = DR.NodeKind
                            ' For example, a row with IsRed False and Locked True gets
                            ' IsOverrideColor True but HasSpecialOutlookColor False. Color is set
                            ' to SpecialOutlookColor on every node either way; the first call
                            ' loads the setting and later calls reuse the cached value.
                            .IsOverrideColor = DR.IsRed OrElse DR.Locked
                            .HasSpecialOutlookColor = DR.IsRed
                            .TreeNodeFontString = DR.TreeNodeFont
                            .Color = SpecialOutlookColor
                        End With
                        results.Add(FoundNodeCasted)
                    End If
                End While
            Finally
                If DR IsNot Nothing Then
                    DR.Close()
                End If
            End Try


            ' FinalArray starts with only the root. AddNodesRecursively receives that list, the
            ' flat results and -3, UpdateNodesNames runs over the same list, and FinalArray(0) is
            ' the node that is returned.
            Dim FinalArray = New GartaNiaObjectList(Of Model.Nodes.NodeBase)
            FinalArray.Add(Model.Nodes.OutlookBase.CreateSearchByContactRoot(Provider))

            AddNodesRecursively(FinalArray, results, -3)
            UpdateNodesNames(FinalArray)
            FinalArray(0).Visible = True
            FinalArray(0).Expanded = True

            ' The loop runs backwards so that RemoveAt(i) only shifts entries already visited. A
            ' direct child of the root is removed when its ChildNodes is Nothing or empty. For
            ' example, with children A (2 children), B (none) and C (1 child), the loop visits C,
            ' B, then A, and leaves A and C.
            For i As Integer = FinalArray(0).ChildNodes.Count - 1 To 0 Step -1
                Dim node As Model.Nodes.NodeBase = FinalArray(0).ChildNodes(i)
                If node.ChildNodes Is Nothing OrElse node.ChildNodes.Count = 0 Then
                    FinalArray(0).ChildNodes.RemoveAt(i)
                End If
            Next

            ' Only entries of FinalArray itself are checked. One of type
            ' OutlookSearchByContactNode is renamed to the localized label followed by its child
            ' count; with two children left, the name ends in " (2)".
            For Each tmpNode As Model.Nodes.NodeBase In FinalArray
                If tmpNode.NodeType = NodeType.OutlookSearchByContactNode Then
                    tmpNode.Name() = String.Format(Label.GetLabel("@Outlook_SearchedContacts", DatabaseProvider) + " ({0})", tmpNode.ChildNodes.Count)
                End If
            Next

            Return FinalArray(0)
        End Function


        ''' <summary>
        ''' Follows the same flow as the contact search but calls the number procedure with the
        ''' free-text flag. File and folder nodes also carry the description, path, offline state,
        ''' permission-root fields and the real parent. Unlike the contact search, the root's
        ''' children are not pruned and no count is written into any name.
        ''' </summary>
        Public Overrides Function OutlookSearchByNumber(searchText As String, freeTextSearch As Boolean, Optional recordIdString As String = "") As Model.Nodes.NodeBase
            Dim results As New GartaNiaObjectList(Of Model.Nodes.NodeBase)

            Dim DR As OutlookSearchByNumberDR = Nothing
            Try
                DR = New OutlookSearchByNumberDR(OutlookSearchByNumber_DR(searchText, freeTextSearch, recordIdString))
                While DR.Read
                    Dim FoundNodeType As NodeType = DR.NodeType
                    Dim FoundNodeCasted As Model.Nodes.NodeBase = Nothing
                    Select Case FoundNodeType
                        Case NodeType.CompanyNode
                            FoundNodeCasted = New Model.Nodes.CompanyNode(DatabaseProvider)

                        Case NodeType.PersonNode
                            FoundNodeCasted = New Model.Nodes.PersonNode(DatabaseProvider)

                        Case NodeType.File
                            FoundNodeCasted = New Model.Nodes.File(DatabaseProvider)

                            With CType(FoundNodeCasted, Model.Nodes.File)
                                .Locked = DR.Locked
                                .Status = DR.FileStatusId
                                .DisplayNamePattern = DR.DisplayNamePattern
                                .Description = DR.Description
                                ' GetPathString is called once for each File row while the reader
                                ' is still open, so every file row adds a further call inside the
                                ' read loop.
                                .Path = Model.PathElement.GetPathString(DatabaseProvider, DR.Id, NodeType.File, False, False)
                                .HasChildren = DR.HasChildFilesOrFolders
                                .IsOffline = DR.IsOffline
                                If .IsOffline Then
                                    ' The row's raw offline value is cast to OfflineState only for
                                    ' offline rows; online rows get NotSet.
                                    .OfflineState = CType(DR.OfflineState, OfflineState)
                                Else
                                    .OfflineState = OfflineState.NotSet
                                End If
                                .HasWebPage = DR.HasWebPage
                                .PermissionRootRecordId = DR.PermissionRootRecordId
                                .PermissionRootTableId = CType(DR.PermissionRootTableId, TableId)
                                .PermissionsDisconnected = DR.PermissionsDisconnected
                                .PACReferenceId = DR.PACReferenceId
                                .FileTypeId = DR.TypeId
                            End With
                        Case NodeType.FileFolder
                            FoundNodeCasted = New Model.Nodes.FileFolder(DatabaseProvider)

                            With CType(FoundNodeCasted, Model.Nodes.FileFolder)
                                .ParentFileIsLocked = DR.ParentFileIsLocked
                                .FileId = DR.FileId
                                .FileStatusId = DR.FileStatusId
                                .FolderType = DR.IsImageFolder
                                .IsOffline = DR.IsOffline
                                If .IsOffline Then
                                    .OfflineState = CType(DR.OfflineState, OfflineState)
                                Else
                                    .OfflineState = OfflineState.NotSet
                                End If
                                .HasChildren = DR.HasChildFilesOrFolders
                                ' The folder counts as having child documents when it holds either
                                ' documents or document shortcuts.
                                .HasChildDocuments = (DR.HasChildDocuments OrElse DR.HasChildDocumentShortCuts)
                                .PermissionRootRecordId = DR.PermissionRootRecordId
                                .PermissionRootTableId = CType(DR.PermissionRootTableId, TableId)
                                .PermissionsDisconnected = DR.PermissionsDisconnected
                                .PACReferenceId = DR.PACReferenceId
                            End With
                    End Select
                    If Not (FoundNodeCasted Is Nothing) Then
                        FoundNodeCasted.Id = DR.Id
                        FoundNodeCasted.NodeType = DR.NodeType

                        FoundNodeCasted.Parent = DR.Parent
                        FoundNodeCasted.ParentNodeType = DR.ParentNodeType
                        ' RealParentId and RealParentType are read from columns separate from
                        ' Parent and ParentNodeType and are stored alongside them.
                        FoundNodeCasted.RealParentId = DR.RealParentId
                        FoundNodeCasted.RealParentType = CType(DR.RealNodeType, NodeType)

                        If FoundNodeCasted.NodeType <> NodeType.File Then
                            FoundNodeCasted.Name = DR.Name
                        Else
                            FoundNodeCasted.Name = Model.HierachyItems.Organization.OUItemNameFormatter.GetFileName(DR.Name, DR.Number, DR.DisplayNamePattern)
                        End If

                        FoundNodeCasted.ToolTip = DR.ToolTip
                        FoundNodeCasted.Expanded = DR.Expanded
                        FoundNodeCasted.NodeKind = DR.NodeKind
                        FoundNodeCasted.IsOverrideColor = DR.IsRed OrElse DR.Locked
                        FoundNodeCasted.HasSpecialOutlookColor = DR.IsRed
                        FoundNodeCasted.TreeNodeFontString = DR.TreeNodeFont
                        FoundNodeCasted.Color = SpecialOutlookColor
                        results.Add(FoundNodeCasted)
                    End If
                End While
            Finally
                If DR IsNot Nothing Then
                    DR.Close()
                End If
            End Try

            Dim FinalArray = New GartaNiaObjectList(Of Model.Nodes.NodeBase)
            FinalArray.Add(Model.Nodes.OutlookBase.CreateSearchByNumberRoot(Provider))
            AddNodesRecursively(FinalArray, results, -3)
            UpdateNodesNames(FinalArray)
            FinalArray(0).Visible = True
            FinalArray(0).Expanded = True

            Return FinalArray(0)
        End Function

        ''' <summary>
        ''' Reader helper for the contact search: sends the record-id string, the search text, the
        ''' part id and the current user id. Closing the returned reader also closes its connection.
        ''' </summary>
        Private Function OutlookSearchByContact_DR(searchText As String, partId As Integer, recordIdString As String) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("GartaniaObjectTree_SearchByContact", cn)

            cmd.Parameters.Add("@recordIdString", Data.SqlDbType.NVarChar).Value = recordIdString
            cmd.Parameters.Add("@SearchString", Data.SqlDbType.NVarChar).Value = searchText
            cmd.Parameters.Add("@PartId", Data.SqlDbType.Int).Value = partId
            cmd.Parameters.Add("@UserId", Data.SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId

            cmd.CommandType = CommandType.StoredProcedure
            cn.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Reader helper for the number search: the same as the contact helper, except that the
        ''' part id is replaced by FreeTextSearch, sent as a bit.
        ''' </summary>
        Private Function OutlookSearchByNumber_DR(searchText As String, freeTextSearch As Boolean, recordIdString As String) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("GartaniaObjectTree_SearchByNumber", cn)

            cmd.Parameters.Add("@recordIdString", Data.SqlDbType.NVarChar).Value = recordIdString
            cmd.Parameters.Add("@SearchString", Data.SqlDbType.NVarChar).Value = searchText
            cmd.Parameters.Add("@FreeTextSearch", Data.SqlDbType.Bit).Value = freeTextSearch
            cmd.Parameters.Add("@UserId", Data.SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId

            cmd.CommandType = CommandType.StoredProcedure
            cn.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Reader helper for the Outlook add-in tree. RecordIdString is declared with size -1,
        ''' which SqlClient sends as nvarchar(max). The destination folder parent type is sent as
        ''' its integer value, together with the number of MRU files.
        ''' </summary>
        Private Function GetOutlookAddinTree_DR(searchText As String, partId As Integer, parentId As Integer, parentType As NodeType, numberOfMru As Integer, recordIdString As String) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("GartaniaObjectTree_LoadOutlookAddinTree", cn)

            cmd.Parameters.Add("@RecordIdString", Data.SqlDbType.NVarChar, -1).Value = recordIdString
            cmd.Parameters.Add("@SearchString", Data.SqlDbType.NVarChar).Value = searchText
            cmd.Parameters.Add("@PartId", Data.SqlDbType.Int).Value = partId
            cmd.Parameters.Add("@UserId", Data.SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
            cmd.Parameters.Add("@DestinationFolderParentId", Data.SqlDbType.Int).Value = parentId
            cmd.Parameters.Add("@DestinationFolderParentType", Data.SqlDbType.Int).Value = CInt(parentType)
            cmd.Parameters.Add("@MRU_NumberOfFiles", Data.SqlDbType.Int).Value = numberOfMru

            cmd.CommandType = CommandType.StoredProcedure
            cn.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
        ''' <summary>
        ''' Sorts a node's children in place. MRU and LRU folders order their children by LastUsed,
        ''' newest first. For any other parent, the children are copied, sorted by name, and put
        ''' back one type at a time in NodeTypeOrder; children whose types are not in that order are
        ''' appended at the end.
        ''' </summary>
        Private Sub SortNodes(parentNode As Model.Nodes.NodeBase)
            Select Case parentNode.NodeType
                Case NodeType.MruFolder, NodeType.LruFolder

                    parentNode.ChildNodes.Sort("LastUsed", System.ComponentModel.ListSortDirection.Descending)
                Case Else
                    ' A parent with no children is left untouched.
                    If parentNode.ChildNodes.Count > 0 Then
                        Dim NodeTypeOrder() As NodeType = {NodeType.FileType, NodeType.OU, NodeType.OUFolder, NodeType.FileTypeFolder, NodeType.FileFolder, NodeType.File, NodeType.Document}
                        Dim tmpList = New GartaNiaObjectList(Of Model.Nodes.NodeBase)

                        ' The children are copied first because the same ChildNodes list is
                        ' cleared and refilled below.
                        For i = 1 To parentNode.ChildNodes.Count
                            tmpList.Add(parentNode.ChildNodes(i - 1))
                        Next
                        tmpList.Sort("Name", System.ComponentModel.ListSortDirection.Ascending)
                        parentNode.ChildNodes.Clear()

                        ' Each node matches at most one entry of NodeTypeOrder, so no node is
                        ' added twice. For example, OU "Zeta", File "Alpha", FileFolder "Beta" and
                        ' CompanyNode "Gamma" are sorted by name to Alpha, Beta, Gamma, Zeta, and
                        ' this loop then adds Zeta, Beta, Alpha.
                        For Each nodeTypeCurrent As NodeType In NodeTypeOrder
                            For Each node In tmpList
                                If node.NodeType = nodeTypeCurrent Then
                                    parentNode.ChildNodes.Add(node)
                                End If
                            Next
                        Next

                        ' The count is lower only when some children have types outside
                        ' NodeTypeOrder. Those children are appended in name order, so in the
                        ' example above Gamma ends up last.
                        If tmpList.Count > parentNode.ChildNodes.Count Then
                            For Each node In tmpList
                                If NodeTypeOrder.Where(Function(x) x = node.NodeType).Count = 0 Then
                                    parentNode.ChildNodes.Add(node)
                                End If
                            Next
                        End If

                    End If
            End Select
        End Sub
    End Class
End Namespace
