' Stores, loads, deletes and tests saved SQL Server connection definitions, and runs ad-hoc
' queries against them. Loads run a stored procedure through a _DR helper and wrap the reader in
' DatabaseConnectionLoadAll, which reads columns by cached ordinal. FillProperties then copies
' each row into a model and decrypts the stored password. Save encrypts the password before
' sending it and records the provider's UserId. TestConnection and ExecuteQuery connect with the
' definition's own ConnectionString rather than the provider's.
Imports GartaNia.Fundamentals.Functions

Namespace Model.Providers.Database.DatabaseConnection

  Public Class DatabaseConnection
    Inherits Providers.DatabaseConnection.DatabaseConnection

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Private ReadOnly Property DatabaseProvider As GartaNia.Fundamentals.Model.Providers.Database.Provider
      Get
        Return CType(Me.Provider, Database.Provider)
      End Get
    End Property

    ''' <summary>
    ''' The model is created before reading, so an unknown id returns an object with default values
    ''' rather than Nothing. The loop refills the same object for each row, so if several rows come
    ''' back the last one wins.
    ''' </summary>
    Public Overrides Function LoadById(connectionId As Integer) As Model.DatabaseConnection.DatabaseConnection
      Dim ObjectData As New Model.DatabaseConnection.DatabaseConnection(DatabaseProvider)
      Dim dr As DatabaseConnectionLoadAll
      Try
        dr = New DatabaseConnectionLoadAll(Me.DatabaseConnectioneLoadById_DR(connectionId))

        While dr.Read
          FillProperties(ObjectData, dr)
        End While
      Finally
        If Not dr Is Nothing Then dr.Close()
      End Try
      Return ObjectData
    End Function

    ''' <summary>
    ''' The returned reader owns the connection through CommandBehavior.CloseConnection, so the
    ''' connection closes when the caller closes the reader.
    ''' </summary>
    Private Function DatabaseConnectioneLoadById_DR(connectionId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
      Dim cn As New Microsoft.Data.SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim cm As New Microsoft.Data.SqlClient.SqlCommand("DatabaseConnection_LoadById", cn)
      cm.Parameters.Add("@ConnectionId", SqlDbType.Int).Value = connectionId
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Returns the RETURN value of DatabaseConnection_Save. The model's audit fields are not sent;
    ''' only the provider's UserId is.
    ''' </summary>
    Public Overrides Function Save(dbConnection As Model.DatabaseConnection.DatabaseConnection) As Integer
      Dim cn As New Microsoft.Data.SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim cm As New Microsoft.Data.SqlClient.SqlCommand("DatabaseConnection_Save", cn)
      Dim Result As Integer = 0
      Try
        With cm.Parameters
          Dim ObjectData As Model.DatabaseConnection.DatabaseConnection = dbConnection
          .Add("@ConnectionId", SqlDbType.Int).Value = ObjectData.ConnectionId
          .Add("@Name", SqlDbType.NVarChar, 50).Value = ObjectData.Name
          .Add("@ConnectionType", SqlDbType.Int).Value = ObjectData.ConnectionType
          .Add("@Server", SqlDbType.NVarChar, 50).Value = ObjectData.Server
          .Add("@Database", SqlDbType.NVarChar, 50).Value = ObjectData.Database
          .Add("@User", SqlDbType.NVarChar, 50).Value = ObjectData.User
          ' Only the encrypted form is sent, and FillProperties reverses it with
          ' Password.DecryptData, so both sides must use matching Password routines.
          .Add("@Password", SqlDbType.NVarChar, 250).Value = Password.EncryptData(ObjectData.Password)
          .Add("@UserId", SqlDbType.Int).Value = Me.DatabaseProvider.UserId
          .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With

        cm.CommandType = CommandType.StoredProcedure
        cn.Open()
        cm.ExecuteNonQuery()
        Result = System.Convert.ToInt32(cm.Parameters.Item("@ReturnId").Value)
      Finally
        ' Nothing is caught here, so exceptions reach the caller unwrapped; the Finally only
        ' closes the connection.
        cn.Close()
      End Try
      Return Result
    End Function

    ''' <summary>
    ''' Builds one model per row; an empty result gives an empty list.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.DatabaseConnection.DatabaseConnection)
      Dim ObjectList As New GartaNiaObjectList(Of Model.DatabaseConnection.DatabaseConnection)
      Dim dr As DatabaseConnectionLoadAll
      Try
        dr = New DatabaseConnectionLoadAll(Me.DatabaseConnectioneLoadAll_DR())

        While dr.Read
          Dim ObjectData As New Model.DatabaseConnection.DatabaseConnection(DatabaseProvider)
          FillProperties(ObjectData, dr)
          ObjectList.Add(ObjectData)
        End While
      Finally
        If Not dr Is Nothing Then dr.Close()
      End Try
      Return ObjectList
    End Function

    ''' <summary>
    ''' Turns the stored password back into plain text. The audit columns, including the user names,
    ''' are only read here and are never written by Save.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.DatabaseConnection.DatabaseConnection, dr As DatabaseConnectionLoadAll)
      ObjectData.ConnectionId = dr.ConnectionId
      ObjectData.Name = dr.Name
      ObjectData.ConnectionType = dr.ConnectionType
      ObjectData.Server = dr.Server
      ObjectData.Database = dr.Database
      ObjectData.User = dr.User
      ObjectData.Password = Password.DecryptData(dr.Password)
      ObjectData.Created = dr.Created
      ObjectData.CreatedBy = dr.CreatedBy
      ObjectData.LastEdited = dr.LastEdited
      ObjectData.LastEditedBy = dr.LastEditedBy
      ObjectData.CreatedByUserName = dr.CreatedByUserName
      ObjectData.LastEditedByUserName = dr.LastEditedByUserName
    End Sub

    Private Function DatabaseConnectioneLoadAll_DR() As Microsoft.Data.SqlClient.SqlDataReader
      Dim cn As New Microsoft.Data.SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim cm As New Microsoft.Data.SqlClient.SqlCommand("DatabaseConnection_LoadAll", cn)
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Reads no return value, so the caller gets no sign of whether a row was removed.
    ''' </summary>
    Public Overrides Sub Delete(connectionId As Integer)
      Dim cn As New Microsoft.Data.SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim cm As New Microsoft.Data.SqlClient.SqlCommand("DatabaseConnection_Delete", cn)
      Try
        cm.Parameters.Add("@ConnectionId", SqlDbType.Int).Value = connectionId

        cm.CommandType = CommandType.StoredProcedure
        cn.Open()
        cm.ExecuteNonQuery()
      Finally
        cn.Close()
      End Try
    End Sub

    ''' <summary>
    ''' An empty string means the open succeeded; otherwise the exception's message is returned
    ''' instead of thrown. It connects with dbConnection.ConnectionString, not the provider's.
    ''' </summary>
    Public Overrides Function TestConnection(dbConnection As Model.DatabaseConnection.DatabaseConnection) As String
      Try
        Dim cn As New Microsoft.Data.SqlClient.SqlConnection(dbConnection.ConnectionString)
        cn.Open()
        cn.Close()
      Catch ex As Exception
        Return ex.Message
      End Try
      Return String.Empty
    End Function

    ''' <summary>
    ''' Sends queryString as plain command text and, for each row, collects the first
    ''' ResultColumnCount columns as strings. Errors are not thrown: the message goes into
    ''' ExceptionMessage, and any rows read before the failure stay in Values.
    ''' </summary>
    Public Overrides Function ExecuteQuery(dbConnection As Model.DatabaseConnection.DatabaseConnection, queryString As String, ResultColumnCount As Integer) As Model.DatabaseConnection.QueryResultItem
      Dim Result As Model.DatabaseConnection.QueryResultItem = Model.DatabaseConnection.QueryResultItem.Create(Me.Provider)
      Dim cn As New Microsoft.Data.SqlClient.SqlConnection(dbConnection.ConnectionString)
      Try
        Dim cm As New Microsoft.Data.SqlClient.SqlCommand(queryString, cn)
        cn.Open()
        Dim dr As Microsoft.Data.SqlClient.SqlDataReader = cm.ExecuteReader
        While dr.Read
          Dim Row As New List(Of String)
          ' Asking for more columns than the row holds makes dr.Item throw, which lands in the
          ' Catch. For example, ResultColumnCount 2 on a row (7, NULL) gives "7" and an empty
          ' string, because DBNull's ToString is empty; ResultColumnCount 0 adds an empty list per
          ' row.
          For i As Integer = 0 To ResultColumnCount - 1
            Row.Add(dr.Item(i).ToString)
          Next
          Result.Values.Add(Row)
        End While
        dr.Close()
      Catch ex As Exception
        Result.ExceptionMessage = ex.Message
        Return Result
      Finally
        cn.Close()
      End Try
      Return Result
    End Function

