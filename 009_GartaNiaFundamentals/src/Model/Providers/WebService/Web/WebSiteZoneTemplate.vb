' Forwards zone-template operations for web sites to a remote service. Each method packs its
' arguments into a Provider.Request, runs the Job for that operation through WebServiceProvider,
' and converts the reply. XML becomes a template or a list, text becomes an Integer id or a
' Boolean, and a server null on a load becomes Nothing.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.WebService

Namespace Model.Providers.WebService.Web

    Public Class WebSiteZoneTemplate
        Inherits Providers.Web.WebSiteZoneTemplate

        Public Sub New(ByVal provider As WebService.Provider)

            MyBase.New(provider) ' Can't use WebServiceProvider as this code will not compile
        End Sub

        ''' <summary>
        ''' Returns the inherited Provider typed as the web-service provider so Execute can be
        ''' called.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider As WebService.Provider
            Get
                Return Provider
            End Get
        End Property

        Public Overrides Function LoadById(webSiteZoneTemplateId As Integer) As Model.Web.WebSiteZoneTemplate
            Dim request As New Provider.Request
            request.Parameters.Add("webSiteZoneTemplateId", webSiteZoneTemplateId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteZoneTemplateLoad, request)
            ' A null reply is returned as Nothing rather than as an empty template.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' The XML element is rebuilt into a template bound to this provider.
                Dim webSiteZoneTemplate As Model.Web.WebSiteZoneTemplate = Model.Web.WebSiteZoneTemplate.FromXml(Provider, response.ToXmlElement)
                Return webSiteZoneTemplate
            End If
        End Function

        Public Overrides Function LoadAll() As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Web.WebSiteZoneTemplate)
            Dim request As New Provider.Request
            ' The request has no parameters; the whole set comes back as one XML string.
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteZoneTemplateLoadAll, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' FromXmlString is given the provider's WebSiteZoneTemplate member and the reply
                ' text to build the list.
                Return GartaNiaObjectList(Of Model.Web.WebSiteZoneTemplate).FromXmlString(Provider.WebSiteZoneTemplate, response.ToString)
            End If
        End Function

        Public Overrides Sub Delete(webSiteZoneTemplateId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("webSiteZoneTemplateId", webSiteZoneTemplateId)
            WebServiceProvider.Execute(Job.WebSiteZoneTemplateDelete, request)
        End Sub

        Public Overrides Function Save(webSiteZoneTemplate As Fundamentals.Model.Web.WebSiteZoneTemplate) As Integer

            Dim request As New Provider.Request
            ' The template is serialised whole with ToXmlString into one parameter.
            request.Parameters.Add("webSiteZoneTemplate", webSiteZoneTemplate.ToXmlString)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteZoneTemplateSave, request)
            ' The reply is parsed with CInt, so "9" returns 9 and non-numeric text raises
            ' InvalidCastException.
            Return CInt(response.ToString)
        End Function

        ''' <summary>
        ''' Sends the id with the name so the service can check the name against other templates.
        ''' </summary>
        Public Overrides Function CheckName(webSiteZoneTemplateId As Integer, name As String) As Boolean

            Dim request As New Provider.Request
            request.Parameters.Add("webSiteZoneTemplateId", webSiteZoneTemplateId)
            request.Parameters.Add("name", name)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteZoneTemplateCheckName, request)
            ' There is no null check here: the reply goes straight to CBool, so "True" gives True
            ' and other non-Boolean text raises InvalidCastException.
            Return CBool(response.ToString)
        End Function
    End Class

End Namespace
