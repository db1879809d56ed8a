' Stores and reads external-publish element records in SQL Server through stored procedures, for
' the operations declared by the ExternalPublish base provider. The write methods (Delete,
' DeleteByElement, Save) each open a connection, run one procedure and close the connection in a
' Finally block. Each read follows the same path: a public Load method calls a private query
' method, which opens a connection and returns a live SqlDataReader bound to it. That reader is
' wrapped in a nested wrapper class that caches column ordinals and exposes typed row values, and
' a matching FillProperties overload copies those values onto a new model object per row. The
' reader is opened with CommandBehavior.CloseConnection, so the Finally block that closes the
' wrapper is what ends the connection. The provider's current user id supplies the default
' publisher on Save and the @UserId sent by the filtered and per-record queries.
#Region " Imports "

Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Users

Imports Microsoft.Data.SqlClient

#End Region

Namespace Model.Providers.Database
''' <summary>
''' Database-backed element operations in which Delete, DeleteByElement, Save and every Load method
''' each run one stored procedure named ExternalPublishedElement_ followed by the operation name.
''' </summary>
Public Class ExternalPublishedElement
	Inherits Providers.ExternalPublish.ExternalPublishedElement

#Region "Construction"

	''' <summary>
	''' Passes the provider straight to the base constructor; no state of its own is kept in this
	''' class.
	''' </summary>
	Public Sub New(ByVal provider As Provider)
		MyBase.New(provider)
	End Sub

#End Region

