' Atomic activity that moves a form to a workflow node. Its only logic of its own checks that the
' destination is a workflow with a positive id.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Linq
Imports System.Workflow.Activities
Imports System.Workflow.ComponentModel
Imports System.Workflow.ComponentModel.Compiler
Imports System.Workflow.ComponentModel.Design
Imports System.Workflow.ComponentModel.Serialization
Imports System.Workflow.Runtime
Imports System.Workflow.Runtime.Hosting
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Workflow.ActivityDataV1
Imports GartaNia.Workflow.Common

<ToolboxBitmap(GetType(BaseSequenceActivity), "Move_16x16.png")> _
<ActivityValidator(GetType(GartaniaActivityValidator))> _
Public Class MoveFormActivity
    Inherits AtomicActivity(Of MoveFormActivityData)

#Region "Public members"

    Public Function IsDestinationCorrect() As Boolean
        ' Any other parent type, or a workflow id of 0 or below, makes the destination incorrect.
        Return (Me.Data.ParentType = NodeType.WorkFlow AndAlso Me.Data.ParentId > 0)
    End Function

#End Region

#Region "Protected Methods Must Be Overriden"

    Public Overrides Function GetValidationErrors() As ValidationError()
        Dim ValidationErrorCollection As New List(Of ValidationError)
        ' The destination is checked only once the activity has a parent. An activity with no
        ' parent validates with an empty error list.
        If Me.Parent IsNot Nothing Then
            'Validate destination property
            If Not IsDestinationCorrect() Then
                ValidationErrorCollection.Add(ValidationError.GetNotSetValidationError("Destination"))
            End If
        End If
        Return ValidationErrorCollection.ToArray()
    End Function

#End Region
End Class
