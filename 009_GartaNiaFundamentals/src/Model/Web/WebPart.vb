' Represents one web part placed in a zone of a web site page, with its position, design
' references, margins, audit fields and a Properties XML payload. The shared Load, Save, Delete
' and positioning methods check the provider and pass their arguments on to provider.WebPart. The
' instance Save and Delete use the part's own Provider and keep WebPartId in step with the store.
' ToXml and FromXml convert a part to and from one XML element.
' InitializeTemplateWebPartsOnNewPage rewrites folder paths in a page's unpublished document list
' and picture slider parts into folder ids, and IsDisplayedOnPage tells whether a part shows on a
' page directly or through its master page.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums

Namespace Model.Web
  Public Class WebPart
    Inherits GartaNiaObject

    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Shared Function Create(provider As Provider) As WebPart
      If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
      Return New WebPart(provider)
    End Function

    ''' <summary>
    ''' Zero marks a part with no stored record: LoadById returns Nothing for it, and the instance
    ''' Delete resets the id to it.
    ''' </summary>
    Public Property WebPartId As Integer

    Public Const TypeMaxLength As Integer = 255
    Public Property Type As String
    Public Property WebSiteId As Integer
    Public Const ZoneNameMaxLength As Integer = 50
    Public Property ZoneName As String
    ''' <summary>
    ''' Holds XML text; InitializeTemplateWebPartsOnNewPage parses it and expects an /xml/properties
    ''' root. It starts empty on a new instance rather than Nothing.
    ''' </summary>
    Public Property Properties As String = String.Empty
    Public Property Index As Integer
    Public Property ParentWebPartId As Integer = 0
    Public Property CanContainWebParts As Boolean = False
    Public Property Published As Boolean = False
    Public Property IsFixed As Boolean = False
    Public Property X As Integer = 0
    Public Property Y As Integer = 0
    Public Property Corner As CornerType = CornerType.LeftTop
    Public Property Created As DateTime
    Public Property CreatedBy As Integer
    Public Property LastEdited As DateTime
    Public Property LastEditedBy As Integer
    Public Property LastPublished As DateTime
    Public Property LastPublishedBy As Integer
    Private _WebSite As WebSite

    ''' <summary>
    ''' Loaded once by WebSiteId and cached. After a successful load, later changes to WebSiteId do
    ''' not refresh it, and there is no setter to replace it.
    ''' </summary>
    Public ReadOnly Property WebSite As WebSite
      Get
        If _WebSite Is Nothing Then
          _WebSite = GartaNia.Fundamentals.Model.Web.WebSite.LoadById(Provider, WebSiteId)
        End If
        Return _WebSite
      End Get
    End Property

    Public Property WebPartDesignId As Integer
    Public Property WebPartContentTemplateId As Integer
    Public Property WebPartContentHeaderId As Integer
    Public Property WebMenuDesignId As Integer

    Public Property SecondaryWebPartDesignId As Integer
    Public Property SecondaryWebPartContentHeaderId As Integer
    Public Property SecondaryWebPartContentTemplateId As Integer
    Public Property MarginTop As Integer
    Public Property MarginRight As Integer
    Public Property MarginBottom As Integer
    Public Property MarginLeft As Integer
    Public Overrides Sub Reload()
    End Sub

    ''' <summary>
    ''' Writes the same attribute names that FromXml reads back. CanContainWebParts is not among
    ''' them, so a part read back through FromXml has it False.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim element = MyBase.ToXml(parentElement)
      SetAttribute(element, "webPartId", WebPartId)
      SetAttribute(element, "type", Type)
      SetAttribute(element, "webSiteId", WebSiteId)
      SetAttribute(element, "zoneName", ZoneName)
      SetAttribute(element, "properties", Properties)
      SetAttribute(element, "index", Index)
      SetAttribute(element, "parentWebPartId", ParentWebPartId)
      SetAttribute(element, "published", Published)
      SetAttribute(element, "isFixed", IsFixed)
      SetAttribute(element, "x", X)
      SetAttribute(element, "y", Y)
      SetAttribute(element, "corner", Corner)

      SetAttribute(element, "created", Created)
      SetAttribute(element, "createdBy", CreatedBy)
      SetAttribute(element, "lastEdited", LastEdited)
      SetAttribute(element, "lastEditedBy", LastEditedBy)
      SetAttribute(element, "lastPublished", LastPublished)
      SetAttribute(element, "lastPublishedBy", LastPublishedBy)
      SetAttribute(element, "webPartDesignId", WebPartDesignId)
      SetAttribute(element, "webPartContentTemplateId", WebPartContentTemplateId)
      SetAttribute(element, "webPartContentHeaderId", WebPartContentHeaderId)
      SetAttribute(element, "webMenuDesignId", WebMenuDesignId)

      SetAttribute(element, "secondaryWebPartDesignId", SecondaryWebPartDesignId)
      SetAttribute(element, "secondaryWebPartContentHeaderId", SecondaryWebPartContentHeaderId)
      SetAttribute(element, "secondaryWebPartContentTemplateId", SecondaryWebPartContentTemplateId)

      SetAttribute(element, "marginTop", MarginTop)
      SetAttribute(element, "marginRight", MarginRight)
      SetAttribute(element, "marginBottom", MarginBottom)
      SetAttribute(element, "marginLeft", MarginLeft)

      Return element
    End Function

    ''' <summary>
    ''' The element name must equal the class name, or an ArgumentException is thrown before any
    ''' attribute is read.
    ''' </summary>
    Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As WebPart
      If currentElement.Name <> GetType(WebPart).Name Then
        Throw New ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType(WebPart).Name}. Was {currentElement.Name}.")
      End If

      ' Every attribute is read without the empty-value fallbacks that WebMenuItem.FromXml uses.
      ' Corner is read as an integer and converted to CornerType, so a stored 2 becomes
      ' RightBottom.
      Return New WebPart(provider) With {
        .WebPartId = GetInteger(currentElement, "webPartId"),
        .Type = GetString(currentElement, "type"),
        .WebSiteId = GetInteger(currentElement, "webSiteId"),
        .ZoneName = GetString(currentElement, "zoneName"),
        .Properties = GetString(currentElement, "properties"),
        .Index = GetInteger(currentElement, "index"),
        .ParentWebPartId = GetInteger(currentElement, "parentWebPartId"),
        .Published = GetBoolean(currentElement, "published"),
        .IsFixed = GetBoolean(currentElement, "isFixed"),
        .X = GetInteger(currentElement, "x"),
        .Y = GetInteger(currentElement, "y"),
        .Corner = GetInteger(currentElement, "corner"),
        .Created = GetDate(currentElement, "created"),
        .CreatedBy = GetInteger(currentElement, "createdBy"),
        .LastEdited = GetDate(currentElement, "lastEdited"),
        .LastEditedBy = GetInteger(currentElement, "lastEditedBy"),
        .LastPublished = GetDate(currentElement, "lastPublished"),
        .LastPublishedBy = GetInteger(currentElement, "lastPublishedBy"),
        .WebPartDesignId = GetInteger(currentElement, "webPartDesignId"),
        .WebPartContentTemplateId = GetInteger(currentElement, "webPartContentTemplateId"),
        .WebPartContentHeaderId = GetInteger(currentElement, "webPartContentHeaderId"),
        .WebMenuDesignId = GetInteger(currentElement, "webMenuDesignId"),
        .SecondaryWebPartDesignId = GetInteger(currentElement, "secondaryWebPartDesignId"),
        .SecondaryWebPartContentHeaderId = GetInteger(currentElement, "secondaryWebPartContentHeaderId"),
        .SecondaryWebPartContentTemplateId = GetInteger(currentElement, "secondaryWebPartContentTemplateId"),
        .MarginTop = GetInteger(currentElement, "marginTop"),
        .MarginRight = GetInteger(currentElement, "marginRight"),
        .MarginBottom = GetInteger(currentElement, "marginBottom"),
        .MarginLeft = GetInteger(currentElement, "marginLeft")
      }
    End Function

    ''' <summary>
    ''' An id of 0 returns Nothing before even the provider is checked. A negative id throws
    ''' ArgumentOutOfRangeException, and only positive ids reach the provider.
    ''' </summary>
    Public Shared Function LoadById(provider As Provider, WebPartId As Integer) As WebPart
      If WebPartId = 0 Then
        Return Nothing
      End If

      If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
      If WebPartId <= 0 Then Throw New ArgumentOutOfRangeException(NameOf(WebPartId), WebPartId, "The parameter have a value above 0")

      Return provider.WebPart.LoadById(WebPartId)
    End Function

    ''' <summary>
    ''' Like the other shared wrappers below, this checks only that the provider is present and
    ''' passes its arguments through unchanged, with no range checks.
    ''' </summary>
    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of WebPart)
      If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

      Return provider.WebPart.LoadAll()
    End Function

    ''' <summary>
    ''' The published flag is passed to the provider along with the zone and site, so callers choose
    ''' between published and unpublished parts.
    ''' </summary>
    Public Shared Function LoadByZoneName(provider As Provider, zoneName As String, webSiteId As Integer, published As Boolean) As GartaNiaObjectList(Of WebPart)
      If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

      Return provider.WebPart.LoadByZoneName(zoneName, webSiteId, published)
    End Function

    Public Shared Function LoadByWebSiteId(provider As Provider, webSiteId As Integer, published As Boolean) As GartaNiaObjectList(Of WebPart)
      If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

      Return provider.WebPart.LoadByWebSiteId(webSiteId, published)
    End Function

    Public Shared Function LoadByParentId(provider As Provider, parentId As Integer) As GartaNiaObjectList(Of WebPart)
      If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

      Return provider.WebPart.LoadByParentId(parentId)
    End Function

    ''' <summary>
    ''' Deletes by id alone and leaves any WebPart instance holding that id unchanged; the instance
    ''' Delete below also resets its own WebPartId.
    ''' </summary>
    Public Shared Sub Delete(provider As Provider, WebPartId As Integer)
      If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

      provider.WebPart.Delete(WebPartId)
    End Sub

    ''' <summary>
    ''' Uses the part's own Provider, then sets WebPartId to 0 so the instance reads as unsaved
    ''' afterwards.
    ''' </summary>
    Public Sub Delete()
      Provider.WebPart.Delete(WebPartId)
      WebPartId = 0
    End Sub

    Public Shared Function Save(provider As Provider, WebPart As WebPart) As Integer
      If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

      Return provider.WebPart.Save(WebPart)
    End Function

    ''' <summary>
    ''' Overwrites WebPartId with the id the provider's Save returns, so the instance keeps the id
    ''' the store reports.
    ''' </summary>
    Public Sub Save()
      WebPartId = Provider.WebPart.Save(Me)
    End Sub

    Public Sub SavePublishedWebPartProperties()
      Provider.WebPart.SavePublishedWebPartProperties(Me)
    End Sub


    Public Shared Sub SaveWebPartsPosition(provider As Provider, webPartsData As String)
      If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

      provider.WebPart.SaveWebPartsPosition(webPartsData)
    End Sub

    Public Shared Sub BringToFront(provider As Provider, webPartId As Integer)
      If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

      provider.WebPart.BringToFront(webPartId)
    End Sub

    Public Shared Sub SendToBack(provider As Provider, webPartId As Integer)
      If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

      provider.WebPart.SendToBack(webPartId)
    End Sub

    Public Shared Sub CopyWebPartsFromPageToPage(provider As Provider, fromWebSiteId As Integer, toWebSiteId As Integer, userId As Integer)
      If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

      provider.WebPart.CopyWebPartsFromPageToPage(fromWebSiteId, toWebSiteId, userId)
    End Sub

    ''' <summary>
    ''' Requires a page of type Page or Space and throws for any other type. Only unpublished parts
    ''' of types DocumentListWebPart and PictureSliderWebPart are rewritten. In each one, a
    ''' non-empty ParentNodePath is resolved to a folder under the page's FileId, ParentId and
    ''' ParentType are set, the path is cleared, and the part is saved.
    ''' </summary>
    Public Shared Sub InitializeTemplateWebPartsOnNewPage(provider As Provider, webSite As WebSite)
      If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

      Dim TypeOfSoftware As License.License.TypeCorrectLicenseKey = License.License.TypeCorrectLicenseKey.Unknown
      Dim Msg As String = String.Empty
      License.License.GetLicense(provider, TypeOfSoftware, Msg)

      If webSite.Type <> WebSiteType.Page AndAlso webSite.Type <> WebSiteType.Space Then
        Throw New Exception("Not a normal page")
      End If

      Dim webParts = WebPart.LoadByWebSiteId(provider, webSite.WebSiteId, False)

      For Each part As WebPart In webParts.Where(Function(w) w.Type = "DocumentListWebPart" OrElse w.Type = "PictureSliderWebPart")
        Try
          Dim propertiesAsXml As New XmlDocument
          propertiesAsXml.LoadXml(part.Properties)
          Dim nodeParentNodePathText = propertiesAsXml.SelectSingleNode("/xml/properties/ParentNodePath/text()")
          ' Parts with no path or an empty path are left alone; clearing the path after conversion
          ' means a second run skips parts that were already converted.
          If nodeParentNodePathText Is Nothing OrElse String.IsNullOrEmpty(nodeParentNodePathText.Value) Then Continue For

          ' Trims the path and turns forward slashes into backslashes, so ' images/slides '
          ' becomes 'images\slides' before the folder lookup.
          Dim folderPath = nodeParentNodePathText.Value.Trim().Replace("/"c, "\"c).Replace("\"c, "\"c)
          ' A picture slider looks up a Media folder without a rights check; a document list looks
          ' up a Generic folder with the rights check.
          Dim folderType = If(part.Type = "PictureSliderWebPart", FileFolder.FolderTypes.Media, FileFolder.FolderTypes.Generic)
          Dim checkRights = folderType <> FileFolder.FolderTypes.Media
          Dim folder = FileFolder.GetByParentAndPath(provider, webSite.FileId, NodeType.File, folderPath, folderType, 0, False, checkRights)
          If folder Is Nothing Then Continue For

          ' If the ParentId or ParentType text node is missing, SelectSingleNode yields Nothing
          ' and this line throws; the catch below then leaves that part unsaved and moves on to
          ' the next one.
          propertiesAsXml.SelectSingleNode("/xml/properties/ParentId/text()").Value = folder.Id.ToString()
          propertiesAsXml.SelectSingleNode("/xml/properties/ParentType/text()").Value = 4.ToString()
          nodeParentNodePathText.Value = ""

          part.Properties = propertiesAsXml.OuterXml
          part.Save()
        Catch ex As System.Exception
          ' Do Nothing
        End Try
      Next
    End Sub

    ''' <summary>
    ''' True when the part belongs to this page itself, or when this page is not a master page and
    ''' uses the part's page as its master. For example, a part with WebSiteId 5 shows on page 9
    ''' whose MasterPageId is 5, but not on a master page whose MasterPageId is 5.
    ''' </summary>
    Public Function IsDisplayedOnPage(webSite As WebSite) As Boolean
      Return webSite.WebSiteId = Me.WebSiteId OrElse (webSite.Type <> WebSiteType.MasterPage AndAlso webSite.MasterPageId = Me.WebSiteId)
    End Function

    ''' <summary>
    ''' Numbered clockwise starting at the top left; FromXml converts the stored integer back to one
    ''' of these members.
    ''' </summary>
    Public Enum CornerType
      LeftTop = 0
      RightTop = 1
      RightBottom = 2
      LeftBottom = 3
    End Enum

  End Class
End Namespace
