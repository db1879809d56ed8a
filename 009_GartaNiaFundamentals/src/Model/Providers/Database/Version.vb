' Manages version records through stored procedures: loading all of them or one by id, saving,
' deleting, checking a name, checking whether a version is in use, and asking for a newer version.
' The load methods get an open SqlDataReader from a private helper and wrap it in VersionLoadAll
' or VersionLoadById to read columns by cached ordinal. They then map each row with the matching
' FillProperties overload. The remaining methods each open their own connection, run
' ExecuteNonQuery, read a return value or output parameter, and close the connection in a Finally
' block, so no connection is shared between calls.
Imports System.ComponentModel
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.LicenseManager.Reporting
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Providers.Database.SQLWrapper

Namespace Model.Providers.Database
  Public Class Version
    Inherits Providers.Version

    ''' <summary>
    ''' Casts the base Provider to the database provider for its ConnectionString. CType throws
    ''' InvalidCastException when the instance was created with another provider type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Model.Providers.Database.Provider
      Get
        Return CType(Provider, Model.Providers.Database.Provider)
      End Get
    End Property

    Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Asks Version_CheckName about a name for a version id and turns the procedure's integer
    ''' return value into a Boolean: 0 gives False, and any other value gives True.
    ''' </summary>
    Public Overrides Function CheckName(versionId As Integer, name As String) As Boolean
      Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim sqlCommand As New SqlCommand("Version_CheckName", sqlConnection)

      sqlCommand.Parameters.Add("@VersionId", SqlDbType.Int).Value = versionId
      ' With Size 12, SqlClient sends at most 12 characters, so a longer name is checked in its
      ' shortened form.
      sqlCommand.Parameters.Add("@Name", SqlDbType.NVarChar, 12).Value = name
      ' A ReturnValue parameter receives the procedure's RETURN value. Its name only serves to
      ' look it up again after the call.
      sqlCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

      sqlCommand.CommandType = CommandType.StoredProcedure
      Try
        sqlConnection.Open()
        sqlCommand.ExecuteNonQuery()
      Finally
        sqlConnection.Close()
      End Try

      ' The return value is filled in when ExecuteNonQuery completes, so it can still be read
      ' after the connection has been closed.
      Dim returnValue As Boolean = CType(sqlCommand.Parameters("@ReturnId").Value, Boolean)

      sqlConnection.Dispose()

      Return returnValue
    End Function

    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.LicenseManager.Reporting.Version)
      Dim returnObjectList As New GartaNiaObjectList(Of Model.LicenseManager.Reporting.Version)
      ' Stays Nothing if VersionLoadAll_DR throws, so the Finally block then skips the Close.
      Dim dr As Version.VersionLoadAll

      Try
        dr = New Version.VersionLoadAll(VersionLoadAll_DR())

        ' Returns every row of Version_LoadAll in the order the reader gives them. No rows gives
        ' an empty list.
        While dr.Read
          Dim objectData As New Model.LicenseManager.Reporting.Version(DatabaseProvider)
          FillProperties(objectData, dr)
          returnObjectList.Add(objectData)
        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return returnObjectList
    End Function

    ''' <summary>
    ''' Overload for the VersionLoadAll wrapper. The VersionLoadById overload below copies the same
    ''' four columns, and the compiler chooses between them by the wrapper's type.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Model.LicenseManager.Reporting.Version, ByVal dr As Version.VersionLoadAll)
      ObjectData.VersionId = dr.VersionId
      ObjectData.VersionName = dr.Name
      ObjectData.IsBeta = dr.IsBeta
      ObjectData.Unsupported = dr.Unsupported
    End Sub

    ''' <summary>
    ''' Returns an open reader that owns its connection through CloseConnection. The caller must
    ''' close it to release the connection.
    ''' </summary>
    Private Function VersionLoadAll_DR() As Microsoft.Data.SqlClient.SqlDataReader
      Dim sqlConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("Version_LoadAll", sqlConnection)
      sqlCommand.CommandType = CommandType.StoredProcedure

      sqlConnection.Open()

      Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Sends the version's four fields to Version_Save and returns the procedure's RETURN value as
    ''' the id.
    ''' </summary>
    Public Overrides Function Save(version As Model.LicenseManager.Reporting.Version) As Integer
      Dim sqlConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("Version_Save", sqlConnection)
      Dim newId As Integer

      Try
        With version
          sqlCommand.Parameters.Add("@VersionId", SqlDbType.Int).Value = .VersionId
          ' Like CheckName, this uses a 12-character NVarChar, so names longer than 12 characters
          ' are sent shortened.
          sqlCommand.Parameters.Add("@Name", SqlDbType.NVarChar, 12).Value = .VersionName
          sqlCommand.Parameters.Add("@IsBeta", SqlDbType.Bit).Value = .IsBeta
          sqlCommand.Parameters.Add("@Unsupported", SqlDbType.Bit).Value = .Unsupported
        End With

        ' Read back into newId inside the Try, before the Finally block closes the connection. If
        ' the call throws, the error propagates and nothing is returned.
        sqlCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

        sqlCommand.CommandType = CommandType.StoredProcedure
        sqlConnection.Open()
        sqlCommand.ExecuteNonQuery()

        ' return value
        newId = CType(sqlCommand.Parameters("@ReturnId").Value, Integer)
      Finally
        sqlConnection.Close()
      End Try

      Return newId
    End Function

    ''' <summary>
    ''' Returns True when Version_InUse returns a nonzero value and False when it returns 0. The
    ''' value is read after the Finally block has closed the connection, which a ReturnValue
    ''' parameter allows.
    ''' </summary>
    Public Overrides Function InUse(versionId As Integer) As Boolean
      Dim sqlConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("Version_InUse", sqlConnection)
      Try
        sqlCommand.Parameters.Add("@VersionId", SqlDbType.Int).Value = versionId
        sqlCommand.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

        sqlCommand.CommandType = CommandType.StoredProcedure
        sqlConnection.Open()
        sqlCommand.ExecuteNonQuery()

      Finally
        sqlConnection.Close()
      End Try

      Return CType(sqlCommand.Parameters("@ReturnResult").Value, Boolean)
    End Function

    ''' <summary>
    ''' Returns Nothing when Version_LoadById yields no row, because objectData is assigned only
    ''' inside the If. If several rows come back, only the first is read.
    ''' </summary>
    Public Overrides Function LoadById(versionId As Integer) As Model.LicenseManager.Reporting.Version
      Dim objectData As Model.LicenseManager.Reporting.Version
      Dim dr As VersionLoadById

      Try
        ' If this throws, dr stays Nothing and the Finally block has nothing to close.
        dr = New VersionLoadById(VersionLoadById_DR(versionId))

        If dr.Read Then
          objectData = New Model.LicenseManager.Reporting.Version(DatabaseProvider)
          FillProperties(objectData, dr)
        End If
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return objectData
    End Function

    Private Sub FillProperties(objectData As Model.LicenseManager.Reporting.Version, dr As VersionLoadById)
      objectData.VersionId = dr.VersionId
      objectData.VersionName = dr.Name
      objectData.IsBeta = dr.IsBeta
      objectData.Unsupported = dr.Unsupported
    End Sub

    Private Function VersionLoadById_DR(versionId As Integer) As SqlDataReader
      Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim sqlCommand As New SqlCommand("Version_LoadById", sqlConnection)

      sqlCommand.Parameters.Add("@VersionId", SqlDbType.Int).Value = versionId

      sqlCommand.CommandType = CommandType.StoredProcedure
      sqlConnection.Open()

      Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    Public Overrides Function CheckIfNewerVersionExists(version As String) As String
      Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim sqlCommand As New SqlCommand("Version_CheckIfNewerVersionExists", sqlConnection)

      Try
        sqlCommand.Parameters.Add("@version", SqlDbType.NVarChar, 20).Value = version
        sqlCommand.Parameters.Add("@NewerVersion", SqlDbType.NVarChar, 20).Direction = ParameterDirection.Output
        sqlCommand.CommandType = CommandType.StoredProcedure
        sqlConnection.Open()

        sqlCommand.ExecuteNonQuery()

        Return sqlCommand.Parameters("@NewerVersion").Value.ToString
      Finally
        sqlConnection.Close()
      End Try
    End Function

    ''' <summary>
    ''' Runs Version_Delete for one id. Whether any row was removed is not reported back to the
    ''' caller.
    ''' </summary>
    Public Overrides Sub Delete(versionId As Integer)
      Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim sqlCommand As New SqlCommand("Version_Delete", sqlConnection)

      sqlCommand.Parameters.Add("@VersionId", SqlDbType.Int).Value = versionId

      sqlCommand.CommandType = CommandType.StoredProcedure
      Try
        sqlConnection.Open()

        sqlCommand.ExecuteNonQuery()
      Finally
        ' Runs whether Open or ExecuteNonQuery failed or not, so the connection is always closed
        ' and any error still reaches the caller.
        sqlConnection.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Both nested wrappers read the same four columns by ordinal. Name comes back through
    ''' GetString and the two flags through GetBoolean.
    ''' </summary>
    Private Class VersionLoadAll
      Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Caches the four ordinals by name. All four columns must be in the result of
      ''' Version_LoadAll, or GetOrdinal throws IndexOutOfRangeException.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _VersionId = SQLDataReader.GetOrdinal("VersionId")
        _Name = SQLDataReader.GetOrdinal("Name")
        _IsBeta = SQLDataReader.GetOrdinal("IsBeta")
        _Unsupported = SQLDataReader.GetOrdinal("Unsupported")
      End Sub

      Private _VersionId As Integer
      Private _Name As Integer
      Private _IsBeta As Integer
      Private _Unsupported As Integer

      '$GetProperties
      Public ReadOnly Property VersionId() As Integer
        Get
          Return GetInteger(_VersionId)
        End Get
      End Property
      Public ReadOnly Property Name() As String
        Get
          Return GetString(_Name)
        End Get
      End Property
      Public ReadOnly Property IsBeta() As Boolean
        Get
          Return GetBoolean(_IsBeta)
        End Get
      End Property
      Public ReadOnly Property Unsupported() As Boolean
        Get
          Return GetBoolean(_Unsupported)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Has the same column layout as VersionLoadAll, but is a type of its own so that each loader
    ''' binds to its own FillProperties overload.
    ''' </summary>
    Private Class VersionLoadById
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves the same four column names for the Version_LoadById result, so that procedure
      ''' must return all of them.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _VersionId = SQLDataReader.GetOrdinal("VersionId")
        _Name = SQLDataReader.GetOrdinal("Name")
        _IsBeta = SQLDataReader.GetOrdinal("IsBeta")
        _Unsupported = SQLDataReader.GetOrdinal("Unsupported")
      End Sub

      Private _VersionId As Integer
      Private _Name As Integer
      Private _IsBeta As Integer
      Private _Unsupported As Integer

      Public ReadOnly Property VersionId() As Integer
        Get
          Return GetInteger(_VersionId)
        End Get
      End Property
      Public ReadOnly Property Name() As String
        Get
          Return GetString(_Name)
        End Get
      End Property
      Public ReadOnly Property IsBeta() As Boolean
        Get
          Return GetBoolean(_IsBeta)
        End Get
      End Property
      Public ReadOnly Property Unsupported() As Boolean
        Get
          Return GetBoolean(_Unsupported)
        End Get
      End Property
    End Class
  End Class
End Namespace
