' AtomicActivity over StartWorkflowActivityData whose only addition is validation. A WorkflowId of
' 0 makes GetValidationErrors report the id as not set.
Imports System.Drawing
Imports System.Workflow.ComponentModel
Imports System.Workflow.ComponentModel.Design
Imports System.Workflow.Activities
Imports System.Workflow.Activities.Rules
Imports GartaNia.Workflow.Common
Imports System.CodeDom
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Workflow.Common.ErrorHandling
Imports System.Xml.Serialization
Imports GartaNia.Workflow.Common.Designers
Imports GartaNia.Workflow.Common.XomlSerializeHelper
Imports GartaNia.Workflow.Common.Designers.ComboBoxes
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors

<System.Drawing.ToolboxBitmap(GetType(BaseSequenceActivity), "Tick_16x16.png")>
<System.Workflow.ComponentModel.Compiler.ActivityValidatorAttribute(GetType(GartaniaActivityValidator))> Public Class StartWorkflowActivity
    Inherits AtomicActivity(Of StartWorkflowActivityData)

    Public Overrides Function GetValidationErrors() As System.Workflow.ComponentModel.Compiler.ValidationError()
        Dim validationErrors As New List(Of System.Workflow.ComponentModel.Compiler.ValidationError)
        ' Zero is the only value rejected; any other WorkflowId, including a negative one, passes
        ' this check and yields an empty array.
        If Data.WorkflowId = 0 Then validationErrors.Add(System.Workflow.ComponentModel.Compiler.ValidationError.GetNotSetValidationError("WorkflowId"))
        Return validationErrors.ToArray()
    End Function
End Class
