' Declares an AtomicActivity over DeleteDocumentVersionHistoryData with no members of its own; all
' its behaviour is inherited.
Imports GartaNia.Workflow.Common

<System.Drawing.ToolboxBitmap(GetType(BaseSequenceActivity), "DeleteDocumentActivity.png")> Public Class DeleteDocumentVersionHistoryActivity
    Inherits AtomicActivity(Of DeleteDocumentVersionHistoryData)


End Class
