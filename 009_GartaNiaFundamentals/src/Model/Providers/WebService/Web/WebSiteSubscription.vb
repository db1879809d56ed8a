' Forwards web-site subscription loads, saves and deletes to the remote service through the
' web-service Provider given to the constructor. Each method builds a Provider.Request, calls
' Execute with a subscription Job and maps the Response: Nothing on a null answer, FromXml for one
' record, GartaNiaObjectList.FromXmlString for lists, and CInt for the Integer from Save.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Fundamentals.Model.Web

Namespace Model.Providers.WebService.Web
    Public Class WebSiteSubscription
        Inherits Providers.Web.WebSiteSubscription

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

        Public Overrides Function LoadById(webSiteSubscriptionId As Integer) As Model.Web.WebSiteSubscription
            Dim request As New Provider.Request
            request.Parameters.Add("webSiteSubscriptionId", webSiteSubscriptionId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteSubscriptionLoad, request)
            If response.ServerReturnedNull Then Return Nothing
            Return Model.Web.WebSiteSubscription.FromXml(Me.Provider, response.ToXmlElement)
        End Function

        ''' <summary>
        ''' tableId is added as the TableId enum itself, while subscriptionType is converted with
        ''' CInt, so the two enums may travel in different forms.
        ''' </summary>
        Public Overrides Function LoadByRecordId(recordId As Integer, tableId As TableId, subscriptionType As Model.Web.WebSiteSubscription.SubscriptionType) As GartaNiaObjectList(Of Model.Web.WebSiteSubscription)
            Dim request As New Provider.Request
            request.Parameters.Add("recordId", recordId)
            request.Parameters.Add("tableId", tableId)
            request.Parameters.Add("subscriptionType", CInt(subscriptionType))
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSiteSubscriptionLoadByRecordId, request)
            If response.ServerReturnedNull Then Return Nothing
            Return GartaNiaObjectList(Of Model.Web.WebSiteSubscription).FromXmlString(Me.Provider.WebSiteSubscription, response.ToString)
        End Function

        ''' <summary>
        ''' The Response is discarded; a failure reaches the caller only as an exception from
        ''' Execute.
        ''' </summary>
        Public Overrides Sub Delete(webSiteSubscriptionId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("webSiteSubscriptionId", webSiteSubscriptionId)
            WebServiceProvider.Execute(Job.WebSiteSubscriptionDelete, request)
        End Sub

        Public Overrides Function Save(webSiteSubscription As Model.Web.WebSiteSubscription) As Integer
            Dim request As New Provider.Request
            request.Parameters.Add("webSiteSubscription", webSiteSubscription.ToXmlString)
            ' CInt runs on the response text with no null check: "15" returns 15, and non-numeric
            ' text throws InvalidCastException.
            Return CInt(WebServiceProvider.Execute(Job.WebSiteSubscriptionSave, request).ToString)
        End Function

    End Class
End Namespace
