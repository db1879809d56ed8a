' Data-access provider that moves performance-test environment statistics and a
' disk-and-configuration snapshot between model objects and SQL Server, entirely through stored
' procedures. The two row-returning calls go through a private _DR helper that opens its own
' connection and returns a reader that closes that connection when closed. A nested typed reader
' class then resolves column ordinals and exposes the current row as properties, and
' FillProperties or an object initializer copies them into new model objects. The other calls open
' a connection, bind input, output or return parameters, execute, and close in Finally. No
' connection is kept between calls; the only shared state is the provider given to the
' constructor, whose connection string every call reads. Failures are handled per method:
' GetUnsended, MarkAsSended and LoadLastStatistics let exceptions propagate; Save and
' SaveSystemDisks return -1; LoadSystemDisks returns Nothing; GetLatestDateSendReport returns
' MIN_DATE.
Imports SqlClient = Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.PerfomanceTest

Namespace Model.Providers.Database.PerfomanceTest

''' <summary>
''' Stores and loads environment statistics and disk figures through stored procedures.
''' </summary>
Public Class EnvironmentStatistics
    Inherits Providers.PerfomanceTest.EnvironmentStatistics

    ''' <summary>
    ''' The base class keeps this provider and exposes it as Provider, and every method below reads
    ''' its connection string through DatabaseProvider.
    ''' </summary>
    Public Sub New(provider As Database.Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Provider here resolves to Database.Provider, the type the constructor requires.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Database.Provider
        Get
            Return CType(Provider, Provider)
        End Get
    End Property


    ''' <summary>
    ''' Typed reader over the rows returned by EnvironmentStatistics_GetUnsended.
    ''' </summary>
    Private Class EnvironmentStatisticsGetUnsended
        Inherits Provider.StoredProcedureWrapperBase

        Public Sub New(dataReader As SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' These hold column positions, not values, which is why they are Int32 even for the string
        ''' and date columns.
        ''' </summary>
        Private _StatisticsId As Int32
        Private _SystemInfo As Int32
        Private _ReportDate As Int32

        ''' <summary>
        ''' Looks up column positions by name once, so the properties below read by ordinal. The
        ''' procedure's result must keep these column names, or GetOrdinal throws.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _StatisticsId = GartaNiaDB.SQLDataReader.GetOrdinal("StatisticsId")
            _SystemInfo = GartaNiaDB.SQLDataReader.GetOrdinal("SystemInfo")
            _ReportDate = GartaNiaDB.SQLDataReader.GetOrdinal("ReportDate")
        End Sub


        ''' <summary>
        ''' Each property reads the reader's current row, so its value changes after every Read;
        ''' FillProperties copies all three right after each successful Read.
        ''' </summary>
        Public ReadOnly Property StatisticsId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_StatisticsId)
            End Get
        End Property

        ''' <summary>
        ''' Returns the column as text; Save later strips characters that XML does not allow before
        ''' sending this value back as an xml parameter.
        ''' </summary>
        Public ReadOnly Property SystemInfo() As String
            Get
                Return GartaNiaDB.GetString(_SystemInfo)
            End Get
        End Property

        Public ReadOnly Property ReportDate() As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_ReportDate)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Returns every unsent row in reader order. An empty result gives an empty list, not Nothing.
    ''' </summary>
    Public Overrides Function GetUnsended() As GartaNiaObjectList(Of Model.PerfomanceTest.EnvironmentStatistics)
        ' Created before the Try, so zero rows still return this empty list, while any exception
        ' leaves the method without returning it.
        Dim environmentStatisticsList As New GartaNiaObjectList(Of Model.PerfomanceTest.EnvironmentStatistics)
        ' Stays Nothing until the wrapper exists, which tells the Finally whether there is
        ' anything to close.
        Dim dataReader As EnvironmentStatisticsGetUnsended = Nothing
        Try
            ' The reader owns its connection through CommandBehavior.CloseConnection, so closing
            ' the reader in Finally also releases the connection.
            Dim dbReader As SqlClient.SqlDataReader = GetUnsended_DR()
            ' If building the wrapper throws, dataReader is still Nothing and the outer Finally
            ' skips it, so the raw reader has to be closed here to release its connection.
            Try
                dataReader = New EnvironmentStatisticsGetUnsended(dbReader)
            Catch
                ' Closing the raw reader closes the connection because of
                ' CommandBehavior.CloseConnection; Throw then rethrows the original exception
                ' unchanged.
                dbReader.Close()
                Throw
            End Try
            ' Each Read moves to the next row and returns False after the last, so the loop runs
            ' once per row the procedure returns.
            Do While (dataReader.Read())
                ' Every row gets its own model object bound to the same provider, so the list
                ' never shares instances between rows.
                Dim objectData As Model.PerfomanceTest.EnvironmentStatistics = New Model.PerfomanceTest.EnvironmentStatistics(DatabaseProvider)
                If objectData IsNot Nothing Then
                    ' Resolves to the private overload below because its parameter type matches
                    ' this wrapper.
                    FillProperties(objectData, dataReader)

                    environmentStatisticsList.Add(objectData)
                End If

            Loop
        Finally
            If dataReader IsNot Nothing Then dataReader.Close()
        End Try
        ' For example, three unsent rows give a list of three objects, in the order the procedure
        ' returned them.
        Return environmentStatisticsList
    End Function

    ''' <summary>
    ''' Opens a new connection per call and hands it to the reader. The caller must close the reader
    ''' to close the connection.
    ''' </summary>
    Private Function GetUnsended_DR() As SqlClient.SqlDataReader
        Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlClient.SqlCommand("EnvironmentStatistics_GetUnsended", connection) With {.CommandType = CommandType.StoredProcedure}
        ' Open sits before the Try: if it throws, nothing is open yet and the exception goes
        ' straight to the caller.
        connection.Open()
        Try
            ' On success the connection now belongs to the returned reader and stays open until
            ' that reader is closed.
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            connection.Close()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Copies the columns one to one; a new column means a new ordinal field, a GetOrdinal lookup,
    ''' a property and a line here.
    ''' </summary>
    Private Overloads Sub FillProperties(objectData As Model.PerfomanceTest.EnvironmentStatistics, dr As EnvironmentStatisticsGetUnsended)
        objectData.StatisticsId = dr.StatisticsId
        objectData.SystemInfo = dr.SystemInfo
        objectData.ReportDate = dr.ReportDate
    End Sub

    ''' <summary>
    ''' The id string goes to the procedure unchanged. Failures propagate to the caller, but the
    ''' connection is still closed.
    ''' </summary>
    Public Overrides Sub MarkAsSended(environmentStatisticsIdString As String)
        ' Neither constructor opens anything, so creating them outside the Try leaves nothing to
        ' release if they throw.
        Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlClient.SqlCommand("EnvironmentStatistics_MarkAsSended", connection)

        Try

            ' No size is given, so SqlClient sizes the parameter from the string it is given; the
            ' format of the id list is up to the procedure.
            command.Parameters.Add("@EnvironmentStatisticsIdString", SqlDbType.NVarChar).Value = environmentStatisticsIdString

            command.CommandType = CommandType.StoredProcedure

            connection.Open()

            command.ExecuteNonQuery()
        Finally
            ' If Open threw, the state is not Open and Close is skipped; the exception still
            ' propagates after this Finally.
            If connection.State = ConnectionState.Open Then connection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the procedure's RETURN value, or -1 when anything fails. 0 means the call succeeded
    ''' with a zero return.
    ''' </summary>
    Public Overrides Function Save(environmentStatistics As Model.PerfomanceTest.EnvironmentStatistics) As Integer
        Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlClient.SqlCommand("EnvironmentStatistics_Save", connection)
        ' Stays 0 until the RETURN value is read after a successful ExecuteNonQuery; the Catch
        ' returns -1 instead of this value.
        Dim returnValue As Integer = 0
        Try

            With command.Parameters
                ' Parameters are bound by name for stored procedures, so the order of these Add
                ' calls does not matter, only the names.
                .Add("@StatisticsId", SqlDbType.Int).Value = environmentStatistics.StatisticsId
                ' A SQL Server xml parameter rejects characters that XML does not allow, so they
                ' are stripped first.
                .Add("@SystemInfo", SqlDbType.Xml).Value = StringHelperFunctions.String.RemoveIllegalXMLChars(environmentStatistics.SystemInfo)

                ' ReturnValue direction captures the procedure's RETURN status, not a result set.
                ' It can be read only after execution.
                .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            End With

            command.CommandType = CommandType.StoredProcedure

            connection.Open()

            command.ExecuteNonQuery()

            ' CType throws if the procedure returns nothing usable; the catch turns that into -1.
            returnValue = CType(command.Parameters("@ReturnId").Value, Integer)
        Catch ex As Exception
            ' Returning from inside Catch still runs the Finally, so the connection is closed
            ' before -1 reaches the caller; the exception itself is not passed on or logged here.
            Return -1
        Finally
            ' Close does not throw on a connection that never opened, so this also covers a
            ' failure before or during Open.
            connection.Close()
        End Try
        ' For example, a procedure RETURN of 7 gives 7; a procedure that itself returns -1 looks
        ' the same to the caller as a failure.
        Return returnValue
    End Function

    ''' <summary>
    ''' Writes one snapshot of configuration and disk figures. It returns the procedure's RETURN
    ''' value, or -1 after logging the exception.
    ''' </summary>
    Public Overrides Function SaveSystemDisks(systemDisks As Model.PerfomanceTest.SystemDisks) As Integer
        Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlClient.SqlCommand("EnvironmentStatistics_SaveSystemDisks", connection)
        ' Same return scheme as Save: 0 until the RETURN value is read, -1 from the Catch.
        Dim returnValue As Integer = 0
        Try

            With command.Parameters
                ' The three Sett values are plain inputs; like every parameter here they bind by
                ' name, so the order of these Add calls does not matter.
                .Add("@Sett675CountCorrectAddresses", SqlDbType.Int).Value = systemDisks.Sett675CountCorrectAddresses
                .Add("@Sett676MinSize", SqlDbType.Int).Value = systemDisks.Sett676MinSize
                .Add("@Sett680LastDateTimeCheck", SqlDbType.DateTime).Value = systemDisks.Sett680LastDateTimeCheck
                ' At most 15 characters are sent, which fits a dotted IPv4 address such as
                ' 255.255.255.255.
                .Add("@DSIPAddress", SqlDbType.NVarChar, 15).Value = systemDisks.DSIPAddress
                ' With a declared size of 100, a longer computer name is cut to its first 100
                ' characters before it is sent.
                .Add("@DSComputerName", SqlDbType.NVarChar, 100).Value = systemDisks.DSComputerName
                .Add("@DSSourceConfigEnum", SqlDbType.Int).Value = systemDisks.DSSourceConfigEnum
                .Add("@DSDate", SqlDbType.DateTime).Value = systemDisks.DSDate
                ' Drive names are two characters, for example "C:".
                .Add("@DSDriveName", SqlDbType.NVarChar, 2).Value = systemDisks.DSDriveName
                ' Free-space values are sent as Int, so the model values must fit a 32-bit integer
                ' or the send fails and this method returns -1.
                .Add("@DSDriveFreeSpace", SqlDbType.Int).Value = systemDisks.DSDriveFreeSpace
                .Add("@DSLastCheckLowFreeSpace", SqlDbType.DateTime).Value = systemDisks.DSLastCheckLowFreeSpace
                .Add("@DSWindowsDriveName", SqlDbType.NVarChar, 2).Value = systemDisks.DSWindowsDriveName
                .Add("@DSWindowsDriveFreeSpace", SqlDbType.Int).Value = systemDisks.DSWindowsDriveFreeSpace

                ' The SQL-side fields mirror the DS fields above in type and size.
                .Add("@SQLIPAddress", SqlDbType.NVarChar, 15).Value = systemDisks.SQLIPAddress
                .Add("@SQLComputerName", SqlDbType.NVarChar, 100).Value = systemDisks.SQLComputerName
                .Add("@SQLSourceConfigEnum", SqlDbType.Int).Value = systemDisks.SQLSourceConfigEnum
                .Add("@SQLDate", SqlDbType.DateTime).Value = systemDisks.SQLDate
                .Add("@SQLDataDriveName", SqlDbType.NVarChar, 2).Value = systemDisks.SQLDataDriveName
                .Add("@SQLDataDriveFreeSpace", SqlDbType.Int).Value = systemDisks.SQLDataDriveFreeSpace
                .Add("@SQLLogDriveName", SqlDbType.NVarChar, 2).Value = systemDisks.SQLLogDriveName
                .Add("@SQLLogDriveFreeSpace", SqlDbType.Int).Value = systemDisks.SQLLogDriveFreeSpace
                .Add("@SQLWindowsDriveName", SqlDbType.NVarChar, 2).Value = systemDisks.SQLWindowsDriveName
                .Add("@SQLWindowsDriveFreeSpace", SqlDbType.Int).Value = systemDisks.SQLWindowsDriveFreeSpace


                ' The output parameters in LoadSystemDisks use the same names, types and sizes as
                ' these, so both methods must change together.
                .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            End With

            command.CommandType = CommandType.StoredProcedure

            connection.Open()

            command.ExecuteNonQuery()

            ' A RETURN value that does not convert to Integer also lands in the Catch, so it is
            ' logged and becomes -1.
            returnValue = CType(command.Parameters("@ReturnId").Value, Integer)
        Catch ex As Exception
            ' The full exception text is logged before -1 is returned, so callers see only the
            ' code.
            GartaNia.Fundamentals.Model.Log.LogException.LogFromClient(DatabaseProvider, ex.ToString, True)
            ' As in Save, the Finally below still closes the connection after this Return.
            Return -1
        Finally
            connection.Close()
        End Try
        Return returnValue
    End Function

    ''' <summary>
    ''' Returns Nothing if the call or any conversion fails, because the catch does not rethrow.
    ''' </summary>
    Public Overrides Function LoadSystemDisks() As Model.PerfomanceTest.SystemDisks
        ' Set only at the very end of the Try, so callers get either Nothing or an object with
        ' every field filled.
        Dim systemDisks As GartaNia.Fundamentals.Model.PerfomanceTest.SystemDisks = Nothing

        Using connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

            Dim command As SqlClient.SqlCommand = New SqlClient.SqlCommand("EnvironmentStatistics_LoadSystemDisks", connection)
            Try
                command.CommandType = CommandType.StoredProcedure

                ' String output parameters need an explicit size, or SqlClient rejects the
                ' command; the sizes match SaveSystemDisks.
                command.Parameters.Add("@Sett675CountCorrectAddresses", SqlDbType.Int).Direction = ParameterDirection.Output
                command.Parameters.Add("@Sett676MinSize", SqlDbType.Int).Direction = ParameterDirection.Output
                command.Parameters.Add("@Sett680LastDateTimeCheck", SqlDbType.DateTime).Direction = ParameterDirection.Output
                command.Parameters.Add("@DSIPAddress", SqlDbType.NVarChar, 15).Direction = ParameterDirection.Output
                command.Parameters.Add("@DSComputerName", SqlDbType.NVarChar, 100).Direction = ParameterDirection.Output
                command.Parameters.Add("@DSSourceConfigEnum", SqlDbType.Int).Direction = ParameterDirection.Output
                command.Parameters.Add("@DSDate", SqlDbType.DateTime).Direction = ParameterDirection.Output
                command.Parameters.Add("@DSDriveName", SqlDbType.NVarChar, 2).Direction = ParameterDirection.Output
                command.Parameters.Add("@DSDriveFreeSpace", SqlDbType.Int).Direction = ParameterDirection.Output
                command.Parameters.Add("@DSLastCheckLowFreeSpace", SqlDbType.DateTime).Direction = ParameterDirection.Output
                command.Parameters.Add("@DSWindowsDriveName", SqlDbType.NVarChar, 2).Direction = ParameterDirection.Output
                command.Parameters.Add("@DSWindowsDriveFreeSpace", SqlDbType.Int).Direction = ParameterDirection.Output
                command.Parameters.Add("@SQLIPAddress", SqlDbType.NVarChar, 15).Direction = ParameterDirection.Output
                command.Parameters.Add("@SQLComputerName", SqlDbType.NVarChar, 100).Direction = ParameterDirection.Output
                command.Parameters.Add("@SQLSourceConfigEnum", SqlDbType.Int).Direction = ParameterDirection.Output
                command.Parameters.Add("@SQLDate", SqlDbType.DateTime).Direction = ParameterDirection.Output
                command.Parameters.Add("@SQLDataDriveName", SqlDbType.NVarChar, 2).Direction = ParameterDirection.Output
                command.Parameters.Add("@SQLDataDriveFreeSpace", SqlDbType.Int).Direction = ParameterDirection.Output
                command.Parameters.Add("@SQLLogDriveName", SqlDbType.NVarChar, 2).Direction = ParameterDirection.Output
                command.Parameters.Add("@SQLLogDriveFreeSpace", SqlDbType.Int).Direction = ParameterDirection.Output
                command.Parameters.Add("@SQLWindowsDriveName", SqlDbType.NVarChar, 2).Direction = ParameterDirection.Output
                command.Parameters.Add("@SQLWindowsDriveFreeSpace", SqlDbType.Int).Direction = ParameterDirection.Output


                ' Open is inside the Try, so a connection failure also ends in the Catch and the
                ' method returns Nothing.
                connection.Open()

                ' Output values are available only after execution completes.
                command.ExecuteNonQuery()

                ' Each field falls back to a default when the procedure returns NULL: 0 for
                ' numbers, String.Empty for text, MIN_DATE for dates.
                Dim counterCorrectAddresses As Integer = 0
                ' The DBNull check comes first because Convert.ToInt32 on DBNull throws; for
                ' example, a NULL count leaves counterCorrectAddresses at 0 instead of failing the
                ' whole load.
                If command.Parameters("@Sett675CountCorrectAddresses").Value IsNot DBNull.Value Then counterCorrectAddresses = System.Convert.ToInt32(command.Parameters("@Sett675CountCorrectAddresses").Value)

                Dim minSize As Integer = 0
                If command.Parameters("@Sett676MinSize").Value IsNot DBNull.Value Then minSize = System.Convert.ToInt32(command.Parameters("@Sett676MinSize").Value)

                ' Start from MIN_DATE so both a NULL and a date that fails the check below give
                ' the same result.
                Dim lastDateTimeCheck As DateTime = GartaNia.Fundamentals.General.MIN_DATE
                ' A stored date for which IsDateNearExtremDate holds is treated like NULL, so
                ' callers get MIN_DATE rather than that date.
                If command.Parameters("@Sett680LastDateTimeCheck").Value IsNot DBNull.Value AndAlso Not GartaNia.Fundamentals.General.IsDateNearExtremDate(System.Convert.ToDateTime(command.Parameters("@Sett680LastDateTimeCheck").Value)) Then lastDateTimeCheck = System.Convert.ToDateTime(command.Parameters("@Sett680LastDateTimeCheck").Value)

                ' Text outputs use String.Empty as the NULL default, so callers never get Nothing
                ' for these fields from a successful load.
                Dim DSIPAddress As String = String.Empty
                If command.Parameters("@DSIPAddress").Value IsNot DBNull.Value Then DSIPAddress = System.Convert.ToString(command.Parameters("@DSIPAddress").Value)

                Dim DSComputerName As String = String.Empty
                If command.Parameters("@DSComputerName").Value IsNot DBNull.Value Then DSComputerName = System.Convert.ToString(command.Parameters("@DSComputerName").Value)

                Dim DSSourceConfigEnum As Integer = 0
                ' Kept as a raw Integer; nothing here maps it to an enum type or checks its range.
                If command.Parameters("@DSSourceConfigEnum").Value IsNot DBNull.Value Then DSSourceConfigEnum = System.Convert.ToInt32(command.Parameters("@DSSourceConfigEnum").Value)

                Dim DSDate As DateTime = GartaNia.Fundamentals.General.MIN_DATE
                ' Same rule as the Sett680 date; the output value is converted twice, once for the
                ' check and once for the assignment.
                If command.Parameters("@DSDate").Value IsNot DBNull.Value AndAlso Not GartaNia.Fundamentals.General.IsDateNearExtremDate(System.Convert.ToDateTime(command.Parameters("@DSDate").Value)) Then DSDate = System.Convert.ToDateTime(command.Parameters("@DSDate").Value)

                Dim DSDriveName As String = String.Empty
                ' A NULL drive name becomes String.Empty, so an empty string and a NULL column
                ' cannot be told apart after loading.
                If command.Parameters("@DSDriveName").Value IsNot DBNull.Value Then DSDriveName = System.Convert.ToString(command.Parameters("@DSDriveName").Value)

                Dim DSDriveFreeSpace As Integer = 0
                ' A NULL free-space value becomes 0, which reads the same as a drive reported with
                ' zero free space.
                If command.Parameters("@DSDriveFreeSpace").Value IsNot DBNull.Value Then DSDriveFreeSpace = System.Convert.ToInt32(command.Parameters("@DSDriveFreeSpace").Value)

                Dim DSLastCheckLowFreeSpace As DateTime = GartaNia.Fundamentals.General.MIN_DATE
                If command.Parameters("@DSLastCheckLowFreeSpace").Value IsNot DBNull.Value AndAlso Not GartaNia.Fundamentals.General.IsDateNearExtremDate(System.Convert.ToDateTime(command.Parameters("@DSLastCheckLowFreeSpace").Value)) Then DSLastCheckLowFreeSpace = System.Convert.ToDateTime(command.Parameters("@DSLastCheckLowFreeSpace").Value)

                Dim DSWindowsDriveName As String = String.Empty
                If command.Parameters("@DSWindowsDriveName").Value IsNot DBNull.Value Then DSWindowsDriveName = System.Convert.ToString(command.Parameters("@DSWindowsDriveName").Value)

                Dim DSWindowsDriveFreeSpace As Integer = 0
                If command.Parameters("@DSWindowsDriveFreeSpace").Value IsNot DBNull.Value Then DSWindowsDriveFreeSpace = System.Convert.ToInt32(command.Parameters("@DSWindowsDriveFreeSpace").Value)

                Dim SQLIPAddress As String = String.Empty
                If command.Parameters("@SQLIPAddress").Value IsNot DBNull.Value Then SQLIPAddress = System.Convert.ToString(command.Parameters("@SQLIPAddress").Value)

                Dim SQLComputerName As String = String.Empty
                If command.Parameters("@SQLComputerName").Value IsNot DBNull.Value Then SQLComputerName = System.Convert.ToString(command.Parameters("@SQLComputerName").Value)

                Dim SQLSourceConfigEnum As Integer = 0
                ' The SQL-side fields use the same NULL defaults as the DS fields: 0, String.Empty
                ' or MIN_DATE.
                If command.Parameters("@SQLSourceConfigEnum").Value IsNot DBNull.Value Then SQLSourceConfigEnum = System.Convert.ToInt32(command.Parameters("@SQLSourceConfigEnum").Value)

                Dim SQLDate As DateTime = GartaNia.Fundamentals.General.MIN_DATE
                If command.Parameters("@SQLDate").Value IsNot DBNull.Value AndAlso Not GartaNia.Fundamentals.General.IsDateNearExtremDate(System.Convert.ToDateTime(command.Parameters("@SQLDate").Value)) Then SQLDate = System.Convert.ToDateTime(command.Parameters("@SQLDate").Value)

                Dim SQLDataDriveName As String = String.Empty
                If command.Parameters("@SQLDataDriveName").Value IsNot DBNull.Value Then SQLDataDriveName = System.Convert.ToString(command.Parameters("@SQLDataDriveName").Value)

                Dim SQLDataDriveFreeSpace As Integer = 0
                If command.Parameters("@SQLDataDriveFreeSpace").Value IsNot DBNull.Value Then SQLDataDriveFreeSpace = System.Convert.ToInt32(command.Parameters("@SQLDataDriveFreeSpace").Value)

                Dim SQLLogDriveName As String = String.Empty
                If command.Parameters("@SQLLogDriveName").Value IsNot DBNull.Value Then SQLLogDriveName = System.Convert.ToString(command.Parameters("@SQLLogDriveName").Value)

                Dim SQLLogDriveFreeSpace As Integer = 0
                If command.Parameters("@SQLLogDriveFreeSpace").Value IsNot DBNull.Value Then SQLLogDriveFreeSpace = System.Convert.ToInt32(command.Parameters("@SQLLogDriveFreeSpace").Value)

                Dim SQLWindowsDriveName As String = String.Empty
                If command.Parameters("@SQLWindowsDriveName").Value IsNot DBNull.Value Then SQLWindowsDriveName = System.Convert.ToString(command.Parameters("@SQLWindowsDriveName").Value)

                Dim SQLWindowsDriveFreeSpace As Integer = 0
                If command.Parameters("@SQLWindowsDriveFreeSpace").Value IsNot DBNull.Value Then SQLWindowsDriveFreeSpace = System.Convert.ToInt32(command.Parameters("@SQLWindowsDriveFreeSpace").Value)


                ' Built only after every field converts. One failed conversion leaves systemDisks
                ' as Nothing.
                systemDisks = New Model.PerfomanceTest.SystemDisks With { _
                    .Sett675CountCorrectAddresses = counterCorrectAddresses, _
                    .Sett676MinSize = minSize, _
                    .Sett680LastDateTimeCheck = lastDateTimeCheck, _
                    .DSIPAddress = DSIPAddress, _
                    .DSComputerName = DSComputerName, _
                    .DSSourceConfigEnum = DSSourceConfigEnum, _
                    .DSDate = DSDate, _
                    .DSDriveName = DSDriveName, _
                    .DSDriveFreeSpace = DSDriveFreeSpace, _
                    .DSLastCheckLowFreeSpace = DSLastCheckLowFreeSpace, _
                    .DSWindowsDriveName = DSWindowsDriveName, _
                    .DSWindowsDriveFreeSpace = DSWindowsDriveFreeSpace, _
                    .SQLIPAddress = SQLIPAddress, _
                    .SQLComputerName = SQLComputerName, _
                    .SQLSourceConfigEnum = SQLSourceConfigEnum, _
                    .SQLDate = SQLDate, _
                    .SQLDataDriveName = SQLDataDriveName, _
                    .SQLDataDriveFreeSpace = SQLDataDriveFreeSpace, _
                    .SQLLogDriveName = SQLLogDriveName, _
                    .SQLLogDriveFreeSpace = SQLLogDriveFreeSpace, _
                    .SQLWindowsDriveName = SQLWindowsDriveName, _
                    .SQLWindowsDriveFreeSpace = SQLWindowsDriveFreeSpace}

            Catch ex As Exception
                ex.ToString()
            Finally
                connection.Close()
            End Try
        End Using
        ' Nothing here means the call or a conversion failed; the exception is not passed on, so
        ' callers have to check for Nothing.
        Return systemDisks
    End Function

    ''' <summary>
    ''' Same column layout as EnvironmentStatisticsGetUnsended, read from
    ''' EnvironmentStatistics_LoadLastStatistics.
    ''' </summary>
    Private Class EnvironmentStatisticLoadLastStatistics
        Inherits Provider.StoredProcedureWrapperBase

        Public Sub New(dataReader As SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Ordinals again, resolved against this procedure's result, which must therefore return
        ''' the same three column names.
        ''' </summary>
        Private _StatisticsId As Int32
        Private _SystemInfo As Int32
        Private _ReportDate As Int32

        ''' <summary>
        ''' Same lookups as EnvironmentStatisticsGetUnsended; a rename on either procedure must be
        ''' matched in its own wrapper.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _StatisticsId = GartaNiaDB.SQLDataReader.GetOrdinal("StatisticsId")
            _SystemInfo = GartaNiaDB.SQLDataReader.GetOrdinal("SystemInfo")
            _ReportDate = GartaNiaDB.SQLDataReader.GetOrdinal("ReportDate")
        End Sub


        ''' <summary>
        ''' Read once right after the single Read in LoadLastStatistics, so only the first row's
        ''' value is ever used.
        ''' </summary>
        Public ReadOnly Property StatisticsId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_StatisticsId)
            End Get
        End Property

        Public ReadOnly Property SystemInfo() As String
            Get
                Return GartaNiaDB.GetString(_SystemInfo)
            End Get
        End Property

        Public ReadOnly Property ReportDate() As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_ReportDate)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Only the first row is used. No rows gives Nothing.
    ''' </summary>
    Public Overrides Function LoadLastStatistics() As Model.PerfomanceTest.EnvironmentStatistics
        ' Remains Nothing when the procedure returns no rows.
        Dim lastStatistics As Model.PerfomanceTest.EnvironmentStatistics = Nothing

        Dim dataReader As EnvironmentStatisticLoadLastStatistics = Nothing
        Try
            ' The reader closes its own connection, so no separate connection handling is needed
            ' here.
            dataReader = New EnvironmentStatisticLoadLastStatistics(LoadLastStatistics_DR)
            ' Read is called once: extra rows are never read and are dropped when the reader is
            ' closed. There is no Catch, so errors go to the caller.
            If dataReader.Read() Then
                lastStatistics = New GartaNia.Fundamentals.Model.PerfomanceTest.EnvironmentStatistics(DatabaseProvider) With { _
                        .StatisticsId = dataReader.StatisticsId, _
                        .SystemInfo = dataReader.SystemInfo, _
                        .ReportDate = dataReader.ReportDate _
                }
            End If

        Finally
            ' Closing the wrapper's reader also closes its connection, through
            ' CommandBehavior.CloseConnection set in LoadLastStatistics_DR.
            If dataReader IsNot Nothing Then dataReader.Close()
        End Try

        Return lastStatistics
    End Function

    ''' <summary>
    ''' Same shape and ownership rules as GetUnsended_DR: a new connection per call, closed here
    ''' only if ExecuteReader fails.
    ''' </summary>
    Private Function LoadLastStatistics_DR() As SqlClient.SqlDataReader
        Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlClient.SqlCommand("EnvironmentStatistics_LoadLastStatistics", connection) With {.CommandType = CommandType.StoredProcedure}
        connection.Open()
        Try
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            connection.Close()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns MIN_DATE when the call fails or when the output is NULL, because CDate on DBNull
    ''' throws and the catch handles it.
    ''' </summary>
    Public Overrides Function GetLatestDateSendReport() As DateTime
        ' The default MIN_DATE is what callers get for both a failure and a NULL output.
        Dim latestDateSendReport As DateTime = GartaNia.Fundamentals.General.MIN_DATE
        ' Created outside the Try so the Finally can always call Close on it.
        Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Try
            Dim command As New SqlClient.SqlCommand("EnvironmentStatistics_GetLatestDateSendReport", connection)

            ' The date comes back through an output parameter, not a result set.
            command.Parameters.Add("@ReturnDate", SqlDbType.DateTime).Direction = ParameterDirection.Output

            command.CommandType = CommandType.StoredProcedure

            connection.Open()

            ' ExecuteNonQuery runs the procedure without a result set; the date is taken from the
            ' output parameter afterwards.
            command.ExecuteNonQuery()

            latestDateSendReport = CDate(command.Parameters("@ReturnDate").Value)

        Catch ex As Exception
            ' Reached only when an earlier step threw, so nothing from the output parameter was
            ' assigned; this sets the MIN_DATE default again.
            latestDateSendReport = GartaNia.Fundamentals.General.MIN_DATE
        Finally
            ' Close also runs when Open never succeeded and does not throw then.
            connection.Close()
        End Try
        Return latestDateSendReport
    End Function

End Class
End Namespace
