' Persists file type records in SQL Server, sending every operation to a named stored procedure
' and taking the current user's id from the provider. Each load follows one path: a private _DR
' function opens a connection and returns a reader that owns it, a private wrapper class maps
' column names to ordinals, and a FillProperties overload copies each row into a model FileType.
' That copy makes extra lookups for statuses and, in LoadAll, for the design name. The other
' methods open and close their own connection, Delete calls InUse before deleting, and Copy
' reloads its result through LoadById.
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database
    ''' <summary>
    ''' Database-backed implementation of the file type provider; it declares no fields of its own,
    ''' so each call builds fresh connections and commands.
    ''' </summary>
    Public Class FileType
        Inherits GartaNia.Fundamentals.Model.Providers.FileType

        ''' <summary>
        ''' Hands the provider to the base class; DatabaseProvider later reads it back through the
        ''' inherited Provider property.
        ''' </summary>
        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Returns the inherited Provider typed as this namespace's database Provider, which
        ''' supplies ConnectionString, UserId, HeavySqlCommandTimeoutSeconds, the long-timeout
        ''' connection string and the FileStatus provider used below.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                Return Me.Provider
            End Get
        End Property

#Region "Load By ID"

        ''' <summary>
        ''' Returns the file type with the given id, or Nothing when FileType_SelectById yields no
        ''' row; only the first row is read, so if the procedure returned several only the first
        ''' would be mapped.
        ''' </summary>
        Public Overrides Function LoadById(ByVal fileTypeId As Integer) As GartaNia.Fundamentals.Model.FileType

            ' Stays Nothing unless a row is read, and that Nothing is the not-found result.
            Dim ObjectData As GartaNia.Fundamentals.Model.FileType = Nothing
            Dim dr As FileTypeLoadById = Nothing
            Try
                ' The reader comes from FileTypeLoadById_DR with CommandBehavior.CloseConnection,
                ' so closing dr in the Finally block also releases the connection.
                dr = New FileTypeLoadById(FileTypeLoadById_DR(fileTypeId))
                ' A single If rather than a loop: an id of 0, or one not in the table, gives no
                ' row and the method returns the Nothing set above.
                If dr.Read Then
                    ObjectData = New GartaNia.Fundamentals.Model.FileType(Me.DatabaseProvider)
                    FillProperties(ObjectData, dr)
                End If
            Finally
                ' dr stays Nothing if building the reader throws, so this check keeps Close from
                ' raising a NullReferenceException in the Finally block, which would replace the
                ' original exception.
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return ObjectData
        End Function

        ''' <summary>
        ''' Overload used by LoadById; it copies every mapped column into the model but sets neither
        ''' HasPermission nor DesignName, because this result set has no permission column and no
        ''' design lookup is made here.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.FileType, ByVal dr As FileTypeLoadById)
            With ObjectData
                .FileTypeId = dr.Id
                .DesignId = dr.DesignId
                .PropertyProfileId = dr.ProfileId
                .Name = dr.Name
                .FileNumberSeriesId = dr.FileNumberSeriesId
                .DocumentNumberSeriesId = dr.DocumentNumberSeriesId
                .IsNumberEditable = dr.IsNumberEditable
                .ContextMenuId = dr.ContextMenuId
                .PropertiesMenuId = dr.PropertiesMenuId
                .RibbonMenuId = dr.RibbonMenuId
                .DisplayNamePattern = dr.DisplayNamePattern
                .ArchivingAction = dr.ArchivingAction
                .FileColumnView = dr.FileColumnView
                .DocumentFolderColumnView = dr.DocumentFolderColumnView
                .EmailFolderColumnView = dr.EmailFolderColumnView

                .IsStatusesEnabled = dr.IsStatusesEnabled
                ' Statuses are loaded by file type id through the FileStatus provider rather than
                ' from this reader, which costs one more provider call per file type and reflects
                ' the database at the time of the load.
                .RelatedStatuses = Me.DatabaseProvider.FileStatus.LoadByFileTypeId(dr.Id)
                .IsTemplatesLimited = dr.IsTemplatesLimited
                .FileNameCreatePattern = dr.FileNameCreatePattern

                .DefaultStatusId = dr.DefaultStatusId
                ' The stored integer is cast to ListSortDirection, where 0 is Ascending and 1 is
                ' Descending; Save writes the same integer back, so a Descending order is stored
                ' as 1 and read back as 1.
                .SortingOrder = CType(dr.SortingOrder, ComponentModel.ListSortDirection)
                .IsDocumentRegistrationTypeLimited = dr.IsDocumentRegistrationTypeLimited

                .IconId = dr.IconId
                .ArgbBackgroundColor = dr.ArgbBackgroundColor

                .Description = dr.Description
                .Created = dr.Created
                .CreatedBy = dr.CreatedBy
                .CreatedBy_DisplayName = dr.CreatedBy_Name
                .LastEdited = dr.LastEdited
                .LastEditedBy = dr.LastEditedBy
                .LastEditedBy_DisplayName = dr.LastEditedBy_Name

                .ConversationDiscardingCodeId = dr.ConversationDiscardingCodeId
            End With

        End Sub

        ''' <summary>
        ''' Overload used by LoadAllAllowed; its result set has no FileNameCreatePattern or
        ''' HasPermission column, so those model properties keep whatever the FileType constructor
        ''' gave them, and no design name is looked up.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.FileType, ByVal dr As FileTypeLoadAllAllowed)
            With ObjectData
                .FileTypeId = dr.Id
                .DesignId = dr.DesignId
                .PropertyProfileId = dr.ProfileId
                .Name = dr.Name
                .FileNumberSeriesId = dr.FileNumberSeriesId
                .DocumentNumberSeriesId = dr.DocumentNumberSeriesId
                .IsNumberEditable = dr.IsNumberEditable
                .ContextMenuId = dr.ContextMenuId
                .PropertiesMenuId = dr.PropertiesMenuId
                .RibbonMenuId = dr.RibbonMenuId
                .DisplayNamePattern = dr.DisplayNamePattern
                .ArchivingAction = dr.ArchivingAction
                .FileColumnView = dr.FileColumnView
                .DocumentFolderColumnView = dr.DocumentFolderColumnView
                .EmailFolderColumnView = dr.EmailFolderColumnView

                .IsStatusesEnabled = dr.IsStatusesEnabled
                ' As in the other overloads, this call runs once per row while the outer
                ' FileType_LoadAllAllowed reader is still open.
                .RelatedStatuses = Me.DatabaseProvider.FileStatus.LoadByFileTypeId(dr.Id)
                .IsTemplatesLimited = dr.IsTemplatesLimited

                .DefaultStatusId = dr.DefaultStatusId
                .SortingOrder = CType(dr.SortingOrder, ComponentModel.ListSortDirection)
                .IsDocumentRegistrationTypeLimited = dr.IsDocumentRegistrationTypeLimited

                .IconId = dr.IconId
                .ArgbBackgroundColor = dr.ArgbBackgroundColor

                .Description = dr.Description
                .Created = dr.Created
                .CreatedBy = dr.CreatedBy
                .CreatedBy_DisplayName = dr.CreatedBy_Name
                .LastEdited = dr.LastEdited
                .LastEditedBy = dr.LastEditedBy
                .LastEditedBy_DisplayName = dr.LastEditedBy_Name

                .ConversationDiscardingCodeId = dr.ConversationDiscardingCodeId
            End With

        End Sub

        ''' <summary>
        ''' Opens a connection and runs FileType_SelectById for the given id, returning the open
        ''' reader; CommandBehavior.CloseConnection passes ownership of the connection to the
        ''' reader, so the caller must close the reader to release it.
        ''' </summary>
        Private Function FileTypeLoadById_DR(ByVal Id As Integer) As SqlClient.SqlDataReader
            Dim conn As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("FileType_SelectById", conn)
            cmd.Parameters.Add("@Id", SqlDbType.Int).Value = Id
            cmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

