' Stores and loads web folder records in SQL Server through stored procedures, producing the
' Web.WebFolder model objects that the inherited provider contract hands out. Each load method
' gets an open SqlDataReader from a private *_DR function and wraps it in a nested class that
' caches column ordinals. It then copies each row it reads into a fresh model object through the
' FillProperties overload chosen by the wrapper's type. Delete, Save and GetPathById each run
' their procedure on a connection of their own and close it in a Finally block. All connections
' use DatabaseProvider.ConnectionString, and Save also reads DatabaseProvider.UserId.
Namespace Model.Providers.Database.Web
	''' <summary>
	''' Declares no fields of its own; the only per-call state lives in the local connections,
	''' commands and reader wrappers of each method.
	''' </summary>
	Public Class WebFolder
    Inherits GartaNia.Fundamentals.Model.Providers.Web.WebFolder

#Region "Constructor"
		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub
#End Region

#Region "Helper Functions"
		''' <summary>
		''' Casts the inherited Provider member to the Provider type resolved in this namespace,
		''' which is what exposes ConnectionString and UserId; CType throws InvalidCastException if
		''' the inherited member holds some other provider type.
		''' </summary>
		Private ReadOnly Property DatabaseProvider As Provider
			Get
				Return CType(Provider, Provider)
			End Get
		End Property
#End Region

#Region "LoadById"
		''' <summary>
		''' Returns Nothing when the procedure yields no row, so callers must check for Nothing
		''' rather than expect an exception for an unknown id.
		''' </summary>
		Public Overrides Function LoadById(webFolderId As Integer) As GartaNia.Fundamentals.Model.Web.WebFolder
			Dim webFolder As GartaNia.Fundamentals.Model.Web.WebFolder = Nothing
			Dim dr As WebFolderLoadById = Nothing
			Try
				' The reader comes back already executing, with its connection opened under
				' CommandBehavior.CloseConnection, so ending the reader is what releases the
				' connection.
				dr = New WebFolderLoadById(WebFolderLoadById_DR(webFolderId))
				' Only the first row is used; any further rows the procedure returns are ignored
				' and discarded when the reader is closed.
				If dr.Read() Then
					webFolder = GartaNia.Fundamentals.Model.Web.WebFolder.Create(DatabaseProvider)
					FillProperties(webFolder, dr)
				End If
			Finally
				' dr stays Nothing if WebFolderLoadById_DR or the wrapper constructor throws, and
				' this check keeps the Finally from masking that exception with a
				' NullReferenceException.
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try
			Return webFolder
		End Function

		''' <summary>
		''' Copies all eight columns of the current row into the model object; the reader must
		''' already be positioned on a row by a successful Read, because every getter reads from the
		''' current row.
		''' </summary>
		Private Sub FillProperties(objectData As GartaNia.Fundamentals.Model.Web.WebFolder, dr As WebFolderLoadById)
      objectData.WebFolderId = dr.WebFolderId
      objectData.Name = dr.Name
      objectData.ParentId = dr.ParentId
      objectData.Created = dr.Created
      objectData.CreatedBy = dr.CreatedBy
      objectData.WebFolderGuid = dr.WebFolderGuid
      objectData.LastEdited = dr.LastEdited
      objectData.LastEditedBy = dr.LastEditedBy
		End Sub

		''' <summary>
		''' Wraps the reader from WebFolder_LoadById and exposes its columns as typed properties;
		''' the Integer fields hold column positions, not column values.
		''' </summary>
		Private Class WebFolderLoadById
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			''' <summary>
			''' Resolves every column name to its position once, so the getters index by number; it
			''' throws if the procedure's result set lacks any of these eight names, and the getters
			''' rely on it having run before they are used.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_WebFolderId = GartaNiaDB.SQLDataReader.GetOrdinal("WebFolderId")
				_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
				_ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
				_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				_WebFolderGuid = GartaNiaDB.SQLDataReader.GetOrdinal("WebFolderGuid")
				_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
				_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
			End Sub

			Public ReadOnly Property WebFolderId As Integer
				Get
					Return GartaNiaDB.GetInteger(_WebFolderId)
				End Get
			End Property
			''' <summary>
			''' Holds the ordinal of the WebFolderId column, filled in by GetOrdinal; like every
			''' underscore field in these wrapper classes it is a position, which is why it is
			''' Integer even where the property is a String, Date or Guid.
			''' </summary>
			Private _WebFolderId As Integer

			Public ReadOnly Property Name As String
				Get
					Return GartaNiaDB.GetString(_Name)
				End Get
			End Property
			Private _Name As Integer

			Public ReadOnly Property ParentId As Integer
				Get
					Return GartaNiaDB.GetInteger(_ParentId)
				End Get
			End Property
			Private _ParentId As Integer

			Public ReadOnly Property Created As Date
				Get
					Return GartaNiaDB.GetDateTime(_Created)
				End Get
			End Property
			Private _Created As Integer

			Public ReadOnly Property CreatedBy As Integer
				Get
					Return GartaNiaDB.GetInteger(_CreatedBy)
				End Get
			End Property
			Private _CreatedBy As Integer

			''' <summary>
			''' Reads the column as a Guid through GartaNiaDB.GetGuid, matching the UniqueIdentifier
			''' type that Save and WebFolderLoadByGuid_DR send for the same value.
			''' </summary>
			Public ReadOnly Property WebFolderGuid As Guid
				Get
					Return GartaNiaDB.GetGuid(_WebFolderGuid)
				End Get
			End Property
			Private _WebFolderGuid As Integer

			Public ReadOnly Property LastEdited As Date
				Get
					Return GartaNiaDB.GetDateTime(_LastEdited)
				End Get
			End Property
			Private _LastEdited As Integer

			Public ReadOnly Property LastEditedBy As Integer
				Get
					Return GartaNiaDB.GetInteger(_LastEditedBy)
				End Get
			End Property
			Private _LastEditedBy As Integer

		End Class

#End Region

#Region "Delete"
		''' <summary>
		''' Opens its own connection, runs WebFolder_Delete for the given id and closes the
		''' connection even when the procedure fails; the exception then reaches the caller, and
		''' nothing is returned to say whether a row existed.
		''' </summary>
		Public Overrides Sub Delete(webFolderId As Integer)
			Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("WebFolder_Delete", cn)
			cmd.Parameters.Add("@WebFolderId", System.Data.SqlDbType.Int).Value = webFolderId
			cmd.CommandType = System.Data.CommandType.StoredProcedure
			cn.Open()
			Try
				cmd.ExecuteNonQuery()
			Finally
				cn.Close()
			End Try
		End Sub
