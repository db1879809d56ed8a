' Saves, loads and purges webhook events through the web service. Save serialises the event into
' one parameter and returns the reply as an Integer. LoadAllPending and LoadAllByWebHookId parse
' event lists from the reply's XML text, and DeleteObsolete runs its job with no parameters.
' LoadAllByWebHookId also unpacks a count that the service puts in front of the XML.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.WebHook
Imports GartaNia.Fundamentals.Model.Providers.WebHook
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.WebService.WebHook
Public Class WebHookEvent
    Inherits Fundamentals.Model.Providers.WebHook.WebHookEvent

    Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Provider
        Get
            Return Me.Provider
        End Get
    End Property

    Public Overrides Sub DeleteObsolete()
        Dim Request = New Provider.Request
        WebServiceProvider.Execute(Enums.Job.WebHookEventDeleteObsolete, Request)
    End Sub

    Public Overrides Function Save(webhookEvent As Fundamentals.Model.WebHook.WebHookEvent) As Integer
        Dim Request = New Provider.Request
        Request.Parameters.Add("webhookEvent", webhookEvent.ToXmlString)
        Dim Response = WebServiceProvider.Execute(Enums.Job.WebHookEventSave, Request)

        ' A null reply returns 0, and other text is converted by CInt, which throws on non-numeric
        ' text.
        If (Response.ServerReturnedNull) Then
            Return Nothing
        Else
            Return CInt(Response.ToString)
        End If
    End Function

    ''' <summary>
    ''' webhookEventStartId defaults to Nothing, which is 0 for Integer, so 0 is sent when the
    ''' caller leaves it out. webhookEventsCount is ByRef and receives the count parsed from the
    ''' reply, but it is left unchanged when the server returned null.
    ''' </summary>
    Public Overrides Function LoadAllByWebHookId(webhookId As Integer, Optional webhookEventStartId As Integer = Nothing, Optional ByRef webhookEventsCount As Integer = Nothing) As GartaNiaObjectList(Of Model.WebHook.WebHookEvent)
        Dim Request = New Provider.Request
        Request.Parameters.Add("webhookId", webhookId)
        Request.Parameters.Add("webhookEventStartId", webhookEventStartId)
        Dim Response = WebServiceProvider.Execute(Enums.Job.WebHookEventLoadAllByWebHookId, Request)

        If (Response.ServerReturnedNull) Then
            Return Nothing
        Else
            ' The reply holds the count, then "|", then the XML. For "3|<list…>", Position is 1,
            ' the count is "3" and the XML starts at index 2. Without a "|", IndexOf gives -1 and
            ' Substring(0, -1) throws ArgumentOutOfRangeException.
            Dim Position = Response.ToString.IndexOf("|")
            Dim WebhookEventsCountString = Response.ToString.Substring(0, Position)
            Dim XmlString = Response.ToString.Substring(Position + 1)
            webhookEventsCount = CInt(WebhookEventsCountString)
            Return GartaNiaObjectList(Of Fundamentals.Model.WebHook.WebHookEvent).FromXmlString(Provider.WebHookEvent, XmlString)
        End If
    End Function

    Public Overrides Function LoadAllPending() As GartaNiaObjectList(Of Model.WebHook.WebHookEvent)
        Dim Request = New Provider.Request
        Dim Response = WebServiceProvider.Execute(Enums.Job.WebHookEventLoadAllPending, Request)

        If (Response.ServerReturnedNull) Then
            Return Nothing
        Else
            Return GartaNiaObjectList(Of Fundamentals.Model.WebHook.WebHookEvent).FromXmlString(Provider.WebHookEvent, Response.ToString)
        End If
    End Function

End Class
End Namespace
