' Declares the abstract store for web edited document records. Records are saved and deleted by
' id, loaded by a token string or as the latest for a document id, and obsolete ones can be listed
' or deleted. XML reading is delegated to the model's shared FromXml.
Imports GartaNia.Fundamentals.Model.Providers.Web
Imports GartaNia.Fundamentals.Model.Web

Namespace Model.Providers.Web
	Public MustInherit Class WebEditedDocument
		Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.WebEditedDocument)

#Region " Constructor "

		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region " Methods "

		Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.WebEditedDocument
			Return GartaNia.Fundamentals.Model.Web.WebEditedDocument.FromXml(Me.Provider, currentElement)
		End Function

		Public MustOverride Sub Delete(webEditedDocumentId As Int32)
		Public MustOverride Function Save(webEditedDocument As GartaNia.Fundamentals.Model.Web.WebEditedDocument) As Int32
		Public MustOverride Function LoadByToken(token As String) As GartaNia.Fundamentals.Model.Web.WebEditedDocument
		Public MustOverride Function LoadLatestByDocumentId(documentId As Int32) As GartaNia.Fundamentals.Model.Web.WebEditedDocument
		''' <summary>
		''' Listing obsolete records and deleting them are separate calls, so any work on each
		''' record has to use this list before DeleteObsoleteEditedDocuments runs.
		''' </summary>
		Public MustOverride Function LoadObsoleteEditedDocuments() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebEditedDocument)
		Public MustOverride Function LoadCorrectEditedDocuments() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebEditedDocument)
		Public MustOverride Sub DeleteObsoleteEditedDocuments()

#End Region

	End Class
End Namespace
