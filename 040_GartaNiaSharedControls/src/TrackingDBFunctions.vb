' Wraps reads and deletes against the workflow tracking database, whose connection string comes
' from ChangeableSettings. Instance lists and single instances come through SqlTrackingQuery, the
' model's tracking objects come through WorkflowTracking, and deletion by internal id runs a
' stored procedure. The reading methods reset the shared LastException when they start, and they
' log failures to the event log and store them there instead of throwing. Callers therefore check
' that field. The two delete methods pass errors up instead.
Imports System
Imports System.Collections.Generic
Imports System.Workflow.Runtime
Imports System.Workflow.Runtime.Tracking
Imports System.Security.Cryptography
Imports System.Data
Imports System.Data.SqlClient
Imports GartaNia.Fundamentals.Objects
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.Client.Common
Public Class TrackingDBFunctions

    ''' <summary>
    ''' This field is shared by all callers and threads, so it reflects only the most recent call
    ''' that set it; GetWorkflows can leave it holding the last of several per-status failures.
    ''' </summary>
    Public Shared LastException As Exception

    ''' <summary>
    ''' this function loads the workflows from the tracking database for a special timeframe and status
    ''' </summary>
    ''' <param name="filter">the timeframe and status to load</param>
    Friend Shared Function GetWorkflows(ByVal filter As ITrackingWFFilter) As List(Of SqlTrackingWorkflowInstance)
        Dim workflowList As New List(Of SqlTrackingWorkflowInstance)
        Try
            LastException = Nothing
            Dim trackingQuery As New SqlTrackingQuery(ChangeableSettings.GetInstance.TrackingDBConnectionString)
            Dim queryOptions As New SqlTrackingQueryOptions()

            ' Both bounds are converted from local time to UTC before the status times are
            ' queried.
            queryOptions.StatusMinDateTime = filter.FromDate.ToUniversalTime()
            ' Adding a day and removing a second makes the upper bound cover the whole last day: a
            ' ToDate at midnight becomes 23:59:59 of that day.
            queryOptions.StatusMaxDateTime = filter.ToDate.AddDays(+1).AddSeconds(-1).ToUniversalTime()

            workflowList.Clear()

            ' With no status chosen, one query runs for each status listed here and the results
            ' are concatenated in this order; a chosen status runs a single query.
            If (filter.Status.IsEmpty) Then
                AddWorkflowsByStatus(workflowList, trackingQuery, queryOptions, WorkflowStatus.Created)
                AddWorkflowsByStatus(workflowList, trackingQuery, queryOptions, WorkflowStatus.Completed)
                AddWorkflowsByStatus(workflowList, trackingQuery, queryOptions, WorkflowStatus.Running)
                AddWorkflowsByStatus(workflowList, trackingQuery, queryOptions, WorkflowStatus.Suspended)
                AddWorkflowsByStatus(workflowList, trackingQuery, queryOptions, WorkflowStatus.Terminated)
            Else
                AddWorkflowsByStatus(workflowList, trackingQuery, queryOptions, filter.Status.WorkflowStatus)
            End If
        Catch ex As Exception
            ' Failures outside the per-status queries, such as reading the filter or the settings,
            ' end up here, and the list returned is empty.
            EventLog.WriteToLog("Exception in GetWorkflows: " & ex.Message,
                                System.Diagnostics.EventLogEntryType.Error, 0, 0)
            LastException = ex
        End Try
        Return workflowList
    End Function

    Private Shared Sub AddWorkflowsByStatus(ByVal workflowList As List(Of SqlTrackingWorkflowInstance), ByVal query As SqlTrackingQuery, ByVal queryOptions As SqlTrackingQueryOptions, ByVal status As WorkflowStatus)
        Try
            ' The options object is shared between calls, so each status overwrites the previous
            ' one before its query runs.
            queryOptions.WorkflowStatus = status
            Dim workflows As IList(Of SqlTrackingWorkflowInstance) = query.GetWorkflows(queryOptions)
            workflowList.AddRange(workflows)
        Catch ex As Exception
            EventLog.WriteToLog(String.Format("Loading workflows with type {0} failed with exception: {1}", status.ToString, ex.Message), System.Diagnostics.EventLogEntryType.Error, 0, 0)
            LastException = ex
        End Try
    End Sub

    ''' <summary>
    ''' Load the workflow tracking with workflowitems
    ''' </summary>
    Public Shared Function GetWorkflowTrackingItems(ByVal workflowInstance As Guid) As GartaNiaObjectList(Of WorkflowTrackingItem)
        Dim connectionString As String = ChangeableSettings.GetInstance.TrackingDBConnectionString

        ' Returns Nothing when the tracking cannot be loaded; the reason is then in LastException
        ' or the event log.
        Dim tracking As WorkflowTracking = GetWorkflowTracking(workflowInstance)
        If Not tracking Is Nothing Then
            Return tracking.Items
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Loads through WorkflowTracking.LoadTrackingWorkflowItems rather than the SQL instance loader
    ''' used by GetWorkflowTracking.
    ''' </summary>
    Public Shared Function GetWorkflow20Tracking(ByVal workflowInstance As Guid) As WorkflowTracking
        LastException = Nothing

        Try

            Dim tracking As WorkflowTracking = WorkflowTracking.LoadTrackingWorkflowItems(MyApplication.Provider, workflowInstance)
            If Not tracking Is Nothing Then
                ' An error reported by the tracking object itself is logged but not copied to
                ' LastException, and the object is still returned.
                If Not tracking.LastException Is Nothing Then
                    EventLog.WriteToLog(
                        String.Format("Loading workflow with GUID {0} failed with exception: {1}",
                                      workflowInstance.ToString,
                                      tracking.LastException.Message),
                                      System.Diagnostics.EventLogEntryType.Error, 0, 0)
                End If
            End If
            Return tracking
        Catch ex As Exception
            EventLog.WriteToLog(
                String.Format("Loading workflow with GUID {0} failed with exception: {1}",
                                      workflowInstance.ToString,
                                      ex.Message),
                                      System.Diagnostics.EventLogEntryType.Error, 0, 0)
            LastException = ex
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' return the workflowTracking for a workflowinstance
    ''' </summary>
    Public Shared Function GetWorkflowTracking(ByVal workflowInstance As Guid) As WorkflowTracking
        Dim connectionString As String = ChangeableSettings.GetInstance.TrackingDBConnectionString

        LastException = Nothing

        Try
            ' Follows the same logging pattern as GetWorkflow20Tracking, but loads the instance
            ' from the tracking database named by the connection string.
            Dim tracking As WorkflowTracking = WorkflowTracking.LoadSqlTrackingWorkflowInstance(MyApplication.Provider, connectionString, workflowInstance)
            If Not tracking Is Nothing Then
                If Not tracking.LastException Is Nothing Then
                    EventLog.WriteToLog(
                        String.Format("Loading workflow with GUID {0} failed with exception: {1}",
                                      workflowInstance.ToString,
                                      tracking.LastException.Message),
                                      System.Diagnostics.EventLogEntryType.Error, 0, 0)
                End If
            End If
            Return tracking
        Catch ex As Exception
            EventLog.WriteToLog(
                String.Format("Loading workflow with GUID {0} failed with exception: {1}",
                              workflowInstance.ToString,
                              ex.Message),
                              System.Diagnostics.EventLogEntryType.Error, 0, 0)
            LastException = ex
        End Try
        Return Nothing
    End Function


    Public Shared Sub DeleteWorkflowTracking(ByVal workflowInstance As Guid)
        Dim connectionString As String = ChangeableSettings.GetInstance.TrackingDBConnectionString

        ' There is no error handling here: failures reach the caller, and LastException stays
        ' unchanged.
        WorkflowTracking.DeleteWorkflowInstance(MyApplication.Provider, connectionString,
                                                workflowInstance)
    End Sub

    ''' <summary>
    ''' This function loads the objects for the tracking  (ActivityTrackingRecords)
    ''' </summary>
    Public Shared Function GetWorkflow(ByVal workflowInstance As System.Guid) As SqlTrackingWorkflowInstance
        Dim connectionString As String = ChangeableSettings.GetInstance.TrackingDBConnectionString

        LastException = Nothing

        Dim trackingInstance As SqlTrackingWorkflowInstance = Nothing

        Try
            Dim trackingQuery As New SqlTrackingQuery(ChangeableSettings.GetInstance.TrackingDBConnectionString)
            ' TryGetWorkflow leaves trackingInstance as Nothing when the id is not found, so a
            ' missing instance and a failed query both return Nothing, told apart only by
            ' LastException.
            trackingQuery.TryGetWorkflow(workflowInstance, trackingInstance)

            Return trackingInstance
        Catch ex As Exception
            EventLog.WriteToLog(
            String.Format("Loading workflow with GUID {0} failed with exception: {1}",
            workflowInstance.ToString, ex.Message),
            System.Diagnostics.EventLogEntryType.Error, 0, 0)
            LastException = ex
        End Try
        Return trackingInstance
    End Function

    '''<summary>
    ''' This function deletes a single workflow instance from database
    '''</summary>
    Public Shared Sub DeleteWorkflowInstance(ByVal workflowInstanceInternalId As Long)
        Dim connection As New SqlConnection(ChangeableSettings.GetInstance.TrackingDBConnectionString)
        Dim command As New SqlCommand("DeleteWorkflowInstance", connection)

        ' The parameter is typed BigInt to carry the Long internal id, and its name has to match
        ' the stored procedure's parameter.
        command.Parameters.Add("@WorkflowInstanceInternalId", SqlDbType.BigInt).Value =
            workflowInstanceInternalId

        command.CommandType = CommandType.StoredProcedure
        ' CommandTimeout is in seconds, so this lets the procedure run a very long time before it
        ' times out.
        command.CommandTimeout = Integer.MaxValue

        connection.Open()

        ' Runs the procedure in a transaction, so a failure rolls back its changes. That failure
        ' is then rethrown to the caller.
        Dim transaction As SqlTransaction = connection.BeginTransaction

        Try

            command.Transaction = transaction
            command.ExecuteNonQuery()
            transaction.Commit()
        Catch ex As Exception
            transaction.Rollback()
            Throw
        Finally
            ' Closing in Finally releases the connection after both commit and rollback.
            connection.Close()
        End Try

    End Sub

    ''' <summary>
    ''' This function checks if the tracking database is available
    ''' </summary>
    Public Shared Function PersistanceDBIsAvailable() As Boolean
        Dim available As Boolean = False
        Dim connectionString As String = ChangeableSettings.GetInstance.TrackingDBConnectionString
        Try
            Using conn As New SqlConnection(connectionString)
                conn.Open()
                ' The result is True only when Open succeeds; any exception, SQL or otherwise,
                ' reports the database as unavailable, and the connection is disposed when the
                ' Using block ends.
                available = conn.State = ConnectionState.Open
            End Using
        Catch SQLexc As System.Data.SqlClient.SqlException
            available = False
        Catch exc As Exception
            available = False
        End Try
        Return available
    End Function

End Class
