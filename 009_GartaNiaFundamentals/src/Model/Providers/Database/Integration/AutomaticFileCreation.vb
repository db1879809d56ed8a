' Reads and writes automatic file creation definitions in SQL Server through stored procedures,
' overriding the provider-independent base class. Each load method opens a reader through a
' private _DR helper and wraps it in a nested wrapper class that maps column names to ordinals. It
' then copies one row at a time into a new model object through the FillProperties overload that
' matches the wrapper. The shared provider supplies the connection string and the current user id,
' and the user id is sent with every load and with the hierarchy lookup. Save, Delete, CheckName
' and the hierarchy lookup each open and close their own connection per call, and read the
' procedure's RETURN value where they need a result.
Imports GartaNia.Fundamentals.Model.Integration
Imports GartaNia.Fundamentals.Enums
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Functions
Imports GartaNiaDB
Imports System.Text

Namespace Model.Providers.Database.Integration
	Public Class AutomaticFileCreation
		Inherits Providers.Integration.AutomaticFileCreation

#Region "Constructors"

		Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region "Provider Properties"

		''' <summary>
		''' Narrows the base class's Provider to the database Provider so that ConnectionString and
		''' UserId can be reached; the cast throws InvalidCastException if the instance was built
		''' with a provider of another type.
		''' </summary>
		Private ReadOnly Property DatabaseProvider As Provider
			Get
				Return CType(Me.Provider, Provider)
			End Get
		End Property

#End Region

#Region "Methods"

		''' <summary>
		''' Returns the definition with the given id, or Nothing when the procedure yields no row;
		''' only the first row is read. The reader is closed on every path, including when mapping
		''' throws. If the _DR call itself throws, dr is still Nothing and the Finally check skips
		''' the Close.
		''' </summary>
		Public Overrides Function LoadById(automaticFileCreationId As Integer) As Model.Integration.AutomaticFileCreation
			Dim ObjectData As Model.Integration.AutomaticFileCreation
			Dim dr As AutomaticFileCreationLoadById
			Try
				dr = New AutomaticFileCreationLoadById(AutomaticFileCreationLoadById_DR(automaticFileCreationId))
				If dr.Read() Then
					' Each loaded object gets the same database provider, so later operations on
					' it go back through this provider.
					ObjectData = New Model.Integration.AutomaticFileCreation(DatabaseProvider)
					Me.FillProperties(ObjectData, dr)
					Return ObjectData
				End If
				Return Nothing
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try
		End Function

		''' <summary>
		''' Copies every column of the current row into the model object. The three FillProperties
		''' overloads have the same body and differ only in wrapper type, so overload resolution
		''' picks the one that matches the reader. A column added to the procedures must be added to
		''' all three wrappers and all three overloads.
		''' </summary>
		Private Overloads Sub FillProperties(ObjectData As Model.Integration.AutomaticFileCreation, dr As AutomaticFileCreationLoadById)
			ObjectData.AutomaticFileCreationId = dr.AutomaticFileCreationId
			ObjectData.Name = dr.Name
			ObjectData.FileTypeId = dr.FileTypeId
			ObjectData.FileTypeName = dr.FileTypeName
			ObjectData.RecordId = dr.RecordId
			' The stored integer is cast to the enum without a range check, so a number with no
			' matching NodeType member is kept as that raw value.
			ObjectData.NodeType = CType(dr.NodeType, Enums.NodeType)
			ObjectData.ArchiveStructure = dr.ArchiveStructure
			ObjectData.MetaFieldId = dr.MetaFieldId
			ObjectData.MetaFieldName = dr.MetaFieldName
			' The path is not copied as stored: it goes through PathToNode_DisplayAs with " > " as
			' the separator argument, so the model holds the display form, not the raw database
			' value.
			ObjectData.PathToRootFolder = Functions.String.PathToNode_DisplayAs(dr.PathToRootFolder, " > ")
			ObjectData.UserNames = dr.UserNames
			ObjectData.UserGroups = dr.UserGroups
			ObjectData.FileTypeHasPermission = dr.FileTypeHasPermission
			ObjectData.AfcHasPermission = dr.AfcHasPermission
		End Sub

		''' <summary>
		''' Opens a connection and returns a live reader over the LoadById procedure.
		''' CloseConnection ties the connection to the reader, so when the caller closes the reader
		''' the connection closes too. If opening or executing fails, no reader exists to do that,
		''' so the Catch closes the connection itself and rethrows.
		''' </summary>
		Private Function AutomaticFileCreationLoadById_DR(automaticFileCreationId As Integer) As SqlDataReader
			Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim Command As New SqlCommand("AutomaticFileCreation_LoadById", Connection)
			Command.CommandType = CommandType.StoredProcedure
			Command.Parameters.Add("@AutomaticFileCreationId", SqlDbType.Int).Value = automaticFileCreationId
			' The provider's current user id is sent with the record id, so results can differ by
			' user for the same id.
			Command.Parameters.Add("@UserId", SqlDbType.NVarChar).Value = DatabaseProvider.UserId
			Try
				Connection.Open()
				Return Command.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				Connection.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Same flow as LoadById but keyed on the name: Nothing when no row matches, otherwise the
		''' first row only.
		''' </summary>
		Public Overrides Function LoadByName(name As String) As Model.Integration.AutomaticFileCreation
			Dim ObjectData As Model.Integration.AutomaticFileCreation
			Dim dr As AutomaticFileCreationLoadByName
			Try
				dr = New AutomaticFileCreationLoadByName(AutomaticFileCreationLoadByName_DR(name))
				If dr.Read() Then
					ObjectData = New Model.Integration.AutomaticFileCreation(DatabaseProvider)
					Me.FillProperties(ObjectData, dr)
					Return ObjectData
				End If
				Return Nothing
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try
		End Function

		''' <summary>
		''' Same mapping as the LoadById overload, including the enum cast and the path formatting;
		''' keep the two in step.
		''' </summary>
		Private Overloads Sub FillProperties(ObjectData As Model.Integration.AutomaticFileCreation, dr As AutomaticFileCreationLoadByName)
			ObjectData.AutomaticFileCreationId = dr.AutomaticFileCreationId
			ObjectData.Name = dr.Name
			ObjectData.FileTypeId = dr.FileTypeId
			ObjectData.FileTypeName = dr.FileTypeName
			ObjectData.RecordId = dr.RecordId
			ObjectData.NodeType = CType(dr.NodeType, Enums.NodeType)
			ObjectData.ArchiveStructure = dr.ArchiveStructure
			ObjectData.MetaFieldId = dr.MetaFieldId
			ObjectData.MetaFieldName = dr.MetaFieldName
			ObjectData.PathToRootFolder = Functions.String.PathToNode_DisplayAs(dr.PathToRootFolder, " > ")
			ObjectData.UserNames = dr.UserNames
			ObjectData.UserGroups = dr.UserGroups
			ObjectData.FileTypeHasPermission = dr.FileTypeHasPermission
			ObjectData.AfcHasPermission = dr.AfcHasPermission
		End Sub

		Private Function AutomaticFileCreationLoadByName_DR(name As String) As SqlDataReader
			Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim Command As New SqlCommand("AutomaticFileCreation_LoadByName", Connection)
			Command.CommandType = CommandType.StoredProcedure
			Command.Parameters.Add("@Name", SqlDbType.NVarChar, 100).Value = name
			Command.Parameters.Add("@UserId", SqlDbType.NVarChar).Value = DatabaseProvider.UserId
			Try
				Connection.Open()
				Return Command.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				Connection.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Reads every row the procedure returns into a new list; with no rows the result is an
		''' empty list, never Nothing. The list is returned only after the Finally has closed the
		''' reader, so a failure partway through propagates instead of returning a partial list.
		''' </summary>
		Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Integration.AutomaticFileCreation)
			Dim List As New GartaNiaObjectList(Of Model.Integration.AutomaticFileCreation)()
			Dim dr As AutomaticFileCreationLoadAll
			Dim ObjectData As Model.Integration.AutomaticFileCreation
			Try
				dr = New AutomaticFileCreationLoadAll(AutomaticFileCreationLoadAll_DR())
				Do While dr.Read()
					ObjectData = New Model.Integration.AutomaticFileCreation(DatabaseProvider)
					Me.FillProperties(ObjectData, dr)
					List.Add(ObjectData)
				Loop
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try
			' Reached only when the whole loop finished without an exception.
			Return List
		End Function


		Private Overloads Sub FillProperties(ObjectData As Model.Integration.AutomaticFileCreation, dr As AutomaticFileCreationLoadAll)
			ObjectData.AutomaticFileCreationId = dr.AutomaticFileCreationId
			ObjectData.Name = dr.Name
			ObjectData.FileTypeId = dr.FileTypeId
			ObjectData.FileTypeName = dr.FileTypeName
			ObjectData.RecordId = dr.RecordId
			ObjectData.NodeType = CType(dr.NodeType, Enums.NodeType)
			ObjectData.ArchiveStructure = dr.ArchiveStructure
			ObjectData.MetaFieldId = dr.MetaFieldId
			ObjectData.MetaFieldName = dr.MetaFieldName
			ObjectData.PathToRootFolder = Functions.String.PathToNode_DisplayAs(dr.PathToRootFolder, " > ")
			ObjectData.UserNames = dr.UserNames
			ObjectData.UserGroups = dr.UserGroups
			ObjectData.FileTypeHasPermission = dr.FileTypeHasPermission
			ObjectData.AfcHasPermission = dr.AfcHasPermission
		End Sub

		''' <summary>
		''' Here the parameter is added before CommandType is set. Both are read only when
		''' ExecuteReader runs, so the order does not matter.
		''' </summary>
		Private Function AutomaticFileCreationLoadAll_DR() As SqlDataReader
			Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim Command As New SqlCommand("AutomaticFileCreation_LoadAll", Connection)
			Command.Parameters.Add("@UserId", SqlDbType.NVarChar).Value = DatabaseProvider.UserId
			Command.CommandType = CommandType.StoredProcedure
			Try
				Connection.Open()
				Return Command.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				Connection.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Sends the editable fields to the save procedure and returns its RETURN value as an
		''' Integer, read from the ReturnValue parameter after ExecuteNonQuery. Display-only fields
		''' are not sent: FileTypeName, MetaFieldName, PathToRootFolder, UserNames, UserGroups and
		''' both permission flags. The connection is closed in the Finally whether or not the call
		''' succeeds.
		''' </summary>
		Public Overrides Function Save(AutomaticFileCreation As Model.Integration.AutomaticFileCreation) As Integer
			Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim Command As New SqlCommand("AutomaticFileCreation_Save", Connection)
			Try
				With Command.Parameters
					.Add("@AutomaticFileCreationId", SqlDbType.Int).Value = AutomaticFileCreation.AutomaticFileCreationId
					.Add("@Name", SqlDbType.NVarChar, 100).Value = AutomaticFileCreation.Name
					.Add("@FileTypeId", SqlDbType.Int).Value = AutomaticFileCreation.FileTypeId
					.Add("@RecordId", SqlDbType.Int).Value = AutomaticFileCreation.RecordId
					' The enum is sent as its underlying integer, the inverse of the cast in
					' FillProperties.
					.Add("@NodeType", SqlDbType.Int).Value = CType(AutomaticFileCreation.NodeType, Integer)
					.Add("@ArchiveStructure", SqlDbType.NVarChar, 255).Value = AutomaticFileCreation.ArchiveStructure
					.Add("@MetaFieldId", SqlDbType.Int).Value = AutomaticFileCreation.MetaFieldId
				End With
				' A ReturnValue parameter carries no input. SqlClient fills it with the
				' procedure's RETURN value once execution finishes, so it can only be read after
				' ExecuteNonQuery.
				Command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
				Command.CommandType = CommandType.StoredProcedure
				Connection.Open()
				Command.ExecuteNonQuery()
				Return CType(Command.Parameters("@ReturnId").Value, Integer)
			Finally
				Connection.Close()
			End Try
		End Function

		''' <summary>
		''' Deletes by id on a connection that is opened and closed within the call; nothing is
		''' returned to the caller.
		''' </summary>
		Public Overrides Sub Delete(automaticFileCreationId As Integer)
			Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim Command As New SqlCommand("AutomaticFileCreation_Delete", Connection)
			Try
				Command.Parameters.Add("@AutomaticFileCreationId", SqlDbType.Int).Value = automaticFileCreationId
				Command.CommandType = CommandType.StoredProcedure
				Connection.Open()
				Command.ExecuteNonQuery()
			Finally
				Connection.Close()
			End Try

		End Sub

		''' <summary>
		''' Returns the procedure's RETURN value converted to Boolean: 0 becomes False and any other
		''' number becomes True, so a return of 1 yields True. The record's own id is sent along
		''' with the name.
		''' </summary>
		Public Overrides Function CheckName(automaticFileCreationId As Integer, name As String) As Boolean
			Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim Command As New SqlCommand("AutomaticFileCreation_CheckName", Connection)
			Command.Parameters.Add("@AutomaticFileCreationId", SqlDbType.Int).Value = automaticFileCreationId
			Command.Parameters.Add("@Name", SqlDbType.NVarChar, 100).Value = name
			Command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
			Command.CommandType = CommandType.StoredProcedure
			Try
				Connection.Open()
				Command.ExecuteNonQuery()
			Finally
				Connection.Close()
			End Try
			' Reading the value after Close works because SqlClient stores it on the parameter
			' when ExecuteNonQuery completes; it does not depend on the connection staying open.
			' If execution threw, this line is never reached.
			Dim Result As Boolean = CType(Command.Parameters("@ReturnId").Value, Boolean)
			' Disposes the connection after its Finally has already closed it.
			Connection.Dispose()
			Return Result
		End Function


		Public Overrides Function InUse(iconId As Integer) As Boolean

		End Function


		Public Overrides Function FindOrCreateArchiveStructureHierarchy(automaticFileCreation As Model.Integration.AutomaticFileCreation) As Integer
			Throw New NotImplementedException("Please use instead this function Overloads function with other arguments")
		End Function

		''' <summary>
		''' Joins the node names with commas and sends them with the delimiter, record id, node type
		''' and user id. Returns the procedure's RETURN value as an Integer.
		''' </summary>
		Public Overrides Function FindOrCreateArchiveStructureHierarchy(nodeType As Enums.NodeType, recordId As Integer, listNodeNames As List(Of String)) As Integer
			' For the names A, B and C the loop builds "A,B,C,"; the trailing comma is removed
			' below.
			Dim allNodeNames As New StringBuilder
			For Each nodeName As String In listNodeNames
				allNodeNames.Append(nodeName & ",")
			Next

			' Shortening Length by one drops the final comma, giving "A,B,C". An empty list leaves
			' the builder empty, EndsWith is False, and an empty string is sent. A name that
			' contains a comma is sent unchanged inside the joined text.
			If allNodeNames.ToString.EndsWith(",") Then allNodeNames.Length -= 1

			Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim Command As New SqlCommand("AutomaticFileCreation_FindOrCreateArchiveStructureHierarchy", Connection)
			Try
				With Command.Parameters
					.Add("@RecordId", SqlDbType.Int).Value = recordId
					.Add("@NodeType", SqlDbType.Int).Value = CType(nodeType, Integer)
					' This must be the same character used to join the names above, or the joined
					' string and the delimiter no longer agree.
					.Add("@Delimiter", SqlDbType.Char).Value = ","c
					.Add("@NodeNames", SqlDbType.NVarChar).Value = allNodeNames.ToString
					.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
				End With
				Command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
				Command.CommandType = CommandType.StoredProcedure
				Connection.Open()
				Command.ExecuteNonQuery()
				Return CType(Command.Parameters("@ReturnId").Value, Integer)
			Finally
				Connection.Close()
			End Try

		End Function

