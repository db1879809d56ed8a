' Records and looks up update-script descriptions through two SQL Server stored procedures, using
' the connection string of the provider given to the constructor. Each call opens its own
' connection, runs one procedure and closes the connection in a Finally block, so no connection is
' kept between calls.
Imports GartaNiaDB

Namespace Model.Providers.Database

  ''' <summary>
  ''' Records applied update scripts by their description text.
  ''' </summary>
  Public Class DBUpdateTrack
    Inherits GartaNia.Fundamentals.Model.Providers.DBUpdateTrack

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Private ReadOnly Property DatabaseProvider As GartaNia.Fundamentals.Model.Providers.Database.Provider
      Get
        ' CType throws an InvalidCastException if the base provider is not a Database.Provider, so
        ' this class works only with that provider type.
        Return CType(Me.Provider, Database.Provider)
      End Get
    End Property

    ''' <summary>
    ''' Without a size, the NVarChar parameter size follows the length of the value.
    ''' </summary>
    Public Overrides Sub Insert(scriptDescription As String)
      Dim cn As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim cm As New SqlClient.SqlCommand("DBUpdateTrack_Insert", cn)

      Try
        cm.Parameters.Add("@Track", SqlDbType.NVarChar).Value = scriptDescription

        cm.CommandType = CommandType.StoredProcedure
        cn.Open()
        cm.ExecuteNonQuery()
      Catch ex As Exception
        ' Any failure is rethrown as a plain Exception with the same message, and the original is
        ' kept as InnerException.
        Throw New Exception(ex.Message, ex)
      Finally
        If Not cn Is Nothing Then
          cn.Close()
        End If
      End Try
    End Sub

    Public Overrides Function Exist(scriptDescription As String) As Boolean
      Dim Result As Boolean
      Dim cn As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim cm As New SqlClient.SqlCommand("DBUpdateTrack_Exist_SP", cn)
      Try
        With cm.Parameters
          .Add("@Track", SqlDbType.NVarChar).Value = scriptDescription
          ' A ReturnValue parameter receives the procedure's RETURN status rather than a result
          ' set.
          .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With
        cm.CommandType = CommandType.StoredProcedure
        cn.Open()
        cm.ExecuteNonQuery()

        ' CBool turns any nonzero status into True, so 1 or -1 gives True and 0 gives False.
        Result = CBool(cm.Parameters.Item("@ReturnId").Value)

      Catch ex As Exception
        Throw New Exception(ex.Message, ex)
      Finally
        If Not cn Is Nothing Then
          cn.Close()
        End If
      End Try
      Return Result
    End Function

  End Class

End Namespace
