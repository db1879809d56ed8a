' Declares the abstract store for web parts on web sites. Parts load by id, by parent, by web
' site, or by zone name within a web site. The site and zone loads take a published flag. Besides
' Save there are separate writes for published properties, positions, stacking through
' BringToFront and SendToBack, and copying parts between two web site ids for a user.
Imports GartaNia.Fundamentals.Model.Providers.Web
Imports GartaNia.Fundamentals.Model.Web

Namespace Model.Providers.Web
	Public MustInherit Class WebPart
		Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.WebPart)

#Region "Constructor"

		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region "Methods"

		Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.WebPart
			Return GartaNia.Fundamentals.Model.Web.WebPart.FromXml(Me.Provider, currentElement)
		End Function

		Public MustOverride Function LoadById(webPartId As Int32) As GartaNia.Fundamentals.Model.Web.WebPart
		Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebPart)
		Public MustOverride Function LoadByZoneName(zoneName As String, webSiteId As Int32, published As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebPart)
		Public MustOverride Function LoadByWebSiteId(webSiteId As Int32, published As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebPart)
		Public MustOverride Function LoadByParentId(parentId As Int32) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebPart)
		Public MustOverride Function Save(webPart As GartaNia.Fundamentals.Model.Web.WebPart) As Int32
		''' <summary>
		''' Writes published properties separately from Save, which takes the same WebPart type.
		''' </summary>
		Public MustOverride Sub SavePublishedWebPartProperties(webPart As GartaNia.Fundamentals.Model.Web.WebPart)
		Public MustOverride Sub CopyWebPartsFromPageToPage(fromWebSiteId As Int32, toWebSiteId As Int32, userId As Int32)
		''' <summary>
		''' All positions travel in one string, so the caller builds it in whatever format the
		''' implementation expects.
		''' </summary>
		Public MustOverride Sub SaveWebPartsPosition(webPartsData As String)
		Public MustOverride Sub BringToFront(webPartId As Int32)
		Public MustOverride Sub SendToBack(webPartId As Int32)
		Public MustOverride Sub Delete(webSiteId As Int32)

#End Region


	End Class
End Namespace
