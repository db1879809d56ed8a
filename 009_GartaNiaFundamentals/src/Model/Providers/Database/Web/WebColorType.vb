' Reads and writes web color type records in SQL Server through stored procedures, on behalf of
' the shared base provider. Each loader asks a private _DR helper to open its own connection and
' return a live SqlDataReader opened with CommandBehavior.CloseConnection. The loader wraps that
' reader in a nested wrapper class and reads rows through it. A FillProperties overload matching
' the wrapper copies each row into a model object. Save, Delete and CheckName instead open a
' connection, run one non-query procedure and close it, with Save and CheckName reading the
' procedure's return value.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Web
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database.Web

	Public Class WebColorType
		Inherits Providers.Web.WebColorType

		Public Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

		''' <summary>
		''' Casts the inherited Provider to this namespace's Provider so that ConnectionString and
		''' UserId can be reached; CType throws InvalidCastException if the base was built with
		''' another provider type.
		''' </summary>
		Private ReadOnly Property DatabaseProvider As Provider
			Get
				Return CType(Provider, Provider)
			End Get
		End Property

		''' <summary>
		''' Returns Nothing when the procedure yields no row, otherwise a new model object filled
		''' from the first row only.
		''' </summary>
		Public Overrides Function LoadById(webColorTypeId As Integer) As Model.Web.WebColorType
			Dim dr As WebColorTypeLoadById

			Try
				dr = New WebColorTypeLoadById(WebColorTypeLoadById_DR(webColorTypeId))

				' Any rows after the first are ignored, so a duplicate id in the data would go
				' unnoticed here.
				If dr.Read Then
					Dim ObjectData = New Model.Web.WebColorType(DatabaseProvider)

					FillProperties(ObjectData, dr)

					Return ObjectData
				Else
					Return Nothing
				End If

			Finally
				' dr stays Nothing if opening or wrapping the reader throws, and this check keeps
				' the Finally block from hiding that exception. Closing the wrapper is what
				' releases the reader, and through CloseConnection the connection too.
				If Not dr Is Nothing Then
					dr.Close()
				End If
			End Try
		End Function

		''' <summary>
		''' The overloads are identical except for the wrapper type, because the nested wrappers
		''' share no common type exposing these properties. A new column must be added to every
		''' wrapper and every matching overload.
		''' </summary>
		Private Sub FillProperties(ByVal ObjectData As Model.Web.WebColorType, ByVal dr As WebColorTypeLoadById)
			ObjectData.WebColorTypeId = dr.WebColorTypeId
			ObjectData.Name = dr.Name
			ObjectData.SystemType = dr.SystemType
			ObjectData.WebColorTypeGuid = dr.WebColorTypeGuid
			ObjectData.DefaultValue = dr.DefaultValue
			ObjectData.Index = dr.Index
			ObjectData.Created = dr.Created
			ObjectData.CreatedBy = dr.CreatedBy
			ObjectData.LastEdited = dr.LastEdited
			ObjectData.LastEditedBy = dr.LastEditedBy
		End Sub

		''' <summary>
		''' Hands ownership of both the reader and its open connection to the caller, which must
		''' close the reader. If ExecuteReader throws, no reader exists to close the connection, so
		''' the Catch closes it before rethrowing.
		''' </summary>
		Private Function WebColorTypeLoadById_DR(ByVal webColorTypeId As Integer) As SqlClient.SqlDataReader
			Dim conn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd = New SqlClient.SqlCommand("WebColorType_LoadById", conn)

			cmd.CommandType = CommandType.StoredProcedure

			' The parameter name has to match the one declared by WebColorType_LoadById.
			cmd.Parameters.Add("@WebColorTypeId", SqlDbType.Int).Value = webColorTypeId

			conn.Open()

			Try
				' CloseConnection ties the connection's lifetime to the reader, since this method
				' keeps no reference to conn after returning.
				Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				conn.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Works like LoadById but selects by Guid, again returning Nothing for no row and using
		''' only the first row.
		''' </summary>
		Public Overrides Function LoadByGuid(webColorTypeGuid As Guid) As Model.Web.WebColorType
			Dim dr As WebColorTypeLoadByGuid

			Try
				' If WebColorTypeLoadByGuid_DR throws, dr stays Nothing and the Finally guard
				' below skips the Close call.
				dr = New WebColorTypeLoadByGuid(WebColorTypeLoadByGuid_DR(webColorTypeGuid))

				If dr.Read Then
					Dim ObjectData = New Model.Web.WebColorType(DatabaseProvider)

					FillProperties(ObjectData, dr)

					Return ObjectData
				Else
					Return Nothing
				End If

			Finally
				If Not dr Is Nothing Then
					dr.Close()
				End If
			End Try
		End Function

		Private Sub FillProperties(ByVal ObjectData As Model.Web.WebColorType, ByVal dr As WebColorTypeLoadByGuid)
			ObjectData.WebColorTypeId = dr.WebColorTypeId
			ObjectData.Name = dr.Name
			ObjectData.SystemType = dr.SystemType
			ObjectData.WebColorTypeGuid = dr.WebColorTypeGuid
			ObjectData.DefaultValue = dr.DefaultValue
			ObjectData.Index = dr.Index
			ObjectData.Created = dr.Created
			ObjectData.CreatedBy = dr.CreatedBy
			ObjectData.LastEdited = dr.LastEdited
			ObjectData.LastEditedBy = dr.LastEditedBy
		End Sub

		''' <summary>
		''' Same pattern as WebColorTypeLoadById_DR, returning an open reader that closes its
		''' connection when the reader is closed.
		''' </summary>
		Private Function WebColorTypeLoadByGuid_DR(ByVal webColorTypeGuid As Guid) As SqlClient.SqlDataReader
			Dim conn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd = New SqlClient.SqlCommand("WebColorType_LoadByGuid", conn)

			cmd.CommandType = CommandType.StoredProcedure

			' A Guid maps to SQL Server's uniqueidentifier type.
			cmd.Parameters.Add("@WebColorTypeGuid", SqlDbType.UniqueIdentifier).Value = webColorTypeGuid

			conn.Open()

			Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
		End Function

		''' <summary>
		''' Runs WebColorType_Delete for the id and discards the affected-row count, so deleting an
		''' id that does not exist raises no error here.
		''' </summary>
		Public Overrides Sub Delete(webColorTypeId As Integer)
			Dim conn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlClient.SqlCommand("WebColorType_Delete", conn)

			cmd.Parameters.Add("@WebColorTypeId", SqlDbType.Int).Value = webColorTypeId

			cmd.CommandType = CommandType.StoredProcedure

			Try
				conn.Open()
				cmd.ExecuteNonQuery()
			Finally
				' Finally closes the connection whether Open or ExecuteNonQuery succeeded or
				' threw.
				conn.Close()
			End Try
		End Sub

		''' <summary>
		''' Treats WebColorTypeId = 0 as a new record and any other id as an existing one. Only the
		''' audit fields depend on this choice. The id coming back from the procedure is written
		''' onto the passed object and also returned.
		''' </summary>
		Public Overrides Function Save(webColorType As Model.Web.WebColorType) As Integer
			Dim conn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlClient.SqlCommand("WebColorType_Save", conn)

			With cmd.Parameters
				.Add("@WebColorTypeId", SqlDbType.Int).Value = webColorType.WebColorTypeId
				.Add("@Name", SqlDbType.NVarChar, 200).Value = webColorType.Name
				.Add("@SystemType", SqlDbType.Int).Value = webColorType.SystemType
				.Add("@WebColorTypeGuid", SqlDbType.UniqueIdentifier).Value = webColorType.WebColorTypeGuid
				' Size caps the text sent for these NVarChar parameters at 200 characters for Name
				' and 6 for DefaultValue.
				.Add("@DefaultValue", SqlDbType.NVarChar, 6).Value = webColorType.DefaultValue
				.Add("@Index", SqlDbType.Int).Value = webColorType.Index
				' For a new object with id 0, Created is the current UTC time and CreatedBy is the
				' provider's UserId, while LastEdited and LastEditedBy are taken from the object
				' or sent as DBNull by the helpers. For an existing id such as 42, the order
				' flips: Created and CreatedBy come from the object, LastEdited becomes UtcNow and
				' LastEditedBy becomes UserId.
				.Add("@Created", SqlDbType.DateTime).Value = If(webColorType.WebColorTypeId = 0, Date.UtcNow, Functions.DateTime.GetSqlDateOrDBNull(webColorType.Created))
				.Add("@CreatedBy", SqlDbType.Int).Value = If(webColorType.WebColorTypeId = 0, DatabaseProvider.UserId, webColorType.CreatedBy)
				.Add("@LastEdited", SqlDbType.DateTime).Value = If(webColorType.WebColorTypeId = 0, Functions.DateTime.GetSqlDateOrDBNull(webColorType.LastEdited), Date.UtcNow)
				.Add("@LastEditedBy", SqlDbType.Int).Value = If(webColorType.WebColorTypeId = 0, Functions.Integer.GetIntegerOrDBNull(webColorType.LastEditedBy), DatabaseProvider.UserId)
				' A ReturnValue parameter receives the integer the procedure passes to RETURN,
				' which this method then treats as the record id.
				.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
			End With

			cmd.CommandType = CommandType.StoredProcedure
			Try
				conn.Open()

				cmd.ExecuteNonQuery()
			Finally
				conn.Close()
			End Try

			' The return value is filled in once ExecuteNonQuery has completed, so it can still be
			' read here after the connection is closed. The Object value is converted implicitly
			' to Integer.
			webColorType.WebColorTypeId = cmd.Parameters("@ReturnId").Value

			conn.Dispose()

			Return webColorType.WebColorTypeId
		End Function

		''' <summary>
		''' Returns an empty list, never Nothing, when the procedure yields no rows. Objects are
		''' built through Create rather than New, unlike LoadById and LoadByGuid.
		''' </summary>
		Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Web.WebColorType)
			Dim objectList = New GartaNiaObjectList(Of Model.Web.WebColorType)
			Dim dr As WebColorTypeLoadAll
			Try
				' WebColorTypeLoadAll_DR is called without arguments here; if it throws, dr stays
				' Nothing and nothing is closed in Finally.
				dr = New WebColorTypeLoadAll(WebColorTypeLoadAll_DR)

				While dr.Read
					Dim objectData As Model.Web.WebColorType = Model.Web.WebColorType.Create(DatabaseProvider)

					FillProperties(objectData, dr)

					objectList.Add(objectData)
				End While

			Finally
				If Not dr Is Nothing Then
					dr.Close()
				End If
			End Try

			Return objectList
		End Function

		''' <summary>
		''' Same column-to-property copy as the other two overloads, for rows read through the
		''' LoadAll wrapper.
		''' </summary>
		Private Sub FillProperties(ByVal ObjectData As Model.Web.WebColorType, ByVal dr As WebColorTypeLoadAll)
			ObjectData.WebColorTypeId = dr.WebColorTypeId
			ObjectData.Name = dr.Name
			ObjectData.SystemType = dr.SystemType
			ObjectData.WebColorTypeGuid = dr.WebColorTypeGuid
			ObjectData.DefaultValue = dr.DefaultValue
			ObjectData.Index = dr.Index
			ObjectData.Created = dr.Created
			ObjectData.CreatedBy = dr.CreatedBy
			ObjectData.LastEdited = dr.LastEdited
			ObjectData.LastEditedBy = dr.LastEditedBy
		End Sub

		Private Function WebColorTypeLoadAll_DR() As SqlClient.SqlDataReader
			Dim conn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd = New SqlClient.SqlCommand("WebColorType_LoadAll", conn)

			cmd.CommandType = CommandType.StoredProcedure

			conn.Open()

			Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
		End Function

		''' <summary>
		''' Collects each row of WebColorType_LoadInUseItemListByWebColorTypeId for the given id
		''' into a WebInUseItem. The list is empty when the procedure returns no rows.
		''' </summary>
		Public Overrides Function LoadInUseItemListByWebColorTypeId(webColorTypeId As Integer) As GartaNiaObjectList(Of Model.Web.WebInUseItem)
			Dim objectList = New GartaNiaObjectList(Of Model.Web.WebInUseItem)
			Dim dr As WebColorTypeLoadInUseItemListByWebColorTypeId
			Try
				dr = New WebColorTypeLoadInUseItemListByWebColorTypeId(WebColorTypeLoadInUseItemListByWebColorTypeId_DR(webColorTypeId))

				While dr.Read
					Dim objectData As Model.Web.WebInUseItem = Model.Web.WebInUseItem.Create(DatabaseProvider)

					FillProperties(objectData, dr)

					objectList.Add(objectData)
				End While

			Finally
				If Not dr Is Nothing Then
					dr.Close()
				End If
			End Try

			Return objectList
		End Function

		''' <summary>
		''' Copies the five columns the in-use wrapper exposes, including the InUse and
		''' DisableDelete flags.
		''' </summary>
		Private Sub FillProperties(ByVal ObjectData As Model.Web.WebInUseItem, ByVal dr As WebColorTypeLoadInUseItemListByWebColorTypeId)
			ObjectData.WebInUseItemId = dr.WebInUseItemId
			ObjectData.Type = dr.Type
			ObjectData.Name = dr.Name
			ObjectData.InUse = dr.InUse
			ObjectData.DisableDelete = dr.DisableDelete
		End Sub

		''' <summary>
		''' Same open-reader pattern as the other _DR helpers, with a single Int parameter.
		''' </summary>
		Private Function WebColorTypeLoadInUseItemListByWebColorTypeId_DR(ByVal webColorTypeId As Integer) As SqlClient.SqlDataReader
			Dim conn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd = New SqlClient.SqlCommand("WebColorType_LoadInUseItemListByWebColorTypeId", conn)

			cmd.Parameters.Add("@WebColorTypeId", SqlDbType.Int).Value = webColorTypeId
			cmd.CommandType = CommandType.StoredProcedure

			conn.Open()

			Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
		End Function

		''' <summary>
		''' The Boolean comes from the procedure's Bit return value, so its meaning is decided
		''' entirely by WebColorType_CheckName. The id is passed along with the name so the
		''' procedure can tell which record the name belongs to.
		''' </summary>
		Public Overrides Function CheckName(webColorTypeId As Integer, name As String) As Boolean
			Dim conn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd = New SqlClient.SqlCommand("WebColorType_CheckName", conn)

			Try
				cmd.Parameters.Add("@WebColorTypeId", SqlDbType.Int).Value = webColorTypeId
				cmd.Parameters.Add("@Name", SqlDbType.NVarChar, 200).Value = name
				cmd.Parameters.Add("@ReturnResult", SqlDbType.Bit).Direction = ParameterDirection.ReturnValue
				cmd.CommandType = CommandType.StoredProcedure

				conn.Open()
				cmd.ExecuteNonQuery()

				' The return value is read before Finally closes the connection, and the Object is
				' converted implicitly to Boolean.
				Return cmd.Parameters("@ReturnResult").Value
			Finally
				conn.Close()
			End Try
		End Function

		''' <summary>
		''' Exposes one row of WebColorType_LoadById as typed properties. The private fields hold
		''' column ordinals, not values, and each getter converts the current row's column at that
		''' ordinal through the GartaNiaDB helpers.
		''' </summary>
		Private Class WebColorTypeLoadById
			Inherits Provider.StoredProcedureWrapperBase

			Sub New(ByVal dataReader As SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			''' <summary>
			''' Maps each column name to its ordinal, so these names must match the procedure's
			''' result set exactly, or the lookup fails.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_WebColorTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("WebColorTypeId")
				_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
				_SystemType = GartaNiaDB.SQLDataReader.GetOrdinal("SystemType")
				_WebColorTypeGuid = GartaNiaDB.SQLDataReader.GetOrdinal("WebColorTypeGuid")
				_DefaultValue = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultValue")
				_Index = GartaNiaDB.SQLDataReader.GetOrdinal("Index")
				_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
				_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
			End Sub

			''' <summary>
			''' Stores the ordinal of the WebColorTypeId column, not the id itself.
			''' </summary>
			Private _WebColorTypeId As Integer
			ReadOnly Property WebColorTypeId As Integer
				Get
					Return GartaNiaDB.GetInteger(_WebColorTypeId)
				End Get
			End Property

			Private _Name As Integer
			ReadOnly Property Name As String
				Get
					Return GartaNiaDB.GetString(_Name)
				End Get
			End Property

			Private _SystemType As Integer
			ReadOnly Property SystemType As Model.Web.WebColorTypeSystemType
				Get
					' The Integer from GetInteger is converted implicitly to the
					' WebColorTypeSystemType enum, with no check that the value is a defined
					' member.
					Return GartaNiaDB.GetInteger(_SystemType)
				End Get
			End Property

			Private _WebColorTypeGuid As Integer
			ReadOnly Property WebColorTypeGuid As Guid
				Get
					Return GartaNiaDB.GetGuid(_WebColorTypeGuid)
				End Get
			End Property

			Private _DefaultValue As Integer
			ReadOnly Property DefaultValue As String
				Get
					Return GartaNiaDB.GetString(_DefaultValue)
				End Get
			End Property

			Private _Index As Integer
			ReadOnly Property Index As Integer
				Get
					Return GartaNiaDB.GetInteger(_Index)
				End Get
			End Property

			Private _Created As Integer
			ReadOnly Property Created As Date
				Get
					' Reads a Date column through GetDateTime, which is how the Created and
					' LastEdited audit values reach the model.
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
			ReadOnly Property LastEdited As Date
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

		''' <summary>
		''' Same columns and conversions as WebColorTypeLoadById, but wrapping the reader from
		''' WebColorType_LoadByGuid.
		''' </summary>
		Private Class WebColorTypeLoadByGuid
			Inherits Provider.StoredProcedureWrapperBase

			Sub New(ByVal dataReader As SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()
				_WebColorTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("WebColorTypeId")
				_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
				_SystemType = GartaNiaDB.SQLDataReader.GetOrdinal("SystemType")
				_WebColorTypeGuid = GartaNiaDB.SQLDataReader.GetOrdinal("WebColorTypeGuid")
				_DefaultValue = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultValue")
				_Index = GartaNiaDB.SQLDataReader.GetOrdinal("Index")
				_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
				_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
			End Sub

			Private _WebColorTypeId As Integer
			ReadOnly Property WebColorTypeId As Integer
				Get
					Return GartaNiaDB.GetInteger(_WebColorTypeId)
				End Get
			End Property

			Private _Name As Integer
			ReadOnly Property Name As String
				Get
					Return GartaNiaDB.GetString(_Name)
				End Get
			End Property

			Private _SystemType As Integer
			ReadOnly Property SystemType As Model.Web.WebColorTypeSystemType
				Get
					Return GartaNiaDB.GetInteger(_SystemType)
				End Get
			End Property

			Private _WebColorTypeGuid As Integer
			ReadOnly Property WebColorTypeGuid As Guid
				Get
					Return GartaNiaDB.GetGuid(_WebColorTypeGuid)
				End Get
			End Property

			Private _DefaultValue As Integer
			ReadOnly Property DefaultValue As String
				Get
					Return GartaNiaDB.GetString(_DefaultValue)
				End Get
			End Property

			Private _Index As Integer
			ReadOnly Property Index As Integer
				Get
					Return GartaNiaDB.GetInteger(_Index)
				End Get
			End Property

			Private _Created As Integer
			ReadOnly Property Created As Date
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
			ReadOnly Property LastEdited As Date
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

		''' <summary>
		''' Same columns and conversions again, for the multi-row reader from WebColorType_LoadAll.
		''' </summary>
		Private Class WebColorTypeLoadAll
			Inherits Provider.StoredProcedureWrapperBase

			Sub New(ByVal dataReader As SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()
				_WebColorTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("WebColorTypeId")
				_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
				_SystemType = GartaNiaDB.SQLDataReader.GetOrdinal("SystemType")
				_WebColorTypeGuid = GartaNiaDB.SQLDataReader.GetOrdinal("WebColorTypeGuid")
				_DefaultValue = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultValue")
				_Index = GartaNiaDB.SQLDataReader.GetOrdinal("Index")
				_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
				_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
			End Sub

			Private _WebColorTypeId As Integer
			ReadOnly Property WebColorTypeId As Integer
				Get
					Return GartaNiaDB.GetInteger(_WebColorTypeId)
				End Get
			End Property

			Private _Name As Integer
			ReadOnly Property Name As String
				Get
					Return GartaNiaDB.GetString(_Name)
				End Get
			End Property

			Private _SystemType As Integer
			ReadOnly Property SystemType As Model.Web.WebColorTypeSystemType
				Get
					Return GartaNiaDB.GetInteger(_SystemType)
				End Get
			End Property

			Private _WebColorTypeGuid As Integer
			ReadOnly Property WebColorTypeGuid As Guid
				Get
					Return GartaNiaDB.GetGuid(_WebColorTypeGuid)
				End Get
			End Property

			Private _DefaultValue As Integer
			ReadOnly Property DefaultValue As String
				Get
					Return GartaNiaDB.GetString(_DefaultValue)
				End Get
			End Property

			Private _Index As Integer
			ReadOnly Property Index As Integer
				Get
					Return GartaNiaDB.GetInteger(_Index)
				End Get
			End Property

			Private _Created As Integer
			ReadOnly Property Created As Date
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
			ReadOnly Property LastEdited As Date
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

		''' <summary>
		''' Wraps the in-use item result set, which has a different column list from the three
		''' color-type wrappers.
		''' </summary>
		Private Class WebColorTypeLoadInUseItemListByWebColorTypeId
			Inherits Provider.StoredProcedureWrapperBase

			Sub New(ByVal dataReader As SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()
				' The order of these lookups does not matter, since each one finds its column by
				' name.
				_WebInUseItemId = GartaNiaDB.SQLDataReader.GetOrdinal("WebInUseItemId")
				_Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
				_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
				_InUse = GartaNiaDB.SQLDataReader.GetOrdinal("InUse")
				_DisableDelete = GartaNiaDB.SQLDataReader.GetOrdinal("DisableDelete")
			End Sub

			Private _WebInUseItemId As Integer
			ReadOnly Property WebInUseItemId As Integer
				Get
					Return GartaNiaDB.GetInteger(_WebInUseItemId)
				End Get
			End Property

			Private _Name As Integer
			ReadOnly Property Name As String
				Get
					Return GartaNiaDB.GetString(_Name)
				End Get
			End Property

			Private _Type As Integer
			''' <summary>
			''' The Type column is read as an Integer and converted implicitly to the NodeType enum.
			''' </summary>
			ReadOnly Property Type As NodeType
				Get
					Return GartaNiaDB.GetInteger(_Type)
				End Get
			End Property

			Private _InUse As Integer
			ReadOnly Property InUse As Boolean
				Get
					' GetBoolean is used for the InUse column, and likewise for DisableDelete
					' below.
					Return GartaNiaDB.GetBoolean(_InUse)
				End Get
			End Property

			Private _DisableDelete As Integer
			ReadOnly Property DisableDelete As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_DisableDelete)
				End Get
			End Property

		End Class

	End Class

End Namespace
