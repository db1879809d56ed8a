' Reads and writes file rollout history records in SQL Server through stored procedures, mapping
' each result row onto the shared model type. Each public loader follows the same path: a private
' _DR function opens a connection and returns a reader bound to it, a private nested wrapper class
' resolves column positions and exposes typed getters, and a FillProperties overload copies every
' column onto a model object. The single-row loaders return Nothing when the procedure yields no
' row, and the list loaders return an empty list. Save sends the persisted fields as parameters,
' takes the procedure's RETURN value as the record id and writes it back onto the object.
Imports Microsoft.Data
Imports GartaNia.Fundamentals.Model.DocumentsAndFiles

Namespace Model.Providers.Database.DocumentsAndFiles
  ''' <summary>
  ''' Database implementation of the provider contract. It keeps no state of its own and reaches the
  ''' connection string through DatabaseProvider.
  ''' </summary>
  Public Class FileRolloutHistory
    Inherits GartaNia.Fundamentals.Model.Providers.DocumentsAndFiles.FileRolloutHistory

    ''' <summary>
    ''' The argument is handed to the base class, and DatabaseProvider later casts the base's
    ''' Provider back to this database Provider type.
    ''' </summary>
    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Casts on every access. CType throws InvalidCastException if the base holds a provider of
    ''' another type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Provider
      Get
        Return CType(Me.Provider, Provider)
      End Get
    End Property

#Region "Generated Code for other than CRUD"
    ''' <summary>
    ''' Returns the matching record, or Nothing when the procedure returns no row. Only the first
    ''' row is read, so any further rows are ignored.
    ''' </summary>
    Public Overrides Function LoadByFileRolloutHistoryId(ByVal fileRolloutHistoryId As Integer) As Model.DocumentsAndFiles.FileRolloutHistory
      Dim Result As Model.DocumentsAndFiles.FileRolloutHistory = Nothing
      ' Declared outside the Try so the Finally can see it. It stays Nothing if opening the
      ' connection or running the procedure throws, which is why the Finally checks it before
      ' closing.
      Dim dr As FileRolloutHistoryLoadById = Nothing
      Try
        dr = New FileRolloutHistoryLoadById(FileRolloutHistoryLoadById_DR(fileRolloutHistoryId))
        If dr.Read() Then
          ' Unlike the other loaders, this one builds the model through its constructor rather
          ' than Create, so changes made to one construction path do not reach the other.
          Result = New Model.DocumentsAndFiles.FileRolloutHistory(DatabaseProvider)
          ' Overload resolution picks the FillProperties that takes FileRolloutHistoryLoadById,
          ' based on dr's declared type.
          FillProperties(Result, dr)
        End If
      Finally
        ' Closing must happen whether or not a row was found. The connection opened in the _DR
        ' function is tied to the reader and is closed nowhere else.
        If dr IsNot Nothing Then dr.Close()
      End Try
      Return Result
    End Function

    ''' <summary>
    ''' Copies all sixteen columns of the current row onto the model. It must be called only after
    ''' Read returned True, because every getter reads whatever row the reader is positioned on.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.DocumentsAndFiles.FileRolloutHistory, dr As FileRolloutHistoryLoadById)
      With ObjectData
        .FileRolloutHistoryId = dr.FileRolloutHistoryId
        .UserId = dr.UserId
        .FileTypeId = dr.FileTypeId
        ' Status arrives as a plain integer and is cast to the enum without a range check. A
        ' stored number with no matching member still becomes an enum value carrying that number.
        .Status = CType(dr.Status, Model.DocumentsAndFiles.FileRolloutHistory.RolloutStatus)
        .Initiated = dr.Initiated
        .Started = dr.Started
        .Finished = dr.Finished
        .DiscardingCaseCodeId = dr.DiscardingCaseCodeId
        .DiscardingSubCaseCodeId = dr.DiscardingSubCaseCodeId
        .DiscardingFolderCodeId = dr.DiscardingFolderCodeId
        .LastRollOuttedFileId = dr.LastRollOuttedFileId
        ' FilesTotalCount, TotalCountExecuted, TotalCountIsWaiting and LastReportedDateService are
        ' loaded here but have no parameter in Save. Values set on the model for them are
        ' therefore not written back by this provider.
        .FilesTotalCount = dr.FilesTotalCount
        .TotalCountExecuted = dr.TotalCountExecuted
        .TotalCountIsWaiting = dr.TotalCountIsWaiting
        .LastReportedDateService = dr.LastReportedDateService
        ' RolloutType comes from a different enum namespace than Status, and the same unchecked
        ' cast applies.
        .RolloutType = CType(dr.RolloutType, Fundamentals.Enums.RolloutType)
      End With
    End Sub

    ''' <summary>
    ''' Opens the connection and returns a live reader without closing anything.
    ''' CommandBehavior.CloseConnection makes closing the reader close the connection as well, so
    ''' whoever receives the reader owns both and must close it.
    ''' </summary>
    Private Function FileRolloutHistoryLoadById_DR(fileRolloutHistoryId As Integer) As SqlClient.SqlDataReader
      Dim con As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlClient.SqlCommand("FileRolloutHistory_LoadById", con)
      ' The type is declared as Int explicitly, so the id is sent as an integer parameter rather
      ' than having its type inferred from the value.
      cmd.Parameters.Add("@FileRolloutHistoryId", SqlDbType.Int).Value = fileRolloutHistoryId
      cmd.CommandType = CommandType.StoredProcedure

      ' The connection must be open before ExecuteReader runs. It then stays open for as long as
      ' the reader is being consumed.
      con.Open()
      Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Returns every record the procedure yields for the given status, in the order the procedure
    ''' returns them. No rows gives an empty list, never Nothing.
    ''' </summary>
    Public Overrides Function LoadByStatus(ByVal status As Model.DocumentsAndFiles.FileRolloutHistory.RolloutStatus) As GartaNiaObjectList(Of Model.DocumentsAndFiles.FileRolloutHistory)
      Dim Result As New GartaNiaObjectList(Of Model.DocumentsAndFiles.FileRolloutHistory)
      Dim dr As FileRolloutHistoryLoadByStatus = Nothing
      Try
        dr = New FileRolloutHistoryLoadByStatus(FileRolloutHistoryLoadByStatus_DR(status))
        While dr.Read()
          ' Each row gets a fresh model instance. Reusing one instance would leave the list
          ' holding the same object several times, all showing the last row's values.
          Dim historyItem = Model.DocumentsAndFiles.FileRolloutHistory.Create(DatabaseProvider)
          FillProperties(historyItem, dr)
          Result.Add(historyItem)
        End While
      Finally
        If dr IsNot Nothing Then dr.Close()
      End Try
      Return Result
    End Function

    ''' <summary>
    ''' Same mapping as the LoadById overload. The four overloads differ only in wrapper type, so a
    ''' column added to the model must be added to each of them, and to the matching wrapper's
    ''' GetOrdinal and properties.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.DocumentsAndFiles.FileRolloutHistory, dr As FileRolloutHistoryLoadByStatus)
      With ObjectData
        .FileRolloutHistoryId = dr.FileRolloutHistoryId
        .UserId = dr.UserId
        .FileTypeId = dr.FileTypeId
        .Status = CType(dr.Status, Model.DocumentsAndFiles.FileRolloutHistory.RolloutStatus)
        .Initiated = dr.Initiated
        .Started = dr.Started
        .Finished = dr.Finished
        .DiscardingCaseCodeId = dr.DiscardingCaseCodeId
        .DiscardingSubCaseCodeId = dr.DiscardingSubCaseCodeId
        .DiscardingFolderCodeId = dr.DiscardingFolderCodeId
        .LastRollOuttedFileId = dr.LastRollOuttedFileId
        .FilesTotalCount = dr.FilesTotalCount
        .TotalCountExecuted = dr.TotalCountExecuted
        .TotalCountIsWaiting = dr.TotalCountIsWaiting
        .LastReportedDateService = dr.LastReportedDateService
        .RolloutType = CType(dr.RolloutType, Fundamentals.Enums.RolloutType)
      End With
    End Sub

    Private Function FileRolloutHistoryLoadByStatus_DR(status As Model.DocumentsAndFiles.FileRolloutHistory.RolloutStatus) As SqlClient.SqlDataReader
      Dim con As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlClient.SqlCommand("FileRolloutHistory_LoadByStatus", con)
      ' CInt sends the enum's underlying number. For example, a status member whose value is 2 is
      ' sent as 2.
      cmd.Parameters.Add("@Status", SqlDbType.Int).Value = CInt(status)
      cmd.CommandType = CommandType.StoredProcedure

      con.Open()
      Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Returns the rows that FileRolloutHistory_LoadActiveByFileTypeId yields for one file type and
    ''' rollout type. Which records count as active is decided inside the procedure, not here.
    ''' </summary>
    Public Overrides Function LoadActiveByFileTypeId(ByVal fileTypeId As Integer,
                                                     ByVal rolloutType As Fundamentals.Enums.RolloutType) As GartaNiaObjectList(Of Model.DocumentsAndFiles.FileRolloutHistory)
      Dim Result As New GartaNiaObjectList(Of Model.DocumentsAndFiles.FileRolloutHistory)
      Dim dr As FileRolloutHistoryLoadActiveByFileTypeId = Nothing
      Try
        ' The wrapper takes ownership of the reader returned by the _DR function, and the Finally
        ' below is what releases it.
        dr = New FileRolloutHistoryLoadActiveByFileTypeId(FileRolloutHistoryLoadActiveByFileTypeId_DR(fileTypeId, rolloutType))
        While dr.Read()
          Dim historyItem = Model.DocumentsAndFiles.FileRolloutHistory.Create(DatabaseProvider)
          ' Resolves to the FillProperties overload that takes
          ' FileRolloutHistoryLoadActiveByFileTypeId.
          FillProperties(historyItem, dr)
          Result.Add(historyItem)
        End While
      Finally
        If dr IsNot Nothing Then dr.Close()
      End Try
      Return Result
    End Function

    ''' <summary>
    ''' Dates are taken from the wrapper's GetDateTime-based getters. How a NULL column is
    ''' represented is left entirely to that helper.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.DocumentsAndFiles.FileRolloutHistory, dr As FileRolloutHistoryLoadActiveByFileTypeId)
      With ObjectData
        .FileRolloutHistoryId = dr.FileRolloutHistoryId
        .UserId = dr.UserId
        .FileTypeId = dr.FileTypeId
        .Status = CType(dr.Status, Model.DocumentsAndFiles.FileRolloutHistory.RolloutStatus)
        .Initiated = dr.Initiated
        .Started = dr.Started
        .Finished = dr.Finished
        .DiscardingCaseCodeId = dr.DiscardingCaseCodeId
        .DiscardingSubCaseCodeId = dr.DiscardingSubCaseCodeId
        .DiscardingFolderCodeId = dr.DiscardingFolderCodeId
        .LastRollOuttedFileId = dr.LastRollOuttedFileId
        .FilesTotalCount = dr.FilesTotalCount
        .TotalCountExecuted = dr.TotalCountExecuted
        .TotalCountIsWaiting = dr.TotalCountIsWaiting
        .LastReportedDateService = dr.LastReportedDateService
        .RolloutType = CType(dr.RolloutType, Fundamentals.Enums.RolloutType)
      End With
    End Sub

    Private Function FileRolloutHistoryLoadActiveByFileTypeId_DR(fileTypeId As Integer,
                                                                 rolloutType As Fundamentals.Enums.RolloutType) As SqlClient.SqlDataReader
      Dim con As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlClient.SqlCommand("FileRolloutHistory_LoadActiveByFileTypeId", con)
      cmd.Parameters.Add("@FileTypeId", SqlDbType.Int).Value = fileTypeId
      ' The enum is assigned directly rather than through CInt as Status is. The parameter is
      ' declared Int either way.
      cmd.Parameters.Add("@RolloutType", SqlDbType.Int).Value = rolloutType
      cmd.CommandType = CommandType.StoredProcedure

      con.Open()
      Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Takes only the first row the procedure returns, or Nothing if there is none. Which success
    ''' counts as last therefore depends on the procedure's ordering, because this method keeps row
    ''' one regardless of what follows.
    ''' </summary>
    Public Overrides Function LoadLastSuccessByFileTypeId(ByVal fileTypeId As Integer,
                                                          ByVal rolloutType As Fundamentals.Enums.RolloutType) As Model.DocumentsAndFiles.FileRolloutHistory
      Dim Result As Model.DocumentsAndFiles.FileRolloutHistory = Nothing
      Dim dr As FileRolloutHistoryLoadLastSuccessByFileTypeId = Nothing
      Try
        dr = New FileRolloutHistoryLoadLastSuccessByFileTypeId(FileRolloutHistoryLoadLastSuccessByFileTypeId_DR(fileTypeId, rolloutType))
        If dr.Read() Then
          ' Built through Create, the same way the list loaders build their items.
          Result = Model.DocumentsAndFiles.FileRolloutHistory.Create(DatabaseProvider)
          FillProperties(Result, dr)
        End If
      Finally
        If dr IsNot Nothing Then dr.Close()
      End Try
      Return Result
    End Function

    ''' <summary>
    ''' Identical to the other overloads apart from the wrapper type. It relies on the LastSuccess
    ''' procedure returning the same sixteen columns.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.DocumentsAndFiles.FileRolloutHistory, dr As FileRolloutHistoryLoadLastSuccessByFileTypeId)
      With ObjectData
        .FileRolloutHistoryId = dr.FileRolloutHistoryId
        .UserId = dr.UserId
        .FileTypeId = dr.FileTypeId
        .Status = CType(dr.Status, Model.DocumentsAndFiles.FileRolloutHistory.RolloutStatus)
        .Initiated = dr.Initiated
        .Started = dr.Started
        .Finished = dr.Finished
        .DiscardingCaseCodeId = dr.DiscardingCaseCodeId
        .DiscardingSubCaseCodeId = dr.DiscardingSubCaseCodeId
        .DiscardingFolderCodeId = dr.DiscardingFolderCodeId
        .LastRollOuttedFileId = dr.LastRollOuttedFileId
        .FilesTotalCount = dr.FilesTotalCount
        .TotalCountExecuted = dr.TotalCountExecuted
        .TotalCountIsWaiting = dr.TotalCountIsWaiting
        .LastReportedDateService = dr.LastReportedDateService
        .RolloutType = CType(dr.RolloutType, Fundamentals.Enums.RolloutType)
      End With
    End Sub

    Private Function FileRolloutHistoryLoadLastSuccessByFileTypeId_DR(fileTypeId As Integer,
                                                                      rolloutType As Fundamentals.Enums.RolloutType) As SqlClient.SqlDataReader
      Dim con As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlClient.SqlCommand("FileRolloutHistory_LoadLastSuccessByFileTypeId", con)
      cmd.Parameters.Add("@FileTypeId", SqlDbType.Int).Value = fileTypeId
      ' Both filters are required by the procedure call. Passing a rollout type different from the
      ' one the record was saved with can return Nothing even when a successful record exists for
      ' the file type.
      cmd.Parameters.Add("@RolloutType", SqlDbType.Int).Value = rolloutType
      cmd.CommandType = CommandType.StoredProcedure

      con.Open()
      Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Writes the record through FileRolloutHistory_Save and returns the id the procedure reports
    ''' as its RETURN value. The same id is copied onto the passed object when it differs.
    ''' </summary>
    Public Overrides Function Save(ByVal fileRolloutHistory As Model.DocumentsAndFiles.FileRolloutHistory) As Integer
      ' The connection and command are created before the Try. This lets the Finally close the
      ' connection and lets the return parameter be read after the Try ends.
      Dim con As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlClient.SqlCommand("FileRolloutHistory_Save", con)
      Try
        With cmd.Parameters
          ' The object's current id is sent together with the data. How the procedure uses it is
          ' determined by the procedure, not by this method.
          .Add("@FileRolloutHistoryId", SqlDbType.Int).Value = fileRolloutHistory.FileRolloutHistoryId
          .Add("@UserId", SqlDbType.Int).Value = fileRolloutHistory.UserId
          .Add("@FileTypeId", SqlDbType.Int).Value = fileRolloutHistory.FileTypeId
          .Add("@Status", SqlDbType.Int).Value = CInt(fileRolloutHistory.Status)
          ' Each date goes through GetSqlDateOrDBNull instead of being assigned directly. The
          ' value sent is whatever that helper produces for the model's date.
          .Add("@Initiated", SqlDbType.DateTime).Value = Functions.DateTime.GetSqlDateOrDBNull(fileRolloutHistory.Initiated)
          .Add("@Started", SqlDbType.DateTime).Value = Functions.DateTime.GetSqlDateOrDBNull(fileRolloutHistory.Started)
          .Add("@Finished", SqlDbType.DateTime).Value = Functions.DateTime.GetSqlDateOrDBNull(fileRolloutHistory.Finished)
          .Add("@DiscardingCaseCodeId", SqlDbType.Int).Value = fileRolloutHistory.DiscardingCaseCodeId
          .Add("@DiscardingSubCaseCodeId", SqlDbType.Int).Value = fileRolloutHistory.DiscardingSubCaseCodeId
          .Add("@DiscardingFolderCodeId", SqlDbType.Int).Value = fileRolloutHistory.DiscardingFolderCodeId
          .Add("@LastRollOuttedFileId", SqlDbType.Int).Value = fileRolloutHistory.LastRollOuttedFileId
          ' Sent as the enum value itself, unlike Status, which goes through CInt first.
          .Add("@RolloutType", SqlDbType.Int).Value = fileRolloutHistory.RolloutType
          ' The ReturnValue direction captures the integer the procedure hands back with RETURN.
          ' It is populated only once ExecuteNonQuery has completed.
          .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With

        cmd.CommandType = CommandType.StoredProcedure

        con.Open()
        ' ExecuteNonQuery is used because only the return value is needed. Any rows the procedure
        ' selects are discarded.
        cmd.ExecuteNonQuery()
      Catch ex As Exception
        ' Example: a FileTypeId of 12 produces "Error in DB provider of FileRolloutHistory.Save
        ' for FileTypeId: 12", followed by a new line and the full exception text.
        Dim msg As String = String.Format("Error in DB provider of FileRolloutHistory.Save for FileTypeId: {0}", fileRolloutHistory.FileTypeId.ToString)
        GartaNia.Fundamentals.Model.Log.LogException.LogFromService(DatabaseProvider, msg & vbNewLine & ex.ToString, GartaNia.Fundamentals.Model.Log.ExceptionType.Client)
      Finally
        ' Runs on success and failure alike. ADO.NET allows Close on a connection that never
        ' reached the open state.
        con.Close()
      End Try
      ' CType converts the parameter's object value to Integer. Under Visual Basic conversion
      ' rules, a Nothing value becomes 0.
      Dim Result As Integer = CType(cmd.Parameters.Item("@ReturnId").Value, Integer)
      ' Example: a model saved with id 0 for which the procedure returns 57 ends up with id 57,
      ' and 57 is returned. If the id already equals the result, the property is not reassigned.
      If fileRolloutHistory.FileRolloutHistoryId <> Result Then fileRolloutHistory.FileRolloutHistoryId = Result
      Return Result
    End Function

    ''' <summary>
    ''' Reader wrapper for FileRolloutHistory_LoadById results. Its fields hold column ordinals
    ''' rather than values, and each property reads the current row at that ordinal every time it is
    ''' accessed.
    ''' </summary>
    Private Class FileRolloutHistoryLoadById
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Hands the reader to the base class, through which the properties reach it as GartaNiaDB.
      ''' </summary>
      Sub New(ByVal dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Every field is an Integer, including those for date columns such as _Initiated, because
      ''' each one stores a column position and not the column's data.
      ''' </summary>
      Private _FileRolloutHistoryId As Integer
      Private _UserId As Integer
      Private _FileTypeId As Integer
      Private _Status As Integer
      Private _Initiated As Integer
      Private _Started As Integer
      Private _Finished As Integer
      Private _DiscardingCaseCodeId As Integer
      Private _DiscardingSubCaseCodeId As Integer
      Private _DiscardingFolderCodeId As Integer
      Private _LastRollOuttedFileId As Integer
      Private _FilesTotalCount As Integer
      Private _TotalCountExecuted As Integer
      Private _TotalCountIsWaiting As Integer
      Private _LastReportedDateService As Integer
      Private _RolloutType As Integer

      ''' <summary>
      ''' Looks up each column by name once, so the properties can then read by index.
      ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException if a name is missing from the
      ''' result, so the procedure must return all sixteen columns. The base class decides when this
      ''' runs.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _FileRolloutHistoryId = GartaNiaDB.SQLDataReader.GetOrdinal("FileRolloutHistoryId")
        _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
        _FileTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("FileTypeId")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _Initiated = GartaNiaDB.SQLDataReader.GetOrdinal("Initiated")
        _Started = GartaNiaDB.SQLDataReader.GetOrdinal("Started")
        _Finished = GartaNiaDB.SQLDataReader.GetOrdinal("Finished")
        _DiscardingCaseCodeId = GartaNiaDB.SQLDataReader.GetOrdinal("DiscardingCaseCodeId")
        _DiscardingSubCaseCodeId = GartaNiaDB.SQLDataReader.GetOrdinal("DiscardingSubCaseCodeId")
        _DiscardingFolderCodeId = GartaNiaDB.SQLDataReader.GetOrdinal("DiscardingFolderCodeId")
        _LastRollOuttedFileId = GartaNiaDB.SQLDataReader.GetOrdinal("LastRollOuttedFileId")
        _FilesTotalCount = GartaNiaDB.SQLDataReader.GetOrdinal("FilesTotalCount")
        _TotalCountExecuted = GartaNiaDB.SQLDataReader.GetOrdinal("TotalCountExecuted")
        _TotalCountIsWaiting = GartaNiaDB.SQLDataReader.GetOrdinal("TotalCountIsWaiting")
        _LastReportedDateService = GartaNiaDB.SQLDataReader.GetOrdinal("LastReportedDateService")
        _RolloutType = GartaNiaDB.SQLDataReader.GetOrdinal("RolloutType")
      End Sub

      ''' <summary>
      ''' Re-reads the reader's current row on every access. Its value changes after each Read and
      ''' is meaningful only while the reader is positioned on a row.
      ''' </summary>
      Public ReadOnly Property FileRolloutHistoryId As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileRolloutHistoryId)
        End Get
      End Property

      Public ReadOnly Property UserId As Integer
        Get
          Return GartaNiaDB.GetInteger(_UserId)
        End Get
      End Property

      Public ReadOnly Property FileTypeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileTypeId)
        End Get
      End Property

      Public ReadOnly Property Status As Integer
        Get
          Return GartaNiaDB.GetInteger(_Status)
        End Get
      End Property

      ''' <summary>
      ''' Date columns are read through GetDateTime. How it treats NULL or non-date content is
      ''' decided by that helper, not here.
      ''' </summary>
      Public ReadOnly Property Initiated As Date
        Get
          Return GartaNiaDB.GetDateTime(_Initiated)
        End Get
      End Property

      Public ReadOnly Property Started As Date
        Get
          Return GartaNiaDB.GetDateTime(_Started)
        End Get
      End Property

      Public ReadOnly Property Finished As Date
        Get
          Return GartaNiaDB.GetDateTime(_Finished)
        End Get
      End Property

      Public ReadOnly Property DiscardingCaseCodeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_DiscardingCaseCodeId)
        End Get
      End Property

      Public ReadOnly Property DiscardingSubCaseCodeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_DiscardingSubCaseCodeId)
        End Get
      End Property

      Public ReadOnly Property DiscardingFolderCodeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_DiscardingFolderCodeId)
        End Get
      End Property

      Public ReadOnly Property LastRollOuttedFileId As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastRollOuttedFileId)
        End Get
      End Property

      Public ReadOnly Property FilesTotalCount As Integer
        Get
          Return GartaNiaDB.GetInteger(_FilesTotalCount)
        End Get
      End Property

      Public ReadOnly Property TotalCountExecuted As Integer
        Get
          Return GartaNiaDB.GetInteger(_TotalCountExecuted)
        End Get
      End Property

      Public ReadOnly Property TotalCountIsWaiting As Integer
        Get
          Return GartaNiaDB.GetInteger(_TotalCountIsWaiting)
        End Get
      End Property

      Public ReadOnly Property LastReportedDateService As Date
        Get
          Return GartaNiaDB.GetDateTime(_LastReportedDateService)
        End Get
      End Property

      ''' <summary>
      ''' Returned as a plain Integer. FillProperties performs the cast to the RolloutType enum.
      ''' </summary>
      Public ReadOnly Property RolloutType As Integer
        Get
          Return GartaNiaDB.GetInteger(_RolloutType)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Same layout as the LoadById wrapper but bound to the result of
    ''' FileRolloutHistory_LoadByStatus. Because each procedure has its own wrapper, a change to one
    ''' procedure's columns is handled in that wrapper alone.
    ''' </summary>
    Private Class FileRolloutHistoryLoadByStatus
      Inherits Provider.StoredProcedureWrapperBase

      Sub New(ByVal dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Column positions in this procedure's result, filled by GetOrdinal and reused for every row
      ''' the loop reads.
      ''' </summary>
      Private _FileRolloutHistoryId As Integer
      Private _UserId As Integer
      Private _FileTypeId As Integer
      Private _Status As Integer
      Private _Initiated As Integer
      Private _Started As Integer
      Private _Finished As Integer
      Private _DiscardingCaseCodeId As Integer
      Private _DiscardingSubCaseCodeId As Integer
      Private _DiscardingFolderCodeId As Integer
      Private _LastRollOuttedFileId As Integer
      Private _FilesTotalCount As Integer
      Private _TotalCountExecuted As Integer
      Private _TotalCountIsWaiting As Integer
      Private _LastReportedDateService As Integer
      Private _RolloutType As Integer

      ''' <summary>
      ''' Ordinals are resolved by name, so the procedure may return its columns in any order. A
      ''' column missing from this procedure alone fails only here.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _FileRolloutHistoryId = GartaNiaDB.SQLDataReader.GetOrdinal("FileRolloutHistoryId")
        _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
        _FileTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("FileTypeId")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _Initiated = GartaNiaDB.SQLDataReader.GetOrdinal("Initiated")
        _Started = GartaNiaDB.SQLDataReader.GetOrdinal("Started")
        _Finished = GartaNiaDB.SQLDataReader.GetOrdinal("Finished")
        _DiscardingCaseCodeId = GartaNiaDB.SQLDataReader.GetOrdinal("DiscardingCaseCodeId")
        _DiscardingSubCaseCodeId = GartaNiaDB.SQLDataReader.GetOrdinal("DiscardingSubCaseCodeId")
        _DiscardingFolderCodeId = GartaNiaDB.SQLDataReader.GetOrdinal("DiscardingFolderCodeId")
        _LastRollOuttedFileId = GartaNiaDB.SQLDataReader.GetOrdinal("LastRollOuttedFileId")
        _FilesTotalCount = GartaNiaDB.SQLDataReader.GetOrdinal("FilesTotalCount")
        _TotalCountExecuted = GartaNiaDB.SQLDataReader.GetOrdinal("TotalCountExecuted")
        _TotalCountIsWaiting = GartaNiaDB.SQLDataReader.GetOrdinal("TotalCountIsWaiting")
        _LastReportedDateService = GartaNiaDB.SQLDataReader.GetOrdinal("LastReportedDateService")
        _RolloutType = GartaNiaDB.SQLDataReader.GetOrdinal("RolloutType")
      End Sub

      ''' <summary>
      ''' Read afresh for each row the LoadByStatus loop visits, because the ordinal stays fixed
      ''' while the row changes.
      ''' </summary>
      Public ReadOnly Property FileRolloutHistoryId As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileRolloutHistoryId)
        End Get
      End Property

      Public ReadOnly Property UserId As Integer
        Get
          Return GartaNiaDB.GetInteger(_UserId)
        End Get
      End Property

      Public ReadOnly Property FileTypeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileTypeId)
        End Get
      End Property

      Public ReadOnly Property Status As Integer
        Get
          Return GartaNiaDB.GetInteger(_Status)
        End Get
      End Property

      ''' <summary>
      ''' Initiated, Started and Finished all use the same date getter, so their NULL handling is
      ''' identical.
      ''' </summary>
      Public ReadOnly Property Initiated As Date
        Get
          Return GartaNiaDB.GetDateTime(_Initiated)
        End Get
      End Property

      Public ReadOnly Property Started As Date
        Get
          Return GartaNiaDB.GetDateTime(_Started)
        End Get
      End Property

      Public ReadOnly Property Finished As Date
        Get
          Return GartaNiaDB.GetDateTime(_Finished)
        End Get
      End Property

      Public ReadOnly Property DiscardingCaseCodeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_DiscardingCaseCodeId)
        End Get
      End Property

      Public ReadOnly Property DiscardingSubCaseCodeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_DiscardingSubCaseCodeId)
        End Get
      End Property

      Public ReadOnly Property DiscardingFolderCodeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_DiscardingFolderCodeId)
        End Get
      End Property

      Public ReadOnly Property LastRollOuttedFileId As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastRollOuttedFileId)
        End Get
      End Property

      Public ReadOnly Property FilesTotalCount As Integer
        Get
          Return GartaNiaDB.GetInteger(_FilesTotalCount)
        End Get
      End Property

      Public ReadOnly Property TotalCountExecuted As Integer
        Get
          Return GartaNiaDB.GetInteger(_TotalCountExecuted)
        End Get
      End Property

      Public ReadOnly Property TotalCountIsWaiting As Integer
        Get
          Return GartaNiaDB.GetInteger(_TotalCountIsWaiting)
        End Get
      End Property

      Public ReadOnly Property LastReportedDateService As Date
        Get
          Return GartaNiaDB.GetDateTime(_LastReportedDateService)
        End Get
      End Property

      ''' <summary>
      ''' Raw integer; the enum conversion happens in the matching FillProperties overload.
      ''' </summary>
      Public ReadOnly Property RolloutType As Integer
        Get
          Return GartaNiaDB.GetInteger(_RolloutType)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Wrapper over the FileRolloutHistory_LoadActiveByFileTypeId result. Its members mirror the
    ''' other wrappers one for one, which is what lets the matching FillProperties overload read the
    ''' same property names.
    ''' </summary>
    Private Class FileRolloutHistoryLoadActiveByFileTypeId
      Inherits Provider.StoredProcedureWrapperBase

      Sub New(ByVal dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Ordinals for this procedure's columns, valid for the lifetime of the reader passed to the
      ''' constructor.
      ''' </summary>
      Private _FileRolloutHistoryId As Integer
      Private _UserId As Integer
      Private _FileTypeId As Integer
      Private _Status As Integer
      Private _Initiated As Integer
      Private _Started As Integer
      Private _Finished As Integer
      Private _DiscardingCaseCodeId As Integer
      Private _DiscardingSubCaseCodeId As Integer
      Private _DiscardingFolderCodeId As Integer
      Private _LastRollOuttedFileId As Integer
      Private _FilesTotalCount As Integer
      Private _TotalCountExecuted As Integer
      Private _TotalCountIsWaiting As Integer
      Private _LastReportedDateService As Integer
      Private _RolloutType As Integer

      ''' <summary>
      ''' All sixteen names must appear in this procedure's result set, or GetOrdinal throws before
      ''' any row reaches the list.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _FileRolloutHistoryId = GartaNiaDB.SQLDataReader.GetOrdinal("FileRolloutHistoryId")
        _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
        _FileTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("FileTypeId")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _Initiated = GartaNiaDB.SQLDataReader.GetOrdinal("Initiated")
        _Started = GartaNiaDB.SQLDataReader.GetOrdinal("Started")
        _Finished = GartaNiaDB.SQLDataReader.GetOrdinal("Finished")
        _DiscardingCaseCodeId = GartaNiaDB.SQLDataReader.GetOrdinal("DiscardingCaseCodeId")
        _DiscardingSubCaseCodeId = GartaNiaDB.SQLDataReader.GetOrdinal("DiscardingSubCaseCodeId")
        _DiscardingFolderCodeId = GartaNiaDB.SQLDataReader.GetOrdinal("DiscardingFolderCodeId")
        _LastRollOuttedFileId = GartaNiaDB.SQLDataReader.GetOrdinal("LastRollOuttedFileId")
        _FilesTotalCount = GartaNiaDB.SQLDataReader.GetOrdinal("FilesTotalCount")
        _TotalCountExecuted = GartaNiaDB.SQLDataReader.GetOrdinal("TotalCountExecuted")
        _TotalCountIsWaiting = GartaNiaDB.SQLDataReader.GetOrdinal("TotalCountIsWaiting")
        _LastReportedDateService = GartaNiaDB.SQLDataReader.GetOrdinal("LastReportedDateService")
        _RolloutType = GartaNiaDB.SQLDataReader.GetOrdinal("RolloutType")
      End Sub

      ''' <summary>
      ''' Mapped onto the model's id by FillProperties, so the list items carry the ids the
      ''' procedure returned.
      ''' </summary>
      Public ReadOnly Property FileRolloutHistoryId As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileRolloutHistoryId)
        End Get
      End Property

      Public ReadOnly Property UserId As Integer
        Get
          Return GartaNiaDB.GetInteger(_UserId)
        End Get
      End Property

      Public ReadOnly Property FileTypeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileTypeId)
        End Get
      End Property

      Public ReadOnly Property Status As Integer
        Get
          Return GartaNiaDB.GetInteger(_Status)
        End Get
      End Property

      ''' <summary>
      ''' The date is read from the current row through the helper each time the property is
      ''' accessed, not cached.
      ''' </summary>
      Public ReadOnly Property Initiated As Date
        Get
          Return GartaNiaDB.GetDateTime(_Initiated)
        End Get
      End Property

      Public ReadOnly Property Started As Date
        Get
          Return GartaNiaDB.GetDateTime(_Started)
        End Get
      End Property

      Public ReadOnly Property Finished As Date
        Get
          Return GartaNiaDB.GetDateTime(_Finished)
        End Get
      End Property

      Public ReadOnly Property DiscardingCaseCodeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_DiscardingCaseCodeId)
        End Get
      End Property

      Public ReadOnly Property DiscardingSubCaseCodeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_DiscardingSubCaseCodeId)
        End Get
      End Property

      Public ReadOnly Property DiscardingFolderCodeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_DiscardingFolderCodeId)
        End Get
      End Property

      Public ReadOnly Property LastRollOuttedFileId As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastRollOuttedFileId)
        End Get
      End Property

      Public ReadOnly Property FilesTotalCount As Integer
        Get
          Return GartaNiaDB.GetInteger(_FilesTotalCount)
        End Get
      End Property

      Public ReadOnly Property TotalCountExecuted As Integer
        Get
          Return GartaNiaDB.GetInteger(_TotalCountExecuted)
        End Get
      End Property

      Public ReadOnly Property TotalCountIsWaiting As Integer
        Get
          Return GartaNiaDB.GetInteger(_TotalCountIsWaiting)
        End Get
      End Property

      ''' <summary>
      ''' Loaded onto the model but not sent by Save, so it reflects only what the database already
      ''' holds.
      ''' </summary>
      Public ReadOnly Property LastReportedDateService As Date
        Get
          Return GartaNiaDB.GetDateTime(_LastReportedDateService)
        End Get
      End Property

      Public ReadOnly Property RolloutType As Integer
        Get
          Return GartaNiaDB.GetInteger(_RolloutType)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Wrapper over the FileRolloutHistory_LoadLastSuccessByFileTypeId result.
    ''' LoadLastSuccessByFileTypeId reads at most one row through it.
    ''' </summary>
    Private Class FileRolloutHistoryLoadLastSuccessByFileTypeId
      Inherits Provider.StoredProcedureWrapperBase

      Sub New(ByVal dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Private _FileRolloutHistoryId As Integer
      Private _UserId As Integer
      Private _FileTypeId As Integer
      Private _Status As Integer
      Private _Initiated As Integer
      Private _Started As Integer
      Private _Finished As Integer
      Private _DiscardingCaseCodeId As Integer
      Private _DiscardingSubCaseCodeId As Integer
      Private _DiscardingFolderCodeId As Integer
      Private _LastRollOuttedFileId As Integer
      Private _FilesTotalCount As Integer
      Private _TotalCountExecuted As Integer
      Private _TotalCountIsWaiting As Integer
      Private _LastReportedDateService As Integer
      Private _RolloutType As Integer

      ''' <summary>
      ''' The same sixteen lookups as the other wrappers. A rename in this procedure's result needs
      ''' a change here only, plus in the property that reads it.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _FileRolloutHistoryId = GartaNiaDB.SQLDataReader.GetOrdinal("FileRolloutHistoryId")
        _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
        _FileTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("FileTypeId")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _Initiated = GartaNiaDB.SQLDataReader.GetOrdinal("Initiated")
        _Started = GartaNiaDB.SQLDataReader.GetOrdinal("Started")
        _Finished = GartaNiaDB.SQLDataReader.GetOrdinal("Finished")
        _DiscardingCaseCodeId = GartaNiaDB.SQLDataReader.GetOrdinal("DiscardingCaseCodeId")
        _DiscardingSubCaseCodeId = GartaNiaDB.SQLDataReader.GetOrdinal("DiscardingSubCaseCodeId")
        _DiscardingFolderCodeId = GartaNiaDB.SQLDataReader.GetOrdinal("DiscardingFolderCodeId")
        _LastRollOuttedFileId = GartaNiaDB.SQLDataReader.GetOrdinal("LastRollOuttedFileId")
        _FilesTotalCount = GartaNiaDB.SQLDataReader.GetOrdinal("FilesTotalCount")
        _TotalCountExecuted = GartaNiaDB.SQLDataReader.GetOrdinal("TotalCountExecuted")
        _TotalCountIsWaiting = GartaNiaDB.SQLDataReader.GetOrdinal("TotalCountIsWaiting")
        _LastReportedDateService = GartaNiaDB.SQLDataReader.GetOrdinal("LastReportedDateService")
        _RolloutType = GartaNiaDB.SQLDataReader.GetOrdinal("RolloutType")
      End Sub

      ''' <summary>
      ''' Copied onto the returned model, giving the caller the id of the record the procedure
      ''' chose.
      ''' </summary>
      Public ReadOnly Property FileRolloutHistoryId As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileRolloutHistoryId)
        End Get
      End Property

      Public ReadOnly Property UserId As Integer
        Get
          Return GartaNiaDB.GetInteger(_UserId)
        End Get
      End Property

      Public ReadOnly Property FileTypeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileTypeId)
        End Get
      End Property

      Public ReadOnly Property Status As Integer
        Get
          Return GartaNiaDB.GetInteger(_Status)
        End Get
      End Property

      ''' <summary>
      ''' Read only when the single Read in LoadLastSuccessByFileTypeId returned True, so it never
      ''' sees a reader without a current row.
      ''' </summary>
      Public ReadOnly Property Initiated As Date
        Get
          Return GartaNiaDB.GetDateTime(_Initiated)
        End Get
      End Property

      Public ReadOnly Property Started As Date
        Get
          Return GartaNiaDB.GetDateTime(_Started)
        End Get
      End Property

      Public ReadOnly Property Finished As Date
        Get
          Return GartaNiaDB.GetDateTime(_Finished)
        End Get
      End Property

      Public ReadOnly Property DiscardingCaseCodeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_DiscardingCaseCodeId)
        End Get
      End Property

      Public ReadOnly Property DiscardingSubCaseCodeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_DiscardingSubCaseCodeId)
        End Get
      End Property

      Public ReadOnly Property DiscardingFolderCodeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_DiscardingFolderCodeId)
        End Get
      End Property

      Public ReadOnly Property LastRollOuttedFileId As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastRollOuttedFileId)
        End Get
      End Property

      Public ReadOnly Property FilesTotalCount As Integer
        Get
          Return GartaNiaDB.GetInteger(_FilesTotalCount)
        End Get
      End Property

      Public ReadOnly Property TotalCountExecuted As Integer
        Get
          Return GartaNiaDB.GetInteger(_TotalCountExecuted)
        End Get
      End Property

      Public ReadOnly Property TotalCountIsWaiting As Integer
        Get
          Return GartaNiaDB.GetInteger(_TotalCountIsWaiting)
        End Get
      End Property

      ''' <summary>
      ''' Date read through the same helper as Initiated, Started and Finished.
      ''' </summary>
      Public ReadOnly Property LastReportedDateService As Date
        Get
          Return GartaNiaDB.GetDateTime(_LastReportedDateService)
        End Get
      End Property

      ''' <summary>
      ''' Integer taken from the current row. FillProperties casts it to the RolloutType enum
      ''' without a range check.
      ''' </summary>
      Public ReadOnly Property RolloutType As Integer
        Get
          Return GartaNiaDB.GetInteger(_RolloutType)
        End Get
      End Property

    End Class
#End Region

  End Class

End Namespace
