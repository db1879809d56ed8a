' Reads and writes mail room batch document records in SQL Server through stored procedures, using
' one connection per call. Save, Delete, SaveServiceActivity, GetServiceActivity and SaveException
' each open a connection, run a single procedure and close it in a Finally block. LoadUnassigned
' and LoadDistributed get an open reader from a private helper whose reader owns its connection.
' Each wraps that reader in a nested column-map class and copies every row into a new model object
' through the matching FillProperties overload. The wrappers resolve column positions by name once
' and expose typed getters, so FillProperties never handles raw ordinals.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums
Imports Microsoft.Data
Imports Microsoft.Data.SqlClient
Imports GartaNiaDB

Namespace Model.Providers.Database
	''' <summary>
	''' Database-backed override of the provider base class; the constructor only forwards the
	''' provider, and the public members here are overrides that callers reach through the base
	''' type.
	''' </summary>
	Public Class MailRoomBatchDocument
		Inherits Providers.MailRoomBatchDocument

		Public Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub
		''' <summary>
		''' Narrows the inherited Provider property to the database Provider type so that
		''' ConnectionString can be read; every method builds its own connection from it.
		''' </summary>
		Private ReadOnly Property DatabaseProvider As Provider
			Get
				Return CType(Provider, Provider)
			End Get
		End Property

		''' <summary>
		''' Sends the document's fields to MailRoomBatchDocument_Save and returns the integer the
		''' procedure hands back with RETURN. Created, IsExceptionRecord, ExceptionString and
		''' AssignedToString are not sent; they are only filled when loading.
		''' </summary>
		Public Overrides Function Save(ByVal mailRoomBatchDocument As GartaNia.Fundamentals.Model.MailRoomBatchDocument) As Integer

			' The connection is created outside Try but opened inside it; Close in Finally does
			' nothing on a connection that never opened, so a failure while adding parameters
			' leaves nothing open.
			Dim dbConn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim sprocCommand As New SqlClient.SqlCommand("MailRoomBatchDocument_Save", dbConn)

			Try

				sprocCommand.Parameters.Add("@Id", SqlDbType.Int).Value = mailRoomBatchDocument.Id
				' Sizes on NVarChar parameters cap what is sent, because SqlClient truncates
				' longer strings to the given length; a 60-character BatchName reaches the
				' procedure as its first 50 characters.
				sprocCommand.Parameters.Add("@BatchName", SqlDbType.NVarChar, 50).Value = mailRoomBatchDocument.BatchName
				sprocCommand.Parameters.Add("@DocumentId", SqlDbType.Int).Value = mailRoomBatchDocument.DocumentId
				sprocCommand.Parameters.Add("@Imported", SqlDbType.Bit).Value = mailRoomBatchDocument.Imported
				sprocCommand.Parameters.Add("@Approved", SqlDbType.Bit).Value = mailRoomBatchDocument.Approved
				sprocCommand.Parameters.Add("@AssignedTo", SqlDbType.NVarChar, 50).Value = mailRoomBatchDocument.AssignedTo
				sprocCommand.Parameters.Add("@ProgressString", SqlDbType.NVarChar, 50).Value = mailRoomBatchDocument.ProgressString
				' An enum value is sent as its underlying number, so a record loaded as an
				' exception record is saved back with 0, not -2.
				sprocCommand.Parameters.Add("@MailRoomType", SqlDbType.Int).Value = mailRoomBatchDocument.MailRoomType
				sprocCommand.Parameters.Add("@AssignedToUserId", SqlDbType.Int).Value = mailRoomBatchDocument.AssignedToUserId
				sprocCommand.Parameters.Add("@AssignedToGroupId", SqlDbType.Int).Value = mailRoomBatchDocument.AssignedToGroupId
				sprocCommand.Parameters.Add("@FolderName", SqlDbType.NVarChar, 50).Value = mailRoomBatchDocument.FolderName
				sprocCommand.Parameters.Add("@BatchGuid", SqlDbType.NVarChar, 128).Value = mailRoomBatchDocument.BatchGuid
				sprocCommand.Parameters.Add("@documentTitle", SqlDbType.NVarChar, 100).Value = mailRoomBatchDocument.DocumentTitle
				sprocCommand.Parameters.Add("@ScanningStation", SqlDbType.NVarChar, 100).Value = mailRoomBatchDocument.ScanningStation
				' No size is given here, so the parameter length is inferred from the value when
				' the command runs.
				sprocCommand.Parameters.Add("@operatorId", SqlDbType.NVarChar).Value = mailRoomBatchDocument.OperatorId

				' The ReturnValue direction captures the procedure's RETURN status; the name only
				' serves as a local key for reading it back, and SQL Server returns 0 when the
				' procedure ends without an explicit RETURN.
				sprocCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = Data.ParameterDirection.ReturnValue

				sprocCommand.CommandType = Data.CommandType.StoredProcedure
				dbConn.Open()
				sprocCommand.ExecuteNonQuery()

				' Read only after ExecuteNonQuery, since the ReturnValue parameter is filled once
				' the call has finished.
				Return CInt(sprocCommand.Parameters.Item("@ReturnId").Value)
			Finally
				dbConn.Close()
			End Try

		End Function

		''' <summary>
		''' Builds the list in result-set order, one new model object per row, each bound to this
		''' DatabaseProvider; an empty result yields an empty list, never Nothing. An exception
		''' while reading propagates after the Finally block has released the reader.
		''' </summary>
		Public Overrides Function LoadUnassigned() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MailRoomBatchDocument)
			Dim retVal As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MailRoomBatchDocument)
			Dim dr As MailRoomBatchDocumentLoadUnassigned
			Dim reader As SqlClient.SqlDataReader = Nothing
			Try
				reader = Me.MailRoomBatchDocument_LoadUnassigned_DR
				dr = New MailRoomBatchDocumentLoadUnassigned(reader)
				While dr.Read
					Dim TempMailRoomBatchDocument As New GartaNia.Fundamentals.Model.MailRoomBatchDocument(Me.DatabaseProvider)
					' Overload resolution picks the FillProperties that takes
					' MailRoomBatchDocumentLoadUnassigned from dr's declared type; the CType
					' leaves the object's type unchanged.
					FillProperties(CType(TempMailRoomBatchDocument, GartaNia.Fundamentals.Model.MailRoomBatchDocument), dr)
					retVal.Add(TempMailRoomBatchDocument)
				End While
			Finally
				' dr is still Nothing if opening the reader or building the wrapper throws, so
				' the reader itself is closed when no wrapper was created.
				If Not dr Is Nothing Then
					dr.Close()
				ElseIf Not reader Is Nothing Then
					reader.Close()
				End If
			End Try
			Return retVal
		End Function

		''' <summary>
		''' Copies one row from the wrapper into ObjectData. Two values are mapped rather than
		''' copied: MailRoomType, where -2 marks an exception record, and AssignedToString, which
		''' prefers a user name over a group name.
		''' </summary>
		Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.MailRoomBatchDocument, ByVal dr As MailRoomBatchDocumentLoadUnassigned)
			With ObjectData
				.Id = dr.Id
				.Approved = dr.Approved
				.AssignedTo = dr.AssignedTo
				.BatchName = dr.BatchName
				.Created = dr.Created
				.DocumentId = dr.DocumentId
				.Imported = dr.Imported
				.ProgressString = dr.ProgressString
				' Example: a row with 3 becomes the enum member whose value is 3, and
				' IsExceptionRecord is not assigned, so it keeps what the new object started with.
				' CType to an enum does not check that the number names a defined member.
				If dr.MailRoomType = -2 Then
					'if it is an exception record, get 0 value for this option.
					.MailRoomType = CType(0, GartaNia.Fundamentals.Enums.MailRoomBarcodeType)
					.IsExceptionRecord = True
				Else
					.MailRoomType = CType(dr.MailRoomType, GartaNia.Fundamentals.Enums.MailRoomBarcodeType)
				End If
				.AssignedToUserId = dr.AssignedToUserId
				.AssignedToGroupId = dr.AssignedToGroupId
				' Example: an empty or null user name with a group name set gives the group name.
				' A non-empty user name wins even when a group is also assigned. If both are
				' empty, the group value is used as read.
				If (String.IsNullOrEmpty(dr.AssignedToUserName)) Then
					.AssignedToString = dr.AssignedToGroupName
				Else
					.AssignedToString = dr.AssignedToUserName
				End If
				.FolderName = dr.FolderName
				.BatchGuid = dr.BatchGuid
				.DocumentTitle = dr.DocumentTitle
				.ScanningStation = dr.ScanningStation
				.OperatorId = dr.OperatorId
				.ExceptionString = dr.ExceptionString
			End With
		End Sub
		''' <summary>
		''' Opens the connection before Try, so only ExecuteReader failures are handled here, by
		''' closing the connection and rethrowing unchanged. CloseConnection ties the connection to
		''' the returned reader, so closing that reader also closes the connection.
		''' </summary>
		Private Function MailRoomBatchDocument_LoadUnassigned_DR() As SqlClient.SqlDataReader
			Dim dbConn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim sprocCommand As New SqlClient.SqlCommand("MailRoomBatchDocument_LoadUnapproved", dbConn)
			sprocCommand.CommandType = Data.CommandType.StoredProcedure
			dbConn.Open()
			Try
				Return sprocCommand.ExecuteReader(Data.CommandBehavior.CloseConnection)
			Catch
				dbConn.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Runs MailRoomBatchDocument_Delete for one Id and discards the affected-row count, so an
		''' Id with no matching row returns normally unless the procedure itself raises an error.
		''' </summary>
		Public Overrides Sub Delete(ByVal Id As Integer)

			Dim dbConn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim sprocCommand As New SqlClient.SqlCommand("MailRoomBatchDocument_Delete", dbConn)

			Try

				sprocCommand.Parameters.Add("@Id", SqlDbType.Int).Value = Id
				sprocCommand.CommandType = Data.CommandType.StoredProcedure
				dbConn.Open()
				sprocCommand.ExecuteNonQuery()

			Finally
				dbConn.Close()
			End Try

		End Sub

		''' <summary>
		''' Stores a free-text activity note; strings longer than 100 characters are truncated by
		''' the parameter size before they reach the server.
		''' </summary>
		Public Overrides Sub SaveServiceActivity(ByVal activityString As String)
			Dim dbConn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim sprocCommand As New SqlClient.SqlCommand("MailRoomBatchDocument_SaveServiceActivity", dbConn)

			Try

				sprocCommand.Parameters.Add("@activityString", SqlDbType.NVarChar, 100).Value = activityString
				sprocCommand.CommandType = Data.CommandType.StoredProcedure
				dbConn.Open()
				sprocCommand.ExecuteNonQuery()

			Finally
				dbConn.Close()
			End Try
		End Sub

		Public Overrides Function GetServiceActivity() As String
			Dim retString As String

			Dim dbConn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim sprocCommand As New SqlClient.SqlCommand("MailRoomBatchDocument_GetServiceActivity", dbConn)

			Try

				' With Output direction the size also bounds what comes back, so the returned text
				' is at most 100 characters.
				sprocCommand.Parameters.Add("@ResultString", SqlDbType.NVarChar, 100).Direction = Data.ParameterDirection.Output

				sprocCommand.CommandType = Data.CommandType.StoredProcedure
				dbConn.Open()
				sprocCommand.ExecuteNonQuery()
				'loading result 
				retString = sprocCommand.Parameters.Item("@ResultString").Value.ToString()

			Finally
				dbConn.Close()
			End Try

			Return retString
		End Function

		''' <summary>
		''' Same flow as LoadUnassigned, but against MailRoomBatchDocument_LoadDistributed and its
		''' own wrapper. When a column is added, the two FillProperties overloads and both wrappers
		''' have to be changed together.
		''' </summary>
		Public Overrides Function LoadDistributed() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MailRoomBatchDocument)
			Dim retVal As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MailRoomBatchDocument)
			Dim dr As MailRoomBatchDocumentLoadDistributed
			Dim reader As SqlClient.SqlDataReader = Nothing
			Try
				reader = Me.MailRoomBatchDocument_LoadDistributed_DR
				dr = New MailRoomBatchDocumentLoadDistributed(reader)
				While dr.Read
					Dim TempMailRoomBatchDocument As New GartaNia.Fundamentals.Model.MailRoomBatchDocument(Me.DatabaseProvider)
					FillProperties(CType(TempMailRoomBatchDocument, GartaNia.Fundamentals.Model.MailRoomBatchDocument), dr)
					retVal.Add(TempMailRoomBatchDocument)
				End While
			Finally
				' When only the raw reader exists, closing it also closes its connection, because
				' the helper opened it with CommandBehavior.CloseConnection.
				If Not dr Is Nothing Then
					dr.Close()
				ElseIf Not reader Is Nothing Then
					reader.Close()
				End If
			End Try
			Return retVal
		End Function

		''' <summary>
		''' Mirror of the unassigned FillProperties. It is needed because the two wrappers are
		''' separate nested types with no shared interface for these properties, and it applies the
		''' same -2 and user-name rules.
		''' </summary>
		Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.MailRoomBatchDocument, ByVal dr As MailRoomBatchDocumentLoadDistributed)
			With ObjectData
				.Id = dr.Id
				.Approved = dr.Approved
				.AssignedTo = dr.AssignedTo
				.BatchName = dr.BatchName
				.Created = dr.Created
				.DocumentId = dr.DocumentId
				.Imported = dr.Imported
				.ProgressString = dr.ProgressString
				' Here too, -2 is the exception-record marker; any other number is cast straight
				' to the enum.
				If dr.MailRoomType = -2 Then
					'if it is an exception record, get 0 value for this option.
					.MailRoomType = CType(0, GartaNia.Fundamentals.Enums.MailRoomBarcodeType)
					.IsExceptionRecord = True
				Else
					.MailRoomType = CType(dr.MailRoomType, GartaNia.Fundamentals.Enums.MailRoomBarcodeType)
				End If
				.AssignedToUserId = dr.AssignedToUserId
				.AssignedToGroupId = dr.AssignedToGroupId
				If (String.IsNullOrEmpty(dr.AssignedToUserName)) Then
					.AssignedToString = dr.AssignedToGroupName
				Else
					.AssignedToString = dr.AssignedToUserName
				End If
				.FolderName = dr.FolderName
				.BatchGuid = dr.BatchGuid
				.DocumentTitle = dr.DocumentTitle
				.ScanningStation = dr.ScanningStation
				.OperatorId = dr.OperatorId
				.ExceptionString = dr.ExceptionString
			End With
		End Sub
		''' <summary>
		''' Same ownership rule as the unassigned helper: the returned reader owns the open
		''' connection, and the caller must close it.
		''' </summary>
		Private Function MailRoomBatchDocument_LoadDistributed_DR() As SqlClient.SqlDataReader
			Dim dbConn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim sprocCommand As New SqlClient.SqlCommand("MailRoomBatchDocument_LoadDistributed", dbConn)
			sprocCommand.CommandType = Data.CommandType.StoredProcedure
			dbConn.Open()
			Try
				Return sprocCommand.ExecuteReader(Data.CommandBehavior.CloseConnection)
			Catch
				dbConn.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Records an exception against a batch. Widths differ from Save: the batch name is cut at
		''' 100 characters here but at 50 in Save, and the exception text allows up to 2000.
		''' </summary>
		Public Overrides Sub SaveException(ByVal batchName As String, ByVal scanningStation As String, ByVal batchGuid As String, ByVal exceptionString As String)

			Dim dbConn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim sprocCommand As New SqlClient.SqlCommand("MailRoomBatchDocument_SaveException", dbConn)

			Try

				sprocCommand.Parameters.Add("@batchGuid", SqlDbType.NVarChar, 128).Value = batchGuid
				sprocCommand.Parameters.Add("@exceptionString", SqlDbType.NVarChar, 2000).Value = exceptionString
				sprocCommand.Parameters.Add("@batchname", SqlDbType.NVarChar, 100).Value = batchName
				sprocCommand.Parameters.Add("@scanningStation", SqlDbType.NVarChar, 1000).Value = scanningStation

				sprocCommand.CommandType = Data.CommandType.StoredProcedure
				dbConn.Open()
				sprocCommand.ExecuteNonQuery()

			Finally
				dbConn.Close()
			End Try
		End Sub

		''' <summary>
		''' Column map for one result-set row. Each Private Integer field holds a column position,
		''' not a value, and the typed getters read the current row by that index through the base
		''' class helpers.
		''' </summary>
		Private Class MailRoomBatchDocumentLoadUnassigned
			Inherits Provider.StoredProcedureWrapperBase

			''' <summary>
			''' These ordinals are set only in GetOrdinal; before that they are all 0.
			''' </summary>
			Private _Id As Integer
			Private _BatchName As Integer
			Private _DocumentId As Integer
			Private _Imported As Integer
			Private _Approved As Integer
			Private _Created As Integer
			Private _AssignedTo As Integer
			Private _MailRoomType As Integer
			Private _ProgressString As Integer
			Private _AssignedToUserId As Integer
			Private _AssignedToGroupId As Integer
			Private _AssignedToUserName As Integer
			Private _AssignedToGroupName As Integer
			Private _FolderName As Integer
			Private _BatchGuid As Integer
			Private _DocumentTitle As Integer
			Private _ScanningStation As Integer
			Private _OperatorId As Integer
			Private _ExceptionString As Integer

			Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			''' <summary>
			''' Looks up each column by name, so the procedure may reorder its columns freely, but a
			''' missing or renamed column makes SqlDataReader.GetOrdinal throw
			''' IndexOutOfRangeException. The lookup falls back to a case-insensitive match, so the
			''' lowercase n in AssignedToGroupname does not need the same casing in the result set.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_Id = SQLDataReader.GetOrdinal("Id")
				_BatchName = SQLDataReader.GetOrdinal("BatchName")
				_DocumentId = SQLDataReader.GetOrdinal("DocumentId")
				_Imported = SQLDataReader.GetOrdinal("Imported")
				_Approved = SQLDataReader.GetOrdinal("Approved")
				_Created = SQLDataReader.GetOrdinal("Created")
				_AssignedTo = SQLDataReader.GetOrdinal("AssignedTo")
				_MailRoomType = SQLDataReader.GetOrdinal("MailRoomType")
				_ProgressString = SQLDataReader.GetOrdinal("ProgressString")
				_AssignedToUserId = SQLDataReader.GetOrdinal("AssignedToUserId")
				_AssignedToGroupId = SQLDataReader.GetOrdinal("AssignedToGroupId")
				_AssignedToUserName = SQLDataReader.GetOrdinal("AssignedToUserName")
				_AssignedToGroupName = SQLDataReader.GetOrdinal("AssignedToGroupname")
				_FolderName = SQLDataReader.GetOrdinal("FolderName")
				_BatchGuid = SQLDataReader.GetOrdinal("BatchGuid")
				_DocumentTitle = SQLDataReader.GetOrdinal("DocumentTitle")
				_ScanningStation = SQLDataReader.GetOrdinal("ScanningStation")
				_OperatorId = SQLDataReader.GetOrdinal("OperatorId")
				_ExceptionString = SQLDataReader.GetOrdinal("ExceptionString")
			End Sub

			''' <summary>
			''' Getters read the row the reader currently points at, so they are meaningful only
			''' between a Read that returned True and the next Read or Close.
			''' </summary>
			Public ReadOnly Property Id() As Integer
				Get
					Return GetInteger(_Id)
				End Get
			End Property
			Public ReadOnly Property BatchName() As String
				Get
					Return GetString(_BatchName)
				End Get
			End Property
			Public ReadOnly Property DocumentId() As Integer
				Get
					Return GetInteger(_DocumentId)
				End Get
			End Property
			Public ReadOnly Property Imported() As Boolean
				Get
					Return GetBoolean(_Imported)
				End Get
			End Property
			Public ReadOnly Property Approved() As Boolean
				Get
					Return GetBoolean(_Approved)
				End Get
			End Property
			Public ReadOnly Property Created() As DateTime
				Get
					Return GetDateTime(_Created)
				End Get
			End Property
			Public ReadOnly Property AssignedTo() As String
				Get
					Return GetString(_AssignedTo)
				End Get
			End Property
			Public ReadOnly Property MailRoomType() As Integer
				Get
					Return GetInteger(_MailRoomType)
				End Get
			End Property
			Public ReadOnly Property ProgressString() As String
				Get
					Return GetString(_ProgressString)
				End Get
			End Property
			Public ReadOnly Property AssignedToUserId() As Integer
				Get
					Return GetInteger(_AssignedToUserId)
				End Get
			End Property
			Public ReadOnly Property AssignedToGroupId() As Integer
				Get
					Return GetInteger(_AssignedToGroupId)
				End Get
			End Property
			Public ReadOnly Property AssignedToUserName() As String
				Get
					Return GetString(_AssignedToUserName)
				End Get
			End Property
			Public ReadOnly Property AssignedToGroupName() As String
				Get
					Return GetString(_AssignedToGroupName)
				End Get
			End Property
			Public ReadOnly Property FolderName() As String
				Get
					Return GetString(_FolderName)
				End Get
			End Property
			Public ReadOnly Property BatchGuid() As String
				Get
					Return GetString(_BatchGuid)
				End Get
			End Property
			Public ReadOnly Property DocumentTitle() As String
				Get
					Return GetString(_DocumentTitle)
				End Get
			End Property
			Public ReadOnly Property ScanningStation() As String
				Get
					Return GetString(_ScanningStation)
				End Get
			End Property
			Public ReadOnly Property OperatorId() As Integer
				Get
					Return GetInteger(_OperatorId)
				End Get
			End Property
			Public ReadOnly Property ExceptionString() As String
				Get
					Return GetString(_ExceptionString)
				End Get
			End Property
		End Class

		''' <summary>
		''' Same column map for the distributed result set. It is kept as a separate type so
		''' LoadDistributed has its own FillProperties overload, and its names must match that
		''' procedure's output columns.
		''' </summary>
		Private Class MailRoomBatchDocumentLoadDistributed
			Inherits Provider.StoredProcedureWrapperBase

			Private _Id As Integer
			Private _BatchName As Integer
			Private _DocumentId As Integer
			Private _Imported As Integer
			Private _Approved As Integer
			Private _Created As Integer
			Private _AssignedTo As Integer
			Private _MailRoomType As Integer
			Private _ProgressString As Integer
			Private _AssignedToUserId As Integer
			Private _AssignedToGroupId As Integer
			Private _AssignedToUserName As Integer
			Private _AssignedToGroupName As Integer
			Private _FolderName As Integer
			Private _BatchGuid As Integer
			Private _DocumentTitle As Integer
			Private _ScanningStation As Integer
			Private _OperatorId As Integer
			Private _ExceptionString As Integer

			Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			''' <summary>
			''' Same name lookups as the unassigned wrapper; a column added to one procedure's
			''' output has to be added here separately.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_Id = SQLDataReader.GetOrdinal("Id")
				_BatchName = SQLDataReader.GetOrdinal("BatchName")
				_DocumentId = SQLDataReader.GetOrdinal("DocumentId")
				_Imported = SQLDataReader.GetOrdinal("Imported")
				_Approved = SQLDataReader.GetOrdinal("Approved")
				_Created = SQLDataReader.GetOrdinal("Created")
				_AssignedTo = SQLDataReader.GetOrdinal("AssignedTo")
				_MailRoomType = SQLDataReader.GetOrdinal("MailRoomType")
				_ProgressString = SQLDataReader.GetOrdinal("ProgressString")
				_AssignedToUserId = SQLDataReader.GetOrdinal("AssignedToUserId")
				_AssignedToGroupId = SQLDataReader.GetOrdinal("AssignedToGroupId")
				_AssignedToUserName = SQLDataReader.GetOrdinal("AssignedToUserName")
				_AssignedToGroupName = SQLDataReader.GetOrdinal("AssignedToGroupname")
				_FolderName = SQLDataReader.GetOrdinal("FolderName")
				_BatchGuid = SQLDataReader.GetOrdinal("BatchGuid")
				_DocumentTitle = SQLDataReader.GetOrdinal("DocumentTitle")
				_ScanningStation = SQLDataReader.GetOrdinal("ScanningStation")
				_OperatorId = SQLDataReader.GetOrdinal("OperatorId")
				_ExceptionString = SQLDataReader.GetOrdinal("ExceptionString")
			End Sub

			Public ReadOnly Property Id() As Integer
				Get
					Return GetInteger(_Id)
				End Get
			End Property
			Public ReadOnly Property BatchName() As String
				Get
					Return GetString(_BatchName)
				End Get
			End Property
			Public ReadOnly Property DocumentId() As Integer
				Get
					Return GetInteger(_DocumentId)
				End Get
			End Property
			Public ReadOnly Property Imported() As Boolean
				Get
					Return GetBoolean(_Imported)
				End Get
			End Property
			Public ReadOnly Property Approved() As Boolean
				Get
					Return GetBoolean(_Approved)
				End Get
			End Property
			Public ReadOnly Property Created() As DateTime
				Get
					Return GetDateTime(_Created)
				End Get
			End Property
			Public ReadOnly Property AssignedTo() As String
				Get
					Return GetString(_AssignedTo)
				End Get
			End Property
			Public ReadOnly Property MailRoomType() As Integer
				Get
					Return GetInteger(_MailRoomType)
				End Get
			End Property
			Public ReadOnly Property ProgressString() As String
				Get
					Return GetString(_ProgressString)
				End Get
			End Property
			Public ReadOnly Property AssignedToUserId() As Integer
				Get
					Return GetInteger(_AssignedToUserId)
				End Get
			End Property
			Public ReadOnly Property AssignedToGroupId() As Integer
				Get
					Return GetInteger(_AssignedToGroupId)
				End Get
			End Property
			Public ReadOnly Property AssignedToUserName() As String
				Get
					Return GetString(_AssignedToUserName)
				End Get
			End Property
			Public ReadOnly Property AssignedToGroupName() As String
				Get
					Return GetString(_AssignedToGroupName)
				End Get
			End Property
			Public ReadOnly Property FolderName() As String
				Get
					Return GetString(_FolderName)
				End Get
			End Property
			Public ReadOnly Property BatchGuid() As String
				Get
					Return GetString(_BatchGuid)
				End Get
			End Property
			Public ReadOnly Property DocumentTitle() As String
				Get
					Return GetString(_DocumentTitle)
				End Get
			End Property
			Public ReadOnly Property ScanningStation() As String
				Get
					Return GetString(_ScanningStation)
				End Get
			End Property
			Public ReadOnly Property OperatorId() As Integer
				Get
					Return GetInteger(_OperatorId)
				End Get
			End Property
			''' <summary>
			''' Only read on load: Save does not send this value, and it is written through
			''' SaveException.
			''' </summary>
			Public ReadOnly Property ExceptionString() As String
				Get
					Return GetString(_ExceptionString)
				End Get
			End Property
		End Class
	End Class
End Namespace
