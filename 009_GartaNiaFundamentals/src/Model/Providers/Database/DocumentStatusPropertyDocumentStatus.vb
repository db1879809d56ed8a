' Reads and writes the links between document statuses and document status properties in SQL
' Server, doing every step through stored procedures. Each load method gets a SqlDataReader from a
' private helper, wraps it in a nested reader class that caches column ordinals, and builds one
' Model.DocumentStatusPropertyDocumentStatus per row through the FillProperties overload that
' matches the wrapper type. Save and Delete each open their own connection for a single procedure
' call. SaveListByDocumentStatus combines a load, saves and deletes so the stored links of one
' status end up matching a given list. Every model object is created with DatabaseProvider, the
' base Provider cast to Database.Provider.
#Region " Imports "

Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Documents
Imports Microsoft.Data.SqlClient

#End Region

Namespace Model.Providers.Database

	#Region " DocumentStatusPropertyDocumentStatus "

	Public Class DocumentStatusPropertyDocumentStatus
		Inherits Providers.DocumentStatusPropertyDocumentStatus

		#Region " Constructors "

		Public Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

		#End Region

		#Region " Private Properties "

		''' <summary>
		''' CType throws InvalidCastException when the provider given to the constructor is not a
		''' Database.Provider, so every method here needs one.
		''' </summary>
		Private ReadOnly Property DatabaseProvider() As Database.Provider
			Get
				Return CType(Me.Provider, Database.Provider)
			End Get
		End Property

		#End Region

		#Region " Methods "

		#Region " Delete "

		''' <summary>
		''' Removes the single link identified by both ids together.
		''' </summary>
		Public Overrides Sub Delete(ByVal documentStatusPropertyId As Integer, ByVal documentStatusId As Integer)

			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)

			' create command
			Dim cm As New SqlCommand("DocumentStatusPropertyDocumentStatus_Delete", cn)

			Try
				' add parameters
				cm.Parameters.Add("@DocumentStatusPropertyId", SqlDbType.Int).Value = documentStatusPropertyId
				cm.Parameters.Add("@DocumentStatusId", SqlDbType.Int).Value = documentStatusId

				' execute command
				cm.CommandType = CommandType.StoredProcedure
				' The connection is opened only after the parameters are set, and the Finally
				' block closes it whether or not the procedure throws.
				cn.Open()
				cm.ExecuteNonQuery()
			Finally
				' cleanup
				cn.Close()
			End Try

		End Sub

		#End Region

		#Region " LoadByDocumentStatus "

		''' <summary>
		''' The caller's documentStatus instance is attached to every row, because this procedure's
		''' columns carry only the property id and name. A Nothing documentStatus throws at the
		''' reader call, before any reader exists, so the Finally block skips Close. No rows gives
		''' an empty list, never Nothing.
		''' </summary>
		Public Overrides Function LoadByDocumentStatus(documentStatus As Model.DocumentStatus) As GartaNiaObjectList(Of Model.DocumentStatusPropertyDocumentStatus)

			Dim list As New GartaNiaObjectList(Of Model.DocumentStatusPropertyDocumentStatus)
			Dim dr As DocumentStatusPropertyDocumentStatusLoadByDocumentStatus = Nothing
			Try
				dr = New DocumentStatusPropertyDocumentStatusLoadByDocumentStatus(Me.DocumentStatusPropertyDocumentStatusLoadByDocumentStatus_DR(documentStatus.DocumentStatusId))
				' get objects
				While dr.Read()

					' create object
					Dim ObjectData As New Model.DocumentStatusPropertyDocumentStatus(Me.DatabaseProvider)

					' attach DocumentStatus
					ObjectData.DocumentStatus = documentStatus

					' fill properties
					Me.FillProperties(ObjectData, dr)

					' add to the list
					list.Add(ObjectData)
				End While
			Finally
				' cleanup
				If Not dr Is Nothing Then
					' The helper opened the reader with CommandBehavior.CloseConnection, so its
					' connection is released only when the reader is closed here.
					dr.Close()
				End If
			End Try
			Return list

		End Function

		''' <summary>
		''' Fills only the property's id and name, matching the two columns of the
		''' LoadByDocumentStatus wrapper. The status is already attached by the caller.
		''' </summary>
		Private Sub FillProperties(ByVal ObjectData As Model.DocumentStatusPropertyDocumentStatus, ByVal dr As DocumentStatusPropertyDocumentStatusLoadByDocumentStatus)

			' create use for object
			Dim _DocumentStatusProperty As New Model.DocumentStatusProperty(Me.DatabaseProvider)
			_DocumentStatusProperty.DocumentStatusPropertyId = dr.DocumentStatusPropertyId
			_DocumentStatusProperty.DocumentStatusPropertyName = dr.DocumentStatusPropertyName
			' attach DocumentStatusProperty
			ObjectData.DocumentStatusProperty = _DocumentStatusProperty

		End Sub

		#End Region

		#Region " LoadByDocumentStatusPropertyId "

		''' <summary>
		''' Builds a new DocumentStatus and a new DocumentStatusProperty for every row, so two rows
		''' with the same status do not share an instance. Only Status is copied onto the status,
		''' not Sort.
		''' </summary>
		Private Sub FillProperties(ByVal objectData As Model.DocumentStatusPropertyDocumentStatus, ByVal dr As DocumentStatusPropertyDocumentStatusLoadByDocumentStatusPropertyId)

			' create use for object
			Dim _DocumentStatus As New Model.DocumentStatus(Me.DatabaseProvider)
			Dim _DocumentStatusProperty As New Model.DocumentStatusProperty(Me.DatabaseProvider)
			_DocumentStatusProperty.DocumentStatusPropertyId = dr.DocumentStatusPropertyId
			_DocumentStatusProperty.DocumentStatusPropertyName = dr.DocumentStatusPropertyName
			' attach DocumentStatus
			_DocumentStatus.DocumentStatusId = dr.DocumentStatusId
			_DocumentStatus.Status = dr.Status
			objectData.DocumentStatus = _DocumentStatus
			objectData.DocumentStatusProperty = _DocumentStatusProperty

		End Sub

		#End Region

		#Region " Save "

		''' <summary>
		''' Passes both ids to the save procedure. Any check for an existing link happens inside the
		''' procedure.
		''' </summary>
		Public Overrides Sub Save(ByVal documentStatusPropertyId As Integer, ByVal documentStatusId As Integer)

			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)

			' create command
			Dim cm As New SqlCommand("DocumentStatusPropertyDocumentStatus_Save", cn)

			Try
				' add parameters
				cm.Parameters.Add("@DocumentStatusPropertyId", SqlDbType.Int).Value = documentStatusPropertyId
				cm.Parameters.Add("@DocumentStatusId", SqlDbType.Int).Value = documentStatusId

				' execute command
				cm.CommandType = CommandType.StoredProcedure
				cn.Open()
				cm.ExecuteNonQuery()
			Finally
				' cleanup
				cn.Close()
			End Try

		End Sub

		#End Region

		#Region " SaveListByDocumentStatus "
		''' <summary>
		''' Makes the stored links of one status match the given list. It reads the current links
		''' first, saves each listed item, and then deletes every stored link whose property id is
		''' not in the list. Example: stored {1,2}, given {2,3}. Save(2) and Save(3) run, then
		''' stored 1 is missing from the list and is deleted, while 2 is kept, leaving {2,3}. An
		''' empty list deletes every stored link. A Nothing list throws in the save loop.
		''' </summary>
		Public Overrides Sub SaveListByDocumentStatus(documentStatusId As Integer, documentStatusPropertyDocumentStatusList As GartaNiaObjectList(Of Model.DocumentStatusPropertyDocumentStatus))
			Model.DocumentStatusProperty.LoadAll(Me.DatabaseProvider)
			Dim dbDocumentStatus As Model.DocumentStatus = Me.DatabaseProvider.DocumentStatus.LoadById(documentStatusId)

			Dim dbDocumentStatusList As GartaNiaObjectList(Of Model.DocumentStatusPropertyDocumentStatus) = Nothing
			' When LoadById returns Nothing, no stored list is read, so the method only saves and
			' deletes nothing.
			If Not dbDocumentStatus Is Nothing Then
				dbDocumentStatusList = Me.DatabaseProvider.DocumentStatusPropertyDocumentStatus.LoadByDocumentStatus(dbDocumentStatus)
			End If

			' now save status
			For Each item As Model.DocumentStatusPropertyDocumentStatus In documentStatusPropertyDocumentStatusList
				' The link is saved under the documentStatusId argument, not item.DocumentStatus.
				' Each item must have DocumentStatusProperty set, or this line throws.
				Me.DatabaseProvider.DocumentStatusPropertyDocumentStatus.Save(item.DocumentStatusProperty.DocumentStatusPropertyId, documentStatusId)
			Next

			' check if some items needs to be deleted
			If Not dbDocumentStatusList Is Nothing Then
				For Each item As Model.DocumentStatusPropertyDocumentStatus In dbDocumentStatusList
					' The stored list was read before the saves, so it holds only links that
					' existed on entry, and the comparison is by property id alone.
					Dim documentStatusPropertyId As Integer = item.DocumentStatusProperty.DocumentStatusPropertyId
					' check if this item exists in in list
					If Not Me.ExistsDocumentStatusPropertyDocumentStatus(documentStatusPropertyDocumentStatusList, documentStatusPropertyId) Then
						' delete item
						Me.DatabaseProvider.DocumentStatusPropertyDocumentStatus.Delete(documentStatusPropertyId, documentStatusId)
					End If
				Next
			End If

		End Sub
		''' <summary>
		''' Linear search by property id. A Nothing or empty list returns False, which makes the
		''' caller delete every stored link.
		''' </summary>
		Private Function ExistsDocumentStatusPropertyDocumentStatus(documentStatusPropertyDocumentStatusList As GartaNiaObjectList(Of Model.DocumentStatusPropertyDocumentStatus), documentStatusPropertyId As Integer) As Boolean
			If (documentStatusPropertyDocumentStatusList Is Nothing) OrElse (documentStatusPropertyDocumentStatusList.Count = 0) Then
				' no items, then we dont maybe have a DocumentStatusProperty
				Return False
			End If
			For Each item As Model.DocumentStatusPropertyDocumentStatus In documentStatusPropertyDocumentStatusList
				' compare state objects
				If item.DocumentStatusProperty.DocumentStatusPropertyId = documentStatusPropertyId Then
					Return True
				End If
			Next
			Return False
		End Function
		#End Region

		#Region " InUseByOtherDocumentStatus "

		''' <summary>
		''' Asks the procedure whether the property is linked to a status other than
		''' documentStatusId. The answer comes back as the procedure's RETURN value, not as a row.
		''' </summary>
		Public Overrides Function InUseByOtherDocumentStatus(ByVal documentStatusPropertyId As Enums.DocumentStatusProperty, ByVal documentStatusId As Integer) As Boolean

			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)

			' setup command object
			Dim cm As New SqlCommand("DocumentStatusPropertyDocumentStatus_InUseByOtherDocumentStatus", cn)

			Try
				' add parameters
				cm.Parameters.Add("@DocumentStatusPropertyId", SqlDbType.Int).Value = documentStatusPropertyId
				cm.Parameters.Add("@DocumentStatusId", SqlDbType.Int).Value = documentStatusId
				' A ReturnValue parameter receives the procedure's RETURN status. SqlClient fills
				' it once ExecuteNonQuery finishes, so it can still be read after the Finally
				' block closes the connection. CBool maps 0 to False and any other value to True.
				cm.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

				' execute command
				cm.CommandType = CommandType.StoredProcedure
				cn.Open()
				cm.ExecuteNonQuery()
			Finally
				' cleanup
				cn.Close()
			End Try

			' return
			Return CBool(cm.Parameters("@ReturnResult").Value)

		End Function

		#End Region

		#Region " LoadByDocumentStatusPropertyId "

		''' <summary>
		''' Loads every status linked to one property. The enum value is passed as an Int parameter,
		''' and each row gets its own status and property objects.
		''' </summary>
		Public Overrides Function LoadByDocumentStatusPropertyId(ByVal documentStatusPropertyId As Enums.DocumentStatusProperty) As GartaNiaObjectList(Of Model.DocumentStatusPropertyDocumentStatus)

			Dim list As New GartaNiaObjectList(Of Model.DocumentStatusPropertyDocumentStatus)
			Dim dr As DocumentStatusPropertyDocumentStatusLoadByDocumentStatusPropertyId = Nothing
			Try
				dr = New DocumentStatusPropertyDocumentStatusLoadByDocumentStatusPropertyId(Me.DocumentStatusPropertyDocumentStatusLoadByDocumentStatusPropertyId_DR(documentStatusPropertyId))

				' get objects
				While dr.Read()

					' create object
					Dim ObjectData As New Model.DocumentStatusPropertyDocumentStatus(Me.DatabaseProvider)

					' fill properties
					Me.FillProperties(ObjectData, dr)

					' add to the list
					list.Add(ObjectData)
				End While
			Finally
				' cleanup
				If Not dr Is Nothing Then
					' Closing the reader also closes its connection, because the helper used
					' CommandBehavior.CloseConnection.
					dr.Close()
				End If
			End Try
			Return list

		End Function

		#End Region

		#Region " OBSOLUTE SPROC CALLS "

		''' <summary>
		''' The connection is opened before the Try block, so a failed Open leaves nothing to close.
		''' If ExecuteReader fails, the connection is closed and the error rethrown. On success the
		''' caller owns the reader, and closing it closes the connection.
		''' </summary>
		Private Function DocumentStatusPropertyDocumentStatusLoadByDocumentStatus_DR(ByVal documentStatusId As Integer) As SqlDataReader

			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlCommand("DocumentStatusPropertyDocumentStatus_LoadByDocumentStatus", cn)

			cm.Parameters.Add("@DocumentStatusId", SqlDbType.Int).Value = documentStatusId
			cm.CommandType = CommandType.StoredProcedure

			cn.Open()
			Try
				Return cm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				cn.Close()
				Throw
			End Try

		End Function

		''' <summary>
		''' Same opening and ownership rules as the helper above, filtered by property id.
		''' </summary>
		Private Function DocumentStatusPropertyDocumentStatusLoadByDocumentStatusPropertyId_DR(ByVal documentStatusPropertyId As Enums.DocumentStatusProperty) As SqlDataReader

			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlCommand("DocumentStatusPropertyDocumentStatus_LoadByDocumentStatusPropertyId", cn)

			cm.Parameters.Add("@DocumentStatusPropertyId", SqlDbType.Int).Value = documentStatusPropertyId
			cm.CommandType = CommandType.StoredProcedure

			cn.Open()
			Try
				Return cm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				cn.Close()
				Throw
			End Try

		End Function

		#End Region

		#Region " LoadAll "

		''' <summary>
		''' Returns every link of every status, with the fullest data of any load here.
		''' </summary>
		Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.DocumentStatusPropertyDocumentStatus)

			Dim list As New GartaNiaObjectList(Of Model.DocumentStatusPropertyDocumentStatus)
			Dim dr As DB_LoadAll = Nothing
			Try
				dr = New DB_LoadAll(Me.DB_LoadAll_DR())

				' get objects
				While dr.Read()

					' create object
					Dim ObjectData As New Model.DocumentStatusPropertyDocumentStatus(Me.DatabaseProvider)

					' fill properties
					Me.FillProperties(ObjectData, dr)

					' add to the list
					list.Add(ObjectData)
				End While
			Finally
				' cleanup
				If Not dr Is Nothing Then
					dr.Close()
				End If
			End Try
			Return list

		End Function

		''' <summary>
		''' The only overload that sets Sort on the status and IsUniqueProperty on the property,
		''' because only the LoadAll procedure returns those columns.
		''' </summary>
		Private Sub FillProperties(ByVal ObjectData As Model.DocumentStatusPropertyDocumentStatus, ByVal dr As DB_LoadAll)

			' create document status
			Dim _DocumentStatus As New Model.DocumentStatus(Me.DatabaseProvider)
			_DocumentStatus.DocumentStatusId = dr.DocumentStatusId
			_DocumentStatus.Status = dr.Status
			_DocumentStatus.Sort = dr.Sort
			' create document status property
			Dim _DocumentStatusProperty As New Model.DocumentStatusProperty(Me.DatabaseProvider)
			_DocumentStatusProperty.DocumentStatusPropertyId = dr.DocumentStatusPropertyId
			_DocumentStatusProperty.DocumentStatusPropertyName = dr.DocumentStatusPropertyName
			_DocumentStatusProperty.IsUniqueProperty = dr.IsUniqueProperty
			' attach both
			ObjectData.DocumentStatus = _DocumentStatus
			ObjectData.DocumentStatusProperty = _DocumentStatusProperty

		End Sub

		''' <summary>
		''' Takes no parameters. The returned reader owns its connection through
		''' CommandBehavior.CloseConnection.
		''' </summary>
		Private Function DB_LoadAll_DR() As SqlDataReader

			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlCommand("DocumentStatusPropertyDocumentStatus_LoadAll", cn)

			cm.CommandType = CommandType.StoredProcedure

			cn.Open()
			Try
				Return cm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				cn.Close()
				Throw
			End Try

		End Function

		#End Region

		#End Region

		#Region " Classes "

		#Region " Find "

		''' <summary>
		''' Its fields hold column ordinals, not values; _DocumentStatusPropertyName is an Integer
		''' for that reason.
		''' </summary>
		Private Class DocumentStatusPropertyDocumentStatusLoadByDocumentStatus
			Inherits Database.Provider.StoredProcedureWrapperBase

			Private _DocumentStatusPropertyId As Integer
			Private _DocumentStatusPropertyName As Integer

			Public Sub New(dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			''' <summary>
			''' Looks up each column position by name once, so the properties read by position. A
			''' missing column makes SqlDataReader.GetOrdinal throw IndexOutOfRangeException.
			''' </summary>
			Protected Overrides Sub GetOrdinal()

				_DocumentStatusPropertyId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStatusPropertyId")
				_DocumentStatusPropertyName = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStatusPropertyName")

			End Sub

			Public ReadOnly Property DocumentStatusPropertyId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_DocumentStatusPropertyId)
				End Get
			End Property

			Public ReadOnly Property DocumentStatusPropertyName() As String
				Get
					Return GartaNiaDB.GetString(_DocumentStatusPropertyName)
				End Get
			End Property

		End Class

		''' <summary>
		''' Reads the four columns of the LoadByDocumentStatusPropertyId procedure. Each field is an
		''' ordinal, not a value.
		''' </summary>
		Private Class DocumentStatusPropertyDocumentStatusLoadByDocumentStatusPropertyId
			Inherits Database.Provider.StoredProcedureWrapperBase

			Private _DocumentStatusPropertyId As Integer
			Private _DocumentStatusId As Integer
			Private _DocumentStatusPropertyName As Integer
			Private _Status As Integer

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()

				_DocumentStatusPropertyId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStatusPropertyId")
				_DocumentStatusId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStatusId")
				_DocumentStatusPropertyName = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStatusPropertyName")
				_Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")

			End Sub

			Public ReadOnly Property DocumentStatusPropertyId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_DocumentStatusPropertyId)
				End Get
			End Property

			Public ReadOnly Property DocumentStatusId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_DocumentStatusId)
				End Get
			End Property

			Public ReadOnly Property DocumentStatusPropertyName() As String
				Get
					Return GartaNiaDB.GetString(_DocumentStatusPropertyName)
				End Get
			End Property

			Public ReadOnly Property Status() As String
				Get
					Return GartaNiaDB.GetString(_Status)
				End Get
			End Property

		End Class

		''' <summary>
		''' Reads the six columns of the LoadAll procedure, including IsUniqueProperty and Sort,
		''' which the other two readers lack.
		''' </summary>
		Private Class DB_LoadAll
			Inherits Database.Provider.StoredProcedureWrapperBase

			Private _DocumentStatusPropertyId As Integer
			Private _DocumentStatusPropertyName As Integer
			Private _IsUniqueProperty As Integer
			Private _DocumentStatusId As Integer
			Private _Status As Integer
			Private _Sort As Integer

			Public Sub New(dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()

				_DocumentStatusPropertyId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStatusPropertyId")
				_DocumentStatusPropertyName = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStatusPropertyName")
				_IsUniqueProperty = GartaNiaDB.SQLDataReader.GetOrdinal("IsUniqueProperty")
				_DocumentStatusId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStatusId")
				_Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
				_Sort = GartaNiaDB.SQLDataReader.GetOrdinal("Sort")

			End Sub

			Public ReadOnly Property DocumentStatusPropertyId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_DocumentStatusPropertyId)
				End Get
			End Property
			Public ReadOnly Property DocumentStatusPropertyName() As String
				Get
					Return GartaNiaDB.GetString(_DocumentStatusPropertyName)
				End Get
			End Property
			Public ReadOnly Property IsUniqueProperty() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_IsUniqueProperty)
				End Get
			End Property
			Public ReadOnly Property DocumentStatusId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_DocumentStatusId)
				End Get
			End Property
			Public ReadOnly Property Status() As String
				Get
					Return GartaNiaDB.GetString(_Status)
				End Get
			End Property
			Public ReadOnly Property Sort() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Sort)
				End Get
			End Property
		End Class

		#End Region

		#End Region

	End Class

	#End Region

End Namespace
