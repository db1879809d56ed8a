' Deletes label items and loads the custom label texts for one language through SQL Server stored
' procedures, overriding the provider-independent CustomLabelItem base. LoadByLanguage opens a
' reader through LoadCustomLabelItem_DR and wraps it in LoadCustomLabelItem to read columns by
' ordinal. FillCustomLabelItem then turns each row into a model item. Deletes run one procedure
' call per item, each on its own connection.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Localization
Imports GartaNiaDB
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database.Localization
	Public Class CustomLabelItem
		Inherits Providers.Localization.CustomLabelItem

#Region "Constructors"

		Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region "Provider Properties"

		Private ReadOnly Property DatabaseProvider As Provider
			Get
				Return CType(Me.Provider, Provider)
			End Get
		End Property

#End Region

		''' <summary>
		''' Each call opens and closes its own connection, so deletes from DeleteList are not
		''' grouped in a single transaction.
		''' </summary>
		Public Overloads Overrides Sub Delete(labelItemId As Integer)
			Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim Command As New SqlCommand("LabelItem_DeleteById", Connection)

			Try
				Command.Parameters.Add("@LabelItemId", SqlDbType.Int).Value = labelItemId
				Command.CommandType = CommandType.StoredProcedure
				Connection.Open()
				Command.ExecuteNonQuery()
			Finally
				Connection.Close()
			End Try
		End Sub

		''' <summary>
		''' A Nothing or empty list returns at once. Otherwise items are deleted one at a time
		''' through Delete, so if one call throws, the items before it stay deleted and the rest are
		''' left untouched.
		''' </summary>
		Public Overloads Overrides Sub DeleteList(labelItemList As GartaNiaObjectList(Of Model.Localization.LabelItem))
			If labelItemList Is Nothing OrElse labelItemList.Count = 0 Then Exit Sub

			For Each LabelItem As Model.Localization.LabelItem In labelItemList
				Me.Delete(LabelItem.LabelItemId)
			Next
		End Sub

		Public Overrides Function LoadByLanguage(language As Enums.Languages) As GartaNiaObjectList(Of Model.Localization.CustomLabelItem)
			Dim MyList As New GartaNiaObjectList(Of Model.Localization.CustomLabelItem)()
			Dim dr As LoadCustomLabelItem
			Try
				dr = New LoadCustomLabelItem(LoadCustomLabelItem_DR(language))
				' One Language object is built before the loop and shared by every item in the
				' result.
				Dim CurrentLanguage As New Model.Localization.Language(DatabaseProvider, language)
				Do While dr.Read()
					Dim [Object] As Model.Localization.CustomLabelItem = FillCustomLabelItem(CurrentLanguage, dr)
					MyList.Add([Object])
				Loop
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try
			Return MyList
		End Function

		''' <summary>
		''' The Label gets only its Alias from the row. LabelText becomes the item's text, and the
		''' language is the one passed in, not the row's Language column.
		''' </summary>
		Private Function FillCustomLabelItem(language As Model.Localization.Language, dr As LoadCustomLabelItem) As Model.Localization.CustomLabelItem
			Dim Label As Model.Localization.Label = New Model.Localization.Label(DatabaseProvider)
			Label.Alias = dr.Alias
			Return New Model.Localization.CustomLabelItem(Me.DatabaseProvider, Label, language, dr.LabelText)
		End Function

		''' <summary>
		''' CloseConnection means that closing the reader in LoadByLanguage also closes this
		''' connection. An Open failure propagates before the Try is entered.
		''' </summary>
		Private Function LoadCustomLabelItem_DR(language As Languages) As SqlDataReader
			Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim Command As New SqlCommand("CustomLabelItem_LoadByLanguage", Connection)
			Command.CommandType = CommandType.StoredProcedure
			Command.Parameters.Add("@Language", SqlDbType.Int).Value = CType(language, Integer)
			Connection.Open()
			Try
				Return Command.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				Connection.Close()
				Throw
			End Try
		End Function

#Region "Stored Procedure Wrapper Classes"
		Private Class LoadCustomLabelItem
			Inherits Provider.StoredProcedureWrapperBase

#Region "Constructors"
			Sub New(dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub
#End Region

#Region "Fields"
			Private _Alias As Integer
			Private _LabelText As Integer
			Private _Language As Integer
			Private _Type As Integer
#End Region

#Region "Methods"

			''' <summary>
			''' Each of the four column names must be in the procedure's result, since GetOrdinal
			''' throws for a missing one.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_Alias = SQLDataReader.GetOrdinal("Alias")
				_LabelText = SQLDataReader.GetOrdinal("LabelText")
				_Language = SQLDataReader.GetOrdinal("Language")
				_Type = SQLDataReader.GetOrdinal("Type")
			End Sub
#End Region

#Region "Properties"
			Public ReadOnly Property [Alias]() As String
				Get
					Return GetString(_Alias)
				End Get
			End Property

			Public ReadOnly Property LabelText() As String
				Get
					Return GetString(_LabelText)
				End Get
			End Property

			Public ReadOnly Property Language() As Integer
				Get
					Return GetInteger(_Language)
				End Get
			End Property

			Public ReadOnly Property Type() As Integer
				Get
					Return GetInteger(_Type)
				End Get
			End Property

#End Region

		End Class
#End Region
	End Class
End Namespace
