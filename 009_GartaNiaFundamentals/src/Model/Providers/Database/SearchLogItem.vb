' Loads a page of search-log entries from SQL Server for a SearchQuery. LoadLog gets a data reader
' from SearchLogItemLoadLog_DR, which runs the SearchLogItem_LoadLog stored procedure with the
' query's filter and paging values. It wraps that reader in the nested SearchLogItemLoadLog class
' to read typed columns, and turns each row into a model SearchLogItem through FillProperties. The
' reader is opened with CloseConnection, so the connection stays open until LoadLog's Finally
' closes the wrapper.
Imports GartaNia.Fundamentals.Model.Log
Namespace Model.Providers.Database
  Public Class SearchLogItem : Inherits GartaNia.Fundamentals.Model.Providers.SearchLogItem
    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Returns the inherited Provider. Its ConnectionString opens every connection here, and it is
    ''' handed to each new model item.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Provider
      Get
        Return Me.Provider
      End Get
    End Property

    ''' <summary>
    ''' Builds one model item per result row, in row order, so a result with no rows yields an empty
    ''' list, not Nothing. If the query or the mapping throws, the Finally still closes the wrapper
    ''' before the exception leaves.
    ''' </summary>
    Public Overrides Function LoadLog(ByVal searchQuery As GartaNia.Fundamentals.Model.Log.SearchQuery) As GartaNiaObjectList(Of Fundamentals.Model.SearchLogItem)
      Dim coll As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchLogItem)
      Dim dr As SearchLogItemLoadLog = Nothing
      Try
        dr = New SearchLogItemLoadLog(SearchLogItemLoadLog_DR(searchQuery))
        While dr.Read = True
          Dim tmp As New GartaNia.Fundamentals.Model.SearchLogItem(DatabaseProvider)
          If tmp IsNot Nothing Then
            FillProperties(tmp, dr)
            coll.Add(tmp)
          End If
        End While
      Finally
        If dr IsNot Nothing Then dr.Close()
      End Try
      Return coll
    End Function
    Private Sub FillProperties(ByVal objectData As GartaNia.Fundamentals.Model.SearchLogItem, _
                               ByVal dr As SearchLogItemLoadLog)
      objectData.SearchLogItemId = dr.Id
      objectData.SearcherId = dr.UserId
      ' Each row makes its own UserInformation.LoadById call, with "Deleted user" passed as the
      ' third argument, and only the DisplayName of what it returns is kept.
      objectData.SearcherName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.UserId, "Deleted user").DisplayName
      objectData.SearchDate = dr.QueryDate
      objectData.Duration = dr.Duration
      objectData.Query = dr.Query
      objectData.NumberOfResults = dr.NumberOfResults
      objectData.RecordsCount = dr.RecordsCount
    End Sub
    ''' <summary>
    ''' Returns an open reader that owns its connection: with CloseConnection, closing the reader
    ''' also closes the connection, so the caller must close what it gets.
    ''' </summary>
    Private Function SearchLogItemLoadLog_DR(ByVal searchQuery As GartaNia.Fundamentals.Model.Log.SearchQuery) As Microsoft.Data.SqlClient.SqlDataReader
      Dim conn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As Microsoft.Data.SqlClient.SqlCommand = New Microsoft.Data.SqlClient.SqlCommand("SearchLogItem_LoadLog", conn)
      cmd.Parameters.Add("@recordId", SqlDbType.Int).Value = searchQuery.RecordId
      cmd.Parameters.Add("@tableId", SqlDbType.Int).Value = searchQuery.TableId
      cmd.Parameters.Add("@userIdList", SqlDbType.NVarChar, 500).Value = searchQuery.UserIdString
      cmd.Parameters.Add("@actionIdList", SqlDbType.NVarChar, 500).Value = searchQuery.ActionIdString
      cmd.Parameters.Add("@tableIdList", SqlDbType.NVarChar, 500).Value = searchQuery.TableIdString
      cmd.Parameters.Add("@startDate", SqlDbType.DateTime).Value = searchQuery.StartDate
      cmd.Parameters.Add("@finishDate", SqlDbType.DateTime).Value = searchQuery.FinishDate
      cmd.Parameters.Add("@referenceRecordId", SqlDbType.Int).Value = searchQuery.ReferenceRecordId
      cmd.Parameters.Add("@itemsPerPage", SqlDbType.Int).Value = searchQuery.ItemsPerPage
      cmd.Parameters.Add("@pageIndex", SqlDbType.Int).Value = searchQuery.PageIndex
      cmd.CommandType = System.Data.CommandType.StoredProcedure
      ' Open sits inside the Try, so a failure either in opening or in ExecuteReader disposes the
      ' connection before rethrowing. On success the connection stays open for the returned
      ' reader.
      Try
        conn.Open()
        Return cmd.ExecuteReader(System.Data.CommandBehavior.CloseConnection)
      Catch
        conn.Dispose()
        Throw
      End Try
    End Function


    ''' <summary>
    ''' Reads the procedure's columns by name. GetOrdinal, overridden from the base, stores each
    ''' column's ordinal in the matching underscore field, and each property passes that ordinal to
    ''' GartaNiaDB to read the typed value from the current row.
    ''' </summary>
    Private Class SearchLogItemLoadLog : Inherits Provider.StoredProcedureWrapperBase
      Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub
      Protected Overrides Sub GetOrdinal()
        _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
        _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
        _Query = GartaNiaDB.SQLDataReader.GetOrdinal("Query")
        _NumberOfResults = GartaNiaDB.SQLDataReader.GetOrdinal("NumberOfResults")
        _QueryDate = GartaNiaDB.SQLDataReader.GetOrdinal("QueryDate")
        _Duration = GartaNiaDB.SQLDataReader.GetOrdinal("Duration")
        _RecordsCount = GartaNiaDB.SQLDataReader.GetOrdinal("RecordsCount")
      End Sub
      Dim _Id As Integer
      ReadOnly Property Id() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Dim _UserId As Integer
      ReadOnly Property UserId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_UserId)
        End Get
      End Property

      Dim _Query As Integer
      ReadOnly Property Query() As String
        Get
          Return GartaNiaDB.GetString(_Query)
        End Get
      End Property

      Dim _NumberOfResults As Integer
      ReadOnly Property NumberOfResults() As Integer
        Get
          Return GartaNiaDB.GetInteger(_NumberOfResults)
        End Get
      End Property

      Dim _QueryDate As Integer
      ReadOnly Property QueryDate() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_QueryDate)
        End Get
      End Property

      Dim _Duration As Integer
      ReadOnly Property Duration() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Duration)
        End Get
      End Property

      Dim _RecordsCount As Integer
      ReadOnly Property RecordsCount() As Integer
        Get
          Return GartaNiaDB.GetInteger(_RecordsCount)
        End Get
      End Property
    End Class
  End Class
End Namespace
