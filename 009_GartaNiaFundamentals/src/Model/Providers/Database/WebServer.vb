' Reads and writes web server records through stored procedures over SqlClient, and each call
' opens its own connection from the provider's connection string. Save, Delete and CheckName run a
' non-query and close the connection in a Finally. The two loaders get a reader opened with
' CloseConnection from a private _DR helper, wrap it in a column-mapping class, and copy rows into
' new WebServer objects through the FillProperties overload that matches the wrapper. The
' by-customer result carries no CustomerId column, so that loader fills it from its argument.
Imports GartaNia.Fundamentals.Model.LicenseManager
Imports GartaNia.Fundamentals.Model.Providers
Imports Microsoft.Data.SqlClient
Namespace Model.Providers.Database
  Public Class WebServer
    Inherits Providers.WebServer

#Region "Properties"

    ''' <summary>
    ''' Casts the base Provider back to the Database.Provider the constructor required; CType throws
    ''' InvalidCastException if the base holds another provider type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Database.Provider
      Get
        Return CType(Me.Provider, Database.Provider)
      End Get
    End Property

#End Region

#Region "Public Methods"

    Public Sub New(ByVal provider As Database.Provider)
      MyBase.New(provider)
    End Sub

#End Region

#Region "Database Methods"


    Public Overloads Overrides Sub Delete(ByVal webServerId As Integer)
      Dim objConnection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim objCommand As New SqlCommand("WebServer_Delete", objConnection)
      objCommand.Parameters.Add("@WebServerId", SqlDbType.Int).Value = webServerId
      objCommand.CommandType = CommandType.StoredProcedure
      ' Open runs before the Try, so a failed Open throws with no connection left open.
      objConnection.Open()
      Try
        objCommand.ExecuteNonQuery()
      Finally
        objConnection.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Builds one WebServer per row of WebServer_LoadByCustomerId, giving an empty list when the
    ''' customer has none.
    ''' </summary>
    Public Overloads Overrides Function LoadByCustomerId(ByVal customerId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.WebServer)
      Dim mCol As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.WebServer)
      Dim dr As WebServerLoadByCustomerId = Nothing
      Try
        dr = New WebServerLoadByCustomerId(WebServerLoadByCustomerId_DR(customerId))
        Do Until dr.Read = False
          Dim Obj As New GartaNia.Fundamentals.Model.LicenseManager.WebServer(DatabaseProvider)
          FillProperties(Obj, dr)
          ' The by-customer result set has no CustomerId column, so the loop copies the argument
          ' onto each object after filling it.
          Obj.CustomerId = customerId
          mCol.Add(Obj)
        Loop
      Finally
        ' Closing the wrapper ends the reader and, through CloseConnection, the connection too.
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try
      Return mCol
    End Function

    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.LicenseManager.WebServer, ByVal dr As WebServerLoadByCustomerId)
      With ObjectData
        .WebServerId = dr.ID
        .WebServerName = dr.WebServerName
      End With
    End Sub

    ''' <summary>
    ''' Returns an open reader that owns its connection. If ExecuteReader throws, the connection
    ''' opened just before it is not closed here.
    ''' </summary>
    Private Function WebServerLoadByCustomerId_DR(ByVal customerId As Integer) As SqlDataReader
      Dim objConnection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim objCommand As New SqlCommand("WebServer_LoadByCustomerId", objConnection)
      objCommand.Parameters.Add("@CustomerId", SqlDbType.Int).Value = customerId
      objCommand.CommandType = CommandType.StoredProcedure
      objConnection.Open()
      Dim dr As SqlDataReader = objCommand.ExecuteReader(CommandBehavior.CloseConnection)

      Return dr
    End Function

    ''' <summary>
    ''' Returns the first row of WebServer_LoadById as a WebServer. When no row comes back, LoadById
    ''' is never assigned and the function returns Nothing, so callers must check for it.
    ''' </summary>
    Public Overloads Overrides Function LoadById(ByVal webServerId As Integer) As GartaNia.Fundamentals.Model.LicenseManager.WebServer
      Dim dr As WebServerLoadById = Nothing
      Try
        dr = New WebServerLoadById(WebServerLoadById_DR(webServerId))
        If dr.Read Then
          LoadById = New GartaNia.Fundamentals.Model.LicenseManager.WebServer(DatabaseProvider)
          FillProperties(LoadById, dr)
        End If
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try
    End Function

    ''' <summary>
    ''' This result set does include CustomerId, so unlike the by-customer path the object gets all
    ''' three fields from the row.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.LicenseManager.WebServer, ByVal dr As WebServerLoadById)
      With ObjectData
        .WebServerId = dr.ID
        .WebServerName = dr.WebServerName
        .CustomerId = dr.CustomerId
      End With
    End Sub

    Private Function WebServerLoadById_DR(ByVal webServerId As Integer) As SqlDataReader
      Dim objConnection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim objCommand As New SqlCommand("WebServer_LoadById", objConnection)
      objCommand.Parameters.Add("@WebServerId", SqlDbType.Int).Value = webServerId
      objCommand.CommandType = CommandType.StoredProcedure
      objConnection.Open()
      Dim dr As SqlDataReader = objCommand.ExecuteReader(CommandBehavior.CloseConnection)

      Return dr
    End Function

    Public Overloads Overrides Function Save(ByVal webServer As GartaNia.Fundamentals.Model.LicenseManager.WebServer) As Integer
      Dim objConnection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim objCommand As New SqlCommand("WebServer_Save", objConnection)
      Try
        With webServer
          objCommand.Parameters.Add("@ID", SqlDbType.Int).Value = .WebServerId
          objCommand.Parameters.Add("@WebServerName", SqlDbType.NVarChar, 50).Value = .WebServerName
          objCommand.Parameters.Add("@CustomerId", SqlDbType.Int).Value = .CustomerId
        End With
        objCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        objCommand.CommandType = CommandType.StoredProcedure
        objConnection.Open()
        objCommand.ExecuteNonQuery()
        ' Read after ExecuteNonQuery, when the return value has been filled in.
        Save = CType(objCommand.Parameters.Item("@ReturnId").Value, Integer)
      Finally
        objConnection.Close()
      End Try
    End Function

    ''' <summary>
    ''' Runs WebServer_CheckName with the id and name and turns its RETURN status into a Boolean.
    ''' What True means is decided by the procedure.
    ''' </summary>
    Public Overloads Overrides Function CheckName(ByVal webServerId As Integer, ByVal webServerName As String) As Boolean
      Dim objDB As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim objCommand As New SqlCommand("WebServer_CheckName", objDB)
      objCommand.Parameters.Add("@ID", SqlDbType.Int).Value = webServerId
      objCommand.Parameters.Add("@WebServerName", SqlDbType.NVarChar, 50).Value = webServerName
      objCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      objCommand.CommandType = CommandType.StoredProcedure
      objDB.Open()
      Try
        objCommand.ExecuteNonQuery()
      Finally
        objDB.Close()
      End Try

      ' Integer-to-Boolean conversion makes 0 False and any other value True, so a return of 1 or
      ' -1 both give True. Return values stay readable after the connection is closed.
      Dim returnId As Boolean = CType(objCommand.Parameters.Item("@ReturnId").Value, Boolean)
      ' Only reached on success; when ExecuteNonQuery throws, the Finally has still closed the
      ' connection.
      objDB.Dispose()

      Return returnId
    End Function

