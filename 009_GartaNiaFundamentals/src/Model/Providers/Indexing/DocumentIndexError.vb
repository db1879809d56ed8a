' Abstract provider for recording indexing errors. Subclasses save an error either for a
' document's data or for its image data.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Indexing
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Indexing
    Public MustInherit Class DocumentIndexError
		Inherits ProviderBase(Of Fundamentals.Model.Indexing.DocumentIndexError)


#Region "Properties"

		''' <summary>
		''' Although it sits in the Properties region, this is the constructor, and it only passes
		''' the provider to ProviderBase.
		''' </summary>
		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region "Abstract function"

		Public MustOverride Sub SaveDocumentError(documentIndexError As Fundamentals.Model.Indexing.DocumentIndexError)

		Public MustOverride Sub SaveDocumentImageError(documentIndexError As Fundamentals.Model.Indexing.DocumentIndexError)
		#End Region
	End Class
End Namespace
