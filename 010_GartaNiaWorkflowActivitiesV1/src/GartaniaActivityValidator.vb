Imports System.Workflow.ComponentModel.Compiler

''' <summary>
''' Validator of the activities: the checks of a composite activity, followed by the errors that
''' the activity itself reports through SimpleActivity.GetValidationErrors (for example a missing
''' name or location in its data).
''' </summary>
Public Class GartaniaActivityValidator
    Inherits CompositeActivityValidator

    Public Overrides Function Validate(ByVal manager As ValidationManager, ByVal obj As Object) As ValidationErrorCollection
        Dim errors As ValidationErrorCollection = MyBase.Validate(manager, obj)

        Dim activity As SimpleActivity = TryCast(obj, SimpleActivity)
        If activity IsNot Nothing Then
            errors.AddRange(activity.GetValidationErrors())
        End If

        Return errors
    End Function
End Class
