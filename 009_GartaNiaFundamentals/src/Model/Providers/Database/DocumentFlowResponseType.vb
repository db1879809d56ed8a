' Loads, deletes and saves document-flow response types through SQL Server stored procedures,
' opening a new connection for every call. Both loaders, by type id and for all rows, get an open
' reader from a private helper and wrap it in the nested DocumentFlowResponseTypeLoad class.
' FillProperties then copies each row onto a new model object, so both procedures must return the
' same five columns. Rows can be deleted per response id or for every response of a flow type, and
' Save returns the procedure's return value.
Option Explicit On
Option Infer Off
Option Strict On

Imports GartaNia.Fundamentals.Enums
Imports Microsoft.Data.SqlClient


Namespace Model.Providers.Database
	''' -----------------------------------------------------------------------------
	''' Class:	DocumentFlowResponseType
	''' 
	''' -----------------------------------------------------------------------------
	Public Class DocumentFlowResponseType
		Inherits GartaNia.Fundamentals.Model.Providers.DocumentFlowResponseType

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
		''' Removes every response row for the given flow type with a single procedure call. Open is
		''' inside the Try, so Close in Finally runs even if opening fails.
		''' </summary>
		Public Overrides Sub DeleteByDocumentFlowTypeId(documentFlowTypeId As Integer)
			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlCommand("DocumentFlowResponseType_DeleteByDocumentFlowTypeId", cn)
			cm.Parameters.Add("@DocumentFlowTypeId", SqlDbType.Int).Value = documentFlowTypeId
			cm.CommandType = CommandType.StoredProcedure
			Try
				cn.Open()
				cm.ExecuteNonQuery()
			Finally
				cn.Close()
			End Try
		End Sub

		''' <summary>
		''' Yields an empty list when the type has no responses. The wrapper is closed in Finally
		''' even if a row fails to convert.
		''' </summary>
		Public Overrides Function LoadByDocumentFlowTypeId(documentFlowTypeId As Integer) As GartaNiaObjectList(Of Model.DocumentFlowResponseType)
			Dim documentFlowResponseTypeList As New GartaNiaObjectList(Of Model.DocumentFlowResponseType)
			Dim dr As DocumentFlowResponseTypeLoad

			Try
				dr = New DocumentFlowResponseTypeLoad(LoadByDocumentFlowTypeId_DR(documentFlowTypeId))
				While dr.Read()
					Dim documentFlowResponseType As New Model.DocumentFlowResponseType(DatabaseProvider)
					FillProperties(documentFlowResponseType, dr)
					documentFlowResponseTypeList.Add(documentFlowResponseType)
				End While
			Finally
				' dr stays Nothing when the reader helper throws, and this check then skips the
				' Close call.
				If (Not dr Is Nothing) Then
					dr.Close()
				End If
			End Try

			Return documentFlowResponseTypeList
		End Function

		''' <summary>
		''' Copies the wrapper's current row into the model, so call it only while the wrapper is
		''' positioned on a row.
		''' </summary>
		Private Sub FillProperties(ByVal ObjectData As Model.DocumentFlowResponseType, ByVal dr As DocumentFlowResponseTypeLoad)
			ObjectData.ResponseId = dr.ResponseId
			ObjectData.DocumentFlowTypeId = dr.DocumentFlowTypeId
			ObjectData.Text = dr.Text
			ObjectData.Interpretation = dr.Interpretation
			ObjectData.Icon = dr.Icon
		End Sub

		Private Function LoadByDocumentFlowTypeId_DR(ByVal documentFlowTypeId As Integer) As SqlDataReader
			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlCommand("DocumentFlowResponseType_LoadByDocumentFlowTypeId", cn)
			cm.Parameters.Add("@DocumentFlowTypeId", SqlDbType.Int).Value = documentFlowTypeId
			cm.CommandType = CommandType.StoredProcedure
			cn.Open()
			' The connection closes when the reader closes, because of
			' CommandBehavior.CloseConnection; the caller must close the reader.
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
		''' Uses the same read loop as the by-type load, but is fed by the GetAll procedure, which
		''' takes no parameters.
		''' </summary>
		Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.DocumentFlowResponseType)
			Dim documentFlowResponseTypeList As New GartaNiaObjectList(Of Model.DocumentFlowResponseType)
			Dim dr As DocumentFlowResponseTypeLoad

			Try
				dr = New DocumentFlowResponseTypeLoad(DocumentFlowResponseTypeLoadAll_DR())
				While dr.Read()
					Dim documentFlowResponseType As New Model.DocumentFlowResponseType(DatabaseProvider)
					FillProperties(documentFlowResponseType, dr)
					documentFlowResponseTypeList.Add(documentFlowResponseType)
				End While
			Finally
				If (Not dr Is Nothing) Then
					dr.Close()
				End If
			End Try

			Return documentFlowResponseTypeList
		End Function

		''' <summary>
		''' Follows the same contract as the by-type reader helper: the returned reader owns the
		''' open connection, and the caller must close it.
		''' </summary>
		Private Function DocumentFlowResponseTypeLoadAll_DR() As SqlDataReader
			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlCommand("DocumentFlowResponseType_GetAll", cn)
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