#End Region

#Region "Store Procedure Wrapper Classes"

    ''' <summary>
    ''' Maps only ID and WebServerName; GetOrdinal throws if either column is missing from the
    ''' result set.
    ''' </summary>
    Private Class WebServerLoadByCustomerId
      Inherits Provider.StoredProcedureWrapperBase

      Private _ID As Integer
      Private _WebServerName As Integer

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _ID = SQLDataReader.GetOrdinal("ID")
        _WebServerName = SQLDataReader.GetOrdinal("WebServerName")
      End Sub

      Public ReadOnly Property ID() As Integer
        Get
          Return GetInteger(_ID)
        End Get
      End Property

      Public ReadOnly Property WebServerName() As String
        Get
          Return GetString(_WebServerName)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Adds CustomerId to the by-customer wrapper's two columns, which is why LoadById needs no
    ''' argument to fill it.
    ''' </summary>
    Private Class WebServerLoadById
      Inherits Provider.StoredProcedureWrapperBase

      Private _ID As Integer
      Private _CustomerId As Integer
      Private _WebServerName As Integer

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _ID = SQLDataReader.GetOrdinal("ID")
        _CustomerId = SQLDataReader.GetOrdinal("CustomerId")
        _WebServerName = SQLDataReader.GetOrdinal("WebServerName")
      End Sub

      Public ReadOnly Property ID() As Integer
        Get
          Return GetInteger(_ID)
        End Get
      End Property

      Public ReadOnly Property CustomerId() As Integer
        Get
          Return GetInteger(_CustomerId)
        End Get
      End Property

      Public ReadOnly Property WebServerName() As String
        Get
          Return GetString(_WebServerName)
        End Get
      End Property

    End Class

#End Region

  End Class
End Namespace
