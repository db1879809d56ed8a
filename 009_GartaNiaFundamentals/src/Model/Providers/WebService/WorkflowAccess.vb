' Carries out workflow access operations over the web service, using the same Request, Execute and
' reply-parsing steps as the other web service providers. The protected Internal overrides can be
' reached only from the base class or subclasses, and UpdateCache refreshes the shared
' WorkflowAccessCache by calling LoadActiveInternal.
Namespace Model.Providers.Webservice
    Public Class WorkflowAccess
        Inherits Model.Providers.WorkflowAccess

        Protected Overrides Sub UpdateCache()

            Log("Updating cache")
            ' If the service replies null, LoadActiveInternal returns Nothing and the cache is set
            ' to Nothing rather than keeping its previous value.
            WorkflowAccessCache = LoadActiveInternal()

        End Sub

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property

        Protected Overrides Sub DeleteInternal(workflowAccessId As Integer)

            Dim request = New Provider.Request()
            request.Parameters.Add("id", workflowAccessId)
            ' The reply is discarded.
            WebServiceProvider.Execute(Enums.Job.WorkflowAccessDelete, request)

        End Sub

        Public Overrides Function LoadById(workflowAccessId As Integer) As Model.Workflow.WorkflowAccess

            Dim request = New Provider.Request()
            request.Parameters.Add("id", workflowAccessId)
            Dim response = WebServiceProvider.Execute(Enums.Job.WorkflowAccessLoadById, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Return Model.Workflow.WorkflowAccess.FromXml(Provider, response.ToXmlElement())

        End Function

        Protected Overrides Function LoadActiveInternal() As Model.Workflow.WorkflowAccess

            Dim request = New Provider.Request()
            ' The active access comes back as one WorkflowAccess object, not a list.
            Dim response = WebServiceProvider.Execute(Enums.Job.WorkflowAccessLoadActive, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Return Model.Workflow.WorkflowAccess.FromXml(Provider, response.ToXmlElement())

        End Function

        Protected Overrides Function SaveInternal(workflowAccess As Model.Workflow.WorkflowAccess) As Integer

            Dim request = New Provider.Request()
            request.Parameters.Add("workflowAccess", workflowAccess.ToXmlString())
            Dim response = WebServiceProvider.Execute(Enums.Job.WorkflowAccessSave, request)
            If response.ServerReturnedNull Then
                ' A null reply yields 0, because Nothing converts to the Integer default.
                Return Nothing
            End If

            Return CType(response.ToString(), Integer)

        End Function

    End Class
End Namespace
