' Stores and reads recycle-bin queue entries in SQL Server through stored procedures, and checks
' per document whether it is queued or already gone. Save sends the entry's editable fields, the
' current user and an ID string, and returns the procedure's return value. LoadAll and LoadById
' read rows through the nested QueueEntryLoadAll wrapper, which caches column positions and
' exposes typed values. FillProperties then copies those values onto a new domain entry and adds
' the creator's display name. Every method opens its own connection and releases it through
' Finally, Using or CommandBehavior.CloseConnection, so no connection is shared between calls.
Imports System.Data
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.RecycleBin

Namespace Model.Providers.Database.RecycleBin
	Public Class QueueEntry
		Inherits GartaNia.Fundamentals.Model.Providers.RecycleBin.QueueEntry

		''' <summary>
		''' The constructor only accepts a Database.Provider, which is what lets this cast from the
		''' base Provider succeed.
		''' </summary>
		Private ReadOnly Property DatabaseProvider() As Database.Provider
			Get
				Return CType(Me.Provider, Database.Provider)
			End Get
		End Property

		Public Sub New(ByVal provider As Database.Provider)
			MyBase.New(provider)
		End Sub

		Public Overrides Function Save(ByVal queueEntry As GartaNia.Fundamentals.Model.RecycleBin.QueueEntry, Optional ByVal deletedDocumentsIds As String = "") As Integer
			Dim returnId As Integer = 0
			Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim sqlCommand As New SqlCommand("RecycleBinQueueEntry_Save", sqlConnection)

			Try
				sqlCommand.Parameters.Add("@Id", SqlDbType.Int).Value = queueEntry.Id
				' Enum values are sent as their underlying integers into TinyInt parameters.
				' LoadAll reads them back the same way.
				sqlCommand.Parameters.Add("@Type", SqlDbType.TinyInt).Value = CInt(queueEntry.Type)
				sqlCommand.Parameters.Add("@CreatedBy", SqlDbType.Int).Value = queueEntry.CreatedBy
				sqlCommand.Parameters.Add("@BeforeDateType", SqlDbType.TinyInt).Value = CInt(queueEntry.BeforeDateType)
				sqlCommand.Parameters.Add("@BeforeDate", SqlDbType.DateTime).Value = queueEntry.BeforeDate
				sqlCommand.Parameters.Add("@Status", SqlDbType.TinyInt).Value = CInt(queueEntry.Status)
				sqlCommand.Parameters.Add("@DocumentTypeListString", SqlDbType.NVarChar, -1).Value = queueEntry.DocumentTypeListString
				sqlCommand.Parameters.Add("@DocumentDirectionListString", SqlDbType.NVarChar, -1).Value = queueEntry.DocumentDirectionListString
				sqlCommand.Parameters.Add("@DocumentStatusListString", SqlDbType.NVarChar, -1).Value = queueEntry.DocumentStatusListString

				' ModifiedBy comes from the provider's current user, not from the entry, so
				' whoever calls Save is recorded as the modifier.
				sqlCommand.Parameters.Add("@ModifiedBy", SqlDbType.Int).Value = Me.Provider.UserId
				sqlCommand.Parameters.Add("@DocumentsToDeleteFromRBIds", SqlDbType.NVarChar, -1).Value = deletedDocumentsIds

				' The procedure's RETURN value is captured here and read after ExecuteNonQuery. It
				' becomes the method result, and stays 0 only if an exception skips the
				' assignment.
				sqlCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
				sqlCommand.CommandType = CommandType.StoredProcedure
				sqlConnection.Open()
				sqlCommand.ExecuteNonQuery()
				returnId = CInt(sqlCommand.Parameters("@ReturnId").Value)
			Finally
				' The state check is needed because Open itself may have thrown, leaving nothing
				' to close.
				If sqlConnection.State = ConnectionState.Open Then
					sqlConnection.Close()
				End If
			End Try
			Return returnId
		End Function

		Public Overrides Function LoadDocumentIdList(id As Integer, lastDocumentId As Integer) As GartaNiaObjectList(Of Integer)
			Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim sqlCommand As New SqlCommand("RecycleBinQueueEntry_LoadDocumentIdList", sqlConnection)
			' This uses the provider's heavy timeout instead of the default command timeout, since
			' the procedure may scan many documents.
			sqlCommand.CommandTimeout = Me.DatabaseProvider.HeavySqlCommandTimeoutSeconds

			Dim objectList As New GartaNiaObjectList(Of Integer)
			Try
				sqlCommand.Parameters.Add("@Id", SqlDbType.Int).Value = id
				sqlCommand.Parameters.Add("@LastDocumentId", SqlDbType.Int).Value = lastDocumentId
				sqlCommand.CommandType = CommandType.StoredProcedure
				sqlConnection.Open()
				Dim sqlDataReader As SqlDataReader = sqlCommand.ExecuteReader()
				While sqlDataReader.Read()
					' Only the first column of each row is used, converted with CInt. Zero rows
					' give an empty list, not Nothing.
					objectList.Add(CInt(sqlDataReader.Item(0)))
				End While
			Finally
				sqlConnection.Close()
			End Try
			Return objectList
		End Function

		Public Overrides Function LoadDocumentIdListDeletedFromRecycleBin(id As Integer, lastDocumentId As Integer) As GartaNiaObjectList(Of Integer)
			Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim sqlCommand As New SqlCommand("RecycleBinQueueEntry_LoadDocumentIdListDeletedFromRecycleBin", sqlConnection)
			' This mirrors LoadDocumentIdList and differs only in the procedure called, so the
			' same timeout, paging argument and first-column read apply.
			sqlCommand.CommandTimeout = Me.DatabaseProvider.HeavySqlCommandTimeoutSeconds

			Dim objectList As New GartaNiaObjectList(Of Integer)
			Try
				sqlCommand.Parameters.Add("@Id", SqlDbType.Int).Value = id
				sqlCommand.Parameters.Add("@LastDocumentId", SqlDbType.Int).Value = lastDocumentId
				sqlCommand.CommandType = CommandType.StoredProcedure
				sqlConnection.Open()
				Dim sqlDataReader As SqlDataReader = sqlCommand.ExecuteReader()
				While sqlDataReader.Read()
					objectList.Add(CInt(sqlDataReader.Item(0)))
				End While
			Finally
				sqlConnection.Close()
			End Try
			Return objectList
		End Function

		''' <summary>
		''' Any rows the procedure returns are read into a local list that is not returned. The
		''' result is True whenever the procedure completes, and any exception propagates after the
		''' connection is closed.
		''' </summary>
		Public Overrides Function DeleteDocumentFromRecycleBinQueue(documentId As Integer) As Boolean
			Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim sqlCommand As New SqlCommand("RecycleBinQueueEntry_DeleteDocumentFromRecycleBinQueue", sqlConnection)
			sqlCommand.CommandTimeout = Me.DatabaseProvider.HeavySqlCommandTimeoutSeconds

			Dim objectList As New GartaNiaObjectList(Of Integer)
			Try
				sqlCommand.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
				sqlCommand.CommandType = CommandType.StoredProcedure
				sqlConnection.Open()
				Dim sqlDataReader As SqlDataReader = sqlCommand.ExecuteReader()
				While sqlDataReader.Read()
					objectList.Add(CInt(sqlDataReader.Item(0)))
				End While
			Finally
				sqlConnection.Close()
			End Try
			Return True
		End Function

		Public Overrides Function LoadAll(type As GartaNia.Fundamentals.Model.RecycleBin.QueueEntry.QueueEntryType, status As GartaNia.Fundamentals.Model.RecycleBin.QueueEntry.QueueEntryStatus) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.RecycleBin.QueueEntry)
			Dim objectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.RecycleBin.QueueEntry)
			Dim sdr As QueueEntryLoadAll = Nothing
			Dim obj As GartaNia.Fundamentals.Model.RecycleBin.QueueEntry
			Try
				' The reader owns its connection through CloseConnection, so closing the wrapper
				' in Finally is what releases the database connection.
				sdr = New QueueEntryLoadAll(Me.QueueEntryLoadAll_DR(type, status))
				While sdr.Read()
					' Each row gets a fresh entry bound to this provider, and FillProperties does
					' one extra user lookup per row.
					obj = New GartaNia.Fundamentals.Model.RecycleBin.QueueEntry(Me.DatabaseProvider)
					Me.FillProperties(obj, sdr)
					objectList.Add(obj)
				End While
			Finally
				If sdr IsNot Nothing Then
					sdr.Close()
				End If
			End Try

			Return objectList
		End Function

		Public Overrides Function LoadById(id As Integer) As GartaNia.Fundamentals.Model.RecycleBin.QueueEntry
			Dim obj As GartaNia.Fundamentals.Model.RecycleBin.QueueEntry = Nothing
			Dim sdr As QueueEntryLoadAll = Nothing
			Try
				sdr = New QueueEntryLoadAll(Me.QueueEntryLoadById_DR(id))
				' Only the first row is used. If no row matches, the method returns Nothing
				' instead of throwing.
				If sdr.Read() Then
					obj = New GartaNia.Fundamentals.Model.RecycleBin.QueueEntry(Me.DatabaseProvider)
					Me.FillProperties(obj, sdr)
				End If
			Finally
				If sdr IsNot Nothing Then
					sdr.Close()
				End If
			End Try
			Return obj
		End Function

		Public Overrides Function AllDocumentsInDeletionQueue(documentIDsList As String) As Boolean
			' Outer spaces and stray commas are stripped first. For example, " 12,15, " becomes
			' "12,15" and splits into 12 and 15, while ",," becomes empty and returns False. Inner
			' gaps such as "12,,15" yield an empty piece that CInt rejects with an exception.
			documentIDsList = documentIDsList.Trim().Trim(","c)
			If documentIDsList.Trim() = "" Then
				Return False
			End If
			Dim tmpDocumentIdsArray As String() = documentIDsList.Split(","c)
			' The check runs one database call per ID and stops at the first ID that is not
			' queued. An input of "5,8,9" where 8 is not queued never queries 9.
			For Each tmpDocumentId As String In tmpDocumentIdsArray
				If Not DocumentInDeletionQueue_DR(CInt(tmpDocumentId)) Then
					Return False
				End If
			Next
			Return True
		End Function

		Public Overrides Function AllDocumentsAreDeletedFromRB(documentIDsList As String) As Boolean
			' Trimming and splitting follow the same rules as AllDocumentsInDeletionQueue,
			' including False for an empty list and the early exit on the first failing ID.
			documentIDsList = documentIDsList.Trim().Trim(","c)
			If documentIDsList.Trim() = "" Then
				Return False
			End If
			Dim tmpDocumentIdsArray As String() = documentIDsList.Split(","c)
			For Each tmpDocumentId As String In tmpDocumentIdsArray
				If Not DocumentDeletedFromRB_DR(CInt(tmpDocumentId)) Then
					Return False
				End If
			Next
			Return True
		End Function


		Private Function DocumentInDeletionQueue_DR(ByVal documentId As Integer) As Boolean
			Using sqlConnection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
				Dim sqlCommand As New SqlCommand("RecycleBinQueueEntry_DocumentInDeletionQueue", sqlConnection)
				sqlCommand.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
				sqlCommand.CommandType = CommandType.StoredProcedure
				sqlConnection.Open()
				Using sdr As SqlDataReader = sqlCommand.ExecuteReader()
					' No row counts as "not queued". Otherwise the first column must be an int,
					' and any nonzero value means queued.
					If Not sdr.Read() Then
						Return False
					End If
					Return sdr.GetInt32(0) <> 0
				End Using
			End Using
		End Function


		Private Function DocumentDeletedFromRB_DR(ByVal documentId As Integer) As Boolean
			Dim sqlConnection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
			' A document counts as deleted from the recycle bin when Document_SelectById returns
			' no rows for it under the current user. Zero rows for ID 42 gives True, and one row
			' gives False.
			Dim sqlCommand As New SqlCommand("Document_SelectById", sqlConnection)
			sqlCommand.Parameters.Add("@Id", SqlDbType.Int).Value = documentId
			sqlCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = Me.DatabaseProvider.UserId
			sqlCommand.CommandType = CommandType.StoredProcedure
			sqlConnection.Open()
			' CloseConnection closes the connection when the reader is disposed; the Finally also
			' closes it when the reader is never created.
			Try
				Using sdr As SqlDataReader = sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
					Return Not sdr.HasRows
				End Using
			Finally
				sqlConnection.Close()
			End Try
		End Function


		''' <summary>
		''' The caller owns the returned reader, and closing it also closes the connection through
		''' CloseConnection. If ExecuteReader throws, there is no reader to hand back, so the Catch
		''' closes the connection before rethrowing.
		''' </summary>
		Private Function QueueEntryLoadById_DR(ByVal id As Integer) As SqlDataReader
			Dim sqlConnection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
			Dim sqlCommand As New SqlCommand("RecycleBinQueueEntry_LoadById", sqlConnection)
			sqlCommand.Parameters.Add("@Id", SqlDbType.Int).Value = id
			sqlCommand.CommandType = CommandType.StoredProcedure
			sqlConnection.Open()
			Try
				Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				sqlConnection.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' This follows the same ownership rule as QueueEntryLoadById_DR, filtered by type and
		''' status passed as TinyInt integers.
		''' </summary>
		Private Function QueueEntryLoadAll_DR(ByVal type As GartaNia.Fundamentals.Model.RecycleBin.QueueEntry.QueueEntryType, ByVal status As GartaNia.Fundamentals.Model.RecycleBin.QueueEntry.QueueEntryStatus) As SqlDataReader
			Dim sqlConnection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
			Dim sqlCommand As New SqlCommand("RecycleBinQueueEntry_LoadAll", sqlConnection)
			sqlCommand.Parameters.Add("@Type", SqlDbType.TinyInt).Value = CInt(type)
			sqlCommand.Parameters.Add("@Status", SqlDbType.TinyInt).Value = CInt(status)
			sqlCommand.CommandType = CommandType.StoredProcedure
			sqlConnection.Open()
			Try
				Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				sqlConnection.Close()
				Throw
			End Try
		End Function

		Private Sub FillProperties(ByVal objectData As GartaNia.Fundamentals.Model.RecycleBin.QueueEntry, ByVal dr As QueueEntryLoadAll)
			With objectData
				.Id = dr.Id
				.Type = dr.Type
				.CreatedBy = dr.CreatedBy
				' CreatedBy is assigned before this lookup because the lookup reads .CreatedBy
				' from the object being filled. This costs one user load per entry.
				.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, .CreatedBy).DisplayName
				.Created = dr.Created
				.BeforeDate = dr.BeforeDate
				.BeforeDateType = dr.BeforeDateType
				.Status = dr.Status
				.DocumentTypeListString = dr.DocumentTypeListString
				.DocumentDirectionListString = dr.DocumentDirectionListString
				.DocumentStatusListString = dr.DocumentStatusListString
			End With
		End Sub

		''' <summary>
		''' This wraps a SqlDataReader so rows are read by cached column position rather than by
		''' name on every access. Its properties read the row the reader currently points at.
		''' </summary>
		Private Class QueueEntryLoadAll
			Inherits Database.Provider.StoredProcedureWrapperBase

			Public Sub New(dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			''' <summary>
			''' These fields hold column ordinals, not row values, which is why they are all Integer
			''' even for the date and string columns.
			''' </summary>
			Private _Id As Integer
			Private _Type As Integer
			Private _CreatedBy As Integer
			Private _Created As Integer
			Private _BeforeDate As Integer
			Private _BeforeDateType As Integer
			Private _Status As Integer
			Private _DocumentTypeListString As Integer
			Private _DocumentDirectionListString As Integer
			Private _DocumentStatusListString As Integer

			''' <summary>
			''' This looks up each column position once by name. A result set missing any of these
			''' columns makes the lookup fail instead of reading the wrong column.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
				_Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
				_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				_BeforeDate = GartaNiaDB.SQLDataReader.GetOrdinal("BeforeDate")
				_BeforeDateType = GartaNiaDB.SQLDataReader.GetOrdinal("BeforeDateType")
				_Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
				_DocumentTypeListString = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeListString")
				_DocumentDirectionListString = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentDirectionListString")
				_DocumentStatusListString = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStatusListString")
			End Sub

			Public ReadOnly Property Id As Integer
				Get
					Return GartaNiaDB.GetInteger(_Id)
				End Get
			End Property
			Public ReadOnly Property [Type] As GartaNia.Fundamentals.Model.RecycleBin.QueueEntry.QueueEntryType
				Get
					' The stored integer is cast straight to the enum without a range check, so an
					' unknown number becomes an undefined enum value rather than an error.
					Return CType(GartaNiaDB.GetInteger(_Type), GartaNia.Fundamentals.Model.RecycleBin.QueueEntry.QueueEntryType)
				End Get
			End Property
			Public ReadOnly Property CreatedBy As Integer
				Get
					Return GartaNiaDB.GetInteger(_CreatedBy)
				End Get
			End Property
			Public ReadOnly Property Created As Date
				Get
					Return GartaNiaDB.GetDateTime(_Created)
				End Get
			End Property
			Public ReadOnly Property BeforeDate As Date
				Get
					Return GartaNiaDB.GetDateTime(_BeforeDate)
				End Get
			End Property
			Public ReadOnly Property BeforeDateType As GartaNia.Fundamentals.Model.RecycleBin.QueueEntry.QueueEntryBeforeDateType
				Get
					Return CType(GartaNiaDB.GetInteger(_BeforeDateType), GartaNia.Fundamentals.Model.RecycleBin.QueueEntry.QueueEntryBeforeDateType)
				End Get
			End Property
			Public ReadOnly Property Status As GartaNia.Fundamentals.Model.RecycleBin.QueueEntry.QueueEntryStatus
				Get
					Return CType(GartaNiaDB.GetInteger(_Status), GartaNia.Fundamentals.Model.RecycleBin.QueueEntry.QueueEntryStatus)
				End Get
			End Property
			''' <summary>
			''' The three list strings are passed through unchanged. Their format is whatever Save
			''' wrote from the entry's matching properties.
			''' </summary>
			Public ReadOnly Property DocumentTypeListString As String
				Get
					Return GartaNiaDB.GetString(_DocumentTypeListString)
				End Get
			End Property
			Public ReadOnly Property DocumentDirectionListString As String
				Get
					Return GartaNiaDB.GetString(_DocumentDirectionListString)
				End Get
			End Property
			Public ReadOnly Property DocumentStatusListString As String
				Get
					Return GartaNiaDB.GetString(_DocumentStatusListString)
				End Get
			End Property
		End Class
	End Class
End Namespace
