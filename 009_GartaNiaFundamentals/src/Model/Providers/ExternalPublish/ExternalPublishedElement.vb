Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.ExternalPublish
Imports System.Xml

Namespace Model.Providers.ExternalPublish
	''' <summary>
	''' Abstract store for items published to external sites. An element is found either by its own
	''' id or by the record id, TableId and site id together.
	''' </summary>
	Public MustInherit Class ExternalPublishedElement
		Inherits ProviderBase(Of Model.ExternalPublish.ExternalPublishedElement)

#Region "Public methods"

		Public MustOverride Sub Delete(id As Integer)
		''' <summary>
		''' Deletes by the same three-part key that LoadByElement uses, not by the element id.
		''' </summary>
		Public MustOverride Sub DeleteByElement(recordId As Integer, tableId As TableId, externalPublishSiteId As Integer)

		Public MustOverride Function Save(externalPublishedElement As Model.ExternalPublish.ExternalPublishedElement) As Integer

		Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.ExternalPublish.ExternalPublishedElement)
		Public MustOverride Function LoadById(id As Integer) As Model.ExternalPublish.ExternalPublishedElement
		Public MustOverride Function LoadByElement(recordId As Integer, tableId As TableId, externalPublishSiteId As Integer) As Model.ExternalPublish.ExternalPublishedElement
		''' <summary>
		''' Only this loader takes ignorePermissions. LoadByElement and LoadById have no such
		''' switch.
		''' </summary>
		Public MustOverride Function LoadByRecordId(recordId As Integer, tableId As TableId, ignorePermissions As Boolean) As GartaNiaObjectList(Of Model.ExternalPublish.ExternalPublishedElement)
		Public MustOverride Function LoadFiltered(searchQuery As Model.ExternalPublish.SearchQuery) As GartaNiaObjectList(Of Model.ExternalPublish.ExternalPublishedElement)

		''' <summary>
		''' Resolves a name per document and site, so the same document may get a different name on
		''' each site.
		''' </summary>
		Public MustOverride Function ResolvePublishAsName(documentId As Integer, externalPublishSiteId As Integer) As String

		''' <summary>
		''' Function to publish an item to the external publish site.
		''' </summary>
		''' <param name="itemId">Can be a documentId or a icd_srv.organizationalUnitFolderId</param>
		''' <param name="itemTableId">The tableId belonging to the itemId</param>
		''' <param name="externalPublishSiteId">The id of the xtps external publish site</param>
		''' <param name="externalPublishNode">Contains the external path for the publish destination. If empty, the publish site path will be used.</param>
		Public MustOverride Function Publish(itemId As Integer, itemTableId As TableId, externalPublishSiteId As Integer, externalPublishNode As Model.ExternalPublish.ExternalPublishNode, encryptionKey As String) As Model.ExternalPublish.ExternalPublishedElement
		''' <summary>
		''' The token default is compiled into each caller, and overrides must declare the same
		''' default.
		''' </summary>
		Public MustOverride Sub Unpublish(id As Integer, Optional graphAPIAccessToken As String = "")
		''' <summary>
		''' Republish, like Publish, requires the encryption key. Only the access token is optional.
		''' </summary>
		Public MustOverride Function Republish(id As Integer, encryptionKey As String, Optional graphAPIAccessToken As String = "") As Model.ExternalPublish.ExternalPublishedElement

#End Region

#Region "Constructor and methods"

		Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Overrides Function FromXml(currentElement As XmlElement) As Model.ExternalPublish.ExternalPublishedElement
			Return Model.ExternalPublish.ExternalPublishedElement.FromXml(Me.Provider, currentElement)
		End Function

#End Region

	End Class
End Namespace
