' Saves files to SQL Server through stored procedures and runs the related checks: whether a file
' is in use, is a child of another, exists, or has a valid number. SaveFileWithoutLinkedData
' writes the file row with File_Save. It returns the file id and passes back the entry-data id and
' the log-entry id through ByRef arguments. Save and SaveFileAndParts then hand those ids to the
' taxonomy, part, subject and conversation savers, so linked rows are written after the file row
' exists. Each method opens its own connection from DatabaseProvider.ConnectionString and closes
' it in a Finally block, so no connection is shared between calls.
Imports GartaNia.Fundamentals.Model.Providers
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.Model.ConversationV2

Namespace Model.Providers.Database
    Partial Public Class File
        Inherits Fundamentals.Model.Providers.File

        ''' <summary>
        ''' SaveFileAndParts
        ''' </summary>
        Public Sub SaveFileAndParts(file As Fundamentals.Model.File, parts As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Part.Part))
            ' Nothing is written and no error is raised when the file or the part list is missing
            ' or empty.
            If file IsNot Nothing AndAlso parts IsNot Nothing AndAlso parts.Count <> 0 Then
                Dim newFileId As Integer

                ' The parts are attached to the file before saving because the part saver only
                ' receives the file and reads its PartList.
                file.PartList = parts
                Dim EntryDataId As Integer = 0
                ' The document id list is not wanted here, so Nothing is passed. EntryDataId
                ' receives the @EntryDataId output, and newFileId receives the @LogEntryId output
                ' rather than a file id.
                file.Id = SaveFileWithoutLinkedData(file, False, False, False, Nothing, EntryDataId, newFileId)
                ' DirectCast throws InvalidCastException if DatabaseProvider.Part is not the
                ' database Part provider. Unlike Save, this call passes 0 instead of the log-entry
                ' id.
                DirectCast(DatabaseProvider.Part, Part).SaveList(file, EntryDataId, 0, Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile.NoCopy, True, False, Integer.MinValue)
            End If
        End Sub

        ''' <summary>
        ''' Writes the file row first and only then its linked data, so every linked saver gets a
        ''' real file id. Taxonomy and parts are saved only when their flags are set. Subjects and
        ''' conversation items are saved on every successful save. Returns the resulting file id.
        ''' </summary>
        Public Overrides Function Save(file As Fundamentals.Model.File, isPartSave As Boolean, isTaxonomySave As Boolean, isKeywordSave As Boolean, discardAnotherUserChanges As Boolean, overrideCreated As Boolean, overrideLastEdited As Boolean, cultureName As String, Optional ByRef documentIds As List(Of Integer) = Nothing, Optional callerSource As CallerSource = Fundamentals.Enums.CallerSource.General) As Integer
            Dim EntryDataId As Integer = 0
            Dim newFileId As Integer

            ' discardAnotherUserChanges goes straight to @DiscardAnotherUserChanges. documentIds
            ' is replaced with the rows the procedure returns.
            file.Id = SaveFileWithoutLinkedData(file, discardAnotherUserChanges, overrideCreated, overrideLastEdited, documentIds, EntryDataId, newFileId)
            ' Linked data is skipped when no positive id came back, and that id is returned
            ' unchanged.
            If file.Id > 0 Then
                If isTaxonomySave Then
                    ' The taxonomy saver gets the log-entry id captured by the file save, despite
                    ' the variable name.
                    DirectCast(DatabaseProvider.Item, Taxonomy.Item).SaveList(file, newFileId)
                End If
                If isPartSave Then
                    ' TryCast with ?. skips the part save without an error when
                    ' DatabaseProvider.Part is not the database Part provider. SaveFileAndParts
                    ' uses DirectCast instead, which throws in that case.
                    TryCast(DatabaseProvider.Part, Part)?. _
                        SaveList(file, EntryDataId, newFileId, Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile.NoCopy, True, True, Integer.MinValue)
                End If
                ' A missing subject list becomes an empty list, so SaveSubjectListForObject is
                ' called on every successful save, even for a file without subjects.
                If file.Subjects IsNot Nothing Then
                    Fundamentals.Model.Subject.SaveSubjectListForObject(DatabaseProvider, file.Id, TableId.File, file.Subjects)
                Else
                    Fundamentals.Model.Subject.SaveSubjectListForObject(DatabaseProvider, file.Id, TableId.File, New GartaNiaObjectList(Of Fundamentals.Model.Subject))
                End If
                ' Conversation items get both the log-entry id and the entry-data id from the file
                ' save.
                Fundamentals.Model.ConversationV2.Conversation.SaveListForObject(DatabaseProvider, file.Id, TableId.File, file.ConversationItems, newFileId, EntryDataId)
            End If

            Return file.Id
        End Function

        ''' <summary>
        ''' An Id of 0 marks a new file, and the procedure's return value becomes the file's id.
        ''' documentIds, entryDataId and logEntryId are outputs. entryDataId and logEntryId keep
        ''' their incoming values when the procedure leaves the matching output as DBNull.
        ''' </summary>
        Public Function SaveFileWithoutLinkedData(file As Fundamentals.Model.File, discardAnotherUserChanges As Boolean, overrideCreated As Boolean, overrideLastEdited As Boolean, ByRef documentIds As List(Of Integer), ByRef entryDataId As Integer, ByRef logEntryId As Integer) As Integer
            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New SqlCommand("File_Save", sqlConnection)
            Dim reader As SqlDataReader

            ' The command timeout is set to 600 seconds.
            sqlCommand.CommandTimeout = 600

            ' The image and video flags stay False in this method. The email flag becomes True
            ' whenever a License object exists, and the agenda flag follows the Agenda module
            ' check.
            Dim HasImageFolderLicense As Boolean = False
            Dim HasVideoFolderLicense As Boolean = False
            Dim HasEmailFolderLicense As Boolean = False
            Dim HasAgendaFolderLicense As Boolean = False
            If License IsNot Nothing Then
                HasEmailFolderLicense = True
                HasAgendaFolderLicense = License.HasModule(Fundamentals.Model.License.LicenseType.Agenda)
            End If

            ' Computed before the parameters are built because it decides whether the synchronize
            ' parameters are sent.
            Dim isNewFile = file.Id = 0

            With sqlCommand.Parameters
                .Add("@Id", SqlDbType.Int).Value = file.Id
                ' Title, CustomData and Number have illegal XML characters removed before they are
                ' sent. They are limited to 255, XML and 30 characters respectively.
                .Add("@Title", SqlDbType.NVarChar, 255).Value = StringHelperFunctions.String.RemoveIllegalXMLChars(file.Title)
                .Add("@OUId", SqlDbType.Int).Value = file.OUId
                .Add("@FileId", SqlDbType.Int).Value = file.ParentFileId
                .Add("@ParentId", SqlDbType.Int).Value = file.RefNodeId
                .Add("@ParentType", SqlDbType.Int).Value = file.NodeType
                .Add("@Sequence", SqlDbType.Int).Value = 0
                .Add("@Sort", SqlDbType.Float).Value = file.Sort
                .Add("@TypeId", SqlDbType.Int).Value = file.TypeId
                .Add("@Year", SqlDbType.Int).Value = 0
                .Add("@Created", SqlDbType.DateTime).Value = Functions.DateTime.GetSqlDateOrDBNull(file.Created)
                ' With overrideCreated the file keeps its own creator id. Otherwise the current
                ' provider user is recorded. @LastEditedBy on the next line follows the same rule
                ' with overrideLastEdited.
                .Add("@CreatedBy", SqlDbType.Int).Value = If(overrideCreated, file.CreatedById, DatabaseProvider.UserId)
                .Add("@LastEditedBy", SqlDbType.Int).Value = If(overrideLastEdited, file.LastEditedById, DatabaseProvider.UserId)
                .Add("@CustomData", SqlDbType.Xml).Value = StringHelperFunctions.String.RemoveIllegalXMLChars(file.CustomData)
                .Add("@Number", SqlDbType.NVarChar, 30).Value = StringHelperFunctions.String.RemoveIllegalXMLChars(file.Number)
                .Add("@EncryptContractId", SqlDbType.Int).Value = 0
                .Add("@Responsible", SqlDbType.Int).Value = 0
                .Add("@Status", SqlDbType.Int).Value = file.Status
                ' An output-only parameter. It is read back only after the reader has been closed.
                .Add("@EntryDataId", SqlDbType.Int).Direction = ParameterDirection.Output
                .Add("@DiscardAnotherUserChanges", SqlDbType.Bit).Value = discardAnotherUserChanges
                .Add("@Description", SqlDbType.NVarChar, 300).Value = file.Description
                .Add("@ColumnView", SqlDbType.Int).Value = file.ColumnView
                .Add("@HasImageFolderLicense", SqlDbType.Bit).Value = HasImageFolderLicense
                .Add("@HasVideoFolderLicense", SqlDbType.Bit).Value = HasVideoFolderLicense
                .Add("@HasEmailFolderLicense", SqlDbType.Bit).Value = HasEmailFolderLicense
                .Add("@HasAgendaFolderLicense", SqlDbType.Bit).Value = HasAgendaFolderLicense
                .Add("@ArchivingAction", SqlDbType.Int).Value = file.ArchivingAction
                .Add("@AutomaticDiscardingCodeId", SqlDbType.Int).Value = file.AutomaticDiscardingCodeId
                .Add("@TreeNodeFont", SqlDbType.Xml).Value = file.TreeNodeFontString
                .Add("@IdentityType", SqlDbType.Int).Value = file.IdentityType
                .Add("@IdentityValue", SqlDbType.NVarChar, 50).Value = file.IdentityValue
                .Add("@IdentityContactId", SqlDbType.Int).Value = file.IdentityContactId
                ' @Localization is added only when the file has a value and the Multilingual
                ' module is licensed. Otherwise the parameter is left out of the call entirely.
                If Not String.IsNullOrEmpty(file.Localization) AndAlso License.HasModule(Fundamentals.Model.License.LicenseType.Multilingual) Then
                    .Add("@Localization", SqlDbType.NVarChar).Value = file.Localization
                End If
                .Add("@PublicAccess", SqlDbType.Int).Value = file.PublicAccess
                .Add("@PACReferenceId", SqlDbType.Int).Value = file.PACReferenceId
                .Add("@CurrencyId", SqlDbType.Int).Value = file.CurrencyId
                .Add("@Locked", SqlDbType.Bit).Value = file.Locked
                .Add("@PrimaryDepartment", SqlDbType.Int).Value = file.PrimaryDepartment

                ' The synchronize source and identifier are sent only when inserting a file with a
                ' positive source, so an update through this method never passes them.
                If isNewFile AndAlso file.SynchronizeSource > 0 Then
                    .Add("@SynchronizeSource", SqlDbType.Int).Value = file.SynchronizeSource
                    .Add("@SynchronizeIdentifier", SqlDbType.NVarChar, 255).Value = file.SynchronizeIdentifier
                End If
                ' ApplicationName is sent only when non-empty, and SourceId only when positive.
                ' Otherwise both parameters are left out.
                If Not String.IsNullOrEmpty(file.ApplicationName) Then
                    .Add("@ApplicationName", SqlDbType.NVarChar, 50).Value = file.ApplicationName
                End If
                If file.SourceId > 0 Then
                    .Add("@SourceId", SqlDbType.Int).Value = file.SourceId
                End If

                ' @LogEntryId is an output parameter. @ReturnId receives the procedure's RETURN
                ' value, which becomes the file id.
                .Add("@LogEntryId", SqlDbType.Int).Direction = ParameterDirection.Output
                .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            End With

            sqlCommand.CommandType = CommandType.StoredProcedure
            sqlConnection.Open()

            Try
                ' CloseConnection ties the connection's lifetime to the reader. The Finally block
                ' still closes the connection if reading throws.
                reader = sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
                ' The caller's list is replaced, not appended to. It holds the first column of
                ' every returned row as an Integer, and stays empty when no rows come back.
                documentIds = New List(Of Integer)
                Do While reader.Read
                    documentIds.Add(CInt(reader.Item(0)))
                Loop
                ' In ADO.NET, output and return-value parameters are filled only after the reader
                ' is closed, which is why they are read below this point.
                reader.Close()
            Finally
                sqlConnection.Close()
            End Try

            ' A DBNull output leaves the caller's ByRef variable at whatever value it had before
            ' the call.
            If sqlCommand.Parameters("@EntryDataId").Value IsNot DBNull.Value Then
                entryDataId = System.Convert.ToInt32(sqlCommand.Parameters("@EntryDataId").Value)
            End If
            If sqlCommand.Parameters("@LogEntryId").Value IsNot DBNull.Value Then
                logEntryId = System.Convert.ToInt32(sqlCommand.Parameters("@LogEntryId").Value)
            End If
            If sqlCommand.Parameters("@ReturnId").Value IsNot DBNull.Value Then
                ' For a new file with Id 0, a return value of 57 sets file.Id to 57. Save then
                ' assigns that same value again from the return.
                file.Id = CInt(sqlCommand.Parameters("@ReturnId").Value)
            End If
            Return file.Id
        End Function

        ''' <summary>
        ''' Throws ObjectIsUsed instead of deleting when InUse reports dependencies. Otherwise it
        ''' returns True whenever File_DeleteById completes without throwing.
        ''' </summary>
        Public Overrides Function Delete(fileId As Integer, logActionType As Fundamentals.Model.Log.LogEntry.ActionType) As Boolean
            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            ' InUse uses its own connection. The delete connection created above is not opened
            ' until after this check passes.
            If InUse(fileId) Then
                Throw New Exceptions.ObjectIsUsed()
            End If
            Dim sqlCommand As New SqlCommand("File_DeleteById", sqlConnection)

            sqlCommand.Parameters.Add("@Id", SqlDbType.Int).Value = fileId
            ' The acting user comes from DatabaseProvider.CurrentUser, while the save methods use
            ' DatabaseProvider.UserId.
            sqlCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
            ' The enum value is converted to Integer and sent in a TinyInt parameter.
            sqlCommand.Parameters.Add("@LogActionTypeId", SqlDbType.TinyInt).Value = CInt(logActionType)
            sqlCommand.CommandType = CommandType.StoredProcedure
            Try
                sqlConnection.Open()
                sqlCommand.ExecuteNonQuery()
            Finally
                sqlConnection.Close()
            End Try

            Return True
        End Function

        ''' <summary>
        ''' Asks File_CheckDependence whether other data depends on the file. The answer comes back
        ''' as the procedure's return value.
        ''' </summary>
        Public Overrides Function InUse(fileId As Integer) As Boolean
            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New SqlCommand("File_CheckDependence", sqlConnection)
            Try
                sqlCommand.Parameters.Add("@fileId", SqlDbType.Int).Value = fileId
                sqlCommand.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                sqlCommand.CommandType = CommandType.StoredProcedure
                sqlConnection.Open()

                sqlCommand.ExecuteNonQuery()
            Finally
                sqlConnection.Close()
            End Try
            ' The return value is read after the connection closes, which ExecuteNonQuery allows.
            ' CBool maps 0 to False and any other number to True.
            Return CBool(sqlCommand.Parameters("@ReturnResult").Value)
        End Function

        ''' <summary>
        ''' Asks File_IsChild about the two ids and converts the procedure's return value the same
        ''' way: 0 means False, anything else True.
        ''' </summary>
        Public Overrides Function IsChild(parentId As Integer, childId As Integer) As Boolean
            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New SqlCommand("File_IsChild", sqlConnection)
            Try
                sqlCommand.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
                sqlCommand.Parameters.Add("@ChildId", SqlDbType.Int).Value = childId
                sqlCommand.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                sqlCommand.CommandType = CommandType.StoredProcedure

                sqlConnection.Open()
                sqlCommand.ExecuteNonQuery()
            Finally
                sqlConnection.Close()
            End Try
            Return CBool(sqlCommand.Parameters("@ReturnResult").Value)
        End Function

        ''' <summary>
        ''' Reads only the first column of the first row. "0" and "1" come back as single-element
        ''' arrays, and any other text is split on semicolons, so "12;15" gives {"12", "15"}. A
        ''' DBNull value gives {""}, and no row at all returns Nothing.
        ''' </summary>
        Public Overrides Function ValidateNumber(fileId As Integer, number As String) As String()
            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New SqlCommand("File_ValidateNumber", sqlConnection)

            sqlCommand.Parameters.Add("@fileId", SqlDbType.Int).Value = fileId
            sqlCommand.Parameters.Add("@number", SqlDbType.NVarChar, 30).Value = number
            sqlCommand.CommandType = CommandType.StoredProcedure

            ' The connection is opened outside the Try. Closing the reader in Finally also closes
            ' the connection through CloseConnection.
            sqlConnection.Open()
            Dim SqlDataReader_ As SqlDataReader = sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)

            Try
                If SqlDataReader_.Read Then
                    If SqlDataReader_(0).ToString = "0" Then
                        Return {"0"}
                    End If
                    If SqlDataReader_(0).ToString = "1" Then
                        Return {"1"}
                    End If
                    Return SqlDataReader_(0).ToString.Split(";"c)
                End If
                Return Nothing
            Finally
                SqlDataReader_.Close()
            End Try
        End Function

        ''' <summary>
        ''' Returns the File_IsExists return value as a Boolean, where 0 means False.
        ''' </summary>
        Public Overrides Function IsExists(fileId As Integer) As Boolean
            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New SqlCommand("File_IsExists", sqlConnection)
            Try
                sqlCommand.Parameters.Add("@FileId", SqlDbType.Int).Value = fileId
                sqlCommand.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                sqlCommand.CommandType = CommandType.StoredProcedure

                sqlConnection.Open()
                sqlCommand.ExecuteNonQuery()
            Finally
                sqlConnection.Close()
            End Try
            Return CBool(sqlCommand.Parameters("@ReturnResult").Value)
        End Function

        ''' <summary>
        ''' The whole id list goes to the procedure as one NVarChar string of unlimited length. Its
        ''' format is whatever File_IsExistsMultiple parses.
        ''' </summary>
        Public Overrides Function IsExistsMultiple(idListString As String) As Boolean
            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New SqlCommand("File_IsExistsMultiple", sqlConnection)
            Try
                sqlCommand.Parameters.Add("@idListString", SqlDbType.NVarChar).Value = idListString
                sqlCommand.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                sqlCommand.CommandType = CommandType.StoredProcedure

                sqlConnection.Open()
                sqlCommand.ExecuteNonQuery()
            Finally
                sqlConnection.Close()
            End Try
            Return CBool(sqlCommand.Parameters("@ReturnResult").Value)
        End Function

        ''' <summary>
        ''' Returns a File built from the first matching row only, or Nothing when there is no
        ''' match.
        ''' </summary>
        Public Overrides Function LoadByMetaformField(fieldName As String, fieldValue As String) As Fundamentals.Model.File
            Dim objectData As Fundamentals.Model.File = Nothing
            Dim dr As FileLoadByMetaformField = Nothing

            Try
                ' The wrapped reader owns the connection opened by FileLoadByMetaformField_DR.
                ' Closing it in Finally releases that connection, even when filling the object
                ' throws.
                dr = New FileLoadByMetaformField(FileLoadByMetaformField_DR(fieldName, fieldValue))
                If dr.Read Then
                    objectData = New Fundamentals.Model.File(DatabaseProvider)
                    FillProperties(objectData, dr)
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return objectData
        End Function

        ''' <summary>
        ''' Shadows hides the base class's FillProperties for this reader type. Summary and
        ''' Description are both filled from the row's Description column.
        ''' </summary>
        Private Shadows Sub FillProperties(ByVal ObjectData As Fundamentals.Model.File, dr As FileLoadByMetaformField)
            ObjectData.Id = dr.FileID
            ObjectData.OUId = dr.OUId
            ObjectData.ParentFileId = dr.RefFileId
            ObjectData.Title = dr.Title
            ObjectData.Sort = dr.Sort
            ObjectData.Guid = dr.GUID

            ObjectData.TypeId = dr.Type
            ObjectData.NodeType = dr.NodeType

            ObjectData.Created = dr.Created
            ObjectData.CreatedById = dr.CreatedBy
            ObjectData.CreatedBy_Name = dr.CreatedBy_Name
            ' Each user lookup runs twice: once for the display name and once for the
            ' UserInformation object on the next line. The same pattern repeats for the last
            ' editor and the status changer.
            ObjectData.CreatedBy_DisplayName = Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            ObjectData.CreatedBy = Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name)

            ObjectData.RefNodeId = dr.RefNodeId
            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedById = dr.LastEditedBy
            ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
            ObjectData.LastEditedBy_DisplayName = Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
            ObjectData.LastEditedBy = Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name)

            ObjectData.CustomData = dr.CustomData
            ObjectData.Summary = dr.Description
            ObjectData.Number = dr.Number

            ObjectData.Status = dr.Status
            ObjectData.StatusChanged = dr.StatusChanged
            ObjectData.StatusChangedById = dr.StatusChangedBy
            ObjectData.StatusChangedBy_Name = dr.StatusChangedBy_Name
            ObjectData.StatusChangedBy_DisplayName = Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.StatusChangedBy, dr.StatusChangedBy_Name).DisplayName
            ObjectData.StatusChangedBy = Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.StatusChangedBy, dr.StatusChangedBy_Name)

            ObjectData.SynchronizeIdentifier = dr.SynchronizeIdentifier
            ObjectData.SynchronizeSource = dr.SynchronizeSource

            ObjectData.Description = dr.Description
            ObjectData.ColumnView = dr.ColumnView
        End Sub

        ''' <summary>
        ''' Returns an open reader that the caller must close. CommandBehavior.CloseConnection makes
        ''' closing the reader close the connection as well.
        ''' </summary>
        Private Function FileLoadByMetaformField_DR(fieldName As String, fieldValue As String) As SqlDataReader
            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New SqlCommand("File_SelectByMetaformField", sqlConnection)

            sqlCommand.Parameters.Add("@FieldName", SqlDbType.NVarChar, 50).Value = fieldName
            sqlCommand.Parameters.Add("@FieldValue", SqlDbType.NVarChar).Value = fieldValue

            sqlCommand.CommandType = CommandType.StoredProcedure
            sqlConnection.Open()
            Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Runs one batch of the rollout of a file type's folder structure to existing files. It
        ''' returns the resume position and the counters, or Nothing when there is no history or no
        ''' positive FileTypeId.
        ''' </summary>
        Public Overrides Function ChangeChildrenByFileTypeFolderStruct(fileRolloutHistory As Fundamentals.Model.DocumentsAndFiles.FileRolloutHistory, countExecuteByOneBatch As Integer) As Fundamentals.Model.DocumentsAndFiles.FileRolloutResult
            If fileRolloutHistory Is Nothing OrElse fileRolloutHistory.FileTypeId <= 0 Then
                Return Nothing
            Else
                ' Batch sizes of 5 or less, or above 1000, are replaced with 200. For example, 5
                ' becomes 200, 6 stays 6, and 1001 becomes 200.
                If countExecuteByOneBatch <= 5 OrElse countExecuteByOneBatch > 1000 Then
                    countExecuteByOneBatch = 200
                End If

                Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
                ' Uses the provider's heavy-command timeout instead of the fixed 600 seconds used
                ' by the save methods.
                Dim sqlCommand As New SqlCommand("File_ChangeChildrenByFileTypeFolderStruct", sqlConnection) With {
                    .CommandTimeout = DatabaseProvider.HeavySqlCommandTimeoutSeconds
                }
                Try
                    Dim HasEmailFolderLicense As Boolean = True
                    Dim hasAgendaFolderLicense As Boolean = License.HasModule(Fundamentals.Model.License.LicenseType.Agenda)

                    sqlCommand.Parameters.Add("@FileTypeId", SqlDbType.Int).Value = fileRolloutHistory.FileTypeId
                    sqlCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = fileRolloutHistory.UserId
                    ' Here the image and video flags are always True and the email flag is fixed
                    ' to True. Only the agenda flag depends on the license.
                    sqlCommand.Parameters.Add("@HasImageFolderLicense", SqlDbType.Bit).Value = True
                    sqlCommand.Parameters.Add("@HasVideoFolderLicense", SqlDbType.Bit).Value = True
                    sqlCommand.Parameters.Add("@HasEmailFolderLicense", SqlDbType.Bit).Value = HasEmailFolderLicense
                    sqlCommand.Parameters.Add("@HasAgendaFolderLicense", SqlDbType.Bit).Value = hasAgendaFolderLicense
                    sqlCommand.Parameters.Add("@CountExecuteByOneBatch", SqlDbType.Int).Value = countExecuteByOneBatch
                    ' An InputOutput parameter: it sends the last file id handled by the previous
                    ' batch and receives the new position. That lets the next call resume where
                    ' this one stopped.
                    sqlCommand.Parameters.Add("@LastRollOuttedFileId", SqlDbType.Int).Value = fileRolloutHistory.LastRollOuttedFileId
                    sqlCommand.Parameters("@LastRollOuttedFileId").Direction = ParameterDirection.InputOutput
                    sqlCommand.Parameters.Add("@CountSuccess", SqlDbType.Int).Direction = ParameterDirection.Output
                    sqlCommand.Parameters.Add("@CountFailed", SqlDbType.Int).Direction = ParameterDirection.Output
                    sqlCommand.Parameters.Add("@ResultOfWorkRollOut", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                    sqlCommand.Parameters.Add("@TotalCountExecuted", SqlDbType.Int).Direction = ParameterDirection.Output
                    sqlCommand.Parameters.Add("@TotalCountIsWaiting", SqlDbType.Int).Direction = ParameterDirection.Output

                    sqlCommand.CommandType = CommandType.StoredProcedure
                    sqlConnection.Open()
                    sqlCommand.ExecuteNonQuery()
                Catch ex As Exception
                    Throw New Exception(String.Format("Exception in method ChangeChildrenByFileTypeFolderStruct for fileTypeId {0}", fileRolloutHistory.FileTypeId), ex)
                Finally
                    sqlConnection.Close()
                End Try

                ' -1 signals that the procedure returned no position.
                Dim newLastRollOuttedFileId As Integer = -1
                If sqlCommand.Parameters("@LastRollOuttedFileId").Value IsNot DBNull.Value Then
                    newLastRollOuttedFileId = System.Convert.ToInt32(sqlCommand.Parameters("@LastRollOuttedFileId").Value)
                End If

                Dim countSuccess As Integer = 0
                If sqlCommand.Parameters("@CountSuccess").Value IsNot DBNull.Value Then
                    countSuccess = System.Convert.ToInt32(sqlCommand.Parameters("@CountSuccess").Value)
                End If

                Dim countFailed As Integer = 0
                If sqlCommand.Parameters("@CountFailed").Value IsNot DBNull.Value Then
                    countFailed = System.Convert.ToInt32(sqlCommand.Parameters("@CountFailed").Value)
                End If

                Dim totalCountExecuted As Integer = 0
                If sqlCommand.Parameters("@TotalCountExecuted").Value IsNot DBNull.Value Then
                    totalCountExecuted = System.Convert.ToInt32(sqlCommand.Parameters("@TotalCountExecuted").Value)
                End If

                Dim totalCountIsWaiting As Integer = 0
                If sqlCommand.Parameters("@TotalCountIsWaiting").Value IsNot DBNull.Value Then
                    totalCountIsWaiting = System.Convert.ToInt32(sqlCommand.Parameters("@TotalCountIsWaiting").Value)
                End If

                ' The return value is converted without a DBNull check. A value outside
                ' ResultOfWorkRollOut, such as 99, leaves the result at None.
                Dim resultOfWorkRollOutId As Integer = System.Convert.ToInt32(sqlCommand.Parameters("@ResultOfWorkRollOut").Value)
                Dim resultOfWorkRollOut As Fundamentals.Model.DocumentsAndFiles.FileRolloutHistory.ResultOfWorkRollOut = Fundamentals.Model.DocumentsAndFiles.FileRolloutHistory.ResultOfWorkRollOut.None
                If [Enum].IsDefined(GetType(Fundamentals.Model.DocumentsAndFiles.FileRolloutHistory.ResultOfWorkRollOut), resultOfWorkRollOutId) Then
                    resultOfWorkRollOut = CType(resultOfWorkRollOutId, Fundamentals.Model.DocumentsAndFiles.FileRolloutHistory.ResultOfWorkRollOut)
                End If

                Return New Fundamentals.Model.DocumentsAndFiles.FileRolloutResult(DatabaseProvider) With {
                    .LastRollOuttedFileId = newLastRollOuttedFileId,
                    .CountSuccess = countSuccess,
                    .CountFailed = countFailed,
                    .ResultOfRollOut = resultOfWorkRollOut,
                    .TotalCountExecuted = totalCountExecuted,
                    .TotalCountIsWaiting = totalCountIsWaiting
                }
            End If
        End Function

        Public Overrides Function DeleteMultiple(fileIds As String) As String
            Throw New NotImplementedException("DeleteMultiple is not implemented in Model.Providers.Database.File")
        End Function

        ''' <summary>
        ''' Returns False instead of throwing when any step fails, including opening the connection.
        ''' The connection is closed and disposed in every case.
        ''' </summary>
        Public Overrides Function SaveStatus(fileId As Integer, newStatus As Integer, Optional callerSource As CallerSource = Fundamentals.Enums.CallerSource.General) As Boolean
            Dim result As Boolean = True
            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Try
                Dim sqlCommand As New SqlCommand("File_SaveStatus", sqlConnection) With {.CommandTimeout = 600}
                With sqlCommand.Parameters
                    .Add("@FileId", SqlDbType.Int).Value = fileId
                    .Add("@NewStatus", SqlDbType.Int).Value = newStatus
                    ' The status change is recorded against DatabaseProvider.UserId.
                    .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                End With

                sqlCommand.CommandType = CommandType.StoredProcedure
                sqlConnection.Open()

                sqlCommand.ExecuteNonQuery()
            Catch
                result = False
            Finally
                sqlConnection.Close()
                sqlConnection.Dispose()
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Looks up a file by name under the given parent. Returns the first matching row as a
        ''' File, or Nothing when there is none.
        ''' </summary>
        Public Overrides Function TryFindFileByName(parentId As Integer, parentType As NodeType, name As String) As Fundamentals.Model.File
            Dim objectData As Fundamentals.Model.File = Nothing
            Dim dr As FileTryFindFileByName = Nothing

            Try
                dr = New FileTryFindFileByName(FileTryFindFileByName_DR(parentId, parentType, name))
                If dr.Read Then
                    objectData = New Fundamentals.Model.File(DatabaseProvider)
                    FillProperties(objectData, dr)
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return objectData
        End Function

        ''' <summary>
        ''' Fills fewer fields than the metaform overload: no parent, type, status or user objects.
        ''' It also marks the file as not offline, with OfflineState.NotSet.
        ''' </summary>
        Private Shadows Sub FillProperties(objectData As Fundamentals.Model.File, dr As FileTryFindFileByName)
            objectData.Id = dr.FileId
            objectData.OUId = dr.OUId
            objectData.Guid = dr.GUID
            objectData.Title = dr.Title
            objectData.Description = dr.Description
            objectData.Sort = dr.Sort
            objectData.Created = dr.Created
            objectData.CreatedById = dr.CreatedBy
            objectData.CreatedBy_Name = dr.CreatedBy_Name
            objectData.LastEdited = dr.LastEdited
            objectData.LastEditedById = dr.LastEditedBy
            objectData.LastEditedBy_Name = dr.LastEditedBy_Name
            objectData.IsOffline = False
            objectData.OfflineState = OfflineState.NotSet
            objectData.ColumnView = dr.ColumnView
        End Sub
    End Class
End Namespace