#Region " LoadByResponseId "

		' Is not overwriting

#End Region

#Region " Delete "

		Public Overrides Sub Delete(ByVal responseId As Integer)

			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)

			Dim cm As New SqlCommand("DocumentFlowResponseType_Delete", cn)
			cm.Parameters.Add("@ResponseId", SqlDbType.Int).Value = responseId
			cm.CommandType = CommandType.StoredProcedure
			Try
				cn.Open()
				cm.ExecuteNonQuery()
			Finally
				cn.Close()
			End Try

		End Sub

#End Region

#Region " Save "

		Public Overrides Function Save(ByVal documentFlowResponseType As Model.DocumentFlowResponseType) As Integer

			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)

			Dim cm As New SqlCommand("DocumentFlowResponseType_Save", cn)

			Dim returnId As Integer = 0

			Try

				With documentFlowResponseType

					cm.Parameters.Add("@ResponseId", SqlDbType.Int).Value = .ResponseId
					cm.Parameters.Add("@DocumentFlowTypeId", SqlDbType.Int).Value = .DocumentFlowTypeId
					' The declared size of 255 limits the text sent in this parameter.
					cm.Parameters.Add("@Text", SqlDbType.NVarChar, 255).Value = .Text
					' The interpretation enum is sent as its integer value and cast back to the
					' enum when loaded.
					cm.Parameters.Add("@Interpretation", SqlDbType.Int).Value = CInt(.Interpretation)
					' A missing icon is sent as a zero-length byte array instead of Nothing, so
					' the parameter always carries a value.
					If (Not .Icon Is Nothing) Then
						cm.Parameters.Add("@Icon", SqlDbType.Image).Value = .Icon
					Else
						cm.Parameters.Add("@Icon", SqlDbType.Image).Value = New Byte() {}
					End If
					' The procedure's RETURN value lands in this parameter and becomes the
					' method's result, read after ExecuteNonQuery.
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

		Public Overrides Function SaveAll(documentFlowResponseTypeList As GartaNiaObjectList(Of Model.DocumentFlowResponseType)) As Boolean
			Throw New NotImplementedException("All actions for this job are in WebServiceJob.DocumentFlowResponseType")
		End Function

#End Region

#Region " DocumentFlowResponseTypeLoad class "

		''' <summary>
		''' Typed row view over a response-type result. Each underscore field stores a column
		''' ordinal, and each getter reads the current row at that ordinal.
		''' </summary>
		Private Class DocumentFlowResponseTypeLoad
			Inherits Database.Provider.StoredProcedureWrapperBase

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			''' <summary>
			''' Resolves all five column ordinals by name. Icon is included, so both the by-type
			''' procedure and the GetAll procedure must return it.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_ResponseId = GartaNiaDB.SQLDataReader.GetOrdinal("ResponseId")
				_DocumentFlowTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentFlowTypeId")
				_Text = GartaNiaDB.SQLDataReader.GetOrdinal("Text")
				_Interpretation = GartaNiaDB.SQLDataReader.GetOrdinal("Interpretation")
				_Icon = GartaNiaDB.SQLDataReader.GetOrdinal("Icon")

			End Sub

			Private _ResponseId As Integer
			Public ReadOnly Property ResponseId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_ResponseId)
				End Get
			End Property

			Private _DocumentFlowTypeId As Integer
			Public ReadOnly Property DocumentFlowTypeId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_DocumentFlowTypeId)
				End Get
			End Property

			Private _Text As Integer
			Public ReadOnly Property Text() As String
				Get
					Return GartaNiaDB.GetString(_Text)
				End Get
			End Property

			Private _Interpretation As Integer
			Public ReadOnly Property Interpretation() As Fundamentals.Enums.DocumentFlowResponseType
				Get
					' CType accepts any integer, so a stored number with no matching enum member
					' passes through without error.
					Return CType(GartaNiaDB.GetInteger(_Interpretation), Fundamentals.Enums.DocumentFlowResponseType)
				End Get
			End Property

			Private _Icon As Integer
			Public ReadOnly Property Icon() As Byte()
				Get
					Return GartaNiaDB.GetByteArray(_Icon)
				End Get
			End Property

		End Class

#End Region

	End Class

End Namespace
