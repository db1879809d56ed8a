' Persists and loads custom field values and per-user explorer view relations through SQL Server
' stored procedures, with one class per entity, each getting its connection string from the
' provider passed to its constructor. Every call creates its own connection. Writes close that
' connection in a Finally block. Reads instead hand a reader opened with
' CommandBehavior.CloseConnection to a private wrapper class, which maps column names to ordinals
' and exposes typed properties for the current row. A FillProperties helper copies those
' properties into a model object created through the provider. Write failures in the custom field
' class are logged and not rethrown, while the relation class lets every exception reach the
' caller.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Database.Explorers
	Public Class ObjectCustomFieldValue
		Inherits GartaNia.Fundamentals.Model.Providers.Explorers.ObjectCustomFieldValue

		Public Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

		''' <summary>
		''' Returns the provider handed to the constructor; its ConnectionString is what every
		''' command in this class connects with.
		''' </summary>
		Private ReadOnly Property DatabaseProvider As Provider
			Get
				Return MyBase.Provider
			End Get
		End Property

		''' <summary>
		''' Runs the mark-as-indexed procedure for the record identified by the pair of record id
		''' and table id. Any exception is logged via LogFromServer and not rethrown, so the caller
		''' cannot tell whether the row was marked.
		''' </summary>
		Public Overrides Sub MarkAsIndexed(ByVal recordId As Integer, ByVal tableId As TableId)
			Dim sqlConnection As New Microsoft.Data.SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
			Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("ObjectCustomFieldValue_MarkAsIndexed", sqlConnection)

			Try
				With sqlCommand.Parameters
					.Add("@recordId", Data.SqlDbType.Int).Value = recordId
					' The enum goes over the wire as its underlying integer, so a TableId member
					' with value 3 is sent as 3.
					.Add("@tableId", Data.SqlDbType.Int).Value = CInt(tableId)
				End With

				' StoredProcedure makes the command text a procedure name, and the parameters bind
				' to that procedure by name, so their names must match it.
				sqlCommand.CommandType = CommandType.StoredProcedure
				sqlConnection.Open()

				sqlCommand.ExecuteNonQuery()

			Catch ex As Exception
				GartaNia.Fundamentals.Model.Log.LogException.LogFromServer(Me.DatabaseProvider, ex, True)
			Finally
				' Runs on success and failure alike, so the connection is released before the
				' method returns; Close on a connection that never opened does not throw.
				sqlConnection.Close()
			End Try
		End Sub

		''' <summary>
		''' Stores one named field value and its raw form for a record. The result is 0 both after a
		''' successful execute and after a logged failure, so it cannot be used to detect errors or
		''' to learn a new id.
		''' </summary>
		Public Overrides Function Save(ByVal recordId As Integer,
									   ByVal tableId As TableId,
									   ByVal fieldName As String,
									   ByVal value As String,
									   ByVal rawValue As String) As Integer

			Dim SQLConnection As New Microsoft.Data.SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
			Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("ObjectCustomFieldValue_Save", SQLConnection)

			Try
				With sqlCommand.Parameters
					.Add("@recordId", Data.SqlDbType.Int).Value = recordId
					.Add("@tableId", Data.SqlDbType.Int).Value = CInt(tableId)
					' Only the field name has a declared size of 50; the two value parameters take
					' their size from the strings passed in.
					.Add("@fieldName", Data.SqlDbType.NVarChar, 50).Value = fieldName
					.Add("@Value", Data.SqlDbType.NVarChar).Value = value
					.Add("@RawValue", Data.SqlDbType.NVarChar).Value = rawValue
				End With

				sqlCommand.CommandType = CommandType.StoredProcedure
				SQLConnection.Open()

				sqlCommand.ExecuteNonQuery()

				Return 0

			Catch ex As Exception
				GartaNia.Fundamentals.Model.Log.LogException.LogFromServer(Me.DatabaseProvider, ex, True)
				Return 0
			Finally
				SQLConnection.Close()
			End Try

		End Function

		''' <summary>
		''' Builds a list with one model object per row the load procedure returns; no rows yields
		''' an empty list, never Nothing. Nothing is caught here, unlike Save, so database errors
		''' reach the caller once the Finally block has closed any reader that was opened.
		''' </summary>
		Public Overrides Function LoadByObjectId(ByVal recordId As Integer, ByVal tableId As TableId) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ObjectCustomFieldValue)
			Dim objectListData As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ObjectCustomFieldValue)
			Dim objectData As GartaNia.Fundamentals.Model.Explorers.ObjectCustomFieldValue
			Dim dr As ObjectCustomFieldValue.LoadByObjectIdDR

			Try

				dr = New ObjectCustomFieldValue.LoadByObjectIdDR(Me.LoadByObjectId_DR(recordId, tableId))
				While dr.Read
					objectData = GartaNia.Fundamentals.Model.Explorers.ObjectCustomFieldValue.Create(Me.DatabaseProvider)
					FillProperties(objectData, dr)
					objectListData.Add(objectData)
				End While
			Finally
				' dr stays Nothing if opening the reader throws, hence the check before closing
				' it.
				If Not (dr Is Nothing) Then dr.Close()
			End Try

			Return objectListData

		End Function

		Private Sub FillProperties(ByVal objectData As GartaNia.Fundamentals.Model.Explorers.ObjectCustomFieldValue,
								   ByVal dr As LoadByObjectIdDR)
			objectData.Id = dr.Id
			objectData.RecordId = dr.RecordId
			' The column is read as an integer and cast back to the TableId enum, the reverse of
			' the CInt used when saving and marking.
			objectData.TableId = CType(dr.TableId, TableId)
			objectData.FieldName = dr.FieldName
			objectData.Value = dr.Value
			objectData.RawValue = dr.RawValue
		End Sub

		''' <summary>
		''' Returns an open reader whose connection closes only when the reader is closed, because
		''' of CommandBehavior.CloseConnection. The caller owns the reader and must close it, or the
		''' connection stays open.
		''' </summary>
		Private Function LoadByObjectId_DR(ByVal recordId As Integer, ByVal tableId As TableId) As Microsoft.Data.SqlClient.SqlDataReader
			Dim sqlConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("ObjectCustomFieldValue_LoadByObjectId", sqlConnection)

			sqlCommand.Parameters.Add("@recordId", Data.SqlDbType.Int).Value = recordId
			sqlCommand.Parameters.Add("@tableId", Data.SqlDbType.Int).Value = CInt(tableId)
			sqlCommand.CommandType = CommandType.StoredProcedure
			sqlConnection.Open()

			Return sqlCommand.ExecuteReader(Data.CommandBehavior.CloseConnection)
		End Function

		''' <summary>
		''' Wraps the reader from the load procedure. GetOrdinal resolves the position of each
		''' expected column by name, and the read-only properties read the current row at those
		''' positions, so the procedure must return columns with exactly these names.
		''' </summary>
		Private Class LoadByObjectIdDR
			Inherits Provider.StoredProcedureWrapperBase
			Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()
				Me._Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
				Me._RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
				Me._TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
				Me._FieldName = GartaNiaDB.SQLDataReader.GetOrdinal("FieldName")
				Me._Value = GartaNiaDB.SQLDataReader.GetOrdinal("Value")
				Me._RawValue = GartaNiaDB.SQLDataReader.GetOrdinal("RawValue")

			End Sub


			''' <summary>
			''' These hold column ordinals, not values; they are only meaningful for the reader that
			''' GetOrdinal ran against.
			''' </summary>
			Private _Id As Integer
			Private _RecordId As Integer
			Private _TableId As Integer
			Private _FieldName As Integer
			Private _Value As Integer
			Private _RawValue As Integer

			Public ReadOnly Property Id As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._Id)
				End Get
			End Property

			Public ReadOnly Property RecordId As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._RecordId)
				End Get
			End Property

			Public ReadOnly Property TableId As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._TableId)
				End Get
			End Property

			Public ReadOnly Property FieldName As String
				Get
					Return GartaNiaDB.GetString(Me._FieldName)
				End Get
			End Property


			Public ReadOnly Property Value As String
				Get
					Return GartaNiaDB.GetString(Me._Value)
				End Get
			End Property


			Public ReadOnly Property RawValue As String
				Get
					Return GartaNiaDB.GetString(Me._RawValue)
				End Get
			End Property

		End Class

	End Class
End Namespace

Namespace Model.Providers.Database.Explorers
	Public Class ExplorerViewUserRelation
		Inherits GartaNia.Fundamentals.Model.Providers.Explorers.ExplorerViewUserRelation

		Public Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

		Private ReadOnly Property DatabaseProvider As Provider
			Get
				Return MyBase.Provider
			End Get
		End Property


		''' <summary>
		''' Builds the relation for the given user, record and node type from the first row only, or
		''' returns Nothing when the procedure yields no rows; any further rows are ignored.
		''' Exceptions are not caught.
		''' </summary>
		Public Overrides Function GetRelationForUserAndNode(userId As Integer, recordId As Integer, nodeTypeId As Integer) As Model.Explorers.ExplorerViewUserRelation

			Dim explorerView As Model.Explorers.ExplorerViewUserRelation = Nothing
			Dim dr As ExplorerView_GetRelationForUserAndNode

			Try
				dr = New ExplorerView_GetRelationForUserAndNode(Me.ExplorerViewUserRelation_GetRelationForUserAndNode_DR(userId, recordId, nodeTypeId))

				If (dr.Read()) Then
					explorerView = Model.Explorers.ExplorerViewUserRelation.Create(MyBase.Provider)
					FillProperties(explorerView, dr)
				End If
			Finally
				If Not (dr Is Nothing) Then dr.Close()
			End Try

			Return explorerView

		End Function

		Private Sub FillProperties(ByVal objectData As Model.Explorers.ExplorerViewUserRelation,
								  ByVal dr As ExplorerView_GetRelationForUserAndNode)
			objectData.Id = dr.Id
			objectData.ExplorerViewId = dr.ExplorerViewId
			objectData.UserId = dr.UserId
			objectData.RecordId = dr.RecordId
			objectData.NodeTypeId = dr.NodeTypeId
		End Sub


		''' <summary>
		''' Like LoadByObjectId_DR, hands back an open reader that closes its connection when the
		''' reader is closed, so the caller must close it.
		''' </summary>
		Private Function ExplorerViewUserRelation_GetRelationForUserAndNode_DR(userId As Integer, recordId As Integer, nodeTypeId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
			Dim sqlConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("ExplorerViewUserRelation_GetRelationForUserAndNode", sqlConnection)

			sqlCommand.Parameters.Add("@UserId", Data.SqlDbType.Int).Value = userId
			sqlCommand.Parameters.Add("@RecordId", Data.SqlDbType.Int).Value = recordId
			sqlCommand.Parameters.Add("@NodeTypeId", Data.SqlDbType.Int).Value = nodeTypeId
			sqlCommand.CommandType = CommandType.StoredProcedure
			sqlConnection.Open()
			Return sqlCommand.ExecuteReader(Data.CommandBehavior.CloseConnection)
		End Function

		''' <summary>
		''' Applies the same ordinal-caching pattern as LoadByObjectIdDR to the five relation
		''' columns.
		''' </summary>
		Private Class ExplorerView_GetRelationForUserAndNode
			Inherits Provider.StoredProcedureWrapperBase
			Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()
				Me._Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
				Me._ExplorerViewId = GartaNiaDB.SQLDataReader.GetOrdinal("ExplorerViewId")
				Me._UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
				Me._RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
				Me._NodeTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("NodeTypeId")
			End Sub

			Private _Id As Integer
			Private _ExplorerViewId As Integer
			Private _UserId As Integer
			Private _RecordId As Integer
			Private _NodeTypeId As Integer

			Public ReadOnly Property Id As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._Id)
				End Get
			End Property

			Public ReadOnly Property ExplorerViewId As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._ExplorerViewId)
				End Get
			End Property

			Public ReadOnly Property UserId As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._UserId)
				End Get
			End Property

			Public ReadOnly Property RecordId As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._RecordId)
				End Get
			End Property

			Public ReadOnly Property NodeTypeId As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._NodeTypeId)
				End Get
			End Property

		End Class

		''' <summary>
		''' Sends every field of the relation, including its Id, and returns whatever integer the
		''' procedure RETURNs, read from the ReturnValue parameter. Exceptions propagate to the
		''' caller after the Finally block closes the connection.
		''' </summary>
		Public Overrides Function Save(explorerViewUserRelation As Model.Explorers.ExplorerViewUserRelation) As Integer
			Dim sqlConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("ExplorerViewUserRelation_Save", sqlConnection)

			Try
				With sqlCommand.Parameters
					.Add("@Id", Data.SqlDbType.Int).Value = explorerViewUserRelation.Id
					.Add("@ExplorerViewId", Data.SqlDbType.Int).Value = explorerViewUserRelation.ExplorerViewId
					.Add("@UserId", Data.SqlDbType.Int).Value = explorerViewUserRelation.UserId
					.Add("@RecordId", Data.SqlDbType.Int).Value = explorerViewUserRelation.RecordId
					.Add("@NodeTypeId", Data.SqlDbType.Int).Value = explorerViewUserRelation.NodeTypeId
					' The ReturnValue direction makes this parameter receive the procedure's
					' RETURN status instead of sending a value, so its name does not have to match
					' a procedure parameter.
					.Add("@ReturnId", Data.SqlDbType.Int).Direction = System.Data.ParameterDirection.ReturnValue
				End With

				sqlCommand.CommandType = CommandType.StoredProcedure
				sqlConnection.Open()

				sqlCommand.ExecuteNonQuery()

				' The return value is only filled in once ExecuteNonQuery has completed, so this
				' read must come after it.
				Return CType(sqlCommand.Parameters("@ReturnId").Value, Integer)
			Finally
				sqlConnection.Close()
			End Try


		End Function

	End Class
End Namespace
