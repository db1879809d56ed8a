' Declares the storage contract for links between workflows and external publish sites. Links are
' loaded by id or by site, and removed either by link id or by the site, workflow and
' relation-type triple. Concrete providers implement each MustOverride member, and FromXml
' forwards to the model type together with this provider.
Namespace Model.Providers
Public MustInherit Class WorkflowExternalSiteRelation
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Workflow.WorkflowExternalSiteRelation)

    Public MustOverride Function LoadById(ByVal workflowExternalSiteRelationId As Integer) As GartaNia.Fundamentals.Model.Workflow.WorkflowExternalSiteRelation
    Public MustOverride Function LoadBySiteId(ByVal externalPublishSiteId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.WorkflowExternalSiteRelation)
    Public MustOverride Sub Delete(ByVal workflowExternalSiteRelationId As Integer)
    ''' <summary>
    ''' Removes by the triple, so callers need not know the link's own id.
    ''' </summary>
    Public MustOverride Sub Delete(ByVal externalPublishSiteId As Integer, ByVal workflowId As Integer, ByVal workflowExternalSiteRelationType As GartaNia.Fundamentals.Model.Workflow.WorkflowExternalSiteRelationType)
    Public MustOverride Function Save(ByVal workflowExternalSiteRelation As GartaNia.Fundamentals.Model.Workflow.WorkflowExternalSiteRelation) As Integer

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Workflow.WorkflowExternalSiteRelation
        Return GartaNia.Fundamentals.Model.Workflow.WorkflowExternalSiteRelation.FromXml(Me.Provider, currentElement)
    End Function

End Class
End Namespace
