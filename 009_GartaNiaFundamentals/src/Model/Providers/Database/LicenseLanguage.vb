' Stores which languages a license has, through LicenseLanguage stored procedures with one
' connection per call, and keeps the installation's license key in step with those changes. Each
' delete or save changes the row, then reloads the license through DatabaseProvider.License and
' refreshes its installation's key when the license is active. Loading follows the same path as
' the license provider: a *_DR helper returns a reader opened with CloseConnection, a private
' wrapper resolves column positions, and FillProperties copies the values onto the model. The list
' methods call the single-item methods in a loop, so a refresh can run once per item.
Imports Microsoft.Data.SqlClient
Imports System.Data
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.LicenseManager
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Database
Public Class LicenseLanguage
	Inherits Providers.LicenseLanguage

	Public Sub New(provider As Provider)
		MyBase.new(provider)
	End Sub

	Private ReadOnly Property DatabaseProvider() As Provider
		Get
			Return CType(Provider, Provider)
		End Get
	End Property

	''' <summary>
	''' Deletes one license/language pair, then refreshes the installation key if the owning license
	''' is active.
	''' </summary>
	Public Overrides Sub Delete(ByVal licenseId As Integer, ByVal language As Languages)
		Dim licenseLanguage As GartaNia.Fundamentals.Model.LicenseManager.LicenseLanguage = DatabaseProvider.LicenseLanguage.LoadByLicenseIdLanguage(licenseId, language)

		Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
		Dim cmd As SqlCommand = New SqlCommand("LicenseLanguage_Delete", conn)

		cmd.Parameters.Add("@LicenseId", SqlDbType.Int).Value = licenseId
		' The enum is sent as its integer value.
		cmd.Parameters.Add("@Language", SqlDbType.Int).Value = language
		cmd.CommandType = CommandType.StoredProcedure
		conn.Open()
		cmd.ExecuteNonQuery()
		conn.Close()

		' The license is loaded after the delete; only the pair's row was removed, so the license
		' row can still be read.
		Dim license As GartaNia.Fundamentals.Model.LicenseManager.License = DatabaseProvider.License.LoadById(licenseId)
		Dim isActive As Boolean = license.Active
		Dim installationId As Integer = license.InstallationId
		If isActive Then DatabaseProvider.Installation.RefreshLicenseKey(installationId)
	End Sub

	''' <summary>
	''' A Nothing array does nothing and an empty array loops zero times; each language goes through
	''' Delete, so the key may be refreshed once per language.
	''' </summary>
	Public Overrides Sub DeleteList(ByVal licenseId As Integer, ByVal licenseLanguageArr() As Languages)

		If Not (licenseLanguageArr Is Nothing) Then

			For Each language As Languages In licenseLanguageArr
				Delete(licenseId, language)
			Next
		End If

	End Sub

	''' <summary>
	''' Returns the model for the first row of the query, or Nothing when no row comes back.
	''' </summary>
	Public Overrides Function LoadByLicenseIdLanguage(ByVal licenseId As Integer, ByVal language As Languages) As GartaNia.Fundamentals.Model.LicenseManager.LicenseLanguage

		Dim objectData As GartaNia.Fundamentals.Model.LicenseManager.LicenseLanguage
		Dim dr As LicenseLanguageLoadByLicenseIdLanguage

		Try

			dr = New LicenseLanguageLoadByLicenseIdLanguage(LicenseLanguageLoadByLicenseIdLanguage_DR(licenseId, language))
			If (dr.Read()) Then

				objectData = New GartaNia.Fundamentals.Model.LicenseManager.LicenseLanguage(DatabaseProvider)
				FillProperties(objectData, dr)

			End If

		Finally

			If (dr Is Nothing = False) Then
				dr.Close()
			End If

		End Try

		Return objectData

	End Function

	Private Sub FillProperties(ByVal objectData As GartaNia.Fundamentals.Model.LicenseManager.LicenseLanguage, ByVal dr As LicenseLanguageLoadByLicenseIdLanguage)
		objectData.LicenseId = dr.LicenseId
		' Language is stored as an integer column and cast back to the Languages enum; a number
		' with no matching member still converts, because enum casts do not validate.
		objectData.Language = CType(dr.Language, Languages)
	End Sub

	Private Function LicenseLanguageLoadByLicenseIdLanguage_DR(ByVal licenseId As Integer, ByVal language As Languages) As SqlDataReader
		Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
		Dim cmd As SqlCommand = New SqlCommand("LicenseLanguage_LoadByLicenseIdLanguage", conn)

		cmd.Parameters.Add("@LicenseId", SqlDbType.Int).Value = licenseId
		cmd.CommandType = CommandType.StoredProcedure
		conn.Open()
		Return (cmd.ExecuteReader(CommandBehavior.CloseConnection))
	End Function

	''' <summary>
	''' Builds one LicenseLanguage per returned row; no rows give an empty list.
	''' </summary>
	Public Overrides Function LoadByLicenseId(ByVal licenseId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.LicenseLanguage)

		Dim result As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.LicenseLanguage) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.LicenseLanguage)()
		Dim objectData As GartaNia.Fundamentals.Model.LicenseManager.LicenseLanguage
		Dim dr As LicenseLanguageLoadByLicenseId
		Try
			dr = New LicenseLanguageLoadByLicenseId(LicenseLanguageLoadByLicenseId_DR(licenseId))
			While (dr.Read())
				objectData = New GartaNia.Fundamentals.Model.LicenseManager.LicenseLanguage(DatabaseProvider)
				FillProperties(objectData, dr)
				result.Add(objectData)
			End While
		Finally

			If (dr Is Nothing = False) Then
				dr.Close()
			End If

		End Try

		Return result

	End Function

	Private Sub FillProperties(ByVal objectData As GartaNia.Fundamentals.Model.LicenseManager.LicenseLanguage, ByVal dr As LicenseLanguageLoadByLicenseId)
		objectData.LicenseId = dr.LicenseId
		objectData.Language = CType(dr.Language, Languages)
	End Sub


	Private Function LicenseLanguageLoadByLicenseId_DR(ByVal licenseId As Integer) As SqlDataReader
		Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
		Dim cmd As SqlCommand = New SqlCommand("LicenseLanguage_LoadByLicenseId", conn)

		cmd.Parameters.Add("@LicenseId ", SqlDbType.Int).Value = licenseId
		cmd.CommandType = CommandType.StoredProcedure
		conn.Open()
		Return (cmd.ExecuteReader(CommandBehavior.CloseConnection))
	End Function

	''' <summary>
	''' Sends the pair to LicenseLanguage_Save, then refreshes the installation key when the license
	''' is active; that reload and refresh run before Finally closes this connection.
	''' </summary>
	Public Overrides Sub Save(ByVal licenseLanguage As GartaNia.Fundamentals.Model.LicenseManager.LicenseLanguage)

		Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
		Dim cmd As SqlCommand = New SqlCommand("LicenseLanguage_Save", conn)

		Try

			With licenseLanguage
				cmd.Parameters.Add("@LicenseId", SqlDbType.Int).Value = .LicenseId
				cmd.Parameters.Add("@Language", SqlDbType.Int).Value = .Language
			End With

			cmd.CommandType = CommandType.StoredProcedure
			conn.Open()
			cmd.ExecuteNonQuery()

			Dim license As GartaNia.Fundamentals.Model.LicenseManager.License = DatabaseProvider.License.LoadById(licenseLanguage.LicenseId)
			If license.Active Then DatabaseProvider.Installation.RefreshLicenseKey(license.InstallationId)
		Finally
			conn.Close()
		End Try

	End Sub

	''' <summary>
	''' OrElse short-circuits, so Count is never read on Nothing; both Nothing and an empty list
	''' skip the loop, and each item is saved, with its key refresh, separately.
	''' </summary>
	Public Overrides Sub SaveList(ByVal licenseLanguageList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.LicenseLanguage))

		If Not (licenseLanguageList Is Nothing OrElse licenseLanguageList.Count = 0) Then

			For Each licenseLanguage As GartaNia.Fundamentals.Model.LicenseManager.LicenseLanguage In licenseLanguageList
				Save(licenseLanguage)
			Next

		End If

	End Sub

	''' <summary>
	''' Gives a typed reader view that holds the column positions of LicenseId and Language.
	''' </summary>
	Private Class LicenseLanguageLoadByLicenseIdLanguage
		Inherits Provider.StoredProcedureWrapperBase

		Private _LicenseId, _Language As Integer

		Public Sub New(ByVal dataReader As SqlDataReader)
			MyBase.New(dataReader)
		End Sub

		Protected Overrides Sub GetOrdinal()
			_LicenseId = SQLDataReader.GetOrdinal("LicenseId")
			_Language = SQLDataReader.GetOrdinal("Language")

		End Sub

		Public ReadOnly Property LicenseId() As Integer
			Get
				Return GetInteger(_LicenseId)
			End Get
		End Property

		Public ReadOnly Property Language() As Integer
			Get
				Return GetInteger(_Language)
			End Get
		End Property

	End Class

	''' <summary>
	''' Has the same shape but reads rows of LicenseLanguage_LoadByLicenseId, so the second
	''' FillProperties overload can bind to it.
	''' </summary>
	Private Class LicenseLanguageLoadByLicenseId
		Inherits Provider.StoredProcedureWrapperBase

		Private _LicenseId, _Language As Integer

		Public Sub New(ByVal dataReader As SqlDataReader)
			MyBase.New(dataReader)
		End Sub

		Protected Overrides Sub GetOrdinal()
			_LicenseId = SQLDataReader.GetOrdinal("LicenseId")
			_Language = SQLDataReader.GetOrdinal("Language")

		End Sub

		Public ReadOnly Property LicenseId() As Integer
			Get
				Return GetInteger(_LicenseId)
			End Get
		End Property

		Public ReadOnly Property Language() As Integer
			Get
				Return GetInteger(_Language)
			End Get
		End Property

	End Class

End Class
End Namespace
