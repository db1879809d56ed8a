' Writes one test result to SQL Server through the TestResultItem_Save stored procedure and
' returns the integer that the procedure RETURNs. The customer name and database name are passed
' as separate arguments, not read from the item.
Imports GartaNia.Fundamentals.Model.LicenseManager
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
	Public Class TestResultItem
		Inherits Providers.TestResultItem

		Public Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

		Private ReadOnly Property DatabaseProvider As Database.Provider
			Get
				Return DirectCast(Provider, Database.Provider)
			End Get
		End Property

#Region "    Save    "

		Public Overrides Function Save(ByVal testResultItem As Model.LicenseManager.TestResultItem, ByVal customerName As String, ByVal databaseName As String) As Integer
			Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlCommand("TestResultItem_Save", conn)

			Try
				With testResultItem
					cmd.Parameters.Add("@ClientTestId", SqlDbType.Int).Value = .ClientTestId
					cmd.Parameters.Add("@TypeOfTest", SqlDbType.Int).Value = .TypeOfTest
					cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = .UserId
					cmd.Parameters.Add("@UserName", SqlDbType.NVarChar, 50).Value = .UserName
					cmd.Parameters.Add("@PCName", SqlDbType.NVarChar, 50).Value = .PCName
					cmd.Parameters.Add("@TestDate", SqlDbType.DateTime).Value = .TestDate
					' TestResult is sent as SQL Xml, which the server parses. Characters that are
					' not allowed in XML would make that parse fail, so they are removed first.
					cmd.Parameters.Add("@TestResult", SqlDbType.Xml).Value = Gartania.StringHelperFunctions.String.RemoveIllegalXMLChars(.TestResult)
					cmd.Parameters.Add("@Duration", SqlDbType.Int).Value = .Duration
					cmd.Parameters.Add("@CustomerName", SqlDbType.NVarChar, 200).Value = customerName
					cmd.Parameters.Add("@DatabaseName", SqlDbType.NVarChar, 50).Value = databaseName
				End With

				' This parameter is read only after ExecuteNonQuery, which is when a ReturnValue
				' parameter is filled. The connection is closed in Finally on every path.
				cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
				cmd.CommandType = CommandType.StoredProcedure
				conn.Open()
				cmd.ExecuteNonQuery()
				Return CType(cmd.Parameters("@ReturnId").Value, Integer)
			Finally
				conn.Close()
			End Try
		End Function

#End Region


	End Class
End Namespace
