Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService.Web

    ''' <summary>
    ''' WebService Provider for WebProjectSpaceTemplate.
    ''' </summary>
    Public Class WebProjectSpaceTemplate
        Inherits Model.Providers.Web.WebProjectSpaceTemplate

#Region " Constructors "

        ''' <summary>
        ''' Constructor.
        ''' </summary>
        ''' <param name="provider">The WebService Provider.</param>
        Public Sub New(provider As Provider)
            ' The provider is stored by the base class and cast back by WebServiceProvider.
            MyBase.New(provider)
        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' The constructor only accepts this provider type, so the cast holds while the base keeps
        ''' the instance it was given. Any other type raises InvalidCastException.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider As Provider
            Get
                Return DirectCast(Provider, Provider)
            End Get
        End Property

#End Region

#Region " Methods "

        ''' <summary>
        ''' Loads web project space template by id.
        ''' </summary>
        ''' <param name="webProjectSpaceTemplateId">The web project space template id.</param>
        ''' <returns>A web project space template.</returns>
        Public Overrides Function LoadById(webProjectSpaceTemplateId As Integer) As Model.Web.WebProjectSpaceTemplate

            ' New Request without parentheses builds the same empty request as New Request() in
            ' the other providers.
            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
            request.Parameters.Add("WebProjectSpaceTemplateId", webProjectSpaceTemplateId)
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadWebProjectSpaceTemplateById, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Web.WebProjectSpaceTemplate.FromXml(Provider, response.ToXmlElement())
            End If

        End Function

        ''' <summary>
        ''' Loads web project space template by compond url.
        ''' </summary>
        ''' <param name="compoundUrl">The Web Project Space Template compoud url.</param>
        ''' <returns>A Web Project Space Template.</returns>
        Public Overrides Function LoadByCompoundUrl(compoundUrl As String) As Model.Web.WebProjectSpaceTemplate

            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
            ' The compound url is sent exactly as given, with no normalising on this side.
            request.Parameters.Add("CompoundUrl", compoundUrl)
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadWebProjectSpaceTemplateByCompoundUrl, request)

            ' A null reply returns Nothing, so callers must check before using the template.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Web.WebProjectSpaceTemplate.FromXml(Provider, response.ToXmlElement())
            End If

        End Function

        ''' <summary>
        ''' Loads web project space template by page template references.
        ''' </summary>
        ''' <param name="pageTemplateId">The page template id.</param>
        ''' <returns>A list of web project space template.</returns>
        Public Overrides Function LoadByPageTemplateId(pageTemplateId As Integer) As Model.GartaNiaObjectList(Of Model.Web.WebProjectSpaceTemplate)

            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
            request.Parameters.Add("PageTemplateId", pageTemplateId)
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadWebProjectSpaceTemplateByPageTemplateId, request)

            ' A null reply gives Nothing rather than an empty list.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Web.WebProjectSpaceTemplate).FromXmlString(Provider.WebProjectSpaceTemplate, response.ToString())
            End If

        End Function

        ''' <summary>
        ''' Loads all web project space templates.
        ''' </summary>
        ''' <param name="loadChildItems">Load child items or not.</param>
        ''' <returns>A list of web project space templates.</returns>
        Public Overrides Function LoadAll(Optional loadChildItems As Boolean = False) As Model.GartaNiaObjectList(Of Model.Web.WebProjectSpaceTemplate)

            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
            ' The flag is always sent, so a call that omits it sends False. Optional defaults in
            ' VB are fixed into each calling site when it is compiled, so changing the default
            ' also needs callers rebuilt.
            request.Parameters.Add("LoadChildItems", loadChildItems)
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadAllWebProjectSpaceTemplates, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Web.WebProjectSpaceTemplate).FromXmlString(Provider.WebProjectSpaceTemplate, response.ToString())
            End If

        End Function

        ''' <summary>
        ''' Deletes a web project space template by id.
        ''' </summary>
        ''' <param name="webProjectSpaceTemplateId">The web project space template id.</param>
        Public Overrides Sub Delete(webProjectSpaceTemplateId As Integer)

            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
            request.Parameters.Add("WebProjectSpaceTemplateId", webProjectSpaceTemplateId)
            WebServiceProvider.Execute(Job.DeleteWebProjectSpaceTemplate, request)

        End Sub

        ''' <summary>
        ''' Saves a WebProjectSpaceTemplate.
        ''' </summary>
        ''' <param name="webProjectSpaceTemplate">The WebProjectSpaceTemplate to save.</param>
        ''' <returns>A id of the saved WebProjectSpaceTemplate.</returns>
        Public Overrides Function Save(webProjectSpaceTemplate As Model.Web.WebProjectSpaceTemplate) As Integer

            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
            request.Parameters.Add("WebProjectSpaceTemplate", webProjectSpaceTemplate.ToXmlString())
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.SaveWebProjectSpaceTemplate, request)

            ' CType turns the reply text into the id, so "40" gives 40. Non-numeric text raises
            ' InvalidCastException.
            Return CType(response.ToString(), Integer)

        End Function

        ''' <summary>
        ''' Despite the name, this returns a list: it sends the id to the child-items job and parses
        ''' the reply as a list of templates.
        ''' </summary>
        Public Overrides Function LoadWebProjectSpaceTemplateById(webProjectSpaceTemplateId As Integer) As Model.GartaNiaObjectList(Of Model.Web.WebProjectSpaceTemplate)

            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
            request.Parameters.Add("WebProjectSpaceTemplateId", webProjectSpaceTemplateId)
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadWebProjectSpaceTemplateChildItemsById, request)

            ' A null reply gives Nothing rather than an empty list.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Web.WebProjectSpaceTemplate).FromXmlString(Provider.WebProjectSpaceTemplate, response.ToString())
            End If

        End Function

        ''' <summary>
        ''' Check if page template url is exist or not.
        ''' </summary>
        ''' <param name="webProjectSpaceTemplateId">The page template id.</param>
        ''' <param name="url">The url to check.</param>
        ''' <param name="parentId">The parent page template id.</param>
        ''' <returns>True or false.</returns>
        Public Overrides Function CheckUrl(webProjectSpaceTemplateId As Integer, url As String, parentId As Integer) As Boolean

            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
            request.Parameters.Add("WebProjectSpaceTemplateId", webProjectSpaceTemplateId)
            ' The parent id goes with the url, and both keys are lower case ("parentId", "url").
            request.Parameters.Add("parentId", parentId)
            request.Parameters.Add("url", url)
            ' The url check is carried out through the CheckWebProjectSpaceTemplateName job.
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.CheckWebProjectSpaceTemplateName, request)

            If response.ServerReturnedNull Then
                ' A null reply yields False, the same result as a negative answer.
                Return False
            Else
                ' CType reads "True" or "False" in any casing, or a number where "0" gives False.
                ' Other text raises InvalidCastException.
                Return CType(response.ToString(), Boolean)
            End If

        End Function

#End Region

    End Class

End Namespace
