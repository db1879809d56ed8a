' Validation for an AtomicActivity over MoveArchiveCabinetData, which adds no execution hooks of
' its own. Both ItemToMove and TargetLocation must pass IsValid for the workflow's base table and
' the OU table id.
Imports GartaNia.Workflow.Common
Imports GartaNia.Workflow.Common.ErrorHandling
Imports GartaNia.Fundamentals.Enums.WFFundamentalEnums
Imports GartaNia.Fundamentals.Enums


<System.Drawing.ToolboxBitmap(GetType(BaseSequenceActivity), "Move_16x16.png")>
<System.Workflow.ComponentModel.Compiler.ActivityValidatorAttribute(GetType(GartaniaActivityValidator))> Public Class MoveArchiveCabinetActivity
    Inherits AtomicActivity(Of MoveArchiveCabinetData)


    ''' <summary>
    ''' Checks the item before the target, so errors appear in that order; each failure adds one
    ''' not-set error, and an empty array means the activity is valid.
    ''' </summary>
    Public Overrides Function GetValidationErrors() As System.Workflow.ComponentModel.Compiler.ValidationError()
        Dim validationErrors As New List(Of System.Workflow.ComponentModel.Compiler.ValidationError)

        If Not Data.ItemToMove.IsValid(WorkflowBasedOnTableId, Fundamentals.Enums.TableId.OU) Then
            validationErrors.Add(System.Workflow.ComponentModel.Compiler.ValidationError.GetNotSetValidationError("ItemToMove"))
        End If
        If Not Data.TargetLocation.IsValid(WorkflowBasedOnTableId, Fundamentals.Enums.TableId.OU) Then

            validationErrors.Add(System.Workflow.ComponentModel.Compiler.ValidationError.GetNotSetValidationError("TargetLocation"))
        End If

        Return validationErrors.ToArray()
    End Function

End Class
