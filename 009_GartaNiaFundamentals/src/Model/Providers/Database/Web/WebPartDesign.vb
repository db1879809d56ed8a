' Stores and loads web part design records in SQL Server, using one stored procedure per
' operation. Each load works the same way. A private helper opens a connection and returns a
' reader tied to it. A nested wrapper class finds the column positions by name and exposes typed
' columns. A FillProperties overload then copies those columns onto a model object. Save, Delete
' and CheckName run a non-query, and Save and CheckName read the procedure's integer return value
' after it finishes. Save picks the insert or update audit values by checking whether the design's
' id is zero.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.Database.Web
	Public Class WebPartDesign
		Inherits Providers.Web.WebPartDesign

		''' <summary>
		''' Takes only a database provider and hands it to the base. DatabaseProvider below depends
		''' on the base's Provider being of that type when it narrows it.
		''' </summary>
		Public Sub New(provider As Model.Providers.Database.Provider)
			MyBase.New(provider)
		End Sub


		''' <summary>
		''' Narrows the inherited Provider to the database provider so the methods can reach
		''' ConnectionString and UserId. This implicit narrowing fails at run time if Provider holds
		''' any other type.
		''' </summary>
		Private ReadOnly Property DatabaseProvider As Database.Provider
			Get
				Return Provider
			End Get
		End Property

		''' <summary>
		''' Runs WebPartDesign_CheckName for the given id and name and turns the procedure's integer
		''' return value into a Boolean. A return of 0 gives False; any other value, for example 1,
		''' gives True. The name parameter is NVarChar of length 200.
		''' </summary>
		Public Overrides Function CheckName(Id As Integer, name As String) As Boolean

			Dim dbconnection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim dbcommand As New SqlCommand("WebPartDesign_CheckName", dbconnection)

			dbcommand.Parameters.Add("@Id", SqlDbType.Int).Value = Id
			dbcommand.Parameters.Add("@name", SqlDbType.NVarChar, 200).Value = name
			' A ReturnValue parameter gets the procedure's RETURN value, not a result set, and is
			' filled only once execution has completed.
			dbcommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
			dbcommand.CommandType = CommandType.StoredProcedure

			Try
				dbconnection.Open()
				dbcommand.ExecuteNonQuery()
			Finally
				' Closing in Finally frees the connection even when the procedure throws. The
				' return value parameter stays readable on the command after the close.
				dbconnection.Close()
			End Try

			Dim result As Boolean = dbcommand.Parameters("@ReturnId").Value
			dbconnection.Dispose()

			Return result

		End Function


		''' <summary>
		''' Returns the design with the given id, or Nothing when the procedure yields no row; only
		''' the first row is read. dr stays Nothing if the helper itself throws, which is why
		''' Finally checks it before closing.
		''' </summary>
		Public Overrides Function LoadById(WebPartDesignId As Integer) As Model.Web.WebPartDesign
			Dim o As Model.Web.WebPartDesign = Nothing
			Dim dr As WebPartDesignLoadById = Nothing
			Try
				dr = New WebPartDesignLoadById(WebPartDesignLoadById_DR(WebPartDesignId))
				If dr.Read Then
					' This method builds the object with New, whereas LoadAll uses Create; both
					' pass the same database provider.
					o = New Model.Web.WebPartDesign(DatabaseProvider)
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
		''' Copies all eleven columns of the current row onto the model object, so it is only
		''' meaningful after Read has returned True. The LoadAll overload assigns the same eleven
		''' properties, and a new column needs adding to both.
		''' </summary>
		Private Sub FillProperties(ObjectData As Model.Web.WebPartDesign, dr As WebPartDesignLoadById)
			ObjectData.WebPartDesignId = dr.WebPartDesignId
			ObjectData.Name = dr.Name
			ObjectData.UseOddEvenRows = dr.UseOddEvenRows
			ObjectData.WebSiteThemeId = dr.WebSiteThemeId
			ObjectData.WebStyleSheetId = dr.WebStyleSheetId
			ObjectData.UseFirstLastRows = dr.UseFirstLastRows
			ObjectData.Created = dr.Created
			ObjectData.CreatedBy = dr.CreatedBy
			ObjectData.LastEdited = dr.LastEdited
			ObjectData.LastEditedBy = dr.LastEditedBy
			ObjectData.InUse = dr.InUse
		End Sub

		''' <summary>
		''' Opens the connection and returns an open reader. CommandBehavior.CloseConnection ties
		''' the connection's lifetime to the reader, so the caller must close the reader to free the
		''' connection.
		''' </summary>
		Private Function WebPartDesignLoadById_DR(WebPartDesignId As Integer) As SqlDataReader
			Dim dbConnection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim dbCommand As New SqlCommand("WebPartDesign_LoadById", dbConnection) With {.CommandType = CommandType.StoredProcedure}
			dbCommand.Parameters.Add("@WebPartDesignId", SqlDbType.Int).Value = WebPartDesignId
			dbConnection.Open()
			Return dbCommand.ExecuteReader(CommandBehavior.CloseConnection)
		End Function

		''' <summary>
		''' Deletes by id through WebPartDesign_Delete. The affected-row count from ExecuteNonQuery
		''' is not used, so this method reports nothing for an id that matches no row.
		''' </summary>
		Public Overrides Sub Delete(WebPartDesignId As Integer)

			Dim dbconnection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim dbcommand As New SqlCommand("WebPartDesign_Delete", dbconnection)

			dbcommand.Parameters.Add("@WebPartDesignId", SqlDbType.Int).Value = WebPartDesignId

			dbcommand.CommandType = CommandType.StoredProcedure

			Try
				dbconnection.Open()
				dbcommand.ExecuteNonQuery()
			Finally
				dbconnection.Close()
			End Try

		End Sub

		''' <summary>
		''' Sends every field to WebPartDesign_Save, writes the procedure's return value back into
		''' WebPartDesignId and returns that same value. After an insert, the object therefore holds
		''' whatever id the procedure returned.
		''' </summary>
		Public Overrides Function Save(WebPartDesign As Model.Web.WebPartDesign) As Integer
			Dim dbconnection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim dbcommand As New SqlCommand("WebPartDesign_Save", dbconnection)

			With dbcommand.Parameters
				.Add("@WebPartDesignId", SqlDbType.Int).Value = WebPartDesign.WebPartDesignId
				.Add("@Name", SqlDbType.NVarChar).Value = WebPartDesign.Name
				.Add("@UseOddEvenRows", SqlDbType.Bit).Value = WebPartDesign.UseOddEvenRows
				.Add("@WebSiteThemeId", SqlDbType.Int).Value = WebPartDesign.WebSiteThemeId
				.Add("@WebStyleSheetId", SqlDbType.Int).Value = WebPartDesign.WebStyleSheetId
				.Add("@UseFirstLastRows", SqlDbType.Bit).Value = WebPartDesign.UseFirstLastRows
				' An id of 0 marks a new design. For a new design, Created becomes the current UTC
				' time and CreatedBy the provider's user; an existing design keeps the object's
				' own values. Example: saving id 0 as provider user 7 sends Created = now in UTC
				' and CreatedBy = 7.
				.Add("@Created", SqlDbType.DateTime).Value = If(WebPartDesign.WebPartDesignId = 0, DateTime.UtcNow, GartaNia.Fundamentals.Functions.DateTime.GetSqlDateOrDBNull(WebPartDesign.Created))
				.Add("@CreatedBy", SqlDbType.Int).Value = If(WebPartDesign.WebPartDesignId = 0, DatabaseProvider.UserId, WebPartDesign.CreatedBy)
				' The edit stamps work the other way round. A new design passes its own LastEdited
				' and LastEditedBy through the OrDBNull helpers. An existing one always gets the
				' current UTC time and the provider's user. Example: saving id 12 as user 7 sends
				' LastEdited = now and LastEditedBy = 7, whatever the object held.
				.Add("@LastEdited", SqlDbType.DateTime).Value = If(WebPartDesign.WebPartDesignId = 0, Functions.DateTime.GetSqlDateOrDBNull(WebPartDesign.LastEdited), DateTime.UtcNow)
				.Add("@LastEditedBy", SqlDbType.Int).Value = If(WebPartDesign.WebPartDesignId = 0, Functions.Integer.GetIntegerOrDBNull(WebPartDesign.LastEditedBy), DatabaseProvider.UserId)

				.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
			End With

			dbcommand.CommandType = CommandType.StoredProcedure

			Try
				dbconnection.Open()
				dbcommand.ExecuteNonQuery()
			Finally
				dbconnection.Close()
			End Try
			' The Object return value is assigned to the Integer id through an implicit
			' conversion, after the connection has already closed.
			WebPartDesign.WebPartDesignId = dbcommand.Parameters("@ReturnId").Value
			dbconnection.Dispose()

			Return WebPartDesign.WebPartDesignId

		End Function


		''' <summary>
		''' Returns every row from WebPartDesign_LoadAll as model objects in reader order. The list
		''' is created before reading, so an empty result gives an empty list rather than Nothing.
		''' </summary>
		Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Web.WebPartDesign)
			Dim objects As New GartaNiaObjectList(Of Model.Web.WebPartDesign)

			Dim dr As WebPartDesignLoadAll = Nothing
			Try
				dr = New WebPartDesignLoadAll(WebPartDesignLoadAll_DR())
				While dr.Read
					Dim webPartDesign As Model.Web.WebPartDesign = Model.Web.WebPartDesign.Create(DatabaseProvider)
					FillProperties(webPartDesign, dr)
					objects.Add(webPartDesign)
				End While
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try

			Return objects

		End Function

		''' <summary>
		''' Same assignments as the LoadById overload, typed to the LoadAll wrapper. The two
		''' overloads differ only in the order InUse is set, which has no effect.
		''' </summary>
		Private Sub FillProperties(ObjectData As Model.Web.WebPartDesign, dr As WebPartDesignLoadAll)
			ObjectData.WebPartDesignId = dr.WebPartDesignId
			ObjectData.Name = dr.Name
			ObjectData.UseOddEvenRows = dr.UseOddEvenRows
			ObjectData.WebSiteThemeId = dr.WebSiteThemeId
			ObjectData.WebStyleSheetId = dr.WebStyleSheetId
			ObjectData.UseFirstLastRows = dr.UseFirstLastRows
			ObjectData.InUse = dr.InUse
			ObjectData.Created = dr.Created
			ObjectData.CreatedBy = dr.CreatedBy
			ObjectData.LastEdited = dr.LastEdited
			ObjectData.LastEditedBy = dr.LastEditedBy
		End Sub

		''' <summary>
		''' Same reader-returning pattern as the LoadById helper, with no parameters; the caller
		''' must close the reader to close the connection.
		''' </summary>
		Private Function WebPartDesignLoadAll_DR() As SqlDataReader
			Dim dbConnection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim dbCommand As New SqlCommand("WebPartDesign_LoadAll", dbConnection)
			dbCommand.CommandType = CommandType.StoredProcedure
			dbConnection.Open()
			Return dbCommand.ExecuteReader(CommandBehavior.CloseConnection)
		End Function

		''' <summary>
		''' Typed view over the LoadById reader. GetOrdinal stores each column's position by name,
		''' so the procedure's column order does not matter. Each property reads its column through
		''' GartaNiaDB using that stored position.
		''' </summary>
		Private Class WebPartDesignLoadById
			Inherits Model.Providers.Database.Provider.StoredProcedureWrapperBase

			Sub New(dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()
				_WebPartDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartDesignId")
				_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
				_UseOddEvenRows = GartaNiaDB.SQLDataReader.GetOrdinal("UseOddEvenRows")
				_WebSiteThemeId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteThemeId")
				_WebStyleSheetId = GartaNiaDB.SQLDataReader.GetOrdinal("WebStyleSheetId")
				_UseFirstLastRows = GartaNiaDB.SQLDataReader.GetOrdinal("UseFirstLastRows")
				_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
				_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
				_InUse = GartaNiaDB.SQLDataReader.GetOrdinal("InUse")
			End Sub

			''' <summary>
			''' Each private Integer field in this class holds a column ordinal, not the column's
			''' value.
			''' </summary>
			Private _WebPartDesignId As Integer
			ReadOnly Property WebPartDesignId As Integer
				Get
					Return GartaNiaDB.GetInteger(_WebPartDesignId)
				End Get
			End Property
			Private _Name As Integer
			ReadOnly Property Name As String
				Get
					Return GartaNiaDB.GetString(_Name)
				End Get
			End Property
			Private _UseOddEvenRows As Integer
			ReadOnly Property UseOddEvenRows As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_UseOddEvenRows)
				End Get
			End Property
			Private _WebSiteThemeId As Integer
			ReadOnly Property WebSiteThemeId As Integer
				Get
					Return GartaNiaDB.GetInteger(_WebSiteThemeId)
				End Get
			End Property
			Private _WebStyleSheetId As Integer
			ReadOnly Property WebStyleSheetId As Integer
				Get
					Return GartaNiaDB.GetInteger(_WebStyleSheetId)
				End Get
			End Property
			Private _UseFirstLastRows As Integer
			ReadOnly Property UseFirstLastRows As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_UseFirstLastRows)
				End Get
			End Property
			Private _Created As Integer
			ReadOnly Property Created As DateTime
				Get
					Return GartaNiaDB.GetDateTime(_Created)
				End Get
			End Property
			Private _CreatedBy As Integer
			ReadOnly Property CreatedBy As Integer
				Get
					Return GartaNiaDB.GetInteger(_CreatedBy)
				End Get
			End Property
			Private _LastEdited As Integer
			ReadOnly Property LastEdited As DateTime
				Get
					Return GartaNiaDB.GetDateTime(_LastEdited)
				End Get
			End Property
			Private _LastEditedBy As Integer
			ReadOnly Property LastEditedBy As Integer
				Get
					Return GartaNiaDB.GetInteger(_LastEditedBy)
				End Get
			End Property

			Private _InUse As Integer
			ReadOnly Property InUse As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_InUse)
				End Get
			End Property

		End Class

		''' <summary>
		''' Exposes the same eleven columns as WebPartDesignLoadById. It looks them up in a
		''' different order, which changes nothing because each one is found by name.
		''' </summary>
		Private Class WebPartDesignLoadAll
			Inherits Model.Providers.Database.Provider.StoredProcedureWrapperBase

			Sub New(dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()
				_WebPartDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartDesignId")
				_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
				_UseOddEvenRows = GartaNiaDB.SQLDataReader.GetOrdinal("UseOddEvenRows")
				_WebSiteThemeId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteThemeId")
				_WebStyleSheetId = GartaNiaDB.SQLDataReader.GetOrdinal("WebStyleSheetId")
				_InUse = GartaNiaDB.SQLDataReader.GetOrdinal("InUse")
				_UseFirstLastRows = GartaNiaDB.SQLDataReader.GetOrdinal("UseFirstLastRows")
				_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
				_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
			End Sub

			Private _WebPartDesignId As Integer
			ReadOnly Property WebPartDesignId As Integer
				Get
					Return GartaNiaDB.GetInteger(_WebPartDesignId)
				End Get
			End Property
			Private _Name As Integer
			ReadOnly Property Name As String
				Get
					Return GartaNiaDB.GetString(_Name)
				End Get
			End Property
			Private _UseOddEvenRows As Integer
			ReadOnly Property UseOddEvenRows As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_UseOddEvenRows)
				End Get
			End Property
			Private _WebSiteThemeId As Integer
			ReadOnly Property WebSiteThemeId As Integer
				Get
					Return GartaNiaDB.GetInteger(_WebSiteThemeId)
				End Get
			End Property
			Private _WebStyleSheetId As Integer
			ReadOnly Property WebStyleSheetId As Integer
				Get
					Return GartaNiaDB.GetInteger(_WebStyleSheetId)
				End Get
			End Property


			Private _InUse As Integer
			ReadOnly Property InUse As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_InUse)
				End Get
			End Property

			Private _UseFirstLastRows As Integer
			ReadOnly Property UseFirstLastRows As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_UseFirstLastRows)
				End Get
			End Property
			Private _Created As Integer
			ReadOnly Property Created As DateTime
				Get
					Return GartaNiaDB.GetDateTime(_Created)
				End Get
			End Property
			Private _CreatedBy As Integer
			ReadOnly Property CreatedBy As Integer
				Get
					Return GartaNiaDB.GetInteger(_CreatedBy)
				End Get
			End Property
			Private _LastEdited As Integer
			ReadOnly Property LastEdited As DateTime
				Get
					Return GartaNiaDB.GetDateTime(_LastEdited)
				End Get
			End Property
			Private _LastEditedBy As Integer
			ReadOnly Property LastEditedBy As Integer
				Get
					Return GartaNiaDB.GetInteger(_LastEditedBy)
				End Get
			End Property

		End Class

	End Class
End Namespace
