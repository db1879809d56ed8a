' Atomic activity that carries a text message. Validation requires the message to be present. Just
' before execution, the message has its local tags expanded through ApplyLocalTags, so the
' expanded text is what goes on.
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

<ToolboxBitmap(GetType(BaseSequenceActivity), "notebook_edit.png")> _
<ActivityValidator(GetType(GartaniaActivityValidator))> _
Public Class LogEventActivity
    Inherits AtomicActivity(Of LogEventActivityData)

#Region "Protected Methods Must Be Overriden"

    Public Overrides Function GetValidationErrors() As ValidationError()
        Dim ValidationErrorCollection As List(Of ValidationError) = New List(Of ValidationError)

        'Validate text message
        If String.IsNullOrEmpty(Data.TextMessage) Then
            ' Both Nothing and an empty string produce this single error.
            ValidationErrorCollection.Add(ValidationError.GetNotSetValidationError("TextMessage"))
        End If

        Return ValidationErrorCollection.ToArray()
    End Function

    Protected Overrides Sub BeforeExecute()
        ' The stored message is overwritten with its expanded form, so anything reading Data
        ' afterwards no longer sees the raw tags.
        Data.TextMessage = ApplyLocalTags(Data.TextMessage)
    End Sub

#End Region
End Class
