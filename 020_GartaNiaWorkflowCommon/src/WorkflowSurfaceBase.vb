' Abstract base for surfaces that collect a workflow's activities in designer or runtime mode.
' RegisterActivity finds the workflow that owns an activity. When that workflow's Tag holds an
' IWorkflowSurface, it hands the activity to that surface's AddActivity; otherwise the call does
' nothing. Subclasses supply StartDesignerMode and AddActivity.
Imports System.Workflow.ComponentModel

Public MustInherit Class WorkflowSurfaceBase
    Implements IWorkflowSurface

    Public Shared Sub RegisterActivity(activity As Activity, isDesignerMode As Boolean)
        ' GetParentWorkflow throws when the activity tree holds no workflow, and that exception
        ' passes out of RegisterActivity unchanged.
        Dim workflow As SequentialWorkflowActivity = GetParentWorkflow(activity)
        If Not workflow Is Nothing AndAlso Not workflow.Tag Is Nothing AndAlso TypeOf workflow.Tag Is IWorkflowSurface Then
            DirectCast(workflow.Tag, IWorkflowSurface).AddActivity(activity, isDesignerMode)
        End If
    End Sub

    ''' <summary>
    ''' An IGartaNiaActivity supplies its workflow directly, without walking further. Other
    ''' activities are followed up through Parent, and reaching the root without a match throws.
    ''' </summary>
    Public Shared Function GetParentWorkflow(activity As Activity) As SequentialWorkflowActivity
        ' Tested before IGartaNiaActivity, so a workflow that also implements that interface is
        ' returned as itself.
        If TypeOf activity Is SequentialWorkflowActivity Then
            Return DirectCast(activity, SequentialWorkflowActivity)
        ElseIf TypeOf activity Is IGartaNiaActivity Then
            Return DirectCast(activity, IGartaNiaActivity).Workflow
        Else
            If Not activity.Parent Is Nothing Then
                Return GetParentWorkflow(activity.Parent)
            Else
                Throw New System.Exception("Not supported parent activity type: " + activity.GetType.FullName)
            End If
        End If
    End Function

    Public MustOverride Sub StartDesignerMode() Implements IWorkflowSurface.StartDesignerMode
    Public MustOverride Sub AddActivity(activity As Activity, isDesignerMode As Boolean) Implements IWorkflowSurface.AddActivity
End Class
