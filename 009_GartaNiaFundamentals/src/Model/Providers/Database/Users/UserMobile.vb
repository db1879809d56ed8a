' Stores and reads mobile device sessions for users in the database through stored procedures.
' LogIn registers a device for a user and receives a session guid. Load finds that session again
' by guid and device id. UpdateLastRequest, Expire, SavePlayerId and DeleteOldMobileDevices change
' stored sessions, and GetCurrentConnectionCount and LoadAll report on them. Reads open a
' SqlDataReader with CloseConnection and wrap it in a private reader class that resolves column
' indexes. FillProperties then copies one row into a model object. Every method opens its own
' connection from the provider's connection string, and none keeps a connection or reader after it
' returns.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Providers.Database.Users

  Public Class UserMobile

    Inherits Fundamentals.Model.Providers.Users.UserMobile

    ''' <summary>
    ''' The constructor accepts only the database Provider type, which is the type this cast expects
    ''' back from the inherited Provider.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Provider
    Get
       Return CType(Me.Provider, Provider)
    End Get
    End Property

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Returns Nothing when no row matches, because uModel is only assigned inside the If. Only the
    ''' first row is read, and the wrapper is closed in Finally even when filling the model throws.
    ''' </summary>
    Public Overrides Function Load(guid As Guid, deviceId As String) As Fundamentals.Model.Users.UserMobile
      Dim dr As UserMobileLoadByGuid
      Dim uModel As Fundamentals.Model.Users.UserMobile
      Try
        ' The guid and the device id are both passed to the lookup, so the same guid sent with a
        ' different device id is resolved by the procedure, not here.
        dr = New UserMobileLoadByGuid(UserMobileLoadByGuid_DR(guid, deviceId))
        If dr.Read Then
          uModel = New Fundamentals.Model.Users.UserMobile(DatabaseProvider)
          FillProperties(uModel, dr)
        End If
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try
      Return uModel
    End Function

    ''' <summary>
    ''' The user id, device, device type and license count all go to the procedure, which decides
    ''' whether a session is issued and returns its guid through an output parameter.
    ''' </summary>
    Public Overrides Function LogIn(userId As Integer, deviceType As Integer, deviceId As String, userMobileLicenseCount As Integer) As Guid
      Dim Guid As Guid

      Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim comm As New SqlCommand("UserMobile_LogIn", conn)

      comm.Parameters.Add("@userId", SqlDbType.Int).Value = userId
      comm.Parameters.Add("@deviceId", SqlDbType.NVarChar, 200).Value = deviceId
      comm.Parameters.Add("@deviceType", SqlDbType.Int).Value = deviceType
      comm.Parameters.Add("@userMobileLicenseCount", SqlDbType.Int).Value = userMobileLicenseCount
      comm.Parameters.Add("@guid", SqlDbType.UniqueIdentifier).Direction = ParameterDirection.Output
      comm.CommandType = CommandType.StoredProcedure

      Try
        conn.Open()
        comm.ExecuteNonQuery()
      Finally
        conn.Close()
      End Try

      ' Output parameter values stay readable on the command after the connection has been closed
      ' in Finally.
      Dim o As Object = comm.Parameters("@guid").Value

      ' A null or DBNull output becomes Guid.Empty, so the caller gets a value instead of a cast
      ' exception.
      If o Is Nothing OrElse o Is DBNull.Value Then
        Guid = Guid.Empty
      Else
        Guid = CType(o, Guid)
      End If

      Return Guid
    End Function

    ''' <summary>
    ''' Identifies the session by both guid and device id and closes the connection in Finally, even
    ''' when the procedure fails.
    ''' </summary>
    Public Overrides Sub UpdateLastRequest(guid As Guid, deviceId As String)
      Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim comm As New SqlCommand("UserMobile_UpdateLastRequest", conn)

      Try
        comm.Parameters.Add("@guid", SqlDbType.UniqueIdentifier).Value = guid
        comm.Parameters.Add("@deviceId", SqlDbType.NVarChar, 200).Value = deviceId
        comm.CommandType = CommandType.StoredProcedure

        conn.Open()
        comm.ExecuteNonQuery()

      Finally
        conn.Close()

      End Try
    End Sub


    ''' <summary>
    ''' The returned reader owns the connection through CloseConnection, so the caller must close
    ''' the reader to release it. If opening or executing fails, the connection is closed here and
    ''' the exception is rethrown.
    ''' </summary>
    Public Function UserMobileLoadByGuid_DR(guid As Guid, deviceId As String) As SqlDataReader
      Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim comm As New SqlCommand("UserMobile_LoadByGuid", conn)

      comm.Parameters.Add("@guid", SqlDbType.UniqueIdentifier).Value = guid
      comm.Parameters.Add("@deviceId", SqlDbType.NVarChar, 200).Value = deviceId
      comm.CommandType = CommandType.StoredProcedure

      Try
        conn.Open()

        Return comm.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        conn.Close()
        Throw
      End Try

    End Function

    ''' <summary>
    ''' Same contract as the load-by-guid reader: closing the returned reader also closes its
    ''' connection.
    ''' </summary>
    Function UserMobileLoadAll_DR() As SqlDataReader
      Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim comm As New SqlCommand("UserMobile_LoadAll", conn)

      comm.CommandType = CommandType.StoredProcedure

      conn.Open()

      Return comm.ExecuteReader(CommandBehavior.CloseConnection)

    End Function

    ''' <summary>
    ''' Copies one row into the model. The GUID column arrives as text and is parsed with New Guid,
    ''' so it must be in a guid string format. The Expire column is stored in the Expires property.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Fundamentals.Model.Users.UserMobile, ByVal dr As UserMobileLoadByGuid)

      ObjectData.UserMobileId = dr.UserMobileId
      ObjectData.UserId = dr.UserId
      ObjectData.GUID = New Guid(dr.GUID)
      ObjectData.LastRequest = dr.LastRequest
      ObjectData.DeviceId = dr.DeviceId
      ObjectData.DeviceType = dr.DeviceType
      ObjectData.Expires = dr.Expire
      ObjectData.FirstRequest = dr.FirstRequest
      ObjectData.UserName = dr.UserName
      ObjectData.PlayerId = dr.PlayerId

    End Sub

    ''' <summary>
    ''' Matches the overload above field for field. It exists because the two reader wrappers are
    ''' separate types, and overload resolution picks this one for LoadAll.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Fundamentals.Model.Users.UserMobile, ByVal dr As UserMobileLoadAll)

      ObjectData.UserMobileId = dr.UserMobileId
      ObjectData.UserId = dr.UserId
      ObjectData.GUID = New Guid(dr.GUID)
      ObjectData.LastRequest = dr.LastRequest
      ObjectData.DeviceId = dr.DeviceId
      ObjectData.DeviceType = dr.DeviceType
      ObjectData.Expires = dr.Expire
      ObjectData.FirstRequest = dr.FirstRequest
      ObjectData.UserName = dr.UserName
      ObjectData.PlayerId = dr.PlayerId

    End Sub

    ''' <summary>
    ''' Marks one session as expired by its row id. The connection is closed in Finally whether or
    ''' not the procedure succeeds.
    ''' </summary>
    Public Overrides Sub Expire(userMobileId As Integer)
      Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim comm As New SqlCommand("UserMobile_Expire", conn)

      Try
        comm.Parameters.Add("@userMobileId", SqlDbType.Int).Value = userMobileId
        comm.CommandType = CommandType.StoredProcedure

        conn.Open()
        comm.ExecuteNonQuery()

      Finally
        conn.Close()

      End Try
    End Sub

    ''' <summary>
    ''' Builds one model per row, in the order the reader returns them, and returns an empty list
    ''' when there are no rows. The wrapper is closed in Finally, which ends the reader opened with
    ''' CloseConnection.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Fundamentals.Model.Users.UserMobile)
      Dim dr As UserMobileLoadAll
      Dim oList As GartaNiaObjectList(Of Fundamentals.Model.Users.UserMobile) = New GartaNiaObjectList(Of Fundamentals.Model.Users.UserMobile)
      Try
        dr = New UserMobileLoadAll(UserMobileLoadAll_DR)
        While dr.Read()
          Dim uModel = New Fundamentals.Model.Users.UserMobile(DatabaseProvider)
          FillProperties(uModel, dr)
          oList.Add(uModel)
        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return oList

    End Function

    ''' <summary>
    ''' Reads the count from an output parameter and returns 0 when the procedure leaves it null.
    ''' </summary>
    Public Overrides Function GetCurrentConnectionCount() As Integer
      Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim comm As New SqlCommand("UserMobile_GetCurrentConnectionCount", conn)
      comm.Parameters.Add("@CurrentConnectionCount", SqlDbType.Int).Direction = ParameterDirection.Output
      comm.CommandType = CommandType.StoredProcedure

      Try
        conn.Open()
        comm.ExecuteNonQuery()
      Finally
        conn.Close()
      End Try

      ' The output value is read after the connection has closed; it remains on the parameter
      ' object.
      Dim o As Object = comm.Parameters("@CurrentConnectionCount").Value

      If o IsNot Nothing AndAlso o IsNot DBNull.Value Then
        Return CInt(o)
      Else
        Return 0
      End If
    End Function

    ''' <summary>
    ''' Stores the player id for one session row, sending it as NVarChar with a length of 200.
    ''' </summary>
    Public Overrides Sub SavePlayerId(userMobileId As Integer, playerId As String)
      Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim comm As New SqlCommand("UserMobile_SavePlayerId", conn)

      Try
        comm.Parameters.Add("@UserMobileId", SqlDbType.Int).Value = userMobileId
        comm.Parameters.Add("@PlayerId", SqlDbType.NVarChar, 200).Value = playerId
        comm.CommandType = CommandType.StoredProcedure

        conn.Open()
        comm.ExecuteNonQuery()

      Finally
        conn.Close()

      End Try
    End Sub

    ''' <summary>
    ''' Takes no arguments, so which devices count as old is decided entirely by the procedure.
    ''' </summary>
    Public Overrides Sub DeleteOldMobileDevices()
      Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim comm As New SqlCommand("UserMobile_DeleteOldMobileDevices", conn)

      Try
        comm.CommandType = CommandType.StoredProcedure

        conn.Open()
        comm.ExecuteNonQuery()

      Finally
        conn.Close()

      End Try
    End Sub

    ''' <summary>
    ''' Gives typed access to the columns of the load-by-guid result. It is private, so the column
    ''' layout is known only to this class and FillProperties.
    ''' </summary>
    Private Class UserMobileLoadByGuid

      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' These fields hold column indexes found by GetOrdinal, not row values. For example, _GUID
      ''' is an Integer because it stores the position of the GUID column.
      ''' </summary>
      Private _UserMobileId As Integer
      Private _UserId As Integer
      Private _GUID As Integer
      Private _FirstRequest As Integer
      Private _LastRequest As Integer
      Private _Expire As Integer
      Private _DeviceId As Integer
      Private _DeviceType As Integer
      Private _PlayerId As Integer
      Private _UserName As Integer

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves each column name to its index once, so the property getters read by index.
      ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException if the procedure stops returning
      ''' one of these columns.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _UserMobileId = GartaNiaDB.SQLDataReader.GetOrdinal("UserMobileId")
        _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
        _GUID = GartaNiaDB.SQLDataReader.GetOrdinal("GUID")
        _FirstRequest = GartaNiaDB.SQLDataReader.GetOrdinal("FirstRequest")
        _LastRequest = GartaNiaDB.SQLDataReader.GetOrdinal("LastRequest")
        _Expire = GartaNiaDB.SQLDataReader.GetOrdinal("Expire")
        _DeviceId = GartaNiaDB.SQLDataReader.GetOrdinal("DeviceId")
        _DeviceType = GartaNiaDB.SQLDataReader.GetOrdinal("DeviceType")
        _PlayerId = GartaNiaDB.SQLDataReader.GetOrdinal("PlayerId")
        _UserName = GartaNiaDB.SQLDataReader.GetOrdinal("UserName")
      End Sub

      Public ReadOnly Property UserMobileId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_UserMobileId)
        End Get
      End Property

      Public ReadOnly Property UserId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_UserId)
        End Get
      End Property

      Public ReadOnly Property GUID() As String
        Get
          ' Unlike the other getters, this reads the raw column value through the reader's indexer
          ' and turns it into a string for FillProperties to parse.
          Return GartaNiaDB.SQLDataReader(_GUID).ToString()
        End Get
      End Property

      Public ReadOnly Property FirstRequest() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_FirstRequest)
        End Get
      End Property

      Public ReadOnly Property LastRequest() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastRequest)
        End Get
      End Property

      Public ReadOnly Property Expire() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Expire)
        End Get
      End Property

      Public ReadOnly Property DeviceId() As String
        Get
          Return GartaNiaDB.GetString(_DeviceId)
        End Get
      End Property

      Public ReadOnly Property DeviceType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DeviceType)
        End Get
      End Property

      Public ReadOnly Property PlayerId() As String
        Get
          Return GartaNiaDB.GetString(_PlayerId)
        End Get
      End Property

      Public ReadOnly Property UserName() As String
        Get
          Return GartaNiaDB.GetString(_UserName)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Has the same columns and getters as UserMobileLoadByGuid, wrapping the LoadAll reader. A
    ''' change to either result set's columns must be made in both classes and in both
    ''' FillProperties overloads.
    ''' </summary>
    Private Class UserMobileLoadAll

      Inherits Provider.StoredProcedureWrapperBase

      Private _UserMobileId As Integer
      Private _UserId As Integer
      Private _GUID As Integer
      Private _FirstRequest As Integer
      Private _LastRequest As Integer
      Private _Expire As Integer
      Private _DeviceId As Integer
      Private _DeviceType As Integer
      Private _PlayerId As Integer
      Private _UserName As Integer

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves each column name to its index once, just as the load-by-guid wrapper does.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _UserMobileId = GartaNiaDB.SQLDataReader.GetOrdinal("UserMobileId")
        _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
        _GUID = GartaNiaDB.SQLDataReader.GetOrdinal("GUID")
        _FirstRequest = GartaNiaDB.SQLDataReader.GetOrdinal("FirstRequest")
        _LastRequest = GartaNiaDB.SQLDataReader.GetOrdinal("LastRequest")
        _Expire = GartaNiaDB.SQLDataReader.GetOrdinal("Expire")
        _DeviceId = GartaNiaDB.SQLDataReader.GetOrdinal("DeviceId")
        _DeviceType = GartaNiaDB.SQLDataReader.GetOrdinal("DeviceType")
        _PlayerId = GartaNiaDB.SQLDataReader.GetOrdinal("PlayerId")
        _UserName = GartaNiaDB.SQLDataReader.GetOrdinal("UserName")
      End Sub

      Public ReadOnly Property UserMobileId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_UserMobileId)
        End Get
      End Property

      Public ReadOnly Property UserId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_UserId)
        End Get
      End Property

      Public ReadOnly Property GUID() As String
        Get
          ' Returns the GUID column as a string, which FillProperties parses back into a Guid.
          Return GartaNiaDB.SQLDataReader(_GUID).ToString()
        End Get
      End Property

      Public ReadOnly Property FirstRequest() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_FirstRequest)
        End Get
      End Property

      Public ReadOnly Property LastRequest() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastRequest)
        End Get
      End Property

      Public ReadOnly Property Expire() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Expire)
        End Get
      End Property

      Public ReadOnly Property DeviceId() As String
        Get
          Return GartaNiaDB.GetString(_DeviceId)
        End Get
      End Property

      Public ReadOnly Property DeviceType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DeviceType)
        End Get
      End Property

      Public ReadOnly Property PlayerId() As String
        Get
          Return GartaNiaDB.GetString(_PlayerId)
        End Get
      End Property

      Public ReadOnly Property UserName() As String
        Get
          Return GartaNiaDB.GetString(_UserName)
        End Get
      End Property

    End Class

  End Class

End Namespace
