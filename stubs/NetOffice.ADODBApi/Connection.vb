' Stand-in for NetOffice.ADODBApi.Connection (an ADO connection): holds the connection string.
Namespace NetOffice.ADODBApi
    Public Class Connection
        Public Property ConnectionString As String = ""
    End Class
End Namespace
