' Declares the provider contract for workflow instance nodes, whose only query, LoadAll, takes a
' WorkflowInstanceFilter2_8. FromXml forwards to the model type with this provider.
Namespace Model.Providers

    Public MustInherit Class WorkflowInstanceNode
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Workflow.WorkflowInstanceNode)

        Public MustOverride Function LoadAll(ByVal filter As WorkflowInstanceFilter2_8) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.WorkflowInstanceNode)

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Workflow.WorkflowInstanceNode
            Return GartaNia.Fundamentals.Model.Workflow.WorkflowInstanceNode.FromXml(Me.Provider, currentElement)
        End Function

    End Class

End Namespace
