' Defines a workflow activity over PublishDocumentActivityData whose only custom behaviour is the
' BeforeExecute override, which hands the data's DocumentPublisher to ApplyLocalPublisherData.
Imports System.Drawing
Imports System.Workflow.Activities
Imports System.Workflow.ComponentModel
Imports System.Workflow.ComponentModel.Compiler
Imports System.Workflow.ComponentModel.Design
Imports System.Workflow.ComponentModel.Serialization
Imports System.Workflow.Runtime
Imports System.Workflow.Runtime.Hosting
Imports GartaNia.Workflow.ActivityDataV1
Imports GartaNia.Workflow.Common

''' <summary>
''' The toolbox icon is an embedded resource found through BaseSequenceActivity's assembly and
''' namespace, and GartaniaActivityValidator runs whenever the workflow is validated.
''' </summary>
<ToolboxBitmap(GetType(BaseSequenceActivity), "Tick_16x16.png")> _
<ActivityValidator(GetType(GartaniaActivityValidator))> _
Public Class PublishDocumentActivity
    Inherits AtomicActivity(Of PublishDocumentActivityData)

#Region "Protected Methods Must Be Overriden"

    ''' <summary>
    ''' DocumentPublisher is completed from local workflow data before the data goes to the server.
    ''' </summary>
    Protected Overrides Sub BeforeExecute()
        ApplyLocalPublisherData(Data.DocumentPublisher)
    End Sub

#End Region
End Class
