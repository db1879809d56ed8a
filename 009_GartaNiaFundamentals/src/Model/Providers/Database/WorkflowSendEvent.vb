' Stores and reads workflow send events through SQL Server stored procedures. Each public method
' opens its own connection from the provider's ConnectionString and runs one procedure.
' AddEventToQueue and UpdateLastErrorOnSendEvent share WorkflowSendEvent_Save and send the same
' six parameters; they differ in which of them carry real data. The two load paths each follow the
' same chain: a _DR function returns a reader that owns its connection, a private wrapper class
' maps columns to typed properties, and a FillProperties overload copies each row into a new model
' WorkflowSendEvent. The deletes run parameterised or parameterless procedures without returning
' anything.
Imports GartaNia.Fundamentals.Model.Workflow
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database
Public Class WorkflowSendEvent
    Inherits Providers.WorkflowSendEvent

#Region " Private definitions "
    Public Sub New(provider As Database.Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Gives the base class's Provider as this namespace's Provider, for its ConnectionString and
    ''' for the model Create calls.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Provider
        Get
            Return Me.Provider
        End Get
    End Property

#End Region

#Region "Save"
    Public Overrides Function AddEventToQueue(workflowInstance As String, eventNumber As Integer, approverId As Integer,
                                              approverName As String) As Integer
        Dim Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("WorkflowSendEvent_Save", Connection)
        With cmd.Parameters
            ' A new entry is sent with id 0 and an empty LastError. UpdateLastErrorOnSendEvent
            ' sends the real id here, with zero or empty values in the other slots.
            .Add("@WorkflowSendEventId", SqlDbType.Int).Value = 0
            .Add("@workflowInstance", SqlDbType.NVarChar).Value = workflowInstance
            .Add("@eventNumber", SqlDbType.Int).Value = eventNumber
            .Add("@LastError", SqlDbType.NVarChar).Value = String.Empty
            .Add("@ApproverId", SqlDbType.Int).Value = approverId
            .Add("@ApproverName", SqlDbType.NVarChar, 200).Value = approverName
            ' As a ReturnValue parameter it receives the procedure's RETURN value, and its Value
            ' is set only once execution has completed.
            .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With
        cmd.CommandType = CommandType.StoredProcedure
        Connection.Open()
        Try
            cmd.ExecuteNonQuery()
        Finally
            ' Closing in Finally releases the connection even when ExecuteNonQuery throws, and the
            ' exception still propagates.
            Connection.Close()
        End Try
        'check if we got some value back from the RecordId
        Dim returnValue As Integer = CType(cmd.Parameters("@ReturnId").Value, Integer)
        Connection.Dispose()
        ' The value was read from the command after Close; a server-set parameter value stays on
        ' the command once execution has finished.
        Return returnValue
    End Function

    'Update error on send event
    Public Overrides Sub UpdateLastErrorOnSendEvent(workflowSendEventId As Integer, lastError As String)
        ' Only @WorkflowSendEventId and @LastError carry data here. The rest get placeholders so
        ' that the same parameter set as in AddEventToQueue is sent, and @ReturnId is declared but
        ' never read.
        Dim Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("WorkflowSendEvent_Save", Connection)
        With cmd.Parameters
            .Add("@WorkflowSendEventId", SqlDbType.Int).Value = workflowSendEventId
            .Add("@workflowInstance", SqlDbType.NVarChar).Value = String.Empty
            .Add("@eventNumber", SqlDbType.Int).Value = 0
            .Add("@LastError", SqlDbType.NVarChar).Value = lastError
            .Add("@ApproverId", SqlDbType.Int).Value = 0
            .Add("@ApproverName", SqlDbType.NVarChar, 200).Value = ""
            .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With
        cmd.CommandType = CommandType.StoredProcedure
        Connection.Open()
        Try
            cmd.ExecuteNonQuery()
        Finally
            Connection.Close()
            ' Close and Dispose both run on success and on failure.
            Connection.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Builds one model object per row returned by WorkflowSendEvent_LoadAll, with no filter. An
    ''' empty result gives an empty list.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Fundamentals.Model.Workflow.WorkflowSendEvent)
        Dim dataStore As New GartaNiaObjectList(Of Fundamentals.Model.Workflow.WorkflowSendEvent)
        Dim dr As WorkflowSendEventLoadAll
        Try
            ' The reader goes straight into the wrapper constructor, so no separate reader
            ' variable exists for the Finally block to close.
            dr = New WorkflowSendEventLoadAll(WorkflowSendEventLoadAll_DR())
            Do While dr.Read()
                Dim objectData As Fundamentals.Model.Workflow.WorkflowSendEvent = Fundamentals.Model.Workflow.WorkflowSendEvent.Create(Me.DatabaseProvider)
                FillProperties(objectData, dr)
                dataStore.Add(objectData)
            Loop
        Finally
            ' Closing the wrapper is the only close path here; the reader was opened with
            ' CloseConnection, so its connection is released with it.
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try
        Return dataStore
    End Function

    ''' <summary>
    ''' The model's WorkflowInstance receives the WorkflowInstanceId column, read as a String. Must
    ''' be called only while dr is on a row.
    ''' </summary>
    Private Overloads Sub FillProperties(ByRef objectData As Fundamentals.Model.Workflow.WorkflowSendEvent, ByVal dr As WorkflowSendEventLoadAll)
        With objectData
            .WorkflowInstance = dr.WorkflowInstanceId
            .EventNumber = dr.EventNumber
            .WorkflowSendEventId = dr.WorkflowSendEventId
            .LastError = dr.LastError
            .ApproverId = dr.ApproverId
            .ApproverName = dr.ApproverName
        End With
    End Sub

    ''' <summary>
    ''' Opens a connection and returns a reader that owns it through CloseConnection; the caller
    ''' must close the reader to release the connection.
    ''' </summary>
    Private Overloads Function WorkflowSendEventLoadAll_DR() As SqlClient.SqlDataReader
        Dim Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("WorkflowSendEvent_LoadAll", Connection)
        cmd.CommandType = CommandType.StoredProcedure
        Connection.Open()
        Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
    End Function


    ''' <summary>
    ''' Typed view over WorkflowSendEvent_LoadAll. The Integer fields hold column ordinals, and each
    ''' property reads the current row at that ordinal.
    ''' </summary>
    Private Class WorkflowSendEventLoadAll
        Inherits Provider.StoredProcedureWrapperBase

        Public Sub New(dataReader As SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Looks each column up by name. A column missing from the result set makes
        ''' SqlDataReader.GetOrdinal throw.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _WorkflowSendEventId = SQLDataReader.GetOrdinal("WorkflowSendEventId")
            _WorkflowInstanceId = SQLDataReader.GetOrdinal("WorkflowInstanceId")
            _EventNumber = SQLDataReader.GetOrdinal("EventNumber")
            _LastError = SQLDataReader.GetOrdinal("LastError")
            _ApproverId = SQLDataReader.GetOrdinal("ApproverId")
            _ApproverName = SQLDataReader.GetOrdinal("ApproverName")
        End Sub

        Private _WorkflowSendEventId As Integer

        Public ReadOnly Property WorkflowSendEventId() As Integer
            Get
                Return GetInteger(_WorkflowSendEventId)
            End Get
        End Property

        Private _WorkflowInstanceId As Integer

        Public ReadOnly Property WorkflowInstanceId() As String
            Get
                Return GetString(_WorkflowInstanceId)
            End Get
        End Property

        Private _EventNumber As Integer

        Public ReadOnly Property EventNumber() As Integer
            Get
                Return GetInteger(_EventNumber)
            End Get
        End Property

        Private _LastError As Integer

        Public ReadOnly Property LastError() As String
            Get
                Return GetString(_LastError)
            End Get
        End Property

        Private _ApproverId As Integer

        Public ReadOnly Property ApproverId() As Integer
            Get
                Return GetInteger(_ApproverId)
            End Get
        End Property

        Private _ApproverName As Integer

        Public ReadOnly Property ApproverName() As String
            Get
                Return GetString(_ApproverName)
            End Get
        End Property

    End Class


#End Region


#Region "LoadByInstanceId"
    ''' <summary>
    ''' Same flow as LoadAll, but the procedure receives instanceId, so only the rows it returns for
    ''' that instance end up in the list.
    ''' </summary>
    Public Overrides Function LoadByInstanceId(instanceId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.Workflow.WorkflowSendEvent)
        Dim dataStore As New GartaNiaObjectList(Of Fundamentals.Model.Workflow.WorkflowSendEvent)
        Dim dr As WorkflowSendEventLoadByInstanceId
        Try
            dr = New WorkflowSendEventLoadByInstanceId(WorkflowSendEventLoadByInstanceId_DR(instanceId))
            Do While dr.Read()
                Dim objectData As Fundamentals.Model.Workflow.WorkflowSendEvent = Fundamentals.Model.Workflow.WorkflowSendEvent.Create(Me.DatabaseProvider)
                FillProperties(objectData, dr)
                dataStore.Add(objectData)
            Loop
        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try
        Return dataStore
    End Function

    ''' <summary>
    ''' Picked over the LoadAll overload by the wrapper's type. It maps the same six columns the
    ''' same way, including WorkflowInstanceId into WorkflowInstance.
    ''' </summary>
    Private Overloads Sub FillProperties(ByRef objectData As Fundamentals.Model.Workflow.WorkflowSendEvent, ByVal dr As WorkflowSendEventLoadByInstanceId)
        With objectData
            .WorkflowInstance = dr.WorkflowInstanceId
            .EventNumber = dr.EventNumber
            .WorkflowSendEventId = dr.WorkflowSendEventId
            .LastError = dr.LastError
            .ApproverId = dr.ApproverId
            .ApproverName = dr.ApproverName
        End With
    End Sub

    Private Overloads Function WorkflowSendEventLoadByInstanceId_DR(instanceId As Integer) As SqlClient.SqlDataReader
        Dim Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("WorkflowSendEvent_LoadByInstanceId", Connection)
        cmd.Parameters.Add("@instanceId", SqlDbType.Int).Value = instanceId
        cmd.CommandType = CommandType.StoredProcedure
        Connection.Open()
        Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
    End Function


    ''' <summary>
    ''' Same columns and ordinal caching as WorkflowSendEventLoadAll, bound to the reader from
    ''' WorkflowSendEvent_LoadByInstanceId.
    ''' </summary>
    Private Class WorkflowSendEventLoadByInstanceId
        Inherits Provider.StoredProcedureWrapperBase

        Public Sub New(dataReader As SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        Protected Overrides Sub GetOrdinal()
            _WorkflowSendEventId = SQLDataReader.GetOrdinal("WorkflowSendEventId")
            _WorkflowInstanceId = SQLDataReader.GetOrdinal("WorkflowInstanceId")
            _EventNumber = SQLDataReader.GetOrdinal("EventNumber")
            _LastError = SQLDataReader.GetOrdinal("LastError")
            _ApproverId = SQLDataReader.GetOrdinal("ApproverId")
            _ApproverName = SQLDataReader.GetOrdinal("ApproverName")
        End Sub

        Private _WorkflowSendEventId As Integer

        Public ReadOnly Property WorkflowSendEventId() As Integer
            Get
                Return GetInteger(_WorkflowSendEventId)
            End Get
        End Property

        Private _WorkflowInstanceId As Integer

        Public ReadOnly Property WorkflowInstanceId() As String
            Get
                Return GetString(_WorkflowInstanceId)
            End Get
        End Property

        Private _EventNumber As Integer

        Public ReadOnly Property EventNumber() As Integer
            Get
                Return GetInteger(_EventNumber)
            End Get
        End Property

        Private _LastError As Integer

        Public ReadOnly Property LastError() As String
            Get
                Return GetString(_LastError)
            End Get
        End Property

        Private _ApproverId As Integer

        Public ReadOnly Property ApproverId() As Integer
            Get
                Return GetInteger(_ApproverId)
            End Get
        End Property

        Private _ApproverName As Integer

        Public ReadOnly Property ApproverName() As String
            Get
                Return GetString(_ApproverName)
            End Get
        End Property

    End Class


#End Region

#Region "Delete"

    ''' <summary>
    ''' Runs WorkflowSendEvent_Delete for a single id and returns nothing, so the caller is not told
    ''' whether a row matched.
    ''' </summary>
    Public Overrides Sub DeleteEvent(workflowSendEventId As Integer)
        Dim Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("WorkflowSendEvent_Delete", Connection)
        cmd.Parameters.Add("@WorkflowSendEventId", SqlDbType.Int).Value = workflowSendEventId
        cmd.CommandType = CommandType.StoredProcedure
        Connection.Open()
        Try
            cmd.ExecuteNonQuery()
        Finally
            Connection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Runs WorkflowSendEvent_DeleteAll with no parameters, so nothing limits it to one instance or
    ''' one event.
    ''' </summary>
    Public Overrides Sub ClearEvents()
        Dim Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("WorkflowSendEvent_DeleteAll", Connection)
        cmd.CommandType = CommandType.StoredProcedure
        Connection.Open()
        Try
            cmd.ExecuteNonQuery()
        Finally
            Connection.Close()
        End Try
    End Sub

#End Region


#Region "MarkAsSent"

    Public Overrides Function HandleNotification(notificationId As Integer, customData As String, partList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Part.Part)) As Boolean
        Throw New NotImplementedException()
    End Function

#End Region


End Class
End Namespace
