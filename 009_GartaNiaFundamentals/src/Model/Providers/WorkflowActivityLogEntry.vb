' Defines the provider contract for workflow activity log entries. Entries can be loaded by id,
' all at once, by document version, or by a tracked item named by an id plus a TableId. The
' contract also covers saving, deleting and an existence check for such an item. Subclasses
' implement each MustOverride member, and the class itself only builds entries from XML.
Imports GartaNia.Fundamentals.Model.Workflow
Namespace Model.Providers
Public MustInherit Class WorkflowActivityLogEntry
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Workflow.WorkflowActivityLogEntry)

    Public MustOverride Function LoadById(ByVal workflowActivityLogEntryId As Integer) As GartaNia.Fundamentals.Model.Workflow.WorkflowActivityLogEntry
    Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.WorkflowActivityLogEntry)
    Public MustOverride Function LoadByDocumentVersion(ByVal documentVersionId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.WorkflowActivityLogEntry)
    Public MustOverride Function LoadByTrackedItem(ByVal itemId As Integer, ByVal itemTableId As GartaNia.Fundamentals.Enums.TableId) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.WorkflowActivityLogEntry)

    Public MustOverride Sub Delete(ByVal workflowActivityLogEntryId As Integer)
    Public MustOverride Function Save(ByVal workflowActivityLogEntry As GartaNia.Fundamentals.Model.Workflow.WorkflowActivityLogEntry) As Integer
    Public MustOverride Function Exists(ByVal itemId As Integer, ByVal itemTableId As GartaNia.Fundamentals.Enums.TableId) As Boolean

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Hands the element to the model type's Shared FromXml, passing this provider along with it.
    ''' </summary>
    Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Workflow.WorkflowActivityLogEntry
        Return GartaNia.Fundamentals.Model.Workflow.WorkflowActivityLogEntry.FromXml(Me.Provider, currentElement)
    End Function

End Class
End Namespace
