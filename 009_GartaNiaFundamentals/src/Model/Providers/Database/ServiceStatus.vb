' Loads and saves diagnostic service status records through stored procedures on the database
' provider's connection string. LoadAll gets a reader from ServiceStatusLoadAll_DR and wraps it in
' the nested ServiceStatusLoadAll class, which resolves column ordinals by name. FillProperties
' then turns each row into a ServiceStatus, converting the integer status and source columns back
' to their enum types. Save writes one status over its own connection, which it closes in Finally.
Imports Microsoft.Data.sqlclient

Namespace  Model.Providers.Database
  Public Class ServiceStatus
    Inherits Providers.ServiceStatus

    Public Sub New(provider As Providers.Database.Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Returns an empty list when the procedure yields no rows; the list keeps the procedure's row
    ''' order.
    ''' </summary>
    Public Overrides Function LoadAll() As Model.GartaNiaObjectList(Of Model.Diagnostics.ServiceStatus)
      Dim dr As ServiceStatusLoadAll
      Dim objectData As New Model.GartaNiaObjectList(Of Model.Diagnostics.ServiceStatus)

      Try
        dr = New ServiceStatusLoadAll(ServiceStatusLoadAll_DR())

        If dr IsNot Nothing Then
          While dr.Read
            Dim serviceStatus As New Model.Diagnostics.ServiceStatus(DatabaseProvider)
            FillProperties(serviceStatus, dr)
            objectData.Add(serviceStatus)
          End While
        End If
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return objectData
    End Function

    Public Overrides Sub Reload()

    End Sub

    ''' <summary>
    ''' Created is not sent and is only read back by LoadAll; ServiceStatus and Source go out as the
    ''' integers behind their enum values, which FillProperties casts back.
    ''' </summary>
    Public Overrides Sub Save(serviceStatus As Model.Diagnostics.ServiceStatus)
      Dim cn As New sqlConnection(DatabaseProvider.ConnectionString)
      Try
        Dim cm As New sqlCommand("DiagnosticsServiceStatus_Save", cn)
        With cm
          With serviceStatus
            cm.Parameters.Add("@ServiceStatusId", sqlDbType.Int).Value = .ServiceStatusId
            cm.Parameters.Add("@ServiceStatus", sqlDbType.Int).Value = .ServiceStatus
            cm.Parameters.Add("@Source", sqlDbType.Int).Value = .Source
            cm.Parameters.Add("@ServerName", sqlDbType.NVarChar, 255).Value = .ServerName
            cm.Parameters.Add("@RunningAsAccount", sqlDbType.NVarChar, 255).Value = .RunningAsAccount
          End With
          .Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

          .CommandType = CommandType.StoredProcedure

          cn.Open()

          .ExecuteNonQuery()
        End With
      Finally
        ' Runs whether the procedure succeeds or throws, so the connection is never left open by a
        ' failed save.
        cn.Close()
      End Try
      Exit Sub
    End Sub

    Private ReadOnly Property DatabaseProvider() As Database.Provider
      Get
        Return CType(Provider, Providers.Database.Provider)
      End Get
    End Property

    Private Sub FillProperties(ByRef objectData As Model.Diagnostics.ServiceStatus, dr As ServiceStatusLoadAll)
      With objectData
        .ServiceStatusId = dr.ServiceStatusId
        ' CType from Integer to an enum does not check the value, so a stored number with no
        ' matching member is kept as is instead of failing.
        .ServiceStatus = CType(dr.ServiceStatus, Model.Diagnostics.ServiceStatus.ServiceStatusType)
        .Source = CType(dr.Source, Model.Diagnostics.Diagnostics.DiagnosticsSourceType)
        .ServerName = dr.ServerName
        .RunningAsAccount = dr.RunningAsAccount
        .Created = dr.Created
      End With
    End Sub

#Region " ServiceStatusLoadAll "

    ''' <summary>
    ''' Reads from DiagnosticsServiceStatus_SelectAll; CloseConnection makes the returned reader own
    ''' cn.
    ''' </summary>
    Private Function ServiceStatusLoadAll_DR() As sqlDataReader
      Dim cn As New sqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New sqlCommand("DiagnosticsServiceStatus_SelectAll", cn)
      With cm
        .CommandType = CommandType.StoredProcedure

        cn.Open()

        ' If ExecuteReader throws, there is no reader through which CloseConnection could act, so
        ' the connection is closed here before the exception is rethrown.
        Try
          Return .ExecuteReader(CommandBehavior.CloseConnection)
        Catch
          cn.Close()
          Throw
        End Try
      End With
    End Function

    Private Class ServiceStatusLoadAll
      Inherits Providers.Database.Provider.StoredProcedureWrapperBase

      Public Sub New(dataReader As sqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' These fields hold column ordinals, not values; ServiceStatus and Source are read as plain
      ''' integers and only become enums in FillProperties.
      ''' </summary>
      Private _ServiceStatusId As Integer
      Private _ServiceStatus As Integer
      Private _Source As Integer
      Private _ServerName As Integer
      Private _RunningAsAccount As Integer
      Private _Created As Integer

      ''' <summary>
      ''' A missing or renamed column in DiagnosticsServiceStatus_SelectAll makes
      ''' SqlDataReader.GetOrdinal throw IndexOutOfRangeException here.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        Me._ServiceStatusId = GartaNiaDB.SQLDataReader.GetOrdinal("ServiceStatusId")
        Me._ServiceStatus = GartaNiaDB.SQLDataReader.GetOrdinal("ServiceStatus")
        Me._Source = GartaNiaDB.SQLDataReader.GetOrdinal("Source")
        Me._ServerName = GartaNiaDB.SQLDataReader.GetOrdinal("ServerName")
        Me._RunningAsAccount = GartaNiaDB.SQLDataReader.GetOrdinal("RunningAsAccount")
        Me._Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
      End Sub

      Public ReadOnly Property ServiceStatusId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._ServiceStatusId)
        End Get
      End Property
      Public ReadOnly Property ServiceStatus() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._ServiceStatus)
        End Get
      End Property
      Public ReadOnly Property Source() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._Source)
        End Get
      End Property
      Public ReadOnly Property ServerName() As String
        Get
          Return GartaNiaDB.GetString(Me._ServerName)
        End Get
      End Property
      Public ReadOnly Property RunningAsAccount() As String
        Get
          Return GartaNiaDB.GetString(Me._RunningAsAccount)
        End Get
      End Property
      ''' <summary>
      ''' Read at the current row, so it is only valid after Read returned True.
      ''' </summary>
      Public ReadOnly Property Created() As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._Created)
        End Get
      End Property
    End Class

#End Region
  End Class
End Namespace
