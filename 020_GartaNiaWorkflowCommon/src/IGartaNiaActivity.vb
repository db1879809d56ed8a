' Declares the contracts for workflow activities and their fields. Each activity exposes its
' owning sequential workflow, a name and a table id. Event activities add an optional number, and
' a field holds one value slot per supported type.
Imports System.Workflow.Activities
Imports System.Workflow.ComponentModel

Public Interface IGartaNiaActivity
    ReadOnly Property Workflow As SequentialWorkflowActivity
    ReadOnly Property ActivityName As String
    ReadOnly Property WorkflowBasedOnTableId As Integer
End Interface

Public Interface IGartaNiaEventActivity
    Inherits IGartaNiaActivity, IEventActivity

    Property EventNumber As Integer?
End Interface

'IGartaNias variables interface
Public Interface IGartaNiaField
    Property FieldName As String
    Property FieldType As String
    Property FieldValueString As String
    ''' <summary>
    ''' The value slots are nullable, so an unset slot can be told apart from zero or False.
    ''' </summary>
    Property FieldValueInteger As Integer?
    Property FieldValueDouble As System.Double?
    Property FieldValueDate As DateTime?
    Property FieldValueBoolean As Boolean?
    ReadOnly Property FiledValue As Object

    Property AddParentPrefix As Boolean
    Property IsBuiltInField As Boolean
End Interface