#Region "Properties"

	''' <summary>
	''' Every command and query below gets its ConnectionString, and where a user is needed its
	''' UserId, through this property, which hands back the inherited Provider as this namespace's
	''' Provider type.
	''' </summary>
	Private ReadOnly Property DatabaseProvider As Provider
		Get
			Return Me.Provider
		End Get
	End Property

#End Region

#Region "Methods"

	''' <summary>
	''' Removes one row by its own ExternalPublishedElementId. The connection is closed in Finally,
	''' so a failing procedure still releases it while the exception reaches the caller. An id with
	''' no matching row is sent unchanged, and the procedure decides the outcome.
	''' </summary>
	Public Overrides Sub Delete(ByVal id As Integer)

		Dim sqlConn As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim sqlCmd As New SqlCommand("ExternalPublishedElement_Delete", sqlConn)

		sqlCmd.Parameters.Add("@ExternalPublishedElementId", Data.SqlDbType.Int).Value = id

		' StoredProcedure makes the command text act as a procedure name and binds the added
		' parameters to that procedure's arguments by name.
		sqlCmd.CommandType = Data.CommandType.StoredProcedure

		' Open comes before Try: if it fails there is no open connection to close, and the
		' exception goes straight to the caller.
		sqlConn.Open()
		Try
			sqlCmd.ExecuteNonQuery()
		Finally
			sqlConn.Close()
		End Try

	End Sub

	Public Overrides Sub DeleteByElement(ByVal recordId As Integer, ByVal tableId As Enums.TableId, ByVal externalPublishSiteId As Integer)

		Dim sqlConn As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim sqlCmd As New SqlCommand("ExternalPublishedElement_DeleteByElement", sqlConn)

		sqlCmd.Parameters.Add("@RecordId", Data.SqlDbType.Int).Value = recordId
		sqlCmd.Parameters.Add("@TableId", Data.SqlDbType.Int).Value = tableId
		sqlCmd.Parameters.Add("@ExternalPublishSiteId", Data.SqlDbType.Int).Value = externalPublishSiteId

		sqlCmd.CommandType = Data.CommandType.StoredProcedure

		sqlConn.Open()
		Try
			sqlCmd.ExecuteNonQuery()
		Finally
			sqlConn.Close()
		End Try

	End Sub

	''' <summary>
	''' Inserts or updates a row through ExternalPublishedElement_Save and returns its id. The
	''' procedure's RETURN value is taken as the id and written back onto the element passed in, so
	''' after a call with ExternalPublishedElementId = 0 the caller's own object carries the id the
	''' procedure returned. Whether 0 means insert is up to the procedure; this method only treats 0
	''' as "new" when choosing the two defaults below.
	''' </summary>
	Public Overrides Function Save(ByVal externalPublishedElement As Model.ExternalPublish.ExternalPublishedElement) As Integer

		Dim sqlConn As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim sqlCmd As New SqlCommand("ExternalPublishedElement_Save", sqlConn)

		' A new element (id 0) whose PublishDate is unset is stamped with the current UTC time; an
		' element that already has an id keeps whatever PublishDate it carries. Comparing a Date
		' with Nothing tests for Date's default value, 1 Jan 0001, so id 0 with a default
		' PublishDate sends DateTime.Now.ToUniversalTime, while id 0 with any other PublishDate
		' sends that date.
		Dim publishDate As DateTime = If(externalPublishedElement.ExternalPublishedElementId = 0 AndAlso externalPublishedElement.PublishDate = Nothing, DateTime.Now.ToUniversalTime, externalPublishedElement.PublishDate)
		' Same rule for the publisher: comparing an Integer with Nothing tests for 0. A new
		' element with PublishedBy 0 is attributed to the provider's UserId (e.g. 0 becomes a
		' current user id of 17), while a nonzero PublishedBy, or any element with an id, keeps
		' its own value.
		Dim userId As Integer = If(externalPublishedElement.ExternalPublishedElementId = 0 AndAlso externalPublishedElement.PublishedBy = Nothing, DatabaseProvider.UserId, externalPublishedElement.PublishedBy)

		With sqlCmd.Parameters
			.Add("@ExternalPublishedElementId", Data.SqlDbType.Int).Value = externalPublishedElement.ExternalPublishedElementId
			.Add("@RecordId", Data.SqlDbType.Int).Value = externalPublishedElement.RecordId
			.Add("@TableId", Data.SqlDbType.Int).Value = externalPublishedElement.TableId
			.Add("@ExternalPublishSiteId", Data.SqlDbType.Int).Value = externalPublishedElement.ExternalPublishSiteId
			.Add("@RemoteRecordId", Data.SqlDbType.Int).Value = externalPublishedElement.RemoteRecordId
			.Add("@RemoteParentId", Data.SqlDbType.Int).Value = externalPublishedElement.RemoteParentId
			' A size of Integer.MaxValue exceeds the 4000-character NVarChar limit, so SqlClient
			' sends the node text as nvarchar(max). DestinationGuid and RemoteParentName are
			' capped at 100 and 255 characters, and SqlParameter truncates longer strings to its
			' Size before sending them.
			.Add("@ExternalPublishNode", Data.SqlDbType.NVarChar, Integer.MaxValue).Value = externalPublishedElement.ExternalPublishNode
			.Add("@DestinationGuid", Data.SqlDbType.NVarChar, 100).Value = externalPublishedElement.DestinationGuid
			.Add("@RemoteParentName", Data.SqlDbType.NVarChar, 255).Value = externalPublishedElement.RemoteParentName
			.Add("@PublishDate", SqlDbType.DateTime).Value = publishDate
			.Add("@PublishVersion", SqlDbType.Int, 255).Value = externalPublishedElement.PublishVersion
			.Add("@PublishName", Data.SqlDbType.NVarChar).Value = externalPublishedElement.PublishName
			.Add("@PublishedBy", Data.SqlDbType.Int).Value = userId
			' The Boolean is converted to the Int parameter type, so True goes out as 1 and False
			' as 0.
			.Add("@PublishedAsPdf", Data.SqlDbType.Int).Value = externalPublishedElement.PublishedAsPdf
			' @ReturnId is not an argument of the procedure: with direction ReturnValue it
			' receives the integer the procedure RETURNs. A procedure that ends without an
			' explicit RETURN yields 0.
			.Add("@ReturnId", Data.SqlDbType.Int).Direction = Data.ParameterDirection.ReturnValue
		End With

		sqlCmd.CommandType = Data.CommandType.StoredProcedure

		sqlConn.Open()
		Try
			sqlCmd.ExecuteNonQuery()
		Finally
			sqlConn.Close()
		End Try

		' Return-value parameters are filled once ExecuteNonQuery completes, so reading this one
		' after the connection is closed is valid. The element is updated only after the procedure
		' has succeeded; if execution throws, this line is never reached and the element keeps its
		' old id.
		externalPublishedElement.ExternalPublishedElementId = CInt(sqlCmd.Parameters("@ReturnId").Value)

		sqlConn.Dispose()

		' The value returned is the one just written onto the element, so callers can use either
		' the return value or the element's property.
		Return externalPublishedElement.ExternalPublishedElementId

	End Function

	Public Overrides Function ResolvePublishAsName(ByVal documentId As Integer, ByVal externalPublishSiteId As Integer) As String

		Throw New Exception("Not implemented")

	End Function

	''' <summary>
	''' Loads all the <see cref="Model.ExternalPublish.ExternalPublishedElement">ExternalPublishedElement</see> in the system
	''' </summary>
	''' <returns>A result set of <see cref="Model.ExternalPublish.ExternalPublishedElement">ExternalPublishedElement</see></returns>
	Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.ExternalPublish.ExternalPublishedElement)

		' The list exists before the query runs, so a result set with no rows returns an empty
		' list, not Nothing.
		Dim dataList As New GartaNiaObjectList(Of Model.ExternalPublish.ExternalPublishedElement)
		' Declared outside Try so that Finally can see it. It stays Nothing if the query method
		' throws, and in that case the query method has already closed its own connection.
		Dim dr As ExternalPublishedElementLoadAll = Nothing

		Try

			' The query method returns an open reader that owns its connection. Wrapping it lets
			' the wrapper's GetOrdinal override map the column names to the indexes its properties
			' use.
			dr = New ExternalPublishedElementLoadAll(ExternalPublishedElementLoadAll_DR)

			' Each Read moves to the next row, and the wrapper's properties always read the
			' current row, so FillProperties has to finish before the next Read.
			Do While dr.Read

				' A fresh model object is created for each row with the same provider, so rows
				' added to the list never share an instance.
				Dim data As Model.ExternalPublish.ExternalPublishedElement = Model.ExternalPublish.ExternalPublishedElement.Create(DatabaseProvider)
				' Bound at compile time to the ExternalPublishedElementLoadAll overload by the
				' declared type of dr.
				FillProperties(data, dr)
				dataList.Add(data)

			Loop

		Finally
			' Runs whether the loop finished or FillProperties threw. Closing the reader also
			' closes its connection through CommandBehavior.CloseConnection.
			If dr IsNot Nothing Then
				dr.Close()
			End If
		End Try

		Return dataList

	End Function

	''' <summary>
	''' Loads a single <see cref="Model.ExternalPublish.ExternalPublishedElement">ExternalPublishedElement</see> by means of an id
	''' </summary>
	''' <param name="id">Id to use for loading the <see cref="Model.ExternalPublish.ExternalPublishedElement">ExternalPublishedElement</see></param>
	''' <returns>A single <see cref="Model.ExternalPublish.ExternalPublishedElement">ExternalPublishedElement</see></returns>
	Public Overrides Function LoadById(id As Integer) As Model.ExternalPublish.ExternalPublishedElement

		Dim dr As ExternalPublishedElementLoadById = Nothing

		Try

			' Opens ExternalPublishedElement_LoadById for the given id and wraps the resulting
			' reader.
			dr = New ExternalPublishedElementLoadById(ExternalPublishedElementLoadById_DR(id))

			' Only the first row is read. If the procedure returns several rows the rest are
			' ignored, and if it returns none the method falls through and returns Nothing.
			If dr.Read Then

				Dim data As Model.ExternalPublish.ExternalPublishedElement = Model.ExternalPublish.ExternalPublishedElement.Create(DatabaseProvider)
				FillProperties(data, dr)

				' Returning from inside Try still runs Finally, so the reader and its connection
				' are closed before the caller receives the object.
				Return data

			End If

		Finally
			If dr IsNot Nothing Then
				dr.Close()
			End If
		End Try

		' Reached only when Read found no row, so callers must handle Nothing for an unknown id.
		Return Nothing

	End Function

	''' <summary>
	''' Loads a single <see cref="Model.ExternalPublish.ExternalPublishedElement">ExternalPublishedElement</see> by means of an element and an external publish site id
	''' </summary>
	''' <param name="recordId">The record id of the element</param>
	''' <param name="tableId">The table id of the element</param>
	''' <param name="externalPublishSiteId">The external publish site id</param>
	''' <returns>A single <see cref="Model.ExternalPublish.ExternalPublishedElement">ExternalPublishedElement</see></returns>
	Public Overrides Function LoadByElement(recordId As Integer, tableId As TableId, externalPublishSiteId As Integer) As Model.ExternalPublish.ExternalPublishedElement

		Dim dr As ExternalPublishedElementLoadByElement = Nothing

		Try

			' Looks up the element by the same (record, table, site) triple that DeleteByElement
			' uses to delete it.
			dr = New ExternalPublishedElementLoadByElement(ExternalPublishedElementLoadByElement_DR(recordId, tableId, externalPublishSiteId))

			' Same single-row rule as LoadById: the first row wins, and no row at all gives
			' Nothing.
			If dr.Read Then

				Dim data As Model.ExternalPublish.ExternalPublishedElement = Model.ExternalPublish.ExternalPublishedElement.Create(DatabaseProvider)
				FillProperties(data, dr)

				Return data

			End If

		Finally
			If dr IsNot Nothing Then
				dr.Close()
			End If
		End Try

		Return Nothing

	End Function

	''' <summary>
	''' Loads a <see cref="Model.ExternalPublish.ExternalPublishedElement">ExternalPublishedElement</see> filtered using a <see cref="Model.ExternalPublish.SearchQuery">SearchQuery</see>
	''' </summary>
	''' <param name="searchQuery">The <see cref="Model.ExternalPublish.SearchQuery">SearchQuery</see> object containing all necessary filter/search options</param>
	''' <returns>A result set of <see cref="Model.ExternalPublish.ExternalPublishedElement">ExternalPublishedElement</see></returns>
	Public Overrides Function LoadFiltered(searchQuery As Model.ExternalPublish.SearchQuery) As GartaNiaObjectList(Of Model.ExternalPublish.ExternalPublishedElement)

		Dim dataList As New GartaNiaObjectList(Of Model.ExternalPublish.ExternalPublishedElement)
		Dim dr As ExternalPublishedElementLoadFiltered = Nothing

		Try

			' Every filter travels inside searchQuery. The query method adds the provider's
			' current user as @UserId, so the same query can return different rows for different
			' users.
			dr = New ExternalPublishedElementLoadFiltered(ExternalPublishedElementLoadFiltered_DR(searchQuery))

			Do While dr.Read

				Dim data As Model.ExternalPublish.ExternalPublishedElement = Model.ExternalPublish.ExternalPublishedElement.Create(DatabaseProvider)
				' This overload does more work than the others. Besides copying columns, it calls
				' UserInformation.LoadById twice for each row to get display names, so its cost
				' grows with the number of rows.
				FillProperties(data, dr)
				dataList.Add(data)

			Loop

		Finally
			If dr IsNot Nothing Then
				dr.Close()
			End If
		End Try

		Return dataList

	End Function

	''' <summary>
	''' Loads <see cref="Model.ExternalPublish.ExternalPublishedElement">ExternalPublishedElement</see> elements for a given record id
	''' </summary>
	''' <param name="recordId">The record id of the desired element</param>
	''' <param name="tableId">The table id of the desired element</param>
	''' <param name="ignorePermissions">When True, no permissions are checked</param>
	''' <returns>A result set of <see cref="Model.ExternalPublish.ExternalPublishedElement">ExternalPublishedElement</see></returns>
	Public Overrides Function LoadByRecordId(ByVal recordId As Integer, ByVal tableId As TableId, ByVal ignorePermissions As Boolean) As GartaNiaObjectList(Of Model.ExternalPublish.ExternalPublishedElement)

		Dim dataList As New GartaNiaObjectList(Of Model.ExternalPublish.ExternalPublishedElement)
		Dim dr As ExternalPublishedElementLoadByRecordId = Nothing

		Try

			' ignorePermissions is not sent as a flag; the query method turns True into @UserId =
			' 0.
			dr = New ExternalPublishedElementLoadByRecordId(ExternalPublishedElementLoadByRecordId_DR(recordId, tableId, ignorePermissions))

			Do While dr.Read

				Dim data As Model.ExternalPublish.ExternalPublishedElement = Model.ExternalPublish.ExternalPublishedElement.Create(DatabaseProvider)
				FillProperties(data, dr)
				dataList.Add(data)

			Loop

		Finally
			If dr IsNot Nothing Then
				dr.Close()
			End If
		End Try

		Return dataList

	End Function

#End Region

#Region " Private Methods "

	''' <summary>
	''' Copies the fourteen stored columns from the LoadAll wrapper onto the model object in place.
	''' TableId arrives as an Integer and is cast to the TableId enum with CType, which does not
	''' check that the value is a defined member, so e.g. 99 becomes TableId 99.
	''' </summary>
	Private Overloads Sub FillProperties(ByRef objectData As Model.ExternalPublish.ExternalPublishedElement, ByVal dr As ExternalPublishedElementLoadAll)

		With objectData

			.ExternalPublishedElementId = dr.ExternalPublishedElementId
			.RecordId = dr.RecordId
			.TableId = CType(dr.TableId, TableId)
			.ExternalPublishSiteId = dr.ExternalPublishSiteId
			.RemoteRecordId = dr.RemoteRecordId
			.RemoteParentId = dr.RemoteParentId
			.ExternalPublishNode = dr.ExternalPublishNode
			.DestinationGuid = dr.DestinationGuid
			.RemoteParentName = dr.RemoteParentName
			.PublishDate = dr.PublishDate
			.PublishVersion = dr.PublishVersion
			.PublishName = dr.PublishName
			.PublishedBy = dr.PublishedBy
			.PublishedAsPdf = dr.PublishedAsPdf

		End With

	End Sub

	''' <summary>
	''' Same mapping as the LoadAll overload, but bound to the LoadById wrapper. Each procedure's
	''' result set has its own wrapper type, so a new stored column must be added to every overload
	''' and every wrapper that reads it.
	''' </summary>
	Private Overloads Sub FillProperties(ByRef objectData As Model.ExternalPublish.ExternalPublishedElement, ByVal dr As ExternalPublishedElementLoadById)

		With objectData

			.ExternalPublishedElementId = dr.ExternalPublishedElementId
			.RecordId = dr.RecordId
			.TableId = CType(dr.TableId, TableId)
			.ExternalPublishSiteId = dr.ExternalPublishSiteId
			.RemoteRecordId = dr.RemoteRecordId
			.RemoteParentId = dr.RemoteParentId
			.ExternalPublishNode = dr.ExternalPublishNode
			.DestinationGuid = dr.DestinationGuid
			.RemoteParentName = dr.RemoteParentName
			.PublishDate = dr.PublishDate
			.PublishVersion = dr.PublishVersion
			.PublishName = dr.PublishName
			.PublishedBy = dr.PublishedBy
			.PublishedAsPdf = dr.PublishedAsPdf

		End With

	End Sub

	''' <summary>
	''' Same fourteen-column mapping, bound to the LoadByElement wrapper; keep it in step with the
	''' two overloads above it.
	''' </summary>
	Private Overloads Sub FillProperties(ByRef objectData As Model.ExternalPublish.ExternalPublishedElement, ByVal dr As ExternalPublishedElementLoadByElement)

		With objectData

			.ExternalPublishedElementId = dr.ExternalPublishedElementId
			.RecordId = dr.RecordId
			.TableId = CType(dr.TableId, TableId)
			.ExternalPublishSiteId = dr.ExternalPublishSiteId
			.RemoteRecordId = dr.RemoteRecordId
			.RemoteParentId = dr.RemoteParentId
			.ExternalPublishNode = dr.ExternalPublishNode
			.DestinationGuid = dr.DestinationGuid
			.RemoteParentName = dr.RemoteParentName
			.PublishDate = dr.PublishDate
			.PublishVersion = dr.PublishVersion
			.PublishName = dr.PublishName
			.PublishedBy = dr.PublishedBy
			.PublishedAsPdf = dr.PublishedAsPdf

		End With

	End Sub

	''' <summary>
	''' Fills the stored columns plus the document fields that the filtered procedure also returns:
	''' title, last edit time and editor, extension, major version, status, location, site name and
	''' Outlook item kind.
	''' </summary>
	Private Overloads Sub FillProperties(ByRef objectData As Model.ExternalPublish.ExternalPublishedElement, ByVal dr As ExternalPublishedElementLoadFiltered)

		With objectData

			.ExternalPublishedElementId = dr.ExternalPublishedElementId
			.RecordId = dr.RecordId
			.TableId = CType(dr.TableId, TableId)
			.ExternalPublishSiteId = dr.ExternalPublishSiteId
			.RemoteRecordId = dr.RemoteRecordId
			.RemoteParentId = dr.RemoteParentId
			.DestinationGuid = dr.DestinationGuid
			.ExternalPublishNode = dr.ExternalPublishNode
			.RemoteParentName = dr.RemoteParentName
			.PublishDate = dr.PublishDate
			.PublishVersion = dr.PublishVersion
			.PublishName = dr.PublishName
			.PublishedBy = dr.PublishedBy
			.LastEdited = dr.LastEdited
			.LastEditedBy = dr.LastEditedBy
			.Title = dr.Title
			.MajorVersion = dr.MajorVersion
			.Extension = dr.Extension
			' The editor's display name is not in the result set. It is looked up with
			' UserInformation.LoadById for the LastEditedBy id, and an exception from that lookup
			' leaves LoadFiltered, with Finally still closing the reader.
			.LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, "").DisplayName
			' Collapses doubled backslashes in the stored location. VB strings have no escape
			' sequences, so "\\" here is two characters, and e.g. a\\b\\c becomes a\b\c, while a
			' single backslash is left alone.
			.Location = dr.GartaNiaLocation.Replace("\\", "\")
			' The site name comes from the column named Name in the filtered result set.
			.ExternalPublishSiteName = dr.Name
			' The publisher's display name is looked up the same way as the editor's, by the
			' PublishedBy id.
			.PublishedByName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.PublishedBy, "").DisplayName
			.DocumentStatusId = dr.DocumentStatusId
			' OutlookItemKind is read as an Integer and cast to the enum without any range check.
			.OutlookItemKind = CType(dr.OutlookItemKind, Enums.OutlookItemKind)
			.PublishedAsPdf = dr.PublishedAsPdf

		End With

	End Sub

	''' <summary>
	''' Adds the publisher's display name and the site name to the stored columns. Unlike the
	''' filtered overload, the site name here comes from a column named ExternalPublishSiteName.
	''' </summary>
	Private Overloads Sub FillProperties(ByRef objectData As Model.ExternalPublish.ExternalPublishedElement, ByVal dr As ExternalPublishedElementLoadByRecordId)

		With objectData

			.ExternalPublishedElementId = dr.ExternalPublishedElementId
			.RecordId = dr.RecordId
			.TableId = CType(dr.TableId, TableId)
			.ExternalPublishSiteId = dr.ExternalPublishSiteId
			.RemoteRecordId = dr.RemoteRecordId
			.RemoteParentId = dr.RemoteParentId
			.DestinationGuid = dr.DestinationGuid
			.ExternalPublishNode = dr.ExternalPublishNode
			.RemoteParentName = dr.RemoteParentName
			.PublishDate = dr.PublishDate
			.PublishVersion = dr.PublishVersion
			.PublishName = dr.PublishName
			.PublishedBy = dr.PublishedBy
			' The publisher name is obtained through UserInformation.LoadById for each row's
			' PublishedBy id, so it reflects the user record at the time of loading.
			.PublishedByName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.PublishedBy, "").DisplayName
			.ExternalPublishSiteName = dr.ExternalPublishSiteName
			.PublishedAsPdf = dr.PublishedAsPdf

		End With

	End Sub

