' Looks up update information for a version and customer in SQL Server and returns it as a
' Model.LicenseManager.UpdateInfo, or Nothing when no row matches. LoadByVersion gets an open
' reader from UpdateInfoLoadByVersion_DR and wraps it in the nested UpdateInfoLoadByVersion class,
' which resolves column positions by name. It then copies Path, Login and Password from the first
' row only, and closes the wrapper in Finally.
Imports GartaNia.Fundamentals.Model.LicenseManager
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
	Public Class UpdateInfo
		Inherits Providers.UpdateInfo

		Public Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

		Private ReadOnly Property DatabaseProvider As Database.Provider
			Get
				Return DirectCast(Provider, Database.Provider)
			End Get
		End Property


#Region "    LoadByVersion    "

		Public Overrides Function LoadByVersion(ByVal version As String, ByVal customerName As String) As GartaNia.Fundamentals.Model.LicenseManager.UpdateInfo
			Dim res As GartaNia.Fundamentals.Model.LicenseManager.UpdateInfo = Nothing
			Dim objdr As UpdateInfoLoadByVersion = Nothing

			Try
				objdr = New UpdateInfoLoadByVersion(UpdateInfoLoadByVersion_DR(version, customerName))
				If objdr.Read() Then
					res = New GartaNia.Fundamentals.Model.LicenseManager.UpdateInfo(DatabaseProvider)
					res.Path = objdr.Path
					res.Login = objdr.Login
					res.Password = objdr.Password
				End If
			Finally
				If (Not (objdr Is Nothing)) Then
					objdr.Close()
				End If
			End Try

			Return res
		End Function

		''' <summary>
		''' Calls the stored procedure named UpgradeInfo_LoadByVersion; this name must match the
		''' database exactly, whatever the class is called.
		''' </summary>
		Private Function UpdateInfoLoadByVersion_DR(ByVal version As String, ByVal customerName As String) As SqlDataReader
			Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlCommand("UpgradeInfo_LoadByVersion", conn)
			cmd.Parameters.Add("@Version", SqlDbType.NVarChar, 50).Value = version
			cmd.Parameters.Add("@CustomerName", SqlDbType.NVarChar, 255).Value = customerName
			cmd.CommandType = CommandType.StoredProcedure
			conn.Open()
			' With CloseConnection, closing the reader also closes the connection. If
			' ExecuteReader throws, there is no reader to do that, so the connection is disposed
			' here before the exception is rethrown.
			Try
				Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				conn.Dispose()
				Throw
			End Try
		End Function

#End Region

#Region "Stored Procedure Wrappers"

		Private Class UpdateInfoLoadByVersion
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			''' <summary>
			''' All four column names, Version included, must be present in the procedure's result,
			''' or resolving them fails before any value is read.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_Version = GartaNiaDB.SQLDataReader.GetOrdinal("Version")
				_Path = GartaNiaDB.SQLDataReader.GetOrdinal("Path")
				_Login = GartaNiaDB.SQLDataReader.GetOrdinal("Login")
				_Password = GartaNiaDB.SQLDataReader.GetOrdinal("Password")
			End Sub

			Private _Version As Integer
			Private _Path As Integer
			Private _Login As Integer
			Private _Password As Integer
			Public ReadOnly Property Version() As String
				Get
					Return GartaNiaDB.GetString(_Version)
				End Get
			End Property
			Public ReadOnly Property Path() As String
				Get
					Return GartaNiaDB.GetString(_Path)
				End Get
			End Property
			Public ReadOnly Property Login() As String
				Get
					Return GartaNiaDB.GetString(_Login)
				End Get
			End Property
			Public ReadOnly Property Password() As String
				Get
					Return GartaNiaDB.GetString(_Password)
				End Get
			End Property
		End Class

#End Region

	End Class
End Namespace
