Imports System.Drawing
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

''' <summary>
''' Sends its data to the server unchanged. Unlike the other activities here, it carries no
''' GartaniaActivityValidator attribute.
''' </summary>
<ToolboxBitmap(GetType(BaseSequenceActivity), "DeleteDocumentActivity.png")> _
Public Class DeleteDocumentActivity
    Inherits AtomicActivity(Of DeleteDocumentActivityData)

End Class