#End Region

#Region "Save"
		''' <summary>
		''' Sends every model field to WebFolder_Save and writes the procedure's return value back
		''' into webFolder.WebFolderId, so the passed object is changed as well as the id being
		''' returned.
		''' </summary>
		Public Overrides Function Save(webFolder As GartaNia.Fundamentals.Model.Web.WebFolder) As Integer
			Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("WebFolder_Save", cn)
			With cmd.Parameters
				' A WebFolderId of 0 selects the first branch of both If expressions below; any
				' other value selects the second.
				.Add("@WebFolderId", System.Data.SqlDbType.Int).Value = webFolder.WebFolderId
				.Add("@Name", System.Data.SqlDbType.NVarChar).Value = webFolder.Name
				.Add("@ParentId", System.Data.SqlDbType.Int).Value = webFolder.ParentId
				.Add("@Created", System.Data.SqlDbType.DateTime).Value = webFolder.Created
				.Add("@CreatedBy", System.Data.SqlDbType.Int).Value = webFolder.CreatedBy
				.Add("@WebFolderGuid", System.Data.SqlDbType.UniqueIdentifier).Value = webFolder.WebFolderGuid
				' With id 0 the object's own LastEdited goes through GetSqlDateOrDBNull; otherwise
				' the stored value is replaced by the current UTC time. For example, a folder
				' loaded with id 7 and then saved is stamped with System.DateTime.UtcNow, whatever
				' its LastEdited property holds.
				.Add("@LastEdited", System.Data.SqlDbType.DateTime).Value = If(webFolder.WebFolderId = 0, GartaNia.Fundamentals.Functions.DateTime.GetSqlDateOrDBNull(webFolder.LastEdited), System.DateTime.UtcNow)
				' Same split as for LastEdited: id 0 sends the object's LastEditedBy through
				' GetIntegerOrDBNull, any other id sends DatabaseProvider.UserId in place of the
				' object's value.
				.Add("@LastEditedBy", System.Data.SqlDbType.Int).Value = If(webFolder.WebFolderId = 0, GartaNia.Fundamentals.Functions.Integer.GetIntegerOrDBNull(webFolder.LastEditedBy), DatabaseProvider.UserId)
				' A ReturnValue parameter receives the integer the procedure hands back with
				' RETURN, not a result-set column, and it only has a value once ExecuteNonQuery
				' has completed.
				.Add("@ReturnId", System.Data.SqlDbType.Int).Direction = System.Data.ParameterDirection.ReturnValue
			End With
			cmd.CommandType = System.Data.CommandType.StoredProcedure
			cn.Open()
			Try
				cmd.ExecuteNonQuery()
			Finally
				cn.Close()
			End Try
			' Read after the connection is closed; output and return parameters keep their values
			' once execution has finished. If the procedure returns 42 for a new folder, the
			' object's id becomes 42, and a later Save of the same object takes the second branch
			' of the If expressions above.
			webFolder.WebFolderId = CInt(cmd.Parameters("@ReturnId").Value)
			' Runs only on the success path, since an exception from ExecuteNonQuery leaves the
			' method through the Finally before this line.
			cn.Dispose()
			Return webFolder.WebFolderId
		End Function
#End Region

#Region "GetPathById"
		''' <summary>
		''' Runs WebFolder_GetPathById and returns the first column of the first row as text,
		''' opening and closing a connection of its own.
		''' </summary>
		Public Overrides Function GetPathById(webFolderId As Integer) As String
			Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("WebFolder_GetPathById", cn)
			cmd.Parameters.Add("@WebFolderId", System.Data.SqlDbType.Int).Value = webFolderId
			cmd.CommandType = System.Data.CommandType.StoredProcedure
			cn.Open()
			Dim returnValue As String = Nothing
			Try
				' ExecuteScalar reads just the first column of the first row and ignores the rest
				' of the result.
				returnValue = cmd.ExecuteScalar.ToString
			Finally
				cn.Close()
			End Try
			cn.Dispose()
			Return returnValue
		End Function
#End Region

#Region "LoadAll"
		''' <summary>
		''' Builds a list with one new model object per row of WebFolder_LoadAll; if the procedure
		''' returns no rows, the result is an empty list, never Nothing.
		''' </summary>
		Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebFolder)
			Dim webFolderList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebFolder)
			Dim dr As WebFolderLoadAll = Nothing
			Try
				dr = New WebFolderLoadAll(WebFolderLoadAll_DR)
				' Each Read moves to the next row, so each pass creates a separate model object
				' and fills it from that row only.
				Do While dr.Read()
					Dim webFolder As GartaNia.Fundamentals.Model.Web.WebFolder = GartaNia.Fundamentals.Model.Web.WebFolder.Create(DatabaseProvider)
					FillProperties(webFolder, dr)
					webFolderList.Add(webFolder)
				Loop
			Finally
				' Closing the wrapper ends the reader, and with CommandBehavior.CloseConnection
				' its connection, whether or not filling the list threw.
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try
			Return webFolderList
		End Function

		''' <summary>
		''' Same column copy as the LoadById overload; the compiler picks this overload because the
		''' argument's static type is WebFolderLoadAll, so a new wrapper class needs its own
		''' overload.
		''' </summary>
		Private Sub FillProperties(objectData As GartaNia.Fundamentals.Model.Web.WebFolder, dr As WebFolderLoadAll)
      objectData.WebFolderId = dr.WebFolderId
      objectData.Name = dr.Name
      objectData.ParentId = dr.ParentId
      objectData.Created = dr.Created
      objectData.CreatedBy = dr.CreatedBy
      objectData.WebFolderGuid = dr.WebFolderGuid
      objectData.LastEdited = dr.LastEdited
      objectData.LastEditedBy = dr.LastEditedBy
		End Sub

		''' <summary>
		''' Wrapper over the WebFolder_LoadAll result; it expects the same eight columns as the
		''' LoadById wrapper, since FillProperties copies all of them.
		''' </summary>
		Private Class WebFolderLoadAll
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			''' <summary>
			''' Ordinals are resolved once for the whole result set and then reused for every row
			''' that LoadAll reads.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_WebFolderId = GartaNiaDB.SQLDataReader.GetOrdinal("WebFolderId")
				_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
				_ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
				_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				_WebFolderGuid = GartaNiaDB.SQLDataReader.GetOrdinal("WebFolderGuid")
				_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
				_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
			End Sub

			Public ReadOnly Property WebFolderId As Integer
				Get
					Return GartaNiaDB.GetInteger(_WebFolderId)
				End Get
			End Property
			Private _WebFolderId As Integer

			Public ReadOnly Property Name As String
				Get
					Return GartaNiaDB.GetString(_Name)
				End Get
			End Property
			Private _Name As Integer

			Public ReadOnly Property ParentId As Integer
				Get
					Return GartaNiaDB.GetInteger(_ParentId)
				End Get
			End Property
			Private _ParentId As Integer

			Public ReadOnly Property Created As Date
				Get
					Return GartaNiaDB.GetDateTime(_Created)
				End Get
			End Property
			Private _Created As Integer

			Public ReadOnly Property CreatedBy As Integer
				Get
					Return GartaNiaDB.GetInteger(_CreatedBy)
				End Get
			End Property
			Private _CreatedBy As Integer

			Public ReadOnly Property WebFolderGuid As Guid
				Get
					Return GartaNiaDB.GetGuid(_WebFolderGuid)
				End Get
			End Property
			Private _WebFolderGuid As Integer

			Public ReadOnly Property LastEdited As Date
				Get
					Return GartaNiaDB.GetDateTime(_LastEdited)
				End Get
			End Property
			Private _LastEdited As Integer

			Public ReadOnly Property LastEditedBy As Integer
				Get
					Return GartaNiaDB.GetInteger(_LastEditedBy)
				End Get
			End Property
			Private _LastEditedBy As Integer

		End Class

#End Region

#Region "LoadByParent"
		''' <summary>
		''' Same row-to-list flow as LoadAll, limited by WebFolder_LoadByParent to the given
		''' parentId; a parent with no matching rows gives an empty list.
		''' </summary>
		Public Overrides Function LoadByParent(parentId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebFolder)
			Dim webFolderList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebFolder)
			Dim dr As WebFolderLoadByParent = Nothing
			Try
				dr = New WebFolderLoadByParent(WebFolderLoadByParent_DR(parentId))
				Do While dr.Read()
					Dim webFolder As GartaNia.Fundamentals.Model.Web.WebFolder = GartaNia.Fundamentals.Model.Web.WebFolder.Create(DatabaseProvider)
					FillProperties(webFolder, dr)
					webFolderList.Add(webFolder)
				Loop
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try
			Return webFolderList
		End Function

		''' <summary>
		''' Overload for the WebFolderLoadByParent wrapper, selected at compile time by the argument
		''' type.
		''' </summary>
		Private Sub FillProperties(objectData As GartaNia.Fundamentals.Model.Web.WebFolder, dr As WebFolderLoadByParent)
      objectData.WebFolderId = dr.WebFolderId
      objectData.Name = dr.Name
      objectData.ParentId = dr.ParentId
      objectData.Created = dr.Created
      objectData.CreatedBy = dr.CreatedBy
      objectData.WebFolderGuid = dr.WebFolderGuid
      objectData.LastEdited = dr.LastEdited
      objectData.LastEditedBy = dr.LastEditedBy
		End Sub

		''' <summary>
		''' Wrapper over the WebFolder_LoadByParent result, with the same eight columns and cached
		''' ordinals as the other wrappers.
		''' </summary>
		Private Class WebFolderLoadByParent
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()
				_WebFolderId = GartaNiaDB.SQLDataReader.GetOrdinal("WebFolderId")
				_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
				_ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
				_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				_WebFolderGuid = GartaNiaDB.SQLDataReader.GetOrdinal("WebFolderGuid")
				_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
				_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
			End Sub

			Public ReadOnly Property WebFolderId As Integer
				Get
					Return GartaNiaDB.GetInteger(_WebFolderId)
				End Get
			End Property
			Private _WebFolderId As Integer

			Public ReadOnly Property Name As String
				Get
					Return GartaNiaDB.GetString(_Name)
				End Get
			End Property
			Private _Name As Integer

			Public ReadOnly Property ParentId As Integer
				Get
					Return GartaNiaDB.GetInteger(_ParentId)
				End Get
			End Property
			Private _ParentId As Integer

			Public ReadOnly Property Created As Date
				Get
					Return GartaNiaDB.GetDateTime(_Created)
				End Get
			End Property
			Private _Created As Integer

			Public ReadOnly Property CreatedBy As Integer
				Get
					Return GartaNiaDB.GetInteger(_CreatedBy)
				End Get
			End Property
			Private _CreatedBy As Integer

			Public ReadOnly Property WebFolderGuid As Guid
				Get
					Return GartaNiaDB.GetGuid(_WebFolderGuid)
				End Get
			End Property
			Private _WebFolderGuid As Integer

			Public ReadOnly Property LastEdited As Date
				Get
					Return GartaNiaDB.GetDateTime(_LastEdited)
				End Get
			End Property
			Private _LastEdited As Integer

			Public ReadOnly Property LastEditedBy As Integer
				Get
					Return GartaNiaDB.GetInteger(_LastEditedBy)
				End Get
			End Property
			Private _LastEditedBy As Integer

		End Class

#End Region

#Region "LoadByPath"
		''' <summary>
		''' Resolves a folder from a path string through WebFolder_LoadByPath and returns Nothing
		''' when no row comes back; as in LoadById, only the first row is used.
		''' </summary>
		Public Overrides Function LoadByPath(webFolderPath as string) As GartaNia.Fundamentals.Model.Web.WebFolder
			Dim webFolder As GartaNia.Fundamentals.Model.Web.WebFolder = Nothing
			Dim dr As WebFolderLoadByPath = Nothing
			Try
				dr = New WebFolderLoadByPath(WebFolderLoadByPath_DR(webFolderPath))
				If dr.Read() Then
					webFolder = GartaNia.Fundamentals.Model.Web.WebFolder.Create(DatabaseProvider)
					FillProperties(webFolder, dr)
				End If
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try
			Return webFolder
		End Function

		''' <summary>
		''' Overload for the WebFolderLoadByPath wrapper; it copies the same eight columns as the
		''' other overloads.
		''' </summary>
		Private Sub FillProperties(objectData As GartaNia.Fundamentals.Model.Web.WebFolder, dr As WebFolderLoadByPath)
      objectData.WebFolderId = dr.WebFolderId
      objectData.Name = dr.Name
      objectData.ParentId = dr.ParentId
      objectData.Created = dr.Created
      objectData.CreatedBy = dr.CreatedBy
      objectData.WebFolderGuid = dr.WebFolderGuid
      objectData.LastEdited = dr.LastEdited
      objectData.LastEditedBy = dr.LastEditedBy
		End Sub

		''' <summary>
		''' Wrapper over the WebFolder_LoadByPath result; its GetOrdinal throws if that procedure
		''' does not return all eight named columns.
		''' </summary>
		Private Class WebFolderLoadByPath
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()
				_WebFolderId = GartaNiaDB.SQLDataReader.GetOrdinal("WebFolderId")
				_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
				_ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
				_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				_WebFolderGuid = GartaNiaDB.SQLDataReader.GetOrdinal("WebFolderGuid")
				_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
				_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
			End Sub

			Public ReadOnly Property WebFolderId As Integer
				Get
					Return GartaNiaDB.GetInteger(_WebFolderId)
				End Get
			End Property
			Private _WebFolderId As Integer

			Public ReadOnly Property Name As String
				Get
					Return GartaNiaDB.GetString(_Name)
				End Get
			End Property
			Private _Name As Integer

			Public ReadOnly Property ParentId As Integer
				Get
					Return GartaNiaDB.GetInteger(_ParentId)
				End Get
			End Property
			Private _ParentId As Integer

			Public ReadOnly Property Created As Date
				Get
					Return GartaNiaDB.GetDateTime(_Created)
				End Get
			End Property
			Private _Created As Integer

			Public ReadOnly Property CreatedBy As Integer
				Get
					Return GartaNiaDB.GetInteger(_CreatedBy)
				End Get
			End Property
			Private _CreatedBy As Integer

			Public ReadOnly Property WebFolderGuid As Guid
				Get
					Return GartaNiaDB.GetGuid(_WebFolderGuid)
				End Get
			End Property
			Private _WebFolderGuid As Integer

			Public ReadOnly Property LastEdited As Date
				Get
					Return GartaNiaDB.GetDateTime(_LastEdited)
				End Get
			End Property
			Private _LastEdited As Integer

			Public ReadOnly Property LastEditedBy As Integer
				Get
					Return GartaNiaDB.GetInteger(_LastEditedBy)
				End Get
			End Property
			Private _LastEditedBy As Integer

		End Class

#End Region

#Region "LoadByGuid"
		''' <summary>
		''' Looks a folder up by its WebFolderGuid through WebFolder_LoadByGuid, returning Nothing
		''' when there is no row and using only the first row otherwise.
		''' </summary>
		Public Overrides Function LoadByGuid(webFolderGuid as guid) As GartaNia.Fundamentals.Model.Web.WebFolder
			Dim webFolder As GartaNia.Fundamentals.Model.Web.WebFolder = Nothing
			Dim dr As WebFolderLoadByGuid = Nothing
			Try
				dr = New WebFolderLoadByGuid(WebFolderLoadByGuid_DR(webFolderGuid))
				If dr.Read() Then
					webFolder = GartaNia.Fundamentals.Model.Web.WebFolder.Create(DatabaseProvider)
					FillProperties(webFolder, dr)
				End If
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try
			Return webFolder
		End Function

		''' <summary>
		''' Overload for the WebFolderLoadByGuid wrapper, selected by the argument's static type.
		''' </summary>
		Private Sub FillProperties(objectData As GartaNia.Fundamentals.Model.Web.WebFolder, dr As WebFolderLoadByGuid)
      objectData.WebFolderId = dr.WebFolderId
      objectData.Name = dr.Name
      objectData.ParentId = dr.ParentId
      objectData.Created = dr.Created
      objectData.CreatedBy = dr.CreatedBy
      objectData.WebFolderGuid = dr.WebFolderGuid
      objectData.LastEdited = dr.LastEdited
      objectData.LastEditedBy = dr.LastEditedBy
		End Sub

		''' <summary>
		''' Wrapper over the WebFolder_LoadByGuid result, with the same column layout as the other
		''' four wrappers.
		''' </summary>
		Private Class WebFolderLoadByGuid
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()
				_WebFolderId = GartaNiaDB.SQLDataReader.GetOrdinal("WebFolderId")
				_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
				_ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
				_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				_WebFolderGuid = GartaNiaDB.SQLDataReader.GetOrdinal("WebFolderGuid")
				_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
				_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
			End Sub

			Public ReadOnly Property WebFolderId As Integer
				Get
					Return GartaNiaDB.GetInteger(_WebFolderId)
				End Get
			End Property
			Private _WebFolderId As Integer

			Public ReadOnly Property Name As String
				Get
					Return GartaNiaDB.GetString(_Name)
				End Get
			End Property
			Private _Name As Integer

			Public ReadOnly Property ParentId As Integer
				Get
					Return GartaNiaDB.GetInteger(_ParentId)
				End Get
			End Property
			Private _ParentId As Integer

			Public ReadOnly Property Created As Date
				Get
					Return GartaNiaDB.GetDateTime(_Created)
				End Get
			End Property
			Private _Created As Integer

			Public ReadOnly Property CreatedBy As Integer
				Get
					Return GartaNiaDB.GetInteger(_CreatedBy)
				End Get
			End Property
			Private _CreatedBy As Integer

			Public ReadOnly Property WebFolderGuid As Guid
				Get
					Return GartaNiaDB.GetGuid(_WebFolderGuid)
				End Get
			End Property
			Private _WebFolderGuid As Integer

			Public ReadOnly Property LastEdited As Date
				Get
					Return GartaNiaDB.GetDateTime(_LastEdited)
				End Get
			End Property
			Private _LastEdited As Integer

			Public ReadOnly Property LastEditedBy As Integer
				Get
					Return GartaNiaDB.GetInteger(_LastEditedBy)
				End Get
			End Property
			Private _LastEditedBy As Integer

		End Class

