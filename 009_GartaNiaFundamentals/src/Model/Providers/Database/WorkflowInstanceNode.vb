' Reads workflow instance rows from SQL Server through the stored procedure
' WorkflowInstanceNode_LoadAll and turns each row into a model WorkflowInstanceNode. LoadAll asks
' WorkflowInstanceNodeLoadAll_DR for a reader built from the filter, then wraps it in the private
' WorkflowInstanceNodeLoadAll class, which caches column ordinals and exposes typed values for the
' current row. FillProperties copies those values into a new model object, and also looks up a
' display name for each row. The date bounds of the filter are shifted from client time to UTC by
' CheckAndConvertToUtc, and clamped to MIN_DATE and MAX_DATE. The reader owns the connection, so
' closing it in LoadAll's Finally is what releases the connection.
Imports GartaNia.Fundamentals.Model.Workflow
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database
Public Class WorkflowInstanceNode
    Inherits Providers.WorkflowInstanceNode

#Region " Private definitions "
    Public Sub New(provider As Database.Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Gives the base class's Provider as this namespace's Provider, so that its ConnectionString
    ''' can be read and it can be handed to the model Create calls.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Provider
        Get
            Return Me.Provider
        End Get
    End Property
#End Region

#Region " Load "
    ''' <summary>
    ''' Runs the procedure once and builds one model object per returned row, in the order the
    ''' procedure returns them. An empty result set yields an empty list, not Nothing. Any exception
    ''' from the query or from filling a row propagates after the Finally block has closed whatever
    ''' reader exists.
    ''' </summary>
    Public Overrides Function LoadAll(filter As WorkflowInstanceFilter2_8) As GartaNiaObjectList(Of Fundamentals.Model.Workflow.WorkflowInstanceNode)
        Dim dataStore As New GartaNiaObjectList(Of Fundamentals.Model.Workflow.WorkflowInstanceNode)
        Dim dr As WorkflowInstanceNodeLoadAll
        ' Starts as Nothing so the Finally block can tell whether a reader was ever obtained.
        Dim reader As SqlClient.SqlDataReader = Nothing
        Try
            reader = WorkflowInstanceNodeLoadAll_DR(filter)
            dr = New WorkflowInstanceNodeLoadAll(reader)
            Do While dr.Read()
                Dim objectData As Fundamentals.Model.Workflow.WorkflowInstanceNode = Fundamentals.Model.Workflow.WorkflowInstanceNode.Create(Me.DatabaseProvider)
                FillProperties(objectData, dr)
                dataStore.Add(objectData)
            Loop
        Finally
            ' The wrapper is closed through its own Close once it was built. If building it
            ' failed, the raw reader is closed directly instead. Either way the reader, which was
            ' opened with CloseConnection, also releases the database connection.
            If dr IsNot Nothing Then
                dr.Close()
            ElseIf reader IsNot Nothing Then
                reader.Close()
            End If
        End Try
        Return dataStore
    End Function

    ''' <summary>
    ''' Copies the wrapper's current-row values into the model object, so it must be called only
    ''' while dr is positioned on a row, that is, after Read returned True.
    ''' </summary>
    Private Overloads Sub FillProperties(ByRef objectData As Fundamentals.Model.Workflow.WorkflowInstanceNode, ByVal dr As WorkflowInstanceNodeLoadAll)
        With objectData
            .WorkflowInstanceId = dr.WorkflowInstanceId
            .TableId = dr.TableId
            .RecordId = dr.RecordId
            .Initiated = dr.Initiated
            .InitiatedBy = dr.InitiatedBy
            .InitiatedBy_Name = dr.InitiatedBy_Name
            ' Runs one user lookup per row, passing both the id and the name from the row, and
            ' stores only the resulting DisplayName.
            .InitiatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.InitiatedBy,
                                                                      dr.InitiatedBy_Name).DisplayName
            .WorkflowName = dr.WorkflowName
            .WorkflowDescription = dr.WorkflowDescription
            .Title = dr.Title
            .RecordNumber = dr.RecordNumber
            .WorkflowInstance = dr.WorkflowInstance
            .WorkflowVersion = dr.WorkflowVersion
            .Started = dr.Started
            .Completed = dr.Completed
            .State = dr.State
            .Completed = dr.Completed
            .LastError = dr.LastError
            .EventCount = dr.EventCount
        End With
    End Sub

    ''' <summary>
    ''' Builds the parameter set from the filter, opens a new connection and returns a reader that
    ''' owns it. The caller must close that reader, or the connection stays open.
    ''' </summary>
    Private Overloads Function WorkflowInstanceNodeLoadAll_DR(ByVal filter As WorkflowInstanceFilter2_8) As SqlClient.SqlDataReader
        Dim Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        ' Start with the start date
        Dim cmd As SqlClient.SqlCommand = Nothing
        cmd = New SqlClient.SqlCommand("WorkflowInstanceNode_LoadAll", Connection)
        ' CInt sends TableId and WorkflowInstanceState as plain Int values. WorkflowId is passed
        ' as it stands.
        cmd.Parameters.Add("@tableId", SqlDbType.Int).Value = CInt(filter.TableId)
        cmd.Parameters.Add("@state", SqlDbType.Int).Value = CInt(filter.WorkflowInstanceState)
        cmd.Parameters.Add("@workflowId", SqlDbType.Int).Value = filter.WorkflowId

        ' NOTE! because we pass the UCT times we have to move back to the original clients date and time
        Dim startedFrom As DateTime = filter.StartedCustomTimePeriod.DateFrom
        ' The lower bound keeps its time of day, unlike the upper bounds below, and is only
        ' shifted by the client offset.
        startedFrom = CheckAndConvertToUtc(startedFrom, filter.StartedCustomTimePeriod.ClientUtcOffset)
        cmd.Parameters.Add("@startedFrom", SqlDbType.DateTime).Value = startedFrom

        Dim startedTo As DateTime = filter.StartedCustomTimePeriod.DateTo
        ' Widens DateTo to the last millisecond of its day. Any time on a given day becomes
        ' 23:59:59.999 of that same day, so rows started at any moment of that day are inside the
        ' range.
        startedTo = startedTo.Date
        startedTo = startedTo.AddDays(1).AddMilliseconds(-1)
        ' The shift comes after the widening, so the end of day is the client's. With an offset of
        ' 2, 23:59:59.999 client time becomes 21:59:59.999.
        startedTo = CheckAndConvertToUtc(startedTo, filter.StartedCustomTimePeriod.ClientUtcOffset)
        cmd.Parameters.Add("@startedTo", SqlDbType.DateTime).Value = startedTo

        Dim completedFrom As DateTime = filter.CompletedCustomTimePeriod.DateFrom
        completedFrom = CheckAndConvertToUtc(completedFrom, filter.CompletedCustomTimePeriod.ClientUtcOffset)
        cmd.Parameters.Add("@completedFrom", SqlDbType.DateTime).Value = completedFrom

        Dim completedTo As DateTime = filter.CompletedCustomTimePeriod.DateTo
        ' Same end-of-day widening as for startedTo, done here in two steps.
        completedTo = completedTo.Date
        completedTo = completedTo.AddDays(1)
        completedTo = completedTo.AddMilliseconds(-1)
        completedTo = CheckAndConvertToUtc(completedTo, filter.CompletedCustomTimePeriod.ClientUtcOffset)
        cmd.Parameters.Add("@completedTo", SqlDbType.DateTime).Value = completedTo

        cmd.CommandType = CommandType.StoredProcedure
        Connection.Open()
        Try
            ' On success the reader takes over the connection. CommandBehavior.CloseConnection
            ' closes the connection when LoadAll closes the reader.
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            ' If ExecuteReader throws, no reader exists to own the connection, so it is closed
            ' here before the exception is rethrown.
            Connection.Close()
            Throw
        End Try
    End Function

    'Convert passed date to Sql date. If the date is less or larger than Sql min or max dates, if so, set that
    'Sql date
    Private Function CheckAndConvertToUtc(ByVal value As Date, clientOffset As Integer) As Date
        ' Values below MIN_DATE come back as MIN_DATE, and values above MAX_DATE as MAX_DATE,
        ' without any offset applied.
        Dim dateValue As Date = value
        If dateValue < GartaNia.Fundamentals.General.MIN_DATE Then
            Return GartaNia.Fundamentals.General.MIN_DATE

        ElseIf dateValue > GartaNia.Fundamentals.General.MAX_DATE Then
            Return GartaNia.Fundamentals.General.MAX_DATE
        End If
        ' The comparisons are strict, so a value exactly equal to MIN_DATE or MAX_DATE skips the
        ' shift and is returned unchanged.
        If (dateValue > GartaNia.Fundamentals.General.MIN_DATE) AndAlso (dateValue < GartaNia.Fundamentals.General.MAX_DATE) Then
            'Convert single value to utc
            dateValue = dateValue.AddHours(-clientOffset)
        End If
        Return dateValue
    End Function


    ''' <summary>
    ''' Typed view over one result set of WorkflowInstanceNode_LoadAll. Each private Integer field
    ''' holds a column ordinal, not a value, and each property reads the current row at that
    ''' ordinal.
    ''' </summary>
    Private Class WorkflowInstanceNodeLoadAll
        Inherits Provider.StoredProcedureWrapperBase

        Public Sub New(dataReader As SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Looks each column up by name. SqlDataReader.GetOrdinal throws IndexOutOfRangeException
        ''' if the procedure stops returning any of these columns.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _State = SQLDataReader.GetOrdinal("State")
            _WorkflowInstance = SQLDataReader.GetOrdinal("WorkflowInstance")
            _WorkflowInstanceId = SQLDataReader.GetOrdinal("WorkflowInstanceId")
            _WorkflowVersion = SQLDataReader.GetOrdinal("WorkflowVersion")
            _WorkflowName = SQLDataReader.GetOrdinal("WorkflowName")
            _TableId = SQLDataReader.GetOrdinal("TableId")
            _RecordId = SQLDataReader.GetOrdinal("RecordId")
            _Initiated = SQLDataReader.GetOrdinal("Initiated")
            _InitiatedBy = SQLDataReader.GetOrdinal("InitiatedBy")
            _InitiatedBy_Name = SQLDataReader.GetOrdinal("InitiatedBy_Name")
            _Started = SQLDataReader.GetOrdinal("Started")
            _Completed = SQLDataReader.GetOrdinal("Completed")
            _WorkflowDescription = SQLDataReader.GetOrdinal("WorkflowDescription")
            _LastError = SQLDataReader.GetOrdinal("LastError")
            _EventCount = SQLDataReader.GetOrdinal("EventCount")
            _Title = SQLDataReader.GetOrdinal("Title")
            _RecordNumber = SQLDataReader.GetOrdinal("RecordNumber")
        End Sub

        Private _State As Integer

        Public ReadOnly Property State() As Integer
            Get
                Return GetInteger(_State)
            End Get
        End Property

        Private _WorkflowInstance As Integer

        Public ReadOnly Property WorkflowInstance() As String
            Get
                Return GetString(_WorkflowInstance)
            End Get
        End Property

        Private _WorkflowInstanceId As Integer

        Public ReadOnly Property WorkflowInstanceId() As Integer
            Get
                Return GetInteger(_WorkflowInstanceId)
            End Get
        End Property

        Private _WorkflowVersion As Integer

        Public ReadOnly Property WorkflowVersion() As Integer
            Get
                Return GetInteger(_WorkflowVersion)
            End Get
        End Property

        Private _WorkflowName As Integer

        Public ReadOnly Property WorkflowName() As String
            Get
                Return GetString(_WorkflowName)
            End Get
        End Property


        Private _TableId As Integer

        Public ReadOnly Property TableId() As Integer
            Get
                Return GetInteger(_TableId)
            End Get
        End Property

        Private _RecordId As Integer

        Public ReadOnly Property RecordId() As Integer
            Get
                Return GetInteger(_RecordId)
            End Get
        End Property

        Private _Initiated As Integer

        Public ReadOnly Property Initiated() As Date
            Get
                Return GetDateTime(_Initiated)
            End Get
        End Property

        Private _InitiatedBy As Integer

        Public ReadOnly Property InitiatedBy() As Integer
            Get
                Return GetInteger(_InitiatedBy)
            End Get
        End Property

        Private _InitiatedBy_Name As Integer

        Public ReadOnly Property InitiatedBy_Name() As String
            Get
                Return GetString(_InitiatedBy_Name)
            End Get
        End Property

        Private _Started As Integer

        Public ReadOnly Property Started() As Date
            Get
                Return GetDateTime(_Started)
            End Get
        End Property

        Private _Completed As Integer

        Public ReadOnly Property Completed() As Date
            Get
                Return GetDateTime(_Completed)
            End Get
        End Property

        Private _WorkflowDescription As Integer

        Public ReadOnly Property WorkflowDescription() As String
            Get
                Return GetString(_WorkflowDescription)
            End Get
        End Property

        Private _LastError As Integer

        Public ReadOnly Property LastError() As String
            Get
                Return GetString(_LastError)
            End Get
        End Property

        Private _EventCount As Integer

        Public ReadOnly Property EventCount() As Integer
            Get
                Return GetInteger(_EventCount)
            End Get
        End Property

        Private _Title As Integer

        Public ReadOnly Property Title() As String
            Get
                Return GetString(_Title)
            End Get
        End Property

        Private _RecordNumber As Integer

        Public ReadOnly Property RecordNumber() As String
            Get
                Return GetString(_RecordNumber)
            End Get
        End Property
    End Class
#End Region


End Class


End Namespace
