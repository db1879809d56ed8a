Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService.Web

    ''' <summary>
    ''' WebService Provider for WebPart.
    ''' </summary>
    Public Class WebPart
        Inherits Model.Providers.Web.WebPart

#Region " Constructors "

        ''' <summary>
        ''' Constructor.
        ''' </summary>
        ''' <param name="provider">The WebService Provider.</param>
        Public Sub New(provider As Provider)
            ' The provider is handed to the base class, which keeps it as Provider;
            ' WebServiceProvider below casts it back to this type.
            MyBase.New(provider)
        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' Typed access to the provider that runs the jobs. The constructor only accepts this
        ''' provider type, so the cast holds while the base keeps the instance it was given. Any
        ''' other type would raise InvalidCastException.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider As Provider
            Get
                Return DirectCast(Provider, Provider)
            End Get
        End Property

#End Region

#Region " Methods "


        ''' <summary>
        ''' Loads a web part by id.
        ''' </summary>
        ''' <param name="WebPartId">The web part id.</param>
        ''' <returns>A web part object.</returns>
        Public Overrides Function LoadById(WebPartId As Integer) As Model.Web.WebPart

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("WebPartId", WebPartId)
            ' Nothing here catches errors, so any exception thrown by Execute reaches the caller.
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadWebPartById, request)

            ' When the server sends back null, callers get Nothing instead of a web part and must
            ' check for it.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' A single object is read from the reply as an XML element, while the list loaders
                ' below parse the reply text.
                Return Model.Web.WebPart.FromXml(Provider, response.ToXmlElement())
            End If

        End Function

        ''' <summary>
        ''' Loads all web parts.
        ''' </summary>
        ''' <returns>A list of web parts.</returns>
        Public Overrides Function LoadAll() As Model.GartaNiaObjectList(Of Model.Web.WebPart)

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadAllWebParts, request)

            ' A null reply gives Nothing, not an empty list, so callers must test for Nothing
            ' before looping.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Web.WebPart).FromXmlString(Provider.WebPart, response.ToString())
            End If

        End Function

        ''' <summary>
        ''' Loads all web parts by web site id.
        ''' </summary>
        ''' <param name="webSiteId">The web site id.</param>
        ''' <param name="published">Only load published or all.</param>
        ''' <returns>A list of web parts.</returns>
        Public Overrides Function LoadByWebSiteId(webSiteId As Integer, published As Boolean) As Model.GartaNiaObjectList(Of Model.Web.WebPart)

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("WebSiteId", webSiteId)
            ' Per the doc comment, True loads only published web parts and False loads all of
            ' them, not only unpublished ones.
            request.Parameters.Add("Published", published)
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadAllWebPartsByWebSiteId, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Web.WebPart).FromXmlString(Provider.WebPart, response.ToString())
            End If

        End Function

        ''' <summary>
        ''' Load all web parts by parent id.
        ''' </summary>
        ''' <param name="parentId">The parent id.</param>
        ''' <returns>A list of web parts.</returns>
        Public Overrides Function LoadByParentId(parentId As Integer) As Model.GartaNiaObjectList(Of Model.Web.WebPart)

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("ParentId", parentId)
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadAllWebPartsByParentId, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Web.WebPart).FromXmlString(Provider.WebPart, response.ToString())
            End If

        End Function

        ''' <summary>
        ''' Loads all web parts by zone name.
        ''' </summary>
        ''' <param name="zoneName">The zone name.</param>
        ''' <param name="webSiteId">The web site id.</param>
        ''' <param name="published">Only load published or all.</param>
        ''' <returns>A list of web parts.</returns>
        Public Overrides Function LoadByZoneName(zoneName As String, webSiteId As Integer, published As Boolean) As Model.GartaNiaObjectList(Of Model.Web.WebPart)

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("ZoneName", zoneName)
            request.Parameters.Add("Published", published)
            request.Parameters.Add("WebSiteId", webSiteId)
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadAllWebPartsByZoneName, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Web.WebPart).FromXmlString(Provider.WebPart, response.ToString())
            End If

        End Function

        ''' <summary>
        ''' Deletes a web part by id.
        ''' </summary>
        ''' <param name="WebPartId">The web part id.</param>
        Public Overrides Sub Delete(WebPartId As Integer)

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("WebPartId", WebPartId)
            ' The reply is ignored; this method returns nothing whatever the service sends back.
            WebServiceProvider.Execute(Job.DeleteWebPart, request)

        End Sub

        ''' <summary>
        ''' Saves a web part.
        ''' </summary>
        ''' <param name="WebPart">The web part.</param>
        ''' <returns>The web part id.</returns>
        Public Overrides Function Save(WebPart As Model.Web.WebPart) As Integer

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            ' The whole web part travels as its XML string, so any field the XML form leaves out
            ' is not saved.
            request.Parameters.Add("WebPart", WebPart.ToXmlString())
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.SaveWebPart, request)

            ' The reply text is converted with CType, so "17" gives 17. Text that is not a number
            ' raises InvalidCastException.
            Return CType(response.ToString(), Integer)

        End Function

        ''' <summary>
        ''' Save published web part properties.
        ''' </summary>
        ''' <param name="WebPart">The web part.</param>
        Public Overrides Sub SavePublishedWebPartProperties(WebPart As Model.Web.WebPart)

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("WebPart", WebPart.ToXmlString())
            WebServiceProvider.Execute(Job.SavePublishedWebPartProperties, request)

        End Sub

        ''' <summary>
        ''' Saves the web part positions.
        ''' </summary>
        ''' <param name="WebPartsData">The web part position data.</param>
        Public Overrides Sub SaveWebPartsPosition(WebPartsData As String)

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            ' WebPartsData is passed through unchanged, so its format must be the one the
            ' SaveWebPartsPosition job reads.
            request.Parameters.Add("WebPartsData", WebPartsData)
            WebServiceProvider.Execute(Job.SaveWebPartsPosition, request)

        End Sub

        ''' <summary>
        ''' Brings a web part to front.
        ''' </summary>
        ''' <param name="webPartId">The web part id.</param>
        Public Overrides Sub BringToFront(webPartId As Integer)

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("WebPartId", webPartId)
            ' Only the id is sent; no stacking value is computed on this side.
            WebServiceProvider.Execute(Job.BringWebPartToFront, request)

        End Sub

        ''' <summary>
        ''' Copy web parts from a page to a page.
        ''' </summary>
        ''' <param name="fromWebSiteId">The web site id copy from.</param>
        ''' <param name="toWebSiteId">The web site id copy to.</param>
        ''' <param name="userId">The user id.</param>
        Public Overrides Sub CopyWebPartsFromPageToPage(fromWebSiteId As Integer, toWebSiteId As Integer, userId As Integer)

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            ' The doc comment says pages, but these ids are sent as web site ids to the
            ' web-site-to-web-site copy job.
            request.Parameters.Add("FromWebSiteId", fromWebSiteId)
            request.Parameters.Add("ToWebSiteId", toWebSiteId)
            request.Parameters.Add("UserId", userId)
            WebServiceProvider.Execute(Job.CopyWebPartsFromWebSiteToWebSite, request)

        End Sub

        ''' <summary>
        ''' Sends a web part to back.
        ''' </summary>
        ''' <param name="webPartId">The web part id.</param>
        Public Overrides Sub SendToBack(webPartId As Integer)

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("WebPartId", webPartId)
            ' As with BringToFront, only the id is sent and the reply is ignored.
            WebServiceProvider.Execute(Job.SendWebPartToBack, request)

        End Sub

#End Region

    End Class

End Namespace