#End Region

#Region " Query Methods "

	''' <summary>
	''' Opens a connection and returns a live reader for ExternalPublishedElement_LoadAll. On
	''' success the connection is deliberately left open: the caller owns the reader, and
	''' CommandBehavior.CloseConnection ties the connection's lifetime to it.
	''' </summary>
	Private Function ExternalPublishedElementLoadAll_DR() As SqlDataReader

		Dim sqlConn As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim sqlCmd As New SqlCommand("ExternalPublishedElement_LoadAll", sqlConn)

		sqlCmd.CommandType = CommandType.StoredProcedure

		sqlConn.Open()
		Try
			Return sqlCmd.ExecuteReader(CommandBehavior.CloseConnection)
		Catch
			sqlConn.Close()
			Throw
		End Try

	End Function

	''' <summary>
	''' Same open-and-hand-over pattern as the LoadAll query, with the row id as the only parameter.
	''' </summary>
	Private Function ExternalPublishedElementLoadById_DR(ByVal id As Integer) As SqlDataReader

		Dim sqlConn As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim sqlCmd As New SqlCommand("ExternalPublishedElement_LoadById", sqlConn)

		sqlCmd.Parameters.Add("@ExternalPublishedElementId", Data.SqlDbType.Int).Value = id

		sqlCmd.CommandType = CommandType.StoredProcedure

		sqlConn.Open()
		Try
			Return sqlCmd.ExecuteReader(CommandBehavior.CloseConnection)
		Catch
			sqlConn.Close()
			Throw
		End Try

	End Function

	''' <summary>
	''' Same pattern. The three values identify one source record on one external publish site, and
	''' the enum is sent as its Integer value.
	''' </summary>
	Private Function ExternalPublishedElementLoadByElement_DR(ByVal recordId As Integer, ByVal tableId As TableId, ByVal externalPublishSiteId As Integer) As SqlDataReader

		Dim sqlConn As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim sqlCmd As New SqlCommand("ExternalPublishedElement_LoadByElement", sqlConn)

		sqlCmd.Parameters.Add("@RecordId", Data.SqlDbType.Int).Value = recordId
		sqlCmd.Parameters.Add("@TableId", Data.SqlDbType.Int).Value = tableId
		sqlCmd.Parameters.Add("@ExternalPublishSiteId", Data.SqlDbType.Int).Value = externalPublishSiteId

		sqlCmd.CommandType = CommandType.StoredProcedure

		sqlConn.Open()
		Try
			Return sqlCmd.ExecuteReader(CommandBehavior.CloseConnection)
		Catch
			sqlConn.Close()
			Throw
		End Try

	End Function

	''' <summary>
	''' Maps the SearchQuery filters onto the parameters of ExternalPublishedElement_LoadFiltered.
	''' Values are passed exactly as the query object holds them, and the procedure decides what
	''' unset dates or empty lists mean.
	''' </summary>
	Private Function ExternalPublishedElementLoadFiltered_DR(ByVal searchQuery As Model.ExternalPublish.SearchQuery) As SqlDataReader

		Dim sqlConn As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim sqlCmd As New SqlCommand("ExternalPublishedElement_LoadFiltered", sqlConn)

		With searchQuery

			' Here @UserId is always the provider's current user; this query has no bypass like
			' the per-record query.
			sqlCmd.Parameters.Add("@UserId", Data.SqlDbType.Int).Value = DatabaseProvider.UserId
			sqlCmd.Parameters.Add("@ExternalPublishSiteId", Data.SqlDbType.Int).Value = .ExternalPublishSiteId
			sqlCmd.Parameters.Add("@LastPublishedStart", Data.SqlDbType.DateTime).Value = .LastPublishedStart
			sqlCmd.Parameters.Add("@LastPublishedFinish", Data.SqlDbType.DateTime).Value = .LastPublishedFinish
			sqlCmd.Parameters.Add("@LastEditedStart", Data.SqlDbType.DateTime).Value = .LastEditedStart
			sqlCmd.Parameters.Add("@LastEditedFinish", Data.SqlDbType.DateTime).Value = .LastEditedFinish
			' The user lists go out as strings of at most 500 characters. SqlParameter truncates a
			' longer value to that Size, so a very long list reaches the procedure cut short.
			sqlCmd.Parameters.Add("@LastEditedList", Data.SqlDbType.NVarChar, 500).Value = .LastEditedByString
			sqlCmd.Parameters.Add("@LastPublishedList", Data.SqlDbType.NVarChar, 500).Value = .LastPublishedByString
			' Bit parameter: a True value is sent as 1 and False as 0.
			sqlCmd.Parameters.Add("@ShowOnlyMismatchedVersions", Data.SqlDbType.Bit).Value = .ShowOnlyMismatchedVersions

		End With

		sqlCmd.CommandType = CommandType.StoredProcedure

		sqlConn.Open()
		Try
			Return sqlCmd.ExecuteReader(CommandBehavior.CloseConnection)
		Catch
			sqlConn.Close()
			Throw
		End Try

	End Function

	''' <summary>
	''' Opens ExternalPublishedElement_LoadByRecordId for all publications of one source record.
	''' </summary>
	Private Function ExternalPublishedElementLoadByRecordId_DR(ByVal recordId As Integer, ByVal tableId As TableId, ByVal ignorePermissions As Boolean) As SqlDataReader

		Dim sqlConn As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim sqlCmd As New SqlCommand("ExternalPublishedElement_LoadByRecordId", sqlConn)

		sqlCmd.Parameters.Add("@RecordId", Data.SqlDbType.Int).Value = recordId
		sqlCmd.Parameters.Add("@TableId", Data.SqlDbType.Int).Value = tableId
		' With ignorePermissions True, @UserId is 0; with False it is the provider's UserId (e.g.
		' 17). What 0 means is decided by the procedure.
		sqlCmd.Parameters.Add("@UserId", Data.SqlDbType.Int).Value = If(ignorePermissions, 0, DatabaseProvider.UserId)

		sqlCmd.CommandType = CommandType.StoredProcedure

		sqlConn.Open()
		Try
			Return sqlCmd.ExecuteReader(CommandBehavior.CloseConnection)
		Catch
			sqlConn.Close()
			Throw
		End Try

	End Function

#End Region


	''' <summary>
	''' Typed view over the LoadAll reader. GetOrdinal caches the index of each column by name, and
	''' the read-only properties return the current row's values through GartaNiaDB using those
	''' indexes.
	''' </summary>
	Private Class ExternalPublishedElementLoadAll
		Inherits Provider.StoredProcedureWrapperBase


#Region " Ordinal Properties "

		''' <summary>
		''' These fields hold column ordinals, which are positions in the result set, not row
		''' values. They are set in GetOrdinal and reused for every row.
		''' </summary>
		Private _ExternalPublishedElementId As Integer
		Private _RecordId As Integer
		Private _TableId As Integer
		Private _ExternalPublishSiteId As Integer
		Private _RemoteRecordId As Integer
		Private _RemoteParentId As Integer
		Private _RemoteParentName As Integer
		Private _PublishDate As Integer
		Private _PublishVersion As Integer
		Private _PublishName As Integer
		Private _PublishedBy As Integer
		Private _ExternalPublishNode As Integer
		Private _DestinationGuid As Integer
		Private _PublishedAsPdf As Integer

#End Region

		Public Sub New(ByVal dataReader As SqlDataReader)
			MyBase.New(dataReader)
		End Sub

		''' <summary>
		''' Each name must match a column returned by ExternalPublishedElement_LoadAll. If a column
		''' is renamed in the procedure, the lookup fails here rather than in the property that
		''' reads it.
		''' </summary>
		Protected Overrides Sub GetOrdinal()

			_ExternalPublishedElementId = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalPublishedElementId")
			_RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
			_TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
			_ExternalPublishSiteId = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalPublishSiteId")
			_RemoteRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RemoteRecordId")
			_RemoteParentId = GartaNiaDB.SQLDataReader.GetOrdinal("RemoteParentId")
			_RemoteParentName = GartaNiaDB.SQLDataReader.GetOrdinal("RemoteParentName")
			_PublishDate = GartaNiaDB.SQLDataReader.GetOrdinal("PublishDate")
			_PublishVersion = GartaNiaDB.SQLDataReader.GetOrdinal("PublishVersion")
			_PublishName = GartaNiaDB.SQLDataReader.GetOrdinal("PublishName")
			_PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
			_ExternalPublishNode = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalPublishNode")
			_DestinationGuid = GartaNiaDB.SQLDataReader.GetOrdinal("DestinationGuid")
			_PublishedAsPdf = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedAsPdf")

		End Sub

#Region " Properties "

		''' <summary>
		''' Each getter reads the row the reader is currently on, so its value changes after every
		''' Read.
		''' </summary>
		Public ReadOnly Property ExternalPublishedElementId As Integer
			Get
				Return GartaNiaDB.GetInteger(_ExternalPublishedElementId)
			End Get
		End Property
		Public ReadOnly Property RecordId As Integer
			Get
				Return GartaNiaDB.GetInteger(_RecordId)
			End Get
		End Property
		Public ReadOnly Property TableId As Integer
			Get
				Return GartaNiaDB.GetInteger(_TableId)
			End Get
		End Property
		Public ReadOnly Property ExternalPublishSiteId As Integer
			Get
				Return GartaNiaDB.GetInteger(_ExternalPublishSiteId)
			End Get
		End Property
		Public ReadOnly Property RemoteRecordId As Integer
			Get
				Return GartaNiaDB.GetInteger(_RemoteRecordId)
			End Get
		End Property
		Public ReadOnly Property RemoteParentId As Integer
			Get
				Return GartaNiaDB.GetInteger(_RemoteParentId)
			End Get
		End Property
		Public ReadOnly Property RemoteParentName As String
			Get
				' The value is returned as read from the row, without trimming or any default text
				' applied here.
				Return GartaNiaDB.GetString(_RemoteParentName)
			End Get
		End Property
		Public ReadOnly Property PublishDate As Date
			Get
				Return GartaNiaDB.GetDateTime(_PublishDate)
			End Get
		End Property
		Public ReadOnly Property PublishVersion As Integer
			Get
				Return GartaNiaDB.GetInteger(_PublishVersion)
			End Get
		End Property
		Public ReadOnly Property PublishName As String
			Get
				Return GartaNiaDB.GetString(_PublishName)
			End Get
		End Property
		Public ReadOnly Property PublishedBy As Integer
			Get
				Return GartaNiaDB.GetInteger(_PublishedBy)
			End Get
		End Property
		Public ReadOnly Property ExternalPublishNode As String
			Get
				Return GartaNiaDB.GetString(_ExternalPublishNode)
			End Get
		End Property
		Public ReadOnly Property DestinationGuid As String
			Get
				Return GartaNiaDB.GetString(_DestinationGuid)
			End Get
		End Property

		Public ReadOnly Property PublishedAsPdf As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_PublishedAsPdf)
			End Get
		End Property
