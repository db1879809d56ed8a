' Builds the shared list of tracked workflow instances, each paired with its workflow definition.
' ReloadTrackingInformation asks TrackingDBFunctions.GetWorkflows for the instances matching the
' filter and looks up each one's definition through FindWorkflow. It then sorts the result by
' WorkflowInstanceInternalId, descending. Definitions are loaded once through LoadedWorkflows and
' stay cached until a lookup misses, which forces one reload.
Imports System.Workflow.Runtime.Tracking
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Objects
''' <summary>
''' implements a list of display un-/ and completed workflows.
''' </summary>
Public Class DisplayWorkflowList
    Private Shared _Instance As DisplayWorkflowList
    Private _DisplayedWorkflows As List(Of SqlTrackingWorkflowInstance) = Nothing
    Private _DisplayWorkflowItemBindingList As DisplayWorkflowItemBindingList
    Private _WorkflowList As GartaNiaObjectList(Of Fundamentals.Model.Workflow.Workflow)

    Public Shared Function GetInstance() As DisplayWorkflowList
        ' Multi-threading - note threadsafe version left as an exercise for the reader.
        If _Instance Is Nothing Then
            _Instance = New DisplayWorkflowList
        End If
        Return _Instance
    End Function

    Private ReadOnly Property LoadedWorkflows() As GartaNiaObjectList(Of Fundamentals.Model.Workflow.Workflow)
        Get
            If _WorkflowList Is Nothing Then
                _WorkflowList = Fundamentals.Model.Workflow.Workflow.LoadAll(My.Application.Provider, False)
            End If
            Return _WorkflowList
        End Get
    End Property

    Public Sub ReloadTrackingInformation(ByVal filter As ITrackingWFFilter, Optional ByVal workflowList As DisplayWorkflowItemBindingList = Nothing)
        ' The result can be reached only through a list the caller passes in, because without one
        ' a new list is built and no member exposes it.
        If Not workflowList Is Nothing Then
            _DisplayWorkflowItemBindingList = workflowList
        Else
            _DisplayWorkflowItemBindingList = New DisplayWorkflowItemBindingList
        End If

        _DisplayWorkflowItemBindingList.Clear()

        ' A failed query yields an empty or partial list, so the display empties instead of
        ' showing an error.
        _DisplayedWorkflows = TrackingDBFunctions.GetWorkflows(filter)
        For Each trackingInstance As SqlTrackingWorkflowInstance In _DisplayedWorkflows
            Dim matchingWorkflow As Fundamentals.Model.Workflow.Workflow = Me.FindWorkflow(trackingInstance)
            _DisplayWorkflowItemBindingList.Add(New DisplayWorkflowItem(trackingInstance, matchingWorkflow))
        Next
        _DisplayWorkflowItemBindingList.Sort()
    End Sub

    Private Function FindWorkflow(ByVal trackingInstance As SqlTrackingWorkflowInstance) As Fundamentals.Model.Workflow.Workflow
        For Each candidate As Fundamentals.Model.Workflow.Workflow In LoadedWorkflows
            ' Matches when the definition's GUID text occurs in the runtime type name after its
            ' first character, so a name that starts with the GUID does not match.
            If trackingInstance.WorkflowType.Name.IndexOf(candidate.GUID) > 0 Then
                Return candidate
            End If
        Next

        ' Search in reloaded Workflows
        _WorkflowList = Nothing
        ' With the cache cleared, LoadedWorkflows fetches every definition again, so one added
        ' since the first load can still be found; each miss costs a full reload.
        For Each candidate As Fundamentals.Model.Workflow.Workflow In LoadedWorkflows
            If trackingInstance.WorkflowType.Name.IndexOf(candidate.GUID) > 0 Then
                Return candidate
            End If
        Next
        ' The DisplayWorkflowItem is then built without a definition.
        Return Nothing
    End Function

End Class

Public Class DisplayWorkflowItemBindingList
    Inherits BindingListBase(Of DisplayWorkflowItem)

    Public Overloads Sub Sort()
        MyBase.Sort("WorkflowInstanceInternalId", System.ComponentModel.ListSortDirection.Descending)

    End Sub
End Class
