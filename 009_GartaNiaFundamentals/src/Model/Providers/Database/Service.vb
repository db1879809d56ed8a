' Persists and loads diagnostic service records, which are identified by name and host, through
' stored procedures on the database provider's connection string. Save, Delete and TrackActivity
' each open a connection, run one procedure that returns no rows, and close the connection in
' Finally. Each loader gets a SqlDataReader from a private _DR function opened with
' CommandBehavior.CloseConnection and wraps it in a nested typed class that resolves column
' ordinals by name. One of two FillProperties overloads then copies the rows into Service objects.
' LoadByName also appends an underscore and the connection's database name to the name it searches
' for.
Imports Microsoft.Data.sqlclient

Namespace  Model.Providers.Database
  Public Class Service
    Inherits Providers.Service

    Public Sub New(provider As Providers.Database.Provider)
      MyBase.New(provider)
    End Sub

    Private ReadOnly Property DatabaseProvider() As Database.Provider
      Get
        Return CType(Provider, Database.Provider)
      End Get
    End Property

    ''' <summary>
    ''' Sends every field except LastReportedDate, which only the loaders fill; the NVarChar sizes
    ''' declared below bound what is sent, for example 20 characters for Version.
    ''' </summary>
    Public Overrides Sub Save(service As Model.Diagnostics.Service)
      Dim cn As New sqlConnection(DatabaseProvider.ConnectionString)
      ' The command is built inside Try, so the connection is closed in Finally even when reading
      ' a property or adding a parameter throws; closing a connection that was never opened does
      ' not throw.
      Try
        Dim cm As New sqlCommand("GartaniaService_Save", cn)
        With cm
          With service
            cm.Parameters.Add("@Name", sqlDbType.NVarChar, 255).Value = .Name
            cm.Parameters.Add("@DisplayName", sqlDbType.NVarChar, 100).Value = .DisplayName
            cm.Parameters.Add("@Description", sqlDbType.NVarChar, 255).Value = .Description
            cm.Parameters.Add("@Host", sqlDbType.NVarChar, 100).Value = .Host
            cm.Parameters.Add("@Location", sqlDbType.NVarChar, 255).Value = .Location
            cm.Parameters.Add("@Version", sqlDbType.NVarChar, 20).Value = .Version
            cm.Parameters.Add("@FirstReportedDate", sqlDbType.DateTime).Value = .FirstReportedDate
          End With
          .Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

          .CommandType = CommandType.StoredProcedure

          cn.Open()

          .ExecuteNonQuery()
        End With
      Finally
        cn.Close()
      End Try
      Exit Sub
    End Sub

    ''' <summary>
    ''' Deletes by the Name and Host pair alone; the other fields of the passed service are ignored.
    ''' </summary>
    Public Overrides Sub Delete(service As Model.Diagnostics.Service)
      Dim cn As New sqlConnection(DatabaseProvider.ConnectionString)
      Try
        Dim cm As New SqlCommand("GartaniaService_Delete", cn)
        With cm
          With service
            cm.Parameters.Add("@Name", sqlDbType.NVarChar, 255).Value = .Name
            cm.Parameters.Add("@Host", sqlDbType.NVarChar, 100).Value = .Host
          End With

          .CommandType = CommandType.StoredProcedure

          cn.Open()

          .ExecuteNonQuery()
        End With
      Finally
        cn.Close()
      End Try
      Exit Sub
    End Sub

    ''' <summary>
    ''' Passes only the Name and Host key, so the procedure alone decides what activity is recorded;
    ''' nothing comes back to the caller.
    ''' </summary>
    Public Overrides Sub TrackActivity(service As Model.Diagnostics.Service)
      Dim cn As New sqlConnection(DatabaseProvider.ConnectionString)
      Try
        Dim cm As New sqlCommand("GartaniaService_TrackActivity", cn)
        With cm
          With service
            cm.Parameters.Add("@Name", sqlDbType.NVarChar, 255).Value = .Name
            cm.Parameters.Add("@Host", sqlDbType.NVarChar, 100).Value = .Host
          End With

          .CommandType = CommandType.StoredProcedure

          cn.Open()

          .ExecuteNonQuery()
        End With
      Finally
        cn.Close()
      End Try
      Exit Sub
    End Sub

    ''' <summary>
    ''' Each row read replaces objectData, so when several rows match only the last one is returned,
    ''' and Nothing is returned when the procedure yields no row.
    ''' </summary>
    Public Overrides Function LoadByNameAndHost(serviceName As String, host As String) As Model.Diagnostics.Service
      Dim dr As GartaniaServiceLoadByNameAndHost
      Dim objectData As Model.Diagnostics.Service

      Try
        dr = New GartaniaServiceLoadByNameAndHost(GartaniaServiceLoadByNameAndHost_DR(serviceName, host))

        If dr IsNot Nothing Then
          While dr.Read
            objectData = New Model.Diagnostics.Service(DatabaseProvider)
            FillProperties(objectData, dr)
          End While
        End If
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return objectData
    End Function

    ''' <summary>
    ''' Returns an empty list rather than Nothing when there are no services; the list keeps the
    ''' procedure's row order.
    ''' </summary>
    Public Overrides Function LoadAll() As Model.GartaNiaObjectList(Of Model.Diagnostics.Service)
      Dim dr As GartaniaServiceLoadAll
      Dim objectData As New Model.GartaNiaObjectList(Of Model.Diagnostics.Service)

      Try
        dr = New GartaniaServiceLoadAll(GartaniaServiceLoadAll_DR())

        If dr IsNot Nothing Then
          While dr.Read
            Dim service As New Model.Diagnostics.Service(DatabaseProvider)
            FillProperties(service, dr)
            objectData.Add(service)
          End While
        End If
      Finally
        ' Close runs on the wrapper even when FillProperties throws partway through the loop.
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return objectData
    End Function

    ''' <summary>
    ''' Both overloads copy the same fields and are chosen at compile time by the wrapper type, so a
    ''' new column must be added to both overloads and to both wrapper classes.
    ''' </summary>
    Private Sub FillProperties(ByRef objectData As Model.Diagnostics.Service, dr As GartaniaServiceLoadAll)
      With objectData
        .Name = dr.Name
        .DisplayName = dr.DisplayName
        .Description = dr.Description
        .Host = dr.Host
        .Location = dr.Location
        .Version = dr.Version
        .FirstReportedDate = dr.FirstReportedDate
        .LastReportedDate = dr.LastReportedDate
      End With
    End Sub

    Private Sub FillProperties(ByRef objectData As Model.Diagnostics.Service, dr As GartaniaServiceLoadByNameAndHost)
      With objectData
        .Name = dr.Name
        .DisplayName = dr.DisplayName
        .Description = dr.Description
        .Host = dr.Host
        .Location = dr.Location
        .Version = dr.Version
        .FirstReportedDate = dr.FirstReportedDate
        .LastReportedDate = dr.LastReportedDate
      End With
    End Sub


#Region " Stored Procedure Calls "

#Region " GartaniaService_LoadAll "

    ''' <summary>
    ''' Takes no parameters; CloseConnection hands ownership of cn to the returned reader, which
    ''' LoadAll closes through the wrapper.
    ''' </summary>
    Private Function GartaniaServiceLoadAll_DR() As sqlDataReader
      Dim cn As New sqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New sqlCommand("GartaniaService_LoadAll", cn)
      With cm
        .CommandType = CommandType.StoredProcedure

        cn.Open()

        Return .ExecuteReader(CommandBehavior.CloseConnection)
      End With
    End Function

    ''' <summary>
    ''' Typed view over the GartaniaService_LoadAll result set. Column positions are resolved once by
    ''' name in GetOrdinal, and the getters read by those positions.
    ''' </summary>
    Private Class GartaniaServiceLoadAll
      Inherits Providers.Database.Provider.StoredProcedureWrapperBase

      Public Sub New(dataReader As sqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' These fields hold column ordinals filled by GetOrdinal, not column values.
      ''' </summary>
      Private _Name As Integer
      Private _DisplayName As Integer
      Private _Description As Integer
      Private _Host As Integer
      Private _Location As Integer
      Private _Version As Integer
      Private _FirstReportedDate As Integer
      Private _LastReportedDate As Integer

      ''' <summary>
      ''' Each lookup throws if the result set lacks the named column, so the column names here and
      ''' in GartaniaService_LoadAll must stay in step.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        Me._Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        Me._DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
        Me._Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        Me._Host = GartaNiaDB.SQLDataReader.GetOrdinal("Host")
        Me._Location = GartaNiaDB.SQLDataReader.GetOrdinal("Location")
        Me._Version = GartaNiaDB.SQLDataReader.GetOrdinal("Version")
        Me._FirstReportedDate = GartaNiaDB.SQLDataReader.GetOrdinal("FirstReportedDate")
        Me._LastReportedDate = GartaNiaDB.SQLDataReader.GetOrdinal("LastReportedDate")
      End Sub

      ''' <summary>
      ''' The getters read the current row at the stored ordinals, so they are only meaningful after
      ''' Read returned True.
      ''' </summary>
      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(Me._Name)
        End Get
      End Property
      Public ReadOnly Property DisplayName() As String
        Get
          Return GartaNiaDB.GetString(Me._DisplayName)
        End Get
      End Property
      Public ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(Me._Description)
        End Get
      End Property
      Public ReadOnly Property Host() As String
        Get
          Return GartaNiaDB.GetString(Me._Host)
        End Get
      End Property
      Public ReadOnly Property Location() As String
        Get
          Return GartaNiaDB.GetString(Me._Location)
        End Get
      End Property
      Public ReadOnly Property Version() As String
        Get
          Return GartaNiaDB.GetString(Me._Version)
        End Get
      End Property
      Public ReadOnly Property FirstReportedDate() As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._FirstReportedDate)
        End Get
      End Property
      Public ReadOnly Property LastReportedDate() As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._LastReportedDate)
        End Get
      End Property
    End Class

#End Region

#Region " GartaniaService_LoadByNameAndHost "

    ''' <summary>
    ''' Name and Host are sent exactly as given, unlike GartaniaServiceLoadByName_DR, which changes
    ''' the name before sending it.
    ''' </summary>
    Private Function GartaniaServiceLoadByNameAndHost_DR(serviceName As String, host As String) As sqlDataReader
      Dim cn As New sqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New sqlCommand("GartaniaService_LoadByNameAndHost", cn)
      With cm
        .CommandType = CommandType.StoredProcedure

        .Parameters.Add("@Name", sqlDbType.NVarChar, 255).Value = serviceName
        .Parameters.Add("@Host", sqlDbType.NVarChar, 100).Value = host

        cn.Open()

        Return .ExecuteReader(CommandBehavior.CloseConnection)
      End With
    End Function

    ''' <summary>
    ''' LoadByName reuses this wrapper as well, so GartaniaService_LoadByName must return the same
    ''' column names as GartaniaService_LoadByNameAndHost.
    ''' </summary>
    Private Class GartaniaServiceLoadByNameAndHost
      Inherits Providers.Database.Provider.StoredProcedureWrapperBase
 
      Public Sub New(dataReader As sqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Private _Name As Integer
      Private _DisplayName As Integer
      Private _Description As Integer
      Private _Host As Integer
      Private _Location As Integer
      Private _Version As Integer
      Private _FirstReportedDate As Integer
      Private _LastReportedDate As Integer

      ''' <summary>
      ''' Same column names as the LoadAll wrapper; a procedure that omits any of the eight columns
      ''' fails here.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        Me._Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        Me._DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
        Me._Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        Me._Host = GartaNiaDB.SQLDataReader.GetOrdinal("Host")
        Me._Location = GartaNiaDB.SQLDataReader.GetOrdinal("Location")
        Me._Version = GartaNiaDB.SQLDataReader.GetOrdinal("Version")
        Me._FirstReportedDate = GartaNiaDB.SQLDataReader.GetOrdinal("FirstReportedDate")
        Me._LastReportedDate = GartaNiaDB.SQLDataReader.GetOrdinal("LastReportedDate")
      End Sub

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(Me._Name)
        End Get
      End Property
      Public ReadOnly Property DisplayName() As String
        Get
          Return GartaNiaDB.GetString(Me._DisplayName)
        End Get
      End Property
      Public ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(Me._Description)
        End Get
      End Property
      Public ReadOnly Property Host() As String
        Get
          Return GartaNiaDB.GetString(Me._Host)
        End Get
      End Property
      Public ReadOnly Property Location() As String
        Get
          Return GartaNiaDB.GetString(Me._Location)
        End Get
      End Property
      Public ReadOnly Property Version() As String
        Get
          Return GartaNiaDB.GetString(Me._Version)
        End Get
      End Property
      Public ReadOnly Property FirstReportedDate() As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._FirstReportedDate)
        End Get
      End Property
      Public ReadOnly Property LastReportedDate() As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._LastReportedDate)
        End Get
      End Property
    End Class

