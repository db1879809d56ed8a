' Contract for a surface that can enter designer mode and accept added activities.
Imports System.Workflow.ComponentModel

Public Interface IWorkflowSurface
    Sub StartDesignerMode()
    Sub AddActivity(activity As Activity, isDesignerMode As Boolean)
End Interface