#End Region

	End Class

	''' <summary>
	''' Same columns and mapping as the LoadAll wrapper, resolved against the result set of
	''' ExternalPublishedElement_LoadById.
	''' </summary>
	Private Class ExternalPublishedElementLoadById
		Inherits Provider.StoredProcedureWrapperBase


#Region " Ordinal Properties "

		''' <summary>
		''' Column ordinals, not values, set once by GetOrdinal for this procedure's result set.
		''' </summary>
		Private _ExternalPublishedElementId As Integer
		Private _RecordId As Integer
		Private _TableId As Integer
		Private _ExternalPublishSiteId As Integer
		Private _RemoteRecordId As Integer
		Private _RemoteParentId As Integer
		Private _RemoteParentName As Integer
		Private _PublishDate As Integer
		Private _PublishVersion As Integer
		Private _PublishName As Integer
		Private _PublishedBy As Integer
		Private _ExternalPublishNode As Integer
		Private _DestinationGuid As Integer
		Private _PublishedAsPdf As Integer

#End Region

		Public Sub New(ByVal dataReader As SqlDataReader)
			MyBase.New(dataReader)
		End Sub

		''' <summary>
		''' The names must match the columns returned by ExternalPublishedElement_LoadById. A change
		''' to that procedure is checked here and not in the LoadAll wrapper.
		''' </summary>
		Protected Overrides Sub GetOrdinal()

			_ExternalPublishedElementId = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalPublishedElementId")
			_RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
			_TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
			_ExternalPublishSiteId = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalPublishSiteId")
			_RemoteRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RemoteRecordId")
			_RemoteParentId = GartaNiaDB.SQLDataReader.GetOrdinal("RemoteParentId")
			_RemoteParentName = GartaNiaDB.SQLDataReader.GetOrdinal("RemoteParentName")
			_PublishDate = GartaNiaDB.SQLDataReader.GetOrdinal("PublishDate")
			_PublishVersion = GartaNiaDB.SQLDataReader.GetOrdinal("PublishVersion")
			_PublishName = GartaNiaDB.SQLDataReader.GetOrdinal("PublishName")
			_PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
			_ExternalPublishNode = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalPublishNode")
			_DestinationGuid = GartaNiaDB.SQLDataReader.GetOrdinal("DestinationGuid")
			_PublishedAsPdf = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedAsPdf")

		End Sub

#Region " Properties "

		Public ReadOnly Property ExternalPublishedElementId As Integer
			Get
				Return GartaNiaDB.GetInteger(_ExternalPublishedElementId)
			End Get
		End Property
		Public ReadOnly Property RecordId As Integer
			Get
				Return GartaNiaDB.GetInteger(_RecordId)
			End Get
		End Property
		Public ReadOnly Property TableId As Integer
			Get
				Return GartaNiaDB.GetInteger(_TableId)
			End Get
		End Property
		Public ReadOnly Property ExternalPublishSiteId As Integer
			Get
				Return GartaNiaDB.GetInteger(_ExternalPublishSiteId)
			End Get
		End Property
		Public ReadOnly Property RemoteRecordId As Integer
			Get
				Return GartaNiaDB.GetInteger(_RemoteRecordId)
			End Get
		End Property
		Public ReadOnly Property RemoteParentId As Integer
			Get
				Return GartaNiaDB.GetInteger(_RemoteParentId)
			End Get
		End Property
		Public ReadOnly Property RemoteParentName As String
			Get
				Return GartaNiaDB.GetString(_RemoteParentName)
			End Get
		End Property
		Public ReadOnly Property PublishDate As Date
			Get
				Return GartaNiaDB.GetDateTime(_PublishDate)
			End Get
		End Property
		Public ReadOnly Property PublishVersion As Integer
			Get
				Return GartaNiaDB.GetInteger(_PublishVersion)
			End Get
		End Property
		Public ReadOnly Property PublishName As String
			Get
				Return GartaNiaDB.GetString(_PublishName)
			End Get
		End Property
		Public ReadOnly Property PublishedBy As Integer
			Get
				Return GartaNiaDB.GetInteger(_PublishedBy)
			End Get
		End Property
		Public ReadOnly Property ExternalPublishNode As String
			Get
				Return GartaNiaDB.GetString(_ExternalPublishNode)
			End Get
		End Property
		Public ReadOnly Property DestinationGuid As String
			Get
				Return GartaNiaDB.GetString(_DestinationGuid)
			End Get
		End Property
		Public ReadOnly Property PublishedAsPdf As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_PublishedAsPdf)
			End Get
		End Property

#End Region

	End Class

	''' <summary>
	''' Same fourteen columns, resolved against the result set of
	''' ExternalPublishedElement_LoadByElement.
	''' </summary>
	Private Class ExternalPublishedElementLoadByElement
		Inherits Provider.StoredProcedureWrapperBase


#Region " Ordinal Properties "

		''' <summary>
		''' Column ordinals for the LoadByElement result set, set once and reused for each row.
		''' </summary>
		Private _ExternalPublishedElementId As Integer
		Private _RecordId As Integer
		Private _TableId As Integer
		Private _ExternalPublishSiteId As Integer
		Private _RemoteRecordId As Integer
		Private _RemoteParentId As Integer
		Private _RemoteParentName As Integer
		Private _PublishDate As Integer
		Private _PublishVersion As Integer
		Private _PublishName As Integer
		Private _PublishedBy As Integer
		Private _ExternalPublishNode As Integer
		Private _DestinationGuid As Integer
		Private _PublishedAsPdf As Integer

