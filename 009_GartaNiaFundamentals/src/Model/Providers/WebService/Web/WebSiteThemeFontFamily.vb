' Handles font families for web-site themes through the remote service: a name check, lookups by
' id, Guid or all records, a save and a delete. Each method builds a Provider.Request, runs it
' with a Job through WebServiceProvider.Execute and converts the Response with CBool, FromXml,
' GartaNiaObjectList.FromXmlString or CInt. A null server answer gives False from CheckName and
' Nothing from the loaders.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Fundamentals.Model.Web

Namespace Model.Providers.WebService.Web
    Public Class WebSiteThemeFontFamily
        Inherits Providers.Web.WebSiteThemeFontFamily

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
        ''' Sends the font family id with the candidate name; a null answer counts as False,
        ''' otherwise CBool parses the text and throws on text that is neither a Boolean word nor a
        ''' number.
        ''' </summary>
        Public Overrides Function CheckName(id As Integer, name As String) As Boolean
            Dim request As New Provider.Request
            request.Parameters.Add("id", id)
            request.Parameters.Add("name", name)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteThemeFontFamilyCheckName, request)
            If response.ServerReturnedNull Then Return False
            Return CBool(response.ToString)
        End Function

        Public Overrides Function LoadById(webSiteThemeFontFamilyId As Integer) As Model.Web.WebSiteThemeFontFamily
            Dim request As New Provider.Request
            request.Parameters.Add("webSiteThemeFontFamilyId", webSiteThemeFontFamilyId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteThemeFontFamilyLoadById, request)
            If response.ServerReturnedNull Then Return Nothing
            Return Model.Web.WebSiteThemeFontFamily.FromXml(Me.Provider, response.ToXmlElement)
        End Function

        ''' <summary>
        ''' Adds the Guid value itself rather than a string form, so its wire form depends on how
        ''' Request.Parameters writes Guids; returns one record or Nothing.
        ''' </summary>
        Public Overrides Function LoadByGuid(webSiteThemeFontFamilyGuid As Guid) As Model.Web.WebSiteThemeFontFamily
            Dim request As New Provider.Request
            request.Parameters.Add("webSiteThemeFontFamilyGuid", webSiteThemeFontFamilyGuid)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteThemeFontFamilyLoadByGuid, request)
            If response.ServerReturnedNull Then Return Nothing
            Return Model.Web.WebSiteThemeFontFamily.FromXml(Me.Provider, response.ToXmlElement)
        End Function

        ''' <summary>
        ''' The Request has no parameters; a null answer gives Nothing rather than an empty list.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Web.WebSiteThemeFontFamily)
            Dim request As New Provider.Request
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteThemeFontFamilyLoadAll, request)
            If response.ServerReturnedNull Then Return Nothing
            Return GartaNiaObjectList(Of Model.Web.WebSiteThemeFontFamily).FromXmlString(Me.Provider.WebSiteThemeFontFamily, response.ToString)
        End Function

        ''' <summary>
        ''' The Response is discarded; a failure reaches the caller only as an exception from
        ''' Execute.
        ''' </summary>
        Public Overrides Sub Delete(webSiteThemeFontFamilyId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("webSiteThemeFontFamilyId", webSiteThemeFontFamilyId)
            WebServiceProvider.Execute(Job.WebSiteThemeFontFamilyDelete, request)
        End Sub

        Public Overrides Function Save(webSiteThemeFontFamily As Model.Web.WebSiteThemeFontFamily) As Integer
            Dim request As New Provider.Request
            request.Parameters.Add("webSiteThemeFontFamily", webSiteThemeFontFamily.ToXmlString)
            ' No null check: the response text goes straight to CInt, so a reply of "7" returns 7
            ' and non-numeric text throws InvalidCastException.
            Return CInt(WebServiceProvider.Execute(Job.WebSiteThemeFontFamilySave, request).ToString)
        End Function

    End Class
End Namespace
