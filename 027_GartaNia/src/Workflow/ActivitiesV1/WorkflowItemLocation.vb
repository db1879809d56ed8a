' Says where a workflow item is found: either by a location type relative to the workflow's base
' object, or by a fixed id and node type. IsValid accepts either way, and IsLocationTypeAvailable
' holds the table of which location types suit which base object and target.
Imports System.Runtime.Serialization
Imports GartaNia.Fundamentals.Enums

Namespace Workflow.ActivitiesV1
    <Serializable>
    <DataContract>
    Public Class WorkflowItemLocation

        Private _LocationType As WorkflowItemLocationType
        <DataMember()>
        Public Property LocationType() As WorkflowItemLocationType
            Get
                Return _LocationType
            End Get
            Set(ByVal value As WorkflowItemLocationType)
                _LocationType = value
            End Set
        End Property

        Private _HardcodedId As Integer
        <DataMember()>
        Public Property HardcodedId() As Integer
            Get
                Return _HardcodedId
            End Get
            Set(ByVal value As Integer)
                _HardcodedId = value
            End Set
        End Property

        Private _HardcodedNodeType As NodeType
        <DataMember()>
        Public Property HardcodedNodeType() As NodeType
            Get
                Return _HardcodedNodeType
            End Get
            Set(ByVal value As NodeType)
                _HardcodedNodeType = value
            End Set
        End Property

        Public Function IsValid(workflowBaseTableId As TableId, objectToLocate As TableId) As Boolean
            ' An enum compared to Nothing is compared to its zero value. A non-zero type must be
            ' available for the two tables; a zero type needs a HardcodedId above 0 and a non-zero
            ' node type.
            Return (LocationType <> Nothing AndAlso IsLocationTypeAvailable(LocationType, workflowBaseTableId, objectToLocate)) OrElse (LocationType = Nothing AndAlso HardcodedId > 0 AndAlso HardcodedNodeType <> Nothing)
        End Function

        Public Shared Function IsLocationTypeAvailable(workflowItemLocationType As WorkflowItemLocationType, workflowBaseTableId As TableId, objectToLocate As TableId) As Boolean
            Select Case workflowItemLocationType
                Case WorkflowItemLocationType.Hardcoded
                    Return True
                Case WorkflowItemLocationType.WorkflowBaseLocation
                    ' A Document base is true for any target; a Folder base is true only for a
                    ' Folder target.
                    Return workflowBaseTableId = TableId.Document OrElse (workflowBaseTableId = TableId.Folder AndAlso objectToLocate = TableId.Folder)
                Case WorkflowItemLocationType.WorkflowBase
                    ' True only for a Folder base with a Document or Folder target; e.g. a
                    ' Document base with a Folder target gives False here but True for
                    ' WorkflowBaseLocation.
                    Return (workflowBaseTableId = TableId.Folder AndAlso objectToLocate = TableId.Document) Or (workflowBaseTableId = TableId.Folder AndAlso objectToLocate = TableId.Folder)
                Case Else
                    Return False
            End Select
        End Function

    End Class
End Namespace
