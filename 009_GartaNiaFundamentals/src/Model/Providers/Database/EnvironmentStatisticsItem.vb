' Saves one environment statistics item, together with the customer and database names it belongs
' to, through the EnvironmentStatisticsItem_Save stored procedure, and returns the procedure's
' return value.
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
    Public Class EnvironmentStatisticsItem
        Inherits Providers.EnvironmentStatisticsItem

        Public Sub New(ByVal provider As Fundamentals.Model.Providers.Database.Provider)
            MyBase.New(provider)

        End Sub

        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return CType(Me.Provider, Provider)
            End Get
        End Property
        ''' <summary>
        ''' The customer and database names are passed separately from the item, and the parameter
        ''' sizes cap them at 200 and 50 characters.
        ''' </summary>
        Public Overrides Function Save(ByVal environmentStatisticsItem As GartaNia.Fundamentals.Model.LicenseManager.EnvironmentStatisticsItem, ByVal customerName As String, ByVal databaseName As String) As Integer
            Dim CN As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim CM As New SqlCommand("EnvironmentStatisticsItem_Save", CN)
            Try
                With environmentStatisticsItem
                    CM.Parameters.Add("@ClientStatisticsId", SqlDbType.Int).Value = .ClientStatisticsId
                    ' SystemInfo is sent as an Xml parameter, so the server parses it as XML; text
                    ' that is not well-formed XML makes the call fail.
                    CM.Parameters.Add("@SystemInfo", SqlDbType.Xml).Value = .SystemInfo
                    CM.Parameters.Add("@CustomerName", SqlDbType.NVarChar, 200).Value = customerName
                    CM.Parameters.Add("@DatabaseName", SqlDbType.NVarChar, 50).Value = databaseName
                End With

                CM.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                CM.CommandType = CommandType.StoredProcedure
                CN.Open()
                CM.ExecuteNonQuery()
                ' Read after ExecuteNonQuery. The Finally closes the connection whether or not the
                ' procedure throws.
                Return CM.Parameters("@ReturnId").Value

            Finally
                CN.Close()
            End Try
        End Function

    End Class
End Namespace
