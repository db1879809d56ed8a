' Declares the abstract store for attachments of web comments. Attachments load by id, by one
' comment id, or by several comment ids given as a string. They also load as document stream
' images by one or several document ids, by a record id with its NodeType, or in bulk through
' LoadAll and LoadOld. Save takes a skipLastEdited flag as WebComment's Save does, and XML reading
' is delegated to the model's shared FromXml.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.Web
Imports GartaNia.Fundamentals.Model.Web

Namespace Model.Providers.Web
	Public MustInherit Class WebCommentAttachment
		Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.WebCommentAttachment)

#Region "Constructor"

		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region "Methods"

		Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.WebCommentAttachment
			Return GartaNia.Fundamentals.Model.Web.WebCommentAttachment.FromXml(Me.Provider, currentElement)
		End Function

		Public MustOverride Sub Delete(WebCommentAttachmentId As Int32)
		Public MustOverride Function Save(WebCommentAttachment As GartaNia.Fundamentals.Model.Web.WebCommentAttachment, skipLastEdited As Boolean) As Int32
		Public MustOverride Function LoadById(webCommentAttachmentId As Int32) As GartaNia.Fundamentals.Model.Web.WebCommentAttachment
		Public MustOverride Function LoadByCommentId(commentId As Int32) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebCommentAttachment)
		''' <summary>
		''' Comment ids come as one string, matching the batch style of WebComment.LoadBranchByIds.
		''' </summary>
		Public MustOverride Function LoadByWebCommentIds(commentIds As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebCommentAttachment)
		Public MustOverride Function LoadDocumentStreamImagesByDocumentIds(documentIds As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebCommentAttachment)
		Public MustOverride Function LoadDocumentStreamImagesByDocumentId(documentId As Int32) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebCommentAttachment)
		''' <summary>
		''' recordType uses the NodeType enum, whereas WebLike and WebHook identify records by
		''' TableId.
		''' </summary>
		Public MustOverride Function LoadByRecordId(recordId As Int32, recordType As NodeType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebCommentAttachment)
		Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebCommentAttachment)
		Public MustOverride Function LoadOld() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebCommentAttachment)

#End Region

	End Class
End Namespace