#End Region 'Load By ID

#Region "Load All"

        ''' <summary>
        ''' Loads every file type returned by FileType_GetAll for the current user, one model object
        ''' per row, in the procedure's row order.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.FileType)
            ' Created before the Try so that a procedure yielding no rows still returns an empty
            ' list rather than Nothing.
            Dim objList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.FileType)
            Dim dr As FileTypeLoadAll = Nothing
            Try
                ' FileTypeLoadAll_DR is called here without parentheses, as VB allows for a
                ' parameterless function; its reader carries the connection, which dr.Close below
                ' releases.
                dr = New FileTypeLoadAll(FileTypeLoadAll_DR)
                ' Each pass builds a new model object, so list entries never share state; every
                ' row also triggers the status and design lookups inside FillProperties.
                While dr.Read
                    Dim ObjectData As New GartaNia.Fundamentals.Model.FileType(Me.DatabaseProvider)
                    FillProperties(ObjectData, dr)
                    objList.Add(ObjectData)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return objList
        End Function

        ''' <summary>
        ''' Overload used by LoadAll and the only one that fills HasPermission and DesignName; it
        ''' makes two extra lookups per row, FileStatus.LoadByFileTypeId and
        ''' MetaForms.Form.LoadById, so a list of 20 file types means 40 further calls.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.FileType, ByVal dr As FileTypeLoadAll)
            With ObjectData
                .FileTypeId = dr.Id
                .DesignId = dr.DesignId
                .PropertyProfileId = dr.ProfileId
                .Name = dr.Name
                .FileNumberSeriesId = dr.FileNumberSeriesId
                .DocumentNumberSeriesId = dr.DocumentNumberSeriesId
                .IsNumberEditable = dr.IsNumberEditable
                .ContextMenuId = dr.ContextMenuId
                .PropertiesMenuId = dr.PropertiesMenuId
                .RibbonMenuId = dr.RibbonMenuId
                .DisplayNamePattern = dr.DisplayNamePattern
                ' HasPermission comes from FileType_GetAll, which is called with the current
                ' user's id, so its value can differ from user to user.
                .HasPermission = dr.HasPermission
                .ArchivingAction = dr.ArchivingAction
                .FileColumnView = dr.FileColumnView
                .DocumentFolderColumnView = dr.DocumentFolderColumnView
                .EmailFolderColumnView = dr.EmailFolderColumnView

                .IsStatusesEnabled = dr.IsStatusesEnabled
                .RelatedStatuses = Me.DatabaseProvider.FileStatus.LoadByFileTypeId(dr.Id)
                .IsTemplatesLimited = dr.IsTemplatesLimited
                .FileNameCreatePattern = dr.FileNameCreatePattern

                ' The design is looked up with Provider and the DesignId set a few lines above, so
                ' this line must stay after the DesignId assignment inside the With block.
                Dim templateDesign As GartaNia.Fundamentals.Model.MetaForms.Form = GartaNia.Fundamentals.Model.MetaForms.Form.LoadById(Provider, .DesignId)
                ' When no form is found for the id, DesignName is left as it was rather than
                ' cleared.
                If templateDesign IsNot Nothing Then
                    .DesignName = templateDesign.Name
                End If

                .DefaultStatusId = dr.DefaultStatusId
                .SortingOrder = CType(dr.SortingOrder, ComponentModel.ListSortDirection)
                .IsDocumentRegistrationTypeLimited = dr.IsDocumentRegistrationTypeLimited

                .IconId = dr.IconId
                .ArgbBackgroundColor = dr.ArgbBackgroundColor

                .Description = dr.Description
                .Created = dr.Created
                .CreatedBy = dr.CreatedBy
                .CreatedBy_DisplayName = dr.CreatedBy_Name
                .LastEdited = dr.LastEdited
                .LastEditedBy = dr.LastEditedBy
                .LastEditedBy_DisplayName = dr.LastEditedBy_Name

                .ConversationDiscardingCodeId = dr.ConversationDiscardingCodeId
            End With
        End Sub

        ''' <summary>
        ''' Opens a connection and runs FileType_GetAll with the current user's id; like the other
        ''' _DR functions it returns an open reader that closes its connection when the reader is
        ''' closed.
        ''' </summary>
        Private Function FileTypeLoadAll_DR() As SqlClient.SqlDataReader
            Dim conn As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("FileType_GetAll", conn)

            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = Me.Provider.UserId

            cmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

#End Region 'Load All

