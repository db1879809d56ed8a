' Saves a document version's indexing error message to SQL Server through one of two stored
' procedures, one for text indexing and one for image-text indexing. Each call opens its own
' connection, passes the version id and the message as parameters, and closes and disposes the
' connection in a Finally block, even when the procedure fails.
Imports GartaNia.Fundamentals.Model
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database.Indexing
''' <summary>
''' Records indexing error messages against a document version, separately for text and image-text
''' indexing.
''' </summary>
Public Class DocumentIndexError
	Inherits Providers.Indexing.DocumentIndexError

#Region "Constructions"
	Public Sub New(provider As Provider)
		MyBase.New(provider)
	End Sub
#End Region

#Region "Properties"
	''' <summary>
	''' Gives both save methods the connection string source that the base class holds.
	''' </summary>
	Private ReadOnly Property DatabaseProvider As Provider
		Get
			Return Provider
		End Get
	End Property
#End Region

#Region "Methods"
	Public Overrides Sub SaveDocumentError(documentIndexError As Fundamentals.Model.Indexing.DocumentIndexError)

		Dim dbConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
		Dim dbCommand As New SqlClient.SqlCommand("DocumentVersion_UpdateIndexError", dbConnection)

		With dbCommand.Parameters
			.Add("@DocumentVersionId", SqlDbType.Int).Value = documentIndexError.DocumentVersionId
			' Text errors are sent as NText while image errors below go as NVarChar. Each type
			' must stay compatible with its procedure's parameter.
			.Add("@ErrorMessage", SqlDbType.NText).Value = documentIndexError.ErrorMessage
		End With

		dbCommand.CommandType = CommandType.StoredProcedure
		Try
			dbConnection.Open()
			dbCommand.ExecuteNonQuery()
		Finally
			' This runs even when Open or ExecuteNonQuery throws, so the connection is released
			' before the exception reaches the caller.
			dbConnection.Close()
			dbConnection.Dispose()
		End Try
	End Sub

	Public Overrides Sub SaveDocumentImageError(documentIndexError As Fundamentals.Model.Indexing.DocumentIndexError)

		Dim dbConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
		Dim dbCommand As New SqlClient.SqlCommand("DocumentVersion_UpdateImageIndexError", dbConnection)

		With dbCommand.Parameters
			.Add("@DocumentVersionId", SqlDbType.Int).Value = documentIndexError.DocumentVersionId
			.Add("@ErrorMessage", SqlDbType.NVarChar).Value = documentIndexError.ErrorMessage
		End With

		dbCommand.CommandType = CommandType.StoredProcedure
		Try
			dbConnection.Open()
			dbCommand.ExecuteNonQuery()
		Finally
			' This is the same cleanup as the text path, and a failing procedure still passes its
			' exception on.
			dbConnection.Close()
			dbConnection.Dispose()
		End Try
	End Sub
#End Region

End Class
End Namespace
