' Implements the organizational-unit operations of the model provider against SQL Server. Each
' public method opens its own connection from the provider's connection string and calls one
' stored procedure by name. Reads go through private helpers that open a connection and return a
' SqlDataReader with CommandBehavior.CloseConnection. Each reader is wrapped in a nested
' StoredProcedureWrapperBase subclass that resolves column ordinals and exposes typed properties,
' and an overloaded FillProperties copies these into a Model.OrganizationalUnit. Writes and checks
' read back output or return-value parameters after execution, and display names, paths, labels
' and log entries come from other model classes through the same provider.
Imports System.ComponentModel
Imports GartaNia.Fundamentals.Enums
Imports GartaNiaDB
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
	''' <summary>
	''' Database-backed subclass of the provider-neutral OrganizationalUnit; the constructor hands
	''' the provider to the base, and every member here reads it back through Provider or
	''' DatabaseProvider.
	''' </summary>
	Public Class OrganizationalUnit : Inherits Model.Providers.OrganizationalUnit

		''' <summary>
		''' Only a Database.Provider is accepted, so the DatabaseProvider property can hand out
		''' Provider as that type.
		''' </summary>
		Public Sub New(ByVal provider As Database.Provider)
			MyBase.New(provider)
		End Sub

		''' <summary>
		''' Asks OU_CheckName whether name and extension are usable for this node under the given
		''' parent. It returns the procedure's return value and the proposed name joined by ChrW(1);
		''' for example, a return value of 0 and a candidate of "Report" give "0" &amp; ChrW(1)
		''' &amp; "Report". The same proposed name is also written to the ByRef candidateName.
		''' </summary>
		Public Overrides Function CheckName(ByVal organizationalUnitId As Integer, ByVal parentId As Integer, ByVal nodeType As NodeType, ByVal parentType As NodeType, name As String, extension As String, copyPrompt As String, ByRef candidateName As String, ByVal relativePath As String) As String

			' The procedure receives both types as mapped by OrganizationHierachy.FixOuItemType,
			' not as the caller passed them.
			nodeType = OrganizationHierachy.FixOuItemType(nodeType)
			parentType = OrganizationHierachy.FixOuItemType(parentType)

			Dim result As String = String.Empty

			Dim sqlConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
			Dim sqlCommand As SqlCommand = New SqlCommand("OU_CheckName", sqlConnection)

			Try

				sqlCommand.Parameters.Add("@Id", SqlDbType.Int).value = organizationalUnitId
				sqlCommand.Parameters.Add("@parentId", SqlDbType.Int).value = parentId
				sqlCommand.Parameters.Add("@type", SqlDbType.Int).value = nodeType
				sqlCommand.Parameters.Add("@parentType", SqlDbType.Int).value = parentType
				sqlCommand.Parameters.Add("@name", SqlDbType.NVarChar, 255).value = name
				sqlCommand.Parameters.Add("@extension", SqlDbType.NVarChar, 50).value = extension
				sqlCommand.Parameters.Add("@copyPrompt", SqlDbType.NVarChar, 255).value = copyPrompt
				sqlCommand.Parameters.Add("@userId", SqlDbType.NVarChar, 255).value = Provider.UserId
				' Output only, capped at 255 characters; its value can be read only after
				' ExecuteNonQuery has run.
				sqlCommand.Parameters.Add("@candidateName", SqlDbType.NVarChar, 255).Direction = ParameterDirection.Output
				' Receives the procedure's RETURN value, which becomes the first part of the
				' result string.
				sqlCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
				' No size is given, so SqlClient sizes the parameter from the value it is sent.
				sqlCommand.Parameters.Add("@relativePath", SqlDbType.NVarChar).Value = relativePath
				sqlCommand.CommandType = CommandType.StoredProcedure

				sqlConnection.Open()
				sqlCommand.ExecuteNonQuery()
				sqlConnection.Close()

				Dim candidateNameValue As Object = sqlCommand.Parameters.Item("@candidateName").Value
				' If the procedure left the output unset, it comes back as DBNull, which is not a
				' String, so candidateName becomes an empty string instead of failing the
				' assignment.
				If Not candidateNameValue Is Nothing AndAlso TypeOf (candidateNameValue) Is String Then
					candidateName = candidateNameValue
				Else
					candidateName = String.Empty
				End If

				' ChrW(1) separates the return code from the candidate name inside the single
				' returned string.
				result = CStr(sqlCommand.Parameters.Item("@ReturnId").Value) & ChrW(1) & candidateName
			Finally
				' Also closes the connection when Open or ExecuteNonQuery throws; calling Close on
				' a connection that is already closed has no effect.
				sqlConnection.Close()
			End Try
			If String.IsNullOrEmpty(candidateName) Then candidateName = String.Empty
			' A single Replace pass turns each pair of spaces into one, so "A  B" becomes "A B"
			' but "A   B" only becomes "A  B". This changes only the ByRef value, because result
			' was built before this line.
			candidateName = candidateName.Replace("  ", " ")
			Return result
		End Function

		''' <summary>
		''' Follows the same flow as CheckName but calls OU_CheckNameLikeInWindows. It sends the
		''' CheckNameActionType as an integer and a localized copy label instead of a copy prompt,
		''' and it leaves double spaces in candidateName as they are.
		''' </summary>
		Public Overrides Function CheckNameLikeInWindows(ByVal organizationalUnitId As Integer, ByVal parentId As Integer, ByVal nodeType As NodeType, ByVal parentType As NodeType, name As String, extension As String, ByRef candidateName As String, ByVal relativePath As String, checkNameAction As CheckNameActionType) As String
			nodeType = OrganizationHierachy.FixOuItemType(nodeType)
			parentType = OrganizationHierachy.FixOuItemType(parentType)

			Dim result As String = String.Empty

			Dim sqlConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
			Dim sqlCommand As SqlCommand = New SqlCommand("OU_CheckNameLikeInWindows", sqlConnection)

			Try

				sqlCommand.Parameters.Add("@Id", SqlDbType.Int).value = organizationalUnitId
				sqlCommand.Parameters.Add("@parentId", SqlDbType.Int).value = parentId
				sqlCommand.Parameters.Add("@type", SqlDbType.Int).value = nodeType
				sqlCommand.Parameters.Add("@parentType", SqlDbType.Int).value = parentType
				sqlCommand.Parameters.Add("@name", SqlDbType.NVarChar, 255).value = name
				sqlCommand.Parameters.Add("@extension", SqlDbType.NVarChar, 50).value = extension
				sqlCommand.Parameters.Add("@userId", SqlDbType.NVarChar, 255).value = Provider.UserId
				sqlCommand.Parameters.Add("@candidateName", SqlDbType.NVarChar, 255).Direction = ParameterDirection.Output
				sqlCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
				sqlCommand.Parameters.Add("@relativePath", SqlDbType.NVarChar).Value = relativePath
				sqlCommand.Parameters.Add("@CheckNameAction", SqlDbType.Int).value = CInt(checkNameAction)
				' Size -1 maps to nvarchar(max); the text is looked up on every call through
				' Label.GetLabel with the key "@OrgUnit_Copy".
				sqlCommand.Parameters.Add("@CopyLabel", SqlDbType.NVarChar, -1).Value = Label.GetLabel("@OrgUnit_Copy", DatabaseProvider)

				sqlCommand.CommandType = CommandType.StoredProcedure

				sqlConnection.Open()
				sqlCommand.ExecuteNonQuery()
				sqlConnection.Close()

				Dim candidateNameValue As Object = sqlCommand.Parameters.Item("@candidateName").Value
				If Not candidateNameValue Is Nothing AndAlso TypeOf (candidateNameValue) Is String Then
					candidateName = candidateNameValue
				Else
					candidateName = String.Empty
				End If

				result = CStr(sqlCommand.Parameters.Item("@ReturnId").Value) & ChrW(1) & candidateName
			Finally
				sqlConnection.Close()
			End Try
			If String.IsNullOrEmpty(candidateName) Then candidateName = String.Empty
			Return result

		End Function

		''' <summary>
		''' Returns the RETURN value of the indexing-check procedure for one record of one table,
		''' converted implicitly to Boolean by Visual Basic rules, so a numeric 0 gives False.
		''' </summary>
		Public Overrides Function IsNeedsIndexing(ByVal tableId As Integer, ByVal recordId As Integer) As Boolean
			Dim result As String = String.Empty
			Dim sqlConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
			Dim sqlCommand As SqlCommand = New SqlCommand("dtSearch_NeedsIndexingIsNeedsIndexing", sqlConnection)

			Try

				sqlCommand.Parameters.Add("@TableId", SqlDbType.Int).value = tableId
				sqlCommand.Parameters.Add("@RecordId", SqlDbType.Int).value = recordId
				sqlCommand.Parameters.Add("@IsNeedsIndexing", SqlDbType.Bit).Direction = ParameterDirection.ReturnValue
				sqlCommand.CommandType = CommandType.StoredProcedure

				sqlConnection.Open()

				sqlCommand.ExecuteNonQuery()

				sqlConnection.Close()
			Finally
				sqlConnection.Close()
			End Try

			' Read after Finally has closed the connection; return-value parameters keep their
			' values on the command once execution has finished.
			Return sqlCommand.Parameters.Item("@IsNeedsIndexing").Value

		End Function

		''' <summary>
		''' Runs OrganizationUnit_CreateRoot and returns its RETURN value as Integer. The Return
		''' inside Try still runs Finally, so the connection is closed after the value has been
		''' read.
		''' </summary>
		Public Overrides Function CreateRoot() As Integer

			Dim sqlConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
			Dim sqlCommand As SqlCommand = New SqlCommand("OrganizationUnit_CreateRoot", sqlConnection)

			sqlCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
			sqlCommand.CommandType = CommandType.StoredProcedure

			Try
				sqlConnection.Open()
				sqlCommand.ExecuteNonQuery()
				Return sqlCommand.Parameters.Item("@ReturnId").Value

			Finally
				sqlConnection.Close()
			End Try
		End Function

		''' <summary>
		''' Turns each OU_SearchByTitle row into a new OrganizationalUnit. When no row matches, the
		''' list is empty rather than Nothing.
		''' </summary>
		Public Overrides Function SearchByTitle(ByVal searchString As String) As GartaNiaObjectList(Of Model.OrganizationalUnit)
			Dim resultList As New GartaNiaObjectList(Of Model.OrganizationalUnit)()

			Dim resultObject As Model.OrganizationalUnit
			Dim dr As SearchByTitleDR
			Try
				' If SearchByTitle_DR throws before the wrapper exists, dr stays Nothing, and the
				' check in Finally covers that case.
				dr = New SearchByTitleDR(SearchByTitle_DR(searchString))
				Do While dr.Read()
					' Objects here come from Model.OrganizationalUnit.Create, whereas LoadById,
					' LoadRoot and LoadLevel call the constructor directly.
					resultObject = Model.OrganizationalUnit.Create(Me.DatabaseProvider)
					FillProperties(resultObject, dr)
					resultList.Add(resultObject)
				Loop
			Finally
				If Not dr Is Nothing Then
					' Closing the reader also closes its connection, because it was opened with
					' CommandBehavior.CloseConnection.
					dr.Close() ' close reader
				End If
			End Try

			Return resultList

		End Function

		''' <summary>
		''' Maps a search row. For each row it makes two UserInformation.LoadById calls and one
		''' PathElement.GetPathString call, so the cost grows with the number of hits.
		''' TreeNodeFontString and the permission-root properties stay unset.
		''' </summary>
		Private Sub FillProperties(ByVal objectData As Model.OrganizationalUnit, ByVal dr As SearchByTitleDR)

			objectData.OrganizationalUnitId = dr.OUID
			objectData.Guid = dr.GUID
			objectData.Name = dr.Name
			objectData.Description = dr.Description
			objectData.Sort = dr.Sort
			objectData.Created = dr.Created
			objectData.CreatedBy = dr.CreatedBy
			objectData.CreatedBy_Name = dr.CreatedBy_Name
			' The display name is not a column of the row; it comes from UserInformation.LoadById,
			' given both the user id and the name read from the row.
			objectData.CreatedBy_DisplayName = Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
			objectData.LastEdited = dr.LastEdited
			objectData.LastEditedBy = dr.LastEditedBy
			objectData.LastEditedBy_Name = dr.LastEditedBy_Name
			objectData.LastEditedBy_DisplayName = Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
			objectData.ColumnView = dr.ColumnView
			'TreeNodeFont XML nicht uebergeben
			objectData.ParentId = dr.RefOUID
			' The path is built separately for each hit from its OUID, not read from the result
			' set.
			objectData.Path = Model.PathElement.GetPathString(DatabaseProvider, dr.OUID, NodeType.OrganizationalUnit, False, False)

		End Sub

		''' <summary>
		''' Opens the connection and returns a live reader. The caller owns the reader and must
		''' close it, and closing it also releases the connection through CloseConnection.
		''' </summary>
		Private Function SearchByTitle_DR(ByVal searchString As String) As SqlDataReader

			Dim sqlConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
			Dim sqlCommand As SqlCommand = New SqlCommand("OU_SearchByTitle", sqlConnection)
			sqlCommand.Parameters.Add("@UserId", SqlDbType.Int).value = DatabaseProvider.UserId
			sqlCommand.Parameters.Add("@SearchText", SqlDbType.NVarChar, 255).value = searchString
			sqlCommand.CommandType = CommandType.StoredProcedure

			sqlConnection.Open()

			Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)

		End Function

		''' <summary>
		''' Throws Exceptions.ObjectIsUsed when InUse reports dependencies, and otherwise runs
		''' OU_DeleteById. The check and the delete use separate connections and no shared
		''' transaction.
		''' </summary>
		Public Overrides Sub Delete(ByVal organizationalUnitId As Integer)

			If InUse(organizationalUnitId) Then Throw New Exceptions.ObjectIsUsed
			Dim sqlConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
			Dim sqlCommand As SqlCommand = New SqlCommand("OU_DeleteById", sqlConnection)
			sqlCommand.Parameters.Add("@Id", SqlDbType.Int).value = organizationalUnitId
			sqlCommand.CommandType = CommandType.StoredProcedure

			Try
				sqlConnection.Open()
				sqlCommand.ExecuteNonQuery()
			Finally
				sqlConnection.Close()
			End Try

		End Sub

		''' <summary>
		''' Exposes Provider typed as Database.Provider, for the database-specific members used
		''' here, such as ConnectionString.
		''' </summary>
		Private ReadOnly Property DatabaseProvider As Database.Provider
			Get
				Return Provider
			End Get
		End Property
		''' <summary>
		''' Used by LoadRoot; it copies identity, audit and permission-root fields, but leaves Guid,
		''' Sort, ParentId and TreeNodeFontString unset.
		''' </summary>
		Private Sub FillProperties(ByVal ObjectData As Model.OrganizationalUnit, ByVal dr As OrganizationHierachy_LoadOUsByParent)

			ObjectData.OrganizationalUnitId = dr.OUID
			ObjectData.Name = dr.Name
			ObjectData.Description = dr.Description
			ObjectData.Created = dr.Created
			ObjectData.CreatedBy = dr.CreatedBy
			ObjectData.CreatedBy_Name = dr.CreatedBy_Name
			ObjectData.CreatedBy_DisplayName = Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
			ObjectData.LastEdited = dr.LastEdited
			ObjectData.LastEditedBy = dr.LastEditedBy
			ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
			ObjectData.LastEditedBy_DisplayName = Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
			ObjectData.ColumnView = dr.ColumnView
			ObjectData.PermissionRootRecordId = dr.PermissionRootRecordId
			ObjectData.PermissionRootTableId = dr.PermissionRootTableId
			ObjectData.PermissionsDisconnected = dr.PermissionsDisconnected

		End Sub

		''' <summary>
		''' The fullest mapping, used by LoadById: it covers every column the OU_SelectById wrapper
		''' exposes, including the parent, the tree-node font string and the three permission-root
		''' fields.
		''' </summary>
		Private Sub FillProperties(ByVal ObjectData As Model.OrganizationalUnit, ByVal dr As OrganizationalUnitLoadById)

			ObjectData.OrganizationalUnitId = dr.OUID
			ObjectData.Guid = dr.GUID
			ObjectData.Name = dr.Name
			ObjectData.Description = dr.Description
			ObjectData.Sort = dr.Sort
			ObjectData.Created = dr.Created
			ObjectData.CreatedBy = dr.CreatedBy
			ObjectData.CreatedBy_Name = dr.CreatedBy_Name
			ObjectData.CreatedBy_DisplayName = Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
			ObjectData.LastEdited = dr.LastEdited
			ObjectData.LastEditedBy = dr.LastEditedBy
			ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
			ObjectData.LastEditedBy_DisplayName = Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
			ObjectData.ColumnView = dr.ColumnView
			ObjectData.ParentId = dr.RefOUID
			ObjectData.TreeNodeFontString = dr.TreeNodeFont
			ObjectData.PermissionRootRecordId = dr.PermissionRootRecordId
			ObjectData.PermissionRootTableId = dr.PermissionRootTableId
			ObjectData.PermissionsDisconnected = dr.PermissionsDisconnected

		End Sub

		''' <summary>
		''' Returns the RETURN value of OU_CheckDependence converted to Boolean, so 0 means not in
		''' use and any other number means in use; Delete throws on True.
		''' </summary>
		Public Overrides Function InUse(organizationalUnitId As Integer) As Boolean

			Dim sqlConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
			Dim sqlCommand As SqlCommand = New SqlCommand("OU_CheckDependence", sqlConnection)
			Try
				sqlCommand.Parameters.Add("@OUId", SqlDbType.Int).value = organizationalUnitId
				sqlCommand.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
				sqlCommand.CommandType = CommandType.StoredProcedure
				sqlConnection.Open()
				sqlCommand.ExecuteNonQuery()
			Finally
				sqlConnection.Close()
			End Try

			Return sqlCommand.Parameters.Item("@ReturnResult").Value

		End Function


		Public Overrides Function LoadById(ByVal organizationalUnitId As Integer, logAction As Boolean) As Model.OrganizationalUnit

			Dim result As Model.OrganizationalUnit
			Dim dr As OrganizationalUnitLoadById

			Try
				dr = New OrganizationalUnitLoadById(OrganizationalUnitLoadById_DR(organizationalUnitId))
				' Only the first row is used; when OU_SelectById returns no row, result is never
				' assigned and the function returns Nothing.
				If dr.Read() Then
					result = New Model.OrganizationalUnit(DatabaseProvider)
					FillProperties(result, dr)
				End If
			Finally
				If Not dr Is Nothing Then
					dr.Close() ' close reader
				End If
			End Try

			Return result

		End Function

		''' <summary>
		''' Treats the first unit returned under parent 0, with parent type OrganizationalUnit, as
		''' the root; it returns Nothing when no row comes back.
		''' </summary>
		Public Overrides Function LoadRoot() As Model.OrganizationalUnit

			Dim result As Model.OrganizationalUnit
			Dim dr As OrganizationHierachy_LoadOUsByParent

			Try
				dr = New OrganizationHierachy_LoadOUsByParent(OrganizationHierachy_LoadOUsByParent_DR(0, NodeType.OrganizationalUnit))
				If dr.Read() Then
					result = New Model.OrganizationalUnit(DatabaseProvider)
					FillProperties(result, dr)
				End If
			Finally
				If Not dr Is Nothing Then
					dr.Close() ' close reader
				End If
			End Try

			Return result

		End Function

		''' <summary>
		''' Moves a unit under moveToId and logs the move. The old path must be read before OU_Move
		''' runs, otherwise the log could show only the new location.
		''' </summary>
		Public Overrides Sub Move(ByVal organizationalUnitId As Integer, ByVal moveToId As Integer, Optional ByVal logEntryData As String = "")

			Dim path As String = Model.PathElement.GetPathString(DatabaseProvider, organizationalUnitId, NodeType.OrganizationalUnit, False, False)

			Dim sqlConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionStringWithDecupleTimeOut)
			Dim sqlCommand As SqlCommand = New SqlCommand("OU_Move", sqlConnection)
			' This command timeout is 600 seconds (ten minutes), and the connection string with
			' the longer timeout is used for the connection itself.
			sqlCommand.CommandTimeout = 600
			sqlCommand.Parameters.Add("@OUId", SqlDbType.Int).value = organizationalUnitId
			sqlCommand.Parameters.Add("@Move2OuId", SqlDbType.Int).value = moveToId
			sqlCommand.CommandType = CommandType.StoredProcedure

			Try
				sqlConnection.Open()
				sqlCommand.ExecuteNonQuery()
			Finally
				sqlConnection.Close()
			End Try

			' Reached only when OU_Move succeeded; an exception from the move skips the usage list
			' and the log entry.
			Model.UsageLists.MostRecentlyUsedBaseItem.LogMoveUsage(DatabaseProvider, NodeType.OrganizationalUnit, moveToId)

			Dim pathNew As String = Model.PathElement.GetPathString(DatabaseProvider, organizationalUnitId, NodeType.OrganizationalUnit, False, False)

			' With no caller data, a complete move log string is built from both paths. Otherwise
			' a "Location" entry holding the old and new path is appended to the text the caller
			' passed.
			If logEntryData = "" Then
				logEntryData = File.GetMoveLogString(path, pathNew, DatabaseProvider, "")
			Else
				logEntryData += Model.Log.LogEntry.GetLogEntryDataString("Location", path, pathNew)
			End If

			Model.Log.LogEntry.Log(DatabaseProvider, organizationalUnitId, TableId.OrganizationalUnit, DatabaseProvider.UserId, Model.Log.LogEntry.ActionType.Move, "",
			                                logEntryData, 0)

		End Sub

		Public Overrides Function Save(ByVal organizationalUnit As Model.OrganizationalUnit) As Integer

			Dim sqlConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
			Dim sqlCommand As SqlCommand = New SqlCommand("OU_Save", sqlConnection)
			Dim retVal As Integer = 0

			Try

				With sqlCommand.Parameters
					.Add("@Id", SqlDbType.Int).value = organizationalUnit.OrganizationalUnitId
					.Add("@Name", SqlDbType.NVarChar, 255).value = organizationalUnit.Name
					.Add("@Description", SqlDbType.NVarChar, 255).value = organizationalUnit.Description
					.Add("@ParentId", SqlDbType.Int).value = organizationalUnit.ParentId
					' Sent as Float, matching the Double Sort that the wrappers read back.
					.Add("@Sort", SqlDbType.Float).value = organizationalUnit.Sort
					.Add("@UserId", SqlDbType.Int).value = DatabaseProvider.UserId
					.Add("@CreatedBy", SqlDbType.Int).value = DatabaseProvider.UserId
					.Add("@LastEditedBy", SqlDbType.Int).value = DatabaseProvider.UserId
					.Add("@ColumnView", SqlDbType.Int).value = organizationalUnit.ColumnView
					' Sent as the SQL xml type, so the server parses the string as XML.
					.Add("@TreeNodeFont", SqlDbType.Xml).value = organizationalUnit.TreeNodeFontString
					.Add("@ApplicationName", SqlDbType.NVarChar, 255).value = organizationalUnit.ApplicationName
					.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
				End With

				sqlCommand.CommandType = CommandType.StoredProcedure

				sqlConnection.Open()
				sqlCommand.ExecuteNonQuery()
				sqlConnection.Close()

				retVal = sqlCommand.Parameters.Item("@ReturnId").Value

			Finally
				sqlConnection.Close()
			End Try

			Return retVal

		End Function

		''' <summary>
		''' Same ownership rule as SearchByTitle_DR: the returned reader carries the open connection
		''' and closes it when it is closed.
		''' </summary>
		Private Function OrganizationalUnitLoadById_DR(ByVal id As Integer) As SqlDataReader

			Dim sqlConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
			Dim sqlCommand As SqlCommand = New SqlCommand("OU_SelectById", sqlConnection)
			sqlCommand.Parameters.Add("@Id", SqlDbType.Int).value = id
			sqlCommand.CommandType = CommandType.StoredProcedure

			sqlConnection.Open()

			Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)

		End Function

		''' <summary>
		''' Used only by LoadRoot here; it sends the parent id and type together with the current
		''' user id.
		''' </summary>
		Private Function OrganizationHierachy_LoadOUsByParent_DR(ByVal parentId As Integer, ByVal parentType As NodeType) As SqlDataReader

			Dim sqlConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
			Dim sqlCommand As SqlCommand = New SqlCommand("OrganizationHierachy_LoadOUsByParent", sqlConnection)

			sqlCommand.Parameters.Add("@parentId", SqlDbType.Int).value = parentId
			sqlCommand.Parameters.Add("@parentType", SqlDbType.Int).value = parentType
			sqlCommand.Parameters.Add("@userId", SqlDbType.Int).value = DatabaseProvider.UserId
			sqlCommand.CommandType = CommandType.StoredProcedure

			sqlConnection.Open()

			Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)

		End Function

		Public Overrides Function CreateLinkToDNO(ByVal OUId As Integer, ByVal action As TypeDNOShortcutAction) As String

		End Function

		Public Overrides Function LoadLevel(ByVal ParentId As Integer, useDefaultsorting As Boolean) As GartaNiaObjectList(Of Model.OrganizationalUnit)
			Dim result As New GartaNiaObjectList(Of Model.OrganizationalUnit)

			Dim resultObject As Model.OrganizationalUnit
			Dim dr As OrganizationalUnitLoadLevel
			Try
				dr = New OrganizationalUnitLoadLevel(OrganizationalUnitLoadLevel_DR(ParentId, useDefaultsorting))
				Do While dr.Read()
					resultObject = New Model.OrganizationalUnit(DatabaseProvider)
					FillProperties(resultObject, dr)
					result.Add(resultObject)
				Loop
			Finally
				If Not dr Is Nothing Then
					dr.Close() ' close reader
				End If
			End Try

			' For example, Sorting values 0, 0, 0 lead to a sort by Name, while 0, 2, 1 with
			' useDefaultsorting False keep the row order as returned.
			If result.Where(Function(x) x.Sorting > 0).Count = 0 Or useDefaultsorting Then
				result.Sort("Name", ListSortDirection.Ascending)
			End If

			For Each item As Model.OrganizationalUnit In result
				' This runs after sorting, so units without permission were placed by their real
				' names before those names were masked.
				If Not item.HasPermission Then item.Name = Label.GetLabel("@Sign_NoPermission", DatabaseProvider)
			Next

			Return result
		End Function

		''' <summary>
		''' Copies only id, parent, permission flag, name and sorting; every other property keeps
		''' its default.
		''' </summary>
		Private Sub FillProperties(ByRef objectData As Model.OrganizationalUnit, ByVal dr As OrganizationalUnitLoadLevel)
			With objectData
				.OrganizationalUnitId = dr.OUId
				.ParentId = dr.RefOUId
				.HasPermission = dr.HasPermission
				.Name = dr.Name
				.Sorting = dr.Sorting
			End With
		End Sub


		''' <summary>
		''' useDefaultSorting goes to the procedure as a Bit and is also checked again by
		''' LoadLevel's own sort rule.
		''' </summary>
		Private Function OrganizationalUnitLoadLevel_DR(parentId As Integer, useDefaultSorting As Boolean) As SqlDataReader
			Dim sqlConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
			Dim sqlCommand As SqlCommand = New SqlCommand("OU_LoadLevel", sqlConnection)
			sqlCommand.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
			sqlCommand.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
			sqlCommand.Parameters.Add("@useDefaultSorting", SqlDbType.Bit).value = useDefaultSorting
			sqlCommand.CommandType = CommandType.StoredProcedure
			sqlConnection.Open()
			Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
		End Function

		Public Overrides Function SaveSorting(ByVal items As GartaNiaObjectList(Of Model.OrganizationalUnit)) As Boolean
			Dim sqlConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
			Dim sqlCommand As SqlCommand = New SqlCommand("OU_SaveSorting", sqlConnection)

			Try
				For Each item As Model.OrganizationalUnit In items
					sqlCommand.Parameters.Clear()
					With sqlCommand.Parameters
						.Add("@Id", SqlDbType.Int).value = item.OrganizationalUnitId
						.Add("@Sorting", SqlDbType.Int).value = item.Sorting
					End With
					sqlCommand.CommandType = CommandType.StoredProcedure
					' Opens only while Closed, so the connection opened for the first item is
					' reused for all later ones.
					If sqlConnection.State = ConnectionState.Closed Then sqlConnection.Open()
					sqlCommand.ExecuteNonQuery()
				Next
			Finally
				sqlConnection.Close()
			End Try

			Return True
		End Function

		''' <summary>
		''' Returns the RETURN value of OU_IsParentDiscarded for this id and node type, converted to
		''' Boolean, with 0 giving False.
		''' </summary>
		Public Overrides Function IsParentDiscarded(id As Integer, nodeType As NodeType) As Boolean
			Dim sqlConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
			Dim sqlCommand As SqlCommand = New SqlCommand("OU_IsParentDiscarded", sqlConnection)

			Try
				sqlCommand.Parameters.Add("@Id", SqlDbType.Int).Value = id
				sqlCommand.Parameters.Add("@NodeType", SqlDbType.Int).Value = CInt(nodeType)
				sqlCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = Provider.UserId
				sqlCommand.Parameters.Add("@ReturnValue", SqlDbType.Bit).Direction = ParameterDirection.ReturnValue
				sqlCommand.CommandType = CommandType.StoredProcedure
				sqlConnection.Open()
				sqlCommand.ExecuteNonQuery()
			Finally
				sqlConnection.Close()
			End Try

			Return sqlCommand.Parameters.Item("@ReturnValue").Value
		End Function

		''' <summary>
		''' Typed view over an OU_SearchByTitle reader. GetOrdinal stores each column's position
		''' once so that the properties read by index. Every name listed must exist in the result
		''' set, because SqlDataReader.GetOrdinal throws for an unknown column.
		''' </summary>
		Private Class SearchByTitleDR : Inherits Database.Provider.StoredProcedureWrapperBase
			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Private _OUID As Integer
			Private _RefOUID As Integer
			Private _Name As Integer
			Private _Description As Integer
			Private _Sort As Integer
			Private _GUID As Integer
			Private _Created As Integer
			Private _CreatedBy As Integer
			Private _CreatedBy_Name As Integer
			Private _LastEdited As Integer
			Private _LastEditedBy As Integer
			Private _LastEditedBy_Name As Integer
			Private _ColumnView As Integer
			Private _id As Integer

			Protected Overrides Sub GetOrdinal()
				_OUID = SQLDataReader.GetOrdinal("OUID")
				_RefOUID = SQLDataReader.GetOrdinal("RefOUID")
				_Name = SQLDataReader.GetOrdinal("Name")
				_Description = SQLDataReader.GetOrdinal("Description")
				_Sort = SQLDataReader.GetOrdinal("Sort")
				_GUID = SQLDataReader.GetOrdinal("GUID")
				_Created = SQLDataReader.GetOrdinal("Created")
				_CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
				_CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
				_LastEdited = SQLDataReader.GetOrdinal("LastEdited")
				_LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
				_LastEditedBy_Name = SQLDataReader.GetOrdinal("LastEditedBy_Name")
				_ColumnView = SQLDataReader.GetOrdinal("ColumnView")
				_id = SQLDataReader.GetOrdinal("id")
			End Sub

			Public ReadOnly Property OUID() As Integer
				Get
					Return GetInteger(_OUID)
				End Get
			End Property
			Public ReadOnly Property RefOUID() As Integer
				Get
					Return GetInteger(_RefOUID)
				End Get
			End Property
			Public ReadOnly Property Name() As String
				Get
					Return GetString(_Name)
				End Get
			End Property
			Public ReadOnly Property Description() As String
				Get
					Return GetString(_Description)
				End Get
			End Property
			Public ReadOnly Property Sort() As Double
				Get
					Return GetDouble(_Sort)
				End Get
			End Property
			Public ReadOnly Property GUID() As String
				Get
					' Read through the raw reader and ToString rather than a typed getter, so a
					' uniqueidentifier arrives in its standard text form.
					Return SQLDataReader(_GUID).ToString
				End Get
			End Property
			Public ReadOnly Property Created() As Date
				Get
					Return GetDateTime(_Created)
				End Get
			End Property
			Public ReadOnly Property CreatedBy() As Integer
				Get
					Return GetInteger(_CreatedBy)
				End Get
			End Property
			Public ReadOnly Property CreatedBy_Name() As String
				Get
					Return GetString(_CreatedBy_Name)
				End Get
			End Property
			Public ReadOnly Property LastEdited() As Date
				Get
					Return GetDateTime(_LastEdited)
				End Get
			End Property
			Public ReadOnly Property LastEditedBy() As Integer
				Get
					Return GetInteger(_LastEditedBy)
				End Get
			End Property
			Public ReadOnly Property LastEditedBy_Name() As String
				Get
					Return GetString(_LastEditedBy_Name)
				End Get
			End Property
			Public ReadOnly Property ColumnView() As Integer
				Get
					Return GetInteger(_ColumnView)
				End Get
			End Property
			Public ReadOnly Property id() As Integer
				Get
					Return GetInteger(_id)
				End Get
			End Property

		End Class

		''' <summary>
		''' Typed view over OU_SelectById rows. It reads the same columns as the search wrapper
		''' except id, and adds TreeNodeFont and the three permission-root columns.
		''' </summary>
		Private Class OrganizationalUnitLoadById : Inherits Database.Provider.StoredProcedureWrapperBase
			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Private _OUID As Integer
			Private _RefOUID As Integer
			Private _Name As Integer
			Private _Description As Integer
			Private _Sort As Integer
			Private _GUID As Integer
			Private _Created As Integer
			Private _CreatedBy As Integer
			Private _CreatedBy_Name As Integer
			Private _LastEdited As Integer
			Private _LastEditedBy As Integer
			Private _LastEditedBy_Name As Integer
			Private _ColumnView As Integer
			Private _TreeNodeFont As Integer
			Private _PermissionRootRecordId As Integer
			Private _PermissionRootTableId As Integer
			Private _PermissionsDisconnected As Integer


			Protected Overrides Sub GetOrdinal()
				_OUID = SQLDataReader.GetOrdinal("OUID")
				_RefOUID = SQLDataReader.GetOrdinal("RefOUID")
				_Name = SQLDataReader.GetOrdinal("Name")
				_Description = SQLDataReader.GetOrdinal("Description")
				_Sort = SQLDataReader.GetOrdinal("Sort")
				_GUID = SQLDataReader.GetOrdinal("GUID")
				_Created = SQLDataReader.GetOrdinal("Created")
				_CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
				_CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
				_LastEdited = SQLDataReader.GetOrdinal("LastEdited")
				_LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
				_LastEditedBy_Name = SQLDataReader.GetOrdinal("LastEditedBy_Name")
				_ColumnView = SQLDataReader.GetOrdinal("ColumnView")
				_TreeNodeFont = SQLDataReader.GetOrdinal("TreeNodeFont")
				_PermissionRootRecordId = SQLDataReader.GetOrdinal("PermissionRootRecordId")
				_PermissionRootTableId = SQLDataReader.GetOrdinal("PermissionRootTableId")
				_PermissionsDisconnected = SQLDataReader.GetOrdinal("PermissionsDisconnected")

			End Sub


			Public ReadOnly Property OUID() As Integer
				Get
					Return GetInteger(_OUID)
				End Get
			End Property

			Public ReadOnly Property RefOUID() As Integer
				Get
					Return GetInteger(_RefOUID)
				End Get
			End Property

			Public ReadOnly Property Name() As String
				Get
					Return GetString(_Name)
				End Get
			End Property

			Public ReadOnly Property Description() As String
				Get
					Return GetString(_Description)
				End Get
			End Property

			Public ReadOnly Property Sort() As Double
				Get
					Return GetDouble(_Sort)
				End Get
			End Property

			Public ReadOnly Property GUID() As String
				Get
					Return SQLDataReader(_GUID).ToString
				End Get
			End Property

			Public ReadOnly Property Created() As Date
				Get
					Return GetDateTime(_Created)
				End Get
			End Property

			Public ReadOnly Property CreatedBy() As Integer
				Get
					Return GetInteger(_CreatedBy)
				End Get
			End Property

			Public ReadOnly Property CreatedBy_Name() As String
				Get
					Return GetString(_CreatedBy_Name)
				End Get
			End Property

			Public ReadOnly Property LastEdited() As Date
				Get
					Return GetDateTime(_LastEdited)
				End Get
			End Property

			Public ReadOnly Property LastEditedBy() As Integer
				Get
					Return GetInteger(_LastEditedBy)
				End Get
			End Property

			Public ReadOnly Property LastEditedBy_Name() As String
				Get
					Return GetString(_LastEditedBy_Name)
				End Get
			End Property

			Public ReadOnly Property ColumnView() As Integer
				Get
					Return GetInteger(_ColumnView)
				End Get
			End Property

			Public ReadOnly Property TreeNodeFont() As String
				Get
					Return GetString(_TreeNodeFont)
				End Get
			End Property

			Public ReadOnly Property PermissionRootRecordId() As Integer
				Get
					Return GetInteger(_PermissionRootRecordId)
				End Get
			End Property

			Public ReadOnly Property PermissionRootTableId() As TableId
				Get
					' The column is read as Integer and converted to the TableId enum on return.
					Return GetInteger(_PermissionRootTableId)
				End Get
			End Property

			Public ReadOnly Property PermissionsDisconnected() As Boolean
				Get
					Return GetBoolean(_PermissionsDisconnected)
				End Get
			End Property

		End Class

		''' <summary>
		''' Typed view over OrganizationHierachy_LoadOUsByParent rows. It reads no Sort, GUID or
		''' TreeNodeFont columns, which is why the matching FillProperties leaves those properties
		''' unset.
		''' </summary>
		Private Class OrganizationHierachy_LoadOUsByParent : Inherits Database.Provider.StoredProcedureWrapperBase
			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Private _OUID As Integer
			Private _RefOUID As Integer
			Private _Name As Integer
			Private _Description As Integer
			Private _Created As Integer
			Private _CreatedBy As Integer
			Private _CreatedBy_Name As Integer
			Private _LastEdited As Integer
			Private _LastEditedBy As Integer
			Private _LastEditedBy_Name As Integer
			Private _ColumnView As Integer
			Private _PermissionRootRecordId As Integer
			Private _PermissionRootTableId As Integer
			Private _PermissionsDisconnected As Integer

			Protected Overrides Sub GetOrdinal()
				_OUID = SQLDataReader.GetOrdinal("OUID")
				_RefOUID = SQLDataReader.GetOrdinal("RefOUID")
				_Name = SQLDataReader.GetOrdinal("Name")
				_Description = SQLDataReader.GetOrdinal("Description")
				_Created = SQLDataReader.GetOrdinal("Created")
				_CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
				_CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
				_LastEdited = SQLDataReader.GetOrdinal("LastEdited")
				_LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
				_LastEditedBy_Name = SQLDataReader.GetOrdinal("LastEditedBy_Name")
				_ColumnView = SQLDataReader.GetOrdinal("ColumnView")
				_PermissionRootRecordId = SQLDataReader.GetOrdinal("PermissionRootRecordId")
				_PermissionRootTableId = SQLDataReader.GetOrdinal("PermissionRootTableId")
				_PermissionsDisconnected = SQLDataReader.GetOrdinal("PermissionsDisconnected")

			End Sub

			Public ReadOnly Property OUID() As Integer
				Get
					Return GetInteger(_OUID)
				End Get
			End Property

			Public ReadOnly Property RefOUID() As Integer
				Get
					Return GetInteger(_RefOUID)
				End Get
			End Property

			Public ReadOnly Property Name() As String
				Get
					Return GetString(_Name)
				End Get
			End Property

			Public ReadOnly Property Description() As String
				Get
					Return GetString(_Description)
				End Get
			End Property

			Public ReadOnly Property Created() As Date
				Get
					Return GetDateTime(_Created)
				End Get
			End Property

			Public ReadOnly Property CreatedBy() As Integer
				Get
					Return GetInteger(_CreatedBy)
				End Get
			End Property

			Public ReadOnly Property CreatedBy_Name() As String
				Get
					Return GetString(_CreatedBy_Name)
				End Get
			End Property

			Public ReadOnly Property LastEdited() As Date
				Get
					Return GetDateTime(_LastEdited)
				End Get
			End Property

			Public ReadOnly Property LastEditedBy() As Integer
				Get
					Return GetInteger(_LastEditedBy)
				End Get
			End Property

			Public ReadOnly Property LastEditedBy_Name() As String
				Get
					Return GetString(_LastEditedBy_Name)
				End Get
			End Property

			Public ReadOnly Property ColumnView() As Integer
				Get
					Return GetInteger(_ColumnView)
				End Get
			End Property

			Public ReadOnly Property PermissionRootRecordId() As Integer
				Get
					Return GetInteger(_PermissionRootRecordId)
				End Get
			End Property

			Public ReadOnly Property PermissionRootTableId() As TableId
				Get
					Return GetInteger(_PermissionRootTableId)
				End Get
			End Property

			Public ReadOnly Property PermissionsDisconnected() As Boolean
				Get
					Return GetBoolean(_PermissionsDisconnected)
				End Get
			End Property
		End Class

		''' <summary>
		''' Typed view over OU_LoadLevel rows. The id column is named "Id" here, not "OUID" as in
		''' the other result sets, and it is exposed as OUId.
		''' </summary>
		Private Class OrganizationalUnitLoadLevel : Inherits Database.Provider.StoredProcedureWrapperBase
			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Private _OUId As Integer
			Private _RefOUId As Integer
			Private _Name As Integer
			Private _Sorting As Integer
			Private _HasPermission As Integer

			Protected Overrides Sub GetOrdinal()
				_OUId = SQLDataReader.GetOrdinal("Id")
				_RefOUId = SQLDataReader.GetOrdinal("RefOUID")
				_Name = SQLDataReader.GetOrdinal("Name")
				_Sorting = SQLDataReader.GetOrdinal("Sorting")
				_HasPermission = SQLDataReader.GetOrdinal("HasPermission")
			End Sub

			Public ReadOnly Property OUId() As Integer
				Get
					Return GetInteger(_OUId)
				End Get
			End Property
			Public ReadOnly Property RefOUId() As Integer
				Get
					Return GetInteger(_RefOUId)
				End Get
			End Property
			Public ReadOnly Property Name() As String
				Get
					Return GetString(_Name)
				End Get
			End Property
			Public ReadOnly Property Sorting() As Integer
				Get
					Return GetInteger(_Sorting)
				End Get
			End Property
			''' <summary>
			''' LoadLevel masks the name of any unit for which this is False.
			''' </summary>
			Public ReadOnly Property HasPermission() As Boolean
				Get
					Return GetBoolean(_HasPermission)
				End Get
			End Property
		End Class

	End Class
End Namespace
