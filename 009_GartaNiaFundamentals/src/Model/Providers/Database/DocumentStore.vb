' Maps document-store records between SQL Server stored procedures and the DocumentStore model
' through the base provider's connection string. Load methods call a private *_DR function that
' opens a connection and returns a live SqlDataReader. That reader is wrapped in a private class
' that resolves column ordinals, and FillProperties copies the current row into a new model,
' decrypting the password. Write methods open their own connection, run one procedure and read its
' integer RETURN value. Save encrypts a non-empty password and every load path decrypts it, so the
' two directions must stay paired.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Functions

Namespace Model.Providers.Database
  ''' <summary>
  ''' Every method opens a fresh SqlConnection from the provider's connection string, so no
  ''' connection or reader is kept between calls and the class holds no state beyond the provider.
  ''' </summary>
  Public Class DocumentStore
    Inherits Providers.DocumentStore

    ''' <summary>
    ''' The provider goes to the base class and is read back through DatabaseProvider, both for its
    ''' connection string and to construct each loaded model.
    ''' </summary>
    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

#Region "   Properties  "

    ''' <summary>
    ''' Returns the base class's provider as this namespace's Provider type, which supplies
    ''' ConnectionString to every command here.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Provider
      Get
        Return MyBase.Provider
      End Get
    End Property

#End Region

#Region "   Methods  "

    Public Overrides Function LoadByIdWithoutPassword(ByVal documentStoreId As Integer) As Fundamentals.Model.DocumentStore
      Throw New NotImplementedException("LoadByIdWithoutPassword")
    End Function

    ''' <summary>
    ''' Populates a single object given a value object given the primary key
    ''' </summary>
    Public Overrides Function LoadById(ByVal documentStoreId As Integer) As Fundamentals.Model.DocumentStore
      ' Stays Nothing unless a row is read, so an id with no matching row makes LoadById return
      ' Nothing rather than throw.
      Dim returnValue As GartaNia.Fundamentals.Model.DocumentStore

      Dim dr As DocumentStoreLoadById
      Try
        'Open data base reader
        dr = New DocumentStoreLoadById(LoadById_DR(documentStoreId))

        ' Only the first row is used; any further rows for the same id are ignored. The wrapper's
        ' properties read the row this Read advanced to, so FillProperties must run before any
        ' further Read.
        If dr.Read() Then
          returnValue = New GartaNia.Fundamentals.Model.DocumentStore(DatabaseProvider)
          FillProperties(returnValue, dr)
        End If
      Finally
        ' The connection opened in LoadById_DR is bound to its reader through
        ' CommandBehavior.CloseConnection, so it is released when that reader closes; this Finally
        ' does so on both the success and the exception path.
        If dr IsNot Nothing Then
          'Close data reader.
          dr.Close()
        End If
      End Try

      Return returnValue
    End Function

    ''' <summary>
    ''' Asks DocumentStore_HasDocuments about the id and turns the procedure's RETURN value into a
    ''' Boolean: CBool maps 0 to False and any other integer to True, so RETURN 0 gives False and
    ''' RETURN 5 gives True.
    ''' </summary>
    Public Overrides Function InUse(documentStoreId As Integer) As Boolean
      Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("DocumentStore_HasDocuments", connection)
      Dim result As Boolean

      'Add call parameters
      command.Parameters.Add("@Id", SqlDbType.Int).Value = documentStoreId
      'Add call return value parameter
      command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = System.Data.ParameterDirection.ReturnValue
      ' StoredProcedure makes the command text a procedure name, so the ReturnValue parameter is
      ' bound to the procedure's RETURN statement rather than to a result column.
      command.CommandType = System.Data.CommandType.StoredProcedure

      Try
        connection.Open()
        command.ExecuteNonQuery()
      Finally
        connection.Close()
        connection.Dispose()
      End Try
      ' The return parameter is filled when ExecuteNonQuery completes, so it can still be read
      ' after the connection is closed. If the call throws, the Finally releases the connection
      ' and this line is never reached.
      result = CBool(command.Parameters("@ReturnId").Value)
      Return result

    End Function

    ''' <summary>
    ''' Runs DocumentStore_CheckName with an id and a name and reports the RETURN value as a
    ''' Boolean, nonzero giving True; what the procedure compares is decided on the server.
    ''' </summary>
    Public Overrides Function CheckName(ByVal id As Integer, ByVal name As String) As Boolean
      Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("DocumentStore_CheckName", connection)
      Dim result As Boolean

      command.Parameters.Add("@Id", SqlDbType.Int).Value = id
      ' With a size of 30 set, SqlClient sends at most 30 characters of the name, so a longer name
      ' reaches the procedure cut to its first 30 characters.
      command.Parameters.Add("@name", SqlDbType.NVarChar, 30).Value = name
      command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = System.Data.ParameterDirection.ReturnValue
      command.CommandType = System.Data.CommandType.StoredProcedure

      Try
        connection.Open()
        command.ExecuteNonQuery()
      Finally
        connection.Close()
        connection.Dispose()
      End Try
      ' Same conversion as InUse: RETURN 0 gives False, RETURN 1 or any other nonzero value gives
      ' True.
      result = CBool(command.Parameters("@ReturnId").Value)
      Return result

    End Function

    ''' <summary>
    ''' Runs DocumentStore_Delete for the id. No row count or return value is read, so the caller
    ''' gets no result either way; only an exception from Open or ExecuteNonQuery reaches it.
    ''' </summary>
    Public Overrides Sub Delete(ByVal id As Integer)
      Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("DocumentStore_Delete", connection)

      command.Parameters.Add("@Id", SqlDbType.Int).Value = id
      command.CommandType = System.Data.CommandType.StoredProcedure

      Try
        connection.Open()
        command.ExecuteNonQuery()
      Finally
        connection.Close()
      End Try

    End Sub

    ''' <summary>
    ''' Sends every field of the model to DocumentStore_Save and returns the procedure's RETURN
    ''' value unchanged; what that integer means is decided by the procedure. Exceptions propagate
    ''' after the Finally closes the connection.
    ''' </summary>
    Public Overrides Function Save(ByVal documentStore As Fundamentals.Model.DocumentStore) As Integer
      Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("DocumentStore_Save", connection)
      Dim result As Integer = 0

      ' Parameters are built inside the Try, so an exception while reading the model's properties
      ' still passes through the Finally; Close on a connection that was never opened does
      ' nothing.
      Try
        With documentStore
          command.Parameters.Add("@Id", SqlDbType.Int).Value = .Id
          command.Parameters.Add("@Path", SqlDbType.NVarChar, 255).Value = .Path
          command.Parameters.Add("@Type", SqlDbType.Int).Value = .Type
          command.Parameters.Add("@Alias", SqlDbType.NVarChar, 30).Value = .Alias
          command.Parameters.Add("@UserName", SqlDbType.NVarChar, 50).Value = .UserName
          command.Parameters.Add("@Domain", SqlDbType.NVarChar, 50).Value = .Domain
          ' Only a non-empty password goes through Password.EncryptData; an empty one is sent as
          ' is. Every load path passes the stored value through Password.DecryptData, so a change
          ' here needs the matching change in FillProperties.
          If .Password.Length > 0 Then
            command.Parameters.Add("@Password", SqlDbType.NVarChar, 370).Value = Password.EncryptData(.Password)
          Else
            command.Parameters.Add("@Password", SqlDbType.NVarChar, 370).Value = .Password
          End If
          command.Parameters.Add("@Url", SqlDbType.NVarChar, 255).Value = .Url
          command.Parameters.Add("@NameDS", SqlDbType.NVarChar, 255).Value = .Name
          ' No size is given, so SqlClient sizes this parameter from the value it is assigned.
          command.Parameters.Add("@FixedStorePath", SqlDbType.NVarChar).Value = .FixedStorePath
          'Add call return value parameter
          command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = System.Data.ParameterDirection.ReturnValue

        End With
        command.CommandType = System.Data.CommandType.StoredProcedure

        connection.Open()
        command.ExecuteNonQuery()
        ' CInt reads the integer from the procedure's RETURN statement; it is available only
        ' because ExecuteNonQuery has completed.
        result = CInt(command.Parameters("@ReturnId").Value)

      Finally
        connection.Close()
      End Try

      Return result
    End Function

    ''' <summary>
    ''' Builds one model per row of DocumentStore_SelectAll in result-set order. Zero rows gives an
    ''' empty list, not Nothing, because the list is created before the reader is opened.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Fundamentals.Model.DocumentStore)
      Dim returnValue As New GartaNiaObjectList(Of Fundamentals.Model.DocumentStore)

      Dim dr As DocumentStoreLoadAll
      Try
        'Open data base reader
        dr = New DocumentStoreLoadAll(DocumentStoreLoadAll_DR)

        ' Ordinals resolved by the wrapper stay valid for every row of the same result set, so
        ' each pass reads the new row through the same column positions.
        While dr.Read
          ' A new model per row is needed because the list holds references; reusing one object
          ' would leave every entry showing the last row.
          Dim pObjectData As New GartaNia.Fundamentals.Model.DocumentStore(DatabaseProvider)

          FillProperties(pObjectData, dr)

          returnValue.Add(pObjectData)

        End While

      Finally
        If dr IsNot Nothing Then
          'Close data reader.
          dr.Close()
        End If
      End Try

      Return returnValue


    End Function

    ''' <summary>
    ''' Three overloads with identical bodies exist because each reader wrapper is a separate
    ''' private class; the compiler picks one by the wrapper type passed in. A new column must be
    ''' added to all three and to each wrapper's GetOrdinal.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.DocumentStore, ByVal dr As DocumentStoreLoadById)
      ObjectData.Alias = dr.Alias
      ObjectData.Domain = dr.Domain
      ObjectData.Id = dr.Id
      ObjectData.Name = dr.Name
      ' The stored value is decrypted here, so the model always holds the plain password while the
      ' database holds what Save wrote.
      ObjectData.Password = Password.DecryptData(dr.Password)
      ObjectData.Path = dr.Path
      ' CType to an enum performs no range check, so a Type value with no matching member, for
      ' example 99, is kept as an undefined enum value rather than rejected.
      ObjectData.Type = CType(dr.Type, Fundamentals.Enums.DocumentStoreType)
      ObjectData.Url = dr.Url
      ObjectData.UserName = dr.UserName
      ObjectData.FixedStorePath = dr.FixedStorePath
    End Sub

    ''' <summary>
    ''' Same copy as the LoadById overload, for rows read by LoadAll.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.DocumentStore, ByVal dr As DocumentStoreLoadAll)
      ObjectData.Alias = dr.Alias
      ObjectData.Domain = dr.Domain
      ObjectData.Id = dr.Id
      ObjectData.Name = dr.Name
      ObjectData.Password = Password.DecryptData(dr.Password)
      ObjectData.Path = dr.Path
      ObjectData.Type = CType(dr.Type, Fundamentals.Enums.DocumentStoreType)
      ObjectData.Url = dr.Url
      ObjectData.UserName = dr.UserName
      ObjectData.FixedStorePath = dr.FixedStorePath
    End Sub


    ''' <summary>
    ''' Same copy again, for the row read by GetDefault.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.DocumentStore, ByVal dr As DocumentStoreGetDefault)
      ObjectData.Alias = dr.Alias
      ObjectData.Domain = dr.Domain
      ObjectData.Id = dr.Id
      ObjectData.Name = dr.Name
      ObjectData.Password = Password.DecryptData(dr.Password)
      ObjectData.Path = dr.Path
      ObjectData.Type = CType(dr.Type, Fundamentals.Enums.DocumentStoreType)
      ObjectData.Url = dr.Url
      ObjectData.UserName = dr.UserName
      ObjectData.FixedStorePath = dr.FixedStorePath
    End Sub


    Public Overrides Function Validate(ByVal documentStore As Fundamentals.Model.DocumentStore) As Boolean
      Throw New NotImplementedException()
    End Function

    Public Overrides Function ValidateHomeDirectory(ByVal documentStore As Fundamentals.Model.DocumentStore) As Boolean
      Throw New NotImplementedException()
    End Function

    Public Overrides Function ValidateAll(ByVal documentStore As Fundamentals.Model.DocumentStore, ByRef errorList As GartaNiaObjectList(Of String)) As Boolean
      Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Same single-row pattern as LoadById against DocumentStore_GetDefaultDocumentStore: Nothing
    ''' when the procedure returns no row, and only the first row when it returns several.
    ''' </summary>
    Public Overrides Function GetDefault() As Model.DocumentStore
      Dim returnValue As Model.DocumentStore

      Dim dr As DocumentStoreGetDefault
      Try
        'Open data base reader
        dr = New DocumentStoreGetDefault(GetDefault_DR)

        If dr.Read() Then
          returnValue = New GartaNia.Fundamentals.Model.DocumentStore(DatabaseProvider)
          FillProperties(returnValue, dr)
        End If
      Finally
        ' Closing the wrapper releases the connection opened by GetDefault_DR, on success and on
        ' exception alike.
        If dr IsNot Nothing Then
          'Close data reader.
          dr.Close()
        End If
      End Try

      Return returnValue
    End Function

#Region "   Reader  "
    ''' <summary>
    ''' Opens a connection and returns the live reader; the caller owns both, and closing the reader
    ''' closes the connection because of CommandBehavior.CloseConnection.
    ''' </summary>
    Private Function LoadById_DR(ByVal id As Integer) As SqlDataReader
      Dim readerConnector As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim readerCommand As New SqlCommand("DocumentStore_SelectById", readerConnector)

      'Add call parameters
      readerCommand.Parameters.Add("@Id", System.Data.SqlDbType.Int).Value = id

      'Command is an StoredProcedure
      readerCommand.CommandType = System.Data.CommandType.StoredProcedure

      'Open connections
      readerConnector.Open()

      'Execute command
      'Close connection after read whole recordset
      Try
        Return readerCommand.ExecuteReader(System.Data.CommandBehavior.CloseConnection)
      Catch
        ' If ExecuteReader fails there is no reader to carry the connection, so it is closed here
        ' before Throw rethrows the same exception. A failed Open needs no cleanup, since nothing
        ' is open yet.
        readerConnector.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Same pattern as LoadById_DR, with no parameters, for DocumentStore_SelectAll.
    ''' </summary>
    Private Function DocumentStoreLoadAll_DR() As SqlDataReader
      Dim readerConnector As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim readerCommand As New SqlCommand("DocumentStore_SelectAll", readerConnector)

      'Command is an StoredProcedure
      readerCommand.CommandType = System.Data.CommandType.StoredProcedure

      'Open connections
      readerConnector.Open()

      'Execute command
      'Close connection after read whole recordset
      Try
        Return readerCommand.ExecuteReader(System.Data.CommandBehavior.CloseConnection)
      Catch
        readerConnector.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Same pattern again, with no parameters, for DocumentStore_GetDefaultDocumentStore.
    ''' </summary>
    Private Function GetDefault_DR() As SqlDataReader
      Dim readerConnector As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim readerCommand As New SqlCommand("DocumentStore_GetDefaultDocumentStore", readerConnector)

      'Command is an StoredProcedure
      readerCommand.CommandType = System.Data.CommandType.StoredProcedure

      'Open connections
      readerConnector.Open()

      'Execute command
      'Close connection after read whole recordset
      Try
        Return readerCommand.ExecuteReader(System.Data.CommandBehavior.CloseConnection)
      Catch
        readerConnector.Close()
        Throw
      End Try
    End Function


#Region "   Wrapper for Execute Reader  "
    ''' <summary>
    ''' Adapts the reader from LoadById_DR: GetOrdinal stores each column's position once, and each
    ''' property reads that position from the reader's current row through GartaNiaDB.
    ''' </summary>
    Private Class DocumentStoreLoadById
      Inherits Provider.StoredProcedureWrapperBase
      ' Declaring Column variables
      Private _Id As Integer
      ''' <summary>
      ''' Each field holds a column position within the result set, not a column value.
      ''' </summary>
      Private _Path As Integer
      Private _Alias As Integer
      Private _Type As Integer
      Private _UserName As Integer
      Private _Domain As Integer
      Private _Password As Integer
      Private _Url As Integer
      ''' <summary>
      ''' Server and Database are resolved by name like the rest, so the procedure's result set must
      ''' include those columns too.
      ''' </summary>
      Private _Server As Integer
      Private _Database As Integer
      Private _Name As Integer
      Private _FixedStorePath As Integer

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Column names must match those returned by DocumentStore_SelectById exactly as written
      ''' here.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
        _Path = GartaNiaDB.SQLDataReader.GetOrdinal("Path")
        _Alias = GartaNiaDB.SQLDataReader.GetOrdinal("Alias")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _UserName = GartaNiaDB.SQLDataReader.GetOrdinal("UserName")
        _Domain = GartaNiaDB.SQLDataReader.GetOrdinal("Domain")
        _Password = GartaNiaDB.SQLDataReader.GetOrdinal("Password")
        _Url = GartaNiaDB.SQLDataReader.GetOrdinal("Url")
        _Server = GartaNiaDB.SQLDataReader.GetOrdinal("Server")
        _Database = GartaNiaDB.SQLDataReader.GetOrdinal("Database")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _FixedStorePath = GartaNiaDB.SQLDataReader.GetOrdinal("FixedStorePath")
      End Sub

      ''' <summary>
      ''' Returns the value at the cached position for whichever row Read last advanced to.
      ''' </summary>
      Public ReadOnly Property Id() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property Path() As String
        Get
          Return GartaNiaDB.GetString(_Path)
        End Get
      End Property

      Public ReadOnly Property [Alias]() As String
        Get
          Return GartaNiaDB.GetString(_Alias)
        End Get
      End Property

      ''' <summary>
      ''' Returned as a raw Integer; FillProperties converts it to DocumentStoreType.
      ''' </summary>
      Public ReadOnly Property Type() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Public ReadOnly Property UserName() As String
        Get
          Return GartaNiaDB.GetString(_UserName)
        End Get
      End Property

      Public ReadOnly Property Domain() As String
        Get
          Return GartaNiaDB.GetString(_Domain)
        End Get
      End Property

      ''' <summary>
      ''' Returns the stored form of the password; decryption happens only in FillProperties.
      ''' </summary>
      Public ReadOnly Property Password() As String
        Get
          Return GartaNiaDB.GetString(_Password)
        End Get
      End Property

      Public ReadOnly Property Url() As String
        Get
          Return GartaNiaDB.GetString(_Url)
        End Get
      End Property

      Public ReadOnly Property Server() As String
        Get
          Return GartaNiaDB.GetString(_Server)
        End Get
      End Property

      Public ReadOnly Property Database() As String
        Get
          Return GartaNiaDB.GetString(_Database)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      ''' <summary>
      ''' Like the other string columns, read through GartaNiaDB.GetString at its cached ordinal.
      ''' </summary>
      Public ReadOnly Property FixedStorePath() As String
        Get
          Return GartaNiaDB.GetString(_FixedStorePath)
        End Get
      End Property


    End Class

    ''' <summary>
    ''' Same layout as DocumentStoreLoadById, wrapping the reader from DocumentStoreLoadAll_DR,
    ''' whose result set is read row by row.
    ''' </summary>
    Private Class DocumentStoreLoadAll
      Inherits Provider.StoredProcedureWrapperBase
      ' Declaring Column variables
      Private _Id As Integer
      Private _Path As Integer
      Private _Alias As Integer
      Private _Type As Integer
      Private _UserName As Integer
      Private _Domain As Integer
      Private _Password As Integer
      Private _Url As Integer
      Private _Server As Integer
      Private _Database As Integer
      Private _Name As Integer
      Private _FixedStorePath As Integer

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Names must match the columns returned by DocumentStore_SelectAll.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
        _Path = GartaNiaDB.SQLDataReader.GetOrdinal("Path")
        _Alias = GartaNiaDB.SQLDataReader.GetOrdinal("Alias")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _UserName = GartaNiaDB.SQLDataReader.GetOrdinal("UserName")
        _Domain = GartaNiaDB.SQLDataReader.GetOrdinal("Domain")
        _Password = GartaNiaDB.SQLDataReader.GetOrdinal("Password")
        _Url = GartaNiaDB.SQLDataReader.GetOrdinal("Url")
        _Server = GartaNiaDB.SQLDataReader.GetOrdinal("Server")
        _Database = GartaNiaDB.SQLDataReader.GetOrdinal("Database")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _FixedStorePath = GartaNiaDB.SQLDataReader.GetOrdinal("FixedStorePath")
      End Sub

      ''' <summary>
      ''' Reads the current row, so each LoadAll pass sees the id of the row just read.
      ''' </summary>
      Public ReadOnly Property Id() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property Path() As String
        Get
          Return GartaNiaDB.GetString(_Path)
        End Get
      End Property

      Public ReadOnly Property [Alias]() As String
        Get
          Return GartaNiaDB.GetString(_Alias)
        End Get
      End Property

      ''' <summary>
      ''' Raw integer, turned into DocumentStoreType by FillProperties.
      ''' </summary>
      Public ReadOnly Property Type() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Public ReadOnly Property UserName() As String
        Get
          Return GartaNiaDB.GetString(_UserName)
        End Get
      End Property

      Public ReadOnly Property Domain() As String
        Get
          Return GartaNiaDB.GetString(_Domain)
        End Get
      End Property

      Public ReadOnly Property Password() As String
        Get
          Return GartaNiaDB.GetString(_Password)
        End Get
      End Property

      Public ReadOnly Property Url() As String
        Get
          Return GartaNiaDB.GetString(_Url)
        End Get
      End Property

      Public ReadOnly Property Server() As String
        Get
          Return GartaNiaDB.GetString(_Server)
        End Get
      End Property

      Public ReadOnly Property Database() As String
        Get
          Return GartaNiaDB.GetString(_Database)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property FixedStorePath() As String
        Get
          Return GartaNiaDB.GetString(_FixedStorePath)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Same layout again, wrapping the reader from GetDefault_DR.
    ''' </summary>
    Private Class DocumentStoreGetDefault
      Inherits Provider.StoredProcedureWrapperBase
      ' Declaring Column variables
      Private _Id As Integer
      Private _Path As Integer
      Private _Alias As Integer
      Private _Type As Integer
      Private _UserName As Integer
      Private _Domain As Integer
      Private _Password As Integer
      Private _Url As Integer
      Private _Server As Integer
      Private _Database As Integer
      Private _Name As Integer
      Private _FixedStorePath As Integer

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Names must match the columns returned by DocumentStore_GetDefaultDocumentStore.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
        _Path = GartaNiaDB.SQLDataReader.GetOrdinal("Path")
        _Alias = GartaNiaDB.SQLDataReader.GetOrdinal("Alias")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _UserName = GartaNiaDB.SQLDataReader.GetOrdinal("UserName")
        _Domain = GartaNiaDB.SQLDataReader.GetOrdinal("Domain")
        _Password = GartaNiaDB.SQLDataReader.GetOrdinal("Password")
        _Url = GartaNiaDB.SQLDataReader.GetOrdinal("Url")
        _Server = GartaNiaDB.SQLDataReader.GetOrdinal("Server")
        _Database = GartaNiaDB.SQLDataReader.GetOrdinal("Database")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _FixedStorePath = GartaNiaDB.SQLDataReader.GetOrdinal("FixedStorePath")
      End Sub

      Public ReadOnly Property Id() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property Path() As String
        Get
          Return GartaNiaDB.GetString(_Path)
        End Get
      End Property

      Public ReadOnly Property [Alias]() As String
        Get
          Return GartaNiaDB.GetString(_Alias)
        End Get
      End Property

      Public ReadOnly Property Type() As Integer
        Get
          ' Raw integer, turned into DocumentStoreType by FillProperties.
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Public ReadOnly Property UserName() As String
        Get
          Return GartaNiaDB.GetString(_UserName)
        End Get
      End Property

      Public ReadOnly Property Domain() As String
        Get
          Return GartaNiaDB.GetString(_Domain)
        End Get
      End Property

      Public ReadOnly Property Password() As String
        Get
          Return GartaNiaDB.GetString(_Password)
        End Get
      End Property

      Public ReadOnly Property Url() As String
        Get
          Return GartaNiaDB.GetString(_Url)
        End Get
      End Property

      Public ReadOnly Property Server() As String
        Get
          Return GartaNiaDB.GetString(_Server)
        End Get
      End Property

      Public ReadOnly Property Database() As String
        Get
          Return GartaNiaDB.GetString(_Database)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property FixedStorePath() As String
        Get
          ' Read at its cached ordinal from the single row GetDefault uses.
          Return GartaNiaDB.GetString(_FixedStorePath)
        End Get
      End Property
    End Class

#End Region

#End Region

#End Region

  End Class


End Namespace
