' Reads and writes workflow system event records through web service jobs. Records can be fetched
' by workflow id, by system event id, by both ids together, or all at once. Every fetch returns a
' list parsed from the reply's XML text, or Nothing when the server replies with null. Save sends
' a whole event as XML, and Delete addresses a record by the workflow id and system event id pair;
' both ignore the reply.
Namespace Model.Providers.Webservice
    Public Class WorkflowSystemEvent
        Inherits Model.Providers.WorkflowSystemEvent

        Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider() As GartaNia.Fundamentals.Model.Providers.WebService.Provider
            Get
                Return Provider
            End Get
        End Property

        Public Overrides Sub Delete(ByVal workflowId As Integer, ByVal systemEventId As Integer)
            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
            request.Parameters.Add("workflowId", workflowId)
            ' The record to delete is given by the pair of ids, workflowId and systemEventId, not
            ' by a single key.
            request.Parameters.Add("systemEventId", systemEventId)

            WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.DeleteWorkflowSystemEvent, request)
        End Sub

        Public Overrides Sub Save(ByVal workflowSystemEvent As Model.Workflow.WorkflowSystemEvent)
            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
            request.Parameters.Add("workflowSystemEvent", workflowSystemEvent.ToXmlString)

            ' The reply is discarded, so Save gives the caller no id or status back, unlike the
            ' Integer-returning saves of the other providers.
            WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.SaveWorkflowSystemEvent, request)
        End Sub

        Public Overrides Function LoadByWorkflowId(ByVal workflowId As Integer) As GartaNiaObjectList(Of Model.Workflow.WorkflowSystemEvent)
            Dim request As New Provider.Request
            request.Parameters.Add("workflowId", workflowId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Fundamentals.Enums.Job.GetWorkflowSystemEventsByWorkflowId, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If
            ' A null reply gives Nothing, and any other reply goes to FromXmlString, so callers
            ' must handle both Nothing and the parsed list.
            Return GartaNiaObjectList(Of Model.Workflow.WorkflowSystemEvent).FromXmlString(Provider.WorkflowSystemEvent, response.ToString)
        End Function
        Public Overrides Function LoadBySystemEventId(ByVal systemEventId As Integer) As GartaNiaObjectList(Of Model.Workflow.WorkflowSystemEvent)
            Dim request As New Provider.Request
            request.Parameters.Add("systemEventId", systemEventId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Fundamentals.Enums.Job.GetWorkflowSystemEventBySystemEvent, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If
            ' A lookup by system event id still returns a list, not a single record, so callers
            ' iterate the result.
            Return GartaNiaObjectList(Of Model.Workflow.WorkflowSystemEvent).FromXmlString(Provider.WorkflowSystemEvent, response.ToString)
        End Function
        Public Overrides Function LoadByIds(ByVal workflowId As Integer, ByVal systemEventId As Integer) As GartaNiaObjectList(Of Model.Workflow.WorkflowSystemEvent)
            Dim request As New Provider.Request
            request.Parameters.Add("workflowId", workflowId)
            ' Both ids are sent together, yet the result is still a list like the other loads
            ' here.
            request.Parameters.Add("systemEventId", systemEventId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Fundamentals.Enums.Job.GetWorkflowSystemEventByIds, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If
            Return GartaNiaObjectList(Of Model.Workflow.WorkflowSystemEvent).FromXmlString(Provider.WorkflowSystemEvent, response.ToString)
        End Function

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Workflow.WorkflowSystemEvent)

            Dim request As New Provider.Request

            ' The request carries no parameters; the Job value alone selects every record.
            Dim response As Provider.Response = WebServiceProvider.Execute(Fundamentals.Enums.Job.GetAllWorkflowSystemEvents, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If
            Return GartaNiaObjectList(Of Model.Workflow.WorkflowSystemEvent).FromXmlString(Provider.WorkflowSystemEvent, response.ToString)
        End Function

    End Class
End Namespace
