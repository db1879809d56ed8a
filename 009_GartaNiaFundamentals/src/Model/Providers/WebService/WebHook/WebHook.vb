' Manages webhook definitions through the web service. It saves and deletes them, loads one by id
' or all of them, and loads those in an id list for a table. It also loads those sharing a table,
' event type and type id, and checks a name. Each method sends a new Provider.Request with named
' parameters through the base class's Provider and runs one Job. Loads turn a non-null reply into
' a WebHook, or a list built from XML. Integer and Boolean results fall back to 0 and False when
' the server returned null, since that is what Nothing means for those types.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.WebHook
Imports GartaNia.Fundamentals.Model.Providers.WebHook
Imports GartaNia.Fundamentals.Model.Providers.WebService

Namespace Model.Providers.WebService.WebHook
Public Class WebHook
    Inherits Fundamentals.Model.Providers.WebHook.WebHook

    Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Provider
        Get
            Return Me.Provider
        End Get
    End Property

    Public Overrides Sub Delete(webHookId As Integer)
        Dim Request = New Provider.Request
        ' Delete sends the id under "id", while LoadById and IsValidName send it under
        ' "webhookId".
        Request.Parameters.Add("id", webHookId)
        WebServiceProvider.Execute(Enums.Job.WebHookDelete, Request)
    End Sub

    Public Overrides Function Save(webhook As Fundamentals.Model.WebHook.WebHook) As Integer
        Dim Request = New Provider.Request
        Request.Parameters.Add("webhook", webhook.ToXmlString)
        Dim Response = WebServiceProvider.Execute(Enums.Job.WebHookSave, Request)

        ' A null reply gives 0, the Integer value of Nothing. Otherwise CInt converts the reply
        ' text, for example "15" to 15, and throws on non-numeric text.
        If (Response.ServerReturnedNull) Then
            Return Nothing
        Else
            Return CInt(Response.ToString)
        End If
    End Function

    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Fundamentals.Model.WebHook.WebHook)
        Dim Request = New Provider.Request
        Dim Response = WebServiceProvider.Execute(Enums.Job.WebHookLoadAll, Request)

        If (Response.ServerReturnedNull) Then
            Return Nothing
        Else
            Return GartaNiaObjectList(Of Fundamentals.Model.WebHook.WebHook).FromXmlString(Provider.WebHook, Response.ToString)
        End If
    End Function

    Public Overrides Function LoadById(webHookId As Integer) As Fundamentals.Model.WebHook.WebHook
        Dim Request = New Provider.Request
        Request.Parameters.Add("webhookId", webHookId)
        Dim Response = WebServiceProvider.Execute(Enums.Job.WebHookLoadById, Request)

        If (Response.ServerReturnedNull) Then
            Return Nothing
        Else
            Return Fundamentals.Model.WebHook.WebHook.FromXml(Provider, Response.ToXmlElement)
        End If
    End Function


    Public Overrides Function LoadByTableIdListIDs(idList As String, tableId As TableId) As GartaNiaObjectList(Of Model.WebHook.WebHook)
        Dim Request = New Provider.Request
        Request.Parameters.Add("idList", idList)
        ' tableId is added as the TableId enum value itself, whereas LoadAllHomogeneous converts
        ' eventType to Integer with CInt before adding it.
        Request.Parameters.Add("tableId", tableId)
        Dim Response = WebServiceProvider.Execute(Enums.Job.WebHookLoadByTableIdListIDs, Request)

        If (Response.ServerReturnedNull) Then
            Return Nothing
        Else
            Return GartaNiaObjectList(Of Fundamentals.Model.WebHook.WebHook).FromXmlString(Provider.WebHook, Response.ToString)
        End If
    End Function

    Public Overrides Function LoadAllHomogeneous(tableId As TableId, eventType As WebHookEventType, typeId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.WebHook.WebHook)
        Dim Request = New Provider.Request
        Request.Parameters.Add("tableId", tableId)
        Request.Parameters.Add("eventType", CInt(eventType))
        Request.Parameters.Add("typeId", typeId)
        Dim Response = WebServiceProvider.Execute(Enums.Job.WebHookLoadAllHomogeneous, Request)

        If (Response.ServerReturnedNull) Then
            Return Nothing
        Else
            Return GartaNiaObjectList(Of Fundamentals.Model.WebHook.WebHook).FromXmlString(Provider.WebHook, Response.ToString)
        End If
    End Function

    ''' <summary>
    ''' The name is sent with webHookId. A null reply yields False, the Boolean value of Nothing,
    ''' and other text goes through CBool.
    ''' </summary>
    Public Overrides Function IsValidName(name As String, webHookId As Integer) As Boolean
        Dim Request = New Provider.Request
        Request.Parameters.Add("name", name)
        Request.Parameters.Add("webhookId", webHookId)
        Dim Response = WebServiceProvider.Execute(Enums.Job.WebHookIsValidName, Request)

        If (Response.ServerReturnedNull) Then
            Return Nothing
        Else
            Return CBool(Response.ToString)
        End If
    End Function

End Class
End Namespace
