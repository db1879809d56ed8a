' Stores and looks up authenticator sessions in SQL Server through stored procedures, for the
' provider-neutral base class it overrides. Track sends one session's user, key, IP address and
' user agent in a single call and hands back the procedure's return value. GetLatestSession gets a
' reader from a helper that gives the connection to the reader. It wraps the reader in a nested
' class that resolves column positions by name, then copies the first row into a new model object
' through FillProperties. Every call uses the connection string of the provider passed to the
' constructor.
Imports Microsoft.Data.SqlClient
Namespace Model.Providers.Database.Web
Public Class AuthenticatorSession
  Inherits Providers.Web.AuthenticatorSession

  Public Sub New(ByVal provider As Provider)
    MyBase.New(provider)
  End Sub

  ''' <summary>
  ''' Casts the inherited provider to the database provider type so its connection string can be
  ''' read; CType throws InvalidCastException if the base was given a provider of another kind.
  ''' </summary>
  Private ReadOnly Property DatabaseProvider As Provider
    Get
      Return CType(Provider, Provider)
    End Get
  End Property

#Region " Track "

  Public Overrides Function Track(ByVal userId As Integer, ByVal sessionKey As String, ByVal ipAddress As String, ByVal userAgent As String) As Integer
    Dim returnId As Integer
    Using cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("AuthenticatorSession_Track", cn)
      With cm.Parameters
        .Add("@UserId", SqlDbType.Int).Value = userId
        .Add("@SessionKey ", SqlDbType.NVarChar).Value = sessionKey
        .Add("@IpAddress", SqlDbType.NVarChar).Value = ipAddress
        .Add("@UserAgent", SqlDbType.NVarChar).Value = userAgent
        ' Direction ReturnValue binds this parameter to the procedure's RETURN status, whatever
        ' its name, so the id Track returns is whatever the procedure returns with RETURN.
        .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      End With
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      cm.ExecuteNonQuery()
      cn.Close()
      ' The return value is filled as soon as ExecuteNonQuery completes, so reading it after the
      ' connection is closed still works.
      returnId = CType(cm.Parameters("@ReturnId").Value, Integer)
    End Using
    Return returnId
  End Function

#End Region

#Region " GetLatestSession "

  ''' <summary>
  ''' Copies every column of the reader's current row into the model object; call it only after Read
  ''' returned True, since the wrapper's properties read the row the reader stands on.
  ''' </summary>
  Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Web.AuthenticatorSession, ByVal dr As AuthenticatorSessionGetLatestSession)
    With ObjectData
      .AuthenticatorSessionId = dr.AuthenticatorSessionId
      .UserId = dr.UserId
      .SessionKey = dr.SessionKey
      .LastValidated = dr.LastValidated
      .UserAgent = dr.UserAgent
      .IpAddress = dr.IpAddress
    End With
  End Sub

  ''' <summary>
  ''' Returns Nothing when no row matches; an exception while loading is passed on to the caller.
  ''' Only the first row is used, so the ordering that makes it the latest is left to the
  ''' procedure.
  ''' </summary>
  Public Overrides Function GetLatestSession(userId As Integer, sessionKey As String) As Fundamentals.Model.Web.AuthenticatorSession
    Dim returnValue As GartaNia.Fundamentals.Model.Web.AuthenticatorSession = Nothing
    Dim dr As AuthenticatorSessionGetLatestSession = Nothing
    Try
      dr = New AuthenticatorSessionGetLatestSession(AuthenticatorSessionGetLatestSession_DR(userId, sessionKey))
      If dr.Read Then
        returnValue = New GartaNia.Fundamentals.Model.Web.AuthenticatorSession(DatabaseProvider)
        FillProperties(returnValue, dr)
      End If
    Finally
      If dr IsNot Nothing Then dr.Close()
    End Try
    Return returnValue
  End Function

  ''' <summary>
  ''' The connection opened here belongs to the returned reader through
  ''' CommandBehavior.CloseConnection, so closing the reader is what releases it.
  ''' </summary>
  Private Function AuthenticatorSessionGetLatestSession_DR(userId As Integer, sessionKey As String) As SqlDataReader
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlCommand("AuthenticatorSession_GetLatestSession", cn) With {.CommandType = CommandType.StoredProcedure}
    cm.Parameters.Add("@SessionKey", SqlDbType.NVarChar).Value = sessionKey
    cm.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
    cn.Open()
    Return cm.ExecuteReader(CommandBehavior.CloseConnection)
  End Function

  ''' <summary>
  ''' Read-only view over the reader: the underscore fields hold column positions rather than
  ''' values, and each property reads the current row at the moment it is called.
  ''' </summary>
  Private Class AuthenticatorSessionGetLatestSession
    Inherits Provider.StoredProcedureWrapperBase

    Sub New(ByVal dataReader As SqlDataReader)
      MyBase.New(dataReader)
    End Sub

    ''' <summary>
    ''' Resolves each column's position by name; SqlDataReader.GetOrdinal throws
    ''' IndexOutOfRangeException when the result lacks one of these columns, so renaming a column in
    ''' the procedure needs the matching string changed here.
    ''' </summary>
    Protected Overrides Sub GetOrdinal()
      _AuthenticatorSessionId = SQLDataReader.GetOrdinal("AuthenticatorSessionId")
      _UserId = SQLDataReader.GetOrdinal("UserId")
      _LastValidated = SQLDataReader.GetOrdinal("LastValidated")
      _SessionKey = SQLDataReader.GetOrdinal("SessionKey")
      _UserAgent = SQLDataReader.GetOrdinal("UserAgent")
      _IpAddress = SQLDataReader.GetOrdinal("IpAddress")
    End Sub

    Private _AuthenticatorSessionId As Integer
    Public ReadOnly Property AuthenticatorSessionId() As Integer
      Get
        Return GartaNiaDB.GetInteger(_AuthenticatorSessionId)
      End Get
    End Property

    Private _UserId As Integer
    Public ReadOnly Property UserId() As Integer
      Get
        Return GartaNiaDB.GetInteger(_UserId)
      End Get
    End Property

    ''' <summary>
    ''' Holds the ordinal of the SessionKey column, which is why it is Integer while the property
    ''' returns a String.
    ''' </summary>
    Private _SessionKey As Integer
    Public ReadOnly Property SessionKey() As String
      Get
        Return GartaNiaDB.GetString(_SessionKey)
      End Get
    End Property

    Private _LastValidated As Integer
    Public ReadOnly Property LastValidated() As Date
      Get
        Return GartaNiaDB.GetDateTime(_LastValidated)
      End Get
    End Property

    Private _UserAgent As Integer
    Public ReadOnly Property UserAgent() As String
      Get
        Return GartaNiaDB.GetString(_UserAgent)
      End Get
    End Property

    Private _IpAddress As Integer
    Public ReadOnly Property IpAddress() As String
      Get
        Return GartaNiaDB.GetString(_IpAddress)
      End Get
    End Property

  End Class

#End Region

End Class
End Namespace