#Region "Save"

        ''' <summary>
        ''' Sends every editable field of the file type to FileType_Save and returns a dictionary
        ''' with exactly three keys. FileTypeId comes from the procedure's return value, and
        ''' LogEntryId and LogEntryDataId come from output parameters, each set to 0 when the
        ''' procedure leaves it NULL. The passed object's FileTypeId is not updated here, so callers
        ''' take the saved id from the dictionary.
        ''' </summary>
        Public Overrides Function Save(fileType As Model.FileType) As Dictionary(Of String, Integer)
            Dim conn As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("FileType_Save", conn)
            ' Filled only after the procedure succeeds; if anything throws, the caller gets the
            ' exception and no dictionary.
            Dim returnValue As New Dictionary(Of String, Integer)
            ' One UTC timestamp is taken up front so Created and LastEdited carry the same value;
            ' which of them is kept for an existing row is decided inside FileType_Save.
            Dim dtNow As DateTime = DateTime.Now.ToUniversalTime
            Try
                ' Parameters of a stored procedure command bind by name, so the order of the Add
                ' calls, including where @ReturnId sits further down, does not affect the call.
                cmd.Parameters.Add("@Id", SqlDbType.Int).Value = fileType.FileTypeId
                ' The sizes given to NVarChar parameters, 255 here and 300 for the description,
                ' set the maximum length SqlClient transmits for these values.
                cmd.Parameters.Add("@Name", SqlDbType.NVarChar, 255).Value = fileType.Name
                cmd.Parameters.Add("@DesignId", SqlDbType.Int).Value = fileType.DesignId
                cmd.Parameters.Add("@ProfileId", SqlDbType.Int).Value = fileType.PropertyProfileId
                cmd.Parameters.Add("@FileNumberSeriesId", SqlDbType.Int).Value = fileType.FileNumberSeriesId
                cmd.Parameters.Add("@DocumentNumberSeriesId", SqlDbType.Int).Value = fileType.DocumentNumberSeriesId
                cmd.Parameters.Add("@IsNumberEditable", SqlDbType.Bit).Value = fileType.IsNumberEditable
                cmd.Parameters.Add("@ContextMenuId", SqlDbType.Int).Value = fileType.ContextMenuId
                cmd.Parameters.Add("@PropertiesMenuId", SqlDbType.Int).Value = fileType.PropertiesMenuId
                cmd.Parameters.Add("@RibbonMenuId", SqlDbType.Int).Value = fileType.RibbonMenuId
                cmd.Parameters.Add("@DisplayNamePattern", SqlDbType.NVarChar, 255).Value = fileType.DisplayNamePattern
                ' A missing ReportTemplates list is sent as an empty string rather than NULL, so
                ' the procedure always receives a string id list.
                If fileType.ReportTemplates IsNot Nothing Then
                    cmd.Parameters.Add("@ReportTemplateIdList", SqlDbType.NVarChar).Value = fileType.ReportTemplates.GetIdsToString
                Else
                    cmd.Parameters.Add("@ReportTemplateIdList", SqlDbType.NVarChar).Value = ""
                End If
                ' RelatedTemplates(False) is evaluated twice, once for the Nothing test and once
                ' for the ids, both times with the same argument.
                If fileType.RelatedTemplates(False) IsNot Nothing Then
                    cmd.Parameters.Add("@RelatedTemplateIdList", SqlDbType.NVarChar).Value = fileType.RelatedTemplates(False).GetIdsToString
                Else
                    cmd.Parameters.Add("@RelatedTemplateIdList", SqlDbType.NVarChar).Value = ""
                End If

                ' Same pattern for document registration types: a Nothing list becomes an empty id
                ' list.
                If fileType.RelatedDocumentRegistrationTypes(False) IsNot Nothing Then
                    cmd.Parameters.Add("@RelatedDocumentRegistrationTypeIdList", SqlDbType.NVarChar).Value = fileType.RelatedDocumentRegistrationTypes(False).GetIdsToString
                Else
                    cmd.Parameters.Add("@RelatedDocumentRegistrationTypeIdList", SqlDbType.NVarChar).Value = ""
                End If


                ' The model's ArchivingAction is sent under the parameter name @Archivable.
                cmd.Parameters.Add("@Archivable", SqlDbType.Int).Value = fileType.ArchivingAction
                cmd.Parameters.Add("@FileColumnView", SqlDbType.Int).Value = fileType.FileColumnView
                cmd.Parameters.Add("@DocumentFolderColumnView", SqlDbType.Int).Value = fileType.DocumentFolderColumnView
                cmd.Parameters.Add("@EmailFolderColumnView", SqlDbType.Int).Value = fileType.EmailFolderColumnView
                cmd.Parameters.Add("@IsStatusesEnabled", SqlDbType.Bit).Value = fileType.IsStatusesEnabled
                cmd.Parameters.Add("@RelatedStatusIdList", SqlDbType.NVarChar).Value = fileType.RelatedStatuses.GetIdsToString
                cmd.Parameters.Add("@IsTemplatesLimited", SqlDbType.Bit).Value = fileType.IsTemplatesLimited
                cmd.Parameters.Add("@FileNameCreatePattern", SqlDbType.NVarChar).Value = fileType.FileNameCreatePattern

                cmd.Parameters.Add("@DefaultStatusId ", SqlDbType.Int).Value = fileType.DefaultStatusId
                ' SortingOrder is sent as its enum integer, so Ascending goes as 0 and Descending
                ' as 1, matching the cast made when loading.
                cmd.Parameters.Add("@SortingOrder ", SqlDbType.Int).Value = CType(fileType.SortingOrder, Integer)
                cmd.Parameters.Add("@IsDocumentRegistrationTypeLimited", SqlDbType.Int).Value = fileType.IsDocumentRegistrationTypeLimited

                cmd.Parameters.Add("@IconId", SqlDbType.Int).Value = fileType.IconId
                cmd.Parameters.Add("@ArgbBackgroundColor", SqlDbType.Int).Value = fileType.ArgbBackgroundColor
                ' A ReturnValue parameter receives the integer from the procedure's RETURN
                ' statement, which becomes the saved id.
                cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

                cmd.Parameters.Add("@Description", SqlDbType.NVarChar, 300).Value = fileType.Description
                cmd.Parameters.Add("@Created", SqlDbType.DateTime).Value = dtNow
                ' Both audit user columns get the provider's current UserId, not the CreatedBy or
                ' LastEditedBy values held on the model.
                cmd.Parameters.Add("@CreatedBy", SqlDbType.Int).Value = Me.DatabaseProvider.UserId
                cmd.Parameters.Add("@LastEdited", SqlDbType.DateTime).Value = dtNow
                cmd.Parameters.Add("@LastEditedBy", SqlDbType.Int).Value = Me.DatabaseProvider.UserId

                ' Output parameters start with no value and are filled by the procedure; they can
                ' come back as DBNull, which is handled when the dictionary is built.
                cmd.Parameters.Add("@LogEntryId", SqlDbType.Int).Direction = ParameterDirection.Output
                cmd.Parameters.Add("@LogEntryDataId", SqlDbType.Int).Direction = ParameterDirection.Output

                cmd.Parameters.Add("@ConversationDiscardingCodeId", SqlDbType.Int).Value = fileType.ConversationDiscardingCodeId

                cmd.CommandType = CommandType.StoredProcedure
                conn.Open()
                cmd.ExecuteNonQuery()
                ' Return and output values are only readable after ExecuteNonQuery has completed,
                ' so these reads must follow it.
                returnValue.Add("FileTypeId", CType(cmd.Parameters("@ReturnId").Value, Integer))

                ' DBNull is mapped to 0, so a LogEntryId of 0 in the dictionary means no log entry
                ' id came back.
                returnValue.Add("LogEntryId", If(cmd.Parameters("@LogEntryId").Value Is DBNull.Value, 0, CType(cmd.Parameters("@LogEntryId").Value, Integer)))
                returnValue.Add("LogEntryDataId", If(cmd.Parameters("@LogEntryDataId").Value Is DBNull.Value, 0, CType(cmd.Parameters("@LogEntryDataId").Value, Integer)))

            Finally
                ' Closing in Finally releases the connection even when a parameter conversion or
                ' the procedure throws; the exception itself still propagates to the caller.
                conn.Close()
            End Try

            Return returnValue
        End Function

#End Region 'Save

#Region "Delete"

        ''' <summary>
        ''' Deletes a file type by id through FileType_DeleteById, passing the current user's id; a
        ''' file type in use makes it throw ObjectIsUsed before anything is sent.
        ''' </summary>
        Public Overrides Sub Delete(ByVal fileTypeId As Integer)
            Dim conn As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("FileType_DeleteById", conn)
            Try
                ' InUse opens and closes its own connection, so this check runs before conn is
                ' opened and a file type reported as used never reaches the delete procedure.
                If InUse(fileTypeId) Then
                    Throw New GartaNia.Fundamentals.Exceptions.ObjectIsUsed()
                End If

                ' The id is sent as @FileTypeId here, while InUse passes the same id as
                ' @FileTypeTypeId.
                cmd.Parameters.Add("@FileTypeId", SqlDbType.Int).Value = fileTypeId
                cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = Me.DatabaseProvider.UserId

                cmd.CommandType = CommandType.StoredProcedure
                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                ' Closing a connection that was never opened does nothing, which is the case when
                ' ObjectIsUsed was thrown.
                conn.Close()
            End Try
        End Sub

#End Region 'Delete

#Region "Check Name"

        ''' <summary>
        ''' Sends the file type id and name to FileType_CheckName and returns the procedure's return
        ''' code as a Boolean: a code of 0 gives False and any nonzero code gives True.
        ''' </summary>
        Public Overrides Function CheckName(ByVal fileTypeId As Integer, ByVal name As String) As Boolean
            Dim conn As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("FileType_CheckName", conn)

            Try
                cmd.Parameters.Add("@id", SqlDbType.Int).Value = fileTypeId
                cmd.Parameters.Add("@Name", SqlDbType.NVarChar, 255).Value = name

                cmd.Parameters.Add("@ReturnResult", SqlDbType.Bit).Direction = ParameterDirection.ReturnValue

                cmd.CommandType = CommandType.StoredProcedure
                conn.Open()
                cmd.ExecuteNonQuery()

                ' Return inside Try still runs the Finally block, so the connection closes after
                ' the value has been read.
                Return CType(cmd.Parameters("@ReturnResult").Value, Boolean)
            Finally
                conn.Close()
            End Try

        End Function

#End Region 'Check Name

#Region "InUse"

        ''' <summary>
        ''' Returns whether FileType_InUse reports the file type as used, converting its integer
        ''' return code so that 0 gives False and any nonzero value gives True; Delete relies on
        ''' this before removing a record.
        ''' </summary>
        Public Overrides Function InUse(ByVal fileTypeId As Integer) As Boolean
            Dim conn As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("FileType_InUse", conn)

            Try
                ' The id goes in under the parameter name the procedure expects, @FileTypeTypeId.
                cmd.Parameters.Add("@FileTypeTypeId", SqlDbType.Int).Value = fileTypeId
                cmd.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                cmd.CommandType = CommandType.StoredProcedure
                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try

            ' The return value stays on the parameter after the connection closes, so it can be
            ' read here outside the Try block.
            Return CType(cmd.Parameters("@ReturnResult").Value, Boolean)


        End Function