#Region "Private functions - DataReaders"

    ''' <summary>
    ''' LoadAll and LoadById both wrap their readers in this class, so both procedures must return
    ''' all thirteen columns named in GetOrdinal.
    ''' </summary>
    Private Class DatabaseConnectionLoadAll
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' These are column positions filled by GetOrdinal, not values; the typed properties below
      ''' read through them.
      ''' </summary>
      Private _ConnectionId As Integer
      Private _Name As Integer
      Private _ConnectionType As Integer
      Private _Server As Integer
      Private _Database As Integer
      Private _User As Integer
      Private _Password As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _CreatedByUserName As Integer
      Private _LastEditedByUserName As Integer

      Protected Overrides Sub GetOrdinal()
        _ConnectionId = GartaNiaDB.SQLDataReader.GetOrdinal("ConnectionId")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _ConnectionType = GartaNiaDB.SQLDataReader.GetOrdinal("ConnectionType")
        _Server = GartaNiaDB.SQLDataReader.GetOrdinal("Server")
        _Database = GartaNiaDB.SQLDataReader.GetOrdinal("Database")
        _User = GartaNiaDB.SQLDataReader.GetOrdinal("User")
        _Password = GartaNiaDB.SQLDataReader.GetOrdinal("Password")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _CreatedByUserName = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedByUserName")
        _LastEditedByUserName = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedByUserName")
      End Sub

      Public ReadOnly Property ConnectionId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ConnectionId)
        End Get
      End Property

      Public ReadOnly Property Name As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property ConnectionType As Integer
        Get
          Return GartaNiaDB.GetInteger(_ConnectionType)
        End Get
      End Property

      Public ReadOnly Property Server As String
        Get
          Return GartaNiaDB.GetString(_Server)
        End Get
      End Property

      Public ReadOnly Property Database As String
        Get
          Return GartaNiaDB.GetString(_Database)
        End Get
      End Property

      Public ReadOnly Property User As String
        Get
          Return GartaNiaDB.GetString(_User)
        End Get
      End Property

      Public ReadOnly Property Password As String
        Get
          Return GartaNiaDB.GetString(_Password)
        End Get
      End Property

      Public ReadOnly Property Created As Date
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property LastEdited As Date
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedByUserName As String
        Get
          Return GartaNiaDB.GetString(_CreatedByUserName)
        End Get
      End Property

      Public ReadOnly Property LastEditedByUserName As String
        Get
          Return GartaNiaDB.GetString(_LastEditedByUserName)
        End Get
      End Property

    End Class
#End Region

  End Class

End Namespace
