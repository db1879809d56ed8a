' Loads workflow instance nodes by sending a filter to the web service and parsing the XML list it
' returns. A null reply gives Nothing rather than an empty list.
Namespace Model.Providers.Webservice
    Public Class WorkflowInstanceNode
        Inherits Model.Providers.WorkflowInstanceNode

        Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider() As WebService.Provider
            Get
                Return Provider
            End Get
        End Property

        Public Overrides Function LoadAll(ByVal filter As WorkflowInstanceFilter2_8) As GartaNiaObjectList(Of Model.Workflow.WorkflowInstanceNode)
            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
            ' The filter is serialised with ToXmlString before anything is sent, so a Nothing
            ' filter throws NullReferenceException here and no call is made.
            request.Parameters.Add("filter", filter.ToXmlString)

            Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.LoadAllWorkflowInstanceNodes, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If
            Dim result As New GartaNiaObjectList(Of Model.Workflow.WorkflowInstanceNode)
            Return GartaNiaObjectList(Of Model.Workflow.WorkflowInstanceNode).FromXmlString(Provider.WorkflowInstanceNode, response.ToString)
        End Function

    End Class
End Namespace
