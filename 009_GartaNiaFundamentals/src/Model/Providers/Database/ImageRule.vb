' Reads and writes image rules through SQL Server stored procedures, where each rule pairs an
' image metadata type with a field id. Every database call opens its own connection from the
' provider's connection string. Loads go through three steps: a private factory opens a reader
' tied to its connection, a nested wrapper class maps the columns, and a FillProperties overload
' copies each row into a new model object. SaveList sends each rule to Save or Delete according to
' its field id.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNiaDB
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database
Public Class ImageRule
	Inherits Providers.ImageMetadata.ImageRule

#Region "Constructious"
	Public Sub New(provider As Provider)
		MyBase.New(provider)
	End Sub
#End Region

#Region "Properties"
	''' <summary>
	''' Returns the inherited Provider member; every command in this class takes its connection
	''' string from it.
	''' </summary>
	Private ReadOnly Property DatabaseProvider As Provider
		Get
			Return Provider
		End Get
	End Property
#End Region

#Region "Class Properties Property Procedures - Database Access"
	Public Overrides Function Save(imageRule As Fundamentals.Model.ImageMetadata.ImageRule) As Integer
		'This function saves a Db Row to the database.

		If imageRule Is Nothing Then
			Return 0
		End If

		'Create the connection object
		Dim dbConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
		'Create the command object, passing the StoredProcedure name and connection object, 
		Dim dbCommand As New SqlClient.SqlCommand("ImageRule_Save", dbConnection)

		With dbCommand.Parameters
			.Add("@ImageRuleId", SqlDbType.Int).Value = imageRule.ImageMetadataType
			.Add("@FieldId", SqlDbType.Int).Value = imageRule.FieldId
			.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
		End With

		dbCommand.CommandType = CommandType.StoredProcedure

		'Execute the story procedure
		Try
			' The Finally block releases the connection and command even when Open or
			' ExecuteNonQuery throws; the exception still reaches the caller.
			dbConnection.Open()
			dbCommand.ExecuteNonQuery()
		Finally
			dbConnection.Close()
			dbConnection.Dispose()
			dbCommand.Dispose()
		End Try

		Return CInt(imageRule.ImageMetadataType)
	End Function

	''' <summary>
	''' A rule with FieldId above zero is saved; any other FieldId, such as 0 or -1, deletes the
	''' rule whose id equals its ImageMetadataType. Nothing entries are skipped, and a Nothing or
	''' empty list does nothing. Each call uses its own connection, so the list is not handled as
	''' one transaction.
	''' </summary>
	Public Overrides Sub SaveList(imageRules As GartaNiaObjectList(Of Fundamentals.Model.ImageMetadata.ImageRule))

		If ImageRules Is Nothing OrElse ImageRules.Count = 0 Then Exit Sub

		For Each imageRule As Fundamentals.Model.ImageMetadata.ImageRule In imageRules
			If imageRule Is Nothing Then Continue For

			If imageRule.FieldId > 0 Then
				Save(imageRule)
			Else
				Delete(imageRule.ImageMetadataType)
			End If

		Next

	End Sub

	Public Overrides Sub Delete(imageRuleId As Integer)

		Dim dbConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
		Dim dbCommand As New SqlClient.SqlCommand("ImageRule_Delete", dbConnection)

		With dbCommand.Parameters
			.Add("@ImageRuleId", SqlDbType.Int).Value = imageRuleId
		End With

		dbCommand.CommandType = CommandType.StoredProcedure

		Try
			dbConnection.Open()
			dbCommand.ExecuteNonQuery()
		Finally
			dbConnection.Close()
			dbConnection.Dispose()
			dbCommand.Dispose()
		End Try

	End Sub

	''' <summary>
	''' Builds one ImageRule per returned row, each bound to this provider; with no rows the result
	''' is an empty list, not Nothing.
	''' </summary>
	Public Overrides Function LoadAll() As GartaNiaObjectList(Of Fundamentals.Model.ImageMetadata.ImageRule)
		Dim imageRules As New GartaNiaObjectList(Of Fundamentals.Model.ImageMetadata.ImageRule)
		Dim dr As ImageRule_LoadAll = Nothing

		'Fill the object list with all imageRules
		Try
			dr = New ImageRule_LoadAll(ImageRule_LoadAll_DR)
			While dr.Read
				Dim imageRule As New Fundamentals.Model.ImageMetadata.ImageRule(DatabaseProvider)
				FillProperties(imageRule, dr)
				imageRules.Add(imageRule)
			End While
		Finally
			' Closing the reader also closes its connection, because the reader was opened with
			' CommandBehavior.CloseConnection.
			If dr IsNot Nothing Then dr.Close()
		End Try

		Return imageRules
	End Function

	''' <summary>
	''' DirectCast turns the integer column into the ImageMetadataType enum; an integer with no
	''' matching member still converts without error.
	''' </summary>
	Private Sub FillProperties(ObjectData As Fundamentals.Model.ImageMetadata.ImageRule, dr As ImageRule_LoadAll)
		ObjectData.ImageMetadataType = DirectCast(dr.ImageProperty, ImageMetadataType)
		ObjectData.FieldId = dr.FieldId
	End Sub

	''' <summary>
	''' Opens the connection and hands it to the returned reader, so the caller must close the
	''' reader to release it.
	''' </summary>
	Private Function ImageRule_LoadAll_DR() As SqlClient.SQLDataReader
		Dim dbConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
		Dim dbCommand As New SqlClient.SqlCommand("ImageRule_LoadAll", dbConnection)

		dbCommand.CommandType = CommandType.StoredProcedure
		dbConnection.Open()
		Return dbCommand.ExecuteReader(CommandBehavior.CloseConnection)
	End Function

	''' <summary>
	''' Returns Nothing when the procedure yields no row; otherwise only the first row is read.
	''' </summary>
	Public Overrides Function LoadById(imageRuleId As Integer) As Fundamentals.Model.ImageMetadata.ImageRule
		Dim imageRule As Fundamentals.Model.ImageMetadata.ImageRule = Nothing
		Dim dr As ImageRule_LoadById = Nothing

		'Fill the object list with all imageRules
		Try
			dr = New ImageRule_LoadById(ImageRule_LoadById_DR(imageRuleId))
			If dr.Read Then
				imageRule = New Fundamentals.Model.ImageMetadata.ImageRule(DatabaseProvider)
				FillProperties(imageRule, dr)
			End If
		Finally
			If dr IsNot Nothing Then dr.Close()
		End Try

		Return imageRule
	End Function

	Private Sub FillProperties(ObjectData As Fundamentals.Model.ImageMetadata.ImageRule, dr As ImageRule_LoadById)
		ObjectData.ImageMetadataType = DirectCast(dr.ImageProperty, ImageMetadataType)
		ObjectData.FieldId = dr.FieldId
	End Sub

	Private Function ImageRule_LoadById_DR(imageRuleId As Integer) As SqlClient.SQLDataReader
		Dim dbConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
		Dim dbCommand As New SqlClient.SqlCommand("ImageRule_LoadById", dbConnection)

		With dbCommand.Parameters
			.Add("@ImageRuleId", SqlDbType.Int).Value = imageRuleId
		End With

		dbCommand.CommandType = CommandType.StoredProcedure
		dbConnection.Open()
		Return dbCommand.ExecuteReader(CommandBehavior.CloseConnection)
	End Function


#End Region

#Region "Generated StoredProcedure Wrapper Classes"
	''' <summary>
	''' GetOrdinal stores the positions of the ImageProperty and FieldId columns, and each getter
	''' reads the current row at that position.
	''' </summary>
	Private Class ImageRule_LoadAll
		Inherits Provider.StoredProcedureWrapperBase

		Public Sub New(dataReader As SqlClient.SQLDataReader)
			MyBase.New(dataReader)
		End Sub

		Protected Overrides Sub GetOrdinal()
			_ImageProperty = SQLDataReader.GetOrdinal("ImageProperty")
			_FieldId = SQLDataReader.GetOrdinal("FieldId")
		End Sub

		Private _ImageProperty As Integer
		Public ReadOnly Property ImageProperty() As Integer
			Get
				Return GetInteger(_ImageProperty)
			End Get
		End Property
		Private _FieldId As Integer
		Public ReadOnly Property FieldId() As Integer
			Get
				Return GetInteger(_FieldId)
			End Get
		End Property
	End Class

	''' <summary>
	''' Has the same columns as ImageRule_LoadAll; it is a separate type so the matching
	''' FillProperties overload is chosen at compile time.
	''' </summary>
	Private Class ImageRule_LoadById
		Inherits Provider.StoredProcedureWrapperBase

		Public Sub New(dataReader As SqlClient.SQLDataReader)
			MyBase.New(dataReader)
		End Sub

		Protected Overrides Sub GetOrdinal()
			_ImageProperty = SQLDataReader.GetOrdinal("ImageProperty")
			_FieldId = SQLDataReader.GetOrdinal("FieldId")
		End Sub

		Private _ImageProperty As Integer
		Public ReadOnly Property ImageProperty() As Integer
			Get
				Return GetInteger(_ImageProperty)
			End Get
		End Property
		Private _FieldId As Integer
		Public ReadOnly Property FieldId() As Integer
			Get
				Return GetInteger(_FieldId)
			End Get
		End Property
	End Class

#End Region

End Class
End Namespace