#End Region

		Public Sub New(ByVal dataReader As SqlDataReader)
			MyBase.New(dataReader)
		End Sub

		''' <summary>
		''' The names must match the columns returned by ExternalPublishedElement_LoadByElement.
		''' </summary>
		Protected Overrides Sub GetOrdinal()

			_ExternalPublishedElementId = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalPublishedElementId")
			_RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
			_TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
			_ExternalPublishSiteId = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalPublishSiteId")
			_RemoteRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RemoteRecordId")
			_RemoteParentId = GartaNiaDB.SQLDataReader.GetOrdinal("RemoteParentId")
			_RemoteParentName = GartaNiaDB.SQLDataReader.GetOrdinal("RemoteParentName")
			_PublishDate = GartaNiaDB.SQLDataReader.GetOrdinal("PublishDate")
			_PublishVersion = GartaNiaDB.SQLDataReader.GetOrdinal("PublishVersion")
			_PublishName = GartaNiaDB.SQLDataReader.GetOrdinal("PublishName")
			_PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
			_ExternalPublishNode = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalPublishNode")
			_DestinationGuid = GartaNiaDB.SQLDataReader.GetOrdinal("DestinationGuid")
			_PublishedAsPdf = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedAsPdf")

		End Sub

#Region " Properties "

		Public ReadOnly Property ExternalPublishedElementId As Integer
			Get
				Return GartaNiaDB.GetInteger(_ExternalPublishedElementId)
			End Get
		End Property
		Public ReadOnly Property RecordId As Integer
			Get
				Return GartaNiaDB.GetInteger(_RecordId)
			End Get
		End Property
		Public ReadOnly Property TableId As Integer
			Get
				Return GartaNiaDB.GetInteger(_TableId)
			End Get
		End Property
		Public ReadOnly Property ExternalPublishSiteId As Integer
			Get
				Return GartaNiaDB.GetInteger(_ExternalPublishSiteId)
			End Get
		End Property
		Public ReadOnly Property RemoteRecordId As Integer
			Get
				Return GartaNiaDB.GetInteger(_RemoteRecordId)
			End Get
		End Property
		Public ReadOnly Property RemoteParentId As Integer
			Get
				Return GartaNiaDB.GetInteger(_RemoteParentId)
			End Get
		End Property
		Public ReadOnly Property RemoteParentName As String
			Get
				Return GartaNiaDB.GetString(_RemoteParentName)
			End Get
		End Property
		Public ReadOnly Property PublishDate As Date
			Get
				Return GartaNiaDB.GetDateTime(_PublishDate)
			End Get
		End Property
		Public ReadOnly Property PublishVersion As Integer
			Get
				Return GartaNiaDB.GetInteger(_PublishVersion)
			End Get
		End Property
		Public ReadOnly Property PublishName As String
			Get
				Return GartaNiaDB.GetString(_PublishName)
			End Get
		End Property
		Public ReadOnly Property PublishedBy As Integer
			Get
				Return GartaNiaDB.GetInteger(_PublishedBy)
			End Get
		End Property
		Public ReadOnly Property ExternalPublishNode As String
			Get
				Return GartaNiaDB.GetString(_ExternalPublishNode)
			End Get
		End Property
		Public ReadOnly Property DestinationGuid As String
			Get
				Return GartaNiaDB.GetString(_DestinationGuid)
			End Get
		End Property
		Public ReadOnly Property PublishedAsPdf As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_PublishedAsPdf)
			End Get
		End Property

#End Region

	End Class

	''' <summary>
	''' Wrapper for ExternalPublishedElement_LoadFiltered. It covers the fourteen stored columns
	''' plus Title, LastEdited, LastEditedBy, Extension, DocumentStatusId, MajorVersion,
	''' MinorVersion, GartaNiaLocation, Name and OutlookItemKind, and every one of them must be
	''' present in the result set.
	''' </summary>
	Private Class ExternalPublishedElementLoadFiltered
		Inherits Provider.StoredProcedureWrapperBase


#Region " Ordinal Properties "

		''' <summary>
		''' Column ordinals: the fourteen stored columns first, followed by the ten document fields
		''' returned by the filtered procedure.
		''' </summary>
		Private _ExternalPublishedElementId As Integer
		Private _RecordId As Integer
		Private _TableId As Integer
		Private _ExternalPublishSiteId As Integer
		Private _RemoteRecordId As Integer
		Private _RemoteParentId As Integer
		Private _RemoteParentName As Integer
		Private _PublishDate As Integer
		Private _PublishVersion As Integer
		Private _PublishName As Integer
		Private _PublishedBy As Integer
		Private _ExternalPublishNode As Integer
		Private _DestinationGuid As Integer
		Private _PublishedAsPdf As Integer
		Private _Title As Integer
		Private _LastEdited As Integer
		Private _LastEditedBy As Integer
		Private _Extension As Integer
		Private _DocumentStatusId As Integer
		Private _MajorVersion As Integer
		Private _MinorVersion As Integer
		Private _GartaNiaLocation As Integer
		Private _Name As Integer
		Private _OutlookItemKind As Integer

#End Region

		Public Sub New(ByVal dataReader As SqlDataReader)
			MyBase.New(dataReader)
		End Sub

		''' <summary>
		''' Twenty-four name lookups in one pass. The column called Name is the one the fill code
		''' uses as the external publish site name.
		''' </summary>
		Protected Overrides Sub GetOrdinal()

			_ExternalPublishedElementId = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalPublishedElementId")
			_RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
			_TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
			_ExternalPublishSiteId = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalPublishSiteId")
			_RemoteRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RemoteRecordId")
			_RemoteParentId = GartaNiaDB.SQLDataReader.GetOrdinal("RemoteParentId")
			_RemoteParentName = GartaNiaDB.SQLDataReader.GetOrdinal("RemoteParentName")
			_PublishDate = GartaNiaDB.SQLDataReader.GetOrdinal("PublishDate")
			_PublishVersion = GartaNiaDB.SQLDataReader.GetOrdinal("PublishVersion")
			_PublishName = GartaNiaDB.SQLDataReader.GetOrdinal("PublishName")
			_PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
			_ExternalPublishNode = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalPublishNode")
			_DestinationGuid = GartaNiaDB.SQLDataReader.GetOrdinal("DestinationGuid")
			_PublishedAsPdf = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedAsPdf")
			_Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
			_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
			_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
			_Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
			_DocumentStatusId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStatusId")
			_MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
			_MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
			_GartaNiaLocation = GartaNiaDB.SQLDataReader.GetOrdinal("GartaNiaLocation")
			_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
			_OutlookItemKind = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookItemKind")

		End Sub

#Region " Properties "

		Public ReadOnly Property ExternalPublishedElementId As Integer
			Get
				Return GartaNiaDB.GetInteger(_ExternalPublishedElementId)
			End Get
		End Property
		Public ReadOnly Property RecordId As Integer
			Get
				Return GartaNiaDB.GetInteger(_RecordId)
			End Get
		End Property
		Public ReadOnly Property TableId As Integer
			Get
				Return GartaNiaDB.GetInteger(_TableId)
			End Get
		End Property
		Public ReadOnly Property ExternalPublishSiteId As Integer
			Get
				Return GartaNiaDB.GetInteger(_ExternalPublishSiteId)
			End Get
		End Property
		Public ReadOnly Property RemoteRecordId As Integer
			Get
				Return GartaNiaDB.GetInteger(_RemoteRecordId)
			End Get
		End Property
		Public ReadOnly Property RemoteParentId As Integer
			Get
				Return GartaNiaDB.GetInteger(_RemoteParentId)
			End Get
		End Property
		Public ReadOnly Property RemoteParentName As String
			Get
				Return GartaNiaDB.GetString(_RemoteParentName)
			End Get
		End Property
		Public ReadOnly Property PublishDate As Date
			Get
				Return GartaNiaDB.GetDateTime(_PublishDate)
			End Get
		End Property
		Public ReadOnly Property PublishVersion As Integer
			Get
				Return GartaNiaDB.GetInteger(_PublishVersion)
			End Get
		End Property
		Public ReadOnly Property PublishName As String
			Get
				Return GartaNiaDB.GetString(_PublishName)
			End Get
		End Property
		Public ReadOnly Property PublishedBy As Integer
			Get
				Return GartaNiaDB.GetInteger(_PublishedBy)
			End Get
		End Property
		Public ReadOnly Property ExternalPublishNode As String
			Get
				Return GartaNiaDB.GetString(_ExternalPublishNode)
			End Get
		End Property
		Public ReadOnly Property DestinationGuid As String
			Get
				Return GartaNiaDB.GetString(_DestinationGuid)
			End Get
		End Property

		Public ReadOnly Property PublishedAsPdf As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_PublishedAsPdf)
			End Get
		End Property
		Public ReadOnly Property Title As String
			Get
				Return GartaNiaDB.GetString(_Title)
			End Get
		End Property
		Public ReadOnly Property LastEdited As DateTime
			Get
				Return GartaNiaDB.GetDateTime(_LastEdited)
			End Get
		End Property
		Public ReadOnly Property LastEditedBy As Integer
			Get
				Return GartaNiaDB.GetInteger(_LastEditedBy)
			End Get
		End Property
		Public ReadOnly Property Extension As String
			Get
				Return GartaNiaDB.GetString(_Extension)
			End Get
		End Property
		Public ReadOnly Property DocumentStatusId As Integer
			Get
				Return GartaNiaDB.GetInteger(_DocumentStatusId)
			End Get
		End Property
		Public ReadOnly Property MajorVersion As Integer
			Get
				Return GartaNiaDB.GetInteger(_MajorVersion)
			End Get
		End Property
		Public ReadOnly Property MinorVersion As Integer
			Get
				Return GartaNiaDB.GetInteger(_MinorVersion)
			End Get
		End Property
		''' <summary>
		''' Returned raw; doubled backslashes are collapsed later, when FillProperties copies the
		''' value onto the model.
		''' </summary>
		Public ReadOnly Property GartaNiaLocation As String
			Get
				Return GartaNiaDB.GetString(_GartaNiaLocation)
			End Get
		End Property
		Public ReadOnly Property Name As String
			Get
				Return GartaNiaDB.GetString(_Name)
			End Get
		End Property
		''' <summary>
		''' Read as an Integer here; FillProperties casts it to the OutlookItemKind enum.
		''' </summary>
		Public ReadOnly Property OutlookItemKind As Integer
			Get
				Return GartaNiaDB.GetInteger(_OutlookItemKind)
			End Get
		End Property

