' Logs an event on the server through the atomic activity's web service call. It resolves tags in
' the body first and does no result handling of its own.
Imports GartaNia.Fundamentals.Enums
Imports System.Workflow.ComponentModel.Compiler

<System.Workflow.ComponentModel.Compiler.ActivityValidator(GetType(GartaniaActivityValidator))>
<System.Drawing.ToolboxBitmap(GetType(BaseSequenceActivity), "notebook_edit.png")>
Public Class LogEventOnServerActivity
    Inherits AtomicActivity(Of LogEventOnServerActivityData)

    Public Overrides Function GetValidationErrors() As ValidationError()
        Dim errors As New List(Of ValidationError)

        ' Each missing field adds its own error, so an activity with none of the three set reports
        ' three errors.
        If String.IsNullOrEmpty(Data.Body) Then errors.Add(ValidationError.GetNotSetValidationError("Body"))
        If String.IsNullOrEmpty(Data.PathToFile) Then errors.Add(ValidationError.GetNotSetValidationError("PathToFile"))
        If String.IsNullOrEmpty(Data.EventLogSource) Then errors.Add(ValidationError.GetNotSetValidationError("EventLogSource"))

        Return errors.ToArray()
    End Function

    Protected Overrides Sub BeforeExecute()
        MyBase.BeforeExecute()

        ' Body is overwritten with the resolved text before the base class serializes Data, so the
        ' server receives the resolved text.
        Data.Body = ApplyLocalTags(Data.Body)
    End Sub
End Class
