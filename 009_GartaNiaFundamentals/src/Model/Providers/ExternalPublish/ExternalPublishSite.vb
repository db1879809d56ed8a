' Abstract provider for external publish site definitions. Subclasses save, delete and name-check
' sites, load them in full, by id or by published element, reorder them, and test connection
' settings. XML parsing goes through the model type.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.ExternalPublish
Imports System.Xml

Namespace Model.Providers.ExternalPublish
	Public MustInherit Class ExternalPublishSite
		Inherits ProviderBase(Of Model.ExternalPublish.ExternalPublishSite)

#Region "Public methods"

		Public MustOverride Sub Delete(id As Integer)

		Public MustOverride Function Save(externalPublishSite As Model.ExternalPublish.ExternalPublishSite) As Integer

		Public MustOverride Function CheckName(externalPublishSiteId As Integer, name As String) As Boolean

		''' <summary>
		''' Takes three independent switches: whether to load extra information, whether to apply
		''' permissions, and whether FTP sites are included.
		''' </summary>
		Public MustOverride Function LoadAll(loadExtendedInfo As Boolean, usePermissions As Boolean, loadFtpSites As Boolean) As GartaNiaObjectList(Of Model.ExternalPublish.ExternalPublishSite)
		Public MustOverride Function LoadById(id As Integer) As Model.ExternalPublish.ExternalPublishSite
		''' <summary>
		''' Finds the sites for a record given as recordId plus TableId, and isPublished is passed
		''' along as a filter.
		''' </summary>
		Public MustOverride Function LoadByElement(recordId As Integer, tableId As TableId, isPublished As Boolean) As GartaNiaObjectList(Of Model.ExternalPublish.ExternalPublishSite)

		''' <summary>
		''' MoveUp and MoveDown change a site's position by id alone, so the order of the site list
		''' is kept by the implementation.
		''' </summary>
		Public MustOverride Sub MoveUp(id As Integer)
		Public MustOverride Sub MoveDown(id As Integer)

		''' <summary>
		''' Receives the url, the credentials and the site type as plain values rather than as a
		''' site object, so settings can be tested without a saved site.
		''' </summary>
		Public MustOverride Function TestConnection(url As String, userName As String, password As String, type As ExternalPublishSiteType) As Boolean
#End Region

#Region "Constructor and methods"

		Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Overrides Function FromXml(currentElement As XmlElement) As Model.ExternalPublish.ExternalPublishSite
			Return Model.ExternalPublish.ExternalPublishSite.FromXml(Me.Provider, currentElement)
		End Function

#End Region

	End Class

End Namespace
