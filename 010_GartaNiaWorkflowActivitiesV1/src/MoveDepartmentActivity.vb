' Validation for an AtomicActivity over MoveDepartmentData, which adds no execution hooks of its
' own. TargetLocation and ItemToMove are checked with IsValid for the workflow's base table and
' the Folder table id, not the OU table id.
Imports GartaNia.Workflow.Common
Imports GartaNia.Workflow.Common.ErrorHandling
Imports GartaNia.Fundamentals.Enums.WFFundamentalEnums
Imports GartaNia.Fundamentals.Enums


<System.Drawing.ToolboxBitmap(GetType(BaseSequenceActivity), "Move_16x16.png")>
<System.Workflow.ComponentModel.Compiler.ActivityValidatorAttribute(GetType(GartaniaActivityValidator))> Public Class MoveDepartmentActivity
    Inherits AtomicActivity(Of MoveDepartmentData)

    ''' <summary>
    ''' The target is checked first, so when both are invalid the TargetLocation error comes before
    ''' the ItemToMove error in the returned array.
    ''' </summary>
    Public Overrides Function GetValidationErrors() As System.Workflow.ComponentModel.Compiler.ValidationError()
        Dim validationErrors As New List(Of System.Workflow.ComponentModel.Compiler.ValidationError)

        If Not Data.TargetLocation.IsValid(WorkflowBasedOnTableId, Fundamentals.Enums.TableId.Folder) Then
            validationErrors.Add(System.Workflow.ComponentModel.Compiler.ValidationError.GetNotSetValidationError("TargetLocation"))
        End If

        If Not Data.ItemToMove.IsValid(WorkflowBasedOnTableId, Fundamentals.Enums.TableId.Folder) Then
            validationErrors.Add(System.Workflow.ComponentModel.Compiler.ValidationError.GetNotSetValidationError("ItemToMove"))
        End If

        Return validationErrors.ToArray()
    End Function


End Class
