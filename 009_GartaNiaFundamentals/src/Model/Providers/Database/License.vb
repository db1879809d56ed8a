' Reads and writes license rows in SQL Server through stored procedures, opening a new
' SqlConnection for each call and mapping each result row into a LicenseManager.License object.
' Each load goes through three pieces: a private *_DR function opens the connection and returns a
' reader, a private wrapper class resolves column positions by name, and a FillProperties overload
' copies every column onto the model. Delete and Save change the row and then ask Installation to
' refresh the license key of the parent installation, so key state follows license changes. Delete
' depends on LoadById and InUse, and both must run before the row is removed.
Imports Microsoft.Data.SqlClient
Imports System.Data
Imports GartaNia.Fundamentals.Exceptions
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.LicenseManager
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Database
Public Class License
	Inherits Providers.License

	''' <summary>
	''' Hands the provider to the base class; every method here later reaches it through
	''' DatabaseProvider.
	''' </summary>
	Public Sub New(provider As Provider)
		MyBase.new(provider)
	End Sub

	''' <summary>
	''' Returns the base class's provider as the database Provider type, so its ConnectionString is
	''' reachable; every command in this class opens a new connection from that string.
	''' </summary>
	Private ReadOnly Property DatabaseProvider() As Provider
		Get
			Return CType(Provider, Provider)
		End Get
	End Property

	''' <summary>
	''' Removes one license only after checking it is unused, then refreshes the parent
	''' installation's key when the removed license was active.
	''' </summary>
	Public Overrides Sub Delete(ByVal licenseId As Integer)
		' The license is read before the delete because its Active flag and InstallationId are
		' needed afterwards, when the row no longer exists.
		Dim license As GartaNia.Fundamentals.Model.LicenseManager.License = LoadById(licenseId)
		Dim isActive As Boolean = license.Active
		Dim currentInstallationId As Integer = license.InstallationId

		Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
		Dim cmd As SqlCommand = New SqlCommand("License_Delete", conn)

		' The usage check runs before any parameter is set or the connection is opened, so a
		' license still in use raises ObjectIsUsed and nothing is deleted.
		If InUse(licenseId) Then
			Throw New ObjectIsUsed
		End If

		cmd.Parameters.Add("@LicenseId", SqlDbType.Int).Value = licenseId
		cmd.CommandType = CommandType.StoredProcedure
		conn.Open()
		cmd.ExecuteNonQuery()
		conn.Close()

		' Only an active license triggers the refresh; deleting an inactive one leaves the
		' installation untouched.
		If isActive Then GartaNia.Fundamentals.Model.LicenseManager.Installation.RefreshLicenseKeyParentInstallation(DatabaseProvider, currentInstallationId)
	End Sub

	''' <summary>
	''' Asks License_InUse whether anything still refers to the license and reads the answer from
	''' the procedure's return value.
	''' </summary>
	Public Overrides Function InUse(ByVal licenseId As Integer) As Boolean
		Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
		Dim cmd As SqlCommand = New SqlCommand("License_InUse", conn)

		Try
			cmd.Parameters.Add("@LicenseId", SqlDbType.Int).Value = licenseId
			' A ReturnValue parameter captures the integer from the procedure's RETURN statement
			' rather than a result set.
			cmd.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
			cmd.CommandType = CommandType.StoredProcedure
			conn.Open()
			cmd.ExecuteNonQuery()
		Finally
			' Closing in Finally releases the connection even when the procedure raises an error;
			' the return value stays readable on the parameter after the connection is closed.
			conn.Close()
		End Try

		' Conversion to Boolean maps 0 to False and any other integer to True, so a return of 2
		' still counts as in use.
		Return CType(cmd.Parameters("@ReturnResult").Value, Boolean)

	End Function

	''' <summary>
	''' Uses the same return-value pattern as InUse, against License_ExistsAllowedModules; any
	''' nonzero return gives True.
	''' </summary>
	Public Overrides Function ExistsAllowedModules(ByVal licenseId As Integer) As Boolean
		Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
		Dim cmd As SqlCommand = New SqlCommand("License_ExistsAllowedModules", conn)

		Try

			cmd.Parameters.Add("@LicenseId", SqlDbType.Int).Value = licenseId
			cmd.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
			cmd.CommandType = CommandType.StoredProcedure
			conn.Open()
			cmd.ExecuteNonQuery()
		Finally
			conn.Close()
		End Try

		Return CType(cmd.Parameters("@ReturnResult").Value, Boolean)

	End Function

	''' <summary>
	''' Returns the license built from the first row of License_LoadById, or Nothing when the
	''' procedure returns no row; callers that read properties straight away must expect Nothing.
	''' </summary>
	Public Overrides Function LoadById(ByVal licenseId As Integer) As GartaNia.Fundamentals.Model.LicenseManager.License

		Dim objectData As GartaNia.Fundamentals.Model.LicenseManager.License
		Dim dr As LicenseLoadById
		Try
			' The helper opens the reader's connection, so the wrapper must be closed in Finally
			' to release it.
			dr = New LicenseLoadById(LicenseLoadById_DR(licenseId))

			If (dr.Read()) Then

				objectData = New GartaNia.Fundamentals.Model.LicenseManager.License(DatabaseProvider)
				FillProperties(objectData, dr)

			End If

		Finally

			' dr stays Nothing if the helper throws, for instance when the connection cannot open,
			' so Close is guarded.
			If (dr Is Nothing = False) Then
				dr.Close()
			End If

		End Try

		Return objectData

	End Function

	''' <summary>
	''' Copies every column of one row onto the model; the wrapper type picks the overload, so a new
	''' column must be added to both overloads and both wrapper classes.
	''' </summary>
	Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.LicenseManager.License, ByVal dr As LicenseLoadById)

		ObjectData.LicenseId = dr.ID
		ObjectData.InstallationId = dr.InstallationId
		ObjectData.Note = dr.Note
		ObjectData.Expire = dr.Expire
		ObjectData.Active = dr.Active
		ObjectData.CreatedBy = dr.CreatedBy
		ObjectData.Created = dr.Created
		ObjectData.SubscriptionEndDate = dr.SubscriptionEndDate
		ObjectData.DemoLicense = dr.DemoLicense
		ObjectData.Instance = dr.Instance
		ObjectData.GartaNiaServerURL = dr.GartaNiaServerURL
		ObjectData.UseOutlookAddin = dr.UseOutlookAddin
		ObjectData.UseWordAddin = dr.UseWordAddin
		ObjectData.UseExcelAddin = dr.UseExcelAddin
		ObjectData.UsePowerPointAddin = dr.UsePowerPointAddin
		ObjectData.UseVisioAddin = dr.UseVisioAddin
		ObjectData.UseProjectAddin = dr.UseProjectAddin
	End Sub

	''' <summary>
	''' Opens the connection and returns a live reader; CommandBehavior.CloseConnection ties the
	''' connection's lifetime to the reader, so the connection is released only when the reader is
	''' closed.
	''' </summary>
	Private Function LicenseLoadById_DR(ByVal licenseId As Integer) As SqlDataReader
		Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
		Dim cmd As SqlCommand = New SqlCommand("License_LoadById", conn)

		cmd.Parameters.Add("@LicenseId", SqlDbType.Int).Value = licenseId
		cmd.CommandType = CommandType.StoredProcedure
		conn.Open()
		Return (cmd.ExecuteReader(CommandBehavior.CloseConnection))
	End Function

	''' <summary>
	''' Builds a list with one License per row returned for the installation; an installation with
	''' no licenses yields an empty list rather than Nothing.
	''' </summary>
	Public Overrides Function LoadByInstallationId(ByVal installationId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.License)

		Dim result As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.License) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.License)()
		Dim objectData As GartaNia.Fundamentals.Model.LicenseManager.License
		Dim dr As LicenseLoadByInstallationId

		Try
			dr = New LicenseLoadByInstallationId(LicenseLoadByInstallationId_DR(installationId))
			While (dr.Read())
				objectData = New GartaNia.Fundamentals.Model.LicenseManager.License(DatabaseProvider)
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

	''' <summary>
	''' Applies the same mapping as the other overload, for rows of the installation query.
	''' </summary>
	Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.LicenseManager.License, ByVal dr As LicenseLoadByInstallationId)

		ObjectData.LicenseId = dr.ID
		ObjectData.InstallationId = dr.InstallationId
		ObjectData.Note = dr.Note
		ObjectData.Expire = dr.Expire
		ObjectData.Active = dr.Active
		ObjectData.CreatedBy = dr.CreatedBy
		ObjectData.Created = dr.Created
		ObjectData.SubscriptionEndDate = dr.SubscriptionEndDate
		ObjectData.DemoLicense = dr.DemoLicense
		ObjectData.Instance = dr.Instance
		ObjectData.GartaNiaServerURL = dr.GartaNiaServerURL
		ObjectData.UseOutlookAddin = dr.UseOutlookAddin
		ObjectData.UseWordAddin = dr.UseWordAddin
		ObjectData.UseExcelAddin = dr.UseExcelAddin
		ObjectData.UsePowerPointAddin = dr.UsePowerPointAddin
		ObjectData.UseVisioAddin = dr.UseVisioAddin
		ObjectData.UseProjectAddin = dr.UseProjectAddin

	End Sub

	''' <summary>
	''' Follows the same pattern as LicenseLoadById_DR; closing the reader closes the connection.
	''' </summary>
	Private Function LicenseLoadByInstallationId_DR(ByVal installationId As Integer) As SqlDataReader
		Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
		Dim cmd As SqlCommand = New SqlCommand("License_LoadByInstallationId", conn)

		cmd.Parameters.Add("@InstallationId", SqlDbType.Int).Value = installationId
		cmd.CommandType = CommandType.StoredProcedure
		conn.Open()
		Return (cmd.ExecuteReader(CommandBehavior.CloseConnection))
	End Function

	''' <summary>
	''' Sends all fields to License_Save and returns the id the procedure gives back as its return
	''' value, after refreshing the parent installation's key.
	''' </summary>
	Public Overrides Function Save(ByVal license As GartaNia.Fundamentals.Model.LicenseManager.License) As Integer

		Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
		Dim cmd As SqlCommand = New SqlCommand("License_Save", conn)

		Try

			With license
				cmd.Parameters.Add("@ID", SqlDbType.Int).Value = .LicenseId
				cmd.Parameters.Add("@InstallationId", SqlDbType.Int).Value = .InstallationId
				cmd.Parameters.Add("@Note", SqlDbType.NVarChar).Value = .Note

				' Expire and SubscriptionEndDate values that fail General.IsCorrectDBDate are sent
				' as DBNull instead, so the stored column is NULL for them.
				If GartaNia.Fundamentals.General.IsCorrectDBDate(.Expire) = True Then
					cmd.Parameters.Add("@Expire", SqlDbType.DateTime).Value = .Expire
				Else
					cmd.Parameters.Add("@Expire", SqlDbType.DateTime).Value = DBNull.Value
				End If

				' Text parameters declared with a size (50, 500) carry that length to the server;
				' Note is declared without one.
				cmd.Parameters.Add("@CreatedBy", SqlDbType.NVarChar, 50).Value = .CreatedBy

				If GartaNia.Fundamentals.General.IsCorrectDBDate(.SubscriptionEndDate) = True Then
					cmd.Parameters.Add("@SubscriptionEndDate", SqlDbType.DateTime).Value = .SubscriptionEndDate
				Else
					cmd.Parameters.Add("@SubscriptionEndDate", SqlDbType.DateTime).Value = DBNull.Value
				End If

				' DemoLicense goes as an integer, while the add-in flags below are sent as bits.
				cmd.Parameters.Add("@DemoLicense", SqlDbType.Int).Value = .DemoLicense
				cmd.Parameters.Add("@Instance", SqlDbType.NVarChar, 50).Value = .Instance
				cmd.Parameters.Add("@GartaNiaServerURL", SqlDbType.NVarChar, 500).Value = .GartaNiaServerURL
				cmd.Parameters.Add("@UseOutlookAddin", SqlDbType.Bit).Value = .UseOutlookAddin
				cmd.Parameters.Add("@UseWordAddin", SqlDbType.Bit).Value = .UseWordAddin
				cmd.Parameters.Add("@UseExcelAddin", SqlDbType.Bit).Value = .UseExcelAddin
				cmd.Parameters.Add("@UsePowerPointAddin", SqlDbType.Bit).Value = .UsePowerPointAddin
				cmd.Parameters.Add("@UseVisioAddin", SqlDbType.Bit).Value = .UseVisioAddin
				cmd.Parameters.Add("@UseProjectAddin", SqlDbType.Bit).Value = .UseProjectAddin
			End With

			' The procedure's RETURN value becomes the method's result.
			cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
			cmd.CommandType = CommandType.StoredProcedure
			conn.Open()
			cmd.ExecuteNonQuery()
			Dim returnId As Integer = CType(cmd.Parameters("@ReturnId").Value, Integer)
			' The refresh runs whether or not the license is active, and it runs while this
			' connection is still open; if the refresh throws, the id is not returned even though
			' the save already ran.
			GartaNia.Fundamentals.Model.LicenseManager.Installation.RefreshLicenseKeyParentInstallation(DatabaseProvider, license.InstallationId)

			Return returnId

		Finally

			conn.Close()

		End Try

	End Function

	''' <summary>
	''' Returns the Value column of the first row from Setting_LoadEncriptedLicense, or String.Empty
	''' when no row comes back.
	''' </summary>
	Public Overrides Function LoadEncriptedLicense() As String
		Dim objectResult As String = String.Empty
		Dim dr As LoadKey

		Try
			dr = New LoadKey(LoadKey_DR())

			If dr.Read() Then
				objectResult = dr.Value
			End If
		Finally

			If (dr Is Nothing = False) Then
				dr.Close()
			End If

		End Try

		Return objectResult
	End Function

	''' <summary>
	''' Takes no parameters and uses the same CloseConnection pattern as the other reader helpers.
	''' </summary>
	Private Function LoadKey_DR() As SqlDataReader
		Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
		Dim cmd As SqlCommand = New SqlCommand("Setting_LoadEncriptedLicense", conn)

		cmd.CommandType = CommandType.StoredProcedure
		conn.Open()
		Return (cmd.ExecuteReader(CommandBehavior.CloseConnection))
	End Function

	''' <summary>
	''' Gives a typed view over a License_LoadById reader: each field holds a column position, and
	''' each property reads the current row at that position.
	''' </summary>
	Private Class LicenseLoadById
		Inherits Provider.StoredProcedureWrapperBase

		''' <summary>
		''' These Integer fields store column indexes, not values, even where the property they back
		''' returns a string, date or flag.
		''' </summary>
		Private _ID, _InstallationId, _Note, _Expire, _Active, _CreatedBy, _Created, _SubscriptionEndDate, _DemoLicense, _Instance, _GartaNiaServerURL As Integer
		Private _UseOutlookAddin, _UseWordAddin, _UseExcelAddin, _UsePowerPointAddin, _UseVisioAddin, _UseProjectAddin As Integer

		Public Sub New(ByVal dataReader As SqlDataReader)
			MyBase.New(dataReader)
		End Sub

		''' <summary>
		''' The base wrapper invokes this override to look up each column's index by name, so reads
		''' for each row go by index; a column missing from the result makes
		''' SqlDataReader.GetOrdinal throw.
		''' </summary>
		Protected Overrides Sub GetOrdinal()
			_ID = SQLDataReader.GetOrdinal("ID")
			_InstallationId = SQLDataReader.GetOrdinal("InstallationId")
			_Note = SQLDataReader.GetOrdinal("Note")
			_Expire = SQLDataReader.GetOrdinal("Expire")
			_Active = SQLDataReader.GetOrdinal("Active")
			_CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
			_Created = SQLDataReader.GetOrdinal("Created")
			_SubscriptionEndDate = SQLDataReader.GetOrdinal("SubscriptionEndDate")
			_DemoLicense = SQLDataReader.GetOrdinal("DemoLicense")
			_Instance = SQLDataReader.GetOrdinal("Instance")
			_GartaNiaServerURL = SQLDataReader.GetOrdinal("GartaNiaServerURL")
			_UseOutlookAddin = SQLDataReader.GetOrdinal("UseOutlookAddin")
			_UseWordAddin = SQLDataReader.GetOrdinal("UseWordAddin")
			_UseExcelAddin = SQLDataReader.GetOrdinal("UseExcelAddin")
			_UsePowerPointAddin = SQLDataReader.GetOrdinal("UsePowerPointAddin")
			_UseVisioAddin = SQLDataReader.GetOrdinal("UseVisioAddin")
			_UseProjectAddin = SQLDataReader.GetOrdinal("UseProjectAddin")
		End Sub

		Public ReadOnly Property ID() As Integer
			Get
				Return GetInteger(_ID)
			End Get
		End Property

		Public ReadOnly Property InstallationId() As Integer
			Get
				Return GetInteger(_InstallationId)
			End Get
		End Property

		Public ReadOnly Property Note() As String
			Get
				Return GetString(_Note)
			End Get
		End Property

		Public ReadOnly Property Expire() As DateTime
			Get
				Return GetDateTime(_Expire)
			End Get
		End Property

		Public ReadOnly Property Active() As Boolean
			Get
				Return GetBoolean(_Active)
			End Get
		End Property

		Public ReadOnly Property CreatedBy() As String
			Get
				Return GetString(_CreatedBy)
			End Get
		End Property

		Public ReadOnly Property Created() As DateTime
			Get
				Return GetDateTime(_Created)
			End Get
		End Property

		Public ReadOnly Property SubscriptionEndDate() As DateTime
			Get
				Return GetDateTime(_SubscriptionEndDate)
			End Get
		End Property

		Public ReadOnly Property DemoLicense() As Integer
			Get
				Return GetInteger(_DemoLicense)
			End Get
		End Property

		Public ReadOnly Property Instance() As String
			Get
				Return GetString(_Instance)
			End Get
		End Property

		Public ReadOnly Property GartaNiaServerURL() As String
			Get
				Return GetString(_GartaNiaServerURL)
			End Get
		End Property

		Public ReadOnly Property UseOutlookAddin() As Boolean
			Get
				Return GetBoolean(_UseOutlookAddin)
			End Get
		End Property

		Public ReadOnly Property UseWordAddin() As Boolean
			Get
				Return GetBoolean(_UseWordAddin)
			End Get
		End Property

		Public ReadOnly Property UseExcelAddin() As Boolean
			Get
				Return GetBoolean(_UseExcelAddin)
			End Get
		End Property

		Public ReadOnly Property UsePowerPointAddin() As Boolean
			Get
				Return GetBoolean(_UsePowerPointAddin)
			End Get
		End Property

		Public ReadOnly Property UseVisioAddin() As Boolean
			Get
				Return GetBoolean(_UseVisioAddin)
			End Get
		End Property

		Public ReadOnly Property UseProjectAddin() As Boolean
			Get
				Return GetBoolean(_UseProjectAddin)
			End Get
		End Property
	End Class

	''' <summary>
	''' Has the same shape as LicenseLoadById but reads rows of License_LoadByInstallationId; as a
	''' separate type, it gets its own FillProperties overload.
	''' </summary>
	Private Class LicenseLoadByInstallationId
		Inherits Provider.StoredProcedureWrapperBase

		Private _ID, _InstallationId, _Note, _Expire, _Active, _CreatedBy, _Created, _SubscriptionEndDate, _DemoLicense, _Instance, _GartaNiaServerURL As Integer
		Private _UseOutlookAddin, _UseWordAddin, _UseExcelAddin, _UsePowerPointAddin, _UseVisioAddin, _UseProjectAddin As Integer

		Public Sub New(ByVal dataReader As SqlDataReader)
			MyBase.New(dataReader)
		End Sub

		Protected Overrides Sub GetOrdinal()
			_ID = SQLDataReader.GetOrdinal("ID")
			_InstallationId = SQLDataReader.GetOrdinal("InstallationId")
			_Note = SQLDataReader.GetOrdinal("Note")
			_Expire = SQLDataReader.GetOrdinal("Expire")
			_Active = SQLDataReader.GetOrdinal("Active")
			_CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
			_Created = SQLDataReader.GetOrdinal("Created")
			_SubscriptionEndDate = SQLDataReader.GetOrdinal("SubscriptionEndDate")
			_DemoLicense = SQLDataReader.GetOrdinal("DemoLicense")
			_Instance = SQLDataReader.GetOrdinal("Instance")
			_GartaNiaServerURL = SQLDataReader.GetOrdinal("GartaNiaServerURL")
			_UseOutlookAddin = SQLDataReader.GetOrdinal("UseOutlookAddin")
			_UseWordAddin = SQLDataReader.GetOrdinal("UseWordAddin")
			_UseExcelAddin = SQLDataReader.GetOrdinal("UseExcelAddin")
			_UsePowerPointAddin = SQLDataReader.GetOrdinal("UsePowerPointAddin")
			_UseVisioAddin = SQLDataReader.GetOrdinal("UseVisioAddin")
			_UseProjectAddin = SQLDataReader.GetOrdinal("UseProjectAddin")
		End Sub

		Public ReadOnly Property ID() As Integer
			Get
				Return GetInteger(_ID)
			End Get
		End Property

		Public ReadOnly Property InstallationId() As Integer
			Get
				Return GetInteger(_InstallationId)
			End Get
		End Property

		Public ReadOnly Property Note() As String
			Get
				Return GetString(_Note)
			End Get
		End Property

		Public ReadOnly Property Expire() As DateTime
			Get
				Return GetDateTime(_Expire)
			End Get
		End Property

		Public ReadOnly Property Active() As Boolean
			Get
				Return GetBoolean(_Active)
			End Get
		End Property

		Public ReadOnly Property CreatedBy() As String
			Get
				Return GetString(_CreatedBy)
			End Get
		End Property

		Public ReadOnly Property Created() As DateTime
			Get
				Return GetDateTime(_Created)
			End Get
		End Property

		Public ReadOnly Property SubscriptionEndDate() As DateTime
			Get
				Return GetDateTime(_SubscriptionEndDate)
			End Get
		End Property

		Public ReadOnly Property DemoLicense() As Integer
			Get
				Return GetInteger(_DemoLicense)
			End Get
		End Property

		Public ReadOnly Property Instance() As String
			Get
				Return GetString(_Instance)
			End Get
		End Property

		Public ReadOnly Property GartaNiaServerURL() As String
			Get
				Return GetString(_GartaNiaServerURL)
			End Get
		End Property

		Public ReadOnly Property UseOutlookAddin() As Boolean
			Get
				Return GetBoolean(_UseOutlookAddin)
			End Get
		End Property

		Public ReadOnly Property UseWordAddin() As Boolean
			Get
				Return GetBoolean(_UseWordAddin)
			End Get
		End Property

		Public ReadOnly Property UseExcelAddin() As Boolean
			Get
				Return GetBoolean(_UseExcelAddin)
			End Get
		End Property

		Public ReadOnly Property UsePowerPointAddin() As Boolean
			Get
				Return GetBoolean(_UsePowerPointAddin)
			End Get
		End Property

		Public ReadOnly Property UseVisioAddin() As Boolean
			Get
				Return GetBoolean(_UseVisioAddin)
			End Get
		End Property

		Public ReadOnly Property UseProjectAddin() As Boolean
			Get
				Return GetBoolean(_UseProjectAddin)
			End Get
		End Property
	End Class

	''' <summary>
	''' Exposes only the Value column of the setting row.
	''' </summary>
	Private Class LoadKey
		Inherits Provider.StoredProcedureWrapperBase

		Private _Value As Integer

		Public Sub New(ByVal dataReader As SqlDataReader)
			MyBase.New(dataReader)
		End Sub

		Protected Overrides Sub GetOrdinal()
			_Value = SQLDataReader.GetOrdinal("Value")
		End Sub

		Public ReadOnly Property Value() As String
			Get
				Return GetString(_Value)
			End Get
		End Property

	End Class

	'''<summary>
	''' With SQL SERVER it is needless to Reload License
	'''</summary>
	Public Overrides Sub ReloadLicense()
	End Sub

	''' <summary>
	''' Always returns an empty string, whatever guid is passed.
	''' </summary>
	Public Overrides Function GetCountOtherActiveUsers(guid As String) As String
		Return ""
	End Function

End Class
End Namespace
