' Loads one level of a hierarchical tree from SQL Server stored procedures and turns each returned
' row into a typed node object. OU_LoadLevel is the main path: it creates a long-timeout
' connection, hands it to GetLevelOU_DR, which opens it and runs Tree_GetSingleLevel, then wraps
' the reader in GetLevelOU, maps each row by its node type, refreshes column views and sorts the
' list. The other _DR helpers each open their own connection and return a reader created with
' CommandBehavior.CloseConnection, so the connection stays open until the caller closes the
' reader. OUFolderMove builds a smaller list of OUs and OU folders, each flagged by whether the
' user may move items into it. When a debug marker file exists, the single-level call is also
' written out as a runnable SQL script.
Imports Microsoft.Data.SqlClient
Imports System.Text
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization

Namespace Model.Providers.Database


  Partial Public Class NodeBase
    Inherits Providers.Nodes.NodeBase

    ''' <summary>
    ''' Returns the children of one tree node (parentId/parentType) as typed nodes, sorted by the
    ''' user's sorting setting. Each row's NodeType selects the concrete class and the columns
    ''' copied into it. Any type not handled in the Select Case throws, which abandons the whole
    ''' level; the Finally block still closes the reader.
    ''' </summary>
    Private Function OU_LoadLevel(parentId As Integer, _
                                  parentType as NodeType, _
                                  fileViewId as Integer, _
                                  nextNodeId As Integer, _
                                  nextNodeType As NodeType, _
                                  showFormFolders As Boolean, _
                                  showShortCuts As Boolean, _
                                  showDocuments As Boolean) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
      
      ' The list is built up inside the Using block but returned after it, so callers always get a
      ' fully sorted list or an exception, never a partial result.
      Dim nodeList As New GartaNiaObjectList(Of Model.Nodes.NodeBase)
      ' This connection is never opened here: GetLevelOU_DR opens it, and the reader's
      ' CloseConnection behaviour closes it when DR.Close runs in the Finally block. The Using
      ' block disposes it as well, which also covers the case where the reader was never created.
      Using cn As New SqlConnection(DatabaseProvider.ConnectionStringWithDecupleTimeOut)
        ' Starts as Nothing so the Finally block can tell whether the reader was ever created
        ' before closing it.
        Dim DR As GetLevelOU = Nothing

        ' Children are sorted ascending by default; only a File parent can reverse this, using the
        ' sorting order stored for that file.
        Dim sortingOrder_ As ComponentModel.ListSortDirection = System.ComponentModel.ListSortDirection.Ascending
        If parentType = NodeType.File Then
          sortingOrder_ = Fundamentals.Model.File.GetSortingOrder(DatabaseProvider, parentId)
        End If

        Try
          ' isOfflineNode is always False on this path, and showDocuments is passed twice, so
          ' alwaysCheckChildDocuments always equals showDocuments.
          DR = New GetLevelOU(GetLevelOU_DR(parentId, _
                                            parentType,
                                            fileViewId,
                                            nextNodeId,
                                            nextNodeType,
                                            False,
                                            showFormFolders,
                                            showShortCuts,
                                            showDocuments,
                                            showDocuments,
                                            cn))

          ' Each row becomes exactly one node. The common fields are set after the Select Case, so
          ' every branch must assign node or throw.
          Do While DR.Read
            Dim type As NodeType = DR.NodeType
            Dim node As Model.Nodes.NodeBase
            Select Case type
              Case NodeType.File
                node = New Model.Nodes.File(DatabaseProvider)
                Dim FileNode As Model.Nodes.File = DirectCast(node, Model.Nodes.File)
                ' IsShortCut is an integer column, and any non-zero value marks a shortcut. A
                ' shortcut file keeps the File class but is retyped as FileShortCut; GetLevelOU_DR
                ' maps that type back to File when its children are loaded.
                FileNode.IsShortCut = DR.IsShortCut <> 0
                If FileNode.IsShortCut Then
                  FileNode.NodeType = NodeType.FileShortCut
                End If
                ' FullOffline is only read when the row is offline, and otherwise the state is
                ' NotSet. The same pattern is repeated for folders and documents.
                FileNode.IsOffline = DR.IsOffline
                If FileNode.IsOffline Then
                  FileNode.OfflineState = DR.FullOffline
                Else
                  FileNode.OfflineState = OfflineState.NotSet
                End If
                FileNode.FileTypeId = DR.TypeId
                FileNode.Status = DR.Status
                FileNode.DisplayNamePattern = dr.DisplayNamePattern
                FileNode.Title = DR.Name
                FileNode.Number = DR.Number
                FileNode.FileId = DR.FileId
                FileNode.HasChildDocuments = DR.HasDocumentsOrDocumentShortCuts
                ' This value does not last: after the Select Case, HasChildren is recomputed for
                ' every non-Document node, with document presence taken into account.
                FileNode.HasChildren = DR.HasChildNodes
                FileNode.HasShortcut = DR.HasShortcut
                FileNode.HasWebPage = DR.HasWebPage
                FileNode.ColumnView = DR.ColumnView
                FileNode.UserColumnView = DR.UserColumnView
                ' Only when files are listed under a file type is a location path built, which
                ' shows where each file actually sits in the tree.
                If parentType = NodeType.FileType Then
                  FileNode.LocationPath = GartaNia.Fundamentals.Model.PathElement.GetPathString(Me.DatabaseProvider, DR.Id, NodeType.File, False, False)
                  ' Drops everything up to the first backslash, then the two steps below each cut
                  ' off the last segment. For example, "A\B\C\D" becomes "B\C\D", then "B\C", then
                  ' "B". If no backslash is found, IndexOf gives -1, so Substring(0) keeps the
                  ' whole string. A backslash at index 0 does not count, because the checks need
                  ' LastIndexOf > 0.
                  FileNode.LocationPath = FileNode.LocationPath.Substring(FileNode.LocationPath.IndexOf("\") + 1)
                  If FileNode.LocationPath.LastIndexOf("\") > 0 Then
                    FileNode.LocationPath = FileNode.LocationPath.Substring(0, FileNode.LocationPath.LastIndexOf("\"))
                  End If
                  If FileNode.LocationPath.LastIndexOf("\") > 0 Then
                    FileNode.LocationPath = FileNode.LocationPath.Substring(0, FileNode.LocationPath.LastIndexOf("\"))
                  End If
                End If
                FileNode.PermissionRootRecordId = DR.PermissionRootRecordId
                FileNode.PermissionRootTableId = DR.PermissionRootTableId
                FileNode.PermissionsDisconnected = DR.PermissionsDisconnected
                ' The raw column is cast straight to the SynchronizeSource enum, so its stored
                ' values must match the enum's numbers.
                FileNode.SynchronizeSource = CType(DR.SynchronizeSource, SynchronizeSource)
                FileNode.CustomIconId = DR.CustomIconId
                FileNode.PACReferenceId = DR.PACReferenceId
                FileNode.HasAgendaFolder = DR.HasAgendaFolder
                FileNode.Locked = DR.Locked
                FileNode.AutomaticDiscardingState = DR.AutomaticDiscardingState
                FileNode.HasNotes = DR.HasNotes
              Case NodeType.FileFolder
                node = New Model.Nodes.FileFolder(DatabaseProvider)
                Dim FileFolderNode As Model.Nodes.FileFolder = DirectCast(node, Model.Nodes.FileFolder)
                FileFolderNode.FolderType = DR.IsShortCut
                FileFolderNode.FileId = DR.FileId
                FileFolderNode.IsOffline = DR.IsOffline
                If FileFolderNode.IsOffline Then
                  FileFolderNode.OfflineState = DR.FullOffline
                Else
                  FileFolderNode.OfflineState = OfflineState.NotSet
                End If
                FileFolderNode.FileStatusId = DR.Status
                FileFolderNode.ParentFileIsLocked = DR.ParentFileIsLocked
                FileFolderNode.HasChildDocuments = DR.HasDocumentsOrDocumentShortCuts
                FileFolderNode.HasChildFolders = DR.HasChildFolders
                FileFolderNode.HasChildren = DR.HasChildNodes
                FileFolderNode.FileFileId = DR.FileFileId
                FileFolderNode.FileTitle = dr.FileTitle
                FileFolderNode.FileNumber = dr.FileNumber
                FileFolderNode.Type = DR.TypeId
                FileFolderNode.ColumnView = DR.ColumnView
                FileFolderNode.UserColumnView = DR.UserColumnView
                ' This is the same path trimming as for files, but the path is looked up with the
                ' FileFolder node type.
                If parentType = NodeType.FileType Then
                  FileFolderNode.LocationPath = GartaNia.Fundamentals.Model.PathElement.GetPathString(Me.DatabaseProvider, DR.Id, NodeType.FileFolder, False, False)
                  FileFolderNode.LocationPath = FileFolderNode.LocationPath.Substring(FileFolderNode.LocationPath.IndexOf("\") + 1)
                  If FileFolderNode.LocationPath.LastIndexOf("\") > 0 Then
                    FileFolderNode.LocationPath = FileFolderNode.LocationPath.Substring(0, FileFolderNode.LocationPath.LastIndexOf("\"))
                  End If
                  If FileFolderNode.LocationPath.LastIndexOf("\") > 0 Then
                    FileFolderNode.LocationPath = FileFolderNode.LocationPath.Substring(0, FileFolderNode.LocationPath.LastIndexOf("\"))
                  End If
                End If
                FileFolderNode.PermissionRootRecordId = DR.PermissionRootRecordId
                FileFolderNode.PermissionRootTableId = DR.PermissionRootTableId
                FileFolderNode.PermissionsDisconnected = DR.PermissionsDisconnected
                FileFolderNode.PACReferenceId = DR.PACReferenceId
                ' The folder counts as lying in a general archive only when the parent reference
                ' id is 0 and the parent node type column equals NodeType.GeneralArchive;
                ' otherwise the flag keeps its default.
                If DR.ParentFileRefNodeId = 0 AndAlso DR.ParentFileNodeType = CInt(NodeType.GeneralArchive) Then
                  FileFolderNode.IsParentFileGeneralArchive = True
                End If
                fileFolderNode.AutomaticDiscardingState = DR.AutomaticDiscardingState
                fileFolderNode.HasNotes = DR.HasNotes
              Case NodeType.OU
                  ' OU nodes take only column views, permission roots and their Sorting value from
                  ' the row. Name, id and the other common fields are set after the Select Case.
                  node = New Model.Nodes.OU(databaseProvider)
                node.ColumnView = dr.ColumnView
                node.UserColumnView = DR.UserColumnView
                Dim OUNode As Model.Nodes.OU = DirectCast(node, Model.Nodes.OU)
                OUNode.PermissionRootRecordId = DR.PermissionRootRecordId
                OUNode.PermissionRootTableId = DR.PermissionRootTableId
                OUNode.PermissionsDisconnected = DR.PermissionsDisconnected
                OUNode.Sorting = DR.Sorting
              Case NodeType.OUFolder
                node = New Model.Nodes.OUFolder(DatabaseProvider)
                Dim ouFolderNode as Model.Nodes.OUFolder = DirectCast(node, Model.Nodes.OUFolder)
                ' The OUId column is reused per row type: here it is the folder's OU, and for
                ' document shortcuts it becomes ShortCutId.
                ouFolderNode.OUID = dr.OUId
                ouFolderNode.ColumnView = dr.ColumnView
                ouFolderNode.UserColumnView = DR.UserColumnView
                OUFolderNode.PermissionRootRecordId = DR.PermissionRootRecordId
                OUFolderNode.PermissionRootTableId = DR.PermissionRootTableId
                OUFolderNode.PermissionsDisconnected = DR.PermissionsDisconnected
              ' The four template node types are only constructed; they get nothing beyond the
              ' common fields set after the Select Case.
              Case NodeType.TemplateOU
                node = New Model.Nodes.TemplateOU(DatabaseProvider)
              Case NodeType.TemplateFolder
                node = New Model.Nodes.TemplateFolder(DatabaseProvider)
              Case NodeType.TemplatePersonal
                node = New Model.Nodes.TemplatePersonal(DatabaseProvider)
              Case NodeType.TemplateFileType
                node = New Model.Nodes.TemplateFileType(DatabaseProvider)
              Case NodeType.FormFolder
                node = New Model.Nodes.FormFolder(DatabaseProvider)
                Dim formFolderNode as Model.Nodes.FormFolder = DirectCast(node, Model.Nodes.FormFolder)
                formFolderNode.FileId = DR.FileId
                formFolderNode.FileStatusId = DR.Status
                formFolderNode.ParentFileIsLocked = DR.ParentFileIsLocked
                formFolderNode.PermissionRootRecordId = DR.PermissionRootRecordId
                formFolderNode.PermissionRootTableId = DR.PermissionRootTableId
                formFolderNode.PermissionsDisconnected = DR.PermissionsDisconnected
              ' Documents and document shortcuts share one class. The row's NodeType is copied in
              ' so the shortcut case can be told apart.
              Case NodeType.Document, NodeType.DocumentShortCut
                node = New Model.Nodes.Document(DatabaseProvider)
                Dim DocumentNode As Model.Nodes.Document = DirectCast(node, Model.Nodes.Document)
                DocumentNode.NodeType = DR.NodeType
                If DocumentNode.NodeType = NodeType.DocumentShortCut Then
                  DocumentNode.IsShortCut = True
                  DocumentNode.ShortCutId = DR.OUId
                End If
                DocumentNode.Extension = DR.Extension
                DocumentNode.FileId = DR.FileId
                DocumentNode.IsOffline = DR.IsOffline
                If DocumentNode.IsOffline Then
                  DocumentNode.OfflineState = DR.FullOffline
                Else
                  DocumentNode.OfflineState = OfflineState.NotSet
                End If
                DocumentNode.CheckedOutTo = DR.CheckedOutTo
                DocumentNode.Type = DR.DocumentType
                ' A document counts as published when the PublishedBy column is greater than 0, so
                ' 0 or a negative value means not published.
                DocumentNode.Published = DR.PublishedBy > 0
                DocumentNode.Status = DR.Status
                DocumentNode.OutlookItemKind = DR.OutlookItemKind
                DocumentNode.HasShortcut = DR.HasShortcut
                ' For documents, the generic HasChildNodes column is read as having attachments.
                ' The tree's HasChildren flag is forced to False for NodeType.Document below.
                DocumentNode.HasAttachments = DR.HasChildNodes
                DocumentNode.PermissionRootRecordId = DR.PermissionRootRecordId
                DocumentNode.PermissionRootTableId = DR.PermissionRootTableId
                DocumentNode.PermissionsDisconnected = DR.PermissionsDisconnected
                DocumentNode.Link = DR.Link
                DocumentNode.LinkType = DR.LinkType
                DocumentNode.PACReferenceId = DR.PACReferenceId
                DocumentNode.PublicAccess = DR.PublicAccess
                DocumentNode.MajorVersion = DR.MajorVersion
                DocumentNode.MinorVersion = DR.MinorVersion
                DocumentNode.HasNotes = DR.HasNotes
                DocumentNode.DocumentNumber = DR.DocumentNumber
                DocumentNode.PublicAccessStatus = DR.PublicAccessStatus
                DocumentNode.DocumentDirection = DR.DocumentDirection
                DocumentNode.UseAsSource = DR.UseAsSource
                DocumentNode.Locked = DR.Locked
                DocumentNode.ParentFileIsLocked = dr.ParentFileIsLocked
                DocumentNode.LastEditedBy = DR.lastEditedBy
                DocumentNode.LastEdited_LocalTime = DR.LastEditedOn
                DocumentNode.Created_LocalTime = DR.CreatedOn
                DocumentNode.CreatedBy = DR.CreatedBy
                DocumentNode.DocumentTypeId = DR.DocumentTypeId
                DocumentNode.AutomaticDiscardingState = DR.AutomaticDiscardingState
                DocumentNode.IsInProcessSigning = DR.IsInProcessSigning
                DocumentNode.EnvelopesSubStatusesBitSum = DR.EnvelopesSubStatusesBitSum
                ' The integer column is cast directly to SigningEnums.SigningType, so stored
                ' values must line up with that enum.
                DocumentNode.CertifiedBySigning =  CType(DR.CertifiedBySigning, SigningEnums.SigningType) 
                DocumentNode.HasAttachment = DR.HasAttachment
              Case Else
                Throw New Exception("Uh no... Missing implementation in TreeLoaderOU")
            End Select
            ' These fields are set for every node type after its branch has run, so they overwrite
            ' any same-named values set inside a branch.
            node.Id = DR.Id
            If type = NodeType.File Then
              ' File names are composed from the raw name, the number and the display pattern
              ' through OUItemNameFormatter; all other types use the Name column as it is.
              node.Name = OUItemNameFormatter.GetFileName(DR.Name, DR.Number, DR.DisplayNamePattern)
            Else
              node.Name = DR.Name
            End If
            ' The parent is taken from the method arguments, not from the row, so every node in
            ' the returned list points at the same parent.
            node.Parent = parentId
            node.ParentNodeType = parentType
            node.ToolTip = ""
            ' Only NodeType.Document is always a leaf. Every other type, including
            ' DocumentShortCut, can expand if it has child nodes, or if documents are being shown
            ' and it holds documents or document shortcuts. With showDocuments False, a folder
            ' that holds only documents shows no expander.
            If type <> NodeType.Document Then node.HasChildren = DR.HasChildNodes OrElse (showDocuments And DR.HasDocumentsOrDocumentShortCuts)  Else node.HasChildren = False
            node.Description = DR.Description
            node.TreeNodeFontString = DR.TreeNodeFont
            nodeList.Add(node)
          Loop

          ' Column views are adjusted once, across the complete list, before sorting.
          Global.GartaNia.Fundamentals.Functions.NodeBase.UpdateColumnViewProperty(nodeList, Me.DatabaseProvider)

          
          ' The sorting setting is loaded on every call and its user-level value is used; the list
          ' then sorts on its SortValue property in the direction chosen above.
          Dim sortingType As SettingDropDownItemNew = DirectCast(GartaNia.Fundamentals.Model.Setting.Setting.LoadBySettingId(Me.DatabaseProvider, SettingEnum.EmailClientSortingID), DropDownValueNew)(TypeSetting.UserSetting)
	        nodeList.SortingType = sortingType
          nodeList.Sort("SortValue", sortingOrder_)
        Finally
          If Not DR Is Nothing Then DR.Close()
        End Try
      End Using
      Return nodeList
    End Function
    ''' <summary>
    ''' Returns the rows of Tree_GetPathToNode for the given node and current user. The caller owns
    ''' the reader, and closing it also closes this connection.
    ''' </summary>
    Private Function GetPath_DR(parentId As Integer, parentNodeType As NodeType) As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("Tree_GetPathToNode", cn)
      cm.Parameters.Add("@recordId", SqlDbType.Int).Value = parentId
      cm.Parameters.Add("@tableId", SqlDbType.Int).Value = parentNodeType
      cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function
    ''' <summary>
    ''' Fügt neu aufgenommene OU Knoten der OU Liste hinzu.
    ''' </summary>
    Private Function GetLevelOUPart_DR(parentId As Integer, parentNodeType As NodeType, emailAddress As String, ContactTableId As TableId, ContactRecordId As Integer) As SqlDataReader
      ' Narrows a single level by email address and by a contact's table and record ids. As with
      ' the other helpers, the caller must close the reader to release the connection.
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("Tree_GetSingleLevelPart", cn)
      cm.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
      cm.Parameters.Add("@ParentNodeType", SqlDbType.Int).Value = parentNodeType
      cm.Parameters.Add("@Email", SqlDbType.NVarChar, 255).Value = emailAddress
      cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
      cm.Parameters.Add("@ContactRecordId", SqlDbType.Int).Value = ContactRecordId
      cm.Parameters.Add("@ContactTableId", SqlDbType.Int).Value = ContactTableId
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Runs Tree_GetSingleLevel on the caller's connection, which must still be closed, because
    ''' SqlConnection.Open throws on an already open connection. Closing the returned reader closes
    ''' that connection.
    ''' </summary>
    Private Function GetLevelOU_DR(parentId As Integer, _
      parentNodeType As NodeType, _
      viewId As Integer, _
      nextNodeId As Integer, _
      nextNodeType As NodeType, _
      isOfflineNode As Boolean, _
      showFormFolders As Boolean, _
      showShortCuts As Boolean, _
      showDocuments As Boolean, _
      alwaysCheckChildDocuments As Boolean, _
      gartaNiaConnection as SqlConnection) As SqlDataReader

      ' The procedure is sent the mapped type. A FileShortCut parent is queried as File, while the
      ' unmapped type still goes to the debug trace.
      Dim newNodeType As NodeType = parentNodeType

      ' Shows file short cuts (file is a file short cut)
      If parentNodeType = NodeType.FileShortCut Then
        newNodeType = NodeType.File
      End If

      Try
        ' Tracing runs only when the debug marker file exists. Any error while checking or writing
        ' it is swallowed, so tracing can never stop a level from loading.
        If Global.GartaNia.Fundamentals.Model.General.Debug_CheckExistsDebugFile("DEBUG_74439.txt")
          Debug_GetLevelOU_DR(parentId, parentNodeType, viewId, nextNodeId, nextNodeType, isOfflineNode, _
            showFormFolders, showShortCuts, showDocuments, showDocuments)
        End If
      Catch ex As Exception
        ' Help off only
      End Try

      Dim cm As New SqlCommand("Tree_GetSingleLevel", gartaNiaConnection)
      ' This procedure gets a 600-second command timeout, far above the default used by the other
      ' helpers, to match the extended-timeout connection from OU_LoadLevel.
      cm.CommandTimeout = 600
      cm.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
      cm.Parameters.Add("@ParentNodeType", SqlDbType.Int).Value = newNodeType
      cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
      cm.Parameters.Add("@ViewId", SqlDbType.Int).Value = viewId
      cm.Parameters.Add("@NextNodeId", SqlDbType.Int).Value = nextNodeId
      cm.Parameters.Add("@NextNodeType", SqlDbType.Int).Value = nextNodeType
      cm.Parameters.Add("@IsOfflineNode", SqlDbType.Bit).Value = isOfflineNode
      ' Document loading is requested by combining the Document and File load-type flags;
      ' otherwise only File is sent.
      cm.Parameters.Add("@LoadType", SqlDbType.Int).Value = If(showDocuments, NodeBase.LoadType.Document Or NodeBase.LoadType.File, NodeBase.LoadType.File)
      cm.Parameters.Add("@ShowFormFolders", SqlDbType.Bit).Value = showFormFolders
      cm.Parameters.Add("@ShowShortCuts", SqlDbType.Bit).Value = showShortCuts
      cm.Parameters.Add("@AlwaysCheckChildDocuments", SqlDbType.Bit).Value = alwaysCheckChildDocuments
      cm.CommandType = CommandType.StoredProcedure
      gartaNiaConnection.Open()
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Takes no parameters and no user id; it simply returns whatever Group_GetRoot yields.
    ''' </summary>
    Private Function GetRootOU_DR() As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("Group_GetRoot", cn)
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Lists the current user's offline file nodes through OfflineFileNode_LoadAll.
    ''' </summary>
    Private Function GetOfflineFileNode_DR() As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("OfflineFileNode_LoadAll", cn)
      cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Has the same parameter shape as the live level query, without the display flags, but runs
    ''' Tree_GetOfflineLevel under the current user.
    ''' </summary>
    Private Function GetLevelOffline_DR(parentId As Integer, _
      parentNodeType As NodeType, _
      viewId As Integer, _
      nextNodeId As Integer, _
      nextNodeType As NodeType) As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("Tree_GetOfflineLevel", cn)
      cm.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
      cm.Parameters.Add("@ParentNodeType", SqlDbType.Int).Value = parentNodeType
      cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
      cm.Parameters.Add("@ViewId", SqlDbType.Int).Value = viewId
      cm.Parameters.Add("@NextNodeId", SqlDbType.Int).Value = nextNodeId
      cm.Parameters.Add("@NextNodeType", SqlDbType.Int).Value = nextNodeType
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function


    ''' <summary>
    ''' Uses the same parameters as GetLevelOffline_DR but calls the procedure that loads the
    ''' offline folder path tree.
    ''' </summary>
    Private Function GetOfflineFolderPathTree_DR(parentId As Integer, _
      parentNodeType As NodeType, _
      viewId As Integer, _
      nextNodeId As Integer, _
      nextNodeType As NodeType) As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("OfflineFileNode_LoadOfflineFolderPathTree", cn)
      cm.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
      cm.Parameters.Add("@ParentNodeType", SqlDbType.Int).Value = parentNodeType
      cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
      cm.Parameters.Add("@ViewId", SqlDbType.Int).Value = viewId
      cm.Parameters.Add("@NextNodeId", SqlDbType.Int).Value = nextNodeId
      cm.Parameters.Add("@NextNodeType", SqlDbType.Int).Value = nextNodeType
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Loads the DNWE cases level for the current user only.
    ''' </summary>
    Private Function GetLevelDNWECases_DR() As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("Tree_GetDNWECasesLevel", cn)
      cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    Private Sub Debug_GetLevelOU_DR(parentId As Integer, _
      parentNodeType As NodeType, _
      viewId As Integer, _
      nextNodeId As Integer, _
      nextNodeType As NodeType, _
      isOfflineNode As Boolean, _
      showFormFolders As Boolean, _
      showShortCuts As Boolean, _
      showDocuments As Boolean, _
      alwaysCheckChildDocuments As Boolean)
        Dim sb As New StringBuilder
        sb.AppendLine("-- 103124 ")
        sb.AppendLine("DECLARE @ParentId INT, @ParentNodeType INT, @UserId INT, @ViewId INT ")
        sb.AppendLine(", @NextNodeId INT, @NextNodeType INT, @IsOfflineNode BIT, @LoadType INT ")
        sb.AppendLine(", @loadEmptyFolders BIT, @ShowFormFolders BIT, @ShowShortCuts BIT = 1 ")
        sb.AppendLine(",@AlwaysCheckChildDocuments BIT = 0 -- IF 0 child documents will be checked on file folders only ")
        sb.AppendLine(vbCrLf)
      sb.AppendLine("SELECT ")
        sb.AppendLine(String.Format("@ParentId = {0}", parentId))
        sb.AppendLine(String.Format(", @ParentNodeType = {0}", CInt(parentNodeType)))
        sb.AppendLine(String.Format(", @UserId = {0}", DatabaseProvider.CurrentUser.UserId))
        sb.AppendLine(String.Format(", @ViewId = {0}", viewId))
        sb.AppendLine(String.Format(", @NextNodeId = {0}", nextNodeId))
        sb.AppendLine(String.Format(", @NextNodeType = {0}", CInt(nextNodeType)))
        ' In VB, CInt(True) is -1, so flags appear as -1 or 0 in the script; assigning -1 to a
        ' T-SQL BIT stores 1.
        sb.AppendLine(String.Format(", @IsOfflineNode = {0}", CInt(isOfflineNode)))
        Dim showDocumentsValue As Integer = 0
        If showDocuments Then
          ' Here the two load-type flags are added rather than combined with Or.
          showDocumentsValue = CInt(NodeBase.LoadType.Document + NodeBase.LoadType.File)
        Else
          showDocumentsValue = CInt(NodeBase.LoadType.File)
        End If
        sb.AppendLine(String.Format(", @LoadType = {0}", showDocumentsValue))
        sb.AppendLine(String.Format(", @loadEmptyFolders = {0}", 1))
        sb.AppendLine(String.Format(", @ShowFormFolders = {0}", CInt(showFormFolders)))
        sb.AppendLine(String.Format(", @ShowShortCuts = {0}", CInt(showShortCuts)))
        sb.AppendLine(String.Format(", @AlwaysCheckChildDocuments = {0}", CInt(alwaysCheckChildDocuments)))
        sb.AppendLine(vbCrLf)
      sb.AppendLine("EXECUTE gartania.Tree_GetSingleLevel @ParentId = @ParentId ")
        sb.AppendLine(", @ParentNodeType = @ParentNodeType ")
        sb.AppendLine(", @UserId = @UserId ")
        sb.AppendLine(", @ViewId = @ViewId ")
        sb.AppendLine(", @NextNodeId = @NextNodeId ")
        sb.AppendLine(", @NextNodeType  = @NextNodeType ")
        sb.AppendLine(", @IsOfflineNode = @IsOfflineNode ")
        sb.AppendLine(", @LoadType = @LoadType ")
        sb.AppendLine(", @loadEmptyFolders = @loadEmptyFolders ")
        sb.AppendLine(", @ShowFormFolders = @ShowFormFolders ")
        sb.AppendLine(", @ShowShortCuts = @ShowShortCuts ")
        sb.AppendLine(", @AlwaysCheckChildDocuments = @AlwaysCheckChildDocuments ")
      ' GO ends the batch so the script can be run as it stands in a query window.
      sb.AppendLine("GO ")
      Global.GartaNia.Fundamentals.Model.General.Debug_CheckExistsDebugFileAndTrackToIt(sb.ToString(), "DEBUG_74439.txt")
      End Sub

    ''' <summary>
    ''' Builds the list of possible move targets below a parent. Only OU and OUFolder rows are
    ''' accepted; any other type leaves node as Nothing and triggers the exception below.
    ''' </summary>
    Private Function OUFolderMove(parentId As Integer, _
      parentType As NodeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)

      Dim result As New GartaNiaObjectList(Of Model.Nodes.NodeBase)
      Dim dr As GetOUFolderMoveSingleLevel
      Try
        ' If building the reader throws, dr stays Nothing, and the Finally block skips closing it.
        dr = New GetOUFolderMoveSingleLevel(GetOUFolderMoveSingleLevel_DR(parentId, parentType))
        Do While dr.Read
          Dim currentNodeType As NodeType = dr.NodeType
          Dim node As Model.Nodes.NodeBase
          Select Case currentNodeType
            Case NodeType.OU
              node = New Model.Nodes.OU(databaseProvider)
            Case NodeType.OUFolder
              node = new Model.Nodes.OUFolder(databaseProvider)
              Dim ouNode as Model.Nodes.OUFolder = CType(node, Model.Nodes.OUFolder)
              ouNode.OUID = dr.OUId
          End Select
          If node Is Nothing Then Throw New Exception(String.Format("Node is Nothing, called with illegal NodeType {0}", currentNodeType.ToString))

          ''-------------------------------------------------------------------------------------
          'REMINDER!!!
          'when the object is added to the treelist, the method HierarchicalView.AddNode(TreeNode treeNode) is called 
          'to add the returned node.
          '-------------------------------------------------------------------------------------

          node.HasChildren = True
          node.Name = dr.Name
          node.Id = dr.Id
          ' A target the user may not move into is still listed but disabled.
          node.Disabled = Not dr.PermissionToMoveToThis
          ' Unlike OU_LoadLevel, the parent comes from the row's ParentId, not from the parentId
          ' argument.
          node.Parent = dr.ParentId
          node.NodeType = currentNodeType
          result.Add(node)
        Loop
      Finally
        If Not dr Is Nothing Then dr.Close()
      End Try
      Return result
    End Function

        

  End Class

End Namespace
