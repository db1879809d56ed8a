' Declares the abstract store for web files, loaded by Int32 id, path, Guid or parent id, and for
' document stream images by one or several document ids. The single-file loads and the document
' stream loads take a loadData flag, so callers choose per call whether data is loaded.
' LoadByParent and LoadAll have no such flag. XML reading is delegated to the model's shared
' FromXml.
Imports GartaNia.Fundamentals.Model.Providers.Web
Imports GartaNia.Fundamentals.Model.Web

Namespace Model.Providers.Web
	Public MustInherit Class WebFile
		Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.WebFile)

#Region "Constructor"

		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region "Methods"

		Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.WebFile
			Return GartaNia.Fundamentals.Model.Web.WebFile.FromXml(Me.Provider, currentElement)
		End Function

		Public MustOverride Sub Delete(webFileId As Int32)
		Public MustOverride Function Save(webFile As GartaNia.Fundamentals.Model.Web.WebFile) As Int32
		Public MustOverride Function LoadById(webFileId As Int32, loadData As Boolean) As GartaNia.Fundamentals.Model.Web.WebFile
		Public MustOverride Function LoadByPath(webFilePath As String, loadData As Boolean) As GartaNia.Fundamentals.Model.Web.WebFile
		Public MustOverride Function LoadByParent(parentId As Int32) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebFile)
		Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebFile)
		Public MustOverride Function LoadByGuid(webFileGuid As Guid, loadData As Boolean) As GartaNia.Fundamentals.Model.Web.WebFile
		Public MustOverride Function LoadDocumentStreamImagesByDocumentId(documentId As Integer, loadData As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebFile)
		''' <summary>
		''' Document ids come as one string, as in
		''' WebCommentAttachment.LoadDocumentStreamImagesByDocumentIds.
		''' </summary>
		Public MustOverride Function LoadDocumentStreamImagesByDocumentIds(documentIds As String, loadData As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebFile)

#End Region

	End Class
End Namespace
