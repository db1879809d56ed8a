' Stores and loads password reset records in SQL Server through stored procedures: one record by
' id, one by token, or all of them. Each load uses a private helper that opens a connection and
' returns a reader tied to it, closing the connection itself if ExecuteReader throws. A nested
' wrapper class finds column positions by name and exposes typed columns, and a FillProperties
' overload copies them onto a model object. Save sends the account, domain, token, user and state,
' and takes the record's id from the procedure's return value. Created, VisitedOn and
' PasswordResetOn reach objects only through the loads, because Save never sends them.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.Database.Web
	Public Class WebPasswordReset
		Inherits Providers.Web.WebPasswordReset

		''' <summary>
		''' Accepts only a database provider and passes it to the base. DatabaseProvider relies on
		''' that when it narrows Provider.
		''' </summary>
		Public Sub New(provider As Model.Providers.Database.Provider)
			MyBase.New(provider)
		End Sub


		''' <summary>
		''' Narrows the inherited Provider so ConnectionString can be reached. The implicit cast
		''' fails at run time if Provider is of another type.
		''' </summary>
		Private ReadOnly Property DatabaseProvider As Database.Provider
			Get
				Return Provider
			End Get
		End Property

		''' <summary>
		''' Returns the reset with the given id, or Nothing when no row comes back; only the first
		''' row is read. The null check in Finally covers the case where the helper throws before dr
		''' is assigned.
		''' </summary>
		Public Overrides Function LoadById(webPasswordResetId As Integer) As Model.Web.WebPasswordReset
			Dim o As Model.Web.WebPasswordReset = Nothing
			Dim dr As WebPasswordResetLoadById = Nothing
			Try
				dr = New WebPasswordResetLoadById(WebPasswordResetLoadById_DR(webPasswordResetId))
				If dr.Read Then
					o = New Model.Web.WebPasswordReset(DatabaseProvider)
					FillProperties(o, dr)
				End If
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try
			Return o
		End Function

		''' <summary>
		''' Copies the nine columns of the current row. State is read as a plain Integer and
		''' assigned as is, matching the CInt form that Save sends, so both directions use the same
		''' integer value.
		''' </summary>
		Private Sub FillProperties(ObjectData As Model.Web.WebPasswordReset, dr As WebPasswordResetLoadById)
			ObjectData.WebPasswordResetId = dr.WebPasswordResetId
			ObjectData.UserId = dr.UserId
			ObjectData.Account = dr.Account
			ObjectData.Domain = dr.Domain
			ObjectData.Token = dr.Token
			ObjectData.State = dr.State
			ObjectData.Created = dr.Created
			ObjectData.VisitedOn = dr.VisitedOn
			ObjectData.PasswordResetOn = dr.PasswordResetOn
		End Sub

		''' <summary>
		''' Once the reader is returned, the connection is closed only when that reader is closed,
		''' which the caller must do.
		''' </summary>
		Private Function WebPasswordResetLoadById_DR(WebPasswordResetId As Integer) As SqlDataReader
			Dim dbConnection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim dbCommand As New SqlCommand("WebPasswordReset_LoadById", dbConnection) With {.CommandType = CommandType.StoredProcedure}
			dbCommand.Parameters.Add("@WebPasswordResetId", SqlDbType.Int).Value = WebPasswordResetId
			dbConnection.Open()
			' If ExecuteReader throws, no reader exists to close the connection, so the Catch
			' closes it and rethrows the original exception unchanged.
			Try
				Return dbCommand.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				dbConnection.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Deletes by id through WebPasswordReset_Delete. The affected-row count is not used, so an
		''' id with no row gives no signal here.
		''' </summary>
		Public Overrides Sub Delete(webPasswordResetId As Integer)

			Dim dbconnection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim dbcommand As New SqlCommand("WebPasswordReset_Delete", dbconnection)

			dbcommand.Parameters.Add("@WebPasswordResetId", SqlDbType.Int).Value = webPasswordResetId

			dbcommand.CommandType = CommandType.StoredProcedure

			' Open is called before the Try, so a failed open leaves nothing to close. Once the
			' connection is open, Finally closes it even if the procedure throws.
			dbconnection.Open()
			Try
				dbcommand.ExecuteNonQuery()
			Finally
				dbconnection.Close()
			End Try

		End Sub

		''' <summary>
		''' Sends the editable fields to WebPasswordReset_Save, stores the procedure's return value
		''' into WebPasswordResetId and returns it. After a save, the object carries the id the
		''' procedure chose.
		''' </summary>
		Public Overrides Function Save(WebPasswordReset As Model.Web.WebPasswordReset) As Integer
			Dim dbconnection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim dbcommand As New SqlCommand("WebPasswordReset_Save", dbconnection)

			With dbcommand.Parameters
				.Add("@WebPasswordResetId", SqlDbType.Int).Value = WebPasswordReset.WebPasswordResetId
				' Account and Domain are sized at 50 characters. Token has no size, so its
				' parameter length follows the value passed.
				.Add("@Account", SqlDbType.NVarChar, 50).Value = WebPasswordReset.Account
				.Add("@Domain", SqlDbType.NVarChar, 50).Value = WebPasswordReset.Domain
				.Add("@Token", SqlDbType.NVarChar).Value = WebPasswordReset.Token
				.Add("@UserId", SqlDbType.Int).Value = WebPasswordReset.UserId
				' State goes to the procedure as its integer value. For example, a State whose
				' integer value is 2 is stored as 2, which the loaders later read back through
				' their Integer State property.
				.Add("@State", SqlDbType.Int).Value = CInt(WebPasswordReset.State)

				.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
			End With

			dbcommand.CommandType = CommandType.StoredProcedure

			dbconnection.Open()
			Try
				dbcommand.ExecuteNonQuery()
			Finally
				dbconnection.Close()
			End Try
			' The return value is read after the connection has closed; return parameters keep
			' their value on the command once it has finished.
			WebPasswordReset.WebPasswordResetId = dbcommand.Parameters("@ReturnId").Value
			dbconnection.Dispose()

			Return WebPasswordReset.WebPasswordResetId

		End Function


		''' <summary>
		''' Returns every row from WebPasswordReset_LoadAll in reader order. The list exists before
		''' reading starts, so no rows gives an empty list, not Nothing.
		''' </summary>
		Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Web.WebPasswordReset)
			Dim objects As New GartaNiaObjectList(Of Model.Web.WebPasswordReset)

			Dim dr As WebPasswordResetLoadAll = Nothing
			Try
				dr = New WebPasswordResetLoadAll(WebPasswordResetLoadAll_DR())
				While dr.Read
					Dim webPasswordReset As Model.Web.WebPasswordReset = Model.Web.WebPasswordReset.Create(DatabaseProvider)
					FillProperties(webPasswordReset, dr)
					objects.Add(webPasswordReset)
				End While
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try

			Return objects

		End Function

		''' <summary>
		''' Same nine assignments as the LoadById overload, typed to the LoadAll wrapper, so the two
		''' need changing together.
		''' </summary>
		Private Sub FillProperties(ObjectData As Model.Web.WebPasswordReset, dr As WebPasswordResetLoadAll)
			ObjectData.WebPasswordResetId = dr.WebPasswordResetId
			ObjectData.UserId = dr.UserId
			ObjectData.Account = dr.Account
			ObjectData.Domain = dr.Domain
			ObjectData.Token = dr.Token
			ObjectData.State = dr.State
			ObjectData.Created = dr.Created
			ObjectData.VisitedOn = dr.VisitedOn
			ObjectData.PasswordResetOn = dr.PasswordResetOn
		End Sub

		''' <summary>
		''' No parameters; otherwise this follows the same open, ExecuteReader and close-on-failure
		''' steps as the LoadById helper.
		''' </summary>
		Private Function WebPasswordResetLoadAll_DR() As SqlDataReader
			Dim dbConnection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim dbCommand As New SqlCommand("WebPasswordReset_LoadAll", dbConnection)
			dbCommand.CommandType = CommandType.StoredProcedure
			dbConnection.Open()
			Try
				Return dbCommand.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				dbConnection.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Finds a reset by its token string and returns Nothing when no row matches. Only the
		''' first row is read, so any further rows the procedure returned are ignored.
		''' </summary>
		Public Overrides Function LoadByToken(token As String) As Model.Web.WebPasswordReset
			Dim o As Model.Web.WebPasswordReset = Nothing
			Dim dr As WebPasswordResetLoadByToken = Nothing
			Try
				dr = New WebPasswordResetLoadByToken(WebPasswordResetLoadByToken_DR(token))
				If dr.Read Then
					o = New Model.Web.WebPasswordReset(DatabaseProvider)
					FillProperties(o, dr)
				End If
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try
			Return o
		End Function

		''' <summary>
		''' Third copy of the same nine assignments, typed to the LoadByToken wrapper.
		''' </summary>
		Private Sub FillProperties(ObjectData As Model.Web.WebPasswordReset, dr As WebPasswordResetLoadByToken)
			ObjectData.WebPasswordResetId = dr.WebPasswordResetId
			ObjectData.UserId = dr.UserId
			ObjectData.Account = dr.Account
			ObjectData.Domain = dr.Domain
			ObjectData.Token = dr.Token
			ObjectData.State = dr.State
			ObjectData.Created = dr.Created
			ObjectData.VisitedOn = dr.VisitedOn
			ObjectData.PasswordResetOn = dr.PasswordResetOn
		End Sub

		Private Function WebPasswordResetLoadByToken_DR(token As String) As SqlDataReader
			Dim dbConnection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim dbCommand As New SqlCommand("WebPasswordReset_LoadByToken", dbConnection) With {.CommandType = CommandType.StoredProcedure}
			' Token is NVarChar with no size, as in Save, so the parameter length follows the
			' token passed in.
			dbCommand.Parameters.Add("@Token", SqlDbType.NVarChar).Value = token
			dbConnection.Open()
			Try
				Return dbCommand.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				dbConnection.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Typed view over a password reset row. GetOrdinal records where each named column sits,
		''' and each property reads its column through GartaNiaDB at that recorded position. Because
		''' columns are found by name, their order in the result set does not matter.
		''' </summary>
		Private Class WebPasswordResetLoadById
			Inherits Model.Providers.Database.Provider.StoredProcedureWrapperBase

			Sub New(dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()
				_WebPasswordResetId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPasswordResetId")
				_UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
				_Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
				_Domain = GartaNiaDB.SQLDataReader.GetOrdinal("Domain")
				_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				_Token = GartaNiaDB.SQLDataReader.GetOrdinal("Token")
				_State = GartaNiaDB.SQLDataReader.GetOrdinal("State")
				_VisitedOn = GartaNiaDB.SQLDataReader.GetOrdinal("VisitedOn")
				_PasswordResetOn = GartaNiaDB.SQLDataReader.GetOrdinal("PasswordResetOn")
			End Sub

			''' <summary>
			''' These private Integer fields hold column ordinals, not column values.
			''' </summary>
			Private _WebPasswordResetId As Integer
			ReadOnly Property WebPasswordResetId As Integer
				Get
					Return GartaNiaDB.GetInteger(_WebPasswordResetId)
				End Get
			End Property
			Private _UserId As Integer
			ReadOnly Property UserId As Integer
				Get
					Return GartaNiaDB.GetInteger(_UserId)
				End Get
			End Property
			Private _Account As Integer
			ReadOnly Property Account As String
				Get
					Return GartaNiaDB.GetString(_Account)
				End Get
			End Property
			Private _Domain As Integer
			ReadOnly Property Domain As String
				Get
					Return GartaNiaDB.GetString(_Domain)
				End Get
			End Property
			Private _Token As Integer
			ReadOnly Property Token As String
				Get
					Return GartaNiaDB.GetString(_Token)
				End Get
			End Property
			Private _Created As Integer
			ReadOnly Property Created As DateTime
				Get
					Return GartaNiaDB.GetDateTime(_Created)
				End Get
			End Property
			Private _State As Integer
			''' <summary>
			''' State is exposed as a raw Integer here; FillProperties assigns it to the model
			''' unchanged.
			''' </summary>
			ReadOnly Property State As Integer
				Get
					Return GartaNiaDB.GetInteger(_State)
				End Get
			End Property
			Private _VisitedOn As Integer
			ReadOnly Property VisitedOn As DateTime
				Get
					Return GartaNiaDB.GetDateTime(_VisitedOn)
				End Get
			End Property
			Private _PasswordResetOn As Integer
			ReadOnly Property PasswordResetOn As DateTime
				Get
					Return GartaNiaDB.GetDateTime(_PasswordResetOn)
				End Get
			End Property

		End Class

		''' <summary>
		''' Same nine columns and lookups as WebPasswordResetLoadById, used for the LoadAll result
		''' set.
		''' </summary>
		Private Class WebPasswordResetLoadAll
			Inherits Model.Providers.Database.Provider.StoredProcedureWrapperBase

			Sub New(dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()
				_WebPasswordResetId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPasswordResetId")
				_UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
				_Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
				_Domain = GartaNiaDB.SQLDataReader.GetOrdinal("Domain")
				_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				_Token = GartaNiaDB.SQLDataReader.GetOrdinal("Token")
				_State = GartaNiaDB.SQLDataReader.GetOrdinal("State")
				_VisitedOn = GartaNiaDB.SQLDataReader.GetOrdinal("VisitedOn")
				_PasswordResetOn = GartaNiaDB.SQLDataReader.GetOrdinal("PasswordResetOn")
			End Sub

			Private _WebPasswordResetId As Integer
			ReadOnly Property WebPasswordResetId As Integer
				Get
					Return GartaNiaDB.GetInteger(_WebPasswordResetId)
				End Get
			End Property
			Private _UserId As Integer
			ReadOnly Property UserId As Integer
				Get
					Return GartaNiaDB.GetInteger(_UserId)
				End Get
			End Property
			Private _Account As Integer
			ReadOnly Property Account As String
				Get
					Return GartaNiaDB.GetString(_Account)
				End Get
			End Property
			Private _Domain As Integer
			ReadOnly Property Domain As String
				Get
					Return GartaNiaDB.GetString(_Domain)
				End Get
			End Property
			Private _Token As Integer
			ReadOnly Property Token As String
				Get
					Return GartaNiaDB.GetString(_Token)
				End Get
			End Property
			Private _Created As Integer
			ReadOnly Property Created As DateTime
				Get
					Return GartaNiaDB.GetDateTime(_Created)
				End Get
			End Property
			Private _State As Integer
			ReadOnly Property State As Integer
				Get
					Return GartaNiaDB.GetInteger(_State)
				End Get
			End Property
			Private _VisitedOn As Integer
			ReadOnly Property VisitedOn As DateTime
				Get
					Return GartaNiaDB.GetDateTime(_VisitedOn)
				End Get
			End Property
			Private _PasswordResetOn As Integer
			ReadOnly Property PasswordResetOn As DateTime
				Get
					Return GartaNiaDB.GetDateTime(_PasswordResetOn)
				End Get
			End Property

		End Class

		''' <summary>
		''' Same nine columns and lookups again, used for the result set of the token lookup.
		''' </summary>
		Private Class WebPasswordResetLoadByToken
			Inherits Model.Providers.Database.Provider.StoredProcedureWrapperBase

			Sub New(dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()
				_WebPasswordResetId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPasswordResetId")
				_UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
				_Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
				_Domain = GartaNiaDB.SQLDataReader.GetOrdinal("Domain")
				_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				_Token = GartaNiaDB.SQLDataReader.GetOrdinal("Token")
				_State = GartaNiaDB.SQLDataReader.GetOrdinal("State")
				_VisitedOn = GartaNiaDB.SQLDataReader.GetOrdinal("VisitedOn")
				' A missing column in the LoadByToken result would surface here, at ordinal
				' lookup, rather than when a property is read.
				_PasswordResetOn = GartaNiaDB.SQLDataReader.GetOrdinal("PasswordResetOn")
			End Sub

			Private _WebPasswordResetId As Integer
			ReadOnly Property WebPasswordResetId As Integer
				Get
					Return GartaNiaDB.GetInteger(_WebPasswordResetId)
				End Get
			End Property
			Private _UserId As Integer
			ReadOnly Property UserId As Integer
				Get
					Return GartaNiaDB.GetInteger(_UserId)
				End Get
			End Property
			Private _Account As Integer
			ReadOnly Property Account As String
				Get
					Return GartaNiaDB.GetString(_Account)
				End Get
			End Property
			Private _Domain As Integer
			ReadOnly Property Domain As String
				Get
					Return GartaNiaDB.GetString(_Domain)
				End Get
			End Property
			Private _Token As Integer
			ReadOnly Property Token As String
				Get
					Return GartaNiaDB.GetString(_Token)
				End Get
			End Property
			Private _Created As Integer
			ReadOnly Property Created As DateTime
				Get
					Return GartaNiaDB.GetDateTime(_Created)
				End Get
			End Property
			Private _State As Integer
			ReadOnly Property State As Integer
				Get
					Return GartaNiaDB.GetInteger(_State)
				End Get
			End Property
			Private _VisitedOn As Integer
			ReadOnly Property VisitedOn As DateTime
				Get
					Return GartaNiaDB.GetDateTime(_VisitedOn)
				End Get
			End Property
			Private _PasswordResetOn As Integer
			ReadOnly Property PasswordResetOn As DateTime
				Get
					Return GartaNiaDB.GetDateTime(_PasswordResetOn)
				End Get
			End Property

		End Class

	End Class
End Namespace
