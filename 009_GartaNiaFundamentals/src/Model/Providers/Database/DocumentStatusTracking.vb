' Loads the status history of one document from SQL Server. LoadByDocumentId gets a reader from
' the DocumentStatusTracking_LoadByDocumentId procedure and wraps it in a nested class that caches
' column ordinals. It then builds one Model.DocumentStatusTracking per row through FillProperties,
' which also resolves the changing user's display name.
#Region " Imports "

Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Documents
Imports Microsoft.Data.SqlClient

#End Region

Namespace Model.Providers.Database

	#Region " DocumentStatusTracking "

	Public Class DocumentStatusTracking
		Inherits Providers.DocumentStatusTracking

		#Region " Constructors "

		Public Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

		#End Region

		#Region " Private Properties "

		''' <summary>
		''' CType throws InvalidCastException when the provider is not a Database.Provider.
		''' </summary>
		Private ReadOnly Property DatabaseProvider() As Database.Provider
			Get
				Return CType(Me.Provider, Database.Provider)
			End Get
		End Property

		#End Region

		#Region " Methods "

		#Region " LoadByDocumentId "

		''' <summary>
		''' Rows come back in the order the procedure returns them. No rows gives an empty list,
		''' never Nothing.
		''' </summary>
		Public Overrides Function LoadByDocumentId(ByVal documentId As Integer) As GartaNiaObjectList(Of Model.DocumentStatusTracking)

			Dim list As New GartaNiaObjectList(Of Model.DocumentStatusTracking)
			Dim dr As DocumentStatusTrackingLoadByDocumentId = Nothing
			Try
				dr = New DocumentStatusTrackingLoadByDocumentId(Me.DocumentStatusTrackingLoadByDocumentId_DR(documentId))

				' get objects
				While dr.Read()

					' create object
					Dim ObjectData As New Model.DocumentStatusTracking(Me.DatabaseProvider)

					' fill properties
					Me.FillProperties(ObjectData, dr)

					' add to the list
					list.Add(ObjectData)
				End While
			Finally
				' cleanup
				If Not dr Is Nothing Then
					' The reader was opened with CommandBehavior.CloseConnection, so closing it
					' also releases the connection.
					dr.Close()
				End If
			End Try
			Return list

		End Function

		''' <summary>
		''' Copies the row values one to one, except the display name.
		''' </summary>
		Private Sub FillProperties(ByVal objectData As Model.DocumentStatusTracking, ByVal dr As DocumentStatusTrackingLoadByDocumentId)

			objectData.DocumentId = dr.DocumentId
			objectData.StatusId = dr.StatusId
			objectData.NativeStatusId = dr.NativeStatusId
			objectData.Changed = dr.Changed
			objectData.ChangedById = dr.ChangedBy
			' The stored ChangedBy_Name is not used directly. It is passed with the ChangedBy id
			' to UserInformation.LoadById, and that result's DisplayName is kept, so each row
			' makes one lookup call.
			objectData.ChangedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.ChangedBy, dr.ChangedBy_Name).DisplayName

		End Sub

		#End Region

		#Region " OBSOLUTE SPROC CALLS "

		''' <summary>
		''' Unlike the other helpers, Open sits inside the Try block, so a failed Open or
		''' ExecuteReader disposes both the command and the connection before rethrowing. On success
		''' the reader owns the connection.
		''' </summary>
		Private Function DocumentStatusTrackingLoadByDocumentId_DR(ByVal documentId As Integer) As SqlDataReader

			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlCommand("DocumentStatusTracking_LoadByDocumentId", cn)

			cm.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
			cm.CommandType = CommandType.StoredProcedure

			Try
				cn.Open()
				Return cm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				cm.Dispose()
				cn.Dispose()
				Throw
			End Try

		End Function

		#End Region

		#End Region

		#Region " Classes "

		#Region " Find "

		''' <summary>
		''' Its fields hold column ordinals, not values, so even _Changed is an Integer.
		''' </summary>
		Private Class DocumentStatusTrackingLoadByDocumentId
			Inherits Database.Provider.StoredProcedureWrapperBase

			Private _DocumentId As Integer
			Private _StatusId As Integer
			Private _NativeStatusId As Integer
			Private _Changed As Integer
			Private _ChangedBy As Integer
			Private _ChangedBy_Name As Integer

			Public Sub New(dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			''' <summary>
			''' Resolves each column position by name once. A missing column makes
			''' SqlDataReader.GetOrdinal throw IndexOutOfRangeException.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
				_StatusId = GartaNiaDB.SQLDataReader.GetOrdinal("StatusId")
				_NativeStatusId = GartaNiaDB.SQLDataReader.GetOrdinal("NativeStatusId")
				_Changed = GartaNiaDB.SQLDataReader.GetOrdinal("Changed")
				_ChangedBy = GartaNiaDB.SQLDataReader.GetOrdinal("ChangedBy")
				_ChangedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("ChangedBy_Name")
			End Sub

			Public ReadOnly Property DocumentId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_DocumentId)
				End Get
			End Property

			Public ReadOnly Property StatusId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_StatusId)
				End Get
			End Property

			Public ReadOnly Property NativeStatusId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_NativeStatusId)
				End Get
			End Property

			''' <summary>
			''' Read through GetDateTime, so the Changed column is read as a date and time.
			''' </summary>
			Public ReadOnly Property Changed() As DateTime
				Get
					Return GartaNiaDB.GetDateTime(_Changed)
				End Get
			End Property

			Public ReadOnly Property ChangedBy() As Integer
				Get
					Return GartaNiaDB.GetInteger(_ChangedBy)
				End Get
			End Property

			Public ReadOnly Property ChangedBy_Name() As String
				Get
					Return GartaNiaDB.GetString(_ChangedBy_Name)
				End Get
			End Property

		End Class

		#End Region

		#End Region

	End Class

	#End Region

End Namespace
