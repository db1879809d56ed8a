' The tracked-workflow view of the studio's TrackingInfo form, written from its calls
' (OpenWorkflow, HighlightActivity): the plainest working form, the workflow's activities as a
' tree in which the activity being looked at is selected.
Imports System.Workflow.ComponentModel

Namespace Global.GartaNia.SharedControls

    Public Class ViewHost
        Inherits UserControl

        Private ReadOnly ActivityTreeView As New TreeView With {.Dock = DockStyle.Fill, .HideSelection = False}

        Public Sub New()
            Controls.Add(ActivityTreeView)
        End Sub

        ''' <summary>Shows the activities of the workflow definition.</summary>
        Public Sub OpenWorkflow(workflowDefinition As Activity)
            ActivityTreeView.BeginUpdate()
            ActivityTreeView.Nodes.Clear()
            If workflowDefinition IsNot Nothing Then
                ActivityTreeView.Nodes.Add(CreateNode(workflowDefinition))
                ActivityTreeView.ExpandAll()
            End If
            ActivityTreeView.EndUpdate()
        End Sub

        Private Function CreateNode(activity As Activity) As TreeNode
            Dim node As New TreeNode(String.Format("{0} ({1})", activity.Name, activity.GetType().Name)) With {.Name = activity.Name, .Tag = activity}
            Dim composite As CompositeActivity = TryCast(activity, CompositeActivity)
            If composite IsNot Nothing Then
                For Each child As Activity In composite.Activities
                    node.Nodes.Add(CreateNode(child))
                Next
            End If
            Return node
        End Function

        ''' <summary>Selects the activity named activityName; an empty name clears the selection.</summary>
        Public Sub HighlightActivity(activityName As String)
            ActivityTreeView.SelectedNode = Nothing
            If String.IsNullOrEmpty(activityName) Then Return
            Dim found As TreeNode() = ActivityTreeView.Nodes.Find(activityName, True)
            If found.Length > 0 Then
                ActivityTreeView.SelectedNode = found(0)
                found(0).EnsureVisible()
            End If
        End Sub

    End Class

End Namespace
