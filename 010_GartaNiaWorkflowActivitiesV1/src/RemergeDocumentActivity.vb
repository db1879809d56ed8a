' AtomicActivity over RemergeDocumentActivityData; its only addition is passing DocumentPublisher
' through ApplyLocalPublisherData after the base BeforeExecute has run.
Imports GartaNia.Workflow.Common
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Workflow.Common.ErrorHandling



<System.Drawing.ToolboxBitmap(GetType(BaseSequenceActivity), "Publish_16x16.png")>
<System.Workflow.ComponentModel.Compiler.ActivityValidatorAttribute(GetType(GartaniaActivityValidator))>
Public Class RemergeDocumentActivity
    Inherits AtomicActivity(Of RemergeDocumentActivityData)

    Protected Overrides Sub BeforeExecute()
        MyBase.BeforeExecute()
        ApplyLocalPublisherData(Data.DocumentPublisher)
    End Sub
End Class
