' Keeps one shared list of activity events for a single tracked workflow instance.
' ReloadTrackingInformation fetches the instance through TrackingDBFunctions.GetWorkflow, turns
' each ActivityTrackingRecord into a DisplayEventItem via AddActivityTrackingRecord, and sorts the
' list by Id, newest first. The same pass records the latest execution status for each qualified
' activity name in ActivityStatusList. For that reason Clear empties both collections together.
Imports System.Workflow.Activities
Imports System.Workflow.Runtime.Tracking
Imports System.Collections.Generic
Imports GartaNia.Client.Common
Imports GartaNia.Workflow.Common
''' <summary>
''' implements a list of display Activity/ events.
''' </summary>
Public Class DisplayEventItemList
    Private Shared _Instance As DisplayEventItemList
    Private _DisplayEventItemList As New DisplayEventItemBindingList
    Private _ActivityStatusList As Dictionary(Of String, ActivityStatusInfo)
    Private _SqlTrackingWorkflowInstance As SqlTrackingWorkflowInstance

    Public Shared Function GetInstance() As DisplayEventItemList
        ' Multi-threading - note threadsafe version left as an exercise for the reader.
        If _Instance Is Nothing Then
            _Instance = New DisplayEventItemList
        End If
        Return _Instance
    End Function

    Friend ReadOnly Property ActivityStatusList() As Dictionary(Of String, ActivityStatusInfo)
        Get
            If _ActivityStatusList Is Nothing Then
                _ActivityStatusList = New Dictionary(Of String, ActivityStatusInfo)
            End If
            Return _ActivityStatusList
        End Get

    End Property


    Public Sub ReloadTrackingInformation(ByVal workflowInstanceId As Guid,
                                         Optional ByVal eventList As DisplayEventItemBindingList = Nothing)
        ' A supplied list replaces the held one and goes on being filled by later calls that pass
        ' none.
        If Not eventList Is Nothing Then _DisplayEventItemList = eventList

        Dim trackingInstance As SqlTrackingWorkflowInstance = TrackingDBFunctions.GetWorkflow(workflowInstanceId)

        ' A missing or failed lookup empties both events and statuses instead of keeping the
        ' previous instance's data.
        If (trackingInstance Is Nothing) Then
            Me.Clear()
            Return
        End If

        If Not _SqlTrackingWorkflowInstance Is Nothing Then
            ' For the instance already held, events from index Count - 1 of the displayed list
            ' onward are appended and the list is resorted, instead of being rebuilt.
            If trackingInstance.WorkflowInstanceId.Equals(_SqlTrackingWorkflowInstance.WorkflowInstanceId) Then
                Dim iNext As Integer = _DisplayEventItemList.Count - 1
                Dim iLast As Integer = trackingInstance.ActivityEvents.Count - 1
                For i As Integer = iNext To iLast
                    AddActivityTrackingRecord(trackingInstance.ActivityEvents(i))
                Next i
                _DisplayEventItemList.Sort("Id", System.ComponentModel.ListSortDirection.Descending)
                Return
            End If
        End If

        Me.Clear()
        ' A failure partway through is shown in a message box, and the events added before it stay
        ' in the list.
        Try
            For Each record As ActivityTrackingRecord In trackingInstance.ActivityEvents
                AddActivityTrackingRecord(record)
            Next
            _DisplayEventItemList.Sort("Id", System.ComponentModel.ListSortDirection.Descending)
        Catch ex As Exception
            MyApplication.MsgBox(ex, MsgBoxStyle.OkOnly, "Exception while loading ActivityEvents", Nothing, "")
        End Try
    End Sub

    Private Sub AddActivityTrackingRecord(ByVal record As ActivityTrackingRecord)
        _DisplayEventItemList.Add(New DisplayEventItem(record))

        ' Records whose short name is empty still join the event list but are left out of
        ' ActivityStatusList.
        Dim activityName As String = ActivitySharedMethods.GetShortName(record.QualifiedName, False)

        If Not String.IsNullOrEmpty(activityName) Then
            Dim statusInfo As New ActivityStatusInfo(record.QualifiedName, record.ExecutionStatus.ToString)

            ' A later record for the same qualified name overwrites the earlier one, so each
            ' activity ends with the status of its last record in ActivityEvents order.
            If Not Me.ActivityStatusList.ContainsKey(record.QualifiedName) Then
                Me.ActivityStatusList.Add(record.QualifiedName, statusInfo)
            Else
                Me.ActivityStatusList.Item(record.QualifiedName) = statusInfo
            End If
        End If
    End Sub

    Private Sub Clear()
        _DisplayEventItemList.Clear()
        If Not _ActivityStatusList Is Nothing Then
            _ActivityStatusList.Clear()
        End If
    End Sub

End Class

Public Class DisplayEventItemBindingList
    Inherits Fundamentals.Objects.BindingListBase(Of DisplayEventItem)

    ''' <summary>
    ''' Orders by EventDateTime, newest first, whereas ReloadTrackingInformation uses the keyed
    ''' overload on Id.
    ''' </summary>
    Public Overloads Sub Sort()
        MyBase.Sort("EventDateTime", System.ComponentModel.ListSortDirection.Descending)

    End Sub
End Class
