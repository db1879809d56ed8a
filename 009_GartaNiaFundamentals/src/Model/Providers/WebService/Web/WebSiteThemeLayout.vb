' Forwards theme-layout operations for web sites to a remote service. Every method fills a
' Provider.Request with named values, runs the Job for that operation through WebServiceProvider,
' and maps the Response back. Text becomes Boolean or Integer, and XML becomes one layout via
' FromXml or a list via FromXmlString. A server null becomes Nothing, or False where a Boolean is
' returned.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.WebService

Namespace Model.Providers.WebService.Web

    Public Class WebSiteThemeLayout
        Inherits Providers.Web.WebSiteThemeLayout

        Public Sub New(ByVal provider As WebService.Provider)

            MyBase.New(provider) ' Can't use WebServiceProvider as this code will not compile
        End Sub

        ''' <summary>
        ''' Exposes the inherited Provider as the web-service type so each method can call Execute.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider As WebService.Provider
            Get
                Return Provider
            End Get
        End Property

        Public Overrides Function CheckName(id As Integer, name As String) As Boolean

            Dim request As New Provider.Request
            request.Parameters.Add("id", id)
            request.Parameters.Add("name", name)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteThemeLayoutCheckName, request)
            If response.ServerReturnedNull Then
                ' The function returns Boolean, so this Nothing converts to False and a null reply
                ' reads as a failed check.
                Return Nothing
            Else
                ' CType parses the reply text: "True" gives True, "False" gives False, and other
                ' text raises InvalidCastException.
                Return CType(response.ToString(), Boolean)
            End If
        End Function

        Public Overrides Function LoadById(webSiteThemeLayoutId As Integer) As Model.Web.WebSiteThemeLayout

            Dim request As New Provider.Request
            request.Parameters.Add("webSiteThemeLayoutId", webSiteThemeLayoutId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteThemeLayoutLoad, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' The XML element is rebuilt into a layout bound to this provider; a null reply
                ' above yields Nothing instead.
                Dim webSiteThemeLayout As Model.Web.WebSiteThemeLayout = Model.Web.WebSiteThemeLayout.FromXml(Provider, response.ToXmlElement)
                Return webSiteThemeLayout
            End If
        End Function

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Web.WebSiteThemeLayout)

            Dim request As New Provider.Request
            ' No parameters are sent; the reply is the full set as one XML string.
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteThemeLayoutLoadAll, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' FromXmlString is given the provider's WebSiteThemeLayout member together with
                ' the reply text.
                Return GartaNiaObjectList(Of Model.Web.WebSiteThemeLayout).FromXmlString(Provider.WebSiteThemeLayout, response.ToString)
            End If
        End Function

        Public Overrides Sub Delete(webSiteThemeLayoutId As Integer)

            Dim request As New Provider.Request
            request.Parameters.Add("webSiteThemeLayoutId", webSiteThemeLayoutId)
            WebServiceProvider.Execute(Job.WebSiteThemeLayoutDelete, request)
        End Sub

        Public Overrides Function Save(webSiteThemeLayout As Model.Web.WebSiteThemeLayout) As Integer

            Dim request As New Provider.Request
            request.Parameters.Add("webSiteThemeLayout", webSiteThemeLayout.ToXmlString)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteThemeLayoutSave, request)
            ' There is no null check here; the reply text is parsed with CInt, so "12" returns 12
            ' and non-numeric text raises InvalidCastException.
            Return CInt(response.ToString)
        End Function

    End Class

End Namespace
