' Reads received digital post messages and requests retries of failed ones, each through one
' web-service job. LoadBySystemId forwards all its filter arguments as named parameters and parses
' the XML reply into a list. RetryFailed sends a single string of message ids and does not read
' the reply.
Imports GartaNia.Fundamentals.Model.DigitalPost
Namespace Model.Providers.WebService
Public Class DigitalPostReceivedMessage
    Inherits Providers.DigitalPostReceivedMessage

    Public Sub New(provider As WebService.Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As WebService.Provider
        Get
            Return DirectCast(Provider, Provider)
        End Get
    End Property

    Public Overrides Function LoadBySystemId(ByVal systemId As Integer, ByVal status As Model.DigitalPost.DigitalPostReceivedMessage.ReceivedMessageStatus, ByVal loadNotReadyForRetry As Boolean, ByVal numberOfItems As Integer, ByVal useAscSorting As Boolean, ByVal loadRetryItems As Boolean) As GartaNiaObjectList(Of Model.DigitalPost.DigitalPostReceivedMessage)

        'Load received messages
        Dim request As WebService.Provider.Request = New WebService.Provider.Request()
        request.Parameters.Add("systemId", systemId)
        ' The status enum is sent as its underlying Integer, so renumbering ReceivedMessageStatus
        ' changes the value the server receives.
        request.Parameters.Add("status", CType(status, Integer))
        request.Parameters.Add("loadNotReadyForRetry", loadNotReadyForRetry)
        request.Parameters.Add("numberOfItems", numberOfItems)
        request.Parameters.Add("useAscSorting", useAscSorting)
        request.Parameters.Add("loadRetryItems", loadRetryItems)
        Dim response As WebService.Provider.Response = WebServiceProvider.Execute(Enums.Job.Load_DigitalPostReceivedMessages_10718002, request)

        ' A null reply yields Nothing rather than an empty list.
        If response.ServerReturnedNull = True Then
            Return Nothing
        Else
            Dim messages As GartaNiaObjectList(Of Model.DigitalPost.DigitalPostReceivedMessage) = New GartaNiaObjectList(Of Model.DigitalPost.DigitalPostReceivedMessage)
            Return GartaNiaObjectList(Of Model.DigitalPost.DigitalPostReceivedMessage).FromXmlString(Provider.DigitalPostReceivedMessage, response.ToString)
        End If

    End Function

    Public Overrides Sub RetryFailed(ByVal messageIdList As String)
        Dim request As Provider.Request = New Provider.Request()
        ' The ids are passed on as one string exactly as given; nothing here splits or checks
        ' them.
        request.Parameters.Add("messageIdList", messageIdList)
        WebServiceProvider.Execute(Enums.Job.Retry_DigitalPostFailedMessages_10718003, request)
    End Sub

End Class
End Namespace
