' Manages links between workflows and external publish sites through the web service. A relation
' can be deleted either by its own id or by the triple of site id, workflow id and relation type,
' and each overload sends its own Job. Reads and saves follow the shared steps: a Request with
' named parameters, Execute, a ServerReturnedNull test, and XML parsing of the reply.
Namespace Model.Providers.Webservice
    Public Class WorkflowExternalSiteRelation
        Inherits Model.Providers.WorkflowExternalSiteRelation
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider As Provider
            Get
                ' CType throws InvalidCastException if the inherited Provider is of another type.
                Return CType(Provider, Provider)
            End Get
        End Property

        Public Overrides Sub Delete(workflowExternalSiteRelationId As Integer)

            Dim request = New Provider.Request()
            request.Parameters.Add("id", workflowExternalSiteRelationId)
            ' The reply is ignored.
            WebServiceProvider.Execute(Enums.Job.WorkflowExternalSiteRelationDelete, request)

        End Sub

        Public Overrides Sub Delete(externalPublishSiteId As Integer, workflowId As Integer, workflowExternalSiteRelationType As Model.Workflow.WorkflowExternalSiteRelationType)

            Dim request = New Provider.Request()
            request.Parameters.Add("externalPublishSiteId", externalPublishSiteId)
            request.Parameters.Add("workflowId", workflowId)
            ' The relation type is sent as its integer under the parameter name "type", whereas
            ' Workflow.LoadByExternalPublishSiteId uses the full name
            ' workflowExternalSiteRelationType.
            request.Parameters.Add("type", CInt(workflowExternalSiteRelationType))
            WebServiceProvider.Execute(Enums.Job.WorkflowExternalSiteRelationDeleteBySiteIdWorkflowIdType, request)

        End Sub

        Public Overrides Function LoadById(workflowExternalSiteRelationId As Integer) As Model.Workflow.WorkflowExternalSiteRelation

            Dim request = New Provider.Request()
            request.Parameters.Add("id", workflowExternalSiteRelationId)
            Dim response = WebServiceProvider.Execute(Enums.Job.WorkflowExternalSiteRelationLoadById, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Return Model.Workflow.WorkflowExternalSiteRelation.FromXml(Provider, response.ToXmlElement())

        End Function

        Public Overrides Function LoadBySiteId(externalPublishSiteId As Integer) As GartaNiaObjectList(Of Model.Workflow.WorkflowExternalSiteRelation)

            Dim request = New Provider.Request()
            request.Parameters.Add("externalPublishSiteId", externalPublishSiteId)
            Dim response = WebServiceProvider.Execute(Enums.Job.WorkflowExternalSiteRelationLoadBySiteId, request)
            If response.ServerReturnedNull Then
                ' A null reply returns Nothing rather than an empty list, so callers must test for
                ' Nothing before iterating.
                Return Nothing
            End If

            Dim result = New GartaNiaObjectList(Of Model.Workflow.WorkflowExternalSiteRelation)()
            Return GartaNiaObjectList(Of Model.Workflow.WorkflowExternalSiteRelation).FromXmlString(Provider.WorkflowExternalSiteRelation, response.ToString())

        End Function

        Public Overrides Function Save(workflowExternalSiteRelation As Model.Workflow.WorkflowExternalSiteRelation) As Integer

            Dim request = New Provider.Request()
            ' The whole relation travels as one XML string parameter.
            request.Parameters.Add("workflowExternalSiteRelation", workflowExternalSiteRelation.ToXmlString())
            Dim response = WebServiceProvider.Execute(Enums.Job.WorkflowExternalSiteRelationSave, request)
            If response.ServerReturnedNull Then
                ' Nothing converts to 0 in an Integer function, so a null reply returns 0.
                Return Nothing
            End If

            ' CType turns reply text such as "5" into 5; non-numeric text throws
            ' InvalidCastException.
            Return CType(response.ToString(), Integer)

        End Function

    End Class
End Namespace
