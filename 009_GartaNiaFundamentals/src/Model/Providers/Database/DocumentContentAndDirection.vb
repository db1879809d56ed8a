' Database-backed providers for documents, document content and document direction settings. Each
' reaches SQL Server through stored procedures, using the connection string of the database
' Provider it casts its base provider to. LoadAll reads document direction rows through a reader
' wrapper that caches column ordinals and exposes typed enum properties. FillProperties copies
' those onto new model objects, and Save writes the same three values back. Document content only
' resolves its license lazily and caches it.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.ModuleEnums
Imports GartaNia.Fundamentals.Enums.ModuleEnums.SDK
Imports GartaNia.Fundamentals.Model.Provider
Imports GartaNia.Fundamentals.Tools.StringFunctions

Namespace Model.Providers.Database

	Partial Public Class Document
		Inherits Providers.Document

#Region "Retrieve node by identity"

		Partial Private Class LoadByNodeIdClass
			Inherits Provider.StoredProcedureWrapperBase

			''' <summary>
			''' Each identity property reads the current row through a GartaNiaDB helper, using the
			''' column ordinal kept in the matching underscore field.
			''' </summary>
			Public ReadOnly Property IdentityType() As Integer
				Get
					Return GartaNiaDB.GetInteger(_IdentityType)
				End Get
			End Property

			Public ReadOnly Property IdentityValue() As String
				Get
					Return GartaNiaDB.GetString(_IdentityValue)
				End Get
			End Property

			Public ReadOnly Property IdentityContactId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_IdentityContactId)
				End Get
			End Property

			Public ReadOnly Property Locked() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_Locked)
				End Get
			End Property

		End Class

#End Region

	End Class

	Public Class DocumentContent
		Inherits Providers.DocumentContent

#Region "Constructor"

		Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region "Properties"

		Private ReadOnly Property DatabaseProvider() As Provider
			Get
				' The cast throws InvalidCastException if the provider given to the constructor is
				' not the database Provider.
				Return CType(Provider, Provider)
			End Get
		End Property

		Private Shadows _License As GartaNia.Fundamentals.Model.License.License = Nothing
		Private Shadows ReadOnly Property License() As GartaNia.Fundamentals.Model.License.License
			Get
				' The license is fetched on first access and reused afterwards; if GetLicense
				' yields Nothing, the next access asks again.
				If _License Is Nothing Then
					_License = Global.GartaNia.Fundamentals.Model.License.License.GetLicense(DatabaseProvider)
				End If
				Return _License
			End Get
		End Property

#End Region

	End Class

	Public Class DocumentDirection
		Inherits Providers.DocumentDirection

		Public Sub New(provider As Model.Provider)
			MyBase.New(provider)
		End Sub

#Region "Properties"

		Private ReadOnly Property DatabaseProvider() As Provider
			Get
				' Like the content provider, this cast throws InvalidCastException when the base
				' provider is of another type.
				Return CType(Provider, Provider)
			End Get
		End Property

#End Region

		Public Overrides Sub Save(documentDirection As Model.DocumentDirection)
			' The connection is closed in the Finally block, so it is released whether the
			' procedure succeeds or throws.
			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlCommand("DocumentDirection_Save", cn)

			Try
				With documentDirection
					' Each enum value is sent as its underlying integer in an Int parameter,
					' matching how LoadAll casts the integers back.
					cm.Parameters.Add("@DocumentDirectionId", SqlDbType.Int).Value = documentDirection.DocumentDirection
					cm.Parameters.Add("@LockSuggestionId", SqlDbType.Int).Value = documentDirection.LockSuggestion
					cm.Parameters.Add("@CheckinSuggestionId", SqlDbType.Int).Value = documentDirection.CheckinSuggestion
				End With

				cm.CommandType = CommandType.StoredProcedure

				cn.Open()
				cm.ExecuteNonQuery()
			Finally
				cn.Close()
			End Try
		End Sub

		Private Sub FillProperties(ByVal objectData As Model.DocumentDirection, ByVal dr As DocumentDirectionLoadAll)
			objectData.DocumentDirection = dr.DocumentDirection
			objectData.LockSuggestion = dr.LockSuggestion
			objectData.CheckinSuggestion = dr.CheckinSuggestion
		End Sub

		Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.DocumentDirection)
			Dim allObjects As GartaNiaObjectList(Of Model.DocumentDirection) = New GartaNiaObjectList(Of Model.DocumentDirection)
			Dim dr As DocumentDirectionLoadAll = Nothing
			Try
				' dr stays Nothing if opening the reader throws, which is why the Finally block
				' checks it before closing.
				dr = New DocumentDirectionLoadAll(DocumentStatusLoadAll_DR())
				Do While dr.Read()
					' A new model object is created for each row, bound to this database provider,
					' and receives that row's three values.
					Dim documentDirection As New Model.DocumentDirection(DatabaseProvider)
					FillProperties(documentDirection, dr)
					allObjects.Add(documentDirection)
				Loop
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try
			Return allObjects
		End Function

		Private Function DocumentStatusLoadAll_DR() As SqlDataReader
			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlCommand("DocumentDirection_LoadAll", cn)

			cm.CommandType = CommandType.StoredProcedure

			cn.Open()
			Try
				' CloseConnection hands the open connection to the reader, so closing the reader
				' closes it too; if ExecuteReader throws, the Catch closes it instead and
				' rethrows.
				Return cm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				cn.Close()
				Throw
			End Try
		End Function


		Private Class DocumentDirectionLoadAll : Inherits Provider.StoredProcedureWrapperBase

			Private _DocumentDirectionId As Integer
			Private _LockSuggestionId As Integer
			Private _CheckinSuggestionId As Integer

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()
				' Ordinals are looked up by column name and cached; GetOrdinal throws
				' IndexOutOfRangeException if a column is missing from the result set.
				_DocumentDirectionId = SQLDataReader.GetOrdinal("DocumentDirectionId")
				_LockSuggestionId = SQLDataReader.GetOrdinal("LockSuggestionId")
				_CheckinSuggestionId = SQLDataReader.GetOrdinal("CheckinSuggestionId")
			End Sub

			Public ReadOnly Property DocumentDirection() As Enums.DocumentDirection
				Get
					' The stored integer is cast straight to the enum, so a value with no matching
					' member still passes through unchanged, e.g. 99 becomes DocumentDirection 99.
					Return DirectCast(GetInteger(_DocumentDirectionId), Enums.DocumentDirection)
				End Get
			End Property

			Public ReadOnly Property LockSuggestion() As Enums.DocumentDirectionLockSuggestion
				Get
					Return DirectCast(GetInteger(_LockSuggestionId), Enums.DocumentDirectionLockSuggestion)
				End Get
			End Property

			Public ReadOnly Property CheckinSuggestion() As Enums.DocumentDirectionCheckinSuggestion
				Get
					Return DirectCast(GetInteger(_CheckinSuggestionId), Enums.DocumentDirectionCheckinSuggestion)
				End Get
			End Property
		End Class

	End Class

End Namespace
