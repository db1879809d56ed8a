' Builds the node lists for the organization tree from database readers and module settings.
' OU_LoadTreeLevel is the entry point and picks a loader from the parent node's type. Virtual
' parents get the top-level list from OU_LoadVirtualLevel, the two archive folder types get their
' folder lists, the cases node gets the cases list, and any other type falls through to
' OU_LoadLevel. The top level emits virtual nodes whose NodeType values (CasesNode,
' ArchieveFolder, AutomaticDiscardingArchieveFolder) are the ones the dispatcher routes on, so
' expanding them comes back through OU_LoadTreeLevel. OU_GetTreePath separately turns a path
' result set into typed nodes, and the loaders that use Try close their reader in Finally.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Permission
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Model.Favourites
Imports GartaNia.Fundamentals.Model.Setting

Namespace Model.Providers.Database

Partial Public Class NodeBase
    Inherits GartaNia.Fundamentals.Model.Providers.Nodes.NodeBase

#Region " Organization "
#Region " Standard OU Methods "

    ''' <summary>
    ''' Returns the child nodes of one tree node by dispatching on parentType. The result starts as
    ''' an empty list, so a VirtualNode parent whose id equals VirtualNodeType.DailyMailRoot yields
    ''' no children here. Only the fallback branch passes on the view, next-node and show flags; the
    ''' other loaders need at most parentId.
    ''' </summary>
    Private Function OU_LoadTreeLevel(parentId As Integer, parentType As Enums.NodeType, fileViewId As Integer, nextNodeId As Integer, nextNodeType As Enums.NodeType, isOfflineNode As Boolean, showFormFolders As Boolean, showShortCuts As Boolean, showDocuments As Boolean) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
        Dim result As New GartaNiaObjectList(Of Model.Nodes.NodeBase)

        Select Case parentType
            Case Enums.NodeType.VirtualNode
                ' For virtual parents the id is checked against a VirtualNodeType value rather
                ' than a record id.
                If parentId <> Enums.VirtualNodeType.DailyMailRoot Then
                    result = OU_LoadVirtualLevel(parentId)
                End If
            Case Enums.NodeType.ArchieveFolder
                result = OU_LoadArchieveFolders(parentId)
            Case Enums.NodeType.AutomaticDiscardingArchieveFolder
                result = OU_LoadAutomaticDiscardingArchieveFolders(parentId)
            Case Enums.NodeType.CasesNode
                result = OU_LoadDNWCasesTreeLevel()
            Case Else
                'default to organization
                result = OU_LoadLevel(parentId, parentType, fileViewId, nextNodeId, nextNodeType, showFormFolders, showShortCuts, showDocuments)
        End Select

        Return result
    End Function

    ''' <summary>
    ''' Builds one node per row of the path result set for the given node, in reader order, and
    ''' picks the concrete node class from each row's nodeType. Rows for form module folders, mail
    ''' types and labels are skipped, so the list can be shorter than the row count. Any type not
    ''' listed raises an exception that aborts the whole path.
    ''' </summary>
    Private Function OU_GetTreePath(parentId As Integer, parentType As Enums.NodeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
        Dim nodes As New GartaNiaObjectList(Of Model.Nodes.NodeBase)

        Dim tempDr As Providers.Database.NodeBase.GetPath = Nothing
        Dim newNode As Model.Nodes.NodeBase
        Try
            tempDr = New Providers.Database.NodeBase.GetPath(GetPath_DR(parentId, parentType))
            While tempDr.Read()
                Select Case CType(tempDr.nodeType, Enums.NodeType)
                    Case Enums.NodeType.Document, Enums.NodeType.DocumentShortCut
                        newNode = New Model.Nodes.Document(DatabaseProvider)
                        With CType(newNode, Model.Nodes.Document)
                            ' Document and DocumentShortCut share a class; only the shortcut flag
                            ' tells them apart.
                            If CType(tempDr.nodeType, Enums.NodeType) = Enums.NodeType.DocumentShortCut Then
                                .IsShortCut = True
                            End If
                            .IsOffline = tempDr.IsOffline

                            ' FullOffline is read only for offline rows; online nodes always
                            ' report NotSet.
                            If .IsOffline Then
                                .OfflineState = CType(tempDr.FullOffline, Enums.OfflineState)
                            Else
                                .OfflineState = Enums.OfflineState.NotSet
                            End If

                        End With
                    Case Enums.NodeType.File
                        newNode = New Model.Nodes.File(DatabaseProvider)
                        With CType(newNode, Model.Nodes.File)
                            .IsOffline = tempDr.IsOffline

                            If .IsOffline Then
                                .OfflineState = CType(tempDr.FullOffline, Enums.OfflineState)
                            Else
                                .OfflineState = Enums.OfflineState.NotSet
                            End If

                            .HasWebPage = tempDr.HasWebPage
                        End With
                    ' File shortcuts take neither offline state nor the web page flag from the
                    ' row. The NodeType is overwritten so the File instance keeps its shortcut
                    ' type.
                    Case Enums.NodeType.FileShortCut
                        newNode = New Model.Nodes.File(DatabaseProvider)
                        With CType(newNode, Model.Nodes.File)
                            .IsShortCut = True
                            .NodeType = Enums.NodeType.FileShortCut
                        End With
                    Case Enums.NodeType.FileFolder
                        newNode = New Model.Nodes.FileFolder(DatabaseProvider)
                        With CType(newNode, Model.Nodes.FileFolder)
                            .IsOffline = tempDr.IsOffline

                            If .IsOffline Then
                                .OfflineState = CType(tempDr.FullOffline, Enums.OfflineState)
                            Else
                                .OfflineState = Enums.OfflineState.NotSet
                            End If

                            ' Folder child flags come from the row. The generic HasChildren = True
                            ' below skips FileFolder, so this value survives.
                            .HasChildren = tempDr.HasChildNodes
                            .HasChildDocuments = tempDr.HasDocumentsOrDocumentShortCuts
                            .HasChildFolders = tempDr.HasChildFolders
                        End With
                    Case Enums.NodeType.OU
                        newNode = New OU(DatabaseProvider)
                    Case Enums.NodeType.OUFolder
                        newNode = New Model.Nodes.OUFolder(DatabaseProvider)
                        ' The OU link of a path folder is set to -1 instead of being read from the
                        ' row.
                        DirectCast(newNode, Model.Nodes.OUFolder).OUID = -1
                    Case Enums.NodeType.TemplateOU
                        newNode = New TemplateOU(DatabaseProvider)
                    Case Enums.NodeType.TemplateOUFolder
                        newNode = New Model.Nodes.TemplateFolder(DatabaseProvider)
                    Case Enums.NodeType.TemplateMailFolder, Enums.NodeType.TemplateMailFolder_New
                        newNode = New TemplateMailFolder(DatabaseProvider)
                    Case Enums.NodeType.TemplateReportFolder, Enums.NodeType.TemplateReportFolder_New
                        newNode = New TemplateReportFolder(DatabaseProvider)
                    Case Enums.NodeType.TemplatePersonal
                        newNode = New TemplatePersonal(DatabaseProvider)
                    Case Enums.NodeType.TemplateFileType
                        newNode = New TemplateFileType(DatabaseProvider)
                    Case Enums.NodeType.FormFolder
                        newNode = New Model.Nodes.FormFolder(DatabaseProvider)
                    Case Enums.NodeType.FavouriteFolder
                        newNode = New FavouriteFolderNode(DatabaseProvider)
                    Case Enums.NodeType.PhraseLibraryFolder, Enums.NodeType.PhraseLibraryFolder_Shared
                        newNode = New TemplatePhraseLibraryFolder(DatabaseProvider)
                    Case Enums.NodeType.FormModulFolder
                        ' Continue While jumps to the next Read before newNode is used, so skipped
                        ' rows never reach the shared assignments below.
                        Continue While
                    Case Enums.NodeType.MailType_Inbound, Enums.NodeType.MailType_Outbound, Enums.NodeType.MailType_Manual, Enums.NodeType.Label
                        Continue While
                    Case Else
                        Throw New Exception("Uh no... Missing implementation in TreeLoaderOU")
                End Select

                ' Fields common to all node classes are filled after the type switch. Parent and
                ' ParentNodeType come from the row, unlike the cases list, which reparents its
                ' nodes.
                newNode.Id = tempDr.recordId
                newNode.Name = tempDr.name
                newNode.Parent = tempDr.parentId
                newNode.ParentNodeType = CType(tempDr.ParentNodeType, Enums.NodeType)
                newNode.ToolTip = ""
                ' Everything except Document and FileFolder is marked expandable. For example, a
                ' File, OU or DocumentShortCut row always gets HasChildren = True even when it has
                ' no children, while a FileFolder keeps the flag read from the row.
                If (CType(tempDr.nodeType, Enums.NodeType) <> Enums.NodeType.Document) AndAlso (CType(tempDr.nodeType, Enums.NodeType) <> Enums.NodeType.FileFolder) Then
                    newNode.HasChildren = True
                End If

                nodes.Add(newNode)
            End While
        Finally
            ' The null-conditional close covers GetPath_DR or the wrapper constructor throwing
            ' before tempDr is assigned. It also runs when the unsupported-type exception is
            ' thrown.
            tempDr?.Close()
        End Try

        Return nodes
    End Function


    ''' <summary>
    ''' Lists the files shown under the cases node as one flat level. Every row must be a File; any
    ''' other type throws NotSupportedException. Each file is attached to the cases node, while its
    ''' real location is kept in RealParentId and RealParentType. The list is sorted by the current
    ''' user's sorting setting before it is returned.
    ''' </summary>
    Private Function OU_LoadDNWCasesTreeLevel() As GartaNiaObjectList(Of Model.Nodes.NodeBase)
        Dim nodes As New GartaNiaObjectList(Of Model.Nodes.NodeBase)

        Dim tempDr As GetLevelDNWECases = Nothing
        Try
            Dim user As GartaNia.Fundamentals.Model.Users.User = Nothing

            ' user stays Nothing when there is no provider or no signed-in user, and is then
            ' passed to the label lookups as is.
            If Provider IsNot Nothing AndAlso Provider.CurrentUser IsNot Nothing Then
                user = Provider.CurrentUser
            End If

            tempDr = New GetLevelDNWECases(GetLevelDNWECases_DR())

            Dim newNode As Model.Nodes.NodeBase
            Dim lastNode As Model.Nodes.NodeBase = Nothing
            Dim newNodeType As Enums.NodeType
            While tempDr.Read()
                newNodeType = CType(tempDr.NodeType, Enums.NodeType)
                Select Case newNodeType
                    Case Enums.NodeType.File
                        newNode = New Model.Nodes.File(DatabaseProvider)
                        With CType(newNode, Model.Nodes.File)
                            ' Set contained file type!
                            .FileTypeId = tempDr.TypeId
                            ' Files in this list are always flagged offline, and their offline
                            ' state comes straight from FullOffline.
                            .IsOffline = True
                            .OfflineState = CType(tempDr.FullOffline, OfflineState)
                            .Title = Fundamentals.Label.GetLabelIfIsLabel(tempDr.Name, user)
                            .Number = tempDr.Number
                            .DisplayNamePattern = tempDr.DisplayNamePattern
                            .HasWebPage = tempDr.HasWebPage
                            .Status = tempDr.Status
                            .Locked = tempDr.Locked
                            .IsInDNWECasesFolder = True
                        End With
                        ' Treat first-time loaded files like having children to force 
                        ' showing the collapse/expand symbol, at least if rendering the
                        ' node and not just loading the node.
                        newNode.HasChildren = True
                    Case Else
                        Throw New NotSupportedException("Not supported!")
                End Select

                newNode.Id = tempDr.Id
                ' The display name is built from the resolved label, the file number and the
                ' display pattern, while Title above keeps only the resolved label.
                newNode.Name = OUItemNameFormatter.GetFileName(Fundamentals.Label.GetLabelIfIsLabel(tempDr.Name, user), tempDr.Number, tempDr.DisplayNamePattern)
                newNode.Parent = 0
                newNode.ParentNodeType = Enums.NodeType.CasesNode
                newNode.RealParentId = tempDr.RefNodeId
                newNode.RealParentType = CType(tempDr.parentNodeType, Enums.NodeType)
                newNode.ToolTip = ""
                ' A node equal to the one added just before it is skipped, using NodeBase.Equals.
                ' Because only the previous node is compared, equal rows that are not adjacent in
                ' the reader output are both kept.
                If newNode.Equals(lastNode) Then
                    Continue While
                End If

                nodes.Add(newNode)
                lastNode = newNode
            End While

            ' Set sorting type.
            Dim sortingTypeSetting As SettingDropDownItemNew = CType(GartaNia.Fundamentals.Model.Setting.Setting.LoadBySettingId(DatabaseProvider, SettingEnum.NodeSorting_WebEnabledCases), DropDownValueNew)(TypeSetting.UserSetting)
            nodes.SortingType = sortingTypeSetting
            ' Sorting happens after all rows are read, so reader order matters only for the
            ' duplicate check above.
            nodes.Sort("SortValue", Global.System.ComponentModel.ListSortDirection.Ascending)

        Finally
            ' Runs on every exit, including the NotSupportedException and a failing setting load.
            If Not tempDr Is Nothing Then
                tempDr.Close()
            End If
        End Try

        Return nodes
    End Function


    ''' <summary>
    ''' Builds one leaf node per archive folder returned by LoadFolders, in the dictionary's
    ''' enumeration order. The node Id is the numeric FolderType, not a record id, so a folder node
    ''' is identified by its kind.
    ''' </summary>
    Private Function OU_LoadArchieveFolders(parentId As Integer) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
        Dim result As New GartaNiaObjectList(Of Model.Nodes.NodeBase)

        Dim folders As GartaNiaDictionary(Of GartaNia.Fundamentals.Model.ArchiveFolder.FolderTypes, GartaNia.Fundamentals.Model.ArchiveFolder) = DatabaseProvider.ArchiveFolder.LoadFolders()
        For Each kvp As KeyValuePair(Of GartaNia.Fundamentals.Model.ArchiveFolder.FolderTypes, GartaNia.Fundamentals.Model.ArchiveFolder) In folders
            Dim folderNode As New ArchiveFolderNode(DatabaseProvider)
            With folderNode
                .Id = CInt(kvp.Value.FolderType)
                .NodeType = Enums.NodeType.ArchiveFolderNode
                ' The count is appended only when it is non-zero. A folder with 3 documents shows
                ' the label, then " (3 ", the suffix label and ")"; an empty folder shows the
                ' label alone.
                If kvp.Value.DocumentCount = 0 Then
                    .Name = Fundamentals.Label.GetLabel(kvp.Value.FolderName, Provider)
                Else
                    .Name = Fundamentals.Label.GetLabel(kvp.Value.FolderName, Provider) & " (" & kvp.Value.DocumentCount & " " & Fundamentals.Label.GetLabel(kvp.Value.DocumentSuffix, Provider) & ")"
                End If
                .HasChildren = False
                .ToolTip = ""
                .Parent = parentId
                ' ParentNodeType is fixed to ArchieveFolder, the only parent type OU_LoadTreeLevel
                ' sends here.
                .ParentNodeType = Enums.NodeType.ArchieveFolder
            End With

            result.Add(folderNode)
        Next

        Return result
    End Function


    ''' <summary>
    ''' Follows the same pattern as OU_LoadArchieveFolders for the automatic-discarding folders. The
    ''' difference is that the display name comes ready-made from FolderNameInTreeAndExplorer, and
    ''' HasChildren is taken from the folder instead of being forced to False.
    ''' </summary>
    Private Function OU_LoadAutomaticDiscardingArchieveFolders(parentId As Integer) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
        Dim result As New GartaNiaObjectList(Of Model.Nodes.NodeBase)

        Dim folders As GartaNiaDictionary(Of GartaNia.Fundamentals.Model.AutomaticDiscardingArchiveFolder.FolderTypes, GartaNia.Fundamentals.Model.AutomaticDiscardingArchiveFolder) = DatabaseProvider.AutomaticDiscardingArchiveFolder.LoadFolders()
        For Each kvp As KeyValuePair(Of GartaNia.Fundamentals.Model.AutomaticDiscardingArchiveFolder.FolderTypes, GartaNia.Fundamentals.Model.AutomaticDiscardingArchiveFolder) In folders

            Dim folderNode As New AutomaticDiscardingArchiveFolderNode(DatabaseProvider)
            With folderNode
                .Id = CInt(kvp.Value.FolderType)
                .NodeType = Enums.NodeType.AutomaticDiscardingArchiveFolderNode
                .Name = kvp.Value.FolderNameInTreeAndExplorer
                .HasChildren = kvp.Value.HasChildren

                .ToolTip = ""
                .Parent = parentId
                .ParentNodeType = Enums.NodeType.AutomaticDiscardingArchieveFolder
            End With

            result.Add(folderNode)
        Next

        Return result
    End Function

    ''' <summary>
    ''' Appends one OU per root row to the caller's list, after whatever the caller already added,
    ''' so the roots appear at the position of the call. Each root hangs under parent 0 with
    ''' ParentNodeType VirtualNode, the same parent data the virtual nodes use.
    ''' </summary>
    Private Sub GetOUTreeRoot(ByRef nodes As GartaNiaObjectList(Of Model.Nodes.NodeBase))
        Dim tempDR As GetRootOU = New GetRootOU(GetRootOU_DR())
        Dim newOU As OU

        While tempDR.Read()
            newOU = New OU(DatabaseProvider)
            newOU.Id = tempDR.Id
            newOU.Name = tempDR.Name
            newOU.Parent = 0
            newOU.ParentNodeType = Enums.NodeType.VirtualNode
            newOU.ToolTip = ""
            newOU.HasChildren = tempDR.HasChildren
            newOU.Description = tempDR.Description
            newOU.TreeNodeFontString = tempDR.TreeNodeFont

            nodes.Add(newOU)
        End While
        tempDR.Close()
    End Sub

    ''' <summary>
    ''' Builds the top-level list in a fixed order: favourites, subscription folder, clipboard
    ''' archive, daily mail root, root OUs, web-enabled cases, recycle bin and discarding recycle
    ''' bin. Favourites, clipboard, root OUs and the cases node are always added. The others depend
    ''' on permission and license checks for the current user, so the count varies from user to
    ''' user.
    ''' </summary>
    Private Function OU_LoadVirtualLevel(ByVal parentId As Integer) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
        Dim nodes As New GartaNiaObjectList(Of Model.Nodes.NodeBase)

        ' Append all virtual nodes according to permission.
        Dim tmpFavouriteVirtualNode As New VirtualNode(DatabaseProvider, Enums.VirtualNodeType.FavouritesFolder)
        tmpFavouriteVirtualNode.Name = Fundamentals.Label.GetLabel("@General_Favourites", DatabaseProvider)
        tmpFavouriteVirtualNode.NodeType = Enums.NodeType.VirtualNode
        tmpFavouriteVirtualNode.Parent = 0
        tmpFavouriteVirtualNode.ParentNodeType = Enums.NodeType.VirtualNode
        tmpFavouriteVirtualNode.ToolTip = ""

        Dim oFavouritFolders As GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.Favourites.FavouriteFolder) = Global.GartaNia.Fundamentals.Model.Favourites.FavouriteFolder.LoadByUserId(DatabaseProvider, DatabaseProvider.UserId, False)
        ' Favourites are expandable only if the user has at least one favourite folder; a Nothing
        ' result counts as none.
        If oFavouritFolders IsNot Nothing AndAlso oFavouritFolders.Count > 0 Then
            tmpFavouriteVirtualNode.HasChildren = True
        Else
            tmpFavouriteVirtualNode.HasChildren = False
        End If

        nodes.Add(tmpFavouriteVirtualNode)

        ' Only show subscription folder if module is available and corresponding permissions are set.
        If AdministrativeFunction.HasPermission(DatabaseProvider, DatabaseProvider.CurrentUser.UserId, GartaNia.Fundamentals.Enums.Function.Alert_Subscribe) _
            OrElse AdministrativeFunction.HasPermission(DatabaseProvider, DatabaseProvider.CurrentUser.UserId, GartaNia.Fundamentals.Enums.Function.Alert_SubscribeonBehalf) Then
            ' Reached when either subscribe permission is held; the Alert module license is then
            ' required as well.
            If License.HasModule(Model.License.LicenseType.Alert) Then
                Dim tmpNode As New VirtualNode(DatabaseProvider, Enums.VirtualNodeType.SubscriptionFolder)
                tmpNode.Name = Fundamentals.Label.GetLabel("@General_Subscription", DatabaseProvider)
                tmpNode.NodeType = Enums.NodeType.VirtualNode
                tmpNode.Parent = 0
                tmpNode.ParentNodeType = Enums.NodeType.VirtualNode
                tmpNode.ToolTip = ""
                tmpNode.HasChildren = False

                nodes.Add(tmpNode)
            End If
        End If

        Dim tmpDnwArchiveNode As New VirtualNode(DatabaseProvider, Enums.VirtualNodeType.DnwArchive)
        tmpDnwArchiveNode.Name = Fundamentals.Label.GetLabel("@General_GartaniaClipboard", DatabaseProvider)
        tmpDnwArchiveNode.NodeType = Enums.NodeType.VirtualNode
        tmpDnwArchiveNode.Parent = 0
        tmpDnwArchiveNode.ParentNodeType = Enums.NodeType.VirtualNode
        tmpDnwArchiveNode.ToolTip = ""
        tmpDnwArchiveNode.HasChildren = False

        nodes.Add(tmpDnwArchiveNode)

        If License.HasModule(Model.License.LicenseType.DailyMail) Then
            ' Added only with the DailyMail license. OU_LoadTreeLevel returns no children for a
            ' virtual parent carrying the DailyMailRoot id.
            nodes.Add(Model.Nodes.OU.CreateDailyMailRoot(DatabaseProvider, True, -3))
        End If

        ' Root OUs are inserted here, between the daily mail root and the cases node.
        GetOUTreeRoot(nodes)

        Dim nodeWebCases As New GartaNia.Fundamentals.Model.Nodes.VirtualNode(CType(DatabaseProvider, Fundamentals.Model.Provider))
        ' CasesNode as NodeType makes OU_LoadTreeLevel route this node's children to
        ' OU_LoadDNWCasesTreeLevel. HasChildren is set to True without checking whether any cases
        ' exist.
        nodeWebCases.NodeType = Enums.NodeType.CasesNode
        nodeWebCases.Parent = 0
        nodeWebCases.ParentNodeType = Enums.NodeType.VirtualNode
        nodeWebCases.VirtualNodeType = CType(GartaNia.Fundamentals.Enums.VirtualNodeType.WebEnabledCases, Enums.VirtualNodeType)
        nodeWebCases.Name = GartaNia.Fundamentals.Label.GetLabel("@WebEnabledCases", CType(DatabaseProvider, Fundamentals.Model.Provider))
        nodeWebCases.HasChildren = True
        nodeWebCases.ToolTip = ""
        nodes.Add(nodeWebCases)

        ' Check if we have to add virtual node for recycle bin
        ' regarding permissions.
        If AdministrativeFunction.HasPermission(DatabaseProvider, DatabaseProvider.CurrentUser.UserId, GartaNia.Fundamentals.Enums.Function.RecycleBinManager_View) _
            OrElse AdministrativeFunction.HasPermission(DatabaseProvider, DatabaseProvider.CurrentUser.UserId, GartaNia.Fundamentals.Enums.Function.RecycleBinManager_ViewAndRestoreOwn) Then

            Dim nodeRecycleBin As New GartaNia.Fundamentals.Model.Nodes.VirtualNode(CType(DatabaseProvider, Fundamentals.Model.Provider))
            ' The recycle bin uses ArchieveFolder as its NodeType, so its children come from
            ' OU_LoadArchieveFolders. Either view permission is enough to show it.
            nodeRecycleBin.NodeType = Enums.NodeType.ArchieveFolder
            nodeRecycleBin.Parent = 0
            nodeRecycleBin.ParentNodeType = Enums.NodeType.VirtualNode
            nodeRecycleBin.VirtualNodeType = CType(GartaNia.Fundamentals.Enums.VirtualNodeType.RecycleBin, Enums.VirtualNodeType)
            nodeRecycleBin.Name = Fundamentals.Label.GetLabel("@RecycleBin_RecycleBin", CType(DatabaseProvider, Fundamentals.Model.Provider))
            nodeRecycleBin.HasChildren = True
            nodeRecycleBin.ToolTip = ""
            nodes.Add(nodeRecycleBin)
        End If

        If License.HasModule(Model.License.LicenseType.AutomaticDiscarding) Then
            ' Needs both the AutomaticDiscarding license and the access permission. Its
            ' AutomaticDiscardingArchieveFolder NodeType routes expansion to
            ' OU_LoadAutomaticDiscardingArchieveFolders.
            If AdministrativeFunction.HasPermission(DatabaseProvider, DatabaseProvider.CurrentUser.UserId, GartaNia.Fundamentals.Enums.Function.AutomaticDiscarding_AccessDiscardingRecycleBin) Then

                Dim nodeRecycleBin As New GartaNia.Fundamentals.Model.Nodes.VirtualNode(CType(DatabaseProvider, Fundamentals.Model.Provider))
                nodeRecycleBin.NodeType = Enums.NodeType.AutomaticDiscardingArchieveFolder
                nodeRecycleBin.Parent = 0
                nodeRecycleBin.ParentNodeType = Enums.NodeType.VirtualNode
                nodeRecycleBin.VirtualNodeType = CType(GartaNia.Fundamentals.Enums.VirtualNodeType.AutomaticDiscardingRecycleBin, Enums.VirtualNodeType)
                nodeRecycleBin.Name = Fundamentals.Label.GetLabel("@General_DiscaardingRecycleBin", CType(DatabaseProvider, Fundamentals.Model.Provider))
                nodeRecycleBin.HasChildren = True
                nodeRecycleBin.ToolTip = ""
                nodes.Add(nodeRecycleBin)
            End If
        End If


        Return nodes
    End Function

#End Region

#End Region

End Class
End Namespace
