' Implements the database side of the File provider by calling SQL Server stored procedures over a
' new SqlConnection built from DatabaseProvider.ConnectionString; most calls also pass
' DatabaseProvider.UserId. The list loaders follow one pattern: a private *_DR function opens the
' connection and returns a SqlDataReader created with CommandBehavior.CloseConnection, and a
' public method wraps that reader in a typed row class, reads every row into a new model object,
' and closes the reader in Finally. Each typed reader class has its own Shadows FillProperties
' overload, and the compiler chooses the overload from the reader's static type. The PAC
' file-to-note methods catch every exception and report only True or False. Restore and the
' sorting lookup instead read the procedure's RETURN value.
Imports System.ComponentModel
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Providers.Database
    Partial Public Class File
        Inherits Model.Providers.File

#Region "Try Find File by Name and ParentId"
        ''' <summary>
        ''' Opens the connection and returns a live reader over File_TryFindFileByName. The caller
        ''' owns the reader, and closing it also closes the connection because of
        ''' CommandBehavior.CloseConnection.
        ''' </summary>
        Private Function FileTryFindFileByName_DR(ByVal parentId As Integer, ByVal parentType As NodeType, ByVal name As String) As SqlDataReader
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("File_TryFindFileByName", connection)

            ' Add Parameters to SPROC
            command.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
            command.Parameters.Add("@ParentType", SqlDbType.Int).Value = parentType
            ' The declared size is 255, so SqlClient cuts a longer name to 255 characters before
            ' sending it.
            command.Parameters.Add("@Name", SqlDbType.NVarChar, 255).Value = name
            ' The current provider user is sent with the lookup. What the procedure does with that
            ' id is decided on the server.
            command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId

            command.CommandType = CommandType.StoredProcedure

            ' Execute the command
            connection.Open()
            ' The connection stays open after this returns. It closes only when the reader is
            ' closed, so the caller must close the reader, for example in a Finally block.
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
#End Region

#Region "Restore File from automatic discarding Recycle bin"

        Public Overrides Function RestoreFromAutomaticDiscardingRecycleBin(
            ByVal fileId As Integer,
            Optional ByVal parentId As Integer = Nothing,
            Optional ByVal parentType As NodeType = Nothing) _
            As Boolean
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("File_RestoreFromAutomaticDiscardingRecycleBin", connection)

            ' Add Parameters to SPROC
            command.Parameters.Add("@FileId", SqlDbType.Int).Value = fileId
            command.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
            ' CInt sends the enum's underlying integer. For example, an omitted parentType sends
            ' 0.
            command.Parameters.Add("@ParentType", SqlDbType.Int).Value = CInt(parentType)
            command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId

            ' Add Return Value 
            command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

            command.CommandType = CommandType.StoredProcedure

            ' Execute the command
            Try
                connection.Open()
                command.ExecuteNonQuery()
            Finally
                ' Closing in Finally releases the connection even if ExecuteNonQuery throws. The
                ' exception still propagates, so the Return below is reached only after a
                ' successful call.
                connection.Close()
            End Try

            ' The value is converted with CType after execution: RETURN 0 gives False and any
            ' other integer, for example 1, gives True.
            Return CType(command.Parameters("@ReturnId").Value, Boolean)
        End Function

#End Region

#Region "Update Journal Date"
        ''' <summary>
        ''' Runs File_UpdateJournalDate for one file id. No user id is sent and nothing is returned.
        ''' A failure surfaces as an exception after the connection has been closed in Finally.
        ''' </summary>
        Public Overrides Sub UpdateJournalDate(ByVal fileId As Integer)
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("File_UpdateJournalDate", connection)

            ' Add Parameters to SPROC
            command.Parameters.Add("@FileId", System.Data.SqlDbType.Int).Value = fileId

            command.CommandType = System.Data.CommandType.StoredProcedure

            ' Execute the command
            Try
                connection.Open()
                command.ExecuteNonQuery()
            Finally
                connection.Close()
            End Try
        End Sub
#End Region

#Region "LoadByCPR"
        ''' <summary>
        ''' Returns every Model.File row that File_GetFilesByIdentity yields for the identity
        ''' string. The list is empty, never Nothing, when no row matches.
        ''' </summary>
        Public Overrides Function LoadByIdentity(ByVal identity As String) As GartaNiaObjectList(Of Model.File)
            Dim objectList As New GartaNiaObjectList(Of Model.File)
            Dim objectData As Model.File
            Dim dr As File_LoadByIdentity = Nothing

            Try
                ' If opening or executing fails inside the _DR call, dr stays Nothing and the
                ' Finally block skips Close, so the exception propagates alone.
                dr = New File_LoadByIdentity(File_LoadByIdentity_DR(identity))

                Do While dr.Read()
                    ' Each row gets a fresh Model.File bound to DatabaseProvider, so no objects
                    ' are shared between list entries.
                    objectData = New Model.File(DatabaseProvider)
                    ' Because dr is typed as File_LoadByIdentity, this call binds to the
                    ' Model.File overload below and not to the tree-node overloads.
                    FillProperties(objectData, dr)
                    objectList.Add(objectData)
                Loop
            Finally
                If Not dr Is Nothing Then
                    dr.Close()
                End If
            End Try

            Return objectList
        End Function

        ''' <summary>
        ''' Copies one File_LoadByIdentity row into a Model.File. Some column names differ from the
        ''' property names: RefFileId becomes ParentFileId, FileID becomes Id, and Description
        ''' becomes Summary. Shadows hides any inherited member named FillProperties, so only the
        ''' overloads in this class take part in resolution.
        ''' </summary>
        Private Shadows Sub FillProperties(ByVal ObjectData As Model.File, ByVal dr As File_LoadByIdentity)
            ObjectData.Id = dr.FileID
            ObjectData.OUId = dr.OUId
            ObjectData.ParentFileId = dr.RefFileId
            ObjectData.Title = dr.Title
            ObjectData.Sort = dr.Sort
            ObjectData.Guid = dr.GUID

            ObjectData.TypeId = dr.Type
            ' CType does not check the range, so an integer with no matching NodeType member is
            ' stored as an undefined enum value.
            ObjectData.NodeType = CType(dr.NodeType, NodeType)

            ' Secified by user property
            ObjectData.Created = dr.Created
            ObjectData.CreatedById = dr.CreatedBy
            ObjectData.CreatedBy_Name = dr.CreatedBy_Name
            ' The creator's display name and the CreatedBy object both come from
            ' UserInformation.LoadById with the same id and name. If one call is changed, change
            ' the other too, or the two properties will disagree.
            ObjectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            ObjectData.CreatedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name)

            ObjectData.RefNodeId = dr.RefNodeId

            ' Edited by user property
            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedById = dr.LastEditedBy
            ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
            ' Same pairing as for the creator, here for the last editor's id and name.
            ObjectData.LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
            ObjectData.LastEditedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name)

            ObjectData.CustomData = dr.CustomData

            ' File properties
            ObjectData.Summary = dr.Description
            ObjectData.Number = dr.Number
            ObjectData.Status = dr.Status

            ' Status changed property
            ObjectData.StatusChanged = dr.StatusChanged
            ObjectData.StatusChangedById = dr.StatusChangedBy
            ObjectData.StatusChangedBy_Name = dr.StatusChangedBy_Name
            ' Same pairing again for the user who last changed the status. Each row therefore
            ' makes six LoadById calls in total.
            ObjectData.StatusChangedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.StatusChangedBy, dr.StatusChangedBy_Name).DisplayName
            ObjectData.StatusChangedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.StatusChangedBy, dr.StatusChangedBy_Name)

            ObjectData.Locked = dr.Locked
            ObjectData.IsInFavourities = dr.IsInFavourities
        End Sub

        Private Function File_LoadByIdentity_DR(ByVal identity As String) As SqlDataReader
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("File_GetFilesByIdentity", connection)

            ' Add Parameters to SPROC
            command.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
            command.Parameters.Add("@identity", SqlDbType.NVarChar, 50).Value = identity
            command.CommandType = CommandType.StoredProcedure

            ' Execute the command
            connection.Open()
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

#End Region

#Region "Load My Open Files"
        ''' <summary>
        ''' Loads the current user's open files as tree nodes. The result is typed as a NodeBase
        ''' list but holds Nodes.File objects. How numberOfFiles limits the rows is decided by
        ''' File_LoadMyOpenFiles.
        ''' </summary>
        Public Overrides Function LoadMyOpenFiles(ByVal numberOfFiles As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            Dim objectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            Dim objectData As GartaNia.Fundamentals.Model.Nodes.File
            Dim dr As File_LoadMyOpenFiles = Nothing

            Try
                dr = New File_LoadMyOpenFiles(File_LoadMyOpenFiles_DR(numberOfFiles))

                Do While dr.Read()
                    objectData = New GartaNia.Fundamentals.Model.Nodes.File(DatabaseProvider)
                    FillProperties(objectData, dr)
                    objectList.Add(objectData)
                Loop
            Finally
                If Not dr Is Nothing Then
                    dr.Close()
                End If
            End Try

            Return objectList
        End Function

        ''' <summary>
        ''' Maps a File_LoadMyOpenFiles row onto a Nodes.File tree node. Inside the With block,
        ''' .Number and .DisplayNamePattern are read back from objectData when .Name is built, so
        ''' they must be assigned before that line.
        ''' </summary>
        Private Shadows Sub FillProperties(ByVal objectData As GartaNia.Fundamentals.Model.Nodes.File, ByVal dr As File_LoadMyOpenFiles)

            With objectData
                ' FileId is set here from dr.Id and set again further down from dr.FileId. The
                ' value that remains is dr.FileId.
                .FileId = dr.Id
                .Parent = dr.ParentId
                .ParentNodeType = dr.ParentType
                .Title = dr.Name
                .Number = dr.Number
                .DisplayNamePattern = dr.DisplayNamePattern
                ' The displayed node name comes from OUItemNameFormatter.GetFileName, using the
                ' raw name, the number and the display pattern just stored. Title keeps the
                ' unformatted name.
                .Name = OUItemNameFormatter.GetFileName(dr.Name, .Number, .DisplayNamePattern)
                ' ToolTip, IsShortCut and OfflineState are fixed for every row loaded here, so
                ' these nodes are never marked as shortcuts or given an offline state by this
                ' query.
                .ToolTip = ""
                .Description = dr.Description
                .TypeName = dr.TypeName
                .TreeNodeFontString = dr.TreeNodeFont
                .IsShortCut = False
                .OfflineState = OfflineState.NotSet
                .FileTypeId = dr.TypeId
                .Status = dr.Status
                .Locked = dr.Locked
                .FileId = dr.FileId
                .HasChildDocuments = dr.HasDocumentsOrDocumentShortCuts
                ' A node counts as having children when it has child nodes or documents. For
                ' example, a file with no subnodes but one document still reports HasChildren =
                ' True.
                .HasChildren = dr.HasChildNodes OrElse dr.HasDocumentsOrDocumentShortCuts
                .HasShortcut = dr.HasShortcut
                .HasWebPage = dr.HasWebPage
                .IsInFavourites = dr.IsInFavourites
                .ColumnView = dr.ColumnView
                .PermissionRootRecordId = dr.PermissionRootRecordId
                .PermissionRootTableId = dr.PermissionRootTableId
                .PermissionsDisconnected = dr.PermissionsDisconnected
                .SynchronizeSource = dr.SynchronizeSource
                .HasAgendaFolder = dr.HasAgendaFolder
                ' LastUsed is taken from the row's LastEdited column.
                .LastUsed = dr.LastEdited
            End With
        End Sub

        Private Function File_LoadMyOpenFiles_DR(numberOfFiles As Integer) As SqlDataReader
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("File_LoadMyOpenFiles", connection)

            ' Add Parameters to SPROC
            command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            command.Parameters.Add("@NumberOfFiles", SqlDbType.Int).Value = numberOfFiles
            command.CommandType = CommandType.StoredProcedure

            ' Execute the command
            connection.Open()
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
#End Region

#Region "Load Others Open Files"
        ''' <summary>
        ''' Loads the open files of other users as tree nodes. Only the current user id is sent;
        ''' there is no row-count argument.
        ''' </summary>
        Public Overrides Function LoadOthersOpenFiles() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            Dim objectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            Dim objectData As GartaNia.Fundamentals.Model.Nodes.File
            Dim dr As File_LoadOthersOpenFiles = Nothing

            Try
                dr = New File_LoadOthersOpenFiles(File_LoadOthersOpenFiles_DR())

                Do While dr.Read()
                    objectData = New GartaNia.Fundamentals.Model.Nodes.File(DatabaseProvider)
                    FillProperties(objectData, dr)
                    objectList.Add(objectData)
                Loop
            Finally
                If Not dr Is Nothing Then
                    dr.Close()
                End If
            End Try

            Return objectList
        End Function

        ''' <summary>
        ''' Maps a File_LoadOthersOpenFiles row. Unlike the My Open Files mapping, it sets no
        ''' TypeName, IsInFavourites or LastUsed, so those keep whatever a new Nodes.File starts
        ''' with.
        ''' </summary>
        Private Shadows Sub FillProperties(ByVal objectData As GartaNia.Fundamentals.Model.Nodes.File, ByVal dr As File_LoadOthersOpenFiles)
            With objectData
                ' As in the other tree mappings, FileId is assigned twice and ends up as
                ' dr.FileId.
                .FileId = dr.Id
                .Parent = dr.ParentId
                .ParentNodeType = dr.ParentType
                .Title = dr.Name
                .Number = dr.Number
                .DisplayNamePattern = dr.DisplayNamePattern
                ' The name is built after Number and DisplayNamePattern are stored, because the
                ' formatter reads them from objectData.
                .Name = OUItemNameFormatter.GetFileName(dr.Name, .Number, .DisplayNamePattern)
                .ToolTip = ""
                .Description = dr.Description
                .TreeNodeFontString = dr.TreeNodeFont
                .IsShortCut = False
                .OfflineState = OfflineState.NotSet
                .FileTypeId = dr.TypeId
                .Status = dr.Status
                .Locked = dr.Locked
                .FileId = dr.FileId
                .HasChildDocuments = dr.HasDocumentsOrDocumentShortCuts
                ' HasChildNodes is compared with 0 here, so any nonzero count, for example 3,
                ' counts as having children. Documents or document shortcuts alone also set it.
                .HasChildren = dr.HasChildNodes <> 0 OrElse dr.HasDocumentsOrDocumentShortCuts
                .HasShortcut = dr.HasShortcut
                .HasWebPage = dr.HasWebPage
                .ColumnView = dr.ColumnView
                .PermissionRootRecordId = dr.PermissionRootRecordId
                .PermissionRootTableId = dr.PermissionRootTableId
                .PermissionsDisconnected = dr.PermissionsDisconnected
                .SynchronizeSource = dr.SynchronizeSource
                .HasAgendaFolder = dr.HasAgendaFolder
            End With
        End Sub

        ''' <summary>
        ''' Opens a reader over File_LoadOthersOpenFiles for the current user. The caller closes it,
        ''' which also closes the connection.
        ''' </summary>
        Private Function File_LoadOthersOpenFiles_DR() As SqlDataReader
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("File_LoadOthersOpenFiles", connection)

            ' Add Parameters to SPROC
            command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId

            command.CommandType = CommandType.StoredProcedure

            ' Execute the command
            connection.Open()
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
#End Region

#Region "LoadFilesByOrganizationalUnit"
        Public Overrides Function LoadFilesByOrganizationalUnit(groupId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            Dim objectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            Dim objectData As GartaNia.Fundamentals.Model.Nodes.File
            Dim dr As File_LoadFilesByOrganizationalUnit = Nothing

            Try
                dr = New File_LoadFilesByOrganizationalUnit(File_LoadFilesByOrganizationalUnit_DR(groupId))

                Do While dr.Read()
                    objectData = New GartaNia.Fundamentals.Model.Nodes.File(DatabaseProvider)
                    FillProperties(objectData, dr)
                    objectList.Add(objectData)
                Loop
            Finally
                If Not dr Is Nothing Then
                    dr.Close()
                End If
            End Try

            Return objectList
        End Function

        ''' <summary>
        ''' Uses the same field mapping as the Others Open Files overload. TypeName, IsInFavourites
        ''' and LastUsed are not set, and HasChildNodes is compared with 0.
        ''' </summary>
        Private Shadows Sub FillProperties(ByVal objectData As GartaNia.Fundamentals.Model.Nodes.File, ByVal dr As File_LoadFilesByOrganizationalUnit)
            With objectData
                .FileId = dr.Id
                .Parent = dr.ParentId
                .ParentNodeType = dr.ParentType
                .Title = dr.Name
                .Number = dr.Number
                .DisplayNamePattern = dr.DisplayNamePattern
                ' The formatted name depends on Number and DisplayNamePattern having been set on
                ' the lines above.
                .Name = OUItemNameFormatter.GetFileName(dr.Name, .Number, .DisplayNamePattern)
                .ToolTip = ""
                .Description = dr.Description
                .TreeNodeFontString = dr.TreeNodeFont
                .IsShortCut = False
                .OfflineState = OfflineState.NotSet
                .FileTypeId = dr.TypeId
                .Status = dr.Status
                .Locked = dr.Locked
                .FileId = dr.FileId
                .HasChildDocuments = dr.HasDocumentsOrDocumentShortCuts
                .HasChildren = dr.HasChildNodes <> 0 OrElse dr.HasDocumentsOrDocumentShortCuts
                .HasShortcut = dr.HasShortcut
                .HasWebPage = dr.HasWebPage
                .ColumnView = dr.ColumnView
                .PermissionRootRecordId = dr.PermissionRootRecordId
                .PermissionRootTableId = dr.PermissionRootTableId
                .PermissionsDisconnected = dr.PermissionsDisconnected
                .SynchronizeSource = dr.SynchronizeSource
                .HasAgendaFolder = dr.HasAgendaFolder
            End With
        End Sub

        ''' <summary>
        ''' Opens a reader over File_LoadFilesByOrganizationalUnit. Ownership of the reader, and
        ''' with it the connection, passes to the caller.
        ''' </summary>
        Private Function File_LoadFilesByOrganizationalUnit_DR(ByVal groupId As Integer) As SqlDataReader
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("File_LoadFilesByOrganizationalUnit", connection)

            ' Add Parameters to SPROC
            command.Parameters.Add("@GroupId", SqlDbType.Int).Value = groupId
            command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId

            command.CommandType = CommandType.StoredProcedure

            ' Execute the command
            connection.Open()
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
#End Region

#Region "Load Department Files"
        Public Overrides Function LoadDepartmentFiles(numberOfFiles As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            Dim objectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            Dim objectData As GartaNia.Fundamentals.Model.Nodes.File
            Dim dr As File_LoadDepartmentFiles = Nothing

            Try
                dr = New File_LoadDepartmentFiles(File_LoadDepartmentFiles_DR(numberOfFiles))

                Do While dr.Read()
                    objectData = New GartaNia.Fundamentals.Model.Nodes.File(DatabaseProvider)
                    FillProperties(objectData, dr)
                    objectList.Add(objectData)
                Loop
            Finally
                If Not dr Is Nothing Then
                    dr.Close()
                End If
            End Try

            Return objectList
        End Function

        ''' <summary>
        ''' Maps a File_LoadDepartmentFiles row. It sets TypeName, IsInFavourites and LastUsed, like
        ''' the My Open Files mapping, and treats HasChildNodes as a Boolean.
        ''' </summary>
        Private Shadows Sub FillProperties(ByVal objectData As GartaNia.Fundamentals.Model.Nodes.File, ByVal dr As File_LoadDepartmentFiles)
            With objectData
                .FileId = dr.Id
                .Parent = dr.ParentId
                .ParentNodeType = dr.ParentType
                .Title = dr.Name
                .TypeName = dr.TypeName
                .Number = dr.Number
                .DisplayNamePattern = dr.DisplayNamePattern
                ' The name is formatted from the Number and DisplayNamePattern stored just above.
                .Name = OUItemNameFormatter.GetFileName(dr.Name, .Number, .DisplayNamePattern)
                .ToolTip = ""
                .Description = dr.Description
                .TreeNodeFontString = dr.TreeNodeFont
                .IsShortCut = False
                .OfflineState = OfflineState.NotSet
                .FileTypeId = dr.TypeId
                .Status = dr.Status
                .Locked = dr.Locked
                .FileId = dr.FileId
                .HasChildDocuments = dr.HasDocumentsOrDocumentShortCuts
                .HasChildren = dr.HasChildNodes OrElse dr.HasDocumentsOrDocumentShortCuts
                .HasShortcut = dr.HasShortcut
                .HasWebPage = dr.HasWebPage
                .IsInFavourites = dr.IsInFavourites
                .ColumnView = dr.ColumnView
                .PermissionRootRecordId = dr.PermissionRootRecordId
                .PermissionRootTableId = dr.PermissionRootTableId
                .PermissionsDisconnected = dr.PermissionsDisconnected
                .SynchronizeSource = dr.SynchronizeSource
                .HasAgendaFolder = dr.HasAgendaFolder
                .LastUsed = dr.LastEdited
            End With
        End Sub

        ''' <summary>
        ''' Opens a reader over File_LoadDepartmentFiles for the current user with the requested
        ''' count. The caller must close it.
        ''' </summary>
        Private Function File_LoadDepartmentFiles_DR(numberOfFiles As Integer) As SqlDataReader
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("File_LoadDepartmentFiles", connection)

            ' Add Parameters to SPROC
            command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            command.Parameters.Add("@NumberOfFiles", SqlDbType.Int).Value = numberOfFiles
            command.CommandType = CommandType.StoredProcedure

            ' Execute the command
            connection.Open()
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
#End Region
#Region "PAC-File To Note Relation"
        ''' <summary>
        ''' Stores a file-to-note relation with its public access status through
        ''' File_PACFileNoteRelationSave. It returns True when the call completes; any exception,
        ''' including a failed Open, is caught and becomes False, so callers learn nothing about the
        ''' cause. No user id is sent.
        ''' </summary>
        Public Overrides Function SavePACFileToNoteRelation(fileId As Integer, noteId As Integer, PublicAccessStatus As Integer) As Boolean
            Dim returnValue = True
            Using _
            connection = New SqlConnection(DatabaseProvider.ConnectionString)
                Try
                    Dim command = New SqlCommand("File_PACFileNoteRelationSave",
                                                                connection)
                    With command.Parameters
                        .Add("@FileId", Data.SqlDbType.Int).Value = fileId
                        .Add("@NoteId", Data.SqlDbType.Int).Value = noteId
                        .Add("@PublicAccessStatus", Data.SqlDbType.Int).Value = PublicAccessStatus
                    End With
                    command.CommandType = CommandType.StoredProcedure
                    connection.Open()
                    command.ExecuteNonQuery()
                Catch
                    returnValue = False
                Finally
                    ' Close runs here, and Dispose runs again at End Using. Closing an already
                    ' closed SqlConnection is allowed, so the two steps do not conflict.
                    connection.Close()
                End Try
            End Using
            Return returnValue
        End Function

        ''' <summary>
        ''' Removes one file-to-note relation through File_PACFileNoteRelation_Delete. It returns
        ''' False, never an exception, if anything fails.
        ''' </summary>
        Public Overrides Function DeletePACFileToNoteRelation(fileId As Integer, noteId As Integer) As Boolean
            Dim returnValue = True
            Using _
            connection = New SqlConnection(DatabaseProvider.ConnectionString)
                Try
                    Dim command = New SqlCommand("File_PACFileNoteRelation_Delete",
                                                                connection)
                    With command.Parameters
                        .Add("@FileId", Data.SqlDbType.Int).Value = fileId
                        .Add("@NoteId", Data.SqlDbType.Int).Value = noteId
                    End With
                    command.CommandType = CommandType.StoredProcedure
                    connection.Open()
                    command.ExecuteNonQuery()
                Catch
                    returnValue = False
                Finally
                    connection.Close()
                End Try
            End Using
            Return returnValue
        End Function

        ''' <summary>
        ''' Saves relations between one file and the notes named in noteString, with one public
        ''' access status for all of them. How the string is split into note ids is decided by the
        ''' procedure. Errors become a False return.
        ''' </summary>
        Public Overrides Function _
        SavePACFileToNoteRelationByIdString(fileId As Integer, noteString As String, publicAccessStatus As Integer) As Boolean
            Dim returnValue = True
            Using _
            connection = New SqlConnection(DatabaseProvider.ConnectionString)
                Try
                    Dim command = New SqlCommand("File_PACFileNoteRelation_SaveByIdString",
                                                                connection)
                    With command.Parameters
                        .Add("@FileId", Data.SqlDbType.Int).Value = fileId
                        ' No size is given, so SqlClient infers the NVarChar length from the
                        ' string value.
                        .Add("@NoteString", Data.SqlDbType.NVarChar).Value = noteString
                        .Add("@PublicAccessStatus", Data.SqlDbType.Int).Value = publicAccessStatus
                    End With
                    command.CommandType = CommandType.StoredProcedure
                    connection.Open()
                    command.ExecuteNonQuery()
                Catch
                    returnValue = False
                Finally
                    connection.Close()
                End Try
            End Using
            Return returnValue
        End Function

        ''' <summary>
        ''' Deletes the relations between one file and the notes named in noteString. Failures are
        ''' caught and reported as False.
        ''' </summary>
        Public Overrides Function DeletePACFileToNoteRelationByIdString(fileId As Integer,
                                                                        noteString As String) As Boolean
            Dim returnValue = True
            Using _
            connection = New SqlConnection(DatabaseProvider.ConnectionString)
                Try
                    Dim command = New SqlCommand("File_PACFileNoteRelation_DeleteByIdString",
                                                                connection)
                    With command.Parameters
                        .Add("@FileId", Data.SqlDbType.Int).Value = fileId
                        .Add("@NoteString", Data.SqlDbType.NVarChar).Value = noteString
                    End With
                    command.CommandType = CommandType.StoredProcedure
                    connection.Open()
                    command.ExecuteNonQuery()
                Catch
                    returnValue = False
                Finally
                    connection.Close()
                End Try
            End Using
            Return returnValue
        End Function


        ''' <summary>
        ''' Lists the notes related to a file. Each Note comes from Note.Create with only Id and
        ''' PublicAccessStatus filled from the row; every other property keeps the value Create gave
        ''' it. The list is empty when no relation exists.
        ''' </summary>
        Public Overrides Function LoadNoteIdByPACFileId(fileId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Note)
            Dim objectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Note)
            Dim objectData As GartaNia.Fundamentals.Model.Note
            Dim dr As NoteByPACFileIdLoad = Nothing
            Try
                dr = New NoteByPACFileIdLoad(NoteByPACFileIdLoad_DR(fileId))

                Do While dr.Read()
                    ' Notes are made through the Note.Create factory with Me.Provider, not with a
                    ' constructor taking DatabaseProvider as the file loaders use.
                    objectData = Global.GartaNia.Fundamentals.Model.Note.Create(Me.Provider)
                    objectData.Id = dr.NoteId
                    objectData.PublicAccessStatus = dr.PublicAccessStatus
                    objectList.Add(objectData)
                Loop
            Finally
                If Not dr Is Nothing Then
                    dr.Close()
                End If
            End Try
            Return objectList
        End Function

        ''' <summary>
        ''' Opens a reader over File_PACFileNoteRelation_LoadByFileId. Only the file id is sent,
        ''' with no user id, and the caller must close the reader.
        ''' </summary>
        Private Function NoteByPACFileIdLoad_DR(ByVal fileId As Integer) As SqlDataReader
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("File_PACFileNoteRelation_LoadByFileId", connection)

            ' Add Parameters to SPROC
            command.Parameters.Add("@fileId", SqlDbType.Int).Value = fileId
            command.CommandType = CommandType.StoredProcedure

            ' Execute the command
            connection.Open()
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

#End Region

        Public Overrides Function PacToZip(fileId As Integer) As String
            Throw New NotImplementedException("No need to implement here")
        End Function

#Region "GetSortingOrder"
        ''' <summary>
        ''' Reads a file's sort direction from the RETURN value of File_GetSortingOrder. The initial
        ''' Ascending is always overwritten when the call succeeds. When the call throws, the
        ''' exception leaves after Finally, so that default is never returned.
        ''' </summary>
        Public Overrides Function GetFileSortingOrder(fileId As Integer) As ListSortDirection
            Dim ret As ListSortDirection = ListSortDirection.Ascending
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("File_GetSortingOrder", connection)

            ' Add Parameters to SPROC
            command.Parameters.Add("@FileId", SqlDbType.Int).Value = fileId
            command.Parameters.Add("@Result", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

            command.CommandType = CommandType.StoredProcedure

            ' Execute the command
            Try
                connection.Open()
                command.ExecuteNonQuery()
                ' The integer is cast straight to ListSortDirection: 0 gives Ascending and 1 gives
                ' Descending. Any other integer gives an undefined enum value, because CType does
                ' not check the range.
                ret = CType(command.Parameters("@Result").Value, ListSortDirection)
            Finally
                connection.Close()
            End Try
            Return ret
        End Function
#End Region

        ''' <summary>
        ''' Loads the single file matching a synchronize source and id. Only the first row is read,
        ''' and Nothing is returned when there is no row. When logViewProperties is True, which is
        ''' the default, a ViewProperties log entry is written for the file under the current user.
        ''' </summary>
        Public Overrides Function LoadBySynchronizeIdAndSource(synchronizeSource As Integer, synchronizeId As String, Optional logViewProperties As Boolean = True) As Model.File
            Dim objectData As Model.File = Nothing
            Dim dr As FileLoadBySynchronizeSourceAndId = Nothing

            Try
                dr = New FileLoadBySynchronizeSourceAndId(FileLoadBySynchronizeSourceAndId_DR(synchronizeSource, synchronizeId))

                If dr.Read() Then
                    objectData = New Model.File(DatabaseProvider)
                    ' This call binds to the FillProperties overload whose reader parameter has
                    ' the type FileLoadBySynchronizeSourceAndId.
                    FillProperties(objectData, dr)
                    If Not objectData Is Nothing Then
                        If logViewProperties Then
                            ' The log entry is written while the reader is still open. If logging
                            ' throws, Finally still closes the reader, and the exception
                            ' propagates instead of the file being returned.
                            GartaNia.Fundamentals.Model.Log.LogEntry.Log(DatabaseProvider, objectData.Id, TableId.File, DatabaseProvider.UserId, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.ViewProperties, "", "", 0)
                        End If
                    End If
                End If
            Finally

                ' The reader may still hold unread rows; Close discards them and also closes the
                ' connection because of CloseConnection.
                If Not dr Is Nothing Then
                    dr.Close()
                End If
            End Try
            Return objectData
        End Function

    End Class
End Namespace