#End Region 'In use

#Region "Copy"

        ''' <summary>
        ''' Has FileType_Copy duplicate an existing file type under a new name for the current user,
        ''' then reloads the copy through LoadById so the caller gets a fully filled model; returns
        ''' Nothing if the returned id matches no row.
        ''' </summary>
        Public Overrides Function Copy(ByVal originalFileTypeId As Integer, ByVal newName As String) As GartaNia.Fundamentals.Model.FileType
            Dim conn As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("FileType_Copy", conn)
            Dim objNewItem As GartaNia.Fundamentals.Model.FileType
            Try
                ' @newName is declared without a length, so SqlClient sizes it from the value
                ' passed in.
                cmd.Parameters.Add("@originalFileTypeId", SqlDbType.Int).Value = originalFileTypeId
                cmd.Parameters.Add("@newName", SqlDbType.NVarChar).Value = newName

                cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = Me.Provider.UserId

                ' Return value parameter that carries the new copy's id.
                cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

                cmd.CommandType = CommandType.StoredProcedure
                conn.Open()
                cmd.ExecuteNonQuery()

                ' The copy's id comes from the procedure's RETURN value and is only available
                ' after ExecuteNonQuery.
                Dim newFileTypeId As Integer = CType(cmd.Parameters("@ReturnId").Value, Integer)
                ' LoadById opens a second connection while this one is still open; this one is
                ' closed only in the Finally block below.
                objNewItem = LoadById(newFileTypeId)
            Finally
                conn.Close()
            End Try

            Return objNewItem

        End Function

#End Region 'Copy

#Region "Load All Allowed"

        ''' <summary>
        ''' Loads the file types FileType_LoadAllAllowed returns for the current user; the structure
        ''' matches LoadAll, but rows go through the FileTypeLoadAllAllowed wrapper and its
        ''' FillProperties overload, which sets no design name, permission flag or file name
        ''' pattern.
        ''' </summary>
        Public Overrides Function LoadAllAllowed() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.FileType)
            Dim objList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.FileType)
            Dim dr As FileTypeLoadAllAllowed = Nothing
            Try
                ' The wrapper type selects the FillProperties overload at compile time, so
                ' changing the wrapper class changes which columns get copied.
                dr = New FileTypeLoadAllAllowed(FileTypeLoadAllAllowed_DR)
                While dr.Read
                    Dim ObjectData As New GartaNia.Fundamentals.Model.FileType(Me.DatabaseProvider)
                    FillProperties(ObjectData, dr)
                    objList.Add(ObjectData)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return objList
        End Function

        ''' <summary>
        ''' Opens a connection and runs FileType_LoadAllAllowed with the current user's id,
        ''' returning a reader that closes the connection when it is closed.
        ''' </summary>
        Private Function FileTypeLoadAllAllowed_DR() As SqlClient.SqlDataReader
            Dim conn As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("FileType_LoadAllAllowed", conn)

            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = Me.Provider.UserId

            cmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

#End Region 'Load All Allowed

#Region "Rollout"

        ''' <summary>
        ''' Runs one batch of the column-view rollout for a file type and returns a
        ''' FileRolloutResult with the last processed file id, success and failure counts, totals
        ''' and the procedure's result code. LastRollOuttedFileId goes in from the history and comes
        ''' back updated, so each call can start from where the previous batch stopped.
        ''' </summary>
        Public Function RolloutColumnView(fileRolloutHistory As Model.DocumentsAndFiles.FileRolloutHistory, ByVal countExecuteByOneBatch As Integer) As GartaNia.Fundamentals.Model.DocumentsAndFiles.FileRolloutResult
            ' A missing history or a FileTypeId of 0 or below returns Nothing without touching the
            ' database, so callers must handle a Nothing result.
            If fileRolloutHistory Is Nothing OrElse
            fileRolloutHistory.FileTypeId <= 0 Then
                Return Nothing
            End If

            ' Batch sizes outside 6 to 1000 fall back to 200: for example 5 becomes 200, 6 stays
            ' 6, 1000 stays 1000 and 1001 becomes 200.
            If countExecuteByOneBatch <= 5 OrElse countExecuteByOneBatch > 1000 Then countExecuteByOneBatch = 200

            Dim conn As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("FileType_Rollout", conn)

            Try
                ' The timeout comes from the provider's HeavySqlCommandTimeoutSeconds setting
                ' instead of the command default.
                cmd.CommandTimeout = Me.DatabaseProvider.HeavySqlCommandTimeoutSeconds

                cmd.Parameters.Add("@FileTypeId", SqlDbType.Int).Value = fileRolloutHistory.FileTypeId

                ' The user id is taken from the history object, not from the provider as in most
                ' other methods of this class.
                cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = fileRolloutHistory.UserId
                cmd.Parameters.Add("@CountExecuteByOneBatch", SqlDbType.Int).Value = countExecuteByOneBatch

                ' InputOutput sends the history's last processed file id and receives the
                ' procedure's new value in the same parameter.
                cmd.Parameters.Add("@LastRollOuttedFileId", SqlDbType.Int).Value = fileRolloutHistory.LastRollOuttedFileId
                cmd.Parameters("@LastRollOuttedFileId").Direction = ParameterDirection.InputOutput

                ' Output-only counts filled by the procedure; NULL is read as 0 further down.
                cmd.Parameters.Add("@CountSuccess", SqlDbType.Int).Direction = ParameterDirection.Output
                cmd.Parameters.Add("@CountFailed", SqlDbType.Int).Direction = ParameterDirection.Output

                ' The procedure's RETURN integer, later checked against the ResultOfWorkRollOut
                ' enum.
                cmd.Parameters.Add("@ResultOfWorkRollOut", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                cmd.Parameters.Add("@TotalCountExecuted", SqlDbType.Int).Direction = ParameterDirection.Output
                cmd.Parameters.Add("@TotalCountIsWaiting", SqlDbType.Int).Direction = ParameterDirection.Output

                cmd.CommandType = CommandType.StoredProcedure
                conn.Open()
                cmd.ExecuteNonQuery()

            Catch ex As Exception
                ' Any failure is rethrown as a new Exception naming the file type id, with the
                ' original kept as InnerException; the Finally block still closes the connection.
                Throw New Exception(String.Format("Exception in method Rollout for fileTypeId {0}", fileRolloutHistory.FileTypeId), ex)
            Finally
                conn.Close()
            End Try

            ' Each output is read after the connection has closed; a NULL output leaves the
            ' default, -1 for the last file id and 0 for every count.
            Dim lastRollOuttedFileId As Integer = -1
            If Not cmd.Parameters("@LastRollOuttedFileId").Value Is DBNull.Value Then
                lastRollOuttedFileId = System.Convert.ToInt32(cmd.Parameters("@LastRollOuttedFileId").Value)
            End If

            Dim countSuccess As Integer = 0
            If Not cmd.Parameters("@CountSuccess").Value Is DBNull.Value Then
                countSuccess = System.Convert.ToInt32(cmd.Parameters("@CountSuccess").Value)
            End If

            Dim countFailed As Integer = 0
            If Not cmd.Parameters("@CountFailed").Value Is DBNull.Value Then
                countFailed = System.Convert.ToInt32(cmd.Parameters("@CountFailed").Value)
            End If

            Dim rollOutCountTotalExecuted As Integer = 0
            If Not cmd.Parameters("@TotalCountExecuted").Value Is DBNull.Value Then
                rollOutCountTotalExecuted = System.Convert.ToInt32(cmd.Parameters("@TotalCountExecuted").Value)
            End If

            Dim rollOutCountTotalIsWaiting As Integer = 0
            If Not cmd.Parameters("@TotalCountIsWaiting").Value Is DBNull.Value Then
                rollOutCountTotalIsWaiting = System.Convert.ToInt32(cmd.Parameters("@TotalCountIsWaiting").Value)
            End If

            Dim ResultOfWorkRollOutValue As Integer = System.Convert.ToInt32(cmd.Parameters("@ResultOfWorkRollOut").Value)
            Dim ResultOfWorkRollOutRes As GartaNia.Fundamentals.Model.DocumentsAndFiles.FileRolloutHistory.ResultOfWorkRollOut = GartaNia.Fundamentals.Model.DocumentsAndFiles.FileRolloutHistory.ResultOfWorkRollOut.None
            ' A return code that is a defined ResultOfWorkRollOut value is used as is, while any
            ' integer the enum does not list leaves the result at None.
            If [Enum].IsDefined(GetType(GartaNia.Fundamentals.Model.DocumentsAndFiles.FileRolloutHistory.ResultOfWorkRollOut), ResultOfWorkRollOutValue) Then
                ResultOfWorkRollOutRes = ResultOfWorkRollOutValue
            End If

            ' The result is built with the database provider and every value gathered above.
            Return New GartaNia.Fundamentals.Model.DocumentsAndFiles.FileRolloutResult(Me.DatabaseProvider) With
                    {
                    .LastRollOuttedFileId = lastRollOuttedFileId,
                    .CountSuccess = countSuccess,
                    .CountFailed = countFailed,
                    .ResultOfRollOut = ResultOfWorkRollOutRes,
                    .TotalCountExecuted = rollOutCountTotalExecuted,
                    .TotalCountIsWaiting = rollOutCountTotalIsWaiting
                    }
        End Function

        ''' <summary>
        ''' Runs one batch of the discarding-code rollout for a file type, sending the case,
        ''' sub-case and folder codes from the history. Only LastRollOuttedFileId and the result
        ''' code are carried into the returned FileRolloutResult. fileRolloutHistory must not be
        ''' Nothing, as its members are read with no early return.
        ''' </summary>
        Public Function RolloutDiscardingCodes(fileRolloutHistory As Model.DocumentsAndFiles.FileRolloutHistory, batchSize As Integer) As GartaNia.Fundamentals.Model.DocumentsAndFiles.FileRolloutResult
            ' Uses the provider's ConnectionStringWithDecupleTimeOut instead of ConnectionString.
            Dim conn As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionStringWithDecupleTimeOut)
            Dim cmd As New SqlClient.SqlCommand("FileType_RolloutDiscardingCodes", conn)

            ' Same limits as RolloutColumnView: values of 5 or less, or over 1000, become 200.
            If batchSize <= 5 OrElse batchSize > 1000 Then batchSize = 200

            Try
                ' A fixed 600-second command timeout applies here rather than
                ' HeavySqlCommandTimeoutSeconds.
                cmd.CommandTimeout = 600

                ' The history's case, sub-case and folder code ids are passed as the file,
                ' sub-file and folder discarding codes.
                cmd.Parameters.Add("@FileTypeId", SqlDbType.Int).Value = fileRolloutHistory.FileTypeId
                cmd.Parameters.Add("@FileDiscardingCode", SqlDbType.Int).Value = fileRolloutHistory.DiscardingCaseCodeId
                cmd.Parameters.Add("@SubFileDiscardingCode", SqlDbType.Int).Value = fileRolloutHistory.DiscardingSubCaseCodeId
                cmd.Parameters.Add("@FolderDiscardingCode", SqlDbType.Int).Value = fileRolloutHistory.DiscardingFolderCodeId
                cmd.Parameters.Add("@CountExecuteByOneBatch", SqlDbType.Int).Value = batchSize
                cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = fileRolloutHistory.UserId
                ' In-out parameter: the history's last processed id goes in and the procedure's
                ' updated position comes back.
                cmd.Parameters.Add("@LastRollOuttedFileId", SqlDbType.Int).Value = fileRolloutHistory.LastRollOuttedFileId
                cmd.Parameters("@LastRollOuttedFileId").Direction = ParameterDirection.InputOutput
                cmd.Parameters.Add("@TotalCountExecuted", SqlDbType.Int).Direction = ParameterDirection.Output
                cmd.Parameters.Add("@TotalCountIsWaiting", SqlDbType.Int).Direction = ParameterDirection.Output

                cmd.Parameters.Add("@ResultOfWorkRollOut", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

                cmd.CommandType = CommandType.StoredProcedure
                conn.Open()
                cmd.ExecuteNonQuery()

            Finally
                conn.Close()
            End Try

            ' Undefined return codes map to None, as in RolloutColumnView.
            Dim ResultOfWorkRollOutValue As Integer = System.Convert.ToInt32(cmd.Parameters("@ResultOfWorkRollOut").Value)
            Dim ResultOfWorkRollOutRes As GartaNia.Fundamentals.Model.DocumentsAndFiles.FileRolloutHistory.ResultOfWorkRollOut = GartaNia.Fundamentals.Model.DocumentsAndFiles.FileRolloutHistory.ResultOfWorkRollOut.None
            If [Enum].IsDefined(GetType(GartaNia.Fundamentals.Model.DocumentsAndFiles.FileRolloutHistory.ResultOfWorkRollOut), ResultOfWorkRollOutValue) Then
                ResultOfWorkRollOutRes = ResultOfWorkRollOutValue
            End If

            ' -1 stands for a NULL last file id coming back from the procedure.
            Dim lastRollOuttedFileId As Integer = -1
            If Not cmd.Parameters("@LastRollOuttedFileId").Value Is DBNull.Value Then
                lastRollOuttedFileId = System.Convert.ToInt32(cmd.Parameters("@LastRollOuttedFileId").Value)
            End If
            If Not cmd.Parameters("@TotalCountExecuted").Value Is DBNull.Value Then
                System.Convert.ToInt32(cmd.Parameters("@TotalCountExecuted").Value)
            End If
            If Not cmd.Parameters("@TotalCountIsWaiting").Value Is DBNull.Value Then
                System.Convert.ToInt32(cmd.Parameters("@TotalCountIsWaiting").Value)
            End If

            ' CountSuccess, CountFailed and both totals are set to Nothing, so callers of this
            ' method get the default values of their types for them.
            Return New GartaNia.Fundamentals.Model.DocumentsAndFiles.FileRolloutResult(Me.DatabaseProvider) With
            {
            .LastRollOuttedFileId = lastRollOuttedFileId,
            .CountSuccess = Nothing,
            .CountFailed = Nothing,
            .ResultOfRollOut = ResultOfWorkRollOutRes,
            .TotalCountExecuted = Nothing,
            .TotalCountIsWaiting = Nothing
            }
        End Function

#End Region 'Rollout

#Region "UpdateArchivingActionForExistedItems"

        ''' <summary>
        ''' Calls FileType_UpdateArchivingActionForExistedItems to apply the given archiving action
        ''' to existing items of a file type for the current user, using the long-timeout connection
        ''' string and a 600-second command timeout as RolloutDiscardingCodes does.
        ''' </summary>
        Public Overrides Sub UpdateArchivingActionForExistedItems(ByVal fileTypeId As Integer, ByVal archivingAction As Integer)
            Dim conn As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionStringWithDecupleTimeOut)
            Dim cmd As New SqlClient.SqlCommand("FileType_UpdateArchivingActionForExistedItems", conn)

            cmd.CommandTimeout = 600

            Try
                cmd.Parameters.Add("@FileTypeId", SqlDbType.Int).Value = fileTypeId
                cmd.Parameters.Add("@ArchivingAction", SqlDbType.Int).Value = archivingAction
                cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = Me.Provider.UserId
                cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

                cmd.CommandType = CommandType.StoredProcedure

                conn.Open()
                cmd.ExecuteNonQuery()

            Finally
                conn.Close()
            End Try

        End Sub

