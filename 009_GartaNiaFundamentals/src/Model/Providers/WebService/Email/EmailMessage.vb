' Carries email message operations through the provider's Execute: saving a message, loading
' messages in bulk, for sending or from workflows, and checking or releasing scheduled messages
' per caller. Each method builds a named-parameter request and picks one Job value. The reply is
' read as an XML list, an Integer or a Boolean, with Nothing, 0 or False when the reply is null.
' MarkScheduledReadyToSend is the one method that does not read its reply.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Email
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.WebService.Email
Public Class EmailMessage
    Inherits GartaNia.Fundamentals.Model.Providers.Email.EmailMessage

    Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Provider
        Get
            Return Provider
        End Get
    End Property

    Public Overrides Function Save(emailMessage As Model.Email.EmailMessage) As Integer
        Dim request As New Provider.Request
        request.Parameters.Add("emailMessage", emailMessage.ToXmlString)

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.SaveEmailMessage, request)
        ' A null reply yields 0; otherwise the reply text is converted with CInt, which throws
        ' InvalidCastException if it is not numeric.
        If response.ServerReturnedNull Then
            Return 0
        Else
            Return CInt(response.ToString)
        End If
    End Function

    Public Overrides Function LoadAll(ascOrder As Boolean, number As Integer) As GartaNiaObjectList(Of Model.Email.EmailMessage)
        Dim request As New Provider.Request
        ' Both values are sent as given; this method neither sorts nor trims the list it gets
        ' back.
        request.Parameters.Add("ascOrder", ascOrder)
        request.Parameters.Add("number", number)

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadAllEmailMessage, request)
        If response.ServerReturnedNull Then
            Return Nothing
        Else
            Dim emailMessageList As New GartaNiaObjectList(Of Model.Email.EmailMessage)
            ' The list is parsed from the whole reply text with the provider's EmailMessage
            ' member.
            emailMessageList = GartaNiaObjectList(Of Model.Email.EmailMessage).FromXmlString(Provider.EmailMessage, response.ToString)
            Return emailMessageList
        End If
    End Function

    Public Overrides Function LoadForSend(numberOfItems As Integer) As GartaNiaObjectList(Of Model.Email.EmailMessage)
        Dim request As New Provider.Request
        ' numberOfItems is sent as given; the size of the returned list is not checked against it.
        request.Parameters.Add("numberOfItems", numberOfItems)

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadEmailMessageForSend, request)
        If response.ServerReturnedNull Then
            Return Nothing
        Else
            Dim emailMessageList As New GartaNiaObjectList(Of Model.Email.EmailMessage)
            emailMessageList = GartaNiaObjectList(Of Model.Email.EmailMessage).FromXmlString(Provider.EmailMessage, response.ToString)
            Return emailMessageList
        End If
    End Function

    Public Overrides Function ExistScheduledMessages(callerId As Model.Email.EmailMessage.Caller) As Boolean
        Dim request As New Provider.Request
        ' The Caller enum is sent as its Integer value; MarkScheduledReadyToSend converts it the
        ' same way.
        request.Parameters.Add("callerId", CInt(callerId))

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.CheckExistEmailMessagesByCaller, request)
        ' A null reply counts as no scheduled messages. Otherwise the reply text must be something
        ' CBool accepts, such as True or False, or InvalidCastException is thrown.
        If response.ServerReturnedNull Then
            Return False
        Else
            Return CBool(response.ToString)
        End If
    End Function

    Public Overrides Sub MarkScheduledReadyToSend(callerId As Model.Email.EmailMessage.Caller)
        Dim request As New Provider.Request
        request.Parameters.Add("callerId", CInt(callerId))

        ' The reply is not read, so the caller gets no result from this call.
        WebServiceProvider.Execute(Job.MarkAllEmailMessagesAsReadyToSend, request)
    End Sub

    Public Overrides Function LoadWorkflowEmailsForSend() As GartaNiaObjectList(Of Model.Email.EmailMessage)
        ' No parameters are sent; the choice of workflow emails is left to the job.
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadEmailMessageWorkflowEmailsForSend, request)
        If response.ServerReturnedNull Then
            Return Nothing
        Else
            Dim emailMessageList As New GartaNiaObjectList(Of Model.Email.EmailMessage)
            emailMessageList = GartaNiaObjectList(Of Model.Email.EmailMessage).FromXmlString(Provider.EmailMessage, response.ToString)
            Return emailMessageList
        End If
    End Function
End Class
End Namespace