#End Region

	End Class

	''' <summary>
	''' Wrapper for the per-record query: the fourteen stored columns plus the site name and
	''' publisher name columns that this procedure returns.
	''' </summary>
	Private Class ExternalPublishedElementLoadByRecordId
		Inherits Provider.StoredProcedureWrapperBase


#Region " Ordinal Properties "

		Private _ExternalPublishedElementId As Integer
		Private _RecordId As Integer
		Private _TableId As Integer
		Private _ExternalPublishSiteId As Integer
		Private _RemoteRecordId As Integer
		Private _RemoteParentId As Integer
		Private _RemoteParentName As Integer
		Private _PublishDate As Integer
		Private _PublishVersion As Integer
		Private _PublishName As Integer
		Private _PublishedBy As Integer
		Private _ExternalPublishNode As Integer
		Private _DestinationGuid As Integer
		Private _PublishedAsPdf As Integer
		''' <summary>
		''' Ordinals of the two name columns that only this procedure's result set carries.
		''' </summary>
		Private _ExternalPublishSiteName As Integer
		Private _PublishedByName As Integer

#End Region

		Public Sub New(ByVal dataReader As SqlDataReader)
			MyBase.New(dataReader)
		End Sub

		''' <summary>
		''' Sixteen name lookups, and each one must match a column returned by
		''' ExternalPublishedElement_LoadByRecordId.
		''' </summary>
		Protected Overrides Sub GetOrdinal()

			_ExternalPublishedElementId = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalPublishedElementId")
			_RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
			_TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
			_ExternalPublishSiteId = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalPublishSiteId")
			_RemoteRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RemoteRecordId")
			_RemoteParentId = GartaNiaDB.SQLDataReader.GetOrdinal("RemoteParentId")
			_RemoteParentName = GartaNiaDB.SQLDataReader.GetOrdinal("RemoteParentName")
			_PublishDate = GartaNiaDB.SQLDataReader.GetOrdinal("PublishDate")
			_PublishVersion = GartaNiaDB.SQLDataReader.GetOrdinal("PublishVersion")
			_PublishName = GartaNiaDB.SQLDataReader.GetOrdinal("PublishName")
			_PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
			_ExternalPublishNode = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalPublishNode")
			_DestinationGuid = GartaNiaDB.SQLDataReader.GetOrdinal("DestinationGuid")
			_PublishedAsPdf = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedAsPdf")
			_ExternalPublishSiteName = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalPublishSiteName")
			_PublishedByName = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedByName")

		End Sub

#Region " Properties "

		Public ReadOnly Property ExternalPublishedElementId As Integer
			Get
				Return GartaNiaDB.GetInteger(_ExternalPublishedElementId)
			End Get
		End Property
		Public ReadOnly Property RecordId As Integer
			Get
				Return GartaNiaDB.GetInteger(_RecordId)
			End Get
		End Property
		Public ReadOnly Property TableId As Integer
			Get
				Return GartaNiaDB.GetInteger(_TableId)
			End Get
		End Property
		Public ReadOnly Property ExternalPublishSiteId As Integer
			Get
				Return GartaNiaDB.GetInteger(_ExternalPublishSiteId)
			End Get
		End Property
		Public ReadOnly Property RemoteRecordId As Integer
			Get
				Return GartaNiaDB.GetInteger(_RemoteRecordId)
			End Get
		End Property
		Public ReadOnly Property RemoteParentId As Integer
			Get
				Return GartaNiaDB.GetInteger(_RemoteParentId)
			End Get
		End Property
		Public ReadOnly Property RemoteParentName As String
			Get
				Return GartaNiaDB.GetString(_RemoteParentName)
			End Get
		End Property
		Public ReadOnly Property PublishDate As Date
			Get
				Return GartaNiaDB.GetDateTime(_PublishDate)
			End Get
		End Property
		Public ReadOnly Property PublishVersion As Integer
			Get
				Return GartaNiaDB.GetInteger(_PublishVersion)
			End Get
		End Property
		Public ReadOnly Property PublishName As String
			Get
				Return GartaNiaDB.GetString(_PublishName)
			End Get
		End Property
		Public ReadOnly Property PublishedBy As Integer
			Get
				Return GartaNiaDB.GetInteger(_PublishedBy)
			End Get
		End Property
		Public ReadOnly Property ExternalPublishNode As String
			Get
				Return GartaNiaDB.GetString(_ExternalPublishNode)
			End Get
		End Property
		Public ReadOnly Property DestinationGuid As String
			Get
				Return GartaNiaDB.GetString(_DestinationGuid)
			End Get
		End Property
		Public ReadOnly Property PublishedAsPdf As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_PublishedAsPdf)
			End Get
		End Property
		''' <summary>
		''' The site name as returned by this procedure, which FillProperties copies onto the model.
		''' </summary>
		Public ReadOnly Property ExternalPublishSiteName As String
			Get
				Return GartaNiaDB.GetString(_ExternalPublishSiteName)
			End Get
		End Property
		''' <summary>
		''' The publisher name as returned by the procedure, separate from the name FillProperties
		''' looks up through UserInformation.
		''' </summary>
		Public ReadOnly Property PublishedByName As String
			Get
				Return GartaNiaDB.GetString(_PublishedByName)
			End Get
		End Property

#End Region

	End Class


End Class
End Namespace
