' Provides the SQL Server side of file operations by running stored procedures through
' Microsoft.Data.SqlClient: locking, unlocking, discarding, moving, changing a file's type,
' recording recent use, counting files under a parent, and loading file records by id, by exact
' number or by part of a number. Each operation opens its own connection from the provider and
' closes it in a Finally block, or hands it to a data reader opened with
' CommandBehavior.CloseConnection. Read paths pair a private helper that returns that reader with
' a typed reader wrapper, and then copy its columns into a model object through the FillProperties
' overload that matches the wrapper type. The license is loaded lazily on first use and cached on
' the instance; ChangeFileTypeInternal uses it to set the folder license flags. Move reads the
' file's path before and after the stored procedure so that the log entry it writes holds both
' locations.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Users
Imports Microsoft.Data.SqlClient
Imports StringHelperFunctions

Namespace Model.Providers.Database
        Partial Public Class File
                Inherits Providers.File

                ''' <summary>
                ''' Cache behind the License property. It stays Nothing until first access; once set
                ''' it is reused for the life of this instance, but a Nothing result from GetLicense
                ''' is fetched again on the next access.
                ''' </summary>
                Private _License As Fundamentals.Model.License.License

                ''' <summary>
                ''' The provider goes to the base class, and DatabaseProvider reads it back from
                ''' there, so every command in this class uses this provider's connection settings
                ''' and UserId.
                ''' </summary>
                Public Sub New(ByVal provider As Provider)
                        MyBase.New(provider)
                End Sub


                ''' <summary>
                ''' Returns the base Provider as this namespace's Provider type, which exposes the
                ''' ConnectionString, ConnectionStringWithDecupleTimeOut and UserId values that the
                ''' commands below read.
                ''' </summary>
                Private ReadOnly Property DatabaseProvider() As Provider
                        Get
                                Return Provider
                        End Get
                End Property

                ''' <summary>
                ''' Gets the license by using Provider and the ModuleAccess type of us the correct license key: General or Extended License
                ''' </summary>
                ''' <value></value>
                ''' <returns></returns>
                ''' <remarks></remarks>
                Private ReadOnly Property License() As Fundamentals.Model.License.License
                        Get
                                ' Lazy load: GetLicense is called only while no license is cached,
                                ' so the first caller that needs the license pays for the database
                                ' round trip.
                                If _License Is Nothing Then
                                        ' Both values are only starting arguments for GetLicense;
                                        ' nothing in this class reads them afterwards.
                                        Dim moduleAccess = Fundamentals.Model.License.License.TypeCorrectLicenseKey.Unknown
                                        Dim invalidLicenseKey = String.Empty
                                        _License = Fundamentals.Model.License.License.GetLicense(DatabaseProvider, moduleAccess, invalidLicenseKey)
                                End If

                                Return _License
                        End Get
                End Property

                ''' <summary>
                ''' Writes the recent-use row only when Fundamentals.Model.File.LoadById returns a
                ''' file for recordId; when that load yields Nothing, the method ends without
                ''' touching the database and without raising an error.
                ''' </summary>
                Public Overrides Sub UpdateMRU(ByVal userId As Integer, ByVal recordId As Integer)
                        If Fundamentals.Model.File.LoadById(DatabaseProvider, recordId, False, False, True, True, False, False) IsNot Nothing Then
                                Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
                                Dim sqlCommand As New SqlCommand("MostRecentlyUsed_Update", sqlConnection)

                                sqlCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
                                ' A fixed value sent on every call from this method; it does not
                                ' depend on the arguments.
                                sqlCommand.Parameters.Add("@MostRecentlyUsedId", SqlDbType.Int).Value = 3
                                sqlCommand.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
                                ' The timestamp comes from this machine's clock at call time and
                                ' is converted to UTC before it is sent, not taken from the
                                ' database server.
                                sqlCommand.Parameters.Add("@LastUsed", SqlDbType.DateTime).Value = DateTime.Now.ToUniversalTime()
                                sqlCommand.Parameters.Add("@CheckConditionsForPDF", SqlDbType.Bit).Value = 0

                                sqlCommand.CommandType = CommandType.StoredProcedure
                                ' Open runs before Try, so the Finally block below only runs for
                                ' failures that happen once the connection is open.
                                sqlConnection.Open()
                                Try
                                        sqlCommand.ExecuteNonQuery()
                                Finally
                                        ' Closing in Finally returns the connection even when the
                                        ' procedure throws; the exception still reaches the
                                        ' caller.
                                        sqlConnection.Close()
                                End Try
                        End If
                End Sub

                ''' <summary>
                ''' Locks the file for the provider's current user, not for a user passed in, and
                ''' always asks the procedure to lock sub files too. The 600-second timeout replaces
                ''' SqlCommand's 30-second default because the lock can cover many sub files.
                ''' </summary>
                Public Overrides Sub Lock(ByVal fileId As Integer)
                        Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
                        Dim sqlCommand As New SqlCommand("File_Lock", sqlConnection) With {.CommandTimeout = 600}

                        sqlCommand.Parameters.Add("@FileId", SqlDbType.Int).Value = fileId
                        sqlCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                        sqlCommand.Parameters.Add("@LockSubFiles", SqlDbType.Bit).Value = True

                        sqlCommand.CommandType = CommandType.StoredProcedure
                        sqlConnection.Open()
                        Try
                                sqlCommand.ExecuteNonQuery()
                        Finally
                                sqlConnection.Close()
                        End Try
                End Sub

                ''' <summary>
                ''' Reverses Lock for the same user and always includes sub files, but it runs with
                ''' the default command timeout rather than the 600 seconds that Lock allows.
                ''' </summary>
                Public Overrides Sub Unlock(ByVal fileId As Integer)
                        Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
                        Dim sqlCommand As New SqlCommand(("File_Unlock"), sqlConnection)

                        sqlCommand.Parameters.Add("@FileId", SqlDbType.Int).Value = fileId
                        sqlCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                        sqlCommand.Parameters.Add("@UnlockSubFiles", SqlDbType.Bit).Value = True

                        sqlCommand.CommandType = CommandType.StoredProcedure
                        sqlConnection.Open()
                        Try
                                sqlCommand.ExecuteNonQuery()
                        Finally
                                sqlConnection.Close()
                        End Try
                End Sub

                ''' <summary>
                ''' Sends only the file id and current user; whatever discarding means for related
                ''' records is decided inside File_Discard.
                ''' </summary>
                Public Overrides Sub Discard(ByVal fileId As Integer)
                        Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
                        Dim sqlCommand As New SqlCommand(("File_Discard"), sqlConnection)

                        sqlCommand.Parameters.Add("@FileId", SqlDbType.Int).Value = fileId
                        sqlCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId

                        sqlCommand.CommandType = CommandType.StoredProcedure
                        sqlConnection.Open()
                        Try
                                sqlCommand.ExecuteNonQuery()
                        Finally
                                sqlConnection.Close()
                        End Try
                End Sub

                Public Overrides Function LoadFilesByNumber(ByVal number As String, ByRef isExists As Boolean) As Fundamentals.Model.File
                        Dim objectData As Fundamentals.Model.File = Nothing
                        Dim dr As File_GetFilesByNumber
                        Dim sqlCommand As SqlCommand
                        Try
                                ' The helper creates sqlCommand and hands it back ByRef; that
                                ' command object is needed in Finally to read @Output.
                                dr = New File_GetFilesByNumber(File_GetFilesByNumber_DR(number, sqlCommand))
                                ' Only the first row is used; any further rows that match are
                                ' ignored.
                                If dr.Read Then
                                        objectData = New Fundamentals.Model.File(DatabaseProvider)
                                        FillProperties(objectData, dr)
                                End If
                        Finally
                                ' dr is still Nothing when the helper threw before returning a
                                ' reader.
                                If dr IsNot Nothing Then
                                        dr.Close()
                                End If
                                ' Output parameters are filled only once the data reader is
                                ' closed, so this read must stay after dr.Close. System.Convert.ToBoolean
                                ' throws on DBNull, so File_GetFilesByNumber must always assign
                                ' @Output.
                                isExists = System.Convert.ToBoolean(sqlCommand.Parameters("@Output").Value)
                        End Try
                        Return objectData
                End Function

                ''' <summary>
                ''' Overload for the exact-number reader; VB picks the FillProperties overload by
                ''' the type of dr. Shadows hides any base members named FillProperties, so calls
                ''' from this class bind to these overloads.
                ''' </summary>
                Private Shadows Sub FillProperties(ByVal ObjectData As Fundamentals.Model.File, ByVal dr As File_GetFilesByNumber)
                        ObjectData.Id = dr.FileID
                        ObjectData.OUId = dr.OUId
                        ObjectData.ParentFileId = dr.RefFileId
                        ObjectData.Title = dr.Title
                        ObjectData.Sort = dr.Sort
                        ObjectData.Guid = dr.GUID
                        ObjectData.TypeId = dr.Type
                        ' CType from the integer column to the enum does no range check, so a
                        ' value the enum does not define is stored unchanged.
                        ObjectData.NodeType = CType(dr.NodeType, NodeType)
                        ObjectData.Created = dr.Created
                        ObjectData.CreatedById = dr.CreatedBy
                        ObjectData.CreatedBy_Name = dr.CreatedBy_Name
                        ' The display name comes from the user record loaded by id, with the name
                        ' in the row passed as the second argument.
                        ObjectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
                        ObjectData.CreatedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name)
                        ObjectData.RefNodeId = dr.RefNodeId

                        ObjectData.LastEdited = dr.LastEdited
                        ObjectData.LastEditedById = dr.LastEditedBy
                        ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
                        ObjectData.LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
                        ObjectData.LastEditedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name)

                        ObjectData.CustomData = dr.CustomData

                        ' Summary and Description both take the Description column.
                        ObjectData.Summary = dr.Description
                        ObjectData.Description = dr.Description
                        ObjectData.Number = dr.Number

                        ObjectData.Status = dr.Status
                        ObjectData.StatusChanged = dr.StatusChanged
                        ObjectData.StatusChangedById = dr.StatusChangedBy
                        ObjectData.StatusChangedBy_Name = dr.StatusChangedBy_Name
                        ObjectData.StatusChangedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.StatusChangedBy, dr.StatusChangedBy_Name).DisplayName
                        ObjectData.StatusChangedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.StatusChangedBy, dr.StatusChangedBy_Name)

                        ObjectData.ColumnView = dr.ColumnView

                        ObjectData.IdentityType = dr.IdentityType
                        ObjectData.IdentityValue = dr.identityValue
                        ObjectData.IdentityContactId = dr.IdentityContactId
                        ObjectData.AutomaticDiscardingState = dr.AutomaticDiscardingState
                        ObjectData.AutomaticDiscardedDate = dr.AutomaticDiscardedDate
                End Sub

                ''' <summary>
                ''' Loads a full file by id, then adds the optional collections one separate
                ''' provider call at a time. Parts and journal items are both controlled by
                ''' isLoadParts, while subjects and conversations each have their own flag. When no
                ''' row is returned, none of the extra loads run and Nothing is returned.
                ''' </summary>
                Public Overrides Function LoadById(ByVal ID As Integer, ByVal isLoadParts As Boolean, Optional logAction As Boolean = False, Optional loadSubjects As Boolean = True, Optional loadAccounts As Boolean = True, Optional loadPartsContactData As Boolean = False, Optional loadConversations As Boolean = False) As Fundamentals.Model.File
                        Dim objectData As Fundamentals.Model.File = Nothing
                        Dim dr As FileLoadById
                        Try
                                dr = New FileLoadById(FileLoadById_DR(ID))
                                If dr.Read Then
                                        objectData = New Fundamentals.Model.File(DatabaseProvider)
                                        ' The columns must be filled first, because the log entry
                                        ' and every load below key on objectData.Id.
                                        FillProperties(objectData, dr)
                                        If objectData IsNot Nothing Then
                                                If logAction Then
                                                        ' Records a ViewProperties action for the current
                                                        ' user only when the caller asks for it; a plain
                                                        ' load leaves no log entry.
                                                        GartaNia.Fundamentals.Model.Log.LogEntry.Log(DatabaseProvider, objectData.Id, TableId.File_, DatabaseProvider.UserId, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.ViewProperties)
                                                End If
                                        End If

                                        If isLoadParts Then
                                                ' The third argument is fixed at False here; only
                                                ' the contact-data flag is passed through from the
                                                ' caller.
                                                objectData.PartList = Provider.Part.LoadByParent(objectData.Id, TableId.File_, False, loadPartsContactData)
                                                objectData.JournalItems = Provider.Item.LoadSelection(TableId.File_, objectData.Id)
                                        End If

                                        If loadSubjects Then
                                                objectData.Subjects = Provider.Subject.LoadSubjectListForObject(objectData.Id, TableId.File_)
                                        End If

                                        If loadConversations Then
                                                objectData.ConversationItems = Provider.ConversationV2.LoadByParent(objectData.Id, TableId.File_)
                                        End If
                                End If
                        Finally
                                ' Disposing the reader also closes its connection, because the
                                ' helper opened it with CommandBehavior.CloseConnection.
                                If dr IsNot Nothing Then
                                        dr.Close()
                                End If
                        End Try
                        Return objectData
                End Function

                ''' <summary>
                ''' Mapping for the by-id reader; it sets more fields than the two other overloads,
                ''' including offline state, permissions, synchronisation, discarding, locking and
                ''' sub-file information.
                ''' </summary>
                Private Shadows Sub FillProperties(ByVal ObjectData As Fundamentals.Model.File, ByVal dr As FileLoadById)
                        With ObjectData
                                .Id = dr.FileID
                                .OUId = dr.OUId
                                .ParentFileId = dr.RefFileId
                                .Title = dr.Title
                                .Sort = dr.Sort
                                .Guid = dr.GUID
                                .TypeId = dr.Type
                                .NodeType = CType(dr.NodeType, NodeType)
                                .Created = dr.Created
                                .CreatedById = dr.CreatedBy
                                .CreatedBy_Name = dr.CreatedBy_Name
                                .CreatedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name)
                                ' Reads the display name from the UserInformation assigned on the
                                ' line above, so that assignment must stay first; the same order
                                ' is used for LastEditedBy and StatusChangedBy.
                                .CreatedBy_DisplayName = .CreatedBy.DisplayName
                                .RefNodeId = dr.RefNodeId

                                .LastEdited = dr.LastEdited
                                .LastEditedById = dr.LastEditedBy
                                .LastEditedBy_Name = dr.LastEditedBy_Name
                                .LastEditedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name)
                                .LastEditedBy_DisplayName = .LastEditedBy.DisplayName

                                .CustomData = dr.CustomData

                                .NearestOUName = dr.NearestOUName

                                .Summary = dr.Description
                                .Number = dr.Number
                                .DocumentCount = dr.DocumentCount
                                .FirstLevelDocumentCount = dr.FirstLevelDocumentCount
                                ' Any nonzero IsOffline counts as offline. For example, 0 gives
                                ' False and NotSet whatever FullOffline holds, while 1 gives True
                                ' and FullOffline cast to OfflineState.
                                .IsOffline = dr.IsOffline <> 0
                                If .IsOffline Then
                                        .OfflineState = CType(dr.FullOffline, OfflineState)
                                Else
                                        .OfflineState = OfflineState.NotSet
                                End If

                                .Status = dr.Status
                                .StatusChanged = dr.StatusChanged
                                .StatusChangedById = dr.StatusChangedBy
                                .StatusChangedBy_Name = dr.StatusChangedBy_Name
                                .StatusChangedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.StatusChangedBy, dr.StatusChangedBy_Name)
                                .StatusChangedBy_DisplayName = .StatusChangedBy.DisplayName

                                .SynchronizeIdentifier = dr.SynchronizeIdentifier
                                ' Cast from an integer column; as with the other enum casts here,
                                ' undefined values are kept without a check.
                                .SynchronizeSource = CType(dr.SynchronizeSource, SynchronizeSource)


                                ' Description reuses the same column already copied into Summary
                                ' above.
                                .Description = dr.Description
                                .ColumnView = dr.ColumnView
                                .HasShortcut = dr.HasShortcut
                                .ArchivingAction = dr.ArchivingAction
                                .HasWebPage = dr.HasWebPage

                                .AutomaticDiscardingCodeId = dr.AutomaticDiscardingCodeId
                                .AutomaticDiscardingState = CType(dr.AutomaticDiscardingState, DiscardingState)
                                .TreeNodeFontString = dr.TreeNodeFont
                                .PermissionRootRecordId = dr.PermissionRootRecordId
                                ' The permission root is stored as a pair: a record id and the
                                ' table the id belongs to.
                                .PermissionRootTableId = CType(dr.PermissionRootTableId, TableId)
                                .PermissionsDisconnected = dr.PermissionsDisconnected
                                .JournalDate = dr.JournalDate
                                .FinishDate = dr.FinishDate

                                .IdentityType = dr.IdentityType
                                .IdentityValue = dr.identityValue
                                .IdentityContactId = dr.IdentityContactId

                                .Localization = dr.Localization
                                .PublicAccess = CType(dr.PublicAccess, PublicAccess)
                                .PACReferenceId = dr.PACReferenceId

                                .HasAgendaFolder = dr.HasAgendaFolder
                                .CurrencyId = dr.CurrencyId
                                .Locked = dr.Locked
                                .PrimaryDepartment = dr.PrimaryDepartment
                                .LockDate = dr.LockDate

                                .AutomaticDiscardingConflict = dr.AutomaticDiscardingConflict
                                .HasSubFiles = dr.HasSubFiles
                        End With
                End Sub

                ''' <summary>
                ''' Opens the connection and returns a reader that owns it through CloseConnection,
                ''' so the caller must close the reader to release the connection. The procedure
                ''' also receives the current user id.
                ''' </summary>
                Private Function FileLoadById_DR(ByVal Id As Integer) As SqlDataReader
                        Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
                        Dim sqlCommand As New SqlCommand(("File_SelectById"), sqlConnection)

                        sqlCommand.Parameters.Add("@Id", SqlDbType.Int).Value = Id
                        sqlCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId

                        sqlCommand.CommandType = CommandType.StoredProcedure
                        sqlConnection.Open()
                        Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
                End Function


                ''' <summary>
                ''' Gets the count from the procedure's RETURN value rather than from a result set.
                ''' For example, a procedure that ends with RETURN 4 makes this method return 4.
                ''' </summary>
                Public Overrides Function GetFileCountByParent(ByVal parentId As Integer, ByVal parentType As NodeType) As Integer
                        Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
                        Dim sqlCommand As New SqlCommand(("File_CountByParent"), sqlConnection)

                        Try
                                sqlCommand.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
                                ' The node type enum is sent as its integer value.
                                sqlCommand.Parameters.Add("@parentNodeType", SqlDbType.Int).Value = CInt(parentType)
                                ' Declared as ReturnValue so that SqlClient copies the procedure's
                                ' return code into this parameter after execution.
                                sqlCommand.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

                                sqlCommand.CommandType = CommandType.StoredProcedure
                                sqlConnection.Open()
                                sqlCommand.ExecuteNonQuery()
                        Finally
                                sqlConnection.Close()
                        End Try
                        ' Runs after the connection has closed; the return value stays in the
                        ' parameter. If ExecuteNonQuery throws, this line is never reached.
                        Return CType(sqlCommand.Parameters("@ReturnResult").Value, Integer)
                End Function

                ''' <summary>
                ''' Builds the lighter tree-node form of a file, with the fields needed to draw and
                ''' expand a node, and returns Nothing when no row is found.
                ''' </summary>
                Public Overrides Function LoadNodeById(ByVal id As Integer) As Fundamentals.Model.Nodes.File
                        Dim objectData As Fundamentals.Model.Nodes.File = Nothing
                        Dim dr As FileLoadNodeById
                        Try
                                dr = New FileLoadNodeById(FileLoadNodeById_DR(id))
                                If dr.Read Then
                                        objectData = New Fundamentals.Model.Nodes.File(DatabaseProvider)
                                        objectData.FileId = dr.Id
                                        objectData.FileId = dr.FileId
                                        objectData.DisplayNamePattern = dr.DisplayNamePattern
                                        objectData.Description = dr.Description
                                        objectData.Parent = dr.Parent
                                        objectData.ParentNodeType = CType(dr.ParentNodeType, NodeType)
                                        objectData.Title = dr.Name
                                        ' Title keeps the raw name from the row, while Name is the
                                        ' display form built by OUItemNameFormatter from the
                                        ' title, the number and the display name pattern.
                                        objectData.Name = OUItemNameFormatter.GetFileName(objectData.Title, dr.Number, dr.DisplayNamePattern)
                                        objectData.FileTypeId = dr.Type
                                        objectData.Status = dr.FileStatusId
                                        ' Same rule as the full load: a nonzero IsOffline uses
                                        ' FullOffline, and zero forces NotSet.
                                        objectData.IsOffline = dr.IsOffline <> 0
                                        If objectData.IsOffline Then
                                                objectData.OfflineState = CType(dr.FullOffline, OfflineState)
                                        Else
                                                objectData.OfflineState = OfflineState.NotSet
                                        End If

                                        objectData.HasWebPage = dr.HasWebPage
                                        ' HasChildren reflects child files or folders only;
                                        ' documents are tracked separately on the next line.
                                        objectData.HasChildren = dr.HasChildFilesOrFolders
                                        ' Derived from the count. For example, a DocumentCount of
                                        ' 0 gives False, and 3 gives True.
                                        objectData.HasChildDocuments = dr.DocumentCount > 0
                                        objectData.Locked = dr.Locked
                                        objectData.TreeNodeFontString = dr.TreeNodeFont
                                        objectData.PACReferenceId = dr.PACreferenceId
                                        objectData.HasAgendaFolder = dr.HasAgendaFolder

                                        objectData.Locked = dr.Locked

                                End If
                        Finally
                                If dr IsNot Nothing Then
                                        dr.Close()
                                End If
                        End Try
                        Return objectData
                End Function

                ''' <summary>
                ''' Same reader pattern as FileLoadById_DR: the connection is opened here and closed
                ''' when the caller closes the returned reader.
                ''' </summary>
                Private Function FileLoadNodeById_DR(ByVal Id As Integer) As SqlDataReader
                        Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
                        Dim sqlCommand As New SqlCommand("File_LoadNodeById", sqlConnection)

                        sqlCommand.Parameters.Add("@Id", SqlDbType.Int).Value = Id
                        sqlCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId

                        sqlCommand.CommandType = CommandType.StoredProcedure
                        sqlConnection.Open()
                        Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
                End Function

                ''' <summary>
                ''' Public entry point that passes an empty application name and a source id of 0,
                ''' so ChangeFileTypeInternal sends neither optional parameter.
                ''' </summary>
                Public Overrides Sub ChangeFileType(ByVal currentTypeId As Integer, ByVal newTypeId As Integer, ByVal fileId As Integer, Optional ByRef documentIds As List(Of Integer) = Nothing)
                        ChangeFileTypeInternal(currentTypeId, newTypeId, fileId, "", 0, documentIds)
                End Sub

                ''' <summary>
                ''' Runs File_ChangeFileType with license flags and returns, through documentIds,
                ''' the integer in the first column of each row the procedure yields. documentIds is
                ''' replaced by a new list rather than appended to, and it is empty when no rows
                ''' come back.
                ''' </summary>
                Public Sub ChangeFileTypeInternal(ByVal currentTypeId As Integer, ByVal newTypeId As Integer, ByVal fileId As Integer,
                                                  ByVal applicationName As String, ByVal sourceId As Integer,
                                                  Optional ByRef documentIds As List(Of Integer) = Nothing)

                        Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
                        Dim sqlCommand As New SqlCommand(("File_ChangeFileType"), sqlConnection)

                        ' Four bit flags sent to the procedure. All start False, and only the
                        ' email and agenda flags can change below.
                        Dim hasImageFolderLicense As Boolean = False
                        Dim hasVideoFolderLicense As Boolean = False
                        Dim hasEmailFolderLicense As Boolean = False
                        Dim hasAgendaFolderLicense As Boolean = False

                        ''Emails and Agenda (Licensed)
                        If Not License Is Nothing Then
                                ' Reading License here triggers the lazy load. Any license object
                                ' sets the email flag, while the agenda flag needs the Calendar
                                ' module.
                                hasEmailFolderLicense = True
                                hasAgendaFolderLicense = License.HasModule(GartaNia.Fundamentals.Model.License.LicenseType.Calendar)
                        End If

                        sqlCommand.Parameters.Add("@currentTypeId", SqlDbType.Int).Value = currentTypeId
                        sqlCommand.Parameters.Add("@newTypeId", SqlDbType.Int).Value = newTypeId
                        sqlCommand.Parameters.Add("@fileId", SqlDbType.Int).Value = fileId
                        sqlCommand.Parameters.Add("@CreatedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
                        sqlCommand.Parameters.Add("@LastEditedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
                        sqlCommand.Parameters.Add("@HasImageFolderLicense", SqlDbType.Bit).Value = hasImageFolderLicense
                        sqlCommand.Parameters.Add("@HasVideoFolderLicense", SqlDbType.Bit).Value = hasVideoFolderLicense
                        sqlCommand.Parameters.Add("@HasEmailFolderLicense", SqlDbType.Bit).Value = hasEmailFolderLicense
                        sqlCommand.Parameters.Add("@HasAgendaFolderLicense", SqlDbType.Bit).Value = hasAgendaFolderLicense
                        ' Added only when non-empty, so otherwise the procedure's own default for
                        ' @ApplicationName applies.
                        If Not String.IsNullOrEmpty(applicationName) Then
                                sqlCommand.Parameters.Add("@ApplicationName", SqlDbType.NVarChar, 50).Value = applicationName
                        End If
                        ' Added only for positive ids; 0 and negative values leave @SourceId out.
                        If sourceId > 0 Then
                                sqlCommand.Parameters.Add("@SourceId", SqlDbType.Int).Value = sourceId
                        End If
                        sqlCommand.CommandType = CommandType.StoredProcedure
                        sqlConnection.Open()
                        Dim dataReader As SqlDataReader = Nothing
                        Try
                                ' The reader owns the connection through CloseConnection; the
                                ' explicit Close in Finally covers the case where ExecuteReader
                                ' throws, and closing an already-closed SqlConnection does
                                ' nothing.
                                dataReader = sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)

                                documentIds = New List(Of Integer)
                                While dataReader.Read
                                        ' The first column must hold a value CInt can convert; a
                                        ' DBNull there raises InvalidCastException partway through
                                        ' the list.
                                        documentIds.Add(CInt(dataReader.Item(0)))
                                End While
                        Finally
                                If dataReader IsNot Nothing Then
                                        dataReader.Close()
                                End If
                                sqlConnection.Close()
                        End Try
                End Sub

                Public Shared Function GetMoveLogString(ByVal oldFileLocation As String, ByVal newFileLocation As String, ByVal provider As Fundamentals.Model.Provider, Optional ByVal logLabel As String = "") As String
                        Dim logEntryData As String = String.Empty
                        If provider Is Nothing Then
                                If logLabel = "" Then logLabel = Label.GetLabel("@General_Location")
                                logEntryData = GartaNia.Fundamentals.Model.Log.LogEntry.GetLogEntryDataString(logLabel, DeleteWrongCharacters(oldFileLocation), DeleteWrongCharacters(newFileLocation))
                        Else
                                If logLabel = "" Then logLabel = Label.GetLabel("@General_Location", provider)
                                logEntryData = GartaNia.Fundamentals.Model.Log.LogEntry.GetLogEntryDataString(logLabel, DeleteWrongCharacters(oldFileLocation), DeleteWrongCharacters(newFileLocation))
                        End If
                        Return logEntryData
                End Function


                Public Overrides Sub Move(ByVal moveFileId As Integer, ByVal moveToId As Integer, ByVal moveToNodeType As NodeType, ByVal offlineState As OfflineState, Optional ByVal logEntryData As String = "")
                        ' The old path must be read before File_Move runs, because afterwards the
                        ' same call returns the new location.
                        Dim oldLocation As String = Fundamentals.Model.PathElement.GetPathString(DatabaseProvider, moveFileId, 3)  'NodeType.File_ = 3
                        ' Uses a different connection string from the other methods here, together
                        ' with a 600-second command timeout for the move.
                        Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionStringWithDecupleTimeOut)
                        Dim sqlCommand As New SqlCommand(("File_Move"), sqlConnection) With {.CommandTimeout = 600}
                        sqlCommand.Parameters.Add("@FileId", SqlDbType.Int).Value = moveFileId
                        sqlCommand.Parameters.Add("@Move2Id", SqlDbType.Int).Value = moveToId
                        sqlCommand.Parameters.Add("@NodeType", SqlDbType.Int).Value = CInt(moveToNodeType)
                        sqlCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                        sqlCommand.Parameters.Add("@OfflineState", SqlDbType.Int).Value = CInt(offlineState)
                        sqlCommand.CommandType = CommandType.StoredProcedure

                        sqlConnection.Open()
                        Try
                                sqlCommand.ExecuteNonQuery()
                        Finally
                                sqlConnection.Close()
                        End Try

                        ' Runs only after File_Move succeeds, because an exception from
                        ' ExecuteNonQuery leaves the method before this line, and it records usage
                        ' against the destination node.
                        GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem.LogMoveUsage(DatabaseProvider, moveToNodeType, moveToId)

                        ' Read after the move, so that it reflects the new parent.
                        Dim newLocation As String = Fundamentals.Model.PathElement.GetPathString(DatabaseProvider, moveFileId, 3) ' NodeType.File_ = 3
                        ' With no caller text, the move string becomes the whole entry under the
                        ' looked-up label; caller text is kept and the move string is appended
                        ' with the literal label "Location". For example, caller text "X" becomes
                        ' "X" followed by the location pair.
                        If logEntryData = "" Then
                                logEntryData = GetMoveLogString(oldLocation, newLocation, DatabaseProvider)
                        Else
                                logEntryData += GetMoveLogString(oldLocation, newLocation, DatabaseProvider, "Location")
                        End If

                        ' The log entry is written last, after the move has committed, under the
                        ' current user; the skipped argument keeps its default.
                        GartaNia.Fundamentals.Model.Log.LogEntry.Log(DatabaseProvider, moveFileId, TableId.File_, DatabaseProvider.UserId, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.Move, , logEntryData)
                End Sub


                ''' <summary>
                ''' Removes carriage returns, line feeds and U+0001 from a path. For example, "A"
                ''' &amp; vbCrLf &amp; "B" becomes "AB", and Nothing is passed through as Nothing.
                ''' </summary>
                Private Shared Function DeleteWrongCharacters(ByVal value As String) As String
                        If value IsNot Nothing Then
                                Return value.Replace(vbCr, "").Replace(vbLf, "").Replace(vbCrLf, "").Replace(Char.ConvertFromUtf32(1), "")
                        Else
                                Return Nothing
                        End If
                End Function

                Private Function File_GetFilesByNumber_DR(ByVal number As String, ByRef sqlCommand As SqlCommand) As SqlDataReader
                        Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
                        sqlCommand = New SqlCommand(("File_GetFilesByNumber"), sqlConnection)
                        ' The number is sent as NVarChar with a size of 30.
                        sqlCommand.Parameters.Add("@number", SqlDbType.NVarChar, 30).Value = number
                        sqlCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                        sqlCommand.Parameters.Add("@Output", SqlDbType.Bit).Direction = ParameterDirection.Output

                        sqlCommand.CommandType = CommandType.StoredProcedure
                        sqlConnection.Open()
                        Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
                End Function


                ''' <summary>
                ''' Returns every file whose number matches the partial query, as decided by
                ''' File_LoadFilesByPartOfNumber, in the order the procedure returns them. The list
                ''' is empty, not Nothing, when there are no matches.
                ''' </summary>
                Public Overrides Function LoadByPartOfNumber(ByVal query As String) As GartaNiaObjectList(Of Fundamentals.Model.File)
                        Dim objectList As New GartaNiaObjectList(Of Fundamentals.Model.File)
                        Dim objectData As Fundamentals.Model.File
                        Dim dr As File_LoadFilesByPartOfNumber
                        Try
                                dr = New File_LoadFilesByPartOfNumber(File_LoadFilesByPartOfNumber_DR(query))
                                While dr.Read
                                        objectData = New Fundamentals.Model.File(DatabaseProvider)
                                        FillProperties(objectData, dr)
                                        objectList.Add(objectData)
                                End While
                        Finally
                                If dr IsNot Nothing Then
                                        dr.Close()
                                End If
                        End Try
                        Return objectList
                End Function

                ''' <summary>
                ''' Narrower mapping for partial-number search results. It does not set Description,
                ''' identity or discarding fields, so those keep the values a new File starts with.
                ''' </summary>
                Private Shadows Sub FillProperties(ByVal ObjectData As Fundamentals.Model.File, ByVal dr As File_LoadFilesByPartOfNumber)
                        ObjectData.Id = dr.FileID
                        ObjectData.OUId = dr.OUId
                        ObjectData.ParentFileId = dr.RefFileId
                        ObjectData.Title = dr.Title
                        ObjectData.Sort = dr.Sort
                        ObjectData.Guid = dr.GUID
                        ObjectData.TypeId = dr.Type
                        ObjectData.NodeType = CType(dr.NodeType, NodeType)
                        ObjectData.Created = dr.Created
                        ObjectData.CreatedById = dr.CreatedBy
                        ObjectData.CreatedBy_Name = dr.CreatedBy_Name
                        ObjectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
                        ObjectData.CreatedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name)
                        ObjectData.RefNodeId = dr.RefNodeId

                        ObjectData.LastEdited = dr.LastEdited
                        ObjectData.LastEditedById = dr.LastEditedBy
                        ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
                        ObjectData.LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
                        ObjectData.LastEditedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name)

                        ObjectData.CustomData = dr.CustomData

                        ' Summary takes the Description column, while Description itself stays
                        ' unset in this overload.
                        ObjectData.Summary = dr.Description
                        ObjectData.Number = dr.Number

                        ObjectData.Status = dr.Status
                        ObjectData.StatusChanged = dr.StatusChanged
                        ObjectData.StatusChangedById = dr.StatusChangedBy
                        ObjectData.StatusChangedBy_Name = dr.StatusChangedBy_Name
                        ObjectData.StatusChangedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.StatusChangedBy, dr.StatusChangedBy_Name).DisplayName
                        ObjectData.StatusChangedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.StatusChangedBy, dr.StatusChangedBy_Name)

                        ObjectData.ColumnView = dr.ColumnView
                End Sub


                ''' <summary>
                ''' The query text goes to the procedure unchanged as NVarChar(30); how it matches
                ''' numbers is decided in File_LoadFilesByPartOfNumber.
                ''' </summary>
                Private Function File_LoadFilesByPartOfNumber_DR(ByVal numberQuery As String) As SqlDataReader
                        Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
                        Dim sqlCommand As New SqlCommand(("File_LoadFilesByPartOfNumber"), sqlConnection)

                        sqlCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                        sqlCommand.Parameters.Add("@NumberQuery", SqlDbType.NVarChar, 30).Value = numberQuery

                        sqlCommand.CommandType = CommandType.StoredProcedure
                        sqlConnection.Open()
                        Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
                End Function

        End Class
End Namespace