#End Region

#Region "Stored Procedure Wrapper Classes"

		''' <summary>
		''' Wraps the reader of the LoadById procedure. Each field holds a column's ordinal, not its
		''' value. GetOrdinal fills the fields by column name, and each property passes its ordinal
		''' to the base class's GetInteger, GetString or GetBoolean.
		''' </summary>
		Private Class AutomaticFileCreationLoadById
			Inherits Provider.StoredProcedureWrapperBase

#Region "Constructors"

			Public Sub New(dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

#End Region

#Region "Fields"

			Private _AutomaticFileCreationId As Integer
			Private _Name As Integer
			Private _FileTypeId As Integer
			Private _FileTypeName As Integer
			Private _RecordId As Integer
			Private _NodeType As Integer
			Private _ArchiveStructure As Integer
			Private _MetaFieldId As Integer
			Private _MetaFieldName As Integer
			Private _PathToRootFolder As Integer
			Private _UserNames As Integer
			Private _UserGroups As Integer
			Private _FileTypeHasPermission As Integer
			Private _AfcHasPermission As Integer

#End Region

#Region "Methods"

			''' <summary>
			''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException when a name is not among
			''' the result columns, so all fourteen names here must be returned by the procedure.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_AutomaticFileCreationId = SQLDataReader.GetOrdinal("AutomaticFileCreationId")
				_Name = SQLDataReader.GetOrdinal("Name")
				_FileTypeId = SQLDataReader.GetOrdinal("FileTypeId")
				_FileTypeName = SQLDataReader.GetOrdinal("FileTypeName")
				_RecordId = SQLDataReader.GetOrdinal("RecordId")
				_NodeType = SQLDataReader.GetOrdinal("NodeType")
				_ArchiveStructure = SQLDataReader.GetOrdinal("ArchiveStructure")
				_MetaFieldId = SQLDataReader.GetOrdinal("MetaFieldId")
				_MetaFieldName = SQLDataReader.GetOrdinal("MetaFieldName")
				_PathToRootFolder = SQLDataReader.GetOrdinal("PathToRootFolder")
				_UserNames = SQLDataReader.GetOrdinal("UserNames")
				_UserGroups = SQLDataReader.GetOrdinal("UserGroups")
				_FileTypeHasPermission = SQLDataReader.GetOrdinal("FileTypeHasPermission")
				_AfcHasPermission = SQLDataReader.GetOrdinal("AfcHasPermission")
			End Sub

#End Region

#Region "Properties"

			Public ReadOnly Property AutomaticFileCreationId() As Integer
				Get
					Return GetInteger(_AutomaticFileCreationId)
				End Get
			End Property

			Public ReadOnly Property Name() As String
				Get
					Return GetString(_Name)
				End Get
			End Property

			Public ReadOnly Property FileTypeId() As Integer
				Get
					Return GetInteger(_FileTypeId)
				End Get
			End Property

			Public ReadOnly Property FileTypeName() As String
				Get
					Return GetString(_FileTypeName)
				End Get
			End Property

			Public ReadOnly Property RecordId() As Integer
				Get
					Return GetInteger(_RecordId)
				End Get
			End Property

			''' <summary>
			''' Returned as the raw integer; the conversion to NodeType happens in FillProperties.
			''' </summary>
			Public ReadOnly Property NodeType() As Integer
				Get
					Return GetInteger(_NodeType)
				End Get
			End Property

			Public ReadOnly Property ArchiveStructure() As String
				Get
					Return GetString(_ArchiveStructure)
				End Get
			End Property

			Public ReadOnly Property MetaFieldId() As Integer
				Get
					Return GetInteger(_MetaFieldId)
				End Get
			End Property

			Public ReadOnly Property MetaFieldName() As String
				Get
					Return GetString(_MetaFieldName)
				End Get
			End Property

			Public ReadOnly Property PathToRootFolder As String
				Get
					Return GetString(_PathToRootFolder)
				End Get
			End Property

			Public ReadOnly Property UserNames As String
				Get
					Return GetString(_UserNames)
				End Get
			End Property

			Public ReadOnly Property UserGroups As String
				Get
					Return GetString(_UserGroups)
				End Get
			End Property

			''' <summary>
			''' Read as Boolean, so the procedure's column must hold a type the base accessor can
			''' read as one.
			''' </summary>
			Public ReadOnly Property FileTypeHasPermission As Boolean
				Get
					Return GetBoolean(_FileTypeHasPermission)
				End Get
			End Property

			Public ReadOnly Property AfcHasPermission As Boolean
				Get
					Return GetBoolean(_AfcHasPermission)
				End Get
			End Property

