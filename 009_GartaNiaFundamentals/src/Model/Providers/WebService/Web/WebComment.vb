' Backs web comments with the web service. It loads single comments by id or url and lists by
' site, by one parent or by several parent ids. It also saves and deletes comments and checks a
' url against an id. Each method fills a new Provider.Request with named parameters and runs one
' Job through the base class's Provider; loads return Nothing on a null reply. Single results come
' from FromXml on the reply's XML element, and lists come from FromXmlString on the reply text
' with Provider.WebComment as the first argument. The case of parameter names differs between
' methods, so each must stay as written.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.Web
Imports GartaNia.Fundamentals.Model.Providers.WebService
Namespace Model.Providers.WebService.Web
Public Class WebComment
    Inherits Fundamentals.Model.Providers.Web.WebComment

    Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Provider
        Get
            Return Me.Provider
        End Get
    End Property

    Public Overrides Function LoadById(WebCommentId As Integer) As Fundamentals.Model.Web.WebComment
        Dim Request = New Provider.Request
        ' The key is spelt "WebCommentId" with a capital W, and Delete uses the same key.
        Request.Parameters.Add("WebCommentId", WebCommentId)
        Dim Response = WebServiceProvider.Execute(Enums.Job.WebCommentLoadById, Request)
        If (Response.ServerReturnedNull) Then
            Return Nothing
        Else
            Return GartaNia.Fundamentals.Model.Web.WebComment.FromXml(Provider, Response.ToXmlElement)
        End If
    End Function

    ''' <summary>
    ''' The site id is sent under "WebSiteId", and the reply's XML text becomes the list.
    ''' </summary>
    Public Overrides Function LoadAll(webSiteId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.Web.WebComment)
        Dim Request = New Provider.Request
        Request.Parameters.Add("WebSiteId", webSiteId)
        Dim Response = WebServiceProvider.Execute(Enums.Job.WebCommentLoadAll, Request)
        If (Response.ServerReturnedNull) Then
            Return Nothing
        Else
            Return GartaNiaObjectList(Of Fundamentals.Model.Web.WebComment).FromXmlString(Provider.WebComment, Response.ToString)
        End If
    End Function

    Public Overrides Sub Delete(WebCommentId As Integer)
        Dim Request = New Provider.Request
        Request.Parameters.Add("WebCommentId", WebCommentId)
        WebServiceProvider.Execute(Enums.Job.WebCommentDelete, Request)
    End Sub

    ''' <summary>
    ''' skipLastEdited travels alongside the serialised comment. The reply text, for example "31",
    ''' becomes the Integer result by implicit conversion and throws InvalidCastException when it is
    ''' non-numeric.
    ''' </summary>
    Public Overrides Function Save(webComment As Fundamentals.Model.Web.WebComment, skipLastEdited As Boolean) As Integer
        Dim Request = New Provider.Request
        Request.Parameters.Add("WebComment", webComment.ToXmlString)
        Request.Parameters.Add("SkipLastEdited", skipLastEdited)
        Return WebServiceProvider.Execute(Enums.Job.WebCommentSave, Request).ToString
    End Function

    ''' <summary>
    ''' Sends one parent id and type under the keys "WebCommentParentId" and "WebCommentParentType".
    ''' These differ from the "ParentId" and "ParentType" keys that LoadByParentId uses for the same
    ''' pair.
    ''' </summary>
    Public Overrides Function LoadBranchById(webCommentParentId As Integer, webCommentParentType As Integer) As GartaNiaObjectList(Of Fundamentals.Model.Web.WebComment)
        Dim Request = New Provider.Request
        Request.Parameters.Add("WebCommentParentId", webCommentParentId)
        Request.Parameters.Add("WebCommentParentType", webCommentParentType)
        Dim Response = WebServiceProvider.Execute(Enums.Job.WebCommentLoadBranchById, Request)
        If (Response.ServerReturnedNull) Then
            Return Nothing
        Else
            Return GartaNiaObjectList(Of Fundamentals.Model.Web.WebComment).FromXmlString(Provider.WebComment, Response.ToString)
        End If
    End Function

    ''' <summary>
    ''' parentIds is passed on as one string without parsing, so its format must be what the service
    ''' expects. webCommentCountToLoad goes with it as a separate number.
    ''' </summary>
    Public Overrides Function LoadBranchByIds(parentIds As String, parentType As Integer, webCommentCountToLoad As Integer) As GartaNiaObjectList(Of Fundamentals.Model.Web.WebComment)
        Dim Request = New Provider.Request
        Request.Parameters.Add("ParentIds", parentIds)
        Request.Parameters.Add("ParentType", parentType)
        Request.Parameters.Add("WebCommentCountToLoad", webCommentCountToLoad)
        Dim Response = WebServiceProvider.Execute(Enums.Job.WebCommentLoadBranchByIds, Request)
        If (Response.ServerReturnedNull) Then
            Return Nothing
        Else
            Return GartaNiaObjectList(Of Fundamentals.Model.Web.WebComment).FromXmlString(Provider.WebComment, Response.ToString)
        End If
    End Function

    Public Overrides Function LoadByParentId(parentId As Integer, parentType As Integer) As GartaNiaObjectList(Of Fundamentals.Model.Web.WebComment)
        Dim Request = New Provider.Request
        Request.Parameters.Add("ParentId", parentId)
        Request.Parameters.Add("ParentType", parentType)
        Dim Response = WebServiceProvider.Execute(Enums.Job.WebCommentLoadByParentId, Request)
        If (Response.ServerReturnedNull) Then
            Return Nothing
        Else
            Return GartaNiaObjectList(Of Fundamentals.Model.Web.WebComment).FromXmlString(Provider.WebComment, Response.ToString)
        End If
    End Function

    ''' <summary>
    ''' The url is sent as it is under the lower-case key "url", and a null reply returns Nothing.
    ''' </summary>
    Public Overrides Function LoadByUrl(url As String) As Fundamentals.Model.Web.WebComment
        Dim request = New Provider.Request
        request.Parameters.Add("url", url)
        Dim Response = WebServiceProvider.Execute(Enums.Job.WebCommentLoadByUrl, request)

        If (Response.ServerReturnedNull) Then
            Return Nothing
        Else
            Return GartaNia.Fundamentals.Model.Web.WebComment.FromXml(Provider, Response.ToXmlElement)
        End If
    End Function

    Public Overrides Function CheckUrl(id As Integer, url As String) As Boolean
        Dim request = New Provider.Request
        request.Parameters.Add("id", id)
        request.Parameters.Add("url", url)
        Dim Response = WebServiceProvider.Execute(Enums.Job.WebCommentCheckUrl, request)

        ' A null reply returns Nothing, which is False for Boolean. Text such as "True" becomes
        ' True through CBool, and text CBool cannot read throws InvalidCastException.
        If (Response.ServerReturnedNull) Then
            Return Nothing
        Else
            Return CBool(Response.ToString)
        End If
    End Function

End Class
End Namespace
