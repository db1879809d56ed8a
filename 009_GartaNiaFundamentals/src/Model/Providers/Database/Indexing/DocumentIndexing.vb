' Loads the work queues for document and image indexing from SQL Server and runs the procedures
' that refresh the search dictionaries and languages. Each of the four load methods uses three
' parts. A private reader factory opens a connection and returns a reader that closes it. A nested
' wrapper class resolves column positions by name. A FillProperties overload copies one row into a
' new DocumentIndexing object. The first-phase loads fill ids, store and version paths. The
' second-phase loads fill only a document id, plus an extension for documents, and tag each object
' with an IndexingType.
Imports GartaNia.Fundamentals.Database
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Providers.Database
Imports GartaNiaDB
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database.Indexing
Public Class DocumentIndexing
	Inherits Providers.Indexing.DocumentIndexing

#Region "Constructors"
	Public Sub New(provider As Provider)
		MyBase.New(provider)
	End Sub
#End Region

#Region "Class Properties Property Procedures - Database Access"
	''' <summary>
	''' Returns the inherited Provider member; every reader factory below takes its connection
	''' string from it.
	''' </summary>
	Private ReadOnly Property DatabaseProvider As Provider
		Get
			Return Provider
		End Get
	End Property


	''' <summary>
	''' Runs the dictionary procedure, then the language procedure, on one shared connection; the
	''' optimize procedure runs third, and only when optimizeIndexes is True. If an earlier step
	''' throws, the later steps do not run, but the Finally still closes the connection.
	''' </summary>
	Public Overrides Sub UpdateDictionaryAndLanguage(optimizeIndexes As Boolean)

		Dim dbConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

		Try
			Dim dbCommandDictionary As New SqlClient.SqlCommand("SpeedIndex_UpdateDictionaries", dbConnection)
			Dim dbCommandLanguage As New SqlClient.SqlCommand("SpeedIndex_UpdateLanguages", dbConnection)
			Dim dbCommandOptimize As New SqlClient.SqlCommand("SpeedIndex_OptimizeIndexes", dbConnection)

			dbConnection.Open()
			dbCommandDictionary.ExecuteNonQuery()
			dbCommandLanguage.ExecuteNonQuery()

			If optimizeIndexes Then dbCommandOptimize.ExecuteNonQuery()

		Finally
			dbConnection.Close()
		End Try

	End Sub

	''' <summary>
	''' Passes 0 as the store id and builds one DocumentIndexing per row with the single-argument
	''' constructor; no rows give an empty list.
	''' </summary>
	Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Indexing.DocumentIndexing)
		Dim documentIndexsings As New GartaNiaObjectList(Of Model.Indexing.DocumentIndexing)
		Dim dr As DocumentsToIndex = Nothing

		'Fill the object list with all documentIndexsings
		Try
			' The reader is closed in Finally, which also closes its connection because of
			' CommandBehavior.CloseConnection.
			dr = New DocumentsToIndex(DocumentsToIndex_DR(0))
			While dr.Read
				Dim documentIndexing As New Model.Indexing.DocumentIndexing(Provider)
				FillProperties(documentIndexing, dr)
				documentIndexsings.Add(documentIndexing)
			End While
		Finally
			If dr IsNot Nothing Then dr.Close()
		End Try

		Return documentIndexsings
	End Function

	''' <summary>
	''' Second phase for documents: each object is created with IndexingType.TextExtraction and gets
	''' only DocumentId and DocumentExtension, so its paths and version id stay unset.
	''' </summary>
	Public Overrides Function LoadAllPhase2() As GartaNiaObjectList(Of Fundamentals.Model.Indexing.DocumentIndexing)
		Dim documentsToIndex As New GartaNiaObjectList(Of Fundamentals.Model.Indexing.DocumentIndexing)
		Dim dr As DocumentsToIndexPhase2 = Nothing

		Try
			dr = New DocumentsToIndexPhase2(DocumentsToIndex_DR_Phase2(0))
			While dr.Read
				Dim documentToIndex As New Fundamentals.Model.Indexing.DocumentIndexing(Provider, GartaNia.Fundamentals.Model.Indexing.DocumentIndexing.IndexingType.TextExtraction)
				FillProperties(documentToIndex, dr)
				documentsToIndex.Add(documentToIndex)
			End While
		Finally
			If dr IsNot Nothing Then dr.Close()
		End Try

		Return documentsToIndex
	End Function

	''' <summary>
	''' Works like LoadAll but reads Document_ImagesToIndex. Image rows carry no Title, so that
	''' property is never set here.
	''' </summary>
	Public Overrides Function LoadAllImages() As GartaNiaObjectList(Of Model.Indexing.DocumentIndexing)
		Dim documentIndexingList As New GartaNiaObjectList(Of Model.Indexing.DocumentIndexing)
		Dim dr As ImagesToIndex = Nothing

		'Fill the object list with all documentIndexsings
		Try
			dr = New ImagesToIndex(ImagesToIndex_DR(0))
			While dr.Read
				Dim documentIndexing As New Model.Indexing.DocumentIndexing(Provider)
				FillProperties(documentIndexing, dr)
				documentIndexingList.Add(documentIndexing)
			End While
		Finally
			If dr IsNot Nothing Then dr.Close()
		End Try

		Return documentIndexingList
	End Function

	''' <summary>
	''' Second phase for images: the procedure takes no store id, and each object gets
	''' IndexingType.ImageTextExtraction and only a DocumentId.
	''' </summary>
	Public Overrides Function LoadAllImagesPhase2() As GartaNiaObjectList(Of Fundamentals.Model.Indexing.DocumentIndexing)
		Dim imagesToIndexList As New GartaNiaObjectList(Of Fundamentals.Model.Indexing.DocumentIndexing)
		Dim dr As ImagesToIndexPhase2 = Nothing

		Try
			dr = New ImagesToIndexPhase2(ImagesToIndex_DR_Phase2)
			While dr.Read
				Dim imageToIndex As New Fundamentals.Model.Indexing.DocumentIndexing(Provider, GartaNia.Fundamentals.Model.Indexing.DocumentIndexing.IndexingType.ImageTextExtraction)
				FillProperties(imageToIndex, dr)
				imagesToIndexList.Add(imageToIndex)
			End While
		Finally
			If dr IsNot Nothing Then dr.Close()
		End Try

		Return imagesToIndexList
	End Function


	''' <summary>
	''' Copies all six columns of a first-phase document row, including Title.
	''' </summary>
	Private Sub FillProperties(documentIndexing As Model.Indexing.DocumentIndexing, dr As DocumentsToIndex)
		documentIndexing.DocumentId = dr.DocumentId
		documentIndexing.DocumentStoreAlias = dr.DocumentStoreAlias
		documentIndexing.DocumentStorePath = dr.DocumentStorePath
		documentIndexing.DocumentVersionId = dr.DocumentVersionId
		documentIndexing.DocumentVersionPath = dr.DocumentVersionPath
		documentIndexing.Title = dr.Title
	End Sub

	''' <summary>
	''' DocumentExtension comes from the wrapper's mapping of the Extension column.
	''' </summary>
	Private Sub FillProperties(documentIndexing As Fundamentals.Model.Indexing.DocumentIndexing, dr As DocumentsToIndexPhase2)
		documentIndexing.DocumentId = dr.DocumentId
		documentIndexing.DocumentExtension = dr.DocumentExtension
	End Sub

	Private Sub FillProperties(documentIndexing As Fundamentals.Model.Indexing.DocumentIndexing, dr As ImagesToIndexPhase2)
		documentIndexing.DocumentId = dr.DocumentId
	End Sub

	''' <summary>
	''' Copies the five id and path columns of an image row; ImagesToIndex has no Title column.
	''' </summary>
	Private Sub FillProperties(documentIndexing As Model.Indexing.DocumentIndexing, dr As ImagesToIndex)
		documentIndexing.DocumentId = dr.DocumentId
		documentIndexing.DocumentStoreAlias = dr.DocumentStoreAlias
		documentIndexing.DocumentStorePath = dr.DocumentStorePath
		documentIndexing.DocumentVersionId = dr.DocumentVersionId
		documentIndexing.DocumentVersionPath = dr.DocumentVersionPath
	End Sub

	''' <summary>
	''' Opens the connection and returns a reader that owns it; the caller must close the reader to
	''' release the connection.
	''' </summary>
	Private Function ImagesToIndex_DR(ByVal documentStoreId As Integer) As SqlClient.SQLDataReader
		Dim dbConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
		Dim dbCommand As New SqlClient.SqlCommand("Document_ImagesToIndex", dbConnection)

		With dbCommand.Parameters
			.Add("@DocumentStoreId", SqlDbType.Int).Value = documentStoreId
		End With

		dbCommand.CommandType = CommandType.StoredProcedure
		dbConnection.Open()
		Return dbCommand.ExecuteReader(CommandBehavior.CloseConnection)
	End Function

	''' <summary>
	''' Same pattern as ImagesToIndex_DR, but for Document_DocumentsToIndex.
	''' </summary>
	Private Function DocumentsToIndex_DR(ByVal documentStoreId As Integer) As SqlClient.SQLDataReader
		Dim dbConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
		Dim dbCommand As New SqlClient.SqlCommand("Document_DocumentsToIndex", dbConnection)

		With dbCommand.Parameters
			.Add("@DocumentStoreId", SqlDbType.Int).Value = documentStoreId
		End With

		dbCommand.CommandType = CommandType.StoredProcedure
		dbConnection.Open()
		Return dbCommand.ExecuteReader(CommandBehavior.CloseConnection)
	End Function


	Private Function DocumentsToIndex_DR_Phase2(ByVal documentStoreId As Integer) As SqlClient.SQLDataReader
		Dim dbConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
		Dim dbCommand As New SqlClient.SqlCommand("Document_DocumentsToIndexPhase2", dbConnection)

		With dbCommand.Parameters
			.Add("@DocumentStoreId", SqlDbType.Int).Value = documentStoreId
		End With

		dbCommand.CommandType = CommandType.StoredProcedure
		dbConnection.Open()
		Return dbCommand.ExecuteReader(CommandBehavior.CloseConnection)
	End Function

	''' <summary>
	''' Unlike the other factories, it sends no parameters.
	''' </summary>
	Private Function ImagesToIndex_DR_Phase2() As SqlClient.SQLDataReader
		Dim dbConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
		Dim dbCommand As New SqlClient.SqlCommand("Document_ImagesToIndexPhase2", dbConnection)

		dbCommand.CommandType = CommandType.StoredProcedure
		dbConnection.Open()
		Return dbCommand.ExecuteReader(CommandBehavior.CloseConnection)
	End Function