#End Region

		End Class

		''' <summary>
		''' Same columns and accessors as the LoadById wrapper, bound to the LoadByName reader. A
		''' column rename must be made in all three wrappers.
		''' </summary>
		Private Class AutomaticFileCreationLoadByName
			Inherits Provider.StoredProcedureWrapperBase

#Region "Constructors"

			Public Sub New(dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

#End Region

#Region "Fields"

			Private _AutomaticFileCreationId As Integer
			Private _Name As Integer
			Private _FileTypeId As Integer
			Private _FileTypeName As Integer
			Private _RecordId As Integer
			Private _NodeType As Integer
			Private _ArchiveStructure As Integer
			Private _MetaFieldId As Integer
			Private _MetaFieldName As Integer
			Private _PathToRootFolder As Integer
			Private _UserNames As Integer
			Private _UserGroups As Integer
			Private _FileTypeHasPermission As Integer
			Private _AfcHasPermission As Integer

#End Region

#Region "Methods"

			''' <summary>
			''' Resolves the same fourteen column names; a name missing from this procedure's result
			''' throws when this runs.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_AutomaticFileCreationId = SQLDataReader.GetOrdinal("AutomaticFileCreationId")
				_Name = SQLDataReader.GetOrdinal("Name")
				_FileTypeId = SQLDataReader.GetOrdinal("FileTypeId")
				_FileTypeName = SQLDataReader.GetOrdinal("FileTypeName")
				_RecordId = SQLDataReader.GetOrdinal("RecordId")
				_NodeType = SQLDataReader.GetOrdinal("NodeType")
				_ArchiveStructure = SQLDataReader.GetOrdinal("ArchiveStructure")
				_MetaFieldId = SQLDataReader.GetOrdinal("MetaFieldId")
				_MetaFieldName = SQLDataReader.GetOrdinal("MetaFieldName")
				_PathToRootFolder = SQLDataReader.GetOrdinal("PathToRootFolder")
				_UserNames = SQLDataReader.GetOrdinal("UserNames")
				_UserGroups = SQLDataReader.GetOrdinal("UserGroups")
				_FileTypeHasPermission = SQLDataReader.GetOrdinal("FileTypeHasPermission")
				_AfcHasPermission = SQLDataReader.GetOrdinal("AfcHasPermission")
			End Sub

#End Region

#Region "Properties"

			Public ReadOnly Property AutomaticFileCreationId() As Integer
				Get
					Return GetInteger(_AutomaticFileCreationId)
				End Get
			End Property

			Public ReadOnly Property Name() As String
				Get
					Return GetString(_Name)
				End Get
			End Property

			Public ReadOnly Property FileTypeId() As Integer
				Get
					Return GetInteger(_FileTypeId)
				End Get
			End Property

			Public ReadOnly Property FileTypeName() As String
				Get
					Return GetString(_FileTypeName)
				End Get
			End Property

			Public ReadOnly Property RecordId() As Integer
				Get
					Return GetInteger(_RecordId)
				End Get
			End Property

			Public ReadOnly Property NodeType() As Integer
				Get
					Return GetInteger(_NodeType)
				End Get
			End Property

			Public ReadOnly Property ArchiveStructure() As String
				Get
					Return GetString(_ArchiveStructure)
				End Get
			End Property

			Public ReadOnly Property MetaFieldId() As Integer
				Get
					Return GetInteger(_MetaFieldId)
				End Get
			End Property

			Public ReadOnly Property MetaFieldName() As String
				Get
					Return GetString(_MetaFieldName)
				End Get
			End Property

			Public ReadOnly Property PathToRootFolder As String
				Get
					Return GetString(_PathToRootFolder)
				End Get
			End Property

			Public ReadOnly Property UserNames As String
				Get
					Return GetString(_UserNames)
				End Get
			End Property

			Public ReadOnly Property UserGroups As String
				Get
					Return GetString(_UserGroups)
				End Get
			End Property

			Public ReadOnly Property FileTypeHasPermission As Boolean
				Get
					Return GetBoolean(_FileTypeHasPermission)
				End Get
			End Property

			Public ReadOnly Property AfcHasPermission As Boolean
				Get
					Return GetBoolean(_AfcHasPermission)
				End Get
			End Property

#End Region

		End Class

		''' <summary>
		''' Wrapper for the LoadAll reader. Ordinals are per column, not per row, so the same values
		''' serve every row that Read advances to.
		''' </summary>
		Private Class AutomaticFileCreationLoadAll
			Inherits Provider.StoredProcedureWrapperBase

#Region "Constructors"

			Public Sub New(dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

#End Region

#Region "Fields"

			Private _AutomaticFileCreationId As Integer
			Private _Name As Integer
			Private _FileTypeId As Integer
			Private _FileTypeName As Integer
			Private _RecordId As Integer
			Private _NodeType As Integer
			Private _ArchiveStructure As Integer
			Private _MetaFieldId As Integer
			Private _MetaFieldName As Integer
			Private _PathToRootFolder As Integer
			Private _UserNames As Integer
			Private _UserGroups As Integer
			Private _FileTypeHasPermission As Integer
			Private _AfcHasPermission As Integer

#End Region

#Region "Methods"

			''' <summary>
			''' Resolves the same fourteen names as the other two wrappers, against the LoadAll
			''' result.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_AutomaticFileCreationId = SQLDataReader.GetOrdinal("AutomaticFileCreationId")
				_Name = SQLDataReader.GetOrdinal("Name")
				_FileTypeId = SQLDataReader.GetOrdinal("FileTypeId")
				_FileTypeName = SQLDataReader.GetOrdinal("FileTypeName")
				_RecordId = SQLDataReader.GetOrdinal("RecordId")
				_NodeType = SQLDataReader.GetOrdinal("NodeType")
				_ArchiveStructure = SQLDataReader.GetOrdinal("ArchiveStructure")
				_MetaFieldId = SQLDataReader.GetOrdinal("MetaFieldId")
				_MetaFieldName = SQLDataReader.GetOrdinal("MetaFieldName")
				_PathToRootFolder = SQLDataReader.GetOrdinal("PathToRootFolder")
				_UserNames = SQLDataReader.GetOrdinal("UserNames")
				_UserGroups = SQLDataReader.GetOrdinal("UserGroups")
				_FileTypeHasPermission = SQLDataReader.GetOrdinal("FileTypeHasPermission")
				_AfcHasPermission = SQLDataReader.GetOrdinal("AfcHasPermission")
			End Sub

#End Region

#Region "Properties"

			Public ReadOnly Property AutomaticFileCreationId() As Integer
				Get
					Return GetInteger(_AutomaticFileCreationId)
				End Get
			End Property

			Public ReadOnly Property Name() As String
				Get
					Return GetString(_Name)
				End Get
			End Property

			Public ReadOnly Property FileTypeId() As Integer
				Get
					Return GetInteger(_FileTypeId)
				End Get
			End Property

			Public ReadOnly Property FileTypeName() As String
				Get
					Return GetString(_FileTypeName)
				End Get
			End Property

			Public ReadOnly Property RecordId() As Integer
				Get
					Return GetInteger(_RecordId)
				End Get
			End Property

			Public ReadOnly Property NodeType() As Integer
				Get
					Return GetInteger(_NodeType)
				End Get
			End Property

			Public ReadOnly Property ArchiveStructure() As String
				Get
					Return GetString(_ArchiveStructure)
				End Get
			End Property

			Public ReadOnly Property MetaFieldId() As Integer
				Get
					Return GetInteger(_MetaFieldId)
				End Get
			End Property

			Public ReadOnly Property MetaFieldName() As String
				Get
					Return GetString(_MetaFieldName)
				End Get
			End Property

			Public ReadOnly Property PathToRootFolder As String
				Get
					Return GetString(_PathToRootFolder)
				End Get
			End Property

			Public ReadOnly Property UserNames As String
				Get
					Return GetString(_UserNames)
				End Get
			End Property

			Public ReadOnly Property UserGroups As String
				Get
					Return GetString(_UserGroups)
				End Get
			End Property

			Public ReadOnly Property FileTypeHasPermission As Boolean
				Get
					Return GetBoolean(_FileTypeHasPermission)
				End Get
			End Property

			Public ReadOnly Property AfcHasPermission As Boolean
				Get
					Return GetBoolean(_AfcHasPermission)
				End Get
			End Property

#End Region

		End Class
#End Region

	End Class
End Namespace
