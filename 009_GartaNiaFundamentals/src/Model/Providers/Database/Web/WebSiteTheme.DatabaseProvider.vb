' Stores and reads website themes in SQL Server through one stored procedure per operation:
' checking a name, loading one theme, all themes or those for a font family, saving and deleting.
' Each read goes through a private _DR function that opens its own connection and returns a
' reader. A private typed wrapper class turns that reader's column names into ordinals, and a
' FillProperties overload copies the wrapper's values onto a Model.Web.WebSiteTheme. Writes and
' checks open a fresh connection per call, run the procedure and read any return value after
' closing it. No connection or reader is kept between calls; the only shared state is the
' provider's connection string and UserId.
Imports GartaNia.Fundamentals.Model.Web
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database.Web
	''' <summary>
	''' Database implementation of the web theme provider; every public method overrides a member of
	''' Providers.Web.WebSiteTheme and reaches the database only through stored procedures named
	''' WebSiteTheme_*.
	''' </summary>
	Public Class WebSiteTheme
		Inherits Providers.Web.WebSiteTheme

		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub
		''' <summary>
		''' Casts the inherited Provider to this namespace's Provider so ConnectionString and UserId
		''' are reachable; CType throws InvalidCastException if the instance is some other provider
		''' type.
		''' </summary>
		Private ReadOnly Property DatabaseProvider As Provider
			Get
				Return CType(Provider, Provider)
			End Get
		End Property

		''' <summary>
		''' Runs WebSiteTheme_CheckName with the theme Id and a name of up to 50 characters, then
		''' turns the procedure's integer RETURN value into a Boolean: zero gives False and any
		''' other value gives True.
		''' </summary>
		Public Overrides Function CheckName(Id As Integer, name As String) As Boolean
			Dim SqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlCommand("WebSiteTheme_CheckName", SqlConnection)

			cmd.Parameters.Add("@Id", SqlDbType.Int).Value = Id
			cmd.Parameters.Add("@name", SqlDbType.NVarChar, 50).Value = name
			' ReturnValue direction binds this parameter to the procedure's RETURN value rather
			' than to a result column; it is filled once ExecuteNonQuery completes.
			cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

			cmd.CommandType = CommandType.StoredProcedure

			Try
				SqlConnection.Open()

				cmd.ExecuteNonQuery()
			Finally
				SqlConnection.Close()
			End Try

			' The return value stays on the parameter object after the connection is closed, so it
			' can still be read here.
			Dim ReturnId As Boolean = CBool(cmd.Parameters("@ReturnId").Value)
			SqlConnection.Dispose()

			Return ReturnId
		End Function
		''' <summary>
		''' Returns Nothing when the procedure yields no row; if several rows come back, only the
		''' first is used.
		''' </summary>
		Public Overrides Function LoadById(webSiteThemeId As Integer) As Model.Web.WebSiteTheme
			Dim ObjectData As Model.Web.WebSiteTheme = Nothing

			Dim dr As WebSiteThemeLoadById = Nothing
			Try
				' The wrapper is assigned inside the Try so the Finally can close it; if
				' WebSiteThemeLoadById_DR throws, dr stays Nothing and there is nothing to close.
				dr = New WebSiteThemeLoadById(WebSiteThemeLoadById_DR(webSiteThemeId))

				If dr.Read Then
					ObjectData = New Model.Web.WebSiteTheme(DatabaseProvider)
					FillProperties(ObjectData, dr)
				End If
			Finally
				If dr IsNot Nothing Then dr.Close()
			End Try

			Return ObjectData
		End Function
		''' <summary>
		''' Copies every column of the current row onto the model. Call it only after a successful
		''' Read, because the wrapper's properties read by cached ordinal from whatever row the
		''' reader is on.
		''' </summary>
		Private Overloads Sub FillProperties(ByVal ObjectData As Model.Web.WebSiteTheme, ByVal dr As WebSiteThemeLoadById)

			ObjectData.WebSiteThemeId = dr.WebSiteThemeId
			ObjectData.Name = dr.Name
			ObjectData.Description = dr.Description
			ObjectData.PopularId = dr.PopularId
			ObjectData.Created = dr.Created
			ObjectData.CreatedBy = dr.CreatedBy
			ObjectData.LastEdited = dr.LastEdited
			ObjectData.LastEditedBy = dr.LastEditedBy
			ObjectData.InUse = dr.InUse

		End Sub
		''' <summary>
		''' The caller owns the returned reader and must close it. Its connection is released only
		''' through that close, or here when the procedure fails to run.
		''' </summary>
		Private Function WebSiteThemeLoadById_DR(webSiteThemeId As Integer) As SqlDataReader
			Dim SqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim sqlCmd As New SqlCommand("WebSiteTheme_LoadById", SqlConnection) With {
					        .CommandType = CommandType.StoredProcedure
					    }

			sqlCmd.Parameters.Add("@WebSiteThemeId", SqlDbType.Int).Value = webSiteThemeId

			' The connection is opened before the Try and is not closed on the success path; its
			' lifetime passes to the returned reader.
			SqlConnection.Open()

			Try
				' CommandBehavior.CloseConnection makes closing the reader also close this
				' connection, which is how the caller's close releases it.
				Return sqlCmd.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				SqlConnection.Dispose()
				Throw
			End Try
		End Function

		''' <summary>
		''' Runs WebSiteTheme_Delete for the given Id; no result or return value is read, so an Id
		''' that matches no row is not reported.
		''' </summary>
		Public Overrides Sub Delete(webSiteThemeId As Integer)
			Dim SqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlCommand("WebSiteTheme_Delete", SqlConnection)

			cmd.Parameters.Add("@webSiteThemeId", SqlDbType.Int).Value = webSiteThemeId

			cmd.CommandType = CommandType.StoredProcedure

			Try
				SqlConnection.Open()

				cmd.ExecuteNonQuery()

				SqlConnection.Close()
			Finally
				' Dispose runs on both paths, so a failed Open or a failed execute still releases
				' the connection.
				SqlConnection.Dispose()
			End Try

		End Sub
		''' <summary>
		''' Inserts or updates through one procedure, with WebSiteThemeId = 0 marking a new theme.
		''' The procedure's return value is written into the passed object and also returned, so a
		''' new theme carries its database Id afterwards.
		''' </summary>
		Public Overrides Function Save(WebSiteTheme As Model.Web.WebSiteTheme) As Integer
			Dim SqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlCommand("WebSiteTheme_Save", SqlConnection)

			With cmd.Parameters
				.Add("@WebSiteThemeId", SqlDbType.Int).Value = WebSiteTheme.WebSiteThemeId
				.Add("@Name", SqlDbType.NVarChar, 50).Value = WebSiteTheme.Name
				.Add("@Description", SqlDbType.NVarChar).Value = WebSiteTheme.Description
				.Add("@PopularId", SqlDbType.Int).Value = WebSiteTheme.PopularId
				' Audit columns depend on the Id. For Id 0, Created is now in UTC and CreatedBy is
				' the provider's UserId, while LastEdited and LastEditedBy come from the object
				' through the OrDBNull helpers. For, say, Id 7, the loaded Created and CreatedBy
				' are sent back, LastEdited becomes now and LastEditedBy becomes the current
				' UserId.
				.Add("@Created", SqlDbType.DateTime).Value = If(WebSiteTheme.WebSiteThemeId = 0, Date.UtcNow, Fundamentals.Functions.DateTime.GetSqlDateOrDBNull(WebSiteTheme.Created))
				.Add("@CreatedBy", SqlDbType.Int).Value = If(WebSiteTheme.WebSiteThemeId = 0, DatabaseProvider.UserId, WebSiteTheme.CreatedBy)
				.Add("@LastEdited", SqlDbType.DateTime).Value = If(WebSiteTheme.WebSiteThemeId = 0, Fundamentals.Functions.DateTime.GetSqlDateOrDBNull(WebSiteTheme.LastEdited), Date.UtcNow)
				.Add("@LastEditedBy", SqlDbType.Int).Value = If(WebSiteTheme.WebSiteThemeId = 0, Fundamentals.Functions.Integer.GetIntegerOrDBNull(WebSiteTheme.LastEditedBy), DatabaseProvider.UserId)
				.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
			End With

			cmd.CommandType = CommandType.StoredProcedure

			Try
				SqlConnection.Open()

				cmd.ExecuteNonQuery()
			Finally
				SqlConnection.Close()
			End Try

			' CType converts the RETURN value, which SQL Server always supplies as an int; a
			' procedure that has no RETURN statement yields 0.
			WebSiteTheme.WebSiteThemeId = CType(cmd.Parameters("@ReturnId").Value, Integer)
			SqlConnection.Dispose()

			Return WebSiteTheme.WebSiteThemeId
		End Function

		''' <summary>
		''' Builds a list from every row WebSiteTheme_LoadAll returns, in the procedure's row order;
		''' an empty result gives an empty list, not Nothing.
		''' </summary>
		Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Web.WebSiteTheme)
			Dim ObjectDataCollection As New GartaNiaObjectList(Of Model.Web.WebSiteTheme)

			Dim dr As WebSiteThemeLoadAll = Nothing
			Try
				dr = New WebSiteThemeLoadAll(WebSiteThemeLoadAll_DR())

				While dr.Read
					Dim ObjectData As Model.Web.WebSiteTheme = Model.Web.WebSiteTheme.Create(DatabaseProvider)
					FillProperties(ObjectData, dr)
					ObjectDataCollection.Add(ObjectData)
				End While
			Finally
				If dr IsNot Nothing Then dr.Close()
			End Try

			Return ObjectDataCollection
		End Function
		''' <summary>
		''' Same mapping as the LoadById overload. The wrapper type picks the overload, so each
		''' procedure's column set has its own mapping, and the mappings must be kept in step when
		''' columns change.
		''' </summary>
		Private Overloads Sub FillProperties(ByVal ObjectData As Model.Web.WebSiteTheme, ByVal dr As WebSiteThemeLoadAll)

			ObjectData.WebSiteThemeId = dr.WebSiteThemeId
			ObjectData.Name = dr.Name
			ObjectData.Description = dr.Description
			ObjectData.PopularId = dr.PopularId
			ObjectData.InUse = dr.InUse
			ObjectData.Created = dr.Created
			ObjectData.CreatedBy = dr.CreatedBy
			ObjectData.LastEdited = dr.LastEdited
			ObjectData.LastEditedBy = dr.LastEditedBy

		End Sub
		''' <summary>
		''' Same ownership rule as WebSiteThemeLoadById_DR: the returned reader holds the open
		''' connection, and the caller must close the reader.
		''' </summary>
		Private Function WebSiteThemeLoadAll_DR() As SqlDataReader
			Dim SqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim sqlCmd As New SqlCommand("WebSiteTheme_LoadAll", SqlConnection)

			sqlCmd.CommandType = CommandType.StoredProcedure

			SqlConnection.Open()

			Try
				Return sqlCmd.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				SqlConnection.Dispose()
				Throw
			End Try
		End Function

		''' <summary>
		''' Loads the themes that WebSiteTheme_LoadByWebSiteThemeFontFamilyId returns for a font
		''' family Id; an Id with no themes gives an empty list.
		''' </summary>
		Public Overrides Function LoadByWebSiteThemeFontFamilyId(webSiteThemeFontFamilyId As Integer) As GartaNiaObjectList(Of Model.Web.WebSiteTheme)
			Dim ObjectDataCollection As New GartaNiaObjectList(Of Model.Web.WebSiteTheme)

			Dim dr As WebSiteThemeLoadByWebSiteThemeFontFamilyId = Nothing
			Try
				dr = New WebSiteThemeLoadByWebSiteThemeFontFamilyId(WebSiteThemeLoadByWebSiteThemeFontFamilyId_DR(webSiteThemeFontFamilyId))

				While dr.Read
					Dim ObjectData As Model.Web.WebSiteTheme = Model.Web.WebSiteTheme.Create(DatabaseProvider)
					FillProperties(ObjectData, dr)
					ObjectDataCollection.Add(ObjectData)
				End While
			Finally
				If dr IsNot Nothing Then dr.Close()
			End Try

			Return ObjectDataCollection
		End Function
		Private Overloads Sub FillProperties(ByVal objectData As Model.Web.WebSiteTheme, ByVal dr As WebSiteThemeLoadByWebSiteThemeFontFamilyId)
			objectData.WebSiteThemeId = dr.WebSiteThemeId
			objectData.Name = dr.Name
			objectData.Description = dr.Description
			objectData.PopularId = dr.PopularId
			objectData.InUse = dr.InUse
			objectData.Created = dr.Created
			objectData.CreatedBy = dr.CreatedBy
			objectData.LastEdited = dr.LastEdited
			objectData.LastEditedBy = dr.LastEditedBy
		End Sub
		''' <summary>
		''' The connection is opened outside the Try and is handed to the reader through
		''' CloseConnection; LoadByWebSiteThemeFontFamilyId closes it by closing the wrapper.
		''' </summary>
		Private Function WebSiteThemeLoadByWebSiteThemeFontFamilyId_DR(webSiteThemeFontFamilyId As Integer) As SqlDataReader
			Dim SqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim sqlCmd As New SqlCommand("WebSiteTheme_LoadByWebSiteThemeFontFamilyId", SqlConnection)

			sqlCmd.Parameters.Add("@WebSiteThemeFontFamilyId", SqlDbType.Int).Value = webSiteThemeFontFamilyId

			sqlCmd.CommandType = CommandType.StoredProcedure

			SqlConnection.Open()

			Try
				Return sqlCmd.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				SqlConnection.Dispose()
				Throw
			End Try
		End Function
		''' <summary>
		''' Typed view over the LoadById result set. Each Integer field holds a column ordinal, not
		''' a value; the matching property reads that column of the current row with the base type's
		''' typed getter.
		''' </summary>
		Private Class WebSiteThemeLoadById
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub
			''' <summary>
			''' Resolves each column name to its position. SqlDataReader.GetOrdinal throws
			''' IndexOutOfRangeException if the procedure stops returning one of these columns, so
			''' renaming a column in the procedure needs a matching change here.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_WebSiteThemeId = SQLDataReader.GetOrdinal("WebSiteThemeId")
				_Name = SQLDataReader.GetOrdinal("Name")
				_Description = SQLDataReader.GetOrdinal("Description")
				_PopularId = SQLDataReader.GetOrdinal("PopularId")
				_Created = SQLDataReader.GetOrdinal("Created")
				_CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
				_LastEdited = SQLDataReader.GetOrdinal("LastEdited")
				_LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
				_InUse = SQLDataReader.GetOrdinal("InUse")
			End Sub

			Private _WebSiteThemeId As Integer
			Public ReadOnly Property WebSiteThemeId As Integer
				Get
					Return GetInteger(_WebSiteThemeId)
				End Get
			End Property

			Private _Name As Integer
			Public ReadOnly Property Name As String
				Get
					Return GetString(_Name)
				End Get
			End Property

			Private _Description As Integer
			Public ReadOnly Property Description As String
				Get
					Return GetString(_Description)
				End Get
			End Property

			Private _PopularId As Integer
			Public ReadOnly Property PopularId As Integer
				Get
					Return GetInteger(_PopularId)
				End Get
			End Property

			Private _Created As Integer
			Public ReadOnly Property Created As DateTime
				Get
					Return GetDateTime(_Created)
				End Get
			End Property

			Private _CreatedBy As Integer
			Public ReadOnly Property CreatedBy As Integer
				Get
					Return GetInteger(_CreatedBy)
				End Get
			End Property

			Private _LastEdited As Integer
			Public ReadOnly Property LastEdited As DateTime
				Get
					Return GetDateTime(_LastEdited)
				End Get
			End Property

			Private _LastEditedBy As Integer
			Public ReadOnly Property LastEditedBy As Integer
				Get
					Return GetInteger(_LastEditedBy)
				End Get
			End Property

			Private _InUse As Integer
			Public ReadOnly Property InUse As Boolean
				Get
					Return GetBoolean(_InUse)
				End Get
			End Property
		End Class
		''' <summary>
		''' Has the same columns as WebSiteThemeLoadById; they are resolved by name, so the
		''' different declaration order here does not depend on the column order of the result.
		''' </summary>
		Private Class WebSiteThemeLoadAll
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub
			Protected Overrides Sub GetOrdinal()
				_WebSiteThemeId = SQLDataReader.GetOrdinal("WebSiteThemeId")
				_Name = SQLDataReader.GetOrdinal("Name")
				_Description = SQLDataReader.GetOrdinal("Description")
				_PopularId = SQLDataReader.GetOrdinal("PopularId")
				_InUse = SQLDataReader.GetOrdinal("InUse")
				_Created = SQLDataReader.GetOrdinal("Created")
				_CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
				_LastEdited = SQLDataReader.GetOrdinal("LastEdited")
				_LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
			End Sub

			Private _WebSiteThemeId As Integer
			Public ReadOnly Property WebSiteThemeId As Integer
				Get
					Return GetInteger(_WebSiteThemeId)
				End Get
			End Property

			Private _Name As Integer
			Public ReadOnly Property Name As String
				Get
					Return GetString(_Name)
				End Get
			End Property

			Private _Description As Integer
			Public ReadOnly Property Description As String
				Get
					Return GetString(_Description)
				End Get
			End Property

			Private _PopularId As Integer
			Public ReadOnly Property PopularId As Integer
				Get
					Return GetInteger(_PopularId)
				End Get
			End Property
			Private _InUse As Integer
			Public ReadOnly Property InUse As Boolean
				Get
					Return GetBoolean(_InUse)
				End Get
			End Property
			Private _Created As Integer
			Public ReadOnly Property Created As DateTime
				Get
					Return GetDateTime(_Created)
				End Get
			End Property

			Private _CreatedBy As Integer
			Public ReadOnly Property CreatedBy As Integer
				Get
					Return GetInteger(_CreatedBy)
				End Get
			End Property

			Private _LastEdited As Integer
			Public ReadOnly Property LastEdited As DateTime
				Get
					Return GetDateTime(_LastEdited)
				End Get
			End Property

			Private _LastEditedBy As Integer
			Public ReadOnly Property LastEditedBy As Integer
				Get
					Return GetInteger(_LastEditedBy)
				End Get
			End Property
		End Class

		''' <summary>
		''' Wrapper for the font-family query. Its columns match the LoadAll set, but it is a
		''' separate type so it selects its own FillProperties overload.
		''' </summary>
		Private Class WebSiteThemeLoadByWebSiteThemeFontFamilyId
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub
			Protected Overrides Sub GetOrdinal()
				_WebSiteThemeId = SQLDataReader.GetOrdinal("WebSiteThemeId")
				_Name = SQLDataReader.GetOrdinal("Name")
				_Description = SQLDataReader.GetOrdinal("Description")
				_PopularId = SQLDataReader.GetOrdinal("PopularId")
				_InUse = SQLDataReader.GetOrdinal("InUse")
				_Created = SQLDataReader.GetOrdinal("Created")
				_CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
				_LastEdited = SQLDataReader.GetOrdinal("LastEdited")
				_LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
			End Sub

			Private _WebSiteThemeId As Integer
			Public ReadOnly Property WebSiteThemeId As Integer
				Get
					Return GetInteger(_WebSiteThemeId)
				End Get
			End Property

			Private _Name As Integer
			Public ReadOnly Property Name As String
				Get
					Return GetString(_Name)
				End Get
			End Property

			Private _Description As Integer
			Public ReadOnly Property Description As String
				Get
					Return GetString(_Description)
				End Get
			End Property

			Private _PopularId As Integer
			Public ReadOnly Property PopularId As Integer
				Get
					Return GetInteger(_PopularId)
				End Get
			End Property
			Private _InUse As Integer
			Public ReadOnly Property InUse As Boolean
				Get
					Return GetBoolean(_InUse)
				End Get
			End Property
			''' <summary>
			''' Created is read with GetDateTime; Save sends it back unchanged on update, so the
			''' value loaded here is what keeps the original creation time.
			''' </summary>
			Private _Created As Integer
			Public ReadOnly Property Created As DateTime
				Get
					Return GetDateTime(_Created)
				End Get
			End Property

			Private _CreatedBy As Integer
			Public ReadOnly Property CreatedBy As Integer
				Get
					Return GetInteger(_CreatedBy)
				End Get
			End Property

			Private _LastEdited As Integer
			Public ReadOnly Property LastEdited As DateTime
				Get
					Return GetDateTime(_LastEdited)
				End Get
			End Property

			Private _LastEditedBy As Integer
			Public ReadOnly Property LastEditedBy As Integer
				Get
					Return GetInteger(_LastEditedBy)
				End Get
			End Property
		End Class
	End Class
End Namespace
