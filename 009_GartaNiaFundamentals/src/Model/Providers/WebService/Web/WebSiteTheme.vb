' Runs theme name checks, loads, saves and deletes against the remote service, using the same
' request, execute and parse path as the other web-service providers here. CheckName maps the
' answer to a Boolean, LoadById to one theme, LoadAll and LoadByWebSiteThemeFontFamilyId to lists,
' and Save to the Integer the server returns. A null server answer yields False or Nothing, except
' in Save, where the text goes straight to CInt.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Fundamentals.Model.Web

Namespace Model.Providers.WebService.Web
    Public Class WebSiteTheme
        Inherits Providers.Web.WebSiteTheme

        Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Casts the base provider for Execute; CType throws InvalidCastException if Me.Provider is
        ''' not the web-service Provider.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider As Provider
            Get
                Return CType(Me.Provider, Provider)
            End Get
        End Property

        ''' <summary>
        ''' Sends the theme id with the candidate name. A null answer counts as False; otherwise
        ''' CBool parses the text, and text that is neither a Boolean word nor a number throws
        ''' InvalidCastException.
        ''' </summary>
        Public Overrides Function CheckName(id As Integer, name As String) As Boolean
            Dim request As New Provider.Request
            request.Parameters.Add("id", id)
            request.Parameters.Add("name", name)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteThemeCheckName, request)
            If response.ServerReturnedNull Then Return False
            Return CBool(response.ToString)
        End Function

        Public Overrides Function LoadById(webSiteThemeId As Integer) As Model.Web.WebSiteTheme
            Dim request As New Provider.Request
            request.Parameters.Add("webSiteThemeId", webSiteThemeId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteThemeLoadById, request)
            If response.ServerReturnedNull Then Return Nothing
            Return Model.Web.WebSiteTheme.FromXml(Me.Provider, response.ToXmlElement)
        End Function

        ''' <summary>
        ''' The Request has no parameters; a null answer gives Nothing rather than an empty list.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Web.WebSiteTheme)
            Dim request As New Provider.Request
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteThemeLoadAll, request)
            If response.ServerReturnedNull Then Return Nothing
            Return GartaNiaObjectList(Of Model.Web.WebSiteTheme).FromXmlString(Me.Provider.WebSiteTheme, response.ToString)
        End Function

        ''' <summary>
        ''' Parsed with FromXmlString and Me.Provider.WebSiteTheme, like LoadAll, and Nothing on a
        ''' null answer.
        ''' </summary>
        Public Overrides Function LoadByWebSiteThemeFontFamilyId(webSiteThemeFontFamilyId As Integer) As GartaNiaObjectList(Of Model.Web.WebSiteTheme)
            Dim request As New Provider.Request
            request.Parameters.Add("webSiteThemeFontFamilyId", webSiteThemeFontFamilyId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteThemeLoadByWebSiteThemeFontFamilyId, request)
            If response.ServerReturnedNull Then Return Nothing
            Return GartaNiaObjectList(Of Model.Web.WebSiteTheme).FromXmlString(Me.Provider.WebSiteTheme, response.ToString)
        End Function

        ''' <summary>
        ''' The Response is discarded, so a failure reaches the caller only as an exception from
        ''' Execute.
        ''' </summary>
        Public Overrides Sub Delete(webSiteThemeId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("webSiteThemeId", webSiteThemeId)
            WebServiceProvider.Execute(Job.WebSiteThemeDelete, request)
        End Sub

        Public Overrides Function Save(webSiteTheme As Model.Web.WebSiteTheme) As Integer
            Dim request As New Provider.Request
            request.Parameters.Add("webSiteTheme", webSiteTheme.ToXmlString)
            ' No null check: the response text goes straight to CInt, and non-numeric text throws
            ' InvalidCastException.
            Return CInt(WebServiceProvider.Execute(Job.WebSiteThemeSave, request).ToString)
        End Function

    End Class
End Namespace
