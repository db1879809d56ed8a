' Deletes, lists and saves the methods attached to a workflow version through web service jobs.
' Each one builds a Request, calls Execute on the provider and converts the reply. The list load
' returns Nothing on a null reply and otherwise parses the reply text. Save turns the reply string
' into an Integer, with 0 for a null reply, and Delete ignores the reply.
Namespace Model.Providers.Webservice
    Public Class WorkflowVersionMethod
        Inherits Model.Providers.WorkflowVersionMethod

        Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider() As GartaNia.Fundamentals.Model.Providers.WebService.Provider
            Get
                Return Provider
            End Get
        End Property

        Public Overrides Sub Delete(ByVal workflowVersionMethodId As Integer)
            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
            request.Parameters.Add("id", workflowVersionMethodId)
            ' The reply is discarded, so Delete gives the caller nothing back about the outcome.
            WebServiceProvider.Execute(Fundamentals.Enums.Job.DeleteWorkflowVersionMethod, request)
        End Sub

        Public Overrides Function LoadByWorkflowVersionId(ByVal workflowVersionId As Integer) As GartaNiaObjectList(Of Model.Workflow.WorkflowVersionMethod)
            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
            request.Parameters.Add("workflowVersionId", workflowVersionId)

            Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Fundamentals.Enums.Job.GetWorkflowVersionMethodListByWorkflowVersionId, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If
            ' The reply text is parsed into a list with the provider's WorkflowVersionMethod
            ' member passed in.
            Return GartaNiaObjectList(Of Model.Workflow.WorkflowVersionMethod).FromXmlString(Provider.WorkflowVersionMethod, response.ToString)
        End Function
        Public Overrides Function Save(ByVal workflowVersionMethod As Model.Workflow.WorkflowVersionMethod) As Integer
            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
            request.Parameters.Add("workflowVersionMethod", workflowVersionMethod.ToXmlString)

            Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Fundamentals.Enums.Job.SaveWorkflowVersionMethod, request)
            If response.ServerReturnedNull Then
                ' Nothing in a function returning Integer yields 0, so a null reply returns 0.
                Return Nothing
            End If
            ' The reply converts implicitly from String to Integer; "7" returns 7, and non-numeric
            ' text throws InvalidCastException.
            Return response.ToString
        End Function
    End Class
End Namespace