#End Region

#Region "Data Reader Functions"

		''' <summary>
		''' Each *_DR function opens a new connection, starts its procedure and returns the live
		''' reader, handing ownership of that connection to whoever closes the reader.
		''' </summary>
		Private Function WebFolderLoadById_DR(webFolderId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
			Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("WebFolder_LoadById", cn)
			cmd.CommandType = System.Data.CommandType.StoredProcedure
			cmd.Parameters.Add("@WebFolderId", System.Data.SqlDbType.Int).Value = webFolderId
			cn.Open()
			Try
				' Under CommandBehavior.CloseConnection, closing the returned reader also closes
				' cn, so this method never closes the connection on success.
				Return cmd.ExecuteReader(System.Data.CommandBehavior.CloseConnection)
			Catch
				cn.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Takes no parameter, so WebFolder_LoadAll is run with no arguments; the connection's
		''' lifetime is then tied to the returned reader.
		''' </summary>
		Private Function WebFolderLoadAll_DR() As Microsoft.Data.SqlClient.SqlDataReader
			Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("WebFolder_LoadAll", cn)
			cmd.CommandType = System.Data.CommandType.StoredProcedure
			cn.Open()
			Return cmd.ExecuteReader(System.Data.CommandBehavior.CloseConnection)
		End Function

		Private Function WebFolderLoadByParent_DR(parentId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
			Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("WebFolder_LoadByParent", cn)
			cmd.CommandType = System.Data.CommandType.StoredProcedure
			cmd.Parameters.Add("@ParentId", System.Data.SqlDbType.Int).Value = parentId
			cn.Open()
			Return cmd.ExecuteReader(System.Data.CommandBehavior.CloseConnection)
		End Function

		Private Function WebFolderLoadByPath_DR(webFolderPath as String) As Microsoft.Data.SqlClient.SqlDataReader
			Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("WebFolder_LoadByPath", cn)
			cmd.CommandType = System.Data.CommandType.StoredProcedure
			' The path travels as NVarChar under the name @path, which differs in casing and form
			' from the other parameter names, so the procedure's parameter must match this
			' spelling.
			cmd.Parameters.Add("@path", System.Data.SqlDbType.NVarChar).Value = webFolderPath
			cn.Open()
			Return cmd.ExecuteReader(System.Data.CommandBehavior.CloseConnection)
		End Function

		Private Function WebFolderLoadByGuid_DR(webFolderGuid as guid) As Microsoft.Data.SqlClient.SqlDataReader
			Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("WebFolder_LoadByGuid", cn)
			cmd.CommandType = System.Data.CommandType.StoredProcedure
			cmd.Parameters.Add("@WebFolderGuid", System.Data.SqlDbType.UniqueIdentifier).Value = webFolderGuid
			cn.Open()
			Return cmd.ExecuteReader(System.Data.CommandBehavior.CloseConnection)
		End Function

#End Region

  End Class
End Namespace
