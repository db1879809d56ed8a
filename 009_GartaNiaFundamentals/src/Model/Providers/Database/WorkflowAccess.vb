' Keeps a single workflow access record (ticket, start and end time) cached and stored in the
' database, rechecking it against a remote licence service. UpdateCache loads the active row
' through LoadActiveInternal, passes its ticket to ValidateByLicenseServer, and then, depending on
' the result, replaces the row with the validated copy, deletes it, or leaves both row and cache
' alone. Connection failures are tolerated for a grace period tracked in shared state. Rows are
' read through small reader wrappers that cache column ordinals, and written or removed through
' stored procedures.
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.WebServiceClient
Imports GartaNia.Fundamentals.Model.Workflow
Imports CommonClasses
Imports GartaNia.Fundamentals.Model.Log
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
Public Class WorkflowAccess
    Inherits Providers.WorkflowAccess

    ''' <summary>
    ''' Time of the first failed licence check in the current run of failures; DateTime's Nothing is
    ''' MinValue, which the code treats as "no failure pending". Being Shared, it is common to every
    ''' instance in the process.
    ''' </summary>
    Protected Shared ConnectionFailAtUtc As DateTime = Nothing
    ''' <summary>
    ''' Retry delay after a failed connection, independent of how long failures are tolerated before
    ''' the record is dropped.
    ''' </summary>
    Protected Shared ReadOnly UpdateIntervalWhenConnectionFailSeconds As Integer = 120

    'update cache & persist
    Protected Overrides Sub UpdateCache()
        ' Order matters: the old row is deleted before the validated copy is saved, so at most one
        ' row comes from this path.
        Log("Updating cache")

        'load the cached or from db
        Dim loadedWorkflowAccess = LoadActiveInternal()

        ' With no stored row there is nothing to validate, so any pending failure mark is also
        ' reset.
        If loadedWorkflowAccess Is Nothing Then
            ConnectionFailAtUtc = Nothing
            WorkflowAccessCache = Nothing
            Exit Sub
        End If

        'validate from the licence server, empty the cache
        Dim validatedWorkflowAccess As GartaNia.Fundamentals.Model.Workflow.WorkflowAccess = Nothing
        ' validatedWorkflowAccess is filled by reference and is only non-Nothing on the Valid
        ' branch.
        Select Case ValidateByLicenseServer(loadedWorkflowAccess.Ticket, validatedWorkflowAccess)
            Case ValidationResult.Valid
                'update cache in db
                Log("Validation successful")
                ' The validated object gets the new id returned by SaveInternal, so the cache
                ' holds the id of the row now in the database.
                DeleteInternal(loadedWorkflowAccess.WorkflowAccessId)
                validatedWorkflowAccess.WorkflowAccessId = SaveInternal(validatedWorkflowAccess)
                WorkflowAccessCache = validatedWorkflowAccess
                Exit Sub
            Case ValidationResult.Invalid
                Log("Validation failed")
                DeleteInternal(loadedWorkflowAccess.WorkflowAccessId)
                WorkflowAccessCache = Nothing
                Exit Sub
            ' Skipped happens while the licence service is unreachable but the grace period has
            ' not run out; the existing cache keeps serving.
            Case ValidationResult.Skipped
                'no change in cache or db
                Log("Validation skipped")
                Exit Sub
            ' Only reachable if ValidationResult gains a member this Select does not handle.
            Case Else
                Throw New Exception("Invalid ValidationResult")
        End Select
    End Sub

    ''' <summary>
    ''' Outcome of one licence check, which UpdateCache maps to replace, delete or keep.
    ''' </summary>
    Protected Enum ValidationResult
        Valid
        Invalid
        Skipped
    End Enum

    'validate the ticket with the license server
    Protected Function ValidateByLicenseServer(ticket As String, ByRef validatedWorkflowAccess As GartaNia.Fundamentals.Model.Workflow.WorkflowAccess) As ValidationResult
        ' Any exception, whether from building the client, the remote call or parsing the returned
        ' XML, counts as a connection failure. A non-failing call that parses to Nothing yields
        ' Invalid.
        Log("Validating loaded value")
        ' Cleared first so that a caller never sees an object from an earlier call when this
        ' returns Skipped or Invalid.
        validatedWorkflowAccess = Nothing

        'check from remote 
        Dim connectionFail As Boolean = False
        ' FromXmlString runs after the remote call inside the same Try, so malformed XML also ends
        ' up on the failure path rather than invalidating the ticket at once.
        Try
            Dim xml As String
            ' The administrator's value of the ServerConnections setting addresses the licence service.
            Using licenseServiceClient As New LicenseServiceClient(CType(Settings.AllSettings(SettingEnum.ServerConnections).Value, StringValue)(GartaNia.Fundamentals.Model.Setting.TypeSetting.AdminSetting))
                xml = licenseServiceClient.CheckLicense(ticket)
            End Using

            'IMPORTANT: Exception before Ticket invalidation
            validatedWorkflowAccess = GartaNia.Fundamentals.Model.Workflow.WorkflowAccess.FromXmlString(Provider, xml)
        Catch ex As Exception
            ' Connection error
            Log("Connection failed: " & ex.ToString)
            ' The exception is also written to the server log, flagged True here but False for the
            ' timeout message below.
            connectionFail = True

            GartaNia.Fundamentals.Model.Log.LogException.LogFromServer(DatabaseProvider, "Error validating workflow temporary license: " & vbNewLine & ex.ToString, True)
        End Try

        ' Trace: first failure at time T sets the mark to T and returns Skipped, with the next
        ' check at T+120s. Later failures return Skipped while now is still within T plus
        ' UpdateIntervalSeconds. The first failure after that clears the mark and falls through to
        ' Invalid.
        If connectionFail Then
            'the server is not avaialable
            NextUpdateAtUtc = DateTime.UtcNow.AddSeconds(UpdateIntervalWhenConnectionFailSeconds)
            ' The first failure only records the time; it never invalidates by itself.
            If ConnectionFailAtUtc = Nothing Then
                ConnectionFailAtUtc = DateTime.UtcNow
                Log("Validate connection failed. Skipping")
                Return ValidationResult.Skipped
            End If
            ' Measured from the first failure, not from the latest retry, so repeated failures
            ' cannot extend the grace period.
            If DateTime.UtcNow <= ConnectionFailAtUtc.AddSeconds(UpdateIntervalSeconds) Then
                'failed and not expired
                Log("Validate connection failed. Skipping")
                Return ValidationResult.Skipped
            End If
            ' The opposite of the test above, so this branch always runs when reached.
            ' validatedWorkflowAccess is still Nothing here, which produces Invalid below.
            If DateTime.UtcNow > ConnectionFailAtUtc.AddSeconds(UpdateIntervalSeconds) Then
                'connection failed and expired. Return invalid and remove
                ConnectionFailAtUtc = Nothing
                Log("Validate connection failed. Validation failed")
                ' cannot write log by transaction until committed
                GartaNia.Fundamentals.Model.Log.LogException.LogFromServer(DatabaseProvider, "Workflow temporary license validation timeout. Temporary license information removed from DB", False)
            End If
        Else
            'successful communication
            ConnectionFailAtUtc = Nothing
        End If

        'empty or invalid
        If validatedWorkflowAccess Is Nothing Then
            ' Also returned when the service answered but the answer parsed to Nothing.
            Return ValidationResult.Invalid
        End If

        ' Only reached when the call and parse succeeded with a non-Nothing object.
        Return ValidationResult.Valid

    End Function

    Public Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Alias for the base Provider, used wherever a database connection string or logging target is
    ''' needed.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Provider
        Get
            Return Provider
        End Get
    End Property

    ''' <summary>
    ''' Opens its own connection per call, so it runs outside any transaction held by the caller.
    ''' </summary>
    Protected Overrides Sub DeleteInternal(workflowAccessId As Integer)
        Using connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Using command As New SqlCommand("WorkflowAccess_Delete", connection)
                command.Parameters.Add("@Id", SqlDbType.Int).Value = workflowAccessId

                command.CommandType = CommandType.StoredProcedure
                connection.Open()
                command.ExecuteNonQuery()
                connection.Close()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Returns Nothing when no row matches. If several rows come back, each is built in turn and
    ''' the last one wins.
    ''' </summary>
    Public Overrides Function LoadById(workflowAccessId As Integer) As GartaNia.Fundamentals.Model.Workflow.WorkflowAccess
        Dim myWorkflowAccess As GartaNia.Fundamentals.Model.Workflow.WorkflowAccess = Nothing
        Dim dr As WorkflowAccessLoadById = Nothing
        Try
            'base class Close will close this command
            dr = New WorkflowAccessLoadById(Me.WorkflowAccessLoadById_DR(workflowAccessId))
            ' The reader wrapper resolves column ordinals before property access, and each loop
            ' pass creates a fresh object through Create.
            Do While dr.Read()
                myWorkflowAccess = GartaNia.Fundamentals.Model.Workflow.WorkflowAccess.Create(DatabaseProvider)
                FillProperties(myWorkflowAccess, dr)
            Loop
        Finally
            ' dr stays Nothing if opening the reader failed, and then there is nothing to close.
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try
        Return myWorkflowAccess
    End Function

    ''' <summary>
    ''' Same pattern as LoadById, using the active-record procedure, which takes no parameters.
    ''' Returns Nothing when there is no row.
    ''' </summary>
    Protected Overrides Function LoadActiveInternal() As GartaNia.Fundamentals.Model.Workflow.WorkflowAccess
        Dim myWorkflowAccess As GartaNia.Fundamentals.Model.Workflow.WorkflowAccess = Nothing
        Dim dr As WorkflowAccessLoadActive = Nothing
        Try
            'base class Close will close this command
            dr = New WorkflowAccessLoadActive(Me.WorkflowAccessLoadActive_DR())
            Do While dr.Read()
                myWorkflowAccess = GartaNia.Fundamentals.Model.Workflow.WorkflowAccess.Create(DatabaseProvider)
                FillProperties(myWorkflowAccess, dr)
            Loop
        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try
        Return myWorkflowAccess
    End Function

    ''' <summary>
    ''' The procedure is given the current id and its return value becomes the id, which UpdateCache
    ''' relies on after a delete.
    ''' </summary>
    Protected Overrides Function SaveInternal(workflowAccess As GartaNia.Fundamentals.Model.Workflow.WorkflowAccess) As Integer
        Using connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Using command As New SqlCommand("WorkflowAccess_Save", connection)

                With command.Parameters
                    .Add("@WorkflowAccessId", SqlDbType.Int).Value = workflowAccess.WorkflowAccessId
                    .Add("@Ticket", SqlDbType.NVarChar, 50).Value = workflowAccess.Ticket
                    .Add("@StartTime", SqlDbType.DateTime).Value = workflowAccess.StartTime
                    .Add("@EndTime", SqlDbType.DateTime).Value = workflowAccess.EndTime

                    ' Read through the stored procedure's RETURN statement rather than a result
                    ' set, so ExecuteNonQuery is enough.
                    .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With

                command.CommandType = CommandType.StoredProcedure

                connection.Open()
                command.ExecuteNonQuery()
                connection.Close()
                ' The return value is read after the call completes and is written back onto the
                ' passed object as well as returned.
                workflowAccess.WorkflowAccessId = CInt(command.Parameters("@ReturnId").Value)
                connection.Dispose()
            End Using
        End Using
        Return workflowAccess.WorkflowAccessId
    End Function

    ''' <summary>
    ''' Copies the four columns from a by-id reader row onto the object. The by-id and active reader
    ''' wrappers are separate types, hence two overloads.
    ''' </summary>
    Private Overloads Sub FillProperties(ByRef objectData As GartaNia.Fundamentals.Model.Workflow.WorkflowAccess, ByVal dr As WorkflowAccessLoadById)
        With objectData
            .WorkflowAccessId = dr.WorkflowAccessId
            .Ticket = dr.Ticket
            .StartTime = dr.StartTime
            .EndTime = dr.EndTime

        End With
    End Sub

    ''' <summary>
    ''' Copies the same four columns for the active-record reader.
    ''' </summary>
    Private Overloads Sub FillProperties(ByRef objectData As GartaNia.Fundamentals.Model.Workflow.WorkflowAccess, ByVal dr As WorkflowAccessLoadActive)
        With objectData
            .WorkflowAccessId = dr.WorkflowAccessId
            .Ticket = dr.Ticket
            .StartTime = dr.StartTime
            .EndTime = dr.EndTime

        End With
    End Sub

    ''' <summary>
    ''' Typed view over the WorkflowAccess_LoadById result set, reading columns by cached ordinal
    ''' through the base class helpers.
    ''' </summary>
    Private Class WorkflowAccessLoadById
        Inherits Provider.StoredProcedureWrapperBase

        Public Sub New(dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Resolves each column name to its position once, so each property read is an ordinal
        ''' lookup; a renamed column fails here.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _WorkflowAccessId = SQLDataReader.GetOrdinal("WorkflowAccessId")
            _Ticket = SQLDataReader.GetOrdinal("Ticket")
            _StartTime = SQLDataReader.GetOrdinal("StartTime")
            _EndTime = SQLDataReader.GetOrdinal("EndTime")
        End Sub

        Private _WorkflowAccessId As Integer
        ''' <summary>
        ''' Holds a column position, not the ticket text, which is why it is an Integer.
        ''' </summary>
        Private _Ticket As Integer
        Private _StartTime As Integer
        Private _EndTime As Integer

        Public ReadOnly Property WorkflowAccessId() As Integer
            Get
                Return GetInteger(_WorkflowAccessId)
            End Get
        End Property

        Public ReadOnly Property Ticket() As String
            Get
                Return GetString(_Ticket)
            End Get
        End Property

        Public ReadOnly Property StartTime() As Date
            Get
                Return GetDateTime(_StartTime)
            End Get
        End Property

        Public ReadOnly Property EndTime() As Date
            Get
                Return GetDateTime(_EndTime)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Typed view over the WorkflowAccess_LoadActive result set, with the same columns as the by-id
    ''' wrapper.
    ''' </summary>
    Private Class WorkflowAccessLoadActive
        Inherits Provider.StoredProcedureWrapperBase

        Public Sub New(dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        Protected Overrides Sub GetOrdinal()
            _WorkflowAccessId = SQLDataReader.GetOrdinal("WorkflowAccessId")
            _Ticket = SQLDataReader.GetOrdinal("Ticket")
            _StartTime = SQLDataReader.GetOrdinal("StartTime")
            _EndTime = SQLDataReader.GetOrdinal("EndTime")
        End Sub

        Private _WorkflowAccessId As Integer
        Private _Ticket As Integer
        Private _StartTime As Integer
        Private _EndTime As Integer

        Public ReadOnly Property WorkflowAccessId() As Integer
            Get
                Return GetInteger(_WorkflowAccessId)
            End Get
        End Property

        Public ReadOnly Property Ticket() As String
            Get
                Return GetString(_Ticket)
            End Get
        End Property

        Public ReadOnly Property StartTime() As Date
            Get
                Return GetDateTime(_StartTime)
            End Get
        End Property

        Public ReadOnly Property EndTime() As Date
            Get
                Return GetDateTime(_EndTime)
            End Get
        End Property

    End Class

#Region "Integration Point"

    ''' <summary>
    ''' Returns an open reader that owns its connection; the caller must close the reader for the
    ''' connection to be released.
    ''' </summary>
    Private Function WorkflowAccessLoadById_DR(workflowAccessId As Integer) As SqlDataReader
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlCommand("WorkflowAccess_LoadById", connection)
        command.Parameters.Add("@Id", SqlDbType.Int).Value = workflowAccessId

        command.CommandType = CommandType.StoredProcedure
        connection.Open()
        Try
            ' CloseConnection ties the connection's lifetime to the reader, which the wrapper's
            ' Close ends.
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            ' Only on failure: on success the reader, not this method, is responsible for the
            ' connection.
            connection.Dispose()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same ownership rule as WorkflowAccessLoadById_DR: closing the returned reader closes its
    ''' connection.
    ''' </summary>
    Private Function WorkflowAccessLoadActive_DR() As SqlDataReader
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlCommand("WorkflowAccess_LoadActive", connection)

        command.CommandType = CommandType.StoredProcedure
        connection.Open()
        Try
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            connection.Dispose()
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace
