' Abstract store for web sites and project spaces, the largest provider contract in this group:
' subclasses implement single lookups, reverse lookups by related object id, permission-filtered
' lists, draft handling, creation from a template, a CSS fetch and the usual save, delete and URL
' check. FromXml only hands the element and Me.Provider to the model class's shared parser.
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Folder
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Web

    Public MustInherit Class WebSite
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.WebSite)

        Public MustOverride Function LoadById(webSiteId As Integer) As GartaNia.Fundamentals.Model.Web.WebSite
        Public MustOverride Function LoadByUrl(url As String) As GartaNia.Fundamentals.Model.Web.WebSite
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebSite)
        ''' <summary>
        ''' These reverse lookups each take the id of one related object (part design, menu design,
        ''' content template, zone template) and return a list of sites.
        ''' </summary>
        Public MustOverride Function LoadByWebPartDesignId(webPartDesignId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebSite)
        Public MustOverride Function LoadByWebMenuDesignId(webMenuDesignId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebSite)
        Public MustOverride Function LoadByWebPartContentTemplateId(webPartContentTemplateId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebSite)
        Public MustOverride Function LoadByWebSiteZoneTemplateId(webSiteZoneTemplateId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebSite)
        Public MustOverride Function Save(webSite As GartaNia.Fundamentals.Model.Web.WebSite) As Integer
        Public MustOverride Sub Delete(webSiteId As Integer)
        Public MustOverride Function CheckUrl(webSiteId As Integer, url As String, parentId As Integer) As Boolean
        ''' <summary>
        ''' SelectCssById returns a raw String instead of a model object, keyed by site id.
        ''' </summary>
        Public MustOverride Function SelectCssById(webSiteId As Integer) As String
        ''' <summary>
        ''' Further reverse lookups by theme, layout, master page and font family ids, each
        ''' returning a list.
        ''' </summary>
        Public MustOverride Function LoadByThemeId(webSiteThemeId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebSite)
        Public MustOverride Function LoadByLayoutId(webSiteLayoutId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebSite)
        Public MustOverride Function LoadByMasterPageId(masterPageId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebSite)
        Public MustOverride Function LoadByWebSiteThemeFontFamilyId(webSiteThemeFontFamilyId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebSite)
        ''' <summary>
        ''' Permission-filtered loads take a user id; the project space variant also receives a
        ''' hidden-portal skip flag and a group id.
        ''' </summary>
        Public MustOverride Function LoadWithUserPermission(userId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebSite)
        Public MustOverride Function LoadProjectSpacesWithUserPermission(userId As Integer, skipHiddenPortals As Boolean, groupId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebSite)
        Public MustOverride Function LoadByWebSiteType(webSiteType As GartaNia.Fundamentals.Model.Web.WebSiteType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebSite)
        ''' <summary>
        ''' Though keyed by one id, this returns a list, so callers must handle zero or several
        ''' entries.
        ''' </summary>
        Public MustOverride Function LoadSpaceOrSpaceTemplateById(webSiteId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebSite)
        ''' <summary>
        ''' CreateDraft, DeleteDraft and PublishDraft take only a site id and return nothing.
        ''' </summary>
        Public MustOverride Sub CreateDraft(webSiteId As Integer)
        ''' <summary>
        ''' CreateDraftViaCopy takes the source site plus the file id, URL, title, site type and
        ''' parent for the copy, and returns a WebSite.
        ''' </summary>
        Public MustOverride Function CreateDraftViaCopy(sourceWebSiteId As Integer, fileId As Integer, url As String, title As String, webSiteType As GartaNia.Fundamentals.Model.Web.WebSiteType, parentId As Integer) As GartaNia.Fundamentals.Model.Web.WebSite
        Public MustOverride Sub DeleteDraft(webSiteId As Integer)
        Public MustOverride Sub PublishDraft(webSiteId As Integer)
        ''' <summary>
        ''' Creation from a template returns an Integer rather than a WebSite, unlike
        ''' CreateDraftViaCopy.
        ''' </summary>
        Public MustOverride Function CreateProjectSpaceFromTemplate(fileId As Integer, templateId As Integer, title As String, url As String) As Integer
        Public MustOverride Function LoadByStyleSheetId(webStyleSheetId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebSite)
        ''' <summary>
        ''' Keyed by an object number String together with a NodeType, and returns a single site.
        ''' </summary>
        Public MustOverride Function LoadByObjectNubmerAndNodeType(objectNumber As String, nodeType As GartaNia.Fundamentals.Enums.NodeType) As GartaNia.Fundamentals.Model.Web.WebSite


        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.WebSite
            Return GartaNia.Fundamentals.Model.Web.WebSite.FromXml(Me.Provider, currentElement)
        End Function
    End Class

End Namespace
