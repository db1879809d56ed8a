' Sends operations on popular web-site themes to a remote service. Each method builds a
' Provider.Request, runs the matching Job through WebServiceProvider, and turns the reply into a
' model object, a list or an id. A server null is handed back as Nothing for loads.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.WebService

Namespace Model.Providers.WebService.Web

    Public Class WebSiteThemePopular
        Inherits Providers.Web.WebSiteThemePopular

        Public Sub New(ByVal provider As WebService.Provider)

            MyBase.New(provider) ' Can't use WebServiceProvider as this code will not compile
        End Sub

        ''' <summary>
        ''' Returns the inherited Provider as the web-service type, giving the methods access to
        ''' Execute.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider As WebService.Provider
            Get
                Return Provider
            End Get
        End Property

        Public Overrides Function LoadById(webSiteThemePopularId As Integer) As Model.Web.WebSiteThemePopular
            Dim request As New Provider.Request
            request.Parameters.Add("webSiteThemePopularId", webSiteThemePopularId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteThemePopularLoad, request)
            ' A null reply means no matching record and is returned as Nothing.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' A non-null reply is rebuilt from XML into an object bound to this provider.
                Dim webSiteThemePopular As Model.Web.WebSiteThemePopular = Model.Web.WebSiteThemePopular.FromXml(Provider, response.ToXmlElement)
                Return webSiteThemePopular
            End If
        End Function

        Public Overrides Function LoadAll() As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Web.WebSiteThemePopular)
            Dim request As New Provider.Request
            ' The request carries no parameters; the Job alone selects the load-all operation.
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteThemePopularLoadAll, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' FromXmlString is given the provider's WebSiteThemePopular member and the raw
                ' reply text to build the list.
                Return GartaNiaObjectList(Of Model.Web.WebSiteThemePopular).FromXmlString(Provider.WebSiteThemePopular, response.ToString)
            End If
        End Function

        Public Overrides Sub Delete(webSiteThemePopularId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("webSiteThemePopularId", webSiteThemePopularId)
            WebServiceProvider.Execute(Job.WebSiteThemePopularDelete, request)
        End Sub

        Public Overrides Function Save(webSiteThemePopular As Fundamentals.Model.Web.WebSiteThemePopular) As Integer

            Dim request As New Provider.Request
            ' The whole object is serialised to XML and sent as one parameter.
            request.Parameters.Add("webSiteThemePopular", webSiteThemePopular.ToXmlString)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteThemePopularSave, request)
            ' The reply is parsed with CInt, for example "5" returns 5; non-numeric text raises
            ' InvalidCastException.
            Return CInt(response.ToString)
        End Function

    End Class

End Namespace
