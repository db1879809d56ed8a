' Reads, deletes and saves predefined actors for document flow types through SQL Server stored
' procedures, with a new connection for each call. Loading goes from LoadByDocumentFlowTypeId to a
' private helper that opens the connection and returns a live reader. The nested
' DocumentFlowPredefinedActorLoad class wraps that reader, and FillProperties copies each row onto
' a new model object. Delete and Save each open and close their own connection inside Try/Finally,
' and Save returns the stored procedure's return value.
Option Explicit On
Option Infer Off
Option Strict On

Imports GartaNia.Fundamentals.Enums
Imports Microsoft.Data.SqlClient


Namespace Model.Providers.Database
	''' -----------------------------------------------------------------------------
	''' Class:	DocumentFlowPredefinedActor
	''' 
	''' -----------------------------------------------------------------------------
	Public Class DocumentFlowPredefinedActor
		Inherits GartaNia.Fundamentals.Model.Providers.DocumentFlowPredefinedActor

#Region " Properties "

		''' <summary>
		''' DirectCast throws InvalidCastException when the inherited Provider is not this
		''' namespace's Provider type; the constructor accepts only that type.
		''' </summary>
		Private ReadOnly Property DatabaseProvider() As Provider
			Get
				Return DirectCast(Me.Provider, Provider)
			End Get
		End Property

		Private _License As Fundamentals.Model.License.License
		Private ReadOnly Property License() As Fundamentals.Model.License.License
			Get
				If _License Is Nothing Then
					_License = Model.License.License.GetLicense(DatabaseProvider, Model.License.License.TypeCorrectLicenseKey.Unknown, String.Empty)
				End If
				Return _License
			End Get
		End Property

#End Region

