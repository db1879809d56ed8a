Imports System.Workflow.ComponentModel
Imports System.Workflow.ComponentModel.Design
Imports System.Workflow.Activities
Imports System.Workflow.Activities.Rules
Imports GartaNia.Workflow.Common


Public NotInheritable Class CustomActivityDesigner
    Inherits ActivityDesigner


    Public Sub New()
    End Sub

    Protected Overrides Sub Initialize(ByVal activity As Activity)
        MyBase.Initialize(activity)
        WorkflowSurfaceBase.RegisterActivity(activity, False)
    End Sub
End Class
