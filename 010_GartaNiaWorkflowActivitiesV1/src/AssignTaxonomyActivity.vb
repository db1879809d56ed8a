' Atomic workflow activity whose data refers to a journal item. Its only logic of its own is
' design-time validation, which reports JournalItem as not set when the id is missing. Execution
' and the typed Data come from the AtomicActivity base.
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
Imports GartaNia.Workflow.ActivityDataV1
Imports GartaNia.Workflow.Common

<ToolboxBitmap(GetType(BaseSequenceActivity), "Journal_16x16.png")> _
<ActivityValidator(GetType(GartaniaActivityValidator))> _
Public Class AssignTaxonomyActivity
    Inherits AtomicActivity(Of AssignTaxonomyActivityData)

#Region "Protected Methods Must Be Overriden"

    Public Overrides Function GetValidationErrors() As ValidationError()
        Dim ValidationErrorCollection As New List(Of ValidationError)

        ' Any id of 0 or below counts as not set, including the 0 a numeric field holds before
        ' anything is assigned.
        If Me.Data.JournalItemId <= 0 Then
            ValidationErrorCollection.Add(ValidationError.GetNotSetValidationError("JournalItem"))
        End If

        Return ValidationErrorCollection.ToArray()
    End Function

#End Region
End Class