#End Region

#Region "Generated StoredProcedure Wrapper Classes"

	''' <summary>
	''' GetOrdinal looks up each column's position by name once and stores it in a field; each
	''' getter then reads the current row at that position through GartaNiaDB.GetInteger or
	''' GetString. A missing or renamed column makes SqlDataReader.GetOrdinal throw
	''' IndexOutOfRangeException.
	''' </summary>
	Private Class ImagesToIndex
		Inherits Provider.StoredProcedureWrapperBase

		Public Sub New(dataReader As SqlClient.SQLDataReader)
			MyBase.New(dataReader)
		End Sub

		Protected Overrides Sub GetOrdinal()
			_DocumentId = SQLDataReader.GetOrdinal("DocumentId")
			_DocumentVersionId = SQLDataReader.GetOrdinal("DocumentVersionId")
			_DocumentVersionPath = SQLDataReader.GetOrdinal("DocumentVersionPath")
			_DocumentStorePath = SQLDataReader.GetOrdinal("DocumentStorePath")
			_DocumentStoreAlias = SQLDataReader.GetOrdinal("DocumentStoreAlias")

		End Sub

		Private _DocumentId As Integer
		Public ReadOnly Property DocumentId() As Integer
			Get
				Return GartaNiaDB.GetInteger(_DocumentId)
			End Get
		End Property
		Private _DocumentVersionId As Integer
		Public ReadOnly Property DocumentVersionId() As Integer
			Get
				Return GartaNiaDB.GetInteger(_DocumentVersionId)
			End Get
		End Property
		''' <summary>
		''' Holds a column position, hence Integer, even though the property it backs returns a
		''' String; the same holds for every path, alias and title field.
		''' </summary>
		Private _DocumentVersionPath As Integer
		Public ReadOnly Property DocumentVersionPath() As String
			Get
				Return GartaNiaDB.GetString(_DocumentVersionPath)
			End Get
		End Property
		Private _DocumentStorePath As Integer
		Public ReadOnly Property DocumentStorePath() As String
			Get
				Return GartaNiaDB.GetString(_DocumentStorePath)
			End Get
		End Property
		Private _DocumentStoreAlias As Integer
		Public ReadOnly Property DocumentStoreAlias() As String
			Get
				Return GartaNiaDB.GetString(_DocumentStoreAlias)
			End Get
		End Property

	End Class

	''' <summary>
	''' Follows the same pattern as ImagesToIndex, with one more column, Title.
	''' </summary>
	Private Class DocumentsToIndex
		Inherits Provider.StoredProcedureWrapperBase

		Public Sub New(dataReader As SqlClient.SQLDataReader)
			MyBase.New(dataReader)
		End Sub

		Protected Overrides Sub GetOrdinal()
			_Title = SQLDataReader.GetOrdinal("Title")
			_DocumentId = SQLDataReader.GetOrdinal("DocumentId")
			_DocumentVersionId = SQLDataReader.GetOrdinal("DocumentVersionId")
			_DocumentVersionPath = SQLDataReader.GetOrdinal("DocumentVersionPath")
			_DocumentStorePath = SQLDataReader.GetOrdinal("DocumentStorePath")
			_DocumentStoreAlias = SQLDataReader.GetOrdinal("DocumentStoreAlias")

		End Sub

		Private _Title As Integer
		Public ReadOnly Property Title() As String
			Get
				Return GartaNiaDB.GetString(_Title)
			End Get
		End Property
		Private _DocumentId As Integer
		Public ReadOnly Property DocumentId() As Integer
			Get
				Return GartaNiaDB.GetInteger(_DocumentId)
			End Get
		End Property
		Private _DocumentVersionId As Integer
		Public ReadOnly Property DocumentVersionId() As Integer
			Get
				Return GartaNiaDB.GetInteger(_DocumentVersionId)
			End Get
		End Property
		Private _DocumentVersionPath As Integer
		Public ReadOnly Property DocumentVersionPath() As String
			Get
				Return GartaNiaDB.GetString(_DocumentVersionPath)
			End Get
		End Property
		Private _DocumentStorePath As Integer
		Public ReadOnly Property DocumentStorePath() As String
			Get
				Return GartaNiaDB.GetString(_DocumentStorePath)
			End Get
		End Property
		Private _DocumentStoreAlias As Integer
		Public ReadOnly Property DocumentStoreAlias() As String
			Get
				Return GartaNiaDB.GetString(_DocumentStoreAlias)
			End Get
		End Property

	End Class

	Private Class DocumentsToIndexPhase2
		Inherits Provider.StoredProcedureWrapperBase

		Public Sub New(dataReader As SqlClient.SQLDataReader)
			MyBase.New(dataReader)
		End Sub

		''' <summary>
		''' The database column is named Extension, although the field and property are named
		''' DocumentExtension.
		''' </summary>
		Protected Overrides Sub GetOrdinal()
			_DocumentId = SQLDataReader.GetOrdinal("DocumentId")
			_DocumentExtension = SQLDataReader.GetOrdinal("Extension")
		End Sub

		Private _DocumentId As Integer
		Public ReadOnly Property DocumentId() As Integer
			Get
				Return GetInteger(_DocumentId)
			End Get
		End Property

		Private _DocumentExtension As Integer
		Public ReadOnly Property DocumentExtension() As String
			Get
				Return GetString(_DocumentExtension)
			End Get
		End Property
	End Class

	''' <summary>
	''' Reads only the DocumentId column of each row.
	''' </summary>
	Private Class ImagesToIndexPhase2
		Inherits Provider.StoredProcedureWrapperBase

		Public Sub New(dataReader As SqlClient.SQLDataReader)
			MyBase.New(dataReader)
		End Sub

		Protected Overrides Sub GetOrdinal()
			_DocumentId = SQLDataReader.GetOrdinal("DocumentId")
		End Sub

		Private _DocumentId As Integer
		Public ReadOnly Property DocumentId() As Integer
			Get
				Return GetInteger(_DocumentId)
			End Get
		End Property
	End Class

#End Region

End Class

End Namespace
