' Reads and writes workflow definitions in SQL Server, one stored procedure per operation, as the
' database-backed subclass of the Providers.Workflow base. Write operations open their own
' connection, run the procedure with ExecuteNonQuery and read any integer RETURN value after the
' connection is closed. Read operations call a private _DR helper that opens a connection and
' returns a SqlDataReader. A nested wrapper class around that reader maps column names to
' ordinals. Each Load method loops over the rows, creates one Workflow per row with this provider,
' and passes it to the FillProperties overload that matches the wrapper's type, so each query
' fills its own subset of properties. The connection string and current user id come from the cast
' DatabaseProvider on each call.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Workflow

Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Providers.Database
  ''' <summary>
  ''' Every public method overrides a member of the base Providers.Workflow, so names, parameters
  ''' and return types are fixed there. What is decided here is which stored procedure is called,
  ''' which parameters it receives and which reader columns fill which properties.
  ''' </summary>
  Public Class Workflow
    Inherits GartaNia.Fundamentals.Model.Providers.Workflow

    ''' <summary>
    ''' The provider given here must be a GartaNia.Fundamentals.Model.Providers.Database.Provider,
    ''' otherwise the first call through DatabaseProvider throws.
    ''' </summary>
    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Casts the base Provider again on each access and keeps no cached copy. A method that reads
    ''' both ConnectionString and UserId therefore casts twice, and each cast fails the same way if
    ''' the provider has the wrong type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As GartaNia.Fundamentals.Model.Providers.Database.Provider
      Get
        Return CType(Provider, GartaNia.Fundamentals.Model.Providers.Database.Provider)
      End Get
    End Property

    ''' <summary>
    ''' Runs Workflow_Delete for one id and reads nothing back, so this method does not report
    ''' whether a row was affected. The Finally closes the connection whether or not the procedure
    ''' raises an error, and any SqlException reaches the caller unchanged.
    ''' </summary>
    Public Overrides Sub Delete(ByVal workflowId As Integer)
      Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlCommand("Workflow_Delete", Connection)
      Command.Parameters.Add("@Id", SqlDbType.Int).Value = workflowId
      Command.CommandType = CommandType.StoredProcedure
      Try
        Connection.Open()
        Command.ExecuteNonQuery()
      Finally
        Connection.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Returns the procedure's RETURN value converted to Boolean: 0 becomes False and any other
    ''' integer becomes True. For example, RETURN 1 gives True and RETURN 0 gives False. If
    ''' execution throws, the Finally closes the connection and no value is returned.
    ''' </summary>
    Public Overrides Function Disable(ByVal workflowId As Integer) As Boolean
      Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlCommand("Workflow_Disable", Connection)
      Command.Parameters.Add("@Id", SqlDbType.Int).Value = workflowId
      ' A ReturnValue parameter is not sent to the procedure as an argument. It only receives the
      ' integer from the procedure's RETURN statement, and its name is used here to look it up
      ' afterwards.
      Command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      Command.CommandType = CommandType.StoredProcedure
      Try
        Connection.Open()
        Command.ExecuteNonQuery()
      Finally
        Connection.Close()
      End Try
      ' Read after the Finally on purpose: the return value is filled in once ExecuteNonQuery
      ' completes, and it stays on the parameter object after the connection is closed.
      Dim Result As Boolean = Command.Parameters("@ReturnId").Value
      Connection.Dispose()
      Return Result
    End Function

    ''' <summary>
    ''' Streams the Workflow_LoadAll rows into a new list in row order. An empty result gives an
    ''' empty list, not Nothing. loadExtendedData is passed straight to the procedure, but the
    ''' wrapper looks up the same 21 columns either way, so the procedure must return them all in
    ''' both modes.
    ''' </summary>
    Public Overrides Function LoadAll(ByVal loadExtendedData As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.Workflow)
      Dim ObjectDataDataReader As WorkflowLoadAll
      Dim ObjectDataList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.Workflow)
      Try
        ' The _DR helper opens the connection and executes the command before the wrapper exists.
        ' If either step throws, the reader variable is still Nothing and the Finally skips Close.
        ObjectDataDataReader = New WorkflowLoadAll(WorkflowLoadAll_DR(loadExtendedData))
        While ObjectDataDataReader.Read
          ' Each row gets a new Workflow from Workflow.Create with this provider, so no object is
          ' reused across rows and each entry in the list is a separate instance.
          Dim ObjectData As GartaNia.Fundamentals.Model.Workflow.Workflow = GartaNia.Fundamentals.Model.Workflow.Workflow.Create(DatabaseProvider)
          ' Overload resolution picks the FillProperties that takes WorkflowLoadAll, based on the
          ' declared type of the reader variable. That overload copies the full LoadAll column set
          ' and makes three user lookups per row.
          FillProperties(ObjectData, ObjectDataDataReader)
          ObjectDataList.Add(ObjectData)
        End While
      Finally
        If Not ObjectDataDataReader Is Nothing Then
          ' Runs whether the loop finished or a FillProperties call threw partway. After an
          ' exception the partly built list is never returned, because the exception leaves the
          ' method.
          ObjectDataDataReader.Close()
        End If
      End Try
      Return ObjectDataList
    End Function

    Public Overrides Function LoadCheckedByRecordIdTableId(ByVal recordId As Integer, ByVal tableId As TableId) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.Workflow)
      Dim ObjectDataList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.Workflow)
      Dim ObjectDataDataReader As WorkflowLoadCheckedByRecordIdTableId
      Try
        ObjectDataDataReader = New WorkflowLoadCheckedByRecordIdTableId(WorkflowLoadCheckedByRecordIdTableId_DR(recordId, tableId))
        While ObjectDataDataReader.Read
          Dim ObjectData As GartaNia.Fundamentals.Model.Workflow.Workflow = GartaNia.Fundamentals.Model.Workflow.Workflow.Create(DatabaseProvider)
          ' The TableId set here comes from the row's own TableId column, not from the tableId
          ' argument, so each object reflects what the procedure returned.
          FillProperties(ObjectData, ObjectDataDataReader)
          ObjectDataList.Add(ObjectData)
        End While
      Finally
        If Not ObjectDataDataReader Is Nothing Then
          ObjectDataDataReader.Close()
        End If
      End Try
      Return ObjectDataList
    End Function

    ''' <summary>
    ''' Loads workflows for several records of one table in a single call. idList is sent unchanged
    ''' as one NVARCHAR value, and any parsing of it happens in Workflow_LoadByMultipleRecordIDList,
    ''' not here. The current user's id is sent as well.
    ''' </summary>
    Public Overrides Function LoadByTableIdListIDs(ByVal idList As String, ByVal tableId As TableId) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.Workflow)
      Dim ObjectDataDataReader As WorkflowLoadByTableIdListIDs
      Dim ObjectDataList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.Workflow)
      Try
        ObjectDataDataReader = New WorkflowLoadByTableIdListIDs(WorkflowLoadByTableIdListIDs_DR(idList, tableId))
        While ObjectDataDataReader.Read
          Dim ObjectData As GartaNia.Fundamentals.Model.Workflow.Workflow = GartaNia.Fundamentals.Model.Workflow.Workflow.Create(DatabaseProvider)
          ' Set from the argument before FillProperties because this query's wrapper has no table
          ' column and its fill overload writes only WorkflowId and Name. Without this line,
          ' TableId would stay at whatever Workflow.Create set.
          ObjectData.TableId = tableId
          FillProperties(ObjectData, ObjectDataDataReader)
          ObjectDataList.Add(ObjectData)
        End While
      Catch ex As Exception
        ' Turns any failure into a plain Exception with the same message and the original as
        ' InnerException. A caller that wants to catch a SqlException from this method must
        ' therefore check InnerException. The Finally still closes the reader first.
        Throw New Exception(ex.Message, ex)
      Finally
        If Not ObjectDataDataReader Is Nothing Then
          ObjectDataDataReader.Close()
        End If
      End Try
      Return ObjectDataList
    End Function

    ''' <summary>
    ''' Collects the RecordId column of every row into an Integer array, in row order. Duplicates
    ''' are kept, and a query with no rows returns an empty array rather than Nothing.
    ''' SaveRelatedObjectTypeIds takes the same workflowId and tableId pair together with an id
    ''' array.
    ''' </summary>
    Public Overrides Function LoadRelatedObjectTypeIds(ByVal workflowId As Integer, ByVal tableId As TableId) As Integer()
      Dim ObjectDataDataReader As WorkflowLoadRelatedObjectTypeIds
      Dim objectList = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.Workflow)()
      Dim ids As List(Of Integer) = New List(Of Integer)
      Try
        ObjectDataDataReader = New WorkflowLoadRelatedObjectTypeIds(WorkflowLoadRelatedObjectTypeIds_DR(workflowId, tableId))
        While ObjectDataDataReader.Read
          ' Only RecordId is read per row, because the wrapper resolves no other column. Any extra
          ' columns the procedure returns are ignored.
          ids.Add(ObjectDataDataReader.RecordId)
        End While
      Finally
        If Not ObjectDataDataReader Is Nothing Then
          ObjectDataDataReader.Close()
        End If
      End Try
      Return ids.ToArray()
    End Function

    ''' <summary>
    ''' Returns Nothing when the procedure returns no row. If it returns several rows, each one
    ''' builds a new object that replaces the previous one, so the caller gets the workflow built
    ''' from the last row.
    ''' </summary>
    Public Overrides Function LoadById(ByVal workflowId As Integer, ByVal loadExtendedData As Boolean) As GartaNia.Fundamentals.Model.Workflow.Workflow
      Dim ObjectDataDataReader As WorkflowLoadById
      Dim ObjectData As GartaNia.Fundamentals.Model.Workflow.Workflow
      Try
        ObjectDataDataReader = New WorkflowLoadById(WorkflowLoadById_DR(workflowId, loadExtendedData))
        While ObjectDataDataReader.Read
          ObjectData = GartaNia.Fundamentals.Model.Workflow.Workflow.Create(DatabaseProvider)
          ' This is the only overload that copies IsDeleted. It also copies PublishedVersion,
          ' which the LoadAll and LoadByLoadType overloads never assign, so a workflow from
          ' LoadById carries more state than one from those lists.
          FillProperties(ObjectData, ObjectDataDataReader)
        End While
      Finally
        If Not ObjectDataDataReader Is Nothing Then
          ObjectDataDataReader.Close()
        End If
      End Try
      Return ObjectData
    End Function

    ''' <summary>
    ''' Lists the workflows the procedure returns for one table, using the same loop as LoadAll.
    ''' Rows go through the WorkflowLoadByTableId overload, which adds PublishedVersion to the
    ''' LoadAll property set.
    ''' </summary>
    Public Overrides Function LoadByTableId(ByVal tableId As TableId, ByVal loadExtendedData As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.Workflow)
      Dim ObjectDataDataReader As WorkflowLoadByTableId
      Dim ObjectDataList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.Workflow)
      Try
        ObjectDataDataReader = New WorkflowLoadByTableId(WorkflowLoadByTableId_DR(tableId, loadExtendedData))
        While ObjectDataDataReader.Read
          Dim ObjectData As GartaNia.Fundamentals.Model.Workflow.Workflow = GartaNia.Fundamentals.Model.Workflow.Workflow.Create(DatabaseProvider)
          FillProperties(ObjectData, ObjectDataDataReader)
          ObjectDataList.Add(ObjectData)
        End While
      Finally
        If Not ObjectDataDataReader Is Nothing Then
          ObjectDataDataReader.Close()
        End If
      End Try
      Return ObjectDataList
    End Function

    Public Overrides Function LoadByExternalPublishSiteId(ByVal externalPublishSiteId As Integer, ByVal workflowExternalSiteRelationType As Fundamentals.Model.Workflow.WorkflowExternalSiteRelationType, ByVal relationExists As Boolean, ByVal ignorePermissions As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.Workflow)
      Dim ObjectDataDataReader As WorkflowLoadByExternalPublishSiteId
      Dim ObjectDataList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.Workflow)
      Try
        ObjectDataDataReader = New WorkflowLoadByExternalPublishSiteId(WorkflowLoadByExternalPublishSiteId_DR(externalPublishSiteId, workflowExternalSiteRelationType, relationExists, ignorePermissions))
        While ObjectDataDataReader.Read
          Dim ObjectData As GartaNia.Fundamentals.Model.Workflow.Workflow = GartaNia.Fundamentals.Model.Workflow.Workflow.Create(DatabaseProvider)
          FillProperties(ObjectData, ObjectDataDataReader)
          ObjectDataList.Add(ObjectData)
        End While
      Finally
        If Not ObjectDataDataReader Is Nothing Then
          ObjectDataDataReader.Close()
        End If
      End Try
      Return ObjectDataList
    End Function

    ''' <summary>
    ''' Loads the workflows for external publishing for the current user. This is the only load path
    ''' in this class that fills ExternalSiteRelationType. Apart from that, only WorkflowId, Name
    ''' and TableId are set.
    ''' </summary>
    Public Overrides Function LoadForExternalPublish() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.Workflow)
      Dim ObjectDataDataReader As WorkflowLoadForExternalPublish
      Dim ObjectDataList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.Workflow)
      Try
        ObjectDataDataReader = New WorkflowLoadForExternalPublish(WorkflowLoadForExternalPublish_DR())
        While ObjectDataDataReader.Read
          Dim ObjectData As GartaNia.Fundamentals.Model.Workflow.Workflow = GartaNia.Fundamentals.Model.Workflow.Workflow.Create(DatabaseProvider)
          FillProperties(ObjectData, ObjectDataDataReader)
          ObjectDataList.Add(ObjectData)
        End While
      Finally
        If Not ObjectDataDataReader Is Nothing Then
          ObjectDataDataReader.Close()
        End If
      End Try
      Return ObjectDataList
    End Function

    ''' <summary>
    ''' loadType is sent as an integer together with the table and the current user's id, and the
    ''' procedure decides what each LoadType value selects. Rows fill the LoadAll property set
    ''' except UserNames and GroupNames. PublishedVersion and IsDeleted are not set either.
    ''' </summary>
    Public Overrides Function LoadByLoadType(ByVal loadType As Fundamentals.Model.Workflow.Workflow.LoadType, ByVal tableId As TableId) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.Workflow)
      Dim ObjectDataDataReader As WorkflowLoadByLoadType
      Dim ObjectDataList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.Workflow)
      Try
        ObjectDataDataReader = New WorkflowLoadByLoadType(WorkflowLoadByLoadType_DR(loadType, tableId))
        While ObjectDataDataReader.Read
          Dim ObjectData As GartaNia.Fundamentals.Model.Workflow.Workflow = GartaNia.Fundamentals.Model.Workflow.Workflow.Create(DatabaseProvider)
          FillProperties(ObjectData, ObjectDataDataReader)
          ObjectDataList.Add(ObjectData)
        End While
      Finally
        If Not ObjectDataDataReader Is Nothing Then
          ObjectDataDataReader.Close()
        End If
      End Try
      Return ObjectDataList
    End Function

    ''' <summary>
    ''' Sends the whole workflow to Workflow_Save, including its current WorkflowId and
    ''' IsNewWorkflow flag. The procedure's RETURN value is then written back into
    ''' workflow.WorkflowId and returned. LastEditedBy is always the provider's current user, never
    ''' a value taken from the workflow object.
    ''' </summary>
    Public Overrides Function Save(ByVal workflow As GartaNia.Fundamentals.Model.Workflow.Workflow) As Integer
      Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlCommand("Workflow_Save", Connection)
      With Command.Parameters
        .Add("@Id", SqlDbType.Int).Value = workflow.WorkflowId
        ' The NVarChar sizes 200, 50 and 500 set the maximum length sent for Name, UniqueText and
        ' Description. SqlClient truncates a longer input string to that size instead of rejecting
        ' it.
        .Add("@Name", SqlDbType.NVarChar, 200).Value = workflow.Name
        ' The object's GUID property is stored through the @UniqueText parameter, and the load
        ' wrappers read the UniqueText column back into GUID, so the two names refer to one value.
        .Add("@UniqueText", SqlDbType.NVarChar, 50).Value = workflow.GUID
        ' The TableId enum is sent as its underlying integer in an Int parameter, the same way the
        ' load helpers send it.
        .Add("@ObjectTableId", SqlDbType.Int).Value = workflow.TableId
        .Add("@FormBaseId", SqlDbType.Int).Value = workflow.FormBaseId
        .Add("@StartUpFormId", SqlDbType.Int).Value = workflow.StartUpFormId
        .Add("@Description", SqlDbType.NVarChar, 500).Value = workflow.Description
        .Add("@AllowToStartManually", SqlDbType.Bit).Value = workflow.AllowToStartManually
        .Add("@AllowToUseInEventManager", SqlDbType.Bit).Value = workflow.AllowToUseInEventManager
        .Add("@LastEditedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
        .Add("@IsNewWorkflow", SqlDbType.Bit).Value = workflow.IsNewWorkflow
        .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      End With
      Command.CommandType = CommandType.StoredProcedure
      Try
        Connection.Open()
        Command.ExecuteNonQuery()
      Finally
        Connection.Close()
      End Try
      ' Overwrites the id on the caller's own instance. After a save whose procedure returns a new
      ' id, the object passed in carries that id. If execution threw, this line is never reached
      ' and the id stays unchanged.
      workflow.WorkflowId = Command.Parameters("@ReturnId").Value
      Connection.Dispose()
      Return workflow.WorkflowId
    End Function

    ''' <summary>
    ''' Sends the related ids as one comma-separated string. For example, {3, 7, 12} becomes
    ''' "3,7,12" and an empty array becomes an empty string. If ids is Nothing, the LINQ Select
    ''' throws ArgumentNullException while the parameters are being built, before the connection is
    ''' opened.
    ''' </summary>
    Public Overrides Sub SaveRelatedObjectTypeIds(ByVal workflowId As Integer, ByVal tableId As TableId, ByVal ids As Integer())
      Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlCommand("Workflow_SaveRelatedObjectTypeIds", Connection)
      Command.Parameters.Add("@WorkflowId", SqlDbType.Int).Value = workflowId
      Command.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
      ' No size is given, so SqlClient sizes the NVarChar parameter from the joined string, and
      ' long id lists are sent in full.
      Dim rolesParameter As SqlParameter = Command.Parameters.Add("@Ids", SqlDbType.NVarChar)
      rolesParameter.Value = String.Join(",", ids.Select(Function(id) id.ToString()).ToArray())
      Command.CommandType = CommandType.StoredProcedure
      Try
        Connection.Open()
        Command.ExecuteNonQuery()
      Finally
        Connection.Close()
        Connection.Dispose()
      End Try
    End Sub

    ''' <summary>
    ''' Copies a workflow on the server and returns the copy freshly loaded. The procedure's RETURN
    ''' value is taken as the new id and passed to LoadById without extended data, so the result is
    ''' Nothing if no row comes back for that id. newName is limited to 200 characters, like Name in
    ''' Save.
    ''' </summary>
    Public Overrides Function Copy(ByVal sourceWorkflowId As Integer, ByVal newName As String) As GartaNia.Fundamentals.Model.Workflow.Workflow
      Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlCommand("Workflow_Copy", Connection)
      With Command.Parameters
        .Add("@SourceWorkflowId", SqlDbType.Int).Value = sourceWorkflowId
        .Add("@NewName", SqlDbType.NVarChar, 200).Value = newName
        .Add("@LastEditedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
        .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      End With
      Command.CommandType = CommandType.StoredProcedure
      Try
        Connection.Open()
        Command.ExecuteNonQuery()
      Finally
        Connection.Close()
      End Try
      ' Read after the copy's connection is closed. The return value stays on the parameter, and
      ' LoadById then opens its own separate connection.
      Dim newWorkflowId As Integer = Command.Parameters("@ReturnId").Value
      Return Me.LoadById(newWorkflowId, False)
    End Function

    ''' <summary>
    ''' Sends a workflow id and a name to Workflow_CheckName and returns the procedure's RETURN
    ''' value as Boolean: 0 gives False and anything else gives True. What True means is decided by
    ''' the procedure. The Return inside the Try still runs the Finally, so the connection is closed
    ''' before the caller sees the value.
    ''' </summary>
    Public Overrides Function CheckName(ByVal workflowId As Integer, ByVal name As String) As Boolean
      Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlCommand("Workflow_CheckName", Connection)
      Try
        Command.Parameters.Add("@WorkflowId", SqlDbType.Int).Value = workflowId
        Command.Parameters.Add("@Name", SqlDbType.NVarChar, 200).Value = name
        Command.Parameters.Add("@ReturnResult", SqlDbType.Bit).Direction = ParameterDirection.ReturnValue
        Command.CommandType = CommandType.StoredProcedure
        Connection.Open()
        Command.ExecuteNonQuery()
        Return Command.Parameters("@ReturnResult").Value
      Finally
        Connection.Close()
      End Try
    End Function

    ''' <summary>
    ''' Sends source and target workflow ids with two independent flags. Unlike the rest of this
    ''' class, it takes the user id from the caller instead of DatabaseProvider.UserId. With both
    ''' flags False the procedure is still executed, and no result is read in any case.
    ''' </summary>
    Public Overrides Sub CopyPermissionAndTypes(ByVal workflowId As Integer, ByVal targetWorkflowId As Integer, ByVal copyPermissions As Boolean, ByVal copyTypes As Boolean, ByVal userId As Integer)
      Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlCommand("Workflow_CopyPermissionsAndTypes", Connection)
      Command.Parameters.Add("@WorkflowId", SqlDbType.Int).Value = workflowId
      Command.Parameters.Add("@TargetWorkflowId", SqlDbType.Int).Value = targetWorkflowId
      Command.Parameters.Add("@CopyPermission", SqlDbType.Bit).Value = copyPermissions
      Command.Parameters.Add("@CopyTypes", SqlDbType.Bit).Value = copyTypes
      Command.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
      Command.CommandType = CommandType.StoredProcedure
      Try
        Connection.Open()
        Command.ExecuteNonQuery()
      Finally
        Connection.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Copies the full LoadAll column set into the workflow and resolves three display names, one
    ''' UserInformation.LoadById call each for the creator, last editor and publisher. Each call
    ''' gets the provider plus the id and name columns. For a 50-row LoadAll this makes 150 lookups
    ''' in addition to the query.
    ''' </summary>
    Private Sub FillProperties(ByRef objectData As GartaNia.Fundamentals.Model.Workflow.Workflow, ByVal dr As WorkflowLoadAll)
      With objectData
        .WorkflowId = dr.WorkFlowId
        .FormBaseId = dr.FormBaseId
        .GUID = dr.UniqueText
        .Name = dr.Name
        .StartUpFormId = dr.StartUpFormId
        ' The integer column is converted to the TableId enum without a range check, so a number
        ' with no named member still becomes a TableId value.
        .TableId = CType(dr.ObjectTableId, TableId)
        .Description = dr.Description
        .AllowToStartManually = dr.AllowToStartManually
        .AllowToUseInEventManager = dr.AllowToUseInEventManager
        .Created = dr.Created
        .CreatedBy = dr.CreatedBy
        .CreatedBy_Name = dr.CreatedBy_Name
        ' Passes the base Provider rather than the DatabaseProvider cast, so these lookups do not
        ' depend on the cast succeeding.
        .CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
        .LastEdited = dr.LastEdited
        .LastEditedBy = dr.LastEditedBy
        .LastEditedBy_Name = dr.LastEditedBy_Name
        .LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
        .Published = dr.Published
        .PublishedBy = dr.PublishedBy
        .PublishedBy_Name = dr.PublishedBy_Name
        .PublishedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName
        .IsNewWorkflow = dr.IsNewWorkflow
        .UserNames = dr.UserNames
        .GroupNames = dr.GroupNames
      End With
    End Sub

    ''' <summary>
    ''' Minimal fill for the checked-by-record query: id, name and table. The table comes from this
    ''' query's TableId column, while the full queries name that column ObjectTableId.
    ''' </summary>
    Private Sub FillProperties(ByRef objectData As GartaNia.Fundamentals.Model.Workflow.Workflow, ByVal dr As WorkflowLoadCheckedByRecordIdTableId)
      With objectData
        .WorkflowId = dr.WorkFlowId
        .Name = dr.Name
        .TableId = CType(dr.TableId, TableId)
      End With
    End Sub

    ''' <summary>
    ''' The fullest overload. On top of the LoadAll set it copies PublishedVersion and IsDeleted,
    ''' which is why LoadById, and Copy through it, return the most complete object. It makes the
    ''' same three display-name lookups per row as the LoadAll overload.
    ''' </summary>
    Private Sub FillProperties(ByRef objectData As GartaNia.Fundamentals.Model.Workflow.Workflow, ByVal dr As WorkflowLoadById)
      With objectData
        .WorkflowId = dr.WorkFlowId
        .FormBaseId = dr.FormBaseId
        .GUID = dr.UniqueText
        .Name = dr.Name
        .StartUpFormId = dr.StartUpFormId
        .TableId = CType(dr.ObjectTableId, TableId)
        .Description = dr.Description
        .AllowToStartManually = dr.AllowToStartManually
        .AllowToUseInEventManager = dr.AllowToUseInEventManager
        .Created = dr.Created
        .CreatedBy = dr.CreatedBy
        .CreatedBy_Name = dr.CreatedBy_Name
        .CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
        .LastEdited = dr.LastEdited
        .LastEditedBy = dr.LastEditedBy
        .LastEditedBy_Name = dr.LastEditedBy_Name
        .LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
        .Published = dr.Published
        .PublishedBy = dr.PublishedBy
        .PublishedBy_Name = dr.PublishedBy_Name
        .PublishedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName
        .PublishedVersion = dr.PublishedVersion
        .UserNames = dr.UserNames
        .GroupNames = dr.GroupNames
        .IsNewWorkflow = dr.IsNewWorkflow
        .IsDeleted = dr.IsDeleted
      End With
    End Sub

    ''' <summary>
    ''' Same fields as the LoadById overload except IsDeleted. The wrapper still resolves an
    ''' IsDeleted column, so Workflow_LoadByTableId must return that column for GetOrdinal to
    ''' succeed.
    ''' </summary>
    Private Sub FillProperties(ByRef objectData As GartaNia.Fundamentals.Model.Workflow.Workflow, ByVal dr As WorkflowLoadByTableId)
      With objectData
        .WorkflowId = dr.WorkFlowId
        .FormBaseId = dr.FormBaseId
        .GUID = dr.UniqueText
        .Name = dr.Name
        .StartUpFormId = dr.StartUpFormId
        .TableId = CType(dr.ObjectTableId, TableId)
        .Description = dr.Description
        .AllowToStartManually = dr.AllowToStartManually
        .AllowToUseInEventManager = dr.AllowToUseInEventManager
        .Created = dr.Created
        .CreatedBy = dr.CreatedBy
        .CreatedBy_Name = dr.CreatedBy_Name
        .CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
        .LastEdited = dr.LastEdited
        .LastEditedBy = dr.LastEditedBy
        .LastEditedBy_Name = dr.LastEditedBy_Name
        .LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
        .Published = dr.Published
        .PublishedBy = dr.PublishedBy
        .PublishedBy_Name = dr.PublishedBy_Name
        .PublishedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName
        .PublishedVersion = dr.PublishedVersion
        .UserNames = dr.UserNames
        .GroupNames = dr.GroupNames
        .IsNewWorkflow = dr.IsNewWorkflow
      End With
    End Sub

    ''' <summary>
    ''' Fills the LoadAll set without UserNames and GroupNames, matching the narrower wrapper. The
    ''' three display-name lookups per row are still made, including the publisher lookup at the
    ''' end.
    ''' </summary>
    Private Sub FillProperties(ByRef objectData As GartaNia.Fundamentals.Model.Workflow.Workflow, ByVal dr As WorkflowLoadByLoadType)
      With objectData
        .WorkflowId = dr.WorkFlowId
        .FormBaseId = dr.FormBaseId
        .GUID = dr.UniqueText
        .Name = dr.Name
        .StartUpFormId = dr.StartUpFormId
        .TableId = CType(dr.ObjectTableId, TableId)
        .Description = dr.Description
        .AllowToStartManually = dr.AllowToStartManually
        .AllowToUseInEventManager = dr.AllowToUseInEventManager
        .Created = dr.Created
        .CreatedBy = dr.CreatedBy
        .CreatedBy_Name = dr.CreatedBy_Name
        .CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
        .LastEdited = dr.LastEdited
        .LastEditedBy = dr.LastEditedBy
        .LastEditedBy_Name = dr.LastEditedBy_Name
        .LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
        .Published = dr.Published
        .PublishedBy = dr.PublishedBy
        .PublishedBy_Name = dr.PublishedBy_Name
        .IsNewWorkflow = dr.IsNewWorkflow
        .PublishedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName
      End With
    End Sub

    ''' <summary>
    ''' Minimal fill for the site-filtered list: id, name and the ObjectTableId column cast to
    ''' TableId. Everything else keeps the state Workflow.Create gave it.
    ''' </summary>
    Private Sub FillProperties(ByRef objectData As GartaNia.Fundamentals.Model.Workflow.Workflow, ByVal dr As WorkflowLoadByExternalPublishSiteId)
      With objectData
        .WorkflowId = dr.WorkflowId
        .Name = dr.Name
        .TableId = CType(dr.ObjectTableId, TableId)
      End With
    End Sub

    ''' <summary>
    ''' Adds ExternalSiteRelationType to the minimal fill. The wrapper reads it as an Integer column
    ''' before it is assigned to the workflow.
    ''' </summary>
    Private Sub FillProperties(ByRef objectData As GartaNia.Fundamentals.Model.Workflow.Workflow, ByVal dr As WorkflowLoadForExternalPublish)
      With objectData
        .WorkflowId = dr.WorkflowId
        .Name = dr.Name
        .TableId = CType(dr.ObjectTableId, TableId)
        .ExternalSiteRelationType = dr.ExternalSiteRelationType
      End With
    End Sub

    'Load workflows with relational IDs from id list
    Private Sub FillProperties(ByRef objectData As GartaNia.Fundamentals.Model.Workflow.Workflow, ByVal dr As WorkflowLoadByTableIdListIDs)
      ' Sets only WorkflowId and Name, which is why LoadByTableIdListIDs assigns TableId from its
      ' argument before calling this.
      With objectData
        .WorkflowId = dr.WorkFlowId
        .Name = dr.Name
      End With
    End Sub

    Private Function WorkflowLoadCheckedByRecordIdTableId_DR(ByVal recordId As Integer, ByVal tableId As TableId) As SqlDataReader
      Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlCommand("Workflow_LoadByRecordIdTableId", Connection)
      Command.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
      Command.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
      Command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
      Command.Parameters.Add("@LoadOnlyChecked", SqlDbType.Bit).Value = True
      Command.CommandType = CommandType.StoredProcedure
      ' If Open throws, the exception leaves before any reader exists, and the calling method's
      ' Finally sees a Nothing wrapper.
      Connection.Open()
      Return MetaForms.Field.ExecuteClosingReader(Connection, Command)
    End Function

    ''' <summary>
    ''' Sends only the workflow and table, with no user id, so the result does not vary with the
    ''' current user.
    ''' </summary>
    Private Function WorkflowLoadRelatedObjectTypeIds_DR(ByVal workflowId As Integer, ByVal tableId As TableId) As SqlDataReader
      Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlCommand("Workflow_LoadRelatedObjectTypeIds", Connection)
      Command.Parameters.Add("@WorkflowId", SqlDbType.Int).Value = workflowId
      Command.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
      Command.CommandType = CommandType.StoredProcedure
      Connection.Open()
      Return MetaForms.Field.ExecuteClosingReader(Connection, Command)
    End Function

    ''' <summary>
    ''' The extended-data flag is the only parameter, and the current user is not sent, so every
    ''' caller gets the same rows for the same flag.
    ''' </summary>
    Private Function WorkflowLoadAll_DR(ByVal loadExtendedData As Boolean) As SqlDataReader
      Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlCommand("Workflow_LoadAll", Connection)
      Command.Parameters.Add("@LoadExtendedData", SqlDbType.Bit).Value = loadExtendedData
      Command.CommandType = CommandType.StoredProcedure
      Connection.Open()
      Return MetaForms.Field.ExecuteClosingReader(Connection, Command)
    End Function

    ''' <summary>
    ''' Sends the id and the extended-data flag. The single-row expectation lives in LoadById's
    ''' loop, not in this helper.
    ''' </summary>
    Private Function WorkflowLoadById_DR(ByVal workflowId As Integer, ByVal loadExtendedData As Boolean) As SqlDataReader
      Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlCommand("Workflow_LoadById", Connection)
      Command.Parameters.Add("@Id", SqlDbType.Int).Value = workflowId
      Command.Parameters.Add("@LoadExtendedData", SqlDbType.Bit).Value = loadExtendedData
      Command.CommandType = CommandType.StoredProcedure
      Connection.Open()
      Return MetaForms.Field.ExecuteClosingReader(Connection, Command)
    End Function

    ''' <summary>
    ''' Sends the TableId enum as its integer value together with the extended-data flag. No user id
    ''' is sent on this path.
    ''' </summary>
    Private Function WorkflowLoadByTableId_DR(ByVal tableId As TableId, ByVal loadExtendedData As Boolean) As SqlDataReader
      Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlCommand("Workflow_LoadByTableId", Connection)
      Command.Parameters.Add("@tableId", SqlDbType.Int).Value = tableId
      Command.Parameters.Add("@LoadExtendedData", SqlDbType.Bit).Value = loadExtendedData
      Command.CommandType = CommandType.StoredProcedure
      Connection.Open()
      Return MetaForms.Field.ExecuteClosingReader(Connection, Command)
    End Function

    Private Function WorkflowLoadByLoadType_DR(ByVal loadType As Fundamentals.Model.Workflow.Workflow.LoadType, ByVal tableId As TableId) As SqlDataReader
      Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlCommand("Workflow_LoadByLoadType", Connection)
      Command.Parameters.Add("@loadType", SqlDbType.Int).Value = loadType
      Command.Parameters.Add("@tableId", SqlDbType.Int).Value = tableId
      Command.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
      Command.CommandType = CommandType.StoredProcedure
      Connection.Open()
      Return MetaForms.Field.ExecuteClosingReader(Connection, Command)
    End Function

    Private Function WorkflowLoadByExternalPublishSiteId_DR(ByVal externalPublishSiteId As Integer, ByVal workflowExternalSiteRelationType As Fundamentals.Model.Workflow.WorkflowExternalSiteRelationType, ByVal relationExists As Boolean, ByVal ignorePermissions As Boolean) As SqlDataReader
      Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlCommand("Workflow_LoadByExternalPublishSiteId", Connection)
      Command.Parameters.Add("@ExternalPublishSiteId", SqlDbType.Int).Value = externalPublishSiteId
      Command.Parameters.Add("@WorkflowExternalSiteRelationType", SqlDbType.Int).Value = workflowExternalSiteRelationType
      Command.Parameters.Add("@RelationExists", SqlDbType.Bit).Value = relationExists
      ' With ignorePermissions True the procedure receives 0. With False it receives the
      ' provider's user; for example, a UserId of 42 sends 42. What 0 changes on the server is up
      ' to Workflow_LoadByExternalPublishSiteId.
      Command.Parameters.Add("@UserId", SqlDbType.Int).Value = If(ignorePermissions, 0, DatabaseProvider.UserId)
      Command.CommandType = CommandType.StoredProcedure
      Connection.Open()
      Return MetaForms.Field.ExecuteClosingReader(Connection, Command)
    End Function

    ''' <summary>
    ''' The current user id is the only input, so the list returned depends on the user.
    ''' </summary>
    Private Function WorkflowLoadForExternalPublish_DR() As SqlDataReader
      Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlCommand("Workflow_LoadForExternalPublish", Connection)
      Command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
      Command.CommandType = CommandType.StoredProcedure
      Connection.Open()
      Return MetaForms.Field.ExecuteClosingReader(Connection, Command)
    End Function

    Private Function WorkflowLoadByTableIdListIDs_DR(ByVal idList As String, ByVal tableId As TableId) As SqlDataReader
      Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlCommand("Workflow_LoadByMultipleRecordIDList", Connection)

      ' No size is given, so the whole idList string is sent. Its format is whatever
      ' Workflow_LoadByMultipleRecordIDList expects.
      Command.Parameters.Add("@IDList", SqlDbType.NVarChar).Value = idList
      Command.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
      Command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
      Command.CommandType = CommandType.StoredProcedure
      Connection.Open()
      Return MetaForms.Field.ExecuteClosingReader(Connection, Command)

    End Function

    ''' <summary>
    ''' Reader wrapper for the checked-by-record query. The private Integer fields hold column
    ''' ordinals, not values; GetOrdinal fills them by column name, and each property reads the
    ''' current row at that ordinal through the base's GartaNiaDB helper. The strings used here must
    ''' stay in step with the procedure's column names.
    ''' </summary>
    Private Class WorkflowLoadCheckedByRecordIdTableId
      Inherits Provider.StoredProcedureWrapperBase
      Private _WorkFlowId As Integer
      ''' <summary>
      ''' Integer because it stores the column position. The Name property turns that position into
      ''' the String value of the current row.
      ''' </summary>
      Private _Name As Integer
      Private _RecordId As Integer
      Private _TableId As Integer
      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves each name to a position once, so per-row reads work by index. The order of these
      ''' lookups does not matter, since each writes its own field.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _WorkFlowId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkFlowId")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
        ' This query's table column is named TableId, whereas the full queries use ObjectTableId.
        _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")

      End Sub

      Public ReadOnly Property WorkFlowId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_WorkFlowId)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property RecordId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_RecordId)
        End Get
      End Property

      Public ReadOnly Property TableId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TableId)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Smallest wrapper: one ordinal for RecordId, which LoadRelatedObjectTypeIds reads once per
    ''' row.
    ''' </summary>
    Private Class WorkflowLoadRelatedObjectTypeIds
      Inherits Provider.StoredProcedureWrapperBase
      Private _RecordId As Integer
      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
      End Sub

      Public ReadOnly Property RecordId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_RecordId)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Wrapper for Workflow_LoadAll with 21 ordinals. It has no PublishedVersion or IsDeleted
    ''' field, so the LoadAll path cannot fill those properties.
    ''' </summary>
    Private Class WorkflowLoadAll
      Inherits Provider.StoredProcedureWrapperBase
      Private _WorkFlowId As Integer
      Private _Name As Integer
      Private _UniqueText As Integer
      Private _ObjectTableId As Integer
      Private _FormBaseId As Integer
      Private _StartUpFormId As Integer
      Private _Description As Integer
      Private _AllowToStartManually As Integer
      Private _AllowToUseInEventManager As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _Published As Integer
      Private _PublishedBy As Integer
      Private _PublishedBy_Name As Integer
      Private _UserNames As Integer
      Private _GroupNames As Integer
      Private _IsNewWorkflow As Integer

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' All 21 names are looked up regardless of loadExtendedData, so each of these columns must
      ''' appear in the result even when the flag is False.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _WorkFlowId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkFlowId")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _UniqueText = GartaNiaDB.SQLDataReader.GetOrdinal("UniqueText")
        _ObjectTableId = GartaNiaDB.SQLDataReader.GetOrdinal("ObjectTableId")
        _FormBaseId = GartaNiaDB.SQLDataReader.GetOrdinal("FormBaseId")
        _StartUpFormId = GartaNiaDB.SQLDataReader.GetOrdinal("StartUpFormId")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _AllowToStartManually = GartaNiaDB.SQLDataReader.GetOrdinal("AllowToStartManually")
        _AllowToUseInEventManager = GartaNiaDB.SQLDataReader.GetOrdinal("AllowToUseInEventManager")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
        _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
        _PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
        _UserNames = GartaNiaDB.SQLDataReader.GetOrdinal("UserNames")
        _GroupNames = GartaNiaDB.SQLDataReader.GetOrdinal("GroupNames")
        _IsNewWorkflow = GartaNiaDB.SQLDataReader.GetOrdinal("IsNewWorkflow")

      End Sub

      Public ReadOnly Property WorkFlowId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_WorkFlowId)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property UniqueText() As String
        Get
          Return GartaNiaDB.GetString(_UniqueText)
        End Get
      End Property

      Public ReadOnly Property ObjectTableId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ObjectTableId)
        End Get
      End Property

      Public ReadOnly Property FormBaseId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FormBaseId)
        End Get
      End Property

      Public ReadOnly Property StartUpFormId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_StartUpFormId)
        End Get
      End Property

      Public ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property AllowToStartManually() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_AllowToStartManually)
        End Get
      End Property

      Public ReadOnly Property AllowToUseInEventManager() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_AllowToUseInEventManager)
        End Get
      End Property

      ''' <summary>
      ''' Created, LastEdited and Published are read through GetDateTime. What a NULL date turns
      ''' into is decided by GartaNiaDB, not by this wrapper.
      ''' </summary>
      Public ReadOnly Property Created() As Date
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

      Public ReadOnly Property LastEdited() As Date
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

      Public ReadOnly Property Published() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Published)
        End Get
      End Property

      Public ReadOnly Property PublishedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PublishedBy)
        End Get
      End Property

      Public ReadOnly Property PublishedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_PublishedBy_Name)
        End Get
      End Property

      Public ReadOnly Property UserNames() As String
        Get
          Return GartaNiaDB.GetString(_UserNames)
        End Get
      End Property

      Public ReadOnly Property GroupNames() As String
        Get
          Return GartaNiaDB.GetString(_GroupNames)
        End Get
      End Property

      Public ReadOnly Property IsNewWorkflow() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsNewWorkflow)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Wrapper for Workflow_LoadById: the LoadAll columns plus IsDeleted and PublishedVersion, 23
    ''' ordinals in all.
    ''' </summary>
    Private Class WorkflowLoadById
      Inherits Provider.StoredProcedureWrapperBase
      Private _WorkFlowId As Integer
      Private _Name As Integer
      Private _UniqueText As Integer
      Private _ObjectTableId As Integer
      Private _FormBaseId As Integer
      Private _StartUpFormId As Integer
      Private _Description As Integer
      Private _AllowToStartManually As Integer
      Private _AllowToUseInEventManager As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _Published As Integer
      Private _PublishedBy As Integer
      Private _PublishedBy_Name As Integer
      Private _IsDeleted As Integer
      Private _UserNames As Integer
      Private _GroupNames As Integer
      Private _PublishedVersion As Integer
      Private _IsNewWorkflow As Integer

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' The lookup order differs from the field declaration order, with IsDeleted before
      ''' UserNames. Each name writes its own field, so the order has no effect.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _WorkFlowId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkFlowId")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _UniqueText = GartaNiaDB.SQLDataReader.GetOrdinal("UniqueText")
        _ObjectTableId = GartaNiaDB.SQLDataReader.GetOrdinal("ObjectTableId")
        _FormBaseId = GartaNiaDB.SQLDataReader.GetOrdinal("FormBaseId")
        _StartUpFormId = GartaNiaDB.SQLDataReader.GetOrdinal("StartUpFormId")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _AllowToStartManually = GartaNiaDB.SQLDataReader.GetOrdinal("AllowToStartManually")
        _AllowToUseInEventManager = GartaNiaDB.SQLDataReader.GetOrdinal("AllowToUseInEventManager")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
        _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
        _PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
        _IsDeleted = GartaNiaDB.SQLDataReader.GetOrdinal("IsDeleted")
        _UserNames = GartaNiaDB.SQLDataReader.GetOrdinal("UserNames")
        _GroupNames = GartaNiaDB.SQLDataReader.GetOrdinal("GroupNames")
        _PublishedVersion = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedVersion")
        _IsNewWorkflow = GartaNiaDB.SQLDataReader.GetOrdinal("IsNewWorkflow")
      End Sub

      Public ReadOnly Property WorkFlowId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_WorkFlowId)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property UniqueText() As String
        Get
          Return GartaNiaDB.GetString(_UniqueText)
        End Get
      End Property

      Public ReadOnly Property ObjectTableId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ObjectTableId)
        End Get
      End Property

      Public ReadOnly Property FormBaseId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FormBaseId)
        End Get
      End Property

      Public ReadOnly Property StartUpFormId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_StartUpFormId)
        End Get
      End Property

      Public ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property AllowToStartManually() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_AllowToStartManually)
        End Get
      End Property

      Public ReadOnly Property AllowToUseInEventManager() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_AllowToUseInEventManager)
        End Get
      End Property

      Public ReadOnly Property Created() As Date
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

      Public ReadOnly Property LastEdited() As Date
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

      Public ReadOnly Property Published() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Published)
        End Get
      End Property

      Public ReadOnly Property PublishedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PublishedBy)
        End Get
      End Property

      Public ReadOnly Property PublishedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_PublishedBy_Name)
        End Get
      End Property

      ''' <summary>
      ''' IsDeleted is exposed here and in the by-table wrapper, but only the LoadById fill copies
      ''' it to the workflow.
      ''' </summary>
      Public ReadOnly Property IsDeleted() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsDeleted)
        End Get
      End Property

      Public ReadOnly Property UserNames() As String
        Get
          Return GartaNiaDB.GetString(_UserNames)
        End Get
      End Property

      Public ReadOnly Property GroupNames() As String
        Get
          Return GartaNiaDB.GetString(_GroupNames)
        End Get
      End Property

      ''' <summary>
      ''' Read as Integer, and copied as is by the LoadById and LoadByTableId fills.
      ''' </summary>
      Public ReadOnly Property PublishedVersion() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PublishedVersion)
        End Get
      End Property

      Public ReadOnly Property IsNewWorkflow() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsNewWorkflow)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Same 23 columns as the by-id wrapper, so Workflow_LoadByTableId must return IsDeleted and
    ''' PublishedVersion as well.
    ''' </summary>
    Private Class WorkflowLoadByTableId
      Inherits Provider.StoredProcedureWrapperBase
      Private _WorkFlowId As Integer
      Private _Name As Integer
      Private _UniqueText As Integer
      Private _ObjectTableId As Integer
      Private _FormBaseId As Integer
      Private _StartUpFormId As Integer
      Private _Description As Integer
      Private _AllowToStartManually As Integer
      Private _AllowToUseInEventManager As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _Published As Integer
      Private _PublishedBy As Integer
      Private _PublishedBy_Name As Integer
      Private _IsDeleted As Integer
      Private _UserNames As Integer
      Private _GroupNames As Integer
      Private _PublishedVersion As Integer
      Private _IsNewWorkflow As Integer

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _WorkFlowId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkFlowId")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _UniqueText = GartaNiaDB.SQLDataReader.GetOrdinal("UniqueText")
        _ObjectTableId = GartaNiaDB.SQLDataReader.GetOrdinal("ObjectTableId")
        _FormBaseId = GartaNiaDB.SQLDataReader.GetOrdinal("FormBaseId")
        _StartUpFormId = GartaNiaDB.SQLDataReader.GetOrdinal("StartUpFormId")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _AllowToStartManually = GartaNiaDB.SQLDataReader.GetOrdinal("AllowToStartManually")
        _AllowToUseInEventManager = GartaNiaDB.SQLDataReader.GetOrdinal("AllowToUseInEventManager")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
        _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
        _PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
        _IsDeleted = GartaNiaDB.SQLDataReader.GetOrdinal("IsDeleted")
        _UserNames = GartaNiaDB.SQLDataReader.GetOrdinal("UserNames")
        _GroupNames = GartaNiaDB.SQLDataReader.GetOrdinal("GroupNames")
        _PublishedVersion = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedVersion")
        _IsNewWorkflow = GartaNiaDB.SQLDataReader.GetOrdinal("IsNewWorkflow")
      End Sub

      Public ReadOnly Property WorkFlowId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_WorkFlowId)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property UniqueText() As String
        Get
          Return GartaNiaDB.GetString(_UniqueText)
        End Get
      End Property

      Public ReadOnly Property ObjectTableId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ObjectTableId)
        End Get
      End Property

      Public ReadOnly Property FormBaseId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FormBaseId)
        End Get
      End Property

      Public ReadOnly Property StartUpFormId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_StartUpFormId)
        End Get
      End Property

      Public ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property AllowToStartManually() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_AllowToStartManually)
        End Get
      End Property

      Public ReadOnly Property AllowToUseInEventManager() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_AllowToUseInEventManager)
        End Get
      End Property

      Public ReadOnly Property Created() As Date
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

      Public ReadOnly Property LastEdited() As Date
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

      Public ReadOnly Property Published() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Published)
        End Get
      End Property

      Public ReadOnly Property PublishedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PublishedBy)
        End Get
      End Property

      Public ReadOnly Property PublishedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_PublishedBy_Name)
        End Get
      End Property

      Public ReadOnly Property IsDeleted() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsDeleted)
        End Get
      End Property

      Public ReadOnly Property UserNames() As String
        Get
          Return GartaNiaDB.GetString(_UserNames)
        End Get
      End Property

      Public ReadOnly Property GroupNames() As String
        Get
          Return GartaNiaDB.GetString(_GroupNames)
        End Get
      End Property

      Public ReadOnly Property PublishedVersion() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PublishedVersion)
        End Get
      End Property

      Public ReadOnly Property IsNewWorkflow() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsNewWorkflow)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' 19 ordinals: the LoadAll set without UserNames and GroupNames, so the by-load-type procedure
    ''' does not have to return those two columns.
    ''' </summary>
    Private Class WorkflowLoadByLoadType
      Inherits Provider.StoredProcedureWrapperBase
      Private _WorkFlowId As Integer
      Private _Name As Integer
      Private _UniqueText As Integer
      Private _ObjectTableId As Integer
      Private _FormBaseId As Integer
      Private _StartUpFormId As Integer
      Private _Description As Integer
      Private _AllowToStartManually As Integer
      Private _AllowToUseInEventManager As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _Published As Integer
      Private _PublishedBy As Integer
      Private _PublishedBy_Name As Integer
      ''' <summary>
      ''' IsNewWorkflow is declared last here, after the PublishedBy fields, and is resolved last in
      ''' GetOrdinal.
      ''' </summary>
      Private _IsNewWorkflow As Integer

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _WorkFlowId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkFlowId")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _UniqueText = GartaNiaDB.SQLDataReader.GetOrdinal("UniqueText")
        _ObjectTableId = GartaNiaDB.SQLDataReader.GetOrdinal("ObjectTableId")
        _FormBaseId = GartaNiaDB.SQLDataReader.GetOrdinal("FormBaseId")
        _StartUpFormId = GartaNiaDB.SQLDataReader.GetOrdinal("StartUpFormId")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _AllowToStartManually = GartaNiaDB.SQLDataReader.GetOrdinal("AllowToStartManually")
        _AllowToUseInEventManager = GartaNiaDB.SQLDataReader.GetOrdinal("AllowToUseInEventManager")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
        _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
        _PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
        _IsNewWorkflow = GartaNiaDB.SQLDataReader.GetOrdinal("IsNewWorkflow")
      End Sub

      Public ReadOnly Property WorkFlowId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_WorkFlowId)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property UniqueText() As String
        Get
          Return GartaNiaDB.GetString(_UniqueText)
        End Get
      End Property

      Public ReadOnly Property ObjectTableId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ObjectTableId)
        End Get
      End Property

      Public ReadOnly Property FormBaseId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FormBaseId)
        End Get
      End Property

      Public ReadOnly Property StartUpFormId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_StartUpFormId)
        End Get
      End Property

      Public ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property AllowToStartManually() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_AllowToStartManually)
        End Get
      End Property

      Public ReadOnly Property AllowToUseInEventManager() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_AllowToUseInEventManager)
        End Get
      End Property

      Public ReadOnly Property Created() As Date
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

      Public ReadOnly Property LastEdited() As Date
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

      Public ReadOnly Property Published() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Published)
        End Get
      End Property

      Public ReadOnly Property PublishedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PublishedBy)
        End Get
      End Property

      Public ReadOnly Property PublishedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_PublishedBy_Name)
        End Get
      End Property

      Public ReadOnly Property IsNewWorkflow() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsNewWorkflow)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Three ordinals. The id column here is spelled WorkflowId, where most other queries in this
    ''' class use WorkFlowId.
    ''' </summary>
    Private Class WorkflowLoadByExternalPublishSiteId
      Inherits Provider.StoredProcedureWrapperBase
      Private _WorkflowId As Integer
      Private _Name As Integer
      Private _ObjectTableId As Integer

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _WorkflowId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowId")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _ObjectTableId = GartaNiaDB.SQLDataReader.GetOrdinal("ObjectTableId")
      End Sub

      Public ReadOnly Property WorkflowId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_WorkflowId)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property ObjectTableId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ObjectTableId)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Four ordinals: the three of the site wrapper plus ExternalSiteRelationType, read as Integer.
    ''' </summary>
    Private Class WorkflowLoadForExternalPublish
      Inherits Provider.StoredProcedureWrapperBase
      Private _WorkflowId As Integer
      Private _Name As Integer
      Private _ObjectTableId As Integer
      Private _ExternalSiteRelationType As Integer

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _WorkflowId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowId")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _ObjectTableId = GartaNiaDB.SQLDataReader.GetOrdinal("ObjectTableId")
        _ExternalSiteRelationType = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalSiteRelationType")
      End Sub

      Public ReadOnly Property WorkflowId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_WorkflowId)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property ObjectTableId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ObjectTableId)
        End Get
      End Property

      Public ReadOnly Property ExternalSiteRelationType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ExternalSiteRelationType)
        End Get
      End Property
    End Class
    ''' <summary>
    ''' Two ordinals only. There is no table column, which is why LoadByTableIdListIDs sets TableId
    ''' itself from its argument.
    ''' </summary>
    Private Class WorkflowLoadByTableIdListIDs
      Inherits Provider.StoredProcedureWrapperBase
      Private _WorkFlowId As Integer
      Private _Name As Integer

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _WorkFlowId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkFlowId")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
      End Sub

      Public ReadOnly Property WorkFlowId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_WorkFlowId)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

    End Class
  End Class
End Namespace
