' Implements the base Providers.Web.WebSite operations by forwarding each call to a remote
' service. Every method follows the same path: it fills a new Provider.Request with named
' parameters, passes it with a Job value to WebServiceProvider.Execute, and turns the
' Provider.Response into a result. Single records are rebuilt with Model.Web.WebSite.FromXml and
' lists with GartaNiaObjectList.FromXmlString; ids and flags come from converting the response
' text with CInt or CBool. The only state is the provider handed to the constructor, which every
' call reaches through WebServiceProvider, so the methods keep nothing between calls and have no
' required call order.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Fundamentals.Model.Web

Namespace Model.Providers.WebService.Web
    ''' <summary>
    ''' Each override keeps the base class signature, so code holding a Providers.Web.WebSite
    ''' reference reaches the remote service through these methods without any change on its side.
    ''' </summary>
    Public Class WebSite
        Inherits Providers.Web.WebSite

        ''' <summary>
        ''' Hands the web-service Provider to the base constructor; the methods below read it back
        ''' through Me.Provider and cast it to this type in WebServiceProvider.
        ''' </summary>
        Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Casts the base Me.Provider to the web-service Provider so Execute can be called. CType
        ''' throws InvalidCastException if Me.Provider is another provider type, and yields Nothing
        ''' if it is Nothing, after which every Execute call here fails with NullReferenceException.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider As Provider
            Get
                Return CType(Me.Provider, Provider)
            End Get
        End Property

        ''' <summary>
        ''' Sends webSiteId under the key "webSiteId" with Job.WebSiteLoadById and returns one site,
        ''' or Nothing on a null answer.
        ''' </summary>
        Public Overrides Function LoadById(webSiteId As Integer) As Model.Web.WebSite
            Dim request As New Provider.Request
            request.Parameters.Add("webSiteId", webSiteId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteLoadById, request)
            ' ServerReturnedNull is tested before ToXmlElement, so a null answer is returned as
            ' Nothing rather than parsed; callers must test the result for Nothing.
            If response.ServerReturnedNull Then Return Nothing
            ' FromXml receives the whole Me.Provider, not its WebSite member as the list loaders
            ' pass, together with the response as an XmlElement.
            Return Model.Web.WebSite.FromXml(Me.Provider, response.ToXmlElement)
        End Function

        ''' <summary>
        ''' Sends all six arguments as separate parameters with Job.WebSiteCreateDraftViaCopy and
        ''' returns the site the server sends back, parsed as in LoadById, or Nothing on a null
        ''' answer.
        ''' </summary>
        Public Overrides Function CreateDraftViaCopy(sourceWebSiteId As Integer, fileId As Integer, url As String, title As String, webSiteType As Model.Web.WebSiteType, parentId As Integer) As Model.Web.WebSite
            Dim request As New Provider.Request
            request.Parameters.Add("sourceWebSiteId", sourceWebSiteId)
            request.Parameters.Add("fileId", fileId)
            request.Parameters.Add("url", url)
            request.Parameters.Add("title", title)
            ' The enum is sent as its underlying Integer, so a WebSiteType member whose value is 2
            ' travels as 2 and not as its name; LoadByWebSiteType converts it the same way.
            request.Parameters.Add("webSiteType", CInt(webSiteType))
            request.Parameters.Add("parentId", parentId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteCreateDraftViaCopy, request)
            If response.ServerReturnedNull Then Return Nothing
            Return Model.Web.WebSite.FromXml(Me.Provider, response.ToXmlElement)
        End Function

        ''' <summary>
        ''' Looks up one site by its url text; url is added exactly as given, with no trimming or
        ''' case change in this method.
        ''' </summary>
        Public Overrides Function LoadByUrl(url As String) As Model.Web.WebSite
            Dim request As New Provider.Request
            request.Parameters.Add("url", url)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteLoadByUrl, request)
            If response.ServerReturnedNull Then Return Nothing
            Return Model.Web.WebSite.FromXml(Me.Provider, response.ToXmlElement)
        End Function

        ''' <summary>
        ''' List loaders like this one parse response.ToString, the raw text, with
        ''' GartaNiaObjectList.FromXmlString instead of going through ToXmlElement, and pass
        ''' Me.Provider.WebSite rather than Me.Provider. A null answer gives Nothing, not an empty
        ''' list, so callers must check before looping.
        ''' </summary>
        Public Overrides Function LoadByWebPartDesignId(webPartDesignId As Integer) As GartaNiaObjectList(Of Model.Web.WebSite)
            Dim request As New Provider.Request
            request.Parameters.Add("webPartDesignId", webPartDesignId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteLoadByWebPartDesignId, request)
            If response.ServerReturnedNull Then Return Nothing
            Return GartaNiaObjectList(Of Model.Web.WebSite).FromXmlString(Me.Provider.WebSite, response.ToString)
        End Function

        ''' <summary>
        ''' Same list pattern as LoadByWebPartDesignId, keyed by "webMenuDesignId".
        ''' </summary>
        Public Overrides Function LoadByWebMenuDesignId(webMenuDesignId As Integer) As GartaNiaObjectList(Of Model.Web.WebSite)
            Dim request As New Provider.Request
            request.Parameters.Add("webMenuDesignId", webMenuDesignId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteLoadByWebMenuDesignId, request)
            If response.ServerReturnedNull Then Return Nothing
            Return GartaNiaObjectList(Of Model.Web.WebSite).FromXmlString(Me.Provider.WebSite, response.ToString)
        End Function

        ''' <summary>
        ''' Same list pattern, keyed by "webSiteZoneTemplateId".
        ''' </summary>
        Public Overrides Function LoadByWebSiteZoneTemplateId(webSiteZoneTemplateId As Integer) As GartaNiaObjectList(Of Model.Web.WebSite)
            Dim request As New Provider.Request
            request.Parameters.Add("webSiteZoneTemplateId", webSiteZoneTemplateId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteLoadByWebSiteZoneTemplateId, request)
            If response.ServerReturnedNull Then Return Nothing
            Return GartaNiaObjectList(Of Model.Web.WebSite).FromXmlString(Me.Provider.WebSite, response.ToString)
        End Function

        ''' <summary>
        ''' Same list pattern, keyed by "webPartContentTemplateId".
        ''' </summary>
        Public Overrides Function LoadByWebPartContentTemplateId(webPartContentTemplateId As Integer) As GartaNiaObjectList(Of Model.Web.WebSite)
            Dim request As New Provider.Request
            request.Parameters.Add("webPartContentTemplateId", webPartContentTemplateId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteLoadByWebPartContentTemplateId, request)
            If response.ServerReturnedNull Then Return Nothing
            Return GartaNiaObjectList(Of Model.Web.WebSite).FromXmlString(Me.Provider.WebSite, response.ToString)
        End Function

        ''' <summary>
        ''' The Request carries no parameters; the Job value alone selects the operation. A null
        ''' answer returns Nothing rather than an empty list.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Web.WebSite)
            Dim request As New Provider.Request
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteLoadAll, request)
            If response.ServerReturnedNull Then Return Nothing
            Return GartaNiaObjectList(Of Model.Web.WebSite).FromXmlString(Me.Provider.WebSite, response.ToString)
        End Function

        ''' <summary>
        ''' The Response from Execute is discarded, so nothing here reports whether a site was
        ''' removed; a failure reaches the caller only as an exception from Execute.
        ''' </summary>
        Public Overrides Sub Delete(webSiteId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("webSiteId", webSiteId)
            WebServiceProvider.Execute(Job.WebSiteDelete, request)
        End Sub

        ''' <summary>
        ''' Sends the site serialized by ToXmlString under the key "webSite" and returns the Integer
        ''' the server answers with.
        ''' </summary>
        Public Overrides Function Save(webSite As Model.Web.WebSite) As Integer
            Dim request As New Provider.Request
            request.Parameters.Add("webSite", webSite.ToXmlString)
            ' There is no ServerReturnedNull check: the response text goes straight to CInt, so a
            ' reply of "42" returns 42, while non-numeric text throws InvalidCastException.
            Return CInt(WebServiceProvider.Execute(Job.WebSiteSave, request).ToString)
        End Function

        ''' <summary>
        ''' Returns the response text as it is, with no null check and no parsing, so the caller
        ''' receives whatever string the Response's ToString yields.
        ''' </summary>
        Public Overrides Function SelectCssById(webSiteId As Integer) As String
            Dim request As New Provider.Request
            request.Parameters.Add("webSiteId", webSiteId)
            Return WebServiceProvider.Execute(Job.WebSiteSelectCssById, request).ToString
        End Function

        ''' <summary>
        ''' Same list pattern, keyed by "webSiteThemeId".
        ''' </summary>
        Public Overrides Function LoadByThemeId(webSiteThemeId As Integer) As GartaNiaObjectList(Of Model.Web.WebSite)
            Dim request As New Provider.Request
            request.Parameters.Add("webSiteThemeId", webSiteThemeId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteLoadByThemeId, request)
            If response.ServerReturnedNull Then Return Nothing
            Return GartaNiaObjectList(Of Model.Web.WebSite).FromXmlString(Me.Provider.WebSite, response.ToString)
        End Function

        ''' <summary>
        ''' Same list pattern, keyed by "webSiteLayoutId".
        ''' </summary>
        Public Overrides Function LoadByLayoutId(webSiteLayoutId As Integer) As GartaNiaObjectList(Of Model.Web.WebSite)
            Dim request As New Provider.Request
            request.Parameters.Add("webSiteLayoutId", webSiteLayoutId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteLoadByLayoutId, request)
            If response.ServerReturnedNull Then Return Nothing
            Return GartaNiaObjectList(Of Model.Web.WebSite).FromXmlString(Me.Provider.WebSite, response.ToString)
        End Function

        ''' <summary>
        ''' Same list pattern, keyed by "masterPageId".
        ''' </summary>
        Public Overrides Function LoadByMasterPageId(masterPageId As Integer) As GartaNiaObjectList(Of Model.Web.WebSite)
            Dim request As New Provider.Request
            request.Parameters.Add("masterPageId", masterPageId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteLoadByMasterPageId, request)
            If response.ServerReturnedNull Then Return Nothing
            Return GartaNiaObjectList(Of Model.Web.WebSite).FromXmlString(Me.Provider.WebSite, response.ToString)
        End Function

        ''' <summary>
        ''' Same list pattern, keyed by "webSiteThemeFontFamilyId".
        ''' </summary>
        Public Overrides Function LoadByWebSiteThemeFontFamilyId(webSiteThemeFontFamilyId As Integer) As GartaNiaObjectList(Of Model.Web.WebSite)
            Dim request As New Provider.Request
            request.Parameters.Add("webSiteThemeFontFamilyId", webSiteThemeFontFamilyId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteLoadByWebSiteThemeFontFamilyId, request)
            If response.ServerReturnedNull Then Return Nothing
            Return GartaNiaObjectList(Of Model.Web.WebSite).FromXmlString(Me.Provider.WebSite, response.ToString)
        End Function

        ''' <summary>
        ''' Filters by site type; the enum goes out through CInt, matching CreateDraftViaCopy.
        ''' </summary>
        Public Overrides Function LoadByWebSiteType(webSiteType As Model.Web.WebSiteType) As GartaNiaObjectList(Of Model.Web.WebSite)
            Dim request As New Provider.Request
            request.Parameters.Add("webSiteType", CInt(webSiteType))
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteLoadByWebSiteType, request)
            If response.ServerReturnedNull Then Return Nothing
            Return GartaNiaObjectList(Of Model.Web.WebSite).FromXmlString(Me.Provider.WebSite, response.ToString)
        End Function

        ''' <summary>
        ''' Takes a single webSiteId yet returns a list, parsed with FromXmlString like the other
        ''' list loaders, or Nothing on a null answer.
        ''' </summary>
        Public Overrides Function LoadSpaceOrSpaceTemplateById(webSiteId As Integer) As GartaNiaObjectList(Of Model.Web.WebSite)
            Dim request As New Provider.Request
            request.Parameters.Add("webSiteId", webSiteId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteLoadSpaceOrSpaceTemplateById, request)
            If response.ServerReturnedNull Then Return Nothing
            Return GartaNiaObjectList(Of Model.Web.WebSite).FromXmlString(Me.Provider.WebSite, response.ToString)
        End Function

        ''' <summary>
        ''' Sends only userId; the selection of permitted sites is not done in this method, which
        ''' just parses the returned list.
        ''' </summary>
        Public Overrides Function LoadWithUserPermission(userId As Integer) As GartaNiaObjectList(Of Model.Web.WebSite)
            Dim request As New Provider.Request
            request.Parameters.Add("userId", userId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteLoadWithUserPermission, request)
            If response.ServerReturnedNull Then Return Nothing
            Return GartaNiaObjectList(Of Model.Web.WebSite).FromXmlString(Me.Provider.WebSite, response.ToString)
        End Function

        ''' <summary>
        ''' Sends userId, the skipHiddenPortals Boolean and groupId as three separate parameters and
        ''' returns the parsed list, or Nothing on a null answer.
        ''' </summary>
        Public Overrides Function LoadProjectSpacesWithUserPermission(userId As Integer, skipHiddenPortals As Boolean, groupId As Integer) As GartaNiaObjectList(Of Model.Web.WebSite)
            Dim request As New Provider.Request
            request.Parameters.Add("userId", userId)
            request.Parameters.Add("skipHiddenPortals", skipHiddenPortals)
            request.Parameters.Add("groupId", groupId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteLoadProjectSpacesWithUserPermission, request)
            If response.ServerReturnedNull Then Return Nothing
            Return GartaNiaObjectList(Of Model.Web.WebSite).FromXmlString(Me.Provider.WebSite, response.ToString)
        End Function

        ''' <summary>
        ''' Unlike the other lookups by a related key, this one returns a single WebSite parsed with
        ''' FromXml, or Nothing on a null answer.
        ''' </summary>
        Public Overrides Function LoadByObjectNubmerAndNodeType(objectNumber As String, nodeType As NodeType) As Model.Web.WebSite
            Dim request As New Provider.Request
            request.Parameters.Add("objectNumber", objectNumber)
            ' nodeType is added as the NodeType enum value itself and is not converted with CInt
            ' as webSiteType is, so its wire form depends on how Request.Parameters handles enums.
            request.Parameters.Add("nodeType", nodeType)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteLoadByMasterPageId, request)
            If response.ServerReturnedNull Then Return Nothing
            Return Model.Web.WebSite.FromXml(Me.Provider, response.ToXmlElement)
        End Function

        ''' <summary>
        ''' Sends webSiteId, parentId and url, then converts the answer with CBool: the text "True"
        ''' gives True, and text that is neither a Boolean word nor a number makes CBool throw
        ''' InvalidCastException.
        ''' </summary>
        Public Overrides Function CheckUrl(webSiteId As Integer, url As String, parentId As Integer) As Boolean
            Dim request As New Provider.Request
            request.Parameters.Add("webSiteId", webSiteId)
            request.Parameters.Add("parentId", parentId)
            request.Parameters.Add("url", url)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteCheckUrl, request)
            ' A null answer is read as False, so callers cannot tell it apart from an explicit
            ' False reply.
            If response.ServerReturnedNull Then Return False
            Return CBool(response.ToString)
        End Function

        ''' <summary>
        ''' CreateDraft, DeleteDraft and PublishDraft each send only webSiteId with their own Job
        ''' and discard the response, so no result reaches the caller.
        ''' </summary>
        Public Overrides Sub CreateDraft(webSiteId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("webSiteId", webSiteId)
            WebServiceProvider.Execute(Job.WebSiteCreateDraft, request)
        End Sub

        Public Overrides Sub DeleteDraft(webSiteId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("webSiteId", webSiteId)
            WebServiceProvider.Execute(Job.WebSiteDeleteDraft, request)
        End Sub

        Public Overrides Sub PublishDraft(webSiteId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("webSiteId", webSiteId)
            WebServiceProvider.Execute(Job.WebSitePublishDraft, request)
        End Sub

        ''' <summary>
        ''' Returns the Integer parsed from the response text with CInt and, as in Save, makes no
        ''' null check; non-numeric text throws InvalidCastException.
        ''' </summary>
        Public Overrides Function CreateProjectSpaceFromTemplate(fileId As Integer, templateId As Integer, title As String, url As String) As Integer
            Dim request As New Provider.Request
            request.Parameters.Add("fileId", fileId)
            request.Parameters.Add("templateId", templateId)
            request.Parameters.Add("title", title)
            request.Parameters.Add("url", url)
            Return CInt(WebServiceProvider.Execute(Job.WebSiteCreateProjectSpaceFromTemplate, request).ToString)
        End Function

        ''' <summary>
        ''' Sends the id under the key "webStyleSheetId" and returns a list parsed like the other
        ''' list loaders, or Nothing on a null answer.
        ''' </summary>
        Public Overrides Function LoadByStyleSheetId(webStyleSheetId As Integer) As GartaNiaObjectList(Of Model.Web.WebSite)
            Dim request As New Provider.Request
            request.Parameters.Add("webStyleSheetId", webStyleSheetId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteLoadByLayoutId, request)
            If response.ServerReturnedNull Then Return Nothing
            Return GartaNiaObjectList(Of Model.Web.WebSite).FromXmlString(Me.Provider.WebSite, response.ToString)
        End Function

    End Class
End Namespace
