' Reads and writes workflow tracking records through SQL Server stored procedures. Save adds one
' tracking item and returns the procedure's return value. CleanupTrackingInfo runs a cleanup
' procedure under the provider's heavy command timeout. LoadTrackingWorkflowInstance fetches the
' rows for one instance through a reader helper and a column-ordinal wrapper, and builds a
' WorkflowTracking whose Items holds one entry per row. DeleteWorkflowInstance runs inside a
' transaction against a connection string the caller supplies, not the provider's own.
Imports GartaNia.Fundamentals.Model.Workflow
Imports Microsoft.Data.SqlClient
Imports System.IO

Namespace Model.Providers.Database

  Public Class WorkflowTracking
    Inherits GartaNia.Fundamentals.Model.Providers.WorkflowTracking

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Casts the base Provider to this namespace's type so ConnectionString and
    ''' HeavySqlCommandTimeoutSeconds can be reached.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Provider
      Get
        Return CType(Provider, Provider)
      End Get
    End Property

#Region " Commands "

    Public Overrides Function LoadSqlTrackingWorkflowInstance(ByVal persistanceDBConnectionString As String, ByVal workflowInstance As System.Guid) As GartaNia.Fundamentals.Model.Workflow.WorkflowTracking
      Return Nothing
    End Function

    ''' <summary>
    ''' Deletes one instance by its internal id in the database named by the caller's connection
    ''' string.
    ''' </summary>
    Public Overrides Sub DeleteWorkflowInstance(ByVal persistanceDBConnectionString As String, ByVal workflowInstanceInternalId As Long)

      Dim connection As New SqlConnection(persistanceDBConnectionString)
      Dim command As New SqlCommand("DeleteWorkflowInstance", connection)

      With command.Parameters
        .Add("@WorkflowInstanceInternalId", SqlDbType.BigInt).Value = workflowInstanceInternalId
      End With

      command.CommandType = CommandType.StoredProcedure
      ' The timeout is set to Integer.MaxValue seconds, so a long-running delete is not cut off by
      ' the client-side command timeout.
      command.CommandTimeout = Integer.MaxValue

      connection.Open()
      ' BeginTransaction needs an open connection, so it follows Open; the command must be
      ' enlisted before it executes, or SqlClient refuses to run it on a connection with a pending
      ' local transaction.
      Dim transaction As SqlTransaction = connection.BeginTransaction()

      Try
        command.Transaction = transaction
        command.ExecuteNonQuery()
        transaction.Commit()
      Catch ex As Exception
        ' The exception is rethrown after the rollback, so the caller learns that the delete
        ' failed.
        transaction.Rollback()
        Throw
      Finally
        ' Finally closes the connection after either the commit or the rollback and rethrow.
        connection.Close()
      End Try

    End Sub

    Public Overrides Sub DeleteWorkflowInstance(ByVal persistanceDBConnectionString As String, ByVal workflowInstanceGUID As Guid)

    End Sub

    ''' <summary>
    ''' Inserts one tracking item and returns the integer the procedure RETURNs.
    ''' </summary>
    Public Overrides Function Save(ByVal tracking As GartaNia.Fundamentals.Model.Workflow.WorkflowTrackingItem) As Integer
      Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("WorkflowTrackingInfo_Save", connection)

      With command.Parameters
        ' Name goes in as @ActivityName and StatusString as @ActivityState, the same columns the
        ' loader maps back onto Name and StatusString.
        .Add("@WorkflowInstance", SqlDbType.NVarChar).Value = tracking.WorkflowInstance
        .Add("@Occurred", SqlDbType.DateTime).Value = tracking.Occurred
        .Add("@ActivityName", SqlDbType.NVarChar).Value = tracking.Name
        .Add("@ActivityState", SqlDbType.NVarChar).Value = tracking.StatusString
        .Add("@Details", SqlDbType.NVarChar).Value = tracking.Details
        ' The ReturnValue parameter captures the procedure's RETURN value; its name is used only
        ' to read it back afterwards.
        .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      End With

      command.CommandType = CommandType.StoredProcedure

      connection.Open()
      Try
        command.ExecuteNonQuery()
      Finally
        connection.Close()
      End Try

      ' Return-value parameters are filled once ExecuteNonQuery completes, so reading this one
      ' after Close works; if the procedure failed, the exception has already left the method.
      Dim returnValue As Integer = CInt(command.Parameters("@ReturnId").Value)
      connection.Dispose()
      Return returnValue
    End Function

    Public Function CleanupTrackingInfo() As Integer
      Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
      ' Uses the provider's HeavySqlCommandTimeoutSeconds rather than the default command timeout.
      Dim command As New SqlCommand("WorkflowTrackingInfo_Cleanup", connection) With {
        .CommandTimeout = DatabaseProvider.HeavySqlCommandTimeoutSeconds
      }

      With command.Parameters
        .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      End With

      command.CommandType = CommandType.StoredProcedure

      connection.Open()
      Try
        command.ExecuteNonQuery()
      Finally
        connection.Close()
      End Try

      ' Same pattern as Save: the integer RETURN value of WorkflowTrackingInfo_Cleanup is read
      ' after the connection is closed and handed to the caller.
      Dim returnValue As Integer = CInt(command.Parameters("@ReturnId").Value)
      connection.Dispose()
      Return returnValue
    End Function
