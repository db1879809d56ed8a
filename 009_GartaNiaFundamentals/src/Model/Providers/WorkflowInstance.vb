' Declares the provider contract for workflow instances. It covers loading by integer id or by a
' GUID given as a string, saving, recording start and completion, and listing instances not yet
' started or running. Subclasses implement each MustOverride member, and FromXml forwards to the
' model type with this provider.
Imports GartaNia.Fundamentals.Model.Workflow

Namespace Model.Providers

    Public MustInherit Class WorkflowInstance
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Workflow.WorkflowInstance)

        Public MustOverride Function LoadById(ByVal workflowInstanceId As Integer) As GartaNia.Fundamentals.Model.Workflow.WorkflowInstance
        Public MustOverride Function LoadByGUID(ByVal workflowInstance As String) As GartaNia.Fundamentals.Model.Workflow.WorkflowInstance
        Public MustOverride Function Save(ByVal workflowInstance As GartaNia.Fundamentals.Model.Workflow.WorkflowInstance) As Integer
        ''' <summary>
        ''' Both record methods return a DateTime from the implementation rather than taking one
        ''' from the caller. The completion call also receives whether the instance was terminated.
        ''' </summary>
        Public MustOverride Function SaveStartedInformation(ByVal workflowInstance As GartaNia.Fundamentals.Model.Workflow.WorkflowInstance) As DateTime
        Public MustOverride Function SaveCompletedInformation(ByVal workflowInstance As GartaNia.Fundamentals.Model.Workflow.WorkflowInstance, ByVal isTerminated As Boolean) As DateTime
        Public MustOverride Function LoadNotStarted() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.WorkflowInstance)

        Public MustOverride Function LoadRunningNew() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.WorkflowInstance)


        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Workflow.WorkflowInstance
            Return GartaNia.Fundamentals.Model.Workflow.WorkflowInstance.FromXml(Me.Provider, currentElement)
        End Function

    End Class

End Namespace
