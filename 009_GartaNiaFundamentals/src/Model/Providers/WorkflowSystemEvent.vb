' Declares the provider contract for links between workflows and system events, keyed by the pair
' of workflow id and system event id. Rows can be listed by either id, by both, or all at once,
' and Delete takes the same pair. Unlike the Save methods of the other providers here, this Save
' returns nothing. FromXml forwards to the model type with this provider.
Namespace Model.Providers

    Public MustInherit Class WorkflowSystemEvent
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent)

        Public MustOverride Sub Delete(ByVal workflowId As System.Int32, ByVal systemEventId As System.Int32)
        Public MustOverride Sub Save(ByVal workflowSystemEvent As GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent)
        Public MustOverride Function LoadByWorkflowId(ByVal workflowId As System.Int32) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent)
        Public MustOverride Function LoadBySystemEventId(ByVal systemEventId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent)
        ''' <summary>
        ''' Returns a list even for a full pair, so callers must handle zero or more matches.
        ''' </summary>
        Public MustOverride Function LoadByIds(ByVal workflowId As System.Int32, ByVal systemEventId As System.Int32) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent)
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent)

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent
            Return GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent.FromXml(Me.Provider, currentElement)
        End Function

    End Class

End Namespace