#End Region

#Region " Loadmethods "

    ''' <summary>
    ''' Items is assigned a new list before any rows are read, so an instance with no rows yields an
    ''' empty Items list rather than Nothing.
    ''' </summary>
    Public Overrides Function LoadTrackingWorkflowInstance(ByVal workflowInstance As Guid) As GartaNia.Fundamentals.Model.Workflow.WorkflowTracking
      Dim obj As GartaNia.Fundamentals.Model.Workflow.WorkflowTracking = GartaNia.Fundamentals.Model.Workflow.WorkflowTracking.Create(DatabaseProvider)
      obj.Items = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.WorkflowTrackingItem)
      Dim dr As WorkflowTrackingLoadTrackingWorkflowInstance

      Try
        dr = New WorkflowTrackingLoadTrackingWorkflowInstance(WorkflowTrackingLoadTrackingWorkflowInstance_DR(workflowInstance))
        While dr.Read
          ' Items are created without the provider, unlike the tracking object that holds them.
          Dim trackingInfo As GartaNia.Fundamentals.Model.Workflow.WorkflowTrackingItem = GartaNia.Fundamentals.Model.Workflow.WorkflowTrackingItem.Create()
          FillProperties(trackingInfo, dr)
          obj.Items.Add(trackingInfo)
        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return obj
    End Function

    ''' <summary>
    ''' Maps reader columns onto the item: ActivityName becomes Name and ActivityState becomes
    ''' StatusString, mirroring Save.
    ''' </summary>
    Private Sub FillProperties(ByRef objectData As GartaNia.Fundamentals.Model.Workflow.WorkflowTrackingItem, ByVal dr As WorkflowTrackingLoadTrackingWorkflowInstance)
      With objectData
        .Id = dr.WorkflowTrackingInfoId
        .Occurred = dr.Occurred
        .Name = dr.ActivityName
        .StatusString = dr.ActivityState
        .Details = dr.Details
      End With
    End Sub

    Private Function WorkflowTrackingLoadTrackingWorkflowInstance_DR(ByVal instanceId As Guid) As SqlDataReader

      Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("WorkflowTrackingInfo_LoadByWorkflowInstance", connection)

      With command.Parameters
        ' The Guid is sent in its default string form, 36 hyphenated characters, so rows match
        ' only if Save stored WorkflowInstance as the same text.
        .Add("@InstanceId", SqlDbType.NVarChar).Value = instanceId.ToString
      End With

      command.CommandType = CommandType.StoredProcedure

      connection.Open()
      ' CloseConnection ties the connection to the reader, so the caller's Close in its Finally
      ' block releases both.
      Return command.ExecuteReader(CommandBehavior.CloseConnection)

    End Function
#End Region

    ''' <summary>
    ''' Typed wrapper over the tracking reader; its fields hold column ordinals resolved by name in
    ''' GetOrdinal, and each property reads the current row through them.
    ''' </summary>
    Private Class WorkflowTrackingLoadTrackingWorkflowInstance
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Private _Occurred As Integer
      Private _ActivityName As Integer
      Private _ActivityState As Integer
      Private _TrackingId As Integer
      Private _Details As Integer

      Protected Overrides Sub GetOrdinal()
        _Occurred = SQLDataReader.GetOrdinal("Occurred")
        _ActivityName = SQLDataReader.GetOrdinal("ActivityName")
        _ActivityState = SQLDataReader.GetOrdinal("ActivityState")
        ' The WorkflowTrackingInfoId column's position is kept in _TrackingId and read through the
        ' WorkflowTrackingInfoId property.
        _TrackingId = SQLDataReader.GetOrdinal("WorkflowTrackingInfoId")
        _Details = SQLDataReader.GetOrdinal("Details")
      End Sub

      Public ReadOnly Property WorkflowTrackingInfoId() As Integer
        Get
          Return GetInteger(_TrackingId)
        End Get
      End Property

      Public ReadOnly Property Occurred() As Date
        Get
          Return GetDateTime(_Occurred)
        End Get
      End Property

      Public ReadOnly Property ActivityName() As String
        Get
          Return GetString(_ActivityName)
        End Get
      End Property

      Public ReadOnly Property ActivityState() As String
        Get
          Return GetString(_ActivityState)
        End Get
      End Property

      Public ReadOnly Property Details() As String
        Get
          Return GetString(_Details)
        End Get
      End Property

    End Class

  End Class

End Namespace