#End Region 'UpdateArchivingActionForExistedItems

#Region "Helper classes"


        ''' <summary>
        ''' Typed reader over the FileType_SelectById result set. GetOrdinal stores each column's
        ''' position once, and each property reads the current row by that position through the base
        ''' class's GartaNiaDB helpers, so a renamed or missing column fails in GetOrdinal rather
        ''' than at a property read.
        ''' </summary>
        Private Class FileTypeLoadById
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' The reader it wraps owns the connection opened by FileTypeLoadById_DR, through
            ''' CommandBehavior.CloseConnection.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' These fields hold column ordinals, not values, which is why all of them are Integer
            ''' even where the column holds a string, flag or date.
            ''' </summary>
            Private _Id As Integer
            Private _Name As Integer
            Private _DesignId As Integer
            Private _ProfileId As Integer
            Private _FileNumberSeriesId As Integer
            Private _DocumentNumberSeriesId As Integer
            Private _IsNumberEditable As Integer
            Private _ContextMenuId As Integer
            Private _PropertiesMenuId As Integer
            Private _RibbonMenuId As Integer
            Private _DisplayNamePattern As Integer
            Private _FileColumnView As Integer
            Private _DocumentFolderColumnView As Integer
            Private _EmailFolderColumnView As Integer
            Private _ArchivingAction As Integer
            Private _IsStatusesEnabled As Integer
            Private _IsTemplatesLimited As Integer
            Private _FileNameCreatePattern As Integer
            Private _DefaultStatusId As Integer
            Private _SortingOrder As Integer
            Private _IsDocumentRegistrationTypeLimited As Integer
            Private _IconId As Integer
            Private _ArgbBackgroundColor As Integer
            Private _Description As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedBy_Name As Integer
            Private _ConversationDiscardingCodeId As Integer

            ''' <summary>
            ''' Resolves every column name to its ordinal, and each property below depends on its
            ''' field having been set here first. SqlDataReader.GetOrdinal throws
            ''' IndexOutOfRangeException when the result lacks a column, so these names must match
            ''' the columns FileType_SelectById returns.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _DesignId = GartaNiaDB.SQLDataReader.GetOrdinal("DesignId")
                _ProfileId = GartaNiaDB.SQLDataReader.GetOrdinal("ProfileId")
                _FileNumberSeriesId = GartaNiaDB.SQLDataReader.GetOrdinal("FileNumberSeriesId")
                _DocumentNumberSeriesId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentNumberSeriesId")
                _IsNumberEditable = GartaNiaDB.SQLDataReader.GetOrdinal("IsNumberEditable")
                _ContextMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("ContextMenuId")
                _PropertiesMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("PropertiesMenuId")

                _RibbonMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("RibbonMenuId")
                _DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")
                _FileColumnView = GartaNiaDB.SQLDataReader.GetOrdinal("FileColumnView")
                _DocumentFolderColumnView = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentFolderColumnView")
                _EmailFolderColumnView = GartaNiaDB.SQLDataReader.GetOrdinal("EmailFolderColumnView")
                _ArchivingAction = GartaNiaDB.SQLDataReader.GetOrdinal("ArchivingAction")
                _IsStatusesEnabled = GartaNiaDB.SQLDataReader.GetOrdinal("IsStatusesEnabled")

                _IsTemplatesLimited = GartaNiaDB.SQLDataReader.GetOrdinal("IsTemplatesLimited")
                _FileNameCreatePattern = GartaNiaDB.SQLDataReader.GetOrdinal("FileNameCreatePattern")
                _DefaultStatusId = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultStatusId")
                _SortingOrder = GartaNiaDB.SQLDataReader.GetOrdinal("SortingOrder")
                _IsDocumentRegistrationTypeLimited = GartaNiaDB.SQLDataReader.GetOrdinal("IsDocumentRegistrationTypeLimited")
                _IconId = GartaNiaDB.SQLDataReader.GetOrdinal("IconId")
                _ArgbBackgroundColor = GartaNiaDB.SQLDataReader.GetOrdinal("ArgbBackgroundColor")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _ConversationDiscardingCodeId = GartaNiaDB.SQLDataReader.GetOrdinal("ConversationDiscardingCodeId")
            End Sub

            ''' <summary>
            ''' Each property reads the current row only, so its value changes after the next Read
            ''' call.
            ''' </summary>
            Public ReadOnly Property Id() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Id)
                End Get
            End Property

            ''' <summary>
            ''' Name and the other String properties go through GetString; the field behind each is
            ''' an Integer ordinal like the rest.
            ''' </summary>
            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property DesignId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DesignId)
                End Get
            End Property

            Public ReadOnly Property ProfileId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ProfileId)
                End Get
            End Property

            Public ReadOnly Property FileNumberSeriesId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileNumberSeriesId)
                End Get
            End Property

            Public ReadOnly Property DocumentNumberSeriesId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentNumberSeriesId)
                End Get
            End Property

            Public ReadOnly Property IsNumberEditable() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsNumberEditable)
                End Get
            End Property

            Public ReadOnly Property ContextMenuId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContextMenuId)
                End Get
            End Property

            Public ReadOnly Property PropertiesMenuId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PropertiesMenuId)
                End Get
            End Property

            Public ReadOnly Property RibbonMenuId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RibbonMenuId)
                End Get
            End Property

            Public ReadOnly Property DisplayNamePattern() As String
                Get
                    Return GartaNiaDB.GetString(_DisplayNamePattern)
                End Get
            End Property

            Public ReadOnly Property FileColumnView() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileColumnView)
                End Get
            End Property

            Public ReadOnly Property DocumentFolderColumnView() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentFolderColumnView)
                End Get
            End Property

            Public ReadOnly Property EmailFolderColumnView() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_EmailFolderColumnView)
                End Get
            End Property

            Public ReadOnly Property ArchivingAction() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ArchivingAction)
                End Get
            End Property

            Public ReadOnly Property IsStatusesEnabled() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsStatusesEnabled)
                End Get
            End Property

            Public ReadOnly Property IsTemplatesLimited() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsTemplatesLimited)
                End Get
            End Property

            Public ReadOnly Property FileNameCreatePattern() As String
                Get
                    Return GartaNiaDB.GetString(_FileNameCreatePattern)
                End Get
            End Property

            Public ReadOnly Property DefaultStatusId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DefaultStatusId)
                End Get
            End Property

            ''' <summary>
            ''' Returned as a plain Integer; FillProperties casts it to ListSortDirection.
            ''' </summary>
            Public ReadOnly Property SortingOrder() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SortingOrder)
                End Get
            End Property

            Public ReadOnly Property IsDocumentRegistrationTypeLimited() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsDocumentRegistrationTypeLimited)
                End Get
            End Property

            Public ReadOnly Property IconId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IconId)
                End Get
            End Property

            Public ReadOnly Property ArgbBackgroundColor() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ArgbBackgroundColor)
                End Get
            End Property

            Public ReadOnly Property Description() As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property Created() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedBy_Name() As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy_Name)
                End Get
            End Property

            Public ReadOnly Property LastEdited() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property
            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property
            Public ReadOnly Property LastEditedBy_Name() As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedBy_Name)
                End Get
            End Property


            Public ReadOnly Property ConversationDiscardingCodeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ConversationDiscardingCodeId)
                End Get
            End Property

        End Class


        ''' <summary>
        ''' Typed reader over the FileType_GetAll result set; it has the same columns as
        ''' FileTypeLoadById plus HasPermission, mapped in GetOrdinal and exposed as a Boolean.
        ''' </summary>
        Private Class FileTypeLoadAll
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Wraps the reader from FileTypeLoadAll_DR, which owns its connection.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _Id As Integer
            Private _Name As Integer
            Private _DesignId As Integer
            Private _ProfileId As Integer
            Private _FileNumberSeriesId As Integer
            Private _DocumentNumberSeriesId As Integer
            Private _IsNumberEditable As Integer
            Private _ContextMenuId As Integer
            Private _PropertiesMenuId As Integer
            Private _RibbonMenuId As Integer
            Private _DisplayNamePattern As Integer
            ''' <summary>
            ''' Ordinal of the per-user permission column, present only in this wrapper.
            ''' </summary>
            Private _HasPermission As Integer
            Private _FileColumnView As Integer
            Private _DocumentFolderColumnView As Integer
            Private _EmailFolderColumnView As Integer
            Private _ArchivingAction As Integer
            Private _IsStatusesEnabled As Integer
            Private _IsTemplatesLimited As Integer
            Private _FileNameCreatePattern As Integer
            Private _DefaultStatusId As Integer
            Private _SortingOrder As Integer
            Private _IsDocumentRegistrationTypeLimited As Integer
            Private _IconId As Integer
            Private _ArgbBackgroundColor As Integer
            Private _Description As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedBy_Name As Integer
            Private _ConversationDiscardingCodeId As Integer

            ''' <summary>
            ''' Same name-to-ordinal mapping as FileTypeLoadById with HasPermission added; if
            ''' FileType_GetAll stopped returning that column, this method would throw.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _DesignId = GartaNiaDB.SQLDataReader.GetOrdinal("DesignId")
                _ProfileId = GartaNiaDB.SQLDataReader.GetOrdinal("ProfileId")
                _FileNumberSeriesId = GartaNiaDB.SQLDataReader.GetOrdinal("FileNumberSeriesId")
                _DocumentNumberSeriesId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentNumberSeriesId")
                _IsNumberEditable = GartaNiaDB.SQLDataReader.GetOrdinal("IsNumberEditable")
                _ContextMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("ContextMenuId")
                _PropertiesMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("PropertiesMenuId")

                _RibbonMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("RibbonMenuId")

                _DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")
                _HasPermission = GartaNiaDB.SQLDataReader.GetOrdinal("HasPermission")
                _FileColumnView = GartaNiaDB.SQLDataReader.GetOrdinal("FileColumnView")
                _DocumentFolderColumnView = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentFolderColumnView")
                _EmailFolderColumnView = GartaNiaDB.SQLDataReader.GetOrdinal("EmailFolderColumnView")
                _ArchivingAction = GartaNiaDB.SQLDataReader.GetOrdinal("ArchivingAction")
                _IsStatusesEnabled = GartaNiaDB.SQLDataReader.GetOrdinal("IsStatusesEnabled")

                _IsTemplatesLimited = GartaNiaDB.SQLDataReader.GetOrdinal("IsTemplatesLimited")
                _FileNameCreatePattern = GartaNiaDB.SQLDataReader.GetOrdinal("FileNameCreatePattern")
                _DefaultStatusId = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultStatusId")
                _SortingOrder = GartaNiaDB.SQLDataReader.GetOrdinal("SortingOrder")
                _IsDocumentRegistrationTypeLimited = GartaNiaDB.SQLDataReader.GetOrdinal("IsDocumentRegistrationTypeLimited")
                _IconId = GartaNiaDB.SQLDataReader.GetOrdinal("IconId")
                _ArgbBackgroundColor = GartaNiaDB.SQLDataReader.GetOrdinal("ArgbBackgroundColor")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _ConversationDiscardingCodeId = GartaNiaDB.SQLDataReader.GetOrdinal("ConversationDiscardingCodeId")
            End Sub

            Public ReadOnly Property Id() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Id)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property DesignId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DesignId)
                End Get
            End Property

            Public ReadOnly Property ProfileId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ProfileId)
                End Get
            End Property

            Public ReadOnly Property FileNumberSeriesId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileNumberSeriesId)
                End Get
            End Property

            Public ReadOnly Property DocumentNumberSeriesId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentNumberSeriesId)
                End Get
            End Property

            Public ReadOnly Property IsNumberEditable() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsNumberEditable)
                End Get
            End Property

            Public ReadOnly Property ContextMenuId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContextMenuId)
                End Get
            End Property

            Public ReadOnly Property PropertiesMenuId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PropertiesMenuId)
                End Get
            End Property

            Public ReadOnly Property RibbonMenuId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RibbonMenuId)
                End Get
            End Property

            Public ReadOnly Property DisplayNamePattern() As String
                Get
                    Return GartaNiaDB.GetString(_DisplayNamePattern)
                End Get
            End Property

            ''' <summary>
            ''' Read as a Boolean flag and copied to the model's HasPermission by the LoadAll
            ''' overload of FillProperties.
            ''' </summary>
            Public ReadOnly Property HasPermission() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasPermission)
                End Get
            End Property

            Public ReadOnly Property FileColumnView() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileColumnView)
                End Get
            End Property

            Public ReadOnly Property DocumentFolderColumnView() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentFolderColumnView)
                End Get
            End Property

            Public ReadOnly Property EmailFolderColumnView() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_EmailFolderColumnView)
                End Get
            End Property

            Public ReadOnly Property ArchivingAction() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ArchivingAction)
                End Get
            End Property

            Public ReadOnly Property IsStatusesEnabled() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsStatusesEnabled)
                End Get
            End Property

            Public ReadOnly Property IsTemplatesLimited() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsTemplatesLimited)
                End Get
            End Property

            Public ReadOnly Property FileNameCreatePattern() As String
                Get
                    Return GartaNiaDB.GetString(_FileNameCreatePattern)
                End Get
            End Property

            Public ReadOnly Property DefaultStatusId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DefaultStatusId)
                End Get
            End Property

            Public ReadOnly Property SortingOrder() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SortingOrder)
                End Get
            End Property

            Public ReadOnly Property IsDocumentRegistrationTypeLimited() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsDocumentRegistrationTypeLimited)
                End Get
            End Property

            Public ReadOnly Property IconId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IconId)
                End Get
            End Property

            Public ReadOnly Property ArgbBackgroundColor() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ArgbBackgroundColor)
                End Get
            End Property

            Public ReadOnly Property Description() As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property Created() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedBy_Name() As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy_Name)
                End Get
            End Property

            Public ReadOnly Property LastEdited() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property
            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property
            Public ReadOnly Property LastEditedBy_Name() As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedBy_Name)
                End Get
            End Property


            Public ReadOnly Property ConversationDiscardingCodeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ConversationDiscardingCodeId)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Typed reader over the FileType_LoadAllAllowed result set; it maps neither HasPermission
        ''' nor FileNameCreatePattern, which is why its FillProperties overload leaves both unset.
        ''' </summary>
        Private Class FileTypeLoadAllAllowed
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Wraps the reader from FileTypeLoadAllAllowed_DR, which owns its connection.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _Id As Integer
            Private _Name As Integer
            Private _DesignId As Integer
            Private _ProfileId As Integer
            Private _FileNumberSeriesId As Integer
            Private _DocumentNumberSeriesId As Integer
            Private _IsNumberEditable As Integer
            Private _ContextMenuId As Integer
            Private _PropertiesMenuId As Integer
            Private _RibbonMenuId As Integer
            Private _DisplayNamePattern As Integer
            Private _FileColumnView As Integer
            Private _DocumentFolderColumnView As Integer
            Private _EmailFolderColumnView As Integer
            Private _ArchivingAction As Integer
            Private _IsStatusesEnabled As Integer
            Private _IsTemplatesLimited As Integer
            Private _DefaultStatusId As Integer
            Private _SortingOrder As Integer
            Private _IsDocumentRegistrationTypeLimited As Integer
            Private _IconId As Integer
            Private _ArgbBackgroundColor As Integer
            Private _Description As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedBy_Name As Integer
            Private _ConversationDiscardingCodeId As Integer

            ''' <summary>
            ''' Maps each expected column of FileType_LoadAllAllowed to its ordinal; adding a
            ''' property here needs both a field and a line in this method.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _DesignId = GartaNiaDB.SQLDataReader.GetOrdinal("DesignId")
                _ProfileId = GartaNiaDB.SQLDataReader.GetOrdinal("ProfileId")
                _FileNumberSeriesId = GartaNiaDB.SQLDataReader.GetOrdinal("FileNumberSeriesId")
                _DocumentNumberSeriesId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentNumberSeriesId")
                _IsNumberEditable = GartaNiaDB.SQLDataReader.GetOrdinal("IsNumberEditable")
                _ContextMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("ContextMenuId")
                _PropertiesMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("PropertiesMenuId")

                _RibbonMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("RibbonMenuId")

                _DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")
                _FileColumnView = GartaNiaDB.SQLDataReader.GetOrdinal("FileColumnView")
                _DocumentFolderColumnView = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentFolderColumnView")
                _EmailFolderColumnView = GartaNiaDB.SQLDataReader.GetOrdinal("EmailFolderColumnView")
                _ArchivingAction = GartaNiaDB.SQLDataReader.GetOrdinal("ArchivingAction")
                _IsStatusesEnabled = GartaNiaDB.SQLDataReader.GetOrdinal("IsStatusesEnabled")

                _IsTemplatesLimited = GartaNiaDB.SQLDataReader.GetOrdinal("IsTemplatesLimited")
                ' No FileNameCreatePattern ordinal is taken here, unlike the other two wrappers.
                _DefaultStatusId = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultStatusId")
                _SortingOrder = GartaNiaDB.SQLDataReader.GetOrdinal("SortingOrder")
                _IsDocumentRegistrationTypeLimited = GartaNiaDB.SQLDataReader.GetOrdinal("IsDocumentRegistrationTypeLimited")
                _IconId = GartaNiaDB.SQLDataReader.GetOrdinal("IconId")
                _ArgbBackgroundColor = GartaNiaDB.SQLDataReader.GetOrdinal("ArgbBackgroundColor")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _ConversationDiscardingCodeId = GartaNiaDB.SQLDataReader.GetOrdinal("ConversationDiscardingCodeId")
            End Sub

            ''' <summary>
            ''' All accessors use the ordinals cached above and read the row the reader is
            ''' positioned on.
            ''' </summary>
            Public ReadOnly Property Id() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Id)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property DesignId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DesignId)
                End Get
            End Property

            Public ReadOnly Property ProfileId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ProfileId)
                End Get
            End Property

            Public ReadOnly Property FileNumberSeriesId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileNumberSeriesId)
                End Get
            End Property

            Public ReadOnly Property DocumentNumberSeriesId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentNumberSeriesId)
                End Get
            End Property

            Public ReadOnly Property IsNumberEditable() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsNumberEditable)
                End Get
            End Property

            Public ReadOnly Property ContextMenuId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContextMenuId)
                End Get
            End Property

            Public ReadOnly Property PropertiesMenuId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PropertiesMenuId)
                End Get
            End Property

            Public ReadOnly Property RibbonMenuId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RibbonMenuId)
                End Get
            End Property

            Public ReadOnly Property DisplayNamePattern() As String
                Get
                    Return GartaNiaDB.GetString(_DisplayNamePattern)
                End Get
            End Property

            Public ReadOnly Property FileColumnView() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileColumnView)
                End Get
            End Property

            Public ReadOnly Property DocumentFolderColumnView() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentFolderColumnView)
                End Get
            End Property

            Public ReadOnly Property EmailFolderColumnView() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_EmailFolderColumnView)
                End Get
            End Property

            Public ReadOnly Property ArchivingAction() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ArchivingAction)
                End Get
            End Property

            Public ReadOnly Property IsStatusesEnabled() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsStatusesEnabled)
                End Get
            End Property

            Public ReadOnly Property IsTemplatesLimited() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsTemplatesLimited)
                End Get
            End Property

            Public ReadOnly Property DefaultStatusId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DefaultStatusId)
                End Get
            End Property

            Public ReadOnly Property SortingOrder() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SortingOrder)
                End Get
            End Property

            Public ReadOnly Property IsDocumentRegistrationTypeLimited() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsDocumentRegistrationTypeLimited)
                End Get
            End Property

            Public ReadOnly Property IconId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IconId)
                End Get
            End Property

            Public ReadOnly Property ArgbBackgroundColor() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ArgbBackgroundColor)
                End Get
            End Property

            Public ReadOnly Property Description() As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property Created() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedBy_Name() As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy_Name)
                End Get
            End Property

            Public ReadOnly Property LastEdited() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property
            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property
            Public ReadOnly Property LastEditedBy_Name() As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedBy_Name)
                End Get
            End Property


            ''' <summary>
            ''' Last column mapped; it feeds the model's ConversationDiscardingCodeId in every
            ''' FillProperties overload.
            ''' </summary>
            Public ReadOnly Property ConversationDiscardingCodeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ConversationDiscardingCodeId)
                End Get
            End Property

        End Class

#End Region 'Helper classes

    End Class
End Namespace
