' Reads and removes workflow tracking data through web service jobs. Three of the calls pass the
' persistence database connection string as a parameter, which tells the server which store to
' read or delete from. LoadTrackingWorkflowInstance sends only the instance GUID. Tracking loads
' return one object parsed from an XmlElement, or Nothing when the server replies with null. The
' two delete overloads differ only in addressing the instance by a Long internal id or by a GUID.
Namespace Model.Providers.WebService
    Public Class WorkflowTracking
        Inherits Model.Providers.WorkflowTracking

        Public Sub New(ByVal provider As Model.Providers.WebService.Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider() As WebService.Provider
            Get
                Return Provider
            End Get
        End Property
#Region "Workflow Instance Tracking"
        Public Overrides Function LoadSqlTrackingWorkflowInstance(ByVal persistanceDBConnectionString As String, ByVal workflowInstance As System.Guid) As Model.Workflow.WorkflowTracking
            Dim request As New Provider.Request
            request.Parameters.Add("persistanceDBConnectionString", persistanceDBConnectionString)
            ' The GUID is sent as its string form, the standard 36-character hyphenated text from
            ' Guid.ToString.
            request.Parameters.Add("workflowInstance", workflowInstance.ToString)

            Dim response As Provider.Response = WebServiceProvider.Execute(Fundamentals.Enums.Job.LoadSqlTrackingWorkflowInstance, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If
            Return Model.Workflow.WorkflowTracking.FromXml(Provider, response.ToXmlElement)
        End Function

        Public Overrides Sub DeleteWorkflowInstance(ByVal persistanceDBConnectionString As String, ByVal workflowInstanceInternalId As Long)
            Dim request As New Provider.Request
            request.Parameters.Add("persistanceDBConnectionString", persistanceDBConnectionString)
            ' The Long internal id picks this overload; the GUID overload below sends a different
            ' Job value.
            request.Parameters.Add("workflowInstanceInternalId", workflowInstanceInternalId)

            WebServiceProvider.Execute(Fundamentals.Enums.Job.DeleteTrackingWorkflowInstance, request)
        End Sub

        Public Overrides Sub DeleteWorkflowInstance(ByVal persistanceDBConnectionString As String, ByVal workflowInstanceGUID As System.Guid)
            Dim request As New Provider.Request
            request.Parameters.Add("persistanceDBConnectionString", persistanceDBConnectionString)
            ' Unlike the loads, the Guid is added as is rather than as text, so how it is written
            ' into the request is left to Request.Parameters.
            request.Parameters.Add("workflowInstanceGUID", workflowInstanceGUID)

            WebServiceProvider.Execute(Fundamentals.Enums.Job.DeleteTrackingWorkflowInstanceByGuid, request)
        End Sub

        Public Overrides Function Save(ByVal tracking As GartaNia.Fundamentals.Model.Workflow.WorkflowTrackingItem) As Integer

            Return Nothing
        End Function
        Public Overrides Function LoadTrackingWorkflowInstance(ByVal workflowInstance As System.Guid) As Model.Workflow.WorkflowTracking
            Dim request As New Provider.Request
            ' Only the GUID is sent here, with no connection string, unlike
            ' LoadSqlTrackingWorkflowInstance.
            request.Parameters.Add("workflowInstance", workflowInstance.ToString)

            Dim response As Provider.Response = WebServiceProvider.Execute(Fundamentals.Enums.Job.GetTrackingWorkflowInstance, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If
            Return Model.Workflow.WorkflowTracking.FromXml(Provider, response.ToXmlElement)
        End Function
#End Region
    End Class
End Namespace
