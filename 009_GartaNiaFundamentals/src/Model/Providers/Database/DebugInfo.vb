' Reads a settings description from the DebugInfo_GetSettingsInfo stored procedure, taking the
' first column of the first row as a string. The web server address is not provided by this
' implementation, and GetWebServerIPAddress always throws.
Imports GartaNiaDB

Namespace Model.Providers.Database

  Public Class DebugInfo
    Inherits GartaNia.Fundamentals.Model.Providers.DebugInfo

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Private ReadOnly Property DatabaseProvider As GartaNia.Fundamentals.Model.Providers.Database.Provider
      Get
        Return CType(Me.Provider, Database.Provider)
      End Get
    End Property

    ''' <summary>
    ''' Returns an empty string when the procedure yields no row; only the first row's first column
    ''' is used.
    ''' </summary>
    Public Overrides Function GetSettingsInfo() As String
      Dim Result As String = String.Empty
      Dim dr As SqlClient.SqlDataReader
      Try
        dr = DocumentTypeLoadById_DR()
        If dr.Read Then
          Result = CStr(dr.Item(0))
        End If
      Finally
        If Not dr Is Nothing Then dr.Close()
      End Try
      Return Result
    End Function

    ''' <summary>
    ''' Runs DebugInfo_GetSettingsInfo with no parameters; the returned reader closes its connection
    ''' when GetSettingsInfo closes it in its Finally.
    ''' </summary>
    Private Function DocumentTypeLoadById_DR() As SqlClient.SqlDataReader
      Dim cn As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim cm As New SqlClient.SqlCommand("DebugInfo_GetSettingsInfo", cn)
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    Public Overrides Function GetWebServerIPAddress() As String
      Throw New System.NotImplementedException("GetWebServerIPAddress not implemented in database provider")
    End Function

  End Class

End Namespace
