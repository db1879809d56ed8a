' Declares the provider contract for workflow versions. It covers lookup by id or published file
' name, the latest version or latest published version of a workflow, and all versions of a
' workflow, plus save and delete. FromXml forwards to the model type with this provider.
Namespace Model.Providers

    Public MustInherit Class WorkflowVersion
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Workflow.WorkflowVersion)


        ''' <summary>
        ''' Overloads makes LoadById, Delete and Save overload any same-named base members by
        ''' signature instead of hiding them by name.
        ''' </summary>
        Public MustOverride Overloads Function LoadById(ByVal workflowVersionId As System.Int32) As GartaNia.Fundamentals.Model.Workflow.WorkflowVersion
        Public MustOverride Function LoadByPublishedFileName(ByVal publishedFileName As System.String) As GartaNia.Fundamentals.Model.Workflow.WorkflowVersion
        Public MustOverride Overloads Sub Delete(ByVal workflowVersionId As System.Int32)
        Public MustOverride Overloads Function Save(ByVal workflowVersion As GartaNia.Fundamentals.Model.Workflow.WorkflowVersion) As Integer
        Public MustOverride Function LoadLatestVersion(ByVal workflowId As System.Int32) As GartaNia.Fundamentals.Model.Workflow.WorkflowVersion
        Public MustOverride Function LoadLatestPublishedVersion(ByVal workflowId As System.Int32) As GartaNia.Fundamentals.Model.Workflow.WorkflowVersion
        Public MustOverride Function LoadByWorkflowId(ByVal workflowId As System.Int32) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.WorkflowVersion)

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Workflow.WorkflowVersion
            Return GartaNia.Fundamentals.Model.Workflow.WorkflowVersion.FromXml(Me.Provider, currentElement)
        End Function

    End Class

End Namespace
