' Builds the child nodes for one level of several administration and move-target trees, each from
' either a fixed list or a stored-procedure result set. The database-backed loaders share one
' path: a private *_DR function opens a SqlConnection, runs a stored procedure and returns a
' SqlDataReader opened with CommandBehavior.CloseConnection; the loader wraps it in a typed
' reader, maps each row to a node stamped with the caller's parentId and parentType, and closes
' the reader in a Finally block. The designer-field and document-flow loaders answer only for
' specific parents and return Nothing otherwise, while the administration loader dispatches on the
' parent id read as a VirtualNodeType. The two move-target loaders throw on any row node type they
' do not map, and they sort their results by "SortValue" once the reader is closed.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Permission
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database


    Partial Public Class NodeBase
        Inherits Nodes.NodeBase

        ''' <summary>
        ''' Gets the children of a Designer field for Field or Node
        ''' </summary>
        ''' <param name="parentId">Id of parent</param>
        ''' <param name="parentType">Type of parent - FieldNode or one of FieldTypeNodes</param>
        ''' <returns>GartaNiaObjectList(Of NodeBase)</returns>
        Private Function DesignerFieldNode_LoadTreeLevel(parentId As Integer, parentType As NodeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)

            ' The list is filled only in the DesignerFieldGroupNode branch or the permitted fixed
            ' branch; every other combination of parentId and parentType returns Nothing rather
            ' than an empty list.
            Dim results As New GartaNiaObjectList(Of Model.Nodes.NodeBase)

            ' The fixed field-group list is produced only for parent id 10 under a FileTypeNode;
            ' any other id under a FileTypeNode falls through to the final Return Nothing.
            If parentType = NodeType.FileTypeNode AndAlso parentId = 10 Then
                'Check permissions..
                If AdministrativeFunction.HasPermission(DatabaseProvider, DatabaseProvider.UserId, GartaNia.Fundamentals.Enums.Function.General_MetaFormsFiles) Then

                    ' One variable is reused for all eighteen groups; this is safe because each
                    ' New creates a fresh object before it is added, so earlier list entries are
                    ' not overwritten.
                    Dim obj As DesignerFieldGroupNode
                    ' Each group sets HasChildren = True so it shows as expandable; its field
                    ' nodes are produced by the DesignerFieldGroupNode branch further down. The
                    ' order of the Add calls is the order the groups are returned in, because
                    ' nothing in this branch sorts them.
                    obj = New DesignerFieldGroupNode(DatabaseProvider) With {
                        .FieldType = BaseFieldType.CheckBox,
                        .Name = Label.GetLabel("@Designer_CheckBox", DatabaseProvider),
                        .Parent = parentId,
                        .ParentNodeType = parentType,
                        .HasChildren = True}
                    ' The display name comes from Label.GetLabel with a label key, so it follows
                    ' whatever text DatabaseProvider supplies for that key, not the enum name.
                    results.Add(obj)

                    obj = New DesignerFieldGroupNode(DatabaseProvider) With {
                        .FieldType = BaseFieldType.ComboBox,
                        .Name = Label.GetLabel("@Designer_ComboBox", DatabaseProvider),
                        .Parent = parentId,
                        .ParentNodeType = parentType,
                        .HasChildren = True}
                    results.Add(obj)

                    obj = New DesignerFieldGroupNode(DatabaseProvider) With {
                        .FieldType = BaseFieldType.Date,
                        .Name = Label.GetLabel("@Designer_Date", DatabaseProvider),
                        .Parent = parentId,
                        .ParentNodeType = parentType,
                        .HasChildren = True}
                    results.Add(obj)

                    obj = New DesignerFieldGroupNode(DatabaseProvider) With {
                        .FieldType = BaseFieldType.Double,
                        .Name = Label.GetLabel("@Designer_Double", DatabaseProvider),
                        .Parent = parentId,
                        .ParentNodeType = parentType,
                        .HasChildren = True}
                    results.Add(obj)

                    obj = New DesignerFieldGroupNode(DatabaseProvider) With {
                        .FieldType = BaseFieldType.Integer,
                        .Name = Label.GetLabel("@Designer_Integer", DatabaseProvider),
                        .Parent = parentId,
                        .ParentNodeType = parentType,
                        .HasChildren = True}
                    results.Add(obj)

                    obj = New DesignerFieldGroupNode(DatabaseProvider) With {
                        .FieldType = BaseFieldType.MultiLineTextBox,
                        .Name = Label.GetLabel("@Designer_MultiLineTextBox", DatabaseProvider),
                        .Parent = parentId,
                        .ParentNodeType = parentType,
                        .HasChildren = True}
                    results.Add(obj)

                    obj = New DesignerFieldGroupNode(DatabaseProvider) With {
                        .FieldType = BaseFieldType.RadioButton,
                        .Name = Label.GetLabel("@Designer_RadioButton", DatabaseProvider),
                        .Parent = parentId,
                        .ParentNodeType = parentType,
                        .HasChildren = True}
                    results.Add(obj)

                    obj = New DesignerFieldGroupNode(DatabaseProvider) With {
                        .FieldType = BaseFieldType.TextBox,
                        .Name = Label.GetLabel("@Designer_TextBox", DatabaseProvider),
                        .Parent = parentId,
                        .ParentNodeType = parentType,
                        .HasChildren = True}
                    results.Add(obj)

                    ' Several groups use label keys with prefixes other than "@Designer_";
                    ' changing a key here changes only which label text is looked up, not the
                    ' FieldType the group carries.
                    obj = New DesignerFieldGroupNode(DatabaseProvider) With {
                        .FieldType = BaseFieldType.GroupPicker,
                        .Name = Label.GetLabel("@General_GroupPicker", DatabaseProvider),
                        .Parent = parentId,
                        .ParentNodeType = parentType,
                        .HasChildren = True}
                    results.Add(obj)

                    obj = New DesignerFieldGroupNode(DatabaseProvider) With {
                        .FieldType = BaseFieldType.UserPicker,
                        .Name = Label.GetLabel("@Designer_UserPicker", DatabaseProvider),
                        .Parent = parentId,
                        .ParentNodeType = parentType,
                        .HasChildren = True}
                    results.Add(obj)

                    obj = New DesignerFieldGroupNode(DatabaseProvider) With {
                        .FieldType = BaseFieldType.Partpicker,
                        .Name = Label.GetLabel("@Partpicker_Partpicker", DatabaseProvider),
                        .Parent = parentId,
                        .ParentNodeType = parentType,
                        .HasChildren = True}
                    results.Add(obj)

                    obj = New DesignerFieldGroupNode(DatabaseProvider) With {
                        .FieldType = BaseFieldType.Link,
                        .Name = Label.GetLabel("@General_Link", DatabaseProvider),
                        .Parent = parentId,
                        .ParentNodeType = parentType,
                        .HasChildren = True}
                    results.Add(obj)

                    obj = New DesignerFieldGroupNode(DatabaseProvider) With {
                        .FieldType = BaseFieldType.Grid,
                        .Name = Label.GetLabel("@Grid_Grid", DatabaseProvider),
                        .Parent = parentId,
                        .ParentNodeType = parentType,
                        .HasChildren = True}
                    results.Add(obj)

                    obj = New DesignerFieldGroupNode(DatabaseProvider) With {
                        .FieldType = BaseFieldType.ContactList,
                        .Name = Label.GetLabel("@ContactList_ContactList", DatabaseProvider),
                        .Parent = parentId,
                        .ParentNodeType = parentType,
                        .HasChildren = True}
                    results.Add(obj)

                    obj = New DesignerFieldGroupNode(DatabaseProvider) With {
                        .FieldType = BaseFieldType.ItemSelector,
                        .Name = Label.GetLabel("@ItemSelector_ItemSelector", DatabaseProvider),
                        .Parent = parentId,
                        .ParentNodeType = parentType,
                        .HasChildren = True}
                    results.Add(obj)

                    obj = New DesignerFieldGroupNode(DatabaseProvider) With {
                        .FieldType = BaseFieldType.Formula,
                        .Name = Label.GetLabel("@Designer_Formula", DatabaseProvider),
                        .Parent = parentId,
                        .ParentNodeType = parentType,
                        .HasChildren = True}
                    results.Add(obj)

                    obj = New DesignerFieldGroupNode(DatabaseProvider) With {
                        .FieldType = BaseFieldType.ExternalLookup,
                        .Name = Label.GetLabel("@General_ExternalLookup", DatabaseProvider),
                        .Parent = parentId,
                        .ParentNodeType = parentType,
                        .HasChildren = True}
                    results.Add(obj)

                    obj = New DesignerFieldGroupNode(DatabaseProvider) With {
                        .FieldType = BaseFieldType.SuperGrid,
                        .Name = Label.GetLabel("@MF_SuperGrid", DatabaseProvider),
                        .Parent = parentId,
                        .ParentNodeType = parentType,
                        .HasChildren = True}
                    results.Add(obj)

                    ' The permitted branch returns without touching the database; only
                    ' Label.GetLabel and the permission check are consulted.
                    Return results
                Else
                    ' A user without the General_MetaFormsFiles permission gets Nothing, not an
                    ' empty list, so callers must handle a null result.
                    Return Nothing
                End If

            ElseIf parentType = NodeType.DesignerFieldGroupNode Then
                ' The parent id is taken directly as the BaseFieldType value, so a group node's id
                ' must equal the numeric value of its field type for this lookup to find its
                ' fields.
                Dim fieldType As BaseFieldType = parentId

                ' Declared outside the Try so the Finally block can close it even if the wrapper
                ' constructor or a row mapping throws.
                Dim dr As FieldsByType = Nothing
                Try
                    ' FieldsByType_DR returns an open reader whose connection closes with it; the
                    ' FieldsByType wrapper exposes the typed columns read below.
                    dr = New FieldsByType(FieldsByType_DR(fieldType))
                    Do While dr.Read

                        Dim fieldNode As New DesignerFieldNode(DatabaseProvider)
                        ' Each row becomes one leaf: the Id and Name come from the row, and the
                        ' row's Label is shown only as the tooltip.
                        fieldNode.Id = dr.Id
                        fieldNode.Name = dr.Name
                        fieldNode.ToolTip = dr.Label
                        fieldNode.Parent = parentId
                        fieldNode.ParentNodeType = parentType
                        ' The field type is copied from the parent group, so every node in this
                        ' level carries the same FieldType.
                        fieldNode.FieldType = fieldType
                        ' Field nodes are leaves; they have no further level to load.
                        fieldNode.HasChildren = False

                        results.Add(fieldNode)

                    Loop 'dr.Read
                Finally
                    ' The reader stays Nothing only if FieldsByType_DR or the wrapper constructor
                    ' threw, in which case there is nothing to close here.
                    If dr IsNot Nothing Then
                        dr.Close()
                    End If
                End Try

                ' May be an empty list when no form field has this base type; it is never Nothing
                ' in this branch.
                Return results
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Opens a connection and returns a reader over the form fields whose base type matches;
        ''' closing the returned reader is what closes the connection.
        ''' </summary>
        Private Function FieldsByType_DR(fieldType As BaseFieldType) As SqlDataReader
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("FormField_SelectByBaseType", conn) With {
                .CommandType = CommandType.StoredProcedure}

            ' The enum is stored in an Int parameter, so the procedure receives the numeric value
            ' of the BaseFieldType.
            cmd.Parameters.Add("@BaseType", SqlDbType.Int).Value = fieldType

            Try
                conn.Open()

                ' CloseConnection ties the connection's lifetime to the reader, so the caller's
                ' Close in its Finally block releases the connection.
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                ' If Open or ExecuteReader throws, no reader exists to close the connection later,
                ' so it is disposed here before the exception is rethrown unchanged.
                conn.Dispose()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Lists the nodes under one parent that can be chosen as a location for a document,
        ''' building an OU, OUFolder, File, FileFolder or Document node from each row. Rows carry
        ''' their own NodeType, so one level can mix node kinds; any other kind throws and aborts
        ''' the whole level.
        ''' </summary>
        Private Function DocumentCreateLocation(parentId As Integer, parentType As NodeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim results As New GartaNiaObjectList(Of Model.Nodes.NodeBase)

            Dim dr As GetDocumentCreateSingleLevel = Nothing
            Try
                ' The reader comes from the Document_MoveToGetSingleLevel procedure with the
                ' current user's id.
                dr = New GetDocumentCreateSingleLevel(GetDocumentCreateSingleLevel_DR(parentId, parentType))
                Do While dr.Read
                    ' The row's node type decides which concrete node is created and which extra
                    ' columns are copied onto it.
                    Dim nt As NodeType = dr.NodeType
                    Dim item As Model.Nodes.NodeBase = Nothing

                    Select Case nt
                        Case NodeType.OU
                            item = New Model.Nodes.OU(DatabaseProvider)

                        Case NodeType.OUFolder
                            item = New Model.Nodes.OUFolder(DatabaseProvider)
                            DirectCast(item, Model.Nodes.OUFolder).OUID = dr.OUId

                        Case NodeType.File
                            item = New Model.Nodes.File(DatabaseProvider)
                            ' The offline state follows the same rule in the File, FileFolder and
                            ' Document cases: FullOffline is cast to OfflineState only when
                            ' IsOffline is true, otherwise NotSet is stored whatever FullOffline
                            ' holds.
                            With DirectCast(item, Model.Nodes.File)
                                .IsOffline = dr.IsOffline
                                .Status = dr.Status
                                .Locked = dr.Locked
                                If dr.IsOffline Then
                                    .OfflineState = CType(dr.FullOffline, OfflineState)
                                Else
                                    .OfflineState = OfflineState.NotSet
                                End If

                                .HasWebPage = dr.HasWebPage
                                .FileTypeId = dr.FileTypeId
                            End With

                        Case NodeType.FileFolder
                            item = New Model.Nodes.FileFolder(DatabaseProvider)
                            With DirectCast(item, Model.Nodes.FileFolder)
                                ' The row's IsImageFolder value is assigned as the folder type.
                                .FolderType = dr.IsImageFolder
                                .FileId = dr.FileId
                                .FileStatusId = dr.Status
                                .ParentFileIsLocked = dr.ParentFileIsLocked
                                .IsOffline = dr.IsOffline
                                If dr.IsOffline Then
                                    .OfflineState = CType(dr.FullOffline, OfflineState)
                                Else
                                    .OfflineState = OfflineState.NotSet
                                End If
                                ' HasChildDocuments records only documents or document shortcuts,
                                ' whereas HasChildren below also counts child nodes.
                                .HasChildDocuments = (dr.HasDocumentsOrDocumentShortCuts)
                            End With

                        Case NodeType.Document
                            item = New Model.Nodes.Document(DatabaseProvider)
                            With DirectCast(item, Model.Nodes.Document)
                                .FileId = dr.FileId
                                .FileStatusId = dr.Status
                                .IsOffline = dr.IsOffline
                                If dr.IsOffline Then
                                    .OfflineState = CType(dr.FullOffline, OfflineState)
                                Else
                                    .OfflineState = OfflineState.NotSet
                                End If
                                ' A document counts as published whenever PublishedBy is positive;
                                ' for example PublishedBy = 0 gives Published = False and
                                ' PublishedBy = 42 gives True.
                                .Published = (dr.PublishedBy > 0)
                                .Extension = dr.Extension
                                .Link = dr.Link
                                ' LinkType and DocumentType arrive as numbers and are cast to the
                                ' enums; no range check is made, so an unknown value is kept as an
                                ' unnamed enum value.
                                .LinkType = CType(dr.LinkType, LinkType)
                                .Type = CType(dr.DocumentType, Enums.DocumentType)
                                .Status = dr.DocumentStatus
                                .Locked = dr.Locked
                                .ParentFileIsLocked = dr.ParentFileIsLocked
                            End With

                    End Select

                    ' Reached for any row whose NodeType has no Case above; the exception stops
                    ' the loop, and the Finally block still closes the reader.
                    If item Is Nothing Then
                        Throw New Exception(String.Format("Node is Nothing, called with illegal NodeType {0}", nt.ToString))
                    End If

                    item.Name = dr.Name
                    item.Id = dr.Id
                    ' A row with PermissionToMoveToThis = 0 is still listed but disabled, so the
                    ' user can see it and browse through it but not pick it.
                    item.Disabled = (dr.PermissionToMoveToThis = 0)
                    item.NodeType = nt
                    item.Parent = parentId
                    item.ParentNodeType = parentType
                    ' Either source of children makes the node expandable; for example
                    ' HasChildNodes = 0 with documents present still gives True, and only 0 with
                    ' no documents gives False.
                    item.HasChildren = (dr.HasChildNodes <> 0 Or dr.HasDocumentsOrDocumentShortCuts)
                    If TypeOf item Is Model.Nodes.File Then
                        ' For files the shown name is built by OUItemNameFormatter from the name,
                        ' number and display-name pattern, replacing the plain name assigned
                        ' above; other node kinds keep the plain name.
                        item.Name = HierachyItems.Organization.OUItemNameFormatter.GetFileName(dr.Name, dr.Number, dr.DisplayNamePattern)
                    Else
                        item.Name = dr.Name
                    End If
                    results.Add(item)
                Loop
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            ' Sorting happens after the reader is closed, so the connection is not held open while
            ' the list is ordered by SortValue.
            results.Sort("SortValue")

            Return results
        End Function

        ''' <summary>
        ''' Runs Document_MoveToGetSingleLevel for one parent level on behalf of the current user;
        ''' the reader it returns must be closed by the caller to release the connection.
        ''' </summary>
        Private Function GetDocumentCreateSingleLevel_DR(parentId As Integer, parentType As NodeType) As SqlDataReader
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("Document_MoveToGetSingleLevel", conn)
            cmd.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
            ' The user id makes the per-row PermissionToMoveToThis column specific to the current
            ' user.
            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
            cmd.Parameters.Add("@ParentNodeType", SqlDbType.Int).Value = CInt(parentType)
            ' The target type is fixed to Document, so the permission columns are computed for
            ' placing a document; the shortcut variant below sends no target type.
            cmd.Parameters.Add("@TargetNodeType", SqlDbType.Int).Value = CInt(NodeType.Document)
            cmd.CommandType = CommandType.StoredProcedure
            Try
                conn.Open()
                ' Same ownership rule as FieldsByType_DR: closing the returned reader closes the
                ' connection.
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                conn.Dispose()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Lists the document flow type roots, but only for parent id 98 under a FileTypeNode; any
        ''' other parent gets Nothing.
        ''' </summary>
        Private Function DocumentFlowTypeNode_LoadTreeLevel(parentId As Integer, parentType As NodeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)

            If parentType = NodeType.FileTypeNode AndAlso parentId = 98 Then
                Dim results As New GartaNiaObjectList(Of Model.Nodes.NodeBase)

                Dim dr As DocumentFlowTypeNodeTreeLevel = Nothing
                Try
                    ' The procedure is called without parameters, so the rows depend only on the
                    ' database, not on parentId.
                    dr = New DocumentFlowTypeNodeTreeLevel(DocumentFlowTypeNodeTreeLevel_DR(parentId, parentType))
                    Do While dr.Read
                        Dim item As New DocumentFlowTypeNode(DatabaseProvider)
                        ' Name and Id come from the row; parent links are set here afterwards
                        ' because the fill method only reads the row.
                        DocumentFlowTypeNode_FillProperties(item, dr)
                        item.Parent = parentId
                        item.ParentNodeType = parentType

                        results.Add(item)
                    Loop
                Finally
                    If dr IsNot Nothing Then
                        dr.Close()
                    End If
                End Try

                Return results
            Else
                ' Callers such as the administration loader pass this Nothing straight back to
                ' their own callers.
                Return Nothing
            End If

        End Function

        ''' <summary>
        ''' Copies the row's description as the display name and its DocumentFlowTypeId as the node
        ''' id; other node properties stay at their defaults.
        ''' </summary>
        Private Sub DocumentFlowTypeNode_FillProperties(ObjectData As DocumentFlowTypeNode, dr As DocumentFlowTypeNodeTreeLevel)
            ObjectData.Name = dr.Description
            ObjectData.Id = dr.DocumentFlowTypeId
        End Sub

        ''' <summary>
        ''' Opens a connection and returns a reader over the document flow type roots; the
        ''' parameters are not sent to the procedure.
        ''' </summary>
        Private Function DocumentFlowTypeNodeTreeLevel_DR(parentId As Integer, parentType As NodeType) As SqlDataReader
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("DocumentFlowType_GetDocumentFlowTypeRoots", conn) With {
                .CommandType = CommandType.StoredProcedure}

            Try
                conn.Open()

                ' As with the other readers, CloseConnection makes the caller's Close responsible
                ' for releasing the connection.
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                conn.Dispose()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Returns one level of the documents-and-files administration tree. Under a FileTypeNode
        ''' the parent id is read as a VirtualNodeType and handed to the matching loader; FileType
        ''' and NoteType parents are delegated to FileTypeNode_LoadTreeLevel; any other parent type
        ''' gets an empty list.
        ''' </summary>
        Private Function DocumentsAndFilesAdministrationNode_LoadTreeLevel(parentId As Integer, parentType As NodeType, treeType As TreeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim results As New GartaNiaObjectList(Of Model.Nodes.NodeBase)

            If parentType = NodeType.FileTypeNode Then
                ' The cast does not validate the id; an id matching no listed VirtualNodeType
                ' reaches Case Else and throws.
                Select Case CType(parentId, VirtualNodeType)

                    ' The four number-series ids share one loader, which receives the original
                    ' parentId and can tell them apart.
                    Case VirtualNodeType.NumberSeriesNode, VirtualNodeType.NumberSeriesObjectsNode,
                        VirtualNodeType.NumberSeriesExpireNode, VirtualNodeType.NumberSeriesExpireDoneNode
                        ' Each delegate's result replaces the initial empty list, so whatever it
                        ' returns, Nothing included, is what this method returns.
                        results = NumberSeriesNode_LoadTreeLevel(parentId, parentType)
                    Case VirtualNodeType.DocumentStore
                        results = DocumentStoreNode_LoadTreeLevel(parentId, parentType)
                    Case VirtualNodeType.DocumentType
                        results = DocumentTypeNode_LoadTreeLevel(parentId, parentType)

                    Case VirtualNodeType.DocumentFlow
                        results = DocumentFlowTypeNode_LoadTreeLevel(parentId, parentType)

                    Case VirtualNodeType.FileType
                        results = FileTypeNode_LoadTreeLevel(parentId, parentType, treeType)

                    Case VirtualNodeType.NoteType
                        results = NoteTypeNode_LoadTreeLevel(parentId, parentType, treeType)

                    Case VirtualNodeType.TaskType
                        results = TaskTypeNode_LoadTreeLevel(parentId, parentType)

                    Case VirtualNodeType.GeneralNotificationType
                        results = GeneralNotificationTypeNode_LoadTreeLevel(parentId, parentType)

                    ' The administration root itself lists seven virtual root nodes in a fixed
                    ' order, built with the shared DatabaseProvider and without querying rows
                    ' here.
                    Case VirtualNodeType.DocumentsAndFilesAdministration

                        Dim node As VirtualNode

                        node = DocumentTypeNode.LoadTreeRoot(DatabaseProvider)
                        results.Add(node)

                        node = FileTypeNode.LoadTreeRoot(DatabaseProvider)
                        results.Add(node)

                        node = DocumentStoreNode.LoadTreeRoot(DatabaseProvider)
                        results.Add(node)

                        node = NumberSeriesNode.LoadTreeRoot(DatabaseProvider)
                        results.Add(node)

                        node = TaskTypeNode.LoadTreeRoot(DatabaseProvider)
                        results.Add(node)

                        node = NoteTypeNode.LoadTreeRoot(DatabaseProvider)
                        results.Add(node)

                        node = DocumentFlowTypeNode.LoadTreeRoot(DatabaseProvider)
                        results.Add(node)

                    ' The message includes the raw id, which is the only clue to which
                    ' VirtualNodeType value was missing.
                    Case Else
                        Throw New Exception(String.Format("Unknown type of VirtualNodeType - {0}", parentId))
                End Select
            ElseIf parentType = NodeType.FileType _
               OrElse parentType = NodeType.NoteType Then
                ' NoteType parents also go to FileTypeNode_LoadTreeLevel, with the treeType passed
                ' through unchanged.
                results = FileTypeNode_LoadTreeLevel(parentId, parentType, treeType)
            End If

            ' For parent types not handled above this is the empty list created at the start, not
            ' Nothing.
            Return results

        End Function

        ''' <summary>
        ''' Lists the nodes under one parent that are offered as a destination when moving a
        ''' document shortcut. It maps OU, OUFolder, File and FileFolder rows only, so a row of any
        ''' other type, documents included, throws.
        ''' </summary>
        Private Function DocumentShortCut_Move(parentId As Integer, parentType As NodeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim results As New GartaNiaObjectList(Of Model.Nodes.NodeBase)

            Dim dr As DocumentShortCutMoveSingleLevel = Nothing
            Try
                ' The reader comes from DocumentShortCut_MoveToGetSingleLevel for the current
                ' user.
                dr = New DocumentShortCutMoveSingleLevel(DocumentShortCutMoveSingleLevel_DR(parentId, parentType))
                Do While dr.Read
                    Dim nt As NodeType = dr.NodeType
                    Dim item As Model.Nodes.NodeBase = Nothing

                    Select Case nt
                        Case NodeType.OU
                            item = New Model.Nodes.OU(DatabaseProvider)

                        Case NodeType.OUFolder
                            item = New Model.Nodes.OUFolder(DatabaseProvider)
                            DirectCast(item, Model.Nodes.OUFolder).OUID = dr.OUId

                        Case NodeType.File
                            item = New Model.Nodes.File(DatabaseProvider)
                            ' Unlike the document-location loader, no offline, web-page or
                            ' file-type columns are copied; the display-name pattern is also
                            ' stored on the node.
                            With DirectCast(item, Model.Nodes.File)
                                .DisplayNamePattern = dr.DisplayNamePattern
                                .Status = dr.Status
                                .Locked = dr.Locked
                            End With

                        Case NodeType.FileFolder
                            item = New Model.Nodes.FileFolder(DatabaseProvider)
                            With DirectCast(item, Model.Nodes.FileFolder)
                                .FolderType = dr.IsImageFolder
                                .FileId = dr.FileId
                                .FileStatusId = dr.Status
                                ' The folder's ParentFileIsLocked is taken from the row's Locked
                                ' column.
                                .ParentFileIsLocked = dr.Locked
                            End With
                    End Select

                    If item Is Nothing Then
                        Throw New Exception(String.Format("Node is Nothing, called with illegal NodeType {0}", nt.ToString))
                    End If

                    With item
                        ' Every node in this list is marked expandable, without consulting any
                        ' child-count column.
                        .HasChildren = True
                        If TypeOf item Is Model.Nodes.File Then
                            ' File names go through OUItemNameFormatter with the same three inputs
                            ' used in DocumentCreateLocation; other node kinds show the plain
                            ' name.
                            .Name = HierachyItems.Organization.OUItemNameFormatter.GetFileName(dr.Name, dr.Number, dr.DisplayNamePattern)
                        Else
                            .Name = dr.Name
                        End If 'If TypeOf item Is Model.Nodes.File Then
                        .Id = dr.Id
                        ' Here PermissionToMoveToThis is negated with Not, so a row with the
                        ' permission unset shows as disabled.
                        .Disabled = Not (dr.PermissionToMoveToThis)
                        .NodeType = nt
                        .Parent = parentId
                        .ParentNodeType = parentType
                    End With 'item

                    results.Add(item)
                Loop
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            ' As in DocumentCreateLocation, ordering by SortValue happens only after the reader is
            ' closed.
            results.Sort("SortValue")

            Return results
        End Function
        ''' <summary>
        ''' Runs DocumentShortCut_MoveToGetSingleLevel for one parent level and returns an open
        ''' reader whose connection closes with it.
        ''' </summary>
        Private Function DocumentShortCutMoveSingleLevel_DR(parentId As Integer, parentType As NodeType) As SqlDataReader
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("DocumentShortCut_MoveToGetSingleLevel", conn)
            cmd.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
            ' The current user's id lets the procedure compute the per-row PermissionToMoveToThis
            ' flag.
            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
            cmd.Parameters.Add("@ParentNodeType", SqlDbType.Int).Value = CInt(parentType)
            ' No @TargetNodeType parameter is sent here, unlike the document variant, so the
            ' procedure gets only parent and user.
            cmd.CommandType = CommandType.StoredProcedure
            Try
                conn.Open()
                ' If opening or executing fails, the Catch disposes the connection and rethrows,
                ' so no connection is left open without a reader.
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                conn.Dispose()
                Throw
            End Try
        End Function


    End Class

End Namespace