#Region " New "

		Public Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region " LoadByDocumentFlowTypeId "

		''' <summary>
		''' Returns an empty list rather than Nothing when no rows match the type id. The wrapper is
		''' closed in Finally whether reading finishes or throws.
		''' </summary>
		Public Overrides Function LoadByDocumentFlowTypeId(documentFlowTypeId As Integer) As GartaNiaObjectList(Of Model.DocumentFlowPredefinedActor)
			Dim documentFlowPredefinedActorList As New GartaNiaObjectList(Of Model.DocumentFlowPredefinedActor)
			Dim dr As DocumentFlowPredefinedActorLoad

			Try
				dr = New DocumentFlowPredefinedActorLoad(LoadByDocumentFlowTypeId_DR(documentFlowTypeId))
				While dr.Read()
					Dim documentFlowPredefinedActor As New Model.DocumentFlowPredefinedActor(DatabaseProvider)
					FillProperties(documentFlowPredefinedActor, dr)
					documentFlowPredefinedActorList.Add(documentFlowPredefinedActor)
				End While
			Finally
				' If the reader helper throws, dr is still Nothing, and this check then skips the
				' Close call.
				If (Not dr Is Nothing) Then
					dr.Close()
				End If
			End Try

			Return documentFlowPredefinedActorList
		End Function

		''' <summary>
		''' Copies the wrapper's current row into the model, so call it only while the wrapper is
		''' positioned on a row.
		''' </summary>
		Private Sub FillProperties(ByVal ObjectData As Model.DocumentFlowPredefinedActor, ByVal dr As DocumentFlowPredefinedActorLoad)
			ObjectData.PredefinedActorId = dr.PredefinedActorId
			ObjectData.DocumentFlowTypeId = dr.DocumentFlowTypeId
			ObjectData.ActorId = dr.ActorId
			ObjectData.ActorType = dr.ActorType
			ObjectData.Position = dr.Position
		End Sub

		''' <summary>
		''' Opens the connection before executing and returns the open reader. With
		''' CommandBehavior.CloseConnection, closing the reader also closes the connection, so the
		''' caller is responsible for closing it.
		''' </summary>
		Private Function LoadByDocumentFlowTypeId_DR(ByVal documentFlowTypeId As Integer) As SqlDataReader
			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlCommand("DocumentFlowPredefinedActor_LoadByDocumentFlowTypeId", cn)
			cm.Parameters.Add("@DocumentFlowTypeId", SqlDbType.Int).Value = documentFlowTypeId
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

#Region " LoadByPredefinedActorId "

		' Is not overwriting

#End Region

#Region " Delete "

		Public Overrides Sub Delete(ByVal predefinedActorId As Integer)

			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)

			Dim cm As New SqlCommand("DocumentFlowPredefinedActor_Delete", cn)
			cm.Parameters.Add("@PredefinedActorId", SqlDbType.Int).Value = predefinedActorId
			cm.CommandType = CommandType.StoredProcedure
			' Open is inside the Try, so the Finally still runs Close if opening fails.
			Try
				cn.Open()
				cm.ExecuteNonQuery()
			Finally
				cn.Close()
			End Try

		End Sub

#End Region

#Region " Save "

		Public Overrides Function Save(ByVal documentFlowPredefinedActor As Model.DocumentFlowPredefinedActor) As Integer

			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)

			Dim cm As New SqlCommand("DocumentFlowPredefinedActor_Save", cn)

			Dim returnId As Integer = 0

			Try

				With documentFlowPredefinedActor

					cm.Parameters.Add("@PredefinedActorId", SqlDbType.Int).Value = .PredefinedActorId
					cm.Parameters.Add("@DocumentFlowTypeId", SqlDbType.Int).Value = .DocumentFlowTypeId
					cm.Parameters.Add("@ActorId", SqlDbType.Int).Value = .ActorId
					' The enum is sent as its underlying integer; for example, a member with value
					' 2 is stored as 2, matching the integer-to-enum cast used when loading.
					cm.Parameters.Add("@ActorType", SqlDbType.Int).Value = CInt(.ActorType)
					cm.Parameters.Add("@Position", SqlDbType.Int).Value = .Position
					' ReturnValue direction captures the procedure's RETURN value, which is read
					' into returnId after ExecuteNonQuery.
					cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

				End With


				cm.CommandType = CommandType.StoredProcedure
				cn.Open()
				cm.ExecuteNonQuery()

				returnId = CInt(cm.Parameters("@ReturnId").Value)

			Finally
				cn.Close()
			End Try

			Return returnId

		End Function

#End Region

#Region " DocumentFlowPredefinedActorLoad class "

		''' <summary>
		''' Typed view over one stored-procedure result row. The underscore fields hold column
		''' ordinals, not column values.
		''' </summary>
		Private Class DocumentFlowPredefinedActorLoad
			Inherits Database.Provider.StoredProcedureWrapperBase

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			''' <summary>
			''' Maps each column name to its ordinal so the getters can read by position; the result
			''' set must contain all five columns under these names.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_PredefinedActorId = GartaNiaDB.SQLDataReader.GetOrdinal("PredefinedActorId")
				_DocumentFlowTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentFlowTypeId")
				_ActorId = GartaNiaDB.SQLDataReader.GetOrdinal("ActorId")
				_ActorType = GartaNiaDB.SQLDataReader.GetOrdinal("ActorType")
				_Position = GartaNiaDB.SQLDataReader.GetOrdinal("Position")

			End Sub

			Private _PredefinedActorId As Integer
			Public ReadOnly Property PredefinedActorId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_PredefinedActorId)
				End Get
			End Property

			Private _DocumentFlowTypeId As Integer
			Public ReadOnly Property DocumentFlowTypeId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_DocumentFlowTypeId)
				End Get
			End Property

			Private _ActorId As Integer
			Public ReadOnly Property ActorId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_ActorId)
				End Get
			End Property

			Private _ActorType As Integer
			Public ReadOnly Property ActorType() As DocumentFlowPredefinedActorType
				Get
					' CType does not check that the number is a defined enum member, so an unknown
					' stored value passes through without a name.
					Return CType(GartaNiaDB.GetInteger(_ActorType), DocumentFlowPredefinedActorType)
				End Get
			End Property

			Private _Position As Integer
			Public ReadOnly Property Position() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Position)
				End Get
			End Property

		End Class

#End Region

	End Class
End Namespace
