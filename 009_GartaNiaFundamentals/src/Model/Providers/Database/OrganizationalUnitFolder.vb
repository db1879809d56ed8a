' Checks whether an organizational unit folder is still depended on by running
' OUFolder_CheckDependence and turning the procedure's integer return value into a Boolean.
Imports Microsoft.Data.SqlClient
Imports System.Data.SqlDbType
Imports GartaNia.Fundamentals.Model.OrganizationalUnitFolders

Namespace Model.Providers.Database

Public Class OrganizationalUnitFolder
    Inherits Model.Providers.OrganizationalUnitFolder

    Public Sub New(ByVal provider As provider)
        MyBase.new(provider)
    End Sub

    Private ReadOnly Property DatabaseProvider() As provider
        Get
            Return provider
        End Get
    End Property

    Public Overrides Function InUse(organizationalUnitFolderId As Integer) As Boolean
        Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim cm As New SqlCommand("OUFolder_CheckDependence", cn)

        Try
            cm.Parameters.Add("@OUFolderId", SqlDbType.Int).Value = organizationalUnitFolderId
            ' The procedure's RETURN value lands in this parameter; SQL Server return values are
            ' integers.
            cm.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

            cm.CommandType = CommandType.StoredProcedure

            cn.Open()

            cm.ExecuteNonQuery()

        Finally
            cn.Close()
        End Try

        ' This is read after Close because return parameters are filled once the command
        ' completes; the boxed integer converts implicitly, so 0 gives False and 1 or 3 give True.
        Return cm.Parameters("@ReturnResult").Value
    End Function
End Class
End Namespace
