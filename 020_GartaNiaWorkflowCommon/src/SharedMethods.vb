' Pairs a Closed-event subscription with its teardown: RegisterForClosedEvent subscribes a
' listener to an activity's Closed status. UnregisterFromClosedEvent takes the event arguments,
' removes that subscription, and then completes the activity's execution context if one exists.
Imports System.Workflow.ComponentModel

Public Class SharedMethods
    Public Shared Sub UnregisterFromClosedEvent(sender As Object, e As ActivityExecutionStatusChangedEventArgs, iEventListener As IActivityEventListener(Of ActivityExecutionStatusChangedEventArgs))
        e.Activity.UnregisterForStatusChange(Activity.ClosedEvent, iEventListener)

        ' sender must be an ActivityExecutionContext; anything else makes DirectCast throw after
        ' the listener has already been removed.
        Dim executionContext As ActivityExecutionContext = DirectCast(sender, ActivityExecutionContext)
        Dim childContext As ActivityExecutionContext = executionContext.ExecutionContextManager.GetExecutionContext(e.Activity)
        ' GetExecutionContext returns Nothing for an activity that has no execution context of its
        ' own, and then there is nothing to complete.
        If childContext IsNot Nothing Then
            executionContext.ExecutionContextManager.CompleteExecutionContext(childContext)
        End If
    End Sub

    Public Shared Sub RegisterForClosedEvent(activity As Activity, iEventListener As IActivityEventListener(Of ActivityExecutionStatusChangedEventArgs))
        activity.RegisterForStatusChange(Activity.ClosedEvent, iEventListener)
    End Sub
End Class