#End Region

#Region " GartaniaService_LoadByName "

    ''' <summary>
    ''' The connection is not yet open when cn.Database is read, so the database name comes from the
    ''' connection string.
    ''' </summary>
    Private Function GartaniaServiceLoadByName_DR(serviceName As String) As sqlDataReader
      Dim cn As New sqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New sqlCommand("GartaniaService_LoadByName", cn)
      With cm
        .CommandType = CommandType.StoredProcedure

        ' The searched name is the service name, an underscore, then the database name: "Mailer"
        ' against database "Ops" sends "Mailer_Ops".
        .Parameters.Add("@Name", sqlDbType.NVarChar, 255).Value = serviceName + "_" + cn.Database 

        cn.Open()

        Return .ExecuteReader(CommandBehavior.CloseConnection)
      End With
    End Function

    ''' <summary>
    ''' Takes the bare service name, because the database suffix is added in
    ''' GartaniaServiceLoadByName_DR. As with LoadByNameAndHost, the last matching row wins and
    ''' Nothing is returned when there is none.
    ''' </summary>
    Public Overrides Function LoadByName(serviceName As String) As Model.Diagnostics.Service
      Dim dr As GartaniaServiceLoadByNameAndHost
      Dim objectData As Model.Diagnostics.Service

      Try
        dr = New GartaniaServiceLoadByNameAndHost(GartaniaServiceLoadByName_DR(serviceName))

        If dr IsNot Nothing Then
          While dr.Read
            objectData = New Model.Diagnostics.Service(DatabaseProvider)
            FillProperties(objectData, dr)
          End While
        End If
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return objectData
    End Function

#End Region


#End Region


  End Class
End Namespace
