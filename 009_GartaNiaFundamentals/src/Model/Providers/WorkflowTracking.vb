' Declares the provider contract for workflow tracking data. Loading a tracked instance from
' persistence and deleting it take that database's connection string explicitly, and deletion
' works by internal 64-bit id or by GUID. LoadTrackingWorkflowInstance takes only the GUID. Save
' stores a single WorkflowTrackingItem rather than a whole WorkflowTracking. FromXml forwards to
' the model type with this provider.
Namespace Model.Providers

    Public MustInherit Class WorkflowTracking
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Workflow.WorkflowTracking)

        Public MustOverride Function LoadSqlTrackingWorkflowInstance(ByVal persistanceDBConnectionString As System.String, ByVal workflowInstance As System.Guid) As GartaNia.Fundamentals.Model.Workflow.WorkflowTracking
        Public MustOverride Sub DeleteWorkflowInstance(ByVal persistanceDBConnectionString As System.String, ByVal workflowInstanceInternalId As System.Int64)
        Public MustOverride Sub DeleteWorkflowInstance(ByVal persistanceDBConnectionString As System.String, ByVal workflowInstanceGUID As System.Guid)
        Public MustOverride Function Save(ByVal tracking As GartaNia.Fundamentals.Model.Workflow.WorkflowTrackingItem) As Integer
        Public MustOverride Function LoadTrackingWorkflowInstance(ByVal workflowInstance As System.Guid) As GartaNia.Fundamentals.Model.Workflow.WorkflowTracking

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Workflow.WorkflowTracking
            Return GartaNia.Fundamentals.Model.Workflow.WorkflowTracking.FromXml(Me.Provider, currentElement)
        End Function

    End Class

End Namespace
