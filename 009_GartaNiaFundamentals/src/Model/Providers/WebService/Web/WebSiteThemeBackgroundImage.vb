' Loads, saves and deletes theme background images through the remote service, building a
' Provider.Request for each call and passing it with a Job to WebServiceProvider.Execute.
' Responses become one image through FromXml, a list through GartaNiaObjectList.FromXmlString with
' Me.Provider.WebSiteThemeBackgroundImage, or an Integer through CInt in Save. Every loader
' returns Nothing on a null server answer, and Delete discards the response.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Fundamentals.Model.Web

Namespace Model.Providers.WebService.Web
    Public Class WebSiteThemeBackgroundImage
        Inherits Providers.Web.WebSiteThemeBackgroundImage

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
        ''' Returns one image parsed from the response as an XmlElement, or Nothing on a null
        ''' answer.
        ''' </summary>
        Public Overrides Function LoadById(webSiteThemeBackgroundImageId As Integer) As Model.Web.WebSiteThemeBackgroundImage
            Dim request As New Provider.Request
            request.Parameters.Add("webSiteThemeBackgroundImageId", webSiteThemeBackgroundImageId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteThemeBackgroundImageLoadById, request)
            If response.ServerReturnedNull Then Return Nothing
            Return Model.Web.WebSiteThemeBackgroundImage.FromXml(Me.Provider, response.ToXmlElement)
        End Function

        ''' <summary>
        ''' The Request carries no parameters; a null answer gives Nothing rather than an empty
        ''' list.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Web.WebSiteThemeBackgroundImage)
            Dim request As New Provider.Request
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteThemeBackgroundImageLoadAll, request)
            If response.ServerReturnedNull Then Return Nothing
            Return GartaNiaObjectList(Of Model.Web.WebSiteThemeBackgroundImage).FromXmlString(Me.Provider.WebSiteThemeBackgroundImage, response.ToString)
        End Function

        ''' <summary>
        ''' The Response is discarded; a failure reaches the caller only as an exception from
        ''' Execute.
        ''' </summary>
        Public Overrides Sub Delete(webSiteThemeBackgroundImageId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("webSiteThemeBackgroundImageId", webSiteThemeBackgroundImageId)
            WebServiceProvider.Execute(Job.WebSiteThemeBackgroundImageDelete, request)
        End Sub

        Public Overrides Function Save(webSiteThemeBackgroundImage As Model.Web.WebSiteThemeBackgroundImage) As Integer
            Dim request As New Provider.Request
            request.Parameters.Add("webSiteThemeBackgroundImage", webSiteThemeBackgroundImage.ToXmlString)
            ' CInt runs on the raw response text with no null check, so non-numeric text throws
            ' InvalidCastException.
            Return CInt(WebServiceProvider.Execute(Job.WebSiteThemeBackgroundImageSave, request).ToString)
        End Function

        ''' <summary>
        ''' parentType is a plain Integer, not an enum, and is sent unchanged as a separate
        ''' parameter next to parentId; the result is a list, or Nothing on a null answer.
        ''' </summary>
        Public Overrides Function LoadByParentId(parentType As Integer, parentId As Integer) As GartaNiaObjectList(Of Model.Web.WebSiteThemeBackgroundImage)
            Dim request As New Provider.Request
            request.Parameters.Add("parentType", parentType)
            request.Parameters.Add("parentId", parentId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteThemeBackgroundImageLoadByParentId, request)
            If response.ServerReturnedNull Then Return Nothing
            Return GartaNiaObjectList(Of Model.Web.WebSiteThemeBackgroundImage).FromXmlString(Me.Provider.WebSiteThemeBackgroundImage, response.ToString)
        End Function
    End Class
End Namespace
