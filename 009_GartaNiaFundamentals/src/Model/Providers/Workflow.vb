' Abstract workflow store whose subclasses implement loading by several keys, saving, copying,
' disabling, deleting, starting a workflow on a record, name checks and related object type ids.
' Besides the constructor, FromXml is the one concrete member and forwards the element with
' Me.Provider to the model class's shared parser.
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Part

Namespace Model.Providers

    ''' <summary>
    ''' Abstract store for workflows. The namespace Model.Workflow and this class share the name, so
    ''' the model type is written out as Model.Workflow.Workflow.
    ''' </summary>
    Public MustInherit Class Workflow
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Workflow.Workflow)

        ''' <summary>
        ''' loadExtendedData is passed through to the implementation by LoadAll, LoadById and
        ''' LoadByTableId.
        ''' </summary>
        Public MustOverride Function LoadAll(loadExtendedData As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.Workflow)
        Public MustOverride Function LoadById(workflowId As Integer, loadExtendedData As Boolean) As GartaNia.Fundamentals.Model.Workflow.Workflow
        Public MustOverride Sub Delete(workflowId As Integer)
        ''' <summary>
        ''' Disable returns a Boolean, unlike Delete, which returns nothing.
        ''' </summary>
        Public MustOverride Function Disable(workflowId As Integer) As Boolean
        Public MustOverride Function Save(workflow As GartaNia.Fundamentals.Model.Workflow.Workflow) As Integer
        ''' <summary>
        ''' Copy takes a source id and a new name and returns a Workflow, while
        ''' CopyPermissionAndTypes below works on an existing target id.
        ''' </summary>
        Public MustOverride Function Copy(sourceWorkflowId As Integer, newName As String) As GartaNia.Fundamentals.Model.Workflow.Workflow
        Public MustOverride Function LoadByTableId(tableId As TableId, loadExtendedData As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.Workflow)
        ''' <summary>
        ''' Start takes the workflow, the record and its table, a customData string, a list of parts
        ''' and a user id, and returns an Integer whose meaning is set by the implementation.
        ''' </summary>
        Public MustOverride Function Start(workflowId As Integer, recordId As Integer, tableId As TableId, customData As String, partList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Part.Part), userId As Integer) As Integer
        Public MustOverride Function CheckName(workflowId As Integer, name As String) As Boolean
        ''' <summary>
        ''' LoadType is nested in the model Workflow class, hence its fully qualified name.
        ''' </summary>
        Public MustOverride Function LoadByLoadType(loadType As GartaNia.Fundamentals.Model.Workflow.Workflow.LoadType, tableId As TableId) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.Workflow)
        Public MustOverride Function LoadCheckedByRecordIdTableId(recordId As Integer, tableId As TableId) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.Workflow)
        ''' <summary>
        ''' The ids arrive as a single String, so the implementation defines their separator and
        ''' format.
        ''' </summary>
        Public MustOverride Function LoadByTableIdListIDs(idList As String, tableId As TableId) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.Workflow)
        ''' <summary>
        ''' Pairs with SaveRelatedObjectTypeIds below over the same workflow id and TableId,
        ''' exchanging an Integer array.
        ''' </summary>
        Public MustOverride Function LoadRelatedObjectTypeIds(workflowId As Integer, tableId As TableId) As Integer()
        Public MustOverride Sub SaveRelatedObjectTypeIds(workflowId As Integer, tableId As TableId, ids As Integer())
        Public MustOverride Function LoadByExternalPublishSiteId(externalPublishSiteId As Integer, workflowExternalSiteRelationType As GartaNia.Fundamentals.Model.Workflow.WorkflowExternalSiteRelationType, relationExists As Boolean, ignorePermissions As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.Workflow)
        Public MustOverride Function LoadForExternalPublish() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.Workflow)
        ''' <summary>
        ''' The two Boolean flags select whether permissions, types or both go from workflowId to
        ''' targetWorkflowId.
        ''' </summary>
        Public MustOverride Sub CopyPermissionAndTypes(workflowId As Integer, targetWorkflowId As Integer, copyPermissions As Boolean, copyTypes As Boolean, userId As Integer)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Workflow.Workflow
            Return GartaNia.Fundamentals.Model.Workflow.Workflow.FromXml(Me.Provider, currentElement)
        End Function

    End Class


End Namespace
