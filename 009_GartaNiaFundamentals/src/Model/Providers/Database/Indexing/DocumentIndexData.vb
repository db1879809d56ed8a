' Writes indexing state for documents and document versions through SQL Server stored procedures.
' It counts failed indexing attempts, resets text or image indexing by version or by document, and
' stores extracted document data and image data. Each method opens its own connection from the
' provider's connection string, runs one procedure and closes the connection in a Finally block.
' The four reset methods catch and drop every exception, so callers never see a failure from them.
' The increment and save methods let exceptions reach the caller.
Imports GartaNia.Fundamentals.Model
Imports GartaNiaDB
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database.Indexing
Public Class DocumentIndexData
	Inherits Providers.Indexing.DocumentIndexData

#Region "Constructions"
	Public Sub New(provider As Provider)
		MyBase.New(provider)
	End Sub
#End Region

#Region "Properties"
	''' <summary>
	''' Returns the inherited Provider member, whose ConnectionString every method here uses.
	''' </summary>
	Private ReadOnly Property DatabaseProvider As Provider
		Get
			Return Provider
		End Get
	End Property
#End Region

#Region "Methods"
	''' <summary>
	''' Runs DocumentVersion_IncrementFailedAttemptCount for one version; any SQL error reaches the
	''' caller after the connection is closed and disposed.
	''' </summary>
	Public Overrides Sub IncrementFailedAttemptCount(ByVal documentVersionId As Integer)

		Dim dbConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
		Dim dbCommand As New SqlClient.SqlCommand("DocumentVersion_IncrementFailedAttemptCount", dbConnection)

		With dbCommand.Parameters
			.Add("@DocumentVersionId", SqlDbType.Int).Value = documentVersionId

		End With

		dbCommand.CommandType = CommandType.StoredProcedure
		Try
			dbConnection.Open()
			dbCommand.ExecuteNonQuery()
		Finally
			dbConnection.Close()
			dbConnection.Dispose()
		End Try

	End Sub

	Public Overrides Sub ResetIndexing(ByVal documentVersionId As Integer)

		Dim dbConnection As SqlClient.SqlConnection

		' An exception from Open or ExecuteNonQuery lands in the empty Catch, so the method
		' returns normally and the caller cannot tell whether the reset ran.
		Try
			dbConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim dbCommand As New SqlClient.SqlCommand("Document_ResetIndexing", dbConnection)

			With dbCommand.Parameters
				.Add("@DocumentVersionId", SqlDbType.Int).Value = documentVersionId
			End With

			dbCommand.CommandType = CommandType.StoredProcedure
			dbConnection.Open()
			dbCommand.ExecuteNonQuery()

		Catch ex As Exception
			'do not reset the index
		Finally
			dbConnection.Close()
			dbConnection.Dispose()
		End Try

	End Sub

	Public Overrides Sub ResetIndexingByDocumentId(ByVal documentId As Integer)

		Dim dbConnection As SqlClient.SqlConnection

		Try
			dbConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim dbCommand As New SqlClient.SqlCommand("Document_ResetIndexingByDocumentId", dbConnection)

			With dbCommand.Parameters
				.Add("@DocumentId", SqlDbType.Int).Value = documentId
			End With

			dbCommand.CommandType = CommandType.StoredProcedure
			dbConnection.Open()
			dbCommand.ExecuteNonQuery()

		Catch ex As Exception
			'do not reset the index
		Finally
			dbConnection.Close()
			dbConnection.Dispose()
		End Try

	End Sub

	''' <summary>
	''' Image counterpart of ResetIndexingByDocumentId; errors are swallowed in the same way.
	''' </summary>
	Public Overrides Sub ResetImageIndexingByDocumentId(ByVal documentId As Integer)

		Dim dbConnection As SqlClient.SqlConnection

		Try
			dbConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim dbCommand As New SqlClient.SqlCommand("Document_ResetImageIndexingByDocumentId", dbConnection)

			With dbCommand.Parameters
				.Add("@DocumentId", SqlDbType.Int).Value = documentId
			End With

			dbCommand.CommandType = CommandType.StoredProcedure
			dbConnection.Open()
			dbCommand.ExecuteNonQuery()

		Catch ex As Exception
			'Do not reset the index

		Finally
			dbConnection.Close()
			dbConnection.Dispose()
		End Try

	End Sub

	''' <summary>
	''' Image counterpart of ResetIndexing for one document version; errors are swallowed in the
	''' same way.
	''' </summary>
	Public Overrides Sub ResetImageIndexing(ByVal documentVersionId As Integer)

		Dim dbConnection As SqlClient.SqlConnection

		Try
			dbConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim dbCommand As New SqlClient.SqlCommand("Document_ResetImageIndexing", dbConnection)

			With dbCommand.Parameters
				.Add("@DocumentVersionId", SqlDbType.Int).Value = documentVersionId
			End With

			dbCommand.CommandType = CommandType.StoredProcedure
			dbConnection.Open()
			dbCommand.ExecuteNonQuery()

		Catch ex As Exception
			'Do not reset the index

		Finally
			dbConnection.Close()
			dbConnection.Dispose()
		End Try

	End Sub

	''' <summary>
	''' Wraps DocumentData in SqlXml so it travels as an SqlDbType.Xml parameter for the given
	''' version.
	''' </summary>
	Public Overrides Sub SaveDocumentData(documentIndexData As Fundamentals.Model.Indexing.DocumentIndexData)

		Dim dbConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
		Dim dbCommand As New SqlClient.SqlCommand("DocumentVersion_UpdateDocumentData", dbConnection)

		With dbCommand.Parameters
			.Add("@DocumentVersionId", SqlDbType.Int).Value = documentIndexData.DocumentVersionId
			.Add("@DocumentData", SqlDbType.Xml).Value = New SqlTypes.SqlXml(documentIndexData.DocumentData)
		End With

		dbCommand.CommandType = CommandType.StoredProcedure
		Try
			dbConnection.Open()
			dbCommand.ExecuteNonQuery()
		Finally
			dbConnection.Close()
			dbConnection.Dispose()
		End Try
	End Sub


	''' <summary>
	''' Sends DocumentImageData as NVarChar with no explicit size, so SqlClient sizes the parameter
	''' from the string value.
	''' </summary>
	Public Overrides Sub SaveDocumentImageData(documentIndexData As Fundamentals.Model.Indexing.DocumentIndexData)

		Dim dbConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
		Dim dbCommand As New SqlClient.SqlCommand("DocumentVersion_UpdateDocumentImageData", dbConnection)

		With dbCommand.Parameters
			.Add("@DocumentVersionId", SqlDbType.Int).Value = documentIndexData.DocumentVersionId
			.Add("@DocumentImageData", SqlDbType.NVarChar).Value = documentIndexData.DocumentImageData
		End With

		dbCommand.CommandType = CommandType.StoredProcedure
		Try
			dbConnection.Open()
			dbCommand.ExecuteNonQuery()
		Finally
			dbConnection.Close()
			dbConnection.Dispose()
		End Try

	End Sub
#End Region

End Class

End Namespace
