' Writes log entries to SQL Server through stored procedures and reads them back as
' Fundamentals.Model.Log.LogEntry objects. On the write side, Save fans a multi-record entry out
' into one SaveLog call per record. Update, Cleanup and AddEntryDataToExistingLog each run a
' single procedure on a short-lived connection that is closed in Finally. Each read follows the
' same three steps: a private _DR function opens a connection and returns a SqlDataReader created
' with CommandBehavior.CloseConnection; a nested wrapper class looks up column positions and
' exposes typed properties; and a FillProperties overload copies each row into a LogEntry. Closing
' the wrapper in the public method's Finally also releases the connection.
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
    ''' <summary>
    ''' Database-backed override of the log provider; each public override runs exactly one stored
    ''' procedure, named in its SqlCommand, and every connection is built from the provider handed
    ''' to the constructor.
    ''' </summary>
    Public Class LogEntry
        Inherits Fundamentals.Model.Providers.Log.LogEntry

        ''' <summary>
        ''' The constructor accepts only this namespace's Provider, which is what lets
        ''' DatabaseProvider cast the inherited, more general Provider property back to it.
        ''' </summary>
        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Typed view of the inherited Provider property, giving access to the connection strings,
        ''' timeouts and UserId used below; CType raises InvalidCastException if the stored provider
        ''' is of another type.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property

        ''' <summary>
        ''' Two shapes of input. When RecordIdList holds text, the entry is written once per listed
        ''' record id and 0 is returned. Otherwise a single row is written for RecordId and the
        ''' procedure's return value is passed back. Every other field is shared by all rows written
        ''' from one call.
        ''' </summary>
        Public Overrides Function Save(ByVal logEntry As Fundamentals.Model.Log.LogEntry) As Integer
            If Not (String.IsNullOrEmpty(logEntry.RecordIdList)) Then
                ' Leading and trailing semicolons are trimmed before splitting, so ";12;15;"
                ' yields the ids 12 and 15. An empty middle piece, as in "12;;15", is skipped; a
                ' non-numeric piece throws.
                Dim recordIdsArray() As String = logEntry.RecordIdList.Trim(";").Split(";")
                ' EntryData is split the same way and paired with the record ids by position, so
                ' the nth id receives the nth data piece; EntryData must have at least as many
                ' pieces as RecordIdList, or the indexing below throws.
                Dim entryDataArray() As String = logEntry.EntryData.Trim(";").Split(";")
                For index As Integer = 0 To recordIdsArray.Length - 1
                    ' The index still advances past a skipped empty id, so its data piece is
                    ' dropped with it: ids "12;;15" with data "a;b;c" save 12 with "a" and 15 with
                    ' "c", and "b" is never written.
                    If recordIdsArray(index) = "" Then Continue For
                    ' Each record goes through its own SaveLog call and its own connection, so if
                    ' one call throws, the loop stops and the calls already made have already run
                    ' against the database.
                    SaveLog(CInt(recordIdsArray(index)), logEntry.TableId, logEntry.ActionId,
                            logEntry.PerformedBy,
                            entryDataArray(index), logEntry.SendToContactIdList,
                            logEntry.FileId, logEntry.LogEntryId)
                Next
                ' The per-record values returned by SaveLog are not collected; callers of the
                ' multi-record form always receive 0, whatever was written.
                Return 0
            Else
                ' Single-record form: the result is the integer the LogEntry_Save procedure
                ' returns.
                Return SaveLog(logEntry.RecordId, logEntry.TableId, logEntry.ActionId, logEntry.PerformedBy,
                               logEntry.EntryData, logEntry.SendToContactIdList, logEntry.FileId,
                               logEntry.LogEntryId)
            End If
        End Function

        ''' <summary>
        ''' Runs LogEntry_Save once for one record and returns the procedure's RETURN value. It is
        ''' used by both branches of Save. No exception is caught here, so any database failure
        ''' reaches the caller; Finally only makes sure the connection is closed.
        ''' </summary>
        Private Function SaveLog(ByVal recordId As Integer, ByVal tableId As Integer, ByVal actionId As Integer,
                                 ByVal performedBy As Integer, ByVal entryData As String,
                                 ByVal sendToContactIdList As String, ByVal fileId As Integer,
                                 ByVal logEntryId As Integer) As Integer
            ' Stays 0 only if execution never reaches the read of @ReturnId, which in practice
            ' means an exception, and that exception propagates anyway.
            Dim result As Integer = 0
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("LogEntry_Save", connection)
            Try
                command.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
                command.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
                command.Parameters.Add("@ActionId", SqlDbType.Int).Value = actionId
                command.Parameters.Add("@PerformedBy", SqlDbType.Int).Value = performedBy
                ' A size of -1 declares nvarchar(max), so entry data of any length is passed
                ' whole.
                command.Parameters.Add("@EntryData", SqlDbType.NVarChar, -1).Value = entryData
                ' Declared as nvarchar(1000), unlike the unbounded EntryData parameter above.
                command.Parameters.Add("@SendToContactIdList", SqlDbType.NVarChar, 1000).Value = sendToContactIdList
                command.Parameters.Add("@EntryDataId", SqlDbType.Int).Direction = ParameterDirection.Output
                command.Parameters.Add("@FileId", SqlDbType.Int).Value = fileId
                command.Parameters.Add("@LogEntryId", SqlDbType.Int).Value = logEntryId
                ' ParameterDirection.ReturnValue binds the procedure's RETURN status rather than a
                ' result-set column; its Value is filled in only once ExecuteNonQuery has
                ' completed.
                command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                ' With StoredProcedure, the command text is executed as a procedure name and the
                ' parameters above are bound by their names, so the order in which they are added
                ' does not matter.
                command.CommandType = CommandType.StoredProcedure
                ' Opening happens after every parameter has been set up, so a failure while
                ' building the command never leaves an open connection behind.
                connection.Open()
                command.ExecuteNonQuery()
                System.Convert.ToInt32(command.Parameters("@EntryDataId").Value)
                ' Read only after ExecuteNonQuery, because output and return parameters are
                ' populated when execution finishes.
                result = CType(command.Parameters("@ReturnId").Value, Integer)
            Finally
                ' If Open itself failed, the state is not Open and nothing is closed; the original
                ' exception continues to the caller either way.
                If (connection.State = ConnectionState.Open) Then
                    connection.Close()
                End If
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Replaces the data text stored under an existing entry-data id through LogEntry_Update.
        ''' Nothing is returned and no exception is caught, so failures surface to the caller, while
        ''' Finally still closes the connection.
        ''' </summary>
        Public Overrides Sub Update(ByVal entryDataId As Integer, ByVal entryData As String)
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("LogEntry_Update", connection)
            Try
                command.Parameters.Add("@EntryDataId", SqlDbType.Int).Value = entryDataId
                command.Parameters.Add("@EntryData", SqlDbType.NVarChar, -1).Value = entryData
                command.CommandType = CommandType.StoredProcedure
                connection.Open()
                command.ExecuteNonQuery()
            Finally
                If (connection.State = ConnectionState.Open) Then
                    connection.Close()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Runs LogEntry_Cleanup, which takes no inputs, and returns its RETURN value. A failure
        ''' propagates to the caller, and Finally closes the connection in either case.
        ''' </summary>
        Public Overrides Function Cleanup() As Integer
            ' Only assigned after a successful execution; an exception leaves this method before
            ' result is ever returned.
            Dim result As Integer
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("LogEntry_Cleanup", connection)
            Try
                command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                command.CommandType = CommandType.StoredProcedure
                connection.Open()
                command.ExecuteNonQuery()
                result = CType(command.Parameters("@ReturnId").Value, Integer)
            Finally
                If (connection.State = ConnectionState.Open) Then
                    connection.Close()
                End If
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Appends another data text to a log entry that already exists and returns the procedure's
        ''' RETURN value. This is the only write method here that catches its own errors: a failure
        ''' is logged and 0 is returned, so callers must treat 0 as "nothing was added".
        ''' </summary>
        Public Overrides Function AddEntryDataToExistingLog(logEntryId As Integer, entryData As String) As Integer
            ' Starts at 0 so that the catch path below returns 0.
            Dim result As Integer = 0
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("LogEntry_AddEntryDataToExistingLog", connection)
            Try
                command.Parameters.Add("@LogEntryId", SqlDbType.Int).Value = logEntryId
                command.Parameters.Add("@EntryData", SqlDbType.NVarChar, -1).Value = entryData
                ' Although its name reads like an id parameter, this is the ReturnValue slot, so
                ' it carries whatever the procedure RETURNs.
                command.Parameters.Add("@LogEntryDataId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                command.CommandType = CommandType.StoredProcedure
                connection.Open()
                command.ExecuteNonQuery()
                result = CType(command.Parameters("@LogEntryDataId").Value, Integer)
            Catch ex As Exception
                ' Catches every exception, reports it through LogException.LogFromServer together
                ' with the log entry id and the full exception text, and does not rethrow, so
                ' execution falls through to Return with result still 0.
                Fundamentals.Model.Log.LogException.LogFromServer(DatabaseProvider,
                                                                  String.Format(
                                                                      "Error in DB provider of LogEntry.AddEntryDataToExistingLog LogEntryId: {0}",
                                                                      logEntryId.ToString()) & vbNewLine & ex.ToString, True)
            Finally
                If (connection.State = ConnectionState.Open) Then
                    connection.Close()
                End If
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Runs the general log search and turns every returned row into a LogEntry bound to this
        ''' provider. If the search throws inside LogEntryLoadLog_DR, dr stays Nothing and the
        ''' exception propagates, having already closed its own connection there.
        ''' </summary>
        Public Overrides Function LoadLog(ByVal searchQuery As Fundamentals.Model.Log.SearchQuery) As  _
            GartaNiaObjectList(Of Fundamentals.Model.Log.LogEntry)
            Dim result As New GartaNiaObjectList(Of Fundamentals.Model.Log.LogEntry)
            Dim dr As LogEntryLoadLog = Nothing
            Try
                ' The wrapper takes ownership of the open reader; from here on, closing dr is what
                ' releases the database connection.
                dr = New LogEntryLoadLog(LogEntryLoadLog_DR(searchQuery))
                ' Read advances one row per pass; the wrapper's typed properties return values
                ' from whichever row is current.
                While dr.Read()
                    ' Each entry gets this provider, so it works against the same database as the
                    ' code that loaded it.
                    Dim objectData As New Fundamentals.Model.Log.LogEntry(DatabaseProvider)
                    If Not (objectData Is Nothing) Then
                        ' VB chooses the FillProperties overload at compile time from dr's
                        ' declared type (LogEntryLoadLog here), which fixes which columns are
                        ' copied.
                        FillProperties(objectData, dr)
                        result.Add(objectData)
                    End If
                End While
            Finally
                ' Closing the wrapper closes the reader, and because the reader was opened with
                ' CommandBehavior.CloseConnection, that also closes the connection opened in
                ' LogEntryLoadLog_DR.
                If Not (dr Is Nothing) Then
                    dr.Close()
                End If
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Builds and executes the search. The connection opened here travels with the returned
        ''' reader and closes when the reader does; only a failing search closes it here.
        ''' </summary>
        Private Function LogEntryLoadLog_DR(ByVal searchQuery As Fundamentals.Model.Log.SearchQuery) As SqlDataReader
            ' This search uses the provider's ConnectionStringWithDecupleTimeOut and its heavy
            ' command timeout, whereas every other procedure in this class uses the plain
            ' ConnectionString with the default timeout.
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionStringWithDecupleTimeOut)
            Dim command As New SqlCommand("LogEntry_LoadLog_General", connection)
            command.CommandTimeout = DatabaseProvider.HeavySqlCommandTimeoutSeconds
            ' Both bounds are relabelled as Local regardless of their current Kind, so the
            ' ToUniversalTime calls below always apply the machine's local offset; a value already
            ' marked Utc is shifted too, not passed through unchanged.
            searchQuery.StartDate = Date.SpecifyKind(searchQuery.StartDate, DateTimeKind.Local)
            searchQuery.FinishDate = Date.SpecifyKind(searchQuery.FinishDate, DateTimeKind.Local)
            command.Parameters.Add("@recordId", SqlDbType.Int).Value = searchQuery.RecordId
            command.Parameters.Add("@tableId", SqlDbType.Int).Value = searchQuery.TableId
            command.Parameters.Add("@userIdList", SqlDbType.NVarChar, 500).Value = searchQuery.UserIdString
            command.Parameters.Add("@actionIdList", SqlDbType.NVarChar, 500).Value = searchQuery.ActionIdString
            command.Parameters.Add("@tableIdList", SqlDbType.NVarChar, 500).Value = searchQuery.TableIdString
            ' The date range is sent in UTC: with the server process at UTC+2, a StartDate of
            ' 09:00 local goes to the procedure as 07:00.
            command.Parameters.Add("@startDate", SqlDbType.DateTime).Value = searchQuery.StartDate.ToUniversalTime()
            command.Parameters.Add("@finishDate", SqlDbType.DateTime).Value = searchQuery.FinishDate.ToUniversalTime()
            command.Parameters.Add("@referenceRecordId", SqlDbType.Int).Value = searchQuery.ReferenceRecordId
            ' Paging is handled by the procedure; ItemsPerPage and PageIndex are passed through as
            ' given, and the rows that come back are only the requested page.
            command.Parameters.Add("@itemsPerPage", SqlDbType.Int).Value = searchQuery.ItemsPerPage
            command.Parameters.Add("@pageIndex", SqlDbType.Int).Value = searchQuery.PageIndex
            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Try
                Return command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                connection.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Copies one row of the general search into objectData. Besides the plain column copies,
        ''' it performs a user lookup for every row, resolves one special item name through
        ''' Label.GetLabel, and turns the UserExists flag into a boolean.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Fundamentals.Model.Log.LogEntry, ByVal dr As LogEntryLoadLog)
            objectData.LogEntryId = dr.LogEntryId
            objectData.RecordId = dr.RecordId
            objectData.TableId = CType(dr.TableId, Enums.TableId)
            objectData.ActionId = CType(dr.ActionId, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType)
            objectData.ActionDate = dr.ActionDate
            objectData.PerformedBy = dr.PerformedBy
            objectData.PerformedBy_Name = dr.PerformedBy_Name
            ' UserInformation.LoadById is called once per row, given both the id and the name read
            ' from the row, so a page of N rows makes N lookups.
            objectData.PerformedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.PerformedBy,
                                                                                dr.PerformedBy_Name).DisplayName
            objectData.ItemName = dr.ItemName
            ' Only when TableId is General and the name equals "@General_GeneralArchive" is
            ' ItemName swapped for its label; both sides are lowercased, so
            ' "@general_generalarchive" matches as well, while any other General item name is kept
            ' as stored.
            If objectData.TableId = Enums.TableId.General AndAlso
               objectData.ItemName.ToLower = "@General_GeneralArchive".ToLower Then
                objectData.ItemName = Label.GetLabel(objectData.ItemName, DatabaseProvider)
            End If
            objectData.EntryData = dr.Data
            ' Only a UserExists value of exactly 0 marks the performer as unavailable; any other
            ' value counts as the user existing.
            objectData.PerformedByIsUnavailable = (dr.UserExists = 0)
            ' RecordsCount is read from every row and copied onto each entry, so every entry in a
            ' page carries its own copy of the value.
            objectData.RecordsCount = dr.RecordsCount
            objectData.ItemNumber = dr.ItemNumber
            objectData.ContactId = dr.ContactId
            objectData.ContactName = dr.Contact_DisplayName
            objectData.ContactRecordId = dr.ContactRecordId
            objectData.ContactTableId = dr.ContactTableId
        End Sub

        ''' <summary>
        ''' Loads the entries for one subscription on behalf of the provider's current user, with
        ''' loadOwnRecords passed on to the procedure. It follows the same read, fill and close
        ''' pattern as LoadLog, using the LogEntryLoadByObject column set.
        ''' </summary>
        Public Overrides Function LoadBySubscriptionId(ByVal subscriptionId As Integer,
                                                       ByVal loadOwnRecords As Boolean) As  _
            GartaNiaObjectList(Of Fundamentals.Model.Log.LogEntry)
            Dim result As New GartaNiaObjectList(Of Fundamentals.Model.Log.LogEntry)
            Dim dr As LogEntryLoadByObject = Nothing
            Try
                dr = New LogEntryLoadByObject(LogEntryLoadByObject_DR(subscriptionId, loadOwnRecords))
                While dr.Read()
                    Dim objectData As New Fundamentals.Model.Log.LogEntry(DatabaseProvider)
                    If Not (objectData Is Nothing) Then
                        FillProperties(objectData, dr)
                        result.Add(objectData)
                    End If
                End While
            Finally
                If Not (dr Is Nothing) Then
                    dr.Close()
                End If
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Opens its own connection and hands it off with the returned reader; if ExecuteReader
        ''' throws, the connection is closed here and the error is rethrown.
        ''' </summary>
        Private Function LogEntryLoadByObject_DR(ByVal subscriptionId As Integer, ByVal loadOwnRecords As Boolean) _
            As SqlDataReader
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("LogEntry_LoadBySubscriptionId", connection)
            command.Parameters.Add("@subscriptionId", SqlDbType.Int).Value = subscriptionId
            ' The user comes from the provider rather than from a parameter, so the same
            ' subscription id can return different rows for different signed-in users.
            command.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
            ' Sent as a SQL bit: True becomes 1 and False becomes 0.
            command.Parameters.Add("@loadOwnRecords", SqlDbType.Bit).Value = loadOwnRecords
            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Try
                Return command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                connection.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Copies a subscription row. Unlike the general-search overload, ItemName is taken as
        ''' stored with no label substitution, and no RecordsCount or contact record/table ids are
        ''' set; it adds the IsNewSubscribedItem flag instead.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Fundamentals.Model.Log.LogEntry, ByVal dr As LogEntryLoadByObject)
            objectData.LogEntryId = dr.LogEntryId
            objectData.RecordId = dr.RecordId
            objectData.TableId = CType(dr.TableId, Enums.TableId)
            objectData.ActionId = CType(dr.ActionId, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType)
            objectData.ActionDate = dr.ActionDate
            objectData.PerformedBy = dr.PerformedBy
            objectData.PerformedBy_Name = dr.PerformedBy_Name
            ' Display names are resolved per row, just as in the general search.
            objectData.PerformedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.PerformedBy,
                                                                                dr.PerformedBy_Name).DisplayName
            objectData.ItemName = dr.ItemName
            objectData.EntryData = dr.Data
            objectData.PerformedByIsUnavailable = (dr.UserExists = 0)
            objectData.ItemNumber = dr.ItemNumber
            objectData.ContactId = dr.ContactId
            objectData.ContactName = dr.Contact_DisplayName
            ' Any non-zero value from the column makes IsNewSubscribedItem True; only 0 makes it
            ' False.
            objectData.IsNewSubscribedItem = (dr.IsNewSubscribedItem <> 0)
        End Sub

        ''' <summary>
        ''' Loads the entries returned by LogEntry_LoadUnsent for one subscription user, using a
        ''' lighter column set that has no performer lookup and no entry data.
        ''' </summary>
        Public Overrides Function LoadUnsent(ByVal subscriptionUserId As Integer) As  _
            GartaNiaObjectList(Of Fundamentals.Model.Log.LogEntry)
            Dim result As New GartaNiaObjectList(Of Fundamentals.Model.Log.LogEntry)
            Dim dr As LogEntryLoadUnsent = Nothing
            Try
                dr = New LogEntryLoadUnsent(LogEntryLoadUnsent_DR(subscriptionUserId))
                While dr.Read()
                    Dim objectData As New Fundamentals.Model.Log.LogEntry(DatabaseProvider)
                    If Not (objectData Is Nothing) Then
                        FillProperties(objectData, dr)
                        result.Add(objectData)
                    End If
                End While
            Finally
                If Not (dr Is Nothing) Then
                    dr.Close()
                End If
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Same ownership pattern as the other _DR helpers: the connection leaves with the reader,
        ''' or is closed here if ExecuteReader fails.
        ''' </summary>
        Private Function LogEntryLoadUnsent_DR(ByVal subscriptionUserId As Integer) As SqlDataReader
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("LogEntry_LoadUnsent", connection)
            command.Parameters.Add("@subscriptionUserId", SqlDbType.Int).Value = subscriptionUserId
            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Try
                Return command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                connection.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Fills only the fields the unsent-entries procedure supplies; EntryData,
        ''' PerformedByIsUnavailable and contact fields are not set here.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Fundamentals.Model.Log.LogEntry, ByVal dr As LogEntryLoadUnsent)
            objectData.LogEntryId = dr.LogEntryId
            objectData.RecordId = dr.RecordId
            objectData.TableId = CType(dr.TableId, Enums.TableId)
            objectData.ActionId = CType(dr.ActionId, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType)
            objectData.ActionDate = dr.ActionDate
            ' For General rows, every ItemName is passed through Label.GetLabel, unlike the
            ' general search, which does this only for the single archive name.
            If objectData.TableId = Enums.TableId.General Then
                objectData.ItemName = Label.GetLabel(dr.ItemName, DatabaseProvider)
            Else
                objectData.ItemName = dr.ItemName
            End If
            objectData.ItemNumber = dr.ItemNumber
            objectData.PerformedBy = dr.PerformedBy
            ' The display name is taken directly from the UserName column, so this path makes no
            ' per-row UserInformation lookup.
            objectData.PerformedBy_DisplayName = dr.UserName
        End Sub

        ''' <summary>
        ''' Returns the first entry matching record, table and action. The result is never Nothing:
        ''' when no row matches, the caller gets a freshly constructed LogEntry carrying only the
        ''' provider and default field values.
        ''' </summary>
        Public Overrides Function LoadEntryByRecordId(ByVal recordId As Integer, ByVal tableId As Enums.TableId,
                                                      ByVal actionId As _
                                                          Fundamentals.Model.Log.LogEntry.ActionType) As  _
            Fundamentals.Model.Log.LogEntry
            Dim result As Fundamentals.Model.Log.LogEntry
            Dim dr As GetLogEntryById = Nothing
            Try
                dr = New GetLogEntryById(LoadEntryByRecordId_DR(recordId, tableId, actionId))
                ' This default instance is what is returned when the procedure yields no rows.
                result = New Fundamentals.Model.Log.LogEntry(DatabaseProvider)
                ' Only the first row is read; any further rows the procedure returns are ignored
                ' and closed along with the reader.
                If dr.Read Then
                    result = New Fundamentals.Model.Log.LogEntry(DatabaseProvider)
                    FillProperties(result, dr)
                End If
            Finally
                If Not (dr Is Nothing) Then
                    dr.Close()
                End If
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Like LoadEntryByRecordId, but without an action filter and scoped to the provider's
        ''' current user. It shares the GetLogEntryById wrapper, so both procedures must return the
        ''' same columns, and it likewise returns a default LogEntry rather than Nothing when no row
        ''' matches.
        ''' </summary>
        Public Overrides Function LoadEntryByRecordIdAndUserId(ByVal recordId As Integer,
                                                               ByVal tableId As Enums.TableId) As  _
            Fundamentals.Model.Log.LogEntry
            Dim result As Fundamentals.Model.Log.LogEntry
            Dim dr As GetLogEntryById = Nothing
            Try
                dr = New GetLogEntryById(LoadEntryByRecordAndIdUserId_DR(recordId, tableId))
                result = New Fundamentals.Model.Log.LogEntry(DatabaseProvider)
                If dr.Read Then
                    result = New Fundamentals.Model.Log.LogEntry(DatabaseProvider)
                    FillProperties(result, dr)
                End If
            Finally
                If Not (dr Is Nothing) Then
                    dr.Close()
                End If
            End Try
            Return result
        End Function

        ''' <summary>
        ''' The enum arguments are converted to their underlying integers with CInt, because the
        ''' procedure's parameters are declared as int.
        ''' </summary>
        Private Function LoadEntryByRecordId_DR(ByVal recordId As Integer, ByVal tableId As Enums.TableId,
                                                ByVal actionId As Fundamentals.Model.Log.LogEntry.ActionType) _
            As SqlDataReader
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("LogEntry_LoadEntryByRecordId", connection)
            command.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
            command.Parameters.Add("@TableId", SqlDbType.Int).Value = CInt(tableId)
            command.Parameters.Add("@ActionId", SqlDbType.Int).Value = CInt(actionId)
            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Try
                Return command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                connection.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' The user id is not a parameter; it is read from the inherited Provider's UserId at the
        ''' moment the call is made.
        ''' </summary>
        Private Function LoadEntryByRecordAndIdUserId_DR(ByVal recordId As Integer,
                                                         ByVal tableId As Enums.TableId) As SqlDataReader
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("LogEntry_LoadEntryByRecordIdAndUserId", connection)
            command.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
            command.Parameters.Add("@TableId", SqlDbType.Int).Value = CInt(tableId)
            command.Parameters.Add("@UserId", SqlDbType.Int).Value = Provider.UserId
            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Try
                Return command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                connection.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Shared by both single-entry loaders, which is why both procedures must return the
        ''' GetLogEntryById columns. Only identity, action, performer, item and data fields are
        ''' copied.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Fundamentals.Model.Log.LogEntry, ByVal dr As GetLogEntryById)
            objectData.LogEntryId = dr.LogEntryId
            objectData.RecordId = dr.RecordId
            objectData.TableId = CType(dr.TableId, Enums.TableId)
            objectData.ActionId = CType(dr.ActionId, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType)
            objectData.ActionDate = dr.ActionDate
            objectData.PerformedBy = dr.PerformedBy
            objectData.PerformedBy_Name = dr.PerformedBy_Name
            ' Even a single-entry load performs a UserInformation lookup for the display name.
            objectData.PerformedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.PerformedBy,
                                                                                dr.PerformedBy_Name).DisplayName
            objectData.ItemName = dr.ItemName
            objectData.ItemNumber = dr.ItemNumber
            objectData.EntryData = dr.Data
        End Sub

        ''' <summary>
        ''' Loads the entries that LogEntry_LoadNextLogEntries returns for a given log entry id, in
        ''' the order the procedure returns them, using the same read, fill and close pattern as the
        ''' other list loaders.
        ''' </summary>
        Public Overrides Function LoadNextLogEntries(ByVal currentLogEntryId As Integer) As  _
            GartaNiaObjectList(Of Fundamentals.Model.Log.LogEntry)
            Dim result As New GartaNiaObjectList(Of Fundamentals.Model.Log.LogEntry)
            Dim dr As LogEntryLoadNextLogEntries = Nothing
            Try
                dr = New LogEntryLoadNextLogEntries(LogEntryLoadNextLogEntries_DR(currentLogEntryId))
                While dr.Read()
                    Dim objectData As New Fundamentals.Model.Log.LogEntry(DatabaseProvider)
                    If Not (objectData Is Nothing) Then
                        FillProperties(objectData, dr)
                        result.Add(objectData)
                    End If
                End While
            Finally
                If Not (dr Is Nothing) Then
                    dr.Close()
                End If
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Copies the same fields as the GetLogEntryById overload; it needs to be a separate
        ''' overload only because the reader wrapper is a different type.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Fundamentals.Model.Log.LogEntry,
                                   ByVal dr As LogEntryLoadNextLogEntries)
            objectData.LogEntryId = dr.LogEntryId
            objectData.RecordId = dr.RecordId
            objectData.TableId = CType(dr.TableId, Enums.TableId)
            objectData.ActionId = CType(dr.ActionId, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType)
            objectData.ActionDate = dr.ActionDate
            objectData.PerformedBy = dr.PerformedBy
            objectData.PerformedBy_Name = dr.PerformedBy_Name
            objectData.PerformedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.PerformedBy,
                                                                                dr.PerformedBy_Name).DisplayName
            objectData.ItemName = dr.ItemName
            objectData.ItemNumber = dr.ItemNumber
            objectData.EntryData = dr.Data
        End Sub

        ''' <summary>
        ''' The only input is the current log entry id; which entries count as "next" is decided
        ''' entirely by the procedure.
        ''' </summary>
        Private Function LogEntryLoadNextLogEntries_DR(ByVal currentLogEntryId As Integer) As SqlDataReader
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("LogEntry_LoadNextLogEntries", connection)
            command.Parameters.Add("@currentLogEntryId", SqlDbType.Int).Value = currentLogEntryId
            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Try
                Return command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                connection.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Typed reader over the result of LogEntry_LoadLog_General. Each property reads the named
        ''' column from the current row of the wrapped reader, and FillProperties(…,
        ''' LogEntryLoadLog) consumes it.
        ''' </summary>
        Private Class LogEntryLoadLog
            Inherits Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' These fields hold column positions in the result set, not column values; they are
            ''' filled in by GetOrdinal.
            ''' </summary>
            Private _LogEntryId As Integer
            Private _RecordId As Integer
            Private _TableId As Integer
            Private _ActionId As Integer
            Private _ActionDate As Integer
            Private _PerformedBy As Integer
            Private _PerformedBy_Name As Integer
            Private _ItemName As Integer
            Private _Data As Integer
            Private _UserExists As Integer
            Private _ItemNumber As Integer
            Private _RecordsCount As Integer
            Private _ContactId As Integer
            Private _Contact_DisplayName As Integer
            Private _ContactRecordId As Integer
            Private _ContactTableId As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Each column position is looked up by name once here, so that the property getters
            ''' read by position; the names must match exactly the columns the procedure returns.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _LogEntryId = GartaNiaDB.SQLDataReader.GetOrdinal("LogEntryId")
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _ActionId = GartaNiaDB.SQLDataReader.GetOrdinal("ActionId")
                _ActionDate = GartaNiaDB.SQLDataReader.GetOrdinal("ActionDate")
                _PerformedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PerformedBy")
                _PerformedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PerformedBy_Name")
                _ItemName = GartaNiaDB.SQLDataReader.GetOrdinal("ItemName")
                _Data = GartaNiaDB.SQLDataReader.GetOrdinal("Data")
                _UserExists = GartaNiaDB.SQLDataReader.GetOrdinal("UserExists")
                _ItemNumber = GartaNiaDB.SQLDataReader.GetOrdinal("ItemNumber")
                _RecordsCount = GartaNiaDB.SQLDataReader.GetOrdinal("RecordsCount")
                _ContactId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactId")
                _Contact_DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("Contact_DisplayName")
                _ContactRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactRecordId")
                _ContactTableId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactTableId")
            End Sub

            ''' <summary>
            ''' Returns the value from whichever row the last Read moved to, so it is only
            ''' meaningful between a successful Read and Close.
            ''' </summary>
            Public ReadOnly Property LogEntryId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LogEntryId)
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

            Public ReadOnly Property ActionId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ActionId)
                End Get
            End Property

            ''' <summary>
            ''' Read through GetDateTime; any conversion to local time is left to the code that
            ''' consumes the value.
            ''' </summary>
            Public ReadOnly Property ActionDate() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_ActionDate)
                End Get
            End Property

            Public ReadOnly Property PerformedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PerformedBy)
                End Get
            End Property

            Public ReadOnly Property PerformedBy_Name() As String
                Get
                    Return GartaNiaDB.GetString(_PerformedBy_Name)
                End Get
            End Property

            Public ReadOnly Property ItemName() As String
                Get
                    Return GartaNiaDB.GetString(_ItemName)
                End Get
            End Property

            Public ReadOnly Property Data() As String
                Get
                    Return GartaNiaDB.GetString(_Data)
                End Get
            End Property

            ''' <summary>
            ''' Exposed as a raw integer; FillProperties turns it into PerformedByIsUnavailable by
            ''' comparing it with 0.
            ''' </summary>
            Public ReadOnly Property UserExists() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_UserExists)
                End Get
            End Property

            ''' <summary>
            ''' Read as text, not as a number, and passed to LogEntry.ItemNumber as a string.
            ''' </summary>
            Public ReadOnly Property ItemNumber() As String
                Get
                    Return GartaNiaDB.GetString(_ItemNumber)
                End Get
            End Property

            ''' <summary>
            ''' Read from each row individually; FillProperties copies it onto every entry.
            ''' </summary>
            Public ReadOnly Property RecordsCount() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordsCount)
                End Get
            End Property

            Public ReadOnly Property ContactId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContactId)
                End Get
            End Property

            Public ReadOnly Property Contact_DisplayName() As String
                Get
                    Return GartaNiaDB.GetString(_Contact_DisplayName)
                End Get
            End Property

            Public ReadOnly Property ContactRecordId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContactRecordId)
                End Get
            End Property

            ''' <summary>
            ''' Read alongside ContactRecordId so that FillProperties can copy both onto the entry.
            ''' </summary>
            Public ReadOnly Property ContactTableId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContactTableId)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Typed reader over the result of LogEntry_LoadBySubscriptionId. Compared with the general
        ''' search, it adds FileId, RowNumber and IsNewSubscribedItem and has no RecordsCount or
        ''' contact record/table ids.
        ''' </summary>
        Private Class LogEntryLoadByObject
            Inherits Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' As in the other wrappers, these are column positions set by GetOrdinal, not row
            ''' values.
            ''' </summary>
            Private _LogEntryId As Integer
            Private _RecordId As Integer
            Private _TableId As Integer
            Private _ActionId As Integer
            Private _ActionDate As Integer
            Private _PerformedBy As Integer
            Private _PerformedBy_Name As Integer
            Private _ItemName As Integer
            Private _ItemNumber As Integer
            Private _FileId As Integer
            Private _Data As Integer
            Private _ContactId As Integer
            Private _Contact_DisplayName As Integer
            Private _UserExists As Integer
            Private _RowNumber As Integer
            Private _IsNewSubscribedItem As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' The lookup names here must match the columns of LogEntry_LoadBySubscriptionId,
            ''' including RowNumber and IsNewSubscribedItem.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _LogEntryId = GartaNiaDB.SQLDataReader.GetOrdinal("LogEntryId")
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _ActionId = GartaNiaDB.SQLDataReader.GetOrdinal("ActionId")
                _ActionDate = GartaNiaDB.SQLDataReader.GetOrdinal("ActionDate")
                _PerformedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PerformedBy")
                _PerformedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PerformedBy_Name")
                _ItemName = GartaNiaDB.SQLDataReader.GetOrdinal("ItemName")
                _ItemNumber = GartaNiaDB.SQLDataReader.GetOrdinal("ItemNumber")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _Data = GartaNiaDB.SQLDataReader.GetOrdinal("Data")
                _ContactId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactId")
                _Contact_DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("Contact_DisplayName")
                _UserExists = GartaNiaDB.SQLDataReader.GetOrdinal("UserExists")
                _RowNumber = GartaNiaDB.SQLDataReader.GetOrdinal("RowNumber")
                _IsNewSubscribedItem = GartaNiaDB.SQLDataReader.GetOrdinal("IsNewSubscribedItem")
            End Sub

            Public ReadOnly Property LogEntryId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LogEntryId)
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

            Public ReadOnly Property ActionId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ActionId)
                End Get
            End Property

            Public ReadOnly Property ActionDate() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_ActionDate)
                End Get
            End Property

            Public ReadOnly Property PerformedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PerformedBy)
                End Get
            End Property

            Public ReadOnly Property PerformedBy_Name() As String
                Get
                    Return GartaNiaDB.GetString(_PerformedBy_Name)
                End Get
            End Property

            Public ReadOnly Property ItemName() As String
                Get
                    Return GartaNiaDB.GetString(_ItemName)
                End Get
            End Property

            Public ReadOnly Property ItemNumber() As String
                Get
                    Return GartaNiaDB.GetString(_ItemNumber)
                End Get
            End Property

            Public ReadOnly Property FileId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property Data() As String
                Get
                    Return GartaNiaDB.GetString(_Data)
                End Get
            End Property

            Public ReadOnly Property ContactId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContactId)
                End Get
            End Property

            Public ReadOnly Property Contact_DisplayName() As String
                Get
                    Return GartaNiaDB.GetString(_Contact_DisplayName)
                End Get
            End Property

            Public ReadOnly Property UserExists() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_UserExists)
                End Get
            End Property

            ''' <summary>
            ''' The only column read as Long, through GetLong, rather than as Integer.
            ''' </summary>
            Public ReadOnly Property RowNumber() As Long
                Get
                    Return GartaNiaDB.GetLong(_RowNumber)
                End Get
            End Property

            ''' <summary>
            ''' Exposed as an integer; FillProperties treats any non-zero value as True.
            ''' </summary>
            Public ReadOnly Property IsNewSubscribedItem() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsNewSubscribedItem)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Typed reader over the result of LogEntry_LoadUnsent, covering only the nine columns
        ''' needed to list unsent entries, with UserName in place of a performer lookup.
        ''' </summary>
        Private Class LogEntryLoadUnsent
            Inherits Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Column positions set by GetOrdinal; GetInteger and GetString use them to read the
            ''' current row.
            ''' </summary>
            Private _LogEntryId As Integer
            Private _RecordId As Integer
            Private _TableId As Integer
            Private _ActionId As Integer
            Private _ActionDate As Integer
            Private _ItemName As Integer
            Private _ItemNumber As Integer
            Private _PerformedBy As Integer
            Private _UserName As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' The names must match the columns of LogEntry_LoadUnsent, including UserName, which
            ''' FillProperties uses directly as the display name.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _LogEntryId = GartaNiaDB.SQLDataReader.GetOrdinal("LogEntryId")
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _ActionId = GartaNiaDB.SQLDataReader.GetOrdinal("ActionId")
                _ActionDate = GartaNiaDB.SQLDataReader.GetOrdinal("ActionDate")
                _ItemName = GartaNiaDB.SQLDataReader.GetOrdinal("ItemName")
                _ItemNumber = GartaNiaDB.SQLDataReader.GetOrdinal("ItemNumber")
                _PerformedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PerformedBy")
                _UserName = GartaNiaDB.SQLDataReader.GetOrdinal("UserName")
            End Sub

            Public ReadOnly Property LogEntryId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LogEntryId)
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

            Public ReadOnly Property ActionId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ActionId)
                End Get
            End Property

            Public ReadOnly Property ActionDate() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_ActionDate)
                End Get
            End Property

            Public ReadOnly Property ItemName() As String
                Get
                    Return GartaNiaDB.GetString(_ItemName)
                End Get
            End Property

            Public ReadOnly Property ItemNumber() As String
                Get
                    Return GartaNiaDB.GetString(_ItemNumber)
                End Get
            End Property

            Public ReadOnly Property PerformedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PerformedBy)
                End Get
            End Property

            ''' <summary>
            ''' Copied directly into PerformedBy_DisplayName by the LoadUnsent overload of
            ''' FillProperties.
            ''' </summary>
            Public ReadOnly Property UserName() As String
                Get
                    Return GartaNiaDB.GetString(_UserName)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Typed reader shared by LoadEntryByRecordId and LoadEntryByRecordIdAndUserId, so
        ''' LogEntry_LoadEntryByRecordId and LogEntry_LoadEntryByRecordIdAndUserId must both return
        ''' these eleven columns.
        ''' </summary>
        Private Class GetLogEntryById
            Inherits Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Column positions, not values; they are filled in by GetOrdinal before the properties
            ''' are used.
            ''' </summary>
            Private _LogEntryId As Integer
            Private _RecordId As Integer
            Private _TableId As Integer
            Private _ActionId As Integer
            Private _ActionDate As Integer
            Private _PerformedBy As Integer
            Private _PerformedBy_Name As Integer
            Private _ItemName As Integer
            Private _ItemNumber As Integer
            Private _FileId As Integer
            Private _Data As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Positions resolved here serve every row that is read; only the first row is actually
            ''' consumed by the single-entry loaders.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _LogEntryId = GartaNiaDB.SQLDataReader.GetOrdinal("LogEntryId")
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _ActionId = GartaNiaDB.SQLDataReader.GetOrdinal("ActionId")
                _ActionDate = GartaNiaDB.SQLDataReader.GetOrdinal("ActionDate")
                _PerformedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PerformedBy")
                _PerformedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PerformedBy_Name")
                _ItemName = GartaNiaDB.SQLDataReader.GetOrdinal("ItemName")
                _ItemNumber = GartaNiaDB.SQLDataReader.GetOrdinal("ItemNumber")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _Data = GartaNiaDB.SQLDataReader.GetOrdinal("Data")
            End Sub

            Public ReadOnly Property LogEntryId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LogEntryId)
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

            Public ReadOnly Property ActionId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ActionId)
                End Get
            End Property

            Public ReadOnly Property ActionDate() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_ActionDate)
                End Get
            End Property

            Public ReadOnly Property PerformedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PerformedBy)
                End Get
            End Property

            Public ReadOnly Property PerformedBy_Name() As String
                Get
                    Return GartaNiaDB.GetString(_PerformedBy_Name)
                End Get
            End Property

            Public ReadOnly Property ItemName() As String
                Get
                    Return GartaNiaDB.GetString(_ItemName)
                End Get
            End Property

            Public ReadOnly Property ItemNumber() As String
                Get
                    Return GartaNiaDB.GetString(_ItemNumber)
                End Get
            End Property

            ''' <summary>
            ''' Exposed by the wrapper as an integer column.
            ''' </summary>
            Public ReadOnly Property FileId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property Data() As String
                Get
                    Return GartaNiaDB.GetString(_Data)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Declares the same eleven columns as GetLogEntryById, but for
        ''' LogEntry_LoadNextLogEntries; as a distinct type it gets its own FillProperties overload.
        ''' </summary>
        Private Class LogEntryLoadNextLogEntries
            Inherits Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Column positions filled in by GetOrdinal, read through the properties below for each
            ''' row.
            ''' </summary>
            Private _LogEntryId As Integer
            Private _RecordId As Integer
            Private _TableId As Integer
            Private _ActionId As Integer
            Private _ActionDate As Integer
            Private _PerformedBy As Integer
            Private _PerformedBy_Name As Integer
            Private _ItemName As Integer
            Private _ItemNumber As Integer
            Private _FileId As Integer
            Private _Data As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Looks up the columns of LogEntry_LoadNextLogEntries by name; a column renamed in the
            ''' procedure must be renamed here as well.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _LogEntryId = GartaNiaDB.SQLDataReader.GetOrdinal("LogEntryId")
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _ActionId = GartaNiaDB.SQLDataReader.GetOrdinal("ActionId")
                _ActionDate = GartaNiaDB.SQLDataReader.GetOrdinal("ActionDate")
                _PerformedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PerformedBy")
                _PerformedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PerformedBy_Name")
                _ItemName = GartaNiaDB.SQLDataReader.GetOrdinal("ItemName")
                _ItemNumber = GartaNiaDB.SQLDataReader.GetOrdinal("ItemNumber")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _Data = GartaNiaDB.SQLDataReader.GetOrdinal("Data")
            End Sub

            Public ReadOnly Property LogEntryId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LogEntryId)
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

            Public ReadOnly Property ActionId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ActionId)
                End Get
            End Property

            Public ReadOnly Property ActionDate() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_ActionDate)
                End Get
            End Property

            Public ReadOnly Property PerformedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PerformedBy)
                End Get
            End Property

            Public ReadOnly Property PerformedBy_Name() As String
                Get
                    Return GartaNiaDB.GetString(_PerformedBy_Name)
                End Get
            End Property

            Public ReadOnly Property ItemName() As String
                Get
                    Return GartaNiaDB.GetString(_ItemName)
                End Get
            End Property

            Public ReadOnly Property ItemNumber() As String
                Get
                    Return GartaNiaDB.GetString(_ItemNumber)
                End Get
            End Property

            Public ReadOnly Property FileId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            ''' <summary>
            ''' Copied into LogEntry.EntryData as text, by the same path as in the other wrappers.
            ''' </summary>
            Public ReadOnly Property Data() As String
                Get
                    Return GartaNiaDB.GetString(_Data)
                End Get
            End Property

        End Class
    End Class
End Namespace
