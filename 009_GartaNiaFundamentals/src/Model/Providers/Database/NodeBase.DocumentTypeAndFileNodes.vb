' Builds the node lists for one level of the provider's navigation tree. It covers document store
' roots, document types, email types, favourite folders, file type configuration, and the
' move-target trees used when moving files or file folders. Most loaders follow the same pattern:
' a *_DR helper opens its own SqlConnection, runs a stored procedure and returns a reader opened
' with CloseConnection. A typed wrapper then walks the rows, and each row becomes a Model.Nodes
' node stamped with the requested parent id and parent type. Favourites and file type folders are
' built from model objects instead of a reader.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Fundamentals.Model.Nodes

Namespace Model.Providers.Database

    Partial Public Class NodeBase
        Inherits Providers.Nodes.NodeBase

#Region "Load Methods"


        ''' <summary>
        ''' Answers only for the Config node whose id equals DocumentStoreRoot and returns Nothing
        ''' for any other level, so Nothing means "not this loader's level" while an empty list
        ''' means the procedure returned no rows.
        ''' </summary>
        Private Function DocumentStoreNode_LoadTreeLevel(ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim NodeList As GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim sdr As DocumentStoreNodeTreeLevel

            ' Both parts must match; for example, parentType Config with the DocumentTypeRoot id
            ' still returns Nothing here because the id differs.
            If parentType <> NodeType.Config OrElse parentId <> CType(OrganizationItemTypes.DocumentStoreRoot, Integer) Then

                Return Nothing
            End If

            'run the procedure !
            NodeList = New GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Try

                ' The helper sends no parameters to the procedure, so once the guard passes, the
                ' rows returned do not depend on parentId or parentType.
                sdr = New DocumentStoreNodeTreeLevel(DocumentStoreNodeTreeLevel_DR(parentId, parentType))

                Do While sdr.Read

                    'Create New Node for NodeList
                    Dim tmpNode As New Model.Nodes.DocumentStoreNode(DatabaseProvider)
                    'Fill Object from DataReader
                    DocumentStoreNode_FillProperties(tmpNode, sdr)

                    'Add Treelevel Information
                    tmpNode.Parent = parentId
                    ' Every node is stamped with the level it was requested for, so it records the
                    ' root it hangs under.
                    tmpNode.ParentNodeType = parentType

                    NodeList.Add(tmpNode)
                Loop

            Finally
                ' sdr.Close is reached even when filling a node or adding it throws, so the
                ' reader, whose connection closes with it, is not left open after an exception.
                If sdr IsNot Nothing Then sdr.Close()
            End Try

            Return NodeList
        End Function

        ''' <summary>
        ''' Only Name and Id are mapped from the row; all other node properties keep their
        ''' constructor defaults.
        ''' </summary>
        Private Sub DocumentStoreNode_FillProperties(ByVal ObjectData As Model.Nodes.DocumentStoreNode, ByVal dr As DocumentStoreNodeTreeLevel)
            ObjectData.Name = dr.Name
            ObjectData.Id = dr.Id
        End Sub

        ''' <summary>
        ''' Opens a new connection on each call; because the reader uses
        ''' CommandBehavior.CloseConnection, whoever receives the reader owns the connection and
        ''' releases it by closing the reader.
        ''' </summary>
        Private Function DocumentStoreNodeTreeLevel_DR(ByVal parentId As Integer, ByVal parentType As NodeType) As Microsoft.Data.SqlClient.SqlDataReader

            Dim sqlConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("DocumentStore_GetDocumentStoreRoots", sqlConnection)
            sqlCommand.CommandType = Data.CommandType.StoredProcedure

            sqlConnection.Open()

            Return sqlCommand.ExecuteReader(Data.CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Works like the document store loader but answers only for the DocumentTypeRoot id and
        ''' filters rows by licence before building nodes.
        ''' </summary>
        Private Function DocumentTypeNode_LoadTreeLevel(ByVal parentId As Integer, ByVal parentType As Enums.NodeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)

            Dim NodeList As GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim sdr As DocumentTypeNodeTreeLevel

            If parentType <> NodeType.Config OrElse parentId <> CType(OrganizationItemTypes.DocumentTypeRoot, Integer) Then
                Return Nothing
            End If

            'run the procedure !
            NodeList = New GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Try

                sdr = New DocumentTypeNodeTreeLevel(DocumentTypeNodeTreeLevel_DR(parentId, parentType))

                Do While sdr.Read

                    ' A FileSign document type is skipped unless the licence includes the
                    ' GartaNiaFileSign module; Continue Do moves to the next row before any node
                    ' is created, so without that module these types never appear in the list.
                    If sdr.DocumentTypeUsage = Enums.DocumentTypeUsage.FileSign AndAlso Not License.HasModule(Model.License.LicenseType.GartaNiaFileSign) Then
                        Continue Do
                    End If

                    'Create New Node for NodeList
                    Dim tmpNode As New Model.Nodes.DocumentTypeNode(DatabaseProvider)
                    'Fill Object from DataReader
                    DocumentTypeNode_FillProperties(tmpNode, sdr)

                    'Add Treelevel Information
                    tmpNode.Parent = parentId
                    tmpNode.ParentNodeType = parentType

                    NodeList.Add(tmpNode)
                Loop

            Finally
                If sdr IsNot Nothing Then sdr.Close()
            End Try

            Return NodeList
        End Function

        Private Sub DocumentTypeNode_FillProperties(ByVal ObjectData As Model.Nodes.DocumentTypeNode, ByVal dr As DocumentTypeNodeTreeLevel)
            ' The row's Description becomes the node's display name and DocumentTypeId becomes its
            ' Id.
            ObjectData.Name = dr.Description
            ObjectData.Id = dr.DocumentTypeId
            ' The usage is copied onto the node as well, so later code can tell FileSign types
            ' apart without another query.
            ObjectData.DocumentTypeUsage = CType(dr.DocumentTypeUsage, Enums.DocumentTypeUsage)
        End Sub

        Private Function DocumentTypeNodeTreeLevel_DR(ByVal parentId As Integer, ByVal parentType As Enums.NodeType) As Microsoft.Data.SqlClient.SqlDataReader
            Dim sqlConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("DocumentType_GetDocumentTypeRoots", sqlConnection)
            sqlCommand.CommandType = Data.CommandType.StoredProcedure

            sqlConnection.Open()

            Return sqlCommand.ExecuteReader(Data.CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Loads email types under the EmailTypeRoot config node; unlike the other root loaders, it
        ''' sorts the result by name after reading.
        ''' </summary>
        Private Function EmailTypeNode_LoadTreeLevel(ByVal parentId As Integer, ByVal parentType As Enums.NodeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)

            Dim NodeList As GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim sdr As EmailTypeNodeTreeLevel

            If parentType <> NodeType.Config OrElse parentId <> CType(OrganizationItemTypes.EmailTypeRoot, Integer) Then
                Return Nothing
            End If

            'run the procedure !
            NodeList = New GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Try

                sdr = New EmailTypeNodeTreeLevel(EmailTypeNodeTreeLevel_DR(parentId, parentType))

                Do While sdr.Read

                    'Create New Node for NodeList
                    Dim tmpNode As New Model.Nodes.EmailTypeNode(DatabaseProvider)
                    'Fill Object from DataReader
                    EmailTypeNode_FillProperties(tmpNode, sdr)

                    'Add Treelevel Information
                    tmpNode.Parent = parentId
                    tmpNode.ParentNodeType = parentType

                    NodeList.Add(tmpNode)
                Loop

            Finally
                If sdr IsNot Nothing Then sdr.Close()
            End Try

            ' Sorting happens after FillProperties has resolved label keys, so the order follows
            ' the displayed text rather than the stored "@" key.
            NodeList.Sort("Name", System.ComponentModel.ListSortDirection.Ascending)

            Return NodeList
        End Function

        Private Sub EmailTypeNode_FillProperties(ByVal ObjectData As Model.Nodes.EmailTypeNode, ByVal dr As EmailTypeNodeTreeLevel)
            With ObjectData
                ' A name starting with "@" is treated as a label key and resolved through
                ' Label.GetLabel with this provider; any other name is used verbatim. For example,
                ' "Work" stays "Work", while an "@"-prefixed key becomes its label text.
                If dr.Name.StartsWith("@") Then
                    .Name = GartaNia.Fundamentals.Label.GetLabel(dr.Name, DatabaseProvider)
                Else
                    .Name = dr.Name
                End If

                .Id = dr.EmailAddressTypeId
                ' Locked email types are still listed but are marked as disabled nodes.
                .Disabled = dr.Locked
            End With

        End Sub

        Private Function EmailTypeNodeTreeLevel_DR(ByVal parentId As Integer, ByVal parentType As Enums.NodeType) As Microsoft.Data.SqlClient.SqlDataReader

            Dim sqlConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("EmailType_GetEmailTypeRoots", sqlConnection)
            sqlCommand.CommandType = Data.CommandType.StoredProcedure

            sqlConnection.Open()

            Return sqlCommand.ExecuteReader(Data.CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Builds favourite folder nodes for the current user from FavouriteFolder.LoadByParentId,
        ''' passing loadAll through unchanged. It returns an empty list, never Nothing, when that
        ''' call yields Nothing.
        ''' </summary>
        Private Function Favourites_LoadTreeLevel(ByVal parentId As Integer, ByVal parentType As Enums.NodeType, Optional loadAll As Boolean = False) As GartaNiaObjectList(Of Model.Nodes.NodeBase)

            'Fill list NodeList
            Dim tmpList As GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.Favourites.FavouriteFolder)
            tmpList = Global.GartaNia.Fundamentals.Model.Favourites.FavouriteFolder.LoadByParentId(Me.Provider, parentId, Me.Provider.UserId, loadAll)

            Dim NodeList As GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
            NodeList = New GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)

            'run the procedure !
            If Not tmpList Is Nothing Then

                For Each item As Global.GartaNia.Fundamentals.Model.Favourites.FavouriteFolder In tmpList

                    Dim tmpNode As New Model.Nodes.FavouriteFolderNode(DatabaseProvider)

                    tmpNode.Id = item.FavouriteFolderId
                    tmpNode.Name = item.Name
                    ' A ParentId of 0 marks a top-level folder, which is attached to the
                    ' FavouriteFolderRoot config node. For example, ParentId 0 gives Parent
                    ' FavouriteFolderRoot with type Config, while ParentId 17 gives Parent 17 with
                    ' type FavouriteFolder.
                    If item.ParentId = 0 Then
                        tmpNode.ParentNodeType = NodeType.Config
                        tmpNode.Parent = OrganizationItemTypes.FavouriteFolderRoot
                    Else
                        tmpNode.ParentNodeType = NodeType.FavouriteFolder
                        tmpNode.Parent = item.ParentId
                    End If
                    tmpNode.ToolTip = ""
                    ' Table, child flags, owner and sharing state are copied one-to-one from the
                    ' model so the node can be drawn without reloading the folder.
                    tmpNode.TableId = item.TableId
                    tmpNode.HasChildren = item.HasChildren
                    tmpNode.HasChildDocuments = item.HasChildDocuments
                    tmpNode.UserId = item.UserId
                    tmpNode.UserName = item.UserName
                    tmpNode.IsShared = item.IsShared

                    NodeList.Add(tmpNode)
                Next
            End If

            Return NodeList
        End Function

        ''' <summary>
        ''' Lists one level of the tree shown when choosing where to move a file folder. A single
        ''' result set mixes OUs, OU folders, files and file folders, and each row's NodeType column
        ''' decides which node class is built.
        ''' </summary>
        Private Function FileFolderMove(ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)

            Dim NodeList As GartaNiaObjectList(Of Model.Nodes.NodeBase) = New GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim sdr As GetFileFolderMoveSingleLevel

            Try

                sdr = New GetFileFolderMoveSingleLevel(GetFileFolderMoveSingleLevel_DR(parentId, parentType))

                Do While sdr.Read

                    'Which Type is it ?
                    Dim curNodeType As NodeType = CType(sdr.NodeType, NodeType)

                    'Create New Node for NodeList
                    Dim tmpNode As Model.Nodes.NodeBase

                    ' Any node type other than the four handled here throws, which aborts the
                    ' whole level; the Finally block still closes the reader.
                    Select Case curNodeType
                        Case NodeType.OU
                            tmpNode = New Model.Nodes.OU(DatabaseProvider)

                        Case NodeType.OUFolder
                            tmpNode = New Model.Nodes.OUFolder(DatabaseProvider)
                            ' An OU folder keeps the id of its OU, which the row carries
                            ' separately from the folder's own Id.
                            CType(tmpNode, Model.Nodes.OUFolder).OUID = sdr.OUId

                        Case NodeType.File
                            tmpNode = New Model.Nodes.File(DatabaseProvider)
                            With CType(tmpNode, Model.Nodes.File)
                                'Add OU Information
                                .IsOffline = sdr.IsOffline
                                ' FullOffline is read only when the file is offline; an online
                                ' file always gets OfflineState.NotSet, whatever FullOffline
                                ' holds.
                                If .IsOffline Then
                                    .OfflineState = CType(sdr.FullOffline, OfflineState)

                                Else
                                    .OfflineState = OfflineState.NotSet
                                End If
                                .Status = sdr.Status
                                .Locked = sdr.Locked
                                .HasWebPage = sdr.HasWebPage
                            End With

                        Case NodeType.FileFolder
                            tmpNode = New Model.Nodes.FileFolder(DatabaseProvider)
                            With CType(tmpNode, Model.Nodes.FileFolder)
                                ' The IsImageFolder column's numeric value is taken directly as a
                                ' FolderTypes member.
                                .FolderType = CType(sdr.IsImageFolder, Model.FileFolder.FolderTypes)
                                .FileId = CType(sdr.FileId, Integer)
                                'Add OU Information
                                .IsOffline = sdr.IsOffline
                                If .IsOffline Then
                                    .OfflineState = CType(sdr.FullOffline, OfflineState)
                                Else
                                    .OfflineState = OfflineState.NotSet
                                End If
                                .FileStatusId = sdr.Status

                                ' Also records whether the folder's parent file is locked.
                                .ParentFileIsLocked = sdr.ParentFileIsLocked
                            End With

                        Case Else
                            Throw New System.Exception($"Node is Nothing, called with illegal NodeType {curNodeType.ToString()}")
                    End Select

                    ' In this tree every node is given children regardless of the data, so each
                    ' one can be expanded; FileMove instead sets this from HasChildNodes.
                    tmpNode.HasChildren = True

                    If TypeOf tmpNode Is Model.Nodes.File Then
                        ' File nodes get a display name built by OUItemNameFormatter from the
                        ' row's Name, Number and DisplayNamePattern; every other node shows the
                        ' raw Name.
                        tmpNode.Name = OUItemNameFormatter.GetFileName(sdr.Name, sdr.Number, sdr.DisplayNamePattern)
                    Else
                        tmpNode.Name = sdr.Name
                    End If

                    tmpNode.Id = sdr.Id
                    ' Rows the user may not move into are still listed but disabled, so the tree
                    ' keeps its structure while blocking those targets.
                    tmpNode.Disabled = Not sdr.PermissionToMoveToThis
                    tmpNode.NodeType = curNodeType

                    NodeList.Add(tmpNode)
                Loop

            Finally
                If sdr IsNot Nothing Then sdr.Close()
            End Try

            ' No sort is applied, so nodes keep the order in which the procedure returned them.
            Return NodeList
        End Function

        ''' <summary>
        ''' Sends the parent id, the parent node type as an integer, and the current user's id, so
        ''' each call is made on behalf of the logged-in user.
        ''' </summary>
        Private Function GetFileFolderMoveSingleLevel_DR(ByVal parentId As Integer, ByVal parentType As NodeType) As Microsoft.Data.SqlClient.SqlDataReader

            Dim sqlConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("FileFolder_MoveToSingleLevel", sqlConnection)
            sqlCommand.Parameters.Add("@ParentId", Data.SqlDbType.Int).Value = parentId
            sqlCommand.Parameters.Add("@UserId", Data.SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
            sqlCommand.Parameters.Add("@ParentNodeType", Data.SqlDbType.Int).Value = CType(parentType, Integer)

            sqlCommand.CommandType = Data.CommandType.StoredProcedure

            sqlConnection.Open()

            Return sqlCommand.ExecuteReader(Data.CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Lists one level of the tree shown when moving into a file. It mirrors FileFolderMove,
        ''' but takes child state from the data, stamps Parent and ParentNodeType, and sorts the
        ''' result by SortValue.
        ''' </summary>
        Private Function FileMove(ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)

            Dim NodeList As GartaNiaObjectList(Of Model.Nodes.NodeBase) = New GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim sdr As GetFileMoveSingleLevel

            Try

                sdr = New GetFileMoveSingleLevel(GetFileMoveSingleLevel_DR(parentId, parentType))

                Do While sdr.Read

                    'Which Type is it ?
                    Dim curNodeType As NodeType = CType(sdr.NodeType, NodeType)

                    'Create New Node for NodeList
                    Dim tmpNode As Model.Nodes.NodeBase

                    Select Case curNodeType
                        Case NodeType.OU
                            tmpNode = New Model.Nodes.OU(DatabaseProvider)

                        Case NodeType.OUFolder
                            tmpNode = New Model.Nodes.OUFolder(DatabaseProvider)
                            CType(tmpNode, Model.Nodes.OUFolder).OUID = sdr.OUId

                        Case NodeType.File
                            tmpNode = New Model.Nodes.File(DatabaseProvider)
                            With CType(tmpNode, Model.Nodes.File)
                                'Add OU Information
                                .IsOffline = sdr.IsOffline
                                ' The display name pattern is kept on the file node, in addition
                                ' to being used below to format its name.
                                .DisplayNamePattern = sdr.DisplayNamePattern
                                .IsOffline = sdr.IsOffline
                                If .IsOffline Then
                                    .OfflineState = CType(sdr.FullOffline, OfflineState)
                                Else
                                    .OfflineState = OfflineState.NotSet
                                End If
                                .Status = sdr.Status
                                .HasWebPage = sdr.HasWebPage

                            End With

                        Case NodeType.FileFolder
                            tmpNode = New Model.Nodes.FileFolder(DatabaseProvider)
                            With CType(tmpNode, Model.Nodes.FileFolder)
                                .FolderType = CType(sdr.IsImageFolder, Model.FileFolder.FolderTypes)
                                .FileId = CType(sdr.FileId, Integer)
                                'Add OU Information
                                .IsOffline = sdr.IsOffline
                                If .IsOffline Then
                                    .OfflineState = CType(sdr.FullOffline, OfflineState)

                                Else
                                    .OfflineState = OfflineState.NotSet
                                End If

                                .FileStatusId = sdr.Status
                                ' A file folder counts as having child documents when it holds
                                ' documents or document shortcuts.
                                .HasChildDocuments = sdr.HasDocumentsOrDocumentShortCuts
                            End With
                        Case Else
                            Throw New System.Exception($"Node is Nothing, called with illegal NodeType {curNodeType.ToString()}")
                    End Select

                    ' currentNode and tmpNode refer to the same object, so the assignments below
                    ' change the node that is added to the list.
                    Dim currentNode As Model.Nodes.NodeBase = tmpNode
                    ' HasChildNodes is numeric: 0 gives False and any other value, for example 3,
                    ' gives True.
                    tmpNode.HasChildren = sdr.HasChildNodes <> 0

                    If TypeOf tmpNode Is Model.Nodes.File Then
                        currentNode.Name = OUItemNameFormatter.GetFileName(sdr.Name, sdr.Number, sdr.DisplayNamePattern)
                    Else
                        currentNode.Name = sdr.Name
                    End If

                    currentNode.Id = sdr.Id
                    currentNode.Disabled = Not sdr.PermissionToMoveToThis
                    currentNode.NodeType = curNodeType
                    ' Unlike FileFolderMove, this loader records where each node sits, using the
                    ' level that was requested.
                    currentNode.Parent = parentId
                    currentNode.ParentNodeType = parentType

                    NodeList.Add(tmpNode)
                Loop

            Finally
                If sdr IsNot Nothing Then sdr.Close()
            End Try

            ' Sorts ascending on the property named "SortValue", passed as a string, once the
            ' reader is closed.
            NodeList.Sort("SortValue", System.ComponentModel.ListSortDirection.Ascending)

            Return NodeList
        End Function

        Private Function GetFileMoveSingleLevel_DR(ByVal parentId As Integer, ByVal parentType As NodeType) As Microsoft.Data.SqlClient.SqlDataReader

            Dim sqlConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("File_MoveToGetSingleLevel", sqlConnection)
            sqlCommand.Parameters.Add("@ParentId", Data.SqlDbType.Int).Value = parentId
            sqlCommand.Parameters.Add("@UserId", Data.SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
            sqlCommand.Parameters.Add("@ParentNodeType", Data.SqlDbType.Int).Value = CType(parentType, Integer)
            ' Apart from the procedure name, the fixed File target type is the one parameter that
            ' differs from the folder move query.
            sqlCommand.Parameters.Add("@TargetNodeType", Data.SqlDbType.Int).Value = CInt(NodeType.File)

            sqlCommand.CommandType = Data.CommandType.StoredProcedure

            sqlConnection.Open()

            Return sqlCommand.ExecuteReader(Data.CommandBehavior.CloseConnection)
        End Function


        ''' <summary>
        ''' Has two modes chosen by treeType. In the config tree, a file type yields a single inner
        ''' "template folders" node, and deeper template or media levels delegate to
        ''' FileTypeNode_LoadFoldersTree. In other trees, the FileTypeRoot level lists the root file
        ''' types, FileType and TemplateFolder levels return an empty list, and any other level
        ''' loads file types under parentId.
        ''' </summary>
        Private Function FileTypeNode_LoadTreeLevel(ByVal parentId As Integer, ByVal parentType As NodeType, ByVal treeType As Enums.TreeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)

            Dim NodeList = New GartaNiaObjectList(Of Model.Nodes.NodeBase)

            If treeType = Enums.TreeType.Config Then
                ' A parentId of 0 has no stored file type to name, so the label argument comes
                ' from the @General_NewFileType label instead of a loaded name.
                If parentType = NodeType.FileType AndAlso parentId = 0 Then
                    Dim tmpNode = New Model.Nodes.FileTypeInnerNode(DatabaseProvider)
                    ' The inner node takes the file type's id, so expanding it passes that id on
                    ' to the folders level.
                    tmpNode.Id = parentId
                    tmpNode.Name = GartaNia.Fundamentals.Label.GetLabel("@General_TemplateFoldersForFileType", DatabaseProvider, GartaNia.Fundamentals.Label.GetLabel("@General_NewFileType", DatabaseProvider))
                    tmpNode.Parent = 0
                    tmpNode.ParentNodeType = parentType
                    tmpNode.ToolTip = ""
                    tmpNode.HasChildren = True

                    NodeList.Add(tmpNode)

                ElseIf parentType = NodeType.FileType Then

                    Dim tmpNode = New Model.Nodes.FileTypeInnerNode(DatabaseProvider)

                    ' The file type is loaded only for its name; if none exists for parentId, the
                    ' method throws instead of returning a node.
                    Dim modelFileType = Global.GartaNia.Fundamentals.Model.FileType.LoadById(DatabaseProvider, parentId)

                    If modelFileType Is Nothing Then Throw New NullReferenceException("ModelFileType")

                    tmpNode.Id = parentId
                    tmpNode.Name = GartaNia.Fundamentals.Label.GetLabel("@General_TemplateFoldersForFileType", DatabaseProvider, modelFileType.Name)
                    tmpNode.Parent = 0
                    tmpNode.ParentNodeType = parentType
                    tmpNode.ToolTip = ""
                    tmpNode.HasChildren = True

                    NodeList.Add(tmpNode)

                ElseIf parentType = NodeType.TemplateFolders OrElse
                    parentType = NodeType.TemplateFolder OrElse
                    parentType = NodeType.InternalWorkflowStep _
                    OrElse parentType = NodeType.MediaFolder _
                    OrElse parentType = NodeType.SimpleRegistration _
                    OrElse parentType = NodeType.EmailFolder _
                    OrElse parentType = NodeType.AgendaItemFolder Then

                    If treeType = Enums.TreeType.Config Then

                        ' Returns the folders and template documents that sit under this parent.
                        NodeList = FileTypeNode_LoadFoldersTree(parentId, parentType)
                    End If
                End If
            Else

                ' The root level of a non-config tree lists every file type together with its
                ' created and edited audit data.
                If parentType = NodeType.Config AndAlso parentId = CType(OrganizationItemTypes.FileTypeRoot, Integer) Then
                    Dim sdr As GetFileTypeRoots

                    sdr = New GetFileTypeRoots(GetFileTypeRoots_DR())

                    Do While sdr.Read

                        'Create New Node for NodeList
                        Dim tmpNode = New Model.Nodes.FileTypeNode(DatabaseProvider)
                        tmpNode.Id = sdr.Id
                        tmpNode.Name = sdr.Name
                        tmpNode.Parent = parentId
                        tmpNode.ParentNodeType = parentType
                        tmpNode.ToolTip = ""
                        tmpNode.Created = sdr.Created
                        tmpNode.CreatedBy = sdr.CreatedBy
                        tmpNode.CreatedBy_DisplayName = sdr.CreatedBy_Name
                        tmpNode.LastEdited = sdr.LastEdited
                        tmpNode.LastEditedBy = sdr.LastEditedBy
                        tmpNode.LastEditedBy_DisplayName = sdr.LastEditedBy_Name

                        ' Root file types are shown without children outside the config tree.
                        tmpNode.HasChildren = False
                        NodeList.Add(tmpNode)

                    Loop
                    sdr.Close()

                ElseIf (parentType = NodeType.FileType OrElse parentType = NodeType.TemplateFolder) AndAlso Not treeType = Enums.TreeType.Config Then

                    'prevents from loading doc types if in selected tree files are NOT allowed
                    Return NodeList

                Else
                    ' At any other level, file types come from the single-level procedure, with
                    ' Parent 0 and HasChildren True.
                    Dim sdr As GetFileTypeSingleLevel

                    sdr = New GetFileTypeSingleLevel(GetFileTypeSingleLevel_DR(parentId))

                    Do While sdr.Read

                        'Create New Node for NodeList
                        Dim tmpNode = New Model.Nodes.FileTypeNode(DatabaseProvider)
                        tmpNode.Id = sdr.Id
                        tmpNode.Name = sdr.Name
                        tmpNode.Parent = 0
                        tmpNode.ParentNodeType = parentType
                        tmpNode.ToolTip = ""
                        tmpNode.HasChildren = True

                        NodeList.Add(tmpNode)
                    Loop

                    sdr.Close()
                End If

            End If

            Return NodeList
        End Function


        ''' <summary>
        ''' Returns template folders first and then template documents, so folders always come
        ''' before documents in the list. A parentId of 0 returns an empty list.
        ''' </summary>
        Private Function FileTypeNode_LoadFoldersTree(ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)

            Dim NodeList As New GartaNiaObjectList(Of Model.Nodes.NodeBase)

            If Not parentId = 0 Then

                Dim typeFolder As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.FileTypeFolder) = Nothing
                Dim documents As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.FileTypeTemplateDocument) = Nothing

                ' A TemplateFolders level stands for its file type, so its folders are looked up
                ' under the FileType parent type.
                If (parentType = NodeType.TemplateFolders) Then
                    typeFolder = DatabaseProvider.FileTypeFolder.LoadByParentId(parentId, NodeType.FileType)
                Else
                    typeFolder = DatabaseProvider.FileTypeFolder.LoadByParentId(parentId, parentType)
                End If

                If Not typeFolder Is Nothing Then
                    For Each TypeFolderItem As GartaNia.Fundamentals.Model.FileTypeFolder In typeFolder
                        Dim tmpnode = New Model.Nodes.FileFolder(DatabaseProvider)

                        'Property Folder Type  (Regular or Images) on FileTypeFolders are not used at the moment
                        If TypeFolderItem.Type = NodeType.TemplateFolder Then
                            tmpnode.FolderType = Model.FileFolder.FolderTypes.Regular
                        End If

                        If TypeFolderItem.Type = NodeType.MediaFolder Then
                            tmpnode.FolderType = Model.FileFolder.FolderTypes.Media
                        End If

                        If TypeFolderItem.Type = NodeType.EmailFolder Then
                            tmpnode.FolderType = Model.FileFolder.FolderTypes.Email
                        End If

                        If TypeFolderItem.Type = NodeType.AgendaItemFolder Then
                            tmpnode.FolderType = Model.FileFolder.FolderTypes.AgendaItem
                        End If

                        tmpnode.Id = TypeFolderItem.FileTypeFolderId
                        tmpnode.Name = TypeFolderItem.Name

                        tmpnode.HasChildren = True
                        tmpnode.Parent = TypeFolderItem.ParentId

                        ' Every folder node reports TemplateFolder as its NodeType; the media,
                        ' email or agenda kind is carried only by FolderType.
                        tmpnode.NodeType = NodeType.TemplateFolder

                        ' Folders stored directly under a file type are reported as children of
                        ' TemplateFolders, so they attach to the inner node built in
                        ' FileTypeNode_LoadTreeLevel.
                        If TypeFolderItem.ParentType = NodeType.FileType Then
                            tmpnode.ParentNodeType = NodeType.TemplateFolders
                        Else
                            tmpnode.ParentNodeType = TypeFolderItem.ParentType
                        End If

                        tmpnode.HasChildDocuments = TypeFolderItem.HasChildDocuments

                        tmpnode.ToolTip = String.Empty
                        NodeList.Add(tmpnode)

                    Next
                End If

                If (parentType = NodeType.TemplateFolders) Then
                    ' Unlike the folder lookup, documents at the TemplateFolders level are loaded
                    ' with TemplateFolders as the parent type rather than FileType.
                    documents = DatabaseProvider.FileTypeTemplateDocument.LoadByParent(parentId, NodeType.TemplateFolders)
                Else
                    documents = DatabaseProvider.FileTypeTemplateDocument.LoadByParent(parentId, parentType)
                End If

                If Not documents Is Nothing Then
                    For Each Document As GartaNia.Fundamentals.Model.FileTypeTemplateDocument In documents
                        Dim tmpnode = New Model.Nodes.FileTypeTemplateDocument(DatabaseProvider)
                        tmpnode.Id = Document.FileTypeTemplateDocumentId
                        tmpnode.Name = Document.Name
                        tmpnode.Extension = Document.Extension
                        tmpnode.HasChildren = True
                        tmpnode.Parent = Document.ParentId
                        ' Uses the same parent remapping as folders, so documents directly under a
                        ' file type also appear beneath the inner template folders node.
                        If Document.ParentType = NodeType.FileType Then
                            tmpnode.ParentNodeType = NodeType.TemplateFolders
                        Else
                            tmpnode.ParentNodeType = Document.ParentType
                        End If
                        ' Template documents are leaves; this later assignment is the value the
                        ' node ends up with.
                        tmpnode.HasChildren = False
                        tmpnode.ToolTip = String.Empty
                        ' The published flag is copied so the tree can tell published templates
                        ' apart.
                        tmpnode.IsPublished = Document.IsPublished

                        NodeList.Add(tmpnode)
                    Next
                End If
            End If

            Return NodeList

        End Function

        ''' <summary>
        ''' Takes no parameters; the procedure returns every root file type.
        ''' </summary>
        Private Function GetFileTypeRoots_DR() As Microsoft.Data.SqlClient.SqlDataReader

            Dim sqlConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("FileType_GetFileTypeRoots", sqlConnection)
            sqlCommand.CommandType = Data.CommandType.StoredProcedure

            sqlConnection.Open()

            Return sqlCommand.ExecuteReader(Data.CommandBehavior.CloseConnection)
        End Function

        Private Function GetFileTypeSingleLevel_DR(ByVal parentId As Integer) As Microsoft.Data.SqlClient.SqlDataReader

            Dim sqlConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("FileType_GetFileTypeSingleLevel", sqlConnection)
            sqlCommand.Parameters.Add("@ParentId", Data.SqlDbType.Int).Value = parentId
            sqlCommand.CommandType = Data.CommandType.StoredProcedure

            sqlConnection.Open()

            Return sqlCommand.ExecuteReader(Data.CommandBehavior.CloseConnection)
        End Function


#End Region

    End Class

End Namespace
