' Declares the provider contract for the methods recorded against a workflow version: list them by
' version id, save one, or delete one by its own id. FromXml forwards to the model type with this
' provider.
Imports GartaNia.Fundamentals.Model.Workflow
Namespace Model.Providers
Public MustInherit Class WorkflowVersionMethod
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Workflow.WorkflowVersionMethod)

    Public MustOverride Function LoadByWorkflowVersionId(ByVal workflowVersionId As System.Int32) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.WorkflowVersionMethod)
    Public MustOverride Sub Delete(ByVal workflowVersionMethodId As System.Int32)
    Public MustOverride Function Save(ByVal workflowVersionMethod As GartaNia.Fundamentals.Model.Workflow.WorkflowVersionMethod) As Integer

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Builds the object from XML alone, passing this provider along.
    ''' </summary>
    Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Workflow.WorkflowVersionMethod
        Return GartaNia.Fundamentals.Model.Workflow.WorkflowVersionMethod.FromXml(Me.Provider, currentElement)
    End Function

End Class
End Namespace
