Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Indexing
Imports GartaNia.Fundamentals.Model.Providers
Imports System.Xml

Namespace Model.Providers.Indexing
	''' <summary>
	''' Abstract store for the indexing state of documents. Text and image indexing are saved and
	''' reset separately, and each reset has a version-level form and a document-level form.
	''' </summary>
	Public MustInherit Class DocumentIndexData
		Inherits ProviderBase(Of Fundamentals.Model.Indexing.DocumentIndexData)


#Region "Properties"

		''' <summary>
		''' This public constructor sits in the Properties region and only forwards the provider.
		''' </summary>
		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region "Public methodes"

		''' <summary>
		''' Saves the data in been indexed
		''' </summary>
		''' <param name="documentIndexData">The documentIndexData to save</param>
		Public MustOverride Sub SaveDocumentData(documentIndexData As Fundamentals.Model.Indexing.DocumentIndexData)

		''' <summary>
		''' Saves the image data been indexed
		''' </summary>
		''' <param name="documentIndexData">The documentIndexData to save</param>
		Public MustOverride Sub SaveDocumentImageData(documentIndexData As Fundamentals.Model.Indexing.DocumentIndexData)


		''' <summary>
		''' Resets the indexing of the documentdata
		''' </summary>
		''' <param name="documentVersionId">The id of the documentversion to reset</param>
		Public MustOverride Sub ResetIndexing(documentVersionId As Integer)

		''' <summary>
		''' Resets the indexing on a document level and not version level
		''' </summary>
		''' <param name="documentId">Document id of record</param>
		Public MustOverride Sub ResetIndexingByDocumentId(documentId As Integer)

		''' <summary>
		''' Resets the indexing of image data to 0
		''' </summary>
		''' <param name="documentVersionId">The id of the document version to reset</param>
		Public MustOverride Sub ResetImageIndexing(documentVersionId As Integer)

		''' <summary>
		''' Resets the indexing on a document level and not version level
		''' </summary>
		''' <param name="documentId">Documentid of record</param>
		Public MustOverride Sub ResetImageIndexingByDocumentId(documentId As Integer)

		''' <summary>
		''' Increments the failed attempt count
		''' </summary>
		Public MustOverride Sub IncrementFailedAttemptCount(documentVersionId As Integer)

#End Region

#Region "Constructor and methods"

		''' <summary>
		''' Passes the Provider property, the same value that other providers reach as Me.Provider.
		''' </summary>
		Public Overrides Function FromXml(currentElement As XmlElement) As Fundamentals.Model.Indexing.DocumentIndexData
			Return Fundamentals.Model.Indexing.DocumentIndexData.FromXml(Provider, currentElement)
		End Function

#End Region

	End Class
End Namespace
