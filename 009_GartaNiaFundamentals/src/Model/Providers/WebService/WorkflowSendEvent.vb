' Manages the queue of workflow send events through web service jobs. Callers can add an
' approver's event, list all queued events or those of one instance, and delete one event or clear
' them all. An event notification and its parts can also be handed to the server. Every call goes
' through Execute on the web service provider, and list replies are parsed from XML text.
' AddEventToQueue turns the reply string into a number and HandleNotification turns it into a
' Boolean, while DeleteEvent and ClearEvents ignore the reply entirely.
Namespace Model.Providers.Webservice
    Public Class WorkflowSendEvent
        Inherits Model.Providers.WorkflowSendEvent

        Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider() As GartaNia.Fundamentals.Model.Providers.WebService.Provider
            Get
                Return Provider
            End Get
        End Property


        ''' <summary>
        ''' The instance is identified here by a string, not by the integer id that LoadByInstanceId
        ''' takes.
        ''' </summary>
        Public Overrides Function AddEventToQueue(ByVal workflowInstance As String, ByVal eventNumber As Integer, ByVal approverId As Integer, ByVal approverName As String) As Integer
            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
            request.Parameters.Add("workflowInstance", workflowInstance)
            request.Parameters.Add("eventNumber", eventNumber)
            request.Parameters.Add("approverId", approverId)
            request.Parameters.Add("approverName", approverName)

            Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.AddEventToWorkflowSendEventQueue, request)
            If response.ServerReturnedNull Then
                Return 0
            End If
            ' CInt converts the reply text, so "42" becomes 42, and text that is not a number
            ' throws InvalidCastException; the 0 above stands for a null reply.
            Return CInt(response.ToString)

        End Function

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Workflow.WorkflowSendEvent)
            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
            ' The request carries no parameters; the Job value alone selects what the server
            ' returns.
            Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.GetWorkflowSendEventList, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If
            Dim result As New GartaNiaObjectList(Of Model.Workflow.WorkflowSendEvent)
            Return GartaNiaObjectList(Of Model.Workflow.WorkflowSendEvent).FromXmlString(Provider.WorkflowSendEvent, response.ToString)
        End Function

        Public Overrides Function LoadByInstanceId(ByVal instanceid As Integer) As GartaNiaObjectList(Of Model.Workflow.WorkflowSendEvent)
            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
            request.Parameters.Add("instanceid", instanceid)

            Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.GetSendEventsByInstanceId, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If
            Dim result As New GartaNiaObjectList(Of Model.Workflow.WorkflowSendEvent)
            ' The reply text is parsed into a list with the provider's WorkflowSendEvent member
            ' passed in.
            Return GartaNiaObjectList(Of Model.Workflow.WorkflowSendEvent).FromXmlString(Provider.WorkflowSendEvent, response.ToString)
        End Function


        Public Overrides Sub DeleteEvent(ByVal workflowSendEventId As Integer)
            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
            request.Parameters.Add("id", workflowSendEventId)

            ' The reply is discarded, so nothing about the outcome is returned to the caller.
            WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.DeleteWorkflowSendEvent, request)
        End Sub


        Public Overrides Sub ClearEvents()
            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request

            ' An empty request is sent; the Job value alone tells the server to clear the list.
            WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.ClearWorkflowSendEventList, request)
        End Sub

        Public Overrides Function HandleNotification(ByVal notificationId As Integer, ByVal customData As String, ByVal partList As GartaNiaObjectList(Of Model.Part.Part)) As Boolean
            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
            request.Parameters.Add("notificationId", notificationId)
            request.Parameters.Add("customData", customData)
            ' partList is serialised with ToXmlString, so a Nothing list throws
            ' NullReferenceException before the request is sent.
            request.Parameters.Add("partList", partList.ToXmlString)
            ' The reply string converts implicitly to Boolean, so text such as "True" or "False"
            ' maps directly to the result.
            Return WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.HandleWorkflowSendEventNotification, request).ToString
        End Function
    End Class
End Namespace
