' Loads permission log entries from SQL Server and returns them as a list of model objects, using
' one of two stored procedures depending on whether the search targets a single record. Each path
' builds a parameterized stored-procedure command from the search query and returns a reader
' opened with CloseConnection. It then wraps the reader in a private class that resolves column
' ordinals and exposes typed values, and walks the rows. For each row, the matching FillProperties
' overload copies the values into a new model entry. The reader is opened inside the load method
' and closed in its Finally block, so the connection's lifetime spans exactly one load call.
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Enums
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database

  ''' <summary>
  ''' Database-backed override of the log-layer PermissionLogEntry; it only supplies loading and
  ''' depends on the base class for its Provider property.
  ''' </summary>
  Public Class PermissionLogEntry
    Inherits GartaNia.Fundamentals.Model.Providers.Log.PermissionLogEntry

    ''' <summary>
    ''' Taking a Database.Provider here is what keeps the cast in DatabaseProvider from failing,
    ''' since the base stores the provider passed in.
    ''' </summary>
    Public Sub New(provider As Database.Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Typed view of the base Provider, needed for ConnectionString and for building model entries
    ''' and labels; CType throws InvalidCastException if the base provider is not a
    ''' Database.Provider.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Provider
      Get
        Return CType(Provider, Database.Provider)
      End Get
    End Property

    ''' <summary>
    ''' Dispatch on RecordId: a query with RecordId 0 uses PermissionLogEntry_LoadLog across
    ''' everything the filters allow, while RecordId 42 uses PermissionLogEntry_LoadLogForItem,
    ''' which also sends the record, table, subitem and full-log options.
    ''' </summary>
    Public Overrides Function LoadPermissionLog(searchQuery As Model.Log.PermissionLogSearchQuery) As GartaNiaObjectList(Of Model.Log.PermissionLogEntry)
      If searchQuery.RecordId = 0 Then ' ALL
        Return PermissionLogEntry_LoadFilteredLog(searchQuery)
      Else
        Return PermissionLogEntry_LoadFilteredLogForItem(searchQuery)
      End If
    End Function

    ''' <summary>
    ''' Unfiltered-by-record path: runs the query, maps every returned row with the LoadLog
    ''' FillProperties overload and returns the list in the order the stored procedure returns rows;
    ''' no rows gives an empty list, not Nothing.
    ''' </summary>
    Private Function PermissionLogEntry_LoadFilteredLog(searchQuery As Model.Log.PermissionLogSearchQuery) As GartaNiaObjectList(Of Model.Log.PermissionLogEntry)
      Dim objectList As GartaNiaObjectList(Of Model.Log.PermissionLogEntry) = New GartaNiaObjectList(Of Model.Log.PermissionLogEntry)
      Dim dr As PermissionLogEntry_LoadLog
      Try
        ' The reader is created inside Try so the Finally below also covers it; if the wrapper
        ' constructor throws, the wrapper variable stays Nothing and Close is skipped.
        dr = New PermissionLogEntry_LoadLog(PermissionLogEntry_LoadLog_DR(searchQuery))
        While dr.Read()
          ' Each entry is built with the database provider so it can later use the same connection
          ' settings.
          Dim objectData As Model.Log.PermissionLogEntry = New Model.Log.PermissionLogEntry(DatabaseProvider)
          If objectData IsNot Nothing Then
            FillProperties(objectData, dr)
            objectList.Add(objectData)
          End If
        End While
      Finally
        ' Finally closes the wrapper even when reading or mapping a row throws; the reader it
        ' wraps was opened with CloseConnection.
        If dr IsNot Nothing Then dr.Close()
      End Try
      Return objectList
    End Function

    ''' <summary>
    ''' Copies one row of the LoadLog result set into a model entry; every getter reads from the
    ''' reader's current row, so this must run between Read returning True and the next Read.
    ''' </summary>
    Private Sub FillProperties(objectData As Model.Log.PermissionLogEntry, dr As PermissionLogEntry_LoadLog)
      objectData.PermissionLogEntryId = dr.Id
      ' Integer columns are converted to enums with CType, which does not validate, so a number
      ' outside the enum's members is stored as an undefined enum value rather than failing.
      objectData.Type = CType(dr.Type, Enums.PermissionLogEntryType)
      objectData.Name = dr.Name
      objectData.Role = dr.RoleName
      objectData.RoleType = CType(dr.RoleRoleType, RoleType)
      objectData.Action = CType(dr.Allow, PermissionLogEntryActionType)
      ' The row's Deleted and DeletedBy columns are used as the action date and the acting user
      ' for the log entry.
      objectData.ActionDate = dr.Deleted
      objectData.PerformedBy = dr.DeletedBy
      objectData.PerformedBy_Name = dr.DeletedByName
      ' One UserInformation lookup runs per row, with both the user id and the stored name passed
      ' in, so large pages cost one lookup each.
      objectData.PerformedBy_DisplayName = Model.Users.UserInformation.LoadById(Provider, dr.DeletedBy, dr.DeletedByName).DisplayName

      ' RecordsCount comes from every row, so each entry carries the same total the paging query
      ' reports, not the page size.
      objectData.RecordsCount = dr.RecordsCount

      ' TableId must be set before the two checks below, which both test it.
      objectData.TableId = CType(dr.TableId, TableId)
      ' For event-log-view rows, Name is overwritten with AgendaUserName instead of the Name
      ' column; the ForItem overload has no such column and never does this.
      If objectData.TableId = Enums.TableId.EventLogView Then
        objectData.Name = dr.AgendaUserName
      End If
      objectData.OuItemName = dr.ItemName
      ' Both sides are lowered, so "@General_GeneralArchive" matches regardless of case; only that
      ' item name on an Archive table is replaced by the text Label.GetLabel returns for it.
      If objectData.TableId = Enums.TableId.Archive AndAlso objectData.OuItemName.ToLower = "@General_GeneralArchive".ToLower Then
        objectData.OuItemName = Label.GetLabel(objectData.OuItemName, DatabaseProvider)
      End If
      ' RecordId, RoleId and UserId map to the item, role and group-or-user ids the entry refers
      ' to.
      objectData.OuItemId = dr.RecordId
      objectData.RoleId = dr.RoleId
      objectData.GroupOrUserId = dr.UserId
    End Sub

    ''' <summary>
    ''' Builds and runs the PermissionLogEntry_LoadLog stored procedure and hands back an open
    ''' reader; the caller owns that reader and must close it to release the connection.
    ''' </summary>
    Private Function PermissionLogEntry_LoadLog_DR(searchQuery As Model.Log.PermissionLogSearchQuery) As SqlClient.SqlDataReader
      Dim SQLConnection As SqlClient.SqlConnection
      Dim SQLCommand As SqlClient.SqlCommand
      SQLConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      SQLCommand = New SqlClient.SqlCommand("PermissionLogEntry_LoadLog", SQLConnection)
      SQLCommand.Parameters.Add("@type", SqlDbType.Int).Value = searchQuery.Type
      ' With a size of 500, a list string longer than that is truncated when sent, so the stored
      ' procedure would see only the first 500 characters.
      SQLCommand.Parameters.Add("@userIdList", SqlDbType.NVarChar, 500).Value = searchQuery.UserIdString
      SQLCommand.Parameters.Add("@roleIdList", SqlDbType.NVarChar, 500).Value = searchQuery.RoleIdString
      SQLCommand.Parameters.Add("@tableIdList", SqlDbType.NVarChar, 500).Value = searchQuery.TableIdString
      SQLCommand.Parameters.Add("@startDate", SqlDbType.DateTime).Value = searchQuery.StartDate
      SQLCommand.Parameters.Add("@finishDate", SqlDbType.DateTime).Value = searchQuery.FinishDate
      ' ReferenceType is sent as its integer value because the parameter is typed Int.
      SQLCommand.Parameters.Add("@referenceRecordId", SqlDbType.Int).Value = searchQuery.ReferenceRecordId
      SQLCommand.Parameters.Add("@referenceType", SqlDbType.Int).Value = CInt(searchQuery.ReferenceType)
      ' ItemsPerPage and PageShift are passed through unchanged; the stored procedure decides
      ' which slice of rows to return.
      SQLCommand.Parameters.Add("@itemsPerPage", SqlDbType.Int).Value = searchQuery.ItemsPerPage
      SQLCommand.Parameters.Add("@pageShift", SqlDbType.Int).Value = searchQuery.PageShift

      ' CommandType must be StoredProcedure so the command text is treated as a procedure name and
      ' the parameters bind by name.
      SQLCommand.CommandType = CommandType.StoredProcedure
      SQLConnection.Open()
      Try
        ' CloseConnection ties the connection to the reader, so the connection stays open after
        ' this method returns and closes when the reader is closed.
        Return SQLCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        ' If ExecuteReader fails, no reader exists to close the connection, so it is disposed here
        ' before the exception is rethrown unchanged.
        SQLConnection.Dispose()
        Throw
      End Try
    End Function


#Region "PermissionLogEntry_LoadLogForItem"

    ''' <summary>
    ''' Single-record path: same loop and cleanup as PermissionLogEntry_LoadFilteredLog, but with
    ''' the ForItem stored procedure and wrapper, and the matching FillProperties overload.
    ''' </summary>
    Private Function PermissionLogEntry_LoadFilteredLogForItem(searchQuery As Model.Log.PermissionLogSearchQuery) As GartaNiaObjectList(Of Model.Log.PermissionLogEntry)
      Dim objectList As GartaNiaObjectList(Of Model.Log.PermissionLogEntry) = New GartaNiaObjectList(Of Model.Log.PermissionLogEntry)
      Dim dr As PermissionLogEntry_LoadLogForItem
      Try
        ' Overload resolution picks the FillProperties taking PermissionLogEntry_LoadLogForItem
        ' because the wrapper's static type differs from the all-records path.
        dr = New PermissionLogEntry_LoadLogForItem(PermissionLogEntry_LoadLogForItem_DR(searchQuery))
        While dr.Read()
          Dim objectData As Model.Log.PermissionLogEntry = New Model.Log.PermissionLogEntry(DatabaseProvider)
          If objectData IsNot Nothing Then
            FillProperties(objectData, dr)
            objectList.Add(objectData)
          End If
        End While
      Finally
        If dr IsNot Nothing Then dr.Close()
      End Try
      Return objectList
    End Function

    ''' <summary>
    ''' Same mapping as the LoadLog overload, except that no AgendaUserName column exists, so Name
    ''' always comes from the Name column.
    ''' </summary>
    Private Sub FillProperties(objectData As Model.Log.PermissionLogEntry, dr As PermissionLogEntry_LoadLogForItem)
      objectData.PermissionLogEntryId = dr.Id
      objectData.Type = CType(dr.Type, Enums.PermissionLogEntryType)
      objectData.Name = dr.Name
      objectData.Role = dr.RoleName
      objectData.RoleType = CType(dr.RoleRoleType, Enums.RoleType)
      objectData.Action = CType(dr.Allow, Enums.PermissionLogEntryActionType)
      objectData.ActionDate = dr.Deleted
      objectData.PerformedBy = dr.DeletedBy
      objectData.PerformedBy_Name = dr.DeletedByName
      objectData.PerformedBy_DisplayName = Model.Users.UserInformation.LoadById(Provider, dr.DeletedBy, dr.DeletedByName).DisplayName

      objectData.RecordsCount = dr.RecordsCount
      ' TableId is set before the archive check below, which depends on it.
      objectData.TableId = CType(dr.TableId, Enums.TableId)
      objectData.OuItemName = dr.ItemName
      If objectData.TableId = Enums.TableId.Archive AndAlso objectData.OuItemName.ToLower = "@General_GeneralArchive".ToLower Then
        objectData.OuItemName = Label.GetLabel(objectData.OuItemName, DatabaseProvider)
      End If
      objectData.OuItemId = dr.RecordId
      objectData.RoleId = dr.RoleId
      objectData.GroupOrUserId = dr.UserId
    End Sub

    ''' <summary>
    ''' Builds the PermissionLogEntry_LoadLogForItem command; it shares the list, date, reference
    ''' and paging parameters with the all-records query and adds record-specific ones.
    ''' </summary>
    Private Function PermissionLogEntry_LoadLogForItem_DR(searchQuery As Model.Log.PermissionLogSearchQuery) As SqlClient.SqlDataReader
      Dim SQLConnection As SqlClient.SqlConnection
      Dim SQLCommand As SqlClient.SqlCommand
      SQLConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      SQLCommand = New SqlClient.SqlCommand("PermissionLogEntry_LoadLogForItem", SQLConnection)
      SQLCommand.Parameters.Add("@type", SqlDbType.Int).Value = searchQuery.Type
      SQLCommand.Parameters.Add("@userIdList", SqlDbType.NVarChar, 500).Value = searchQuery.UserIdString
      SQLCommand.Parameters.Add("@roleIdList", SqlDbType.NVarChar, 500).Value = searchQuery.RoleIdString
      SQLCommand.Parameters.Add("@tableIdList", SqlDbType.NVarChar, 500).Value = searchQuery.TableIdString
      ' RecordId here is always non-zero, because LoadPermissionLog sends zero to the other query.
      SQLCommand.Parameters.Add("@recordId", SqlDbType.Int).Value = searchQuery.RecordId
      SQLCommand.Parameters.Add("@tableId", SqlDbType.Int).Value = searchQuery.TableId
      ' The Boolean values are sent as Bit, so True becomes 1 and False becomes 0.
      SQLCommand.Parameters.Add("@showLogForSubitems", SqlDbType.Bit).Value = searchQuery.ShowLogForSubitems
      SQLCommand.Parameters.Add("@startDate", SqlDbType.DateTime).Value = searchQuery.StartDate
      SQLCommand.Parameters.Add("@finishDate", SqlDbType.DateTime).Value = searchQuery.FinishDate
      SQLCommand.Parameters.Add("@referenceRecordId", SqlDbType.Int).Value = searchQuery.ReferenceRecordId
      SQLCommand.Parameters.Add("@referenceType", SqlDbType.Int).Value = CInt(searchQuery.ReferenceType)
      SQLCommand.Parameters.Add("@itemsPerPage", SqlDbType.Int).Value = searchQuery.ItemsPerPage
      SQLCommand.Parameters.Add("@pageShift", SqlDbType.Int).Value = searchQuery.PageShift
      ' LoadFullLog is sent only to this procedure; the all-records query has no such parameter.
      SQLCommand.Parameters.Add("@loadFullLog", SqlDbType.Bit).Value = searchQuery.LoadFullLog

      SQLCommand.CommandType = CommandType.StoredProcedure
      SQLConnection.Open()
      Try
        ' As in the other query, the returned reader owns the connection through CloseConnection.
        Return SQLCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        SQLConnection.Dispose()
        Throw
      End Try
    End Function

#End Region

    ''' <summary>
    ''' Typed wrapper over the LoadLog result set: it caches each column's ordinal once and reads
    ''' values by index for the current row, so the mapper can use property names instead of column
    ''' strings.
    ''' </summary>
    Private Class PermissionLogEntry_LoadLog
      Inherits Database.Provider.StoredProcedureWrapperBase

      Public Sub New(dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves every column by name into the matching field; the stored procedure's result set
      ''' must contain each of these names, including AgendaUserName.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
        _RoleId = GartaNiaDB.SQLDataReader.GetOrdinal("RoleId")
        _RoleName = GartaNiaDB.SQLDataReader.GetOrdinal("RoleName")
        _RoleDescription = GartaNiaDB.SQLDataReader.GetOrdinal("RoleDescription")
        _RoleRoleType = GartaNiaDB.SQLDataReader.GetOrdinal("RoleRoleType")
        _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
        _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
        _ItemName = GartaNiaDB.SQLDataReader.GetOrdinal("ItemName")
        _Allow = GartaNiaDB.SQLDataReader.GetOrdinal("Allow")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _Deleted = GartaNiaDB.SQLDataReader.GetOrdinal("Deleted")
        _DeletedBy = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedBy")
        _DeletedByName = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedByName")
        _RowNumber = GartaNiaDB.SQLDataReader.GetOrdinal("RowNumber")
        _RecordsCount = GartaNiaDB.SQLDataReader.GetOrdinal("RecordsCount")
        _AgendaUserName = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaUserName")
      End Sub

      ''' <summary>
      ''' Each underscore field holds a column ordinal, not a value; the public property reads that
      ''' column from the reader's current row each time it is called.
      ''' </summary>
      Private _Id As Integer
      Public ReadOnly Property Id As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Private _Type As Integer
      Public ReadOnly Property Type As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      ''' <summary>
      ''' Name, RoleName and the other String properties go through GetString, while Integer and
      ''' DateTime columns use GetInteger and GetDateTime with the same cached ordinal.
      ''' </summary>
      Private _Name As Integer
      Public ReadOnly Property Name As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Private _UserId As Integer
      Public ReadOnly Property UserId As Integer
        Get
          Return GartaNiaDB.GetInteger(_UserId)
        End Get
      End Property

      Private _RoleId As Integer
      Public ReadOnly Property RoleId As Integer
        Get
          Return GartaNiaDB.GetInteger(_RoleId)
        End Get
      End Property

      Private _RoleName As Integer
      Public ReadOnly Property RoleName As String
        Get
          Return GartaNiaDB.GetString(_RoleName)
        End Get
      End Property

      Private _RoleDescription As Integer
      Public ReadOnly Property RoleDescription As String
        Get
          Return GartaNiaDB.GetString(_RoleDescription)
        End Get
      End Property

      Private _RoleRoleType As Integer
      Public ReadOnly Property RoleRoleType As Integer
        Get
          Return GartaNiaDB.GetInteger(_RoleRoleType)
        End Get
      End Property

      Private _TableId As Integer
      Public ReadOnly Property TableId As Integer
        Get
          Return GartaNiaDB.GetInteger(_TableId)
        End Get
      End Property

      Private _RecordId As Integer
      Public ReadOnly Property RecordId As Integer
        Get
          Return GartaNiaDB.GetInteger(_RecordId)
        End Get
      End Property

      Private _ItemName As Integer
      Public ReadOnly Property ItemName As String
        Get
          Return GartaNiaDB.GetString(_ItemName)
        End Get
      End Property

      Private _Allow As Integer
      Public ReadOnly Property Allow As Integer
        Get
          Return GartaNiaDB.GetInteger(_Allow)
        End Get
      End Property

      Private _Created As Integer
      Public ReadOnly Property Created As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Private _CreatedBy As Integer
      Public ReadOnly Property CreatedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      ''' <summary>
      ''' Deleted is read as a DateTime and becomes the entry's ActionDate in FillProperties.
      ''' </summary>
      Private _Deleted As Integer
      Public ReadOnly Property Deleted As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Deleted)
        End Get
      End Property

      Private _DeletedBy As Integer
      Public ReadOnly Property DeletedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_DeletedBy)
        End Get
      End Property

      Private _DeletedByName As Integer
      Public ReadOnly Property DeletedByName As String
        Get
          Return GartaNiaDB.GetString(_DeletedByName)
        End Get
      End Property

      Private _RowNumber As Integer
      Public ReadOnly Property RowNumber As Integer
        Get
          Return GartaNiaDB.GetInteger(_RowNumber)
        End Get
      End Property

      Private _RecordsCount As Integer
      ''' <summary>
      ''' RecordsCount is a per-row column and is copied onto every entry by FillProperties.
      ''' </summary>
      Public ReadOnly Property RecordsCount As Integer
        Get
          Return GartaNiaDB.GetInteger(_RecordsCount)
        End Get
      End Property

      ''' <summary>
      ''' Present only in the LoadLog wrapper; FillProperties uses it only for EventLogView rows.
      ''' </summary>
      Private _AgendaUserName As Integer
      Public ReadOnly Property AgendaUserName As String
        Get
          Return GartaNiaDB.GetString(_AgendaUserName)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Wrapper for the ForItem result set, identical to PermissionLogEntry_LoadLog except that it
    ''' neither resolves nor exposes AgendaUserName.
    ''' </summary>
    Private Class PermissionLogEntry_LoadLogForItem
      Inherits Database.Provider.StoredProcedureWrapperBase

      Public Sub New(dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Column names match the LoadLog wrapper minus AgendaUserName, so the ForItem procedure need
      ''' not return that column.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
        _RoleId = GartaNiaDB.SQLDataReader.GetOrdinal("RoleId")
        _RoleName = GartaNiaDB.SQLDataReader.GetOrdinal("RoleName")
        _RoleDescription = GartaNiaDB.SQLDataReader.GetOrdinal("RoleDescription")
        _RoleRoleType = GartaNiaDB.SQLDataReader.GetOrdinal("RoleRoleType")
        _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
        _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
        _ItemName = GartaNiaDB.SQLDataReader.GetOrdinal("ItemName")
        _Allow = GartaNiaDB.SQLDataReader.GetOrdinal("Allow")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _Deleted = GartaNiaDB.SQLDataReader.GetOrdinal("Deleted")
        _DeletedBy = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedBy")
        _DeletedByName = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedByName")
        _RowNumber = GartaNiaDB.SQLDataReader.GetOrdinal("RowNumber")
        _RecordsCount = GartaNiaDB.SQLDataReader.GetOrdinal("RecordsCount")
      End Sub

      ''' <summary>
      ''' As in the other wrapper, these fields store ordinals set by GetOrdinal, and each property
      ''' reads the current row at call time.
      ''' </summary>
      Private _Id As Integer
      Public ReadOnly Property Id As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Private _Type As Integer
      Public ReadOnly Property Type As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Private _Name As Integer
      Public ReadOnly Property Name As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Private _UserId As Integer
      Public ReadOnly Property UserId As Integer
        Get
          Return GartaNiaDB.GetInteger(_UserId)
        End Get
      End Property

      Private _RoleId As Integer
      Public ReadOnly Property RoleId As Integer
        Get
          Return GartaNiaDB.GetInteger(_RoleId)
        End Get
      End Property

      Private _RoleName As Integer
      Public ReadOnly Property RoleName As String
        Get
          Return GartaNiaDB.GetString(_RoleName)
        End Get
      End Property

      Private _RoleDescription As Integer
      Public ReadOnly Property RoleDescription As String
        Get
          Return GartaNiaDB.GetString(_RoleDescription)
        End Get
      End Property

      Private _RoleRoleType As Integer
      Public ReadOnly Property RoleRoleType As Integer
        Get
          Return GartaNiaDB.GetInteger(_RoleRoleType)
        End Get
      End Property

      Private _TableId As Integer
      Public ReadOnly Property TableId As Integer
        Get
          Return GartaNiaDB.GetInteger(_TableId)
        End Get
      End Property

      Private _RecordId As Integer
      Public ReadOnly Property RecordId As Integer
        Get
          Return GartaNiaDB.GetInteger(_RecordId)
        End Get
      End Property

      Private _ItemName As Integer
      Public ReadOnly Property ItemName As String
        Get
          Return GartaNiaDB.GetString(_ItemName)
        End Get
      End Property

      Private _Allow As Integer
      Public ReadOnly Property Allow As Integer
        Get
          Return GartaNiaDB.GetInteger(_Allow)
        End Get
      End Property

      Private _Created As Integer
      Public ReadOnly Property Created As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Private _CreatedBy As Integer
      Public ReadOnly Property CreatedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Private _Deleted As Integer
      Public ReadOnly Property Deleted As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Deleted)
        End Get
      End Property

      Private _DeletedBy As Integer
      Public ReadOnly Property DeletedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_DeletedBy)
        End Get
      End Property

      Private _DeletedByName As Integer
      Public ReadOnly Property DeletedByName As String
        Get
          Return GartaNiaDB.GetString(_DeletedByName)
        End Get
      End Property

      Private _RowNumber As Integer
      Public ReadOnly Property RowNumber As Integer
        Get
          Return GartaNiaDB.GetInteger(_RowNumber)
        End Get
      End Property

      ''' <summary>
      ''' RecordsCount is read per row here too and copied onto every entry by the ForItem
      ''' FillProperties overload.
      ''' </summary>
      Private _RecordsCount As Integer
      Public ReadOnly Property RecordsCount As Integer
        Get
          Return GartaNiaDB.GetInteger(_RecordsCount)
        End Get
      End Property
    End Class

  End Class

End Namespace
