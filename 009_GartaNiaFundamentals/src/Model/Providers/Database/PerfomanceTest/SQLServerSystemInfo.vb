' Collects SQL Server instance details and database statistics by calling stored procedures
' through the database provider's connection strings, and returns them as model objects or plain
' values. GetCurrentServerInfo reads some thirty output parameters into a new SQLServerSystemInfo
' model, then calls GetCurrentDatabaseSize, which reads the first row of a space-used result
' through the private reader wrapper at the bottom of the class. CalculateSizeAllDocuments runs a
' separate long-running procedure and hands back a date plus a size through a ByRef argument.
' GetCurrentServerInfo and CalculateSizeAllDocuments log failures and return default values
' instead of throwing, while GetCurrentDatabaseSize lets its exceptions reach the caller.
Imports Microsoft.Data

Namespace Model.Providers.Database.PerfomanceTest

  Public Class SQLServerSystemInfo
    Inherits Model.Providers.PerfomanceTest.SQLServerSystemInfo

    ''' <summary>
    ''' Casts the inherited Provider back to the database provider type so the methods below can
    ''' reach ConnectionString and ConnectionStringWithVeryLongTimeOut; the constructor only accepts
    ''' that type, so the cast matches what was passed in.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Database.Provider
      Get
        Return CType(Provider, Provider)
      End Get
    End Property

    Public Sub New(provider As Database.Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Returns Nothing when opening the connection, executing the procedure or converting any
    ''' output fails, because the exception is logged in the Catch and not rethrown. Otherwise every
    ''' output is read with a fallback for NULL, and the database size is filled in as a last step.
    ''' </summary>
    Public Overrides Function GetCurrentServerInfo() As Model.PerfomanceTest.SQLServerSystemInfo
      ' Declared outside the Try with no explicit start value, so it stays 0 when the procedure
      ' returns NULL for this output.
      Dim sizeAllDocumentsConfig As Int32

      ' Starting from Nothing lets callers detect failure, and it also decides whether the
      ' database size lookup after the Try runs at all.
      GetCurrentServerInfo = Nothing
      Using connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim commandSystemInfo As New SqlClient.SqlCommand("SystemInfo_GetSQLServerSystemInfo", connection)
        Try
          With commandSystemInfo
            .CommandType = CommandType.StoredProcedure
            With .Parameters
              ' All parameters are output only; SqlClient binds stored procedure parameters by
              ' name, so their order here need not match the procedure. The declared sizes cap
              ' what comes back, so each drive name holds a single character.
              .Add("@ServerName", SqlDbType.NVarChar, 128).Direction = ParameterDirection.Output
              .Add("@EngineEdition", SqlDbType.Int).Direction = ParameterDirection.Output
              .Add("@EditionID", SqlDbType.BigInt).Direction = ParameterDirection.Output
              .Add("@Edition", SqlDbType.NVarChar, 128).Direction = ParameterDirection.Output
              .Add("@IsLocalDB", SqlDbType.Bit).Direction = ParameterDirection.Output
              .Add("@BuildClrVersion", SqlDbType.NVarChar, 128).Direction = ParameterDirection.Output
              .Add("@ComputerNamePhysicalNetBIOS", SqlDbType.NVarChar, 128).Direction = ParameterDirection.Output
              .Add("@InstanceName", SqlDbType.NVarChar, 128).Direction = ParameterDirection.Output
              .Add("@MachineName", SqlDbType.NVarChar, 128).Direction = ParameterDirection.Output
              .Add("@HostName", SqlDbType.NVarChar, 128).Direction = ParameterDirection.Output
              .Add("@LogDriveName", SqlDbType.NVarChar, 1).Direction = ParameterDirection.Output
              .Add("@DataDriveName", SqlDbType.NVarChar, 1).Direction = ParameterDirection.Output
              .Add("@LogPhysicalFileName", SqlDbType.NVarChar, 255).Direction = ParameterDirection.Output
              .Add("@DataPhysicalFileName", SqlDbType.NVarChar, 255).Direction = ParameterDirection.Output
              .Add("@LogFileSizeInMegabytes", SqlDbType.Int).Direction = ParameterDirection.Output
              .Add("@DataFileSizeInMegabytes", SqlDbType.Int).Direction = ParameterDirection.Output
              .Add("@LogDriveFreeSpaceInMegabytes", SqlDbType.Int).Direction = ParameterDirection.Output
              .Add("@DataDriveFreeSpaceInMegabytes", SqlDbType.Int).Direction = ParameterDirection.Output
              .Add("@CountOfDocumentVersions", SqlDbType.Int).Direction = ParameterDirection.Output
              .Add("@CountOfContacts", SqlDbType.Int).Direction = ParameterDirection.Output
              .Add("@CountOfUsers", SqlDbType.Int).Direction = ParameterDirection.Output
              .Add("@CountOfMsgDocuments", SqlDbType.Int).Direction = ParameterDirection.Output
              .Add("@RecoveryMode", SqlDbType.NVarChar, 30).Direction = ParameterDirection.Output
              .Add("@SizeAllDocuments", SqlDbType.BigInt).Direction = ParameterDirection.Output
              .Add("@SizeAllDocumentsDate", SqlDbType.DateTime).Direction = ParameterDirection.Output
              .Add("@SizeAllDocumentsConfig", SqlDbType.Int).Direction = ParameterDirection.Output
              .Add("@Collation", SqlDbType.NVarChar, 128).Direction = ParameterDirection.Output
              .Add("@SQLServerBuildVersion", SqlDbType.NVarChar, 255).Direction = ParameterDirection.Output
              .Add("@ServerVersionFullInfo", SqlDbType.NVarChar, 500).Direction = ParameterDirection.Output

              .Add("@GartaNiaWebServerURL", SqlDbType.NVarChar, 3000).Direction = ParameterDirection.Output
            End With

            ' The connection is opened only after the parameter list is built; if opening fails,
            ' control goes to the Catch and the result stays Nothing.
            connection.Open()

            ' Output parameter values are filled only once the procedure has finished executing,
            ' so every read below must come after this call.
            .ExecuteNonQuery()

            Dim serverName As String

            serverName = String.Empty
            ' Each output follows the same rule: DBNull leaves the default, which is an empty
            ' string for text, 0 for numbers and False for flags; anything else is converted to
            ' the field's type.
            If .Parameters.Item("@ServerName").Value IsNot DBNull.Value Then
              serverName = System.Convert.ToString(.Parameters.Item("@ServerName").Value)
            End If

            Dim engineEdition As Int32

            engineEdition = 0
            If .Parameters.Item("@EngineEdition").Value IsNot DBNull.Value Then
              engineEdition = System.Convert.ToInt32(.Parameters.Item("@EngineEdition").Value)
            End If

            Dim editionId As Int64

            editionId = 0
            If .Parameters.Item("@EditionID").Value IsNot DBNull.Value Then
              editionId = System.Convert.ToInt64(.Parameters.Item("@EditionID").Value)
            End If

            Dim editionName As String

            editionName = String.Empty
            If .Parameters.Item("@Edition").Value IsNot DBNull.Value Then
              editionName = System.Convert.ToString(.Parameters.Item("@Edition").Value)
            End If

            Dim isLocalDB As Boolean

            isLocalDB = False
            If .Parameters.Item("@IsLocalDB").Value IsNot DBNull.Value Then
              isLocalDB = System.Convert.ToBoolean(.Parameters.Item("@IsLocalDB").Value)
            End If

            Dim buildClrVersionName As String

            buildClrVersionName = String.Empty
            If .Parameters.Item("@BuildClrVersion").Value IsNot DBNull.Value Then
              buildClrVersionName = System.Convert.ToString(.Parameters.Item("@BuildClrVersion").Value)
            End If

            Dim computerNamePhysicalNetBIOS As String

            computerNamePhysicalNetBIOS = String.Empty
            If .Parameters.Item("@ComputerNamePhysicalNetBIOS").Value IsNot DBNull.Value Then
              computerNamePhysicalNetBIOS = System.Convert.ToString(.Parameters.Item("@ComputerNamePhysicalNetBIOS").Value)
            End If

            Dim instanceName As String

            instanceName = String.Empty
            If .Parameters.Item("@InstanceName").Value IsNot DBNull.Value Then
              instanceName = System.Convert.ToString(.Parameters.Item("@InstanceName").Value)
            End If

            Dim machineName As String

            machineName = String.Empty
            If .Parameters.Item("@MachineName").Value IsNot DBNull.Value Then
              machineName = System.Convert.ToString(.Parameters.Item("@MachineName").Value)
            End If

            Dim hostName As String

            hostName = String.Empty
            If .Parameters.Item("@HostName").Value IsNot DBNull.Value Then
              hostName = System.Convert.ToString(.Parameters.Item("@HostName").Value)
            End If

            Dim logDriveName As String

            logDriveName = String.Empty
            If .Parameters.Item("@LogDriveName").Value IsNot DBNull.Value Then
              logDriveName = System.Convert.ToString(.Parameters.Item("@LogDriveName").Value)
            End If

            Dim dataDriveName As String

            dataDriveName = String.Empty
            If .Parameters.Item("@DataDriveName").Value IsNot DBNull.Value Then
              dataDriveName = System.Convert.ToString(.Parameters.Item("@DataDriveName").Value)
            End If

            Dim logPhysicalFileName As String

            logPhysicalFileName = String.Empty
            If .Parameters.Item("@LogPhysicalFileName").Value IsNot DBNull.Value Then
              logPhysicalFileName = System.Convert.ToString(.Parameters.Item("@LogPhysicalFileName").Value)
            End If

            Dim dataPhysicalFileName As String

            dataPhysicalFileName = String.Empty
            If .Parameters.Item("@DataPhysicalFileName").Value IsNot DBNull.Value Then
              dataPhysicalFileName = System.Convert.ToString(.Parameters.Item("@DataPhysicalFileName").Value)
            End If

            Dim logFileSizeInMegabytes As Int32

            logFileSizeInMegabytes = 0
            If .Parameters.Item("@LogFileSizeInMegabytes").Value IsNot DBNull.Value Then
              logFileSizeInMegabytes = System.Convert.ToInt32(.Parameters.Item("@LogFileSizeInMegabytes").Value)
            End If

            Dim dataFileSizeInMegabytes As Int32

            dataFileSizeInMegabytes = 0
            If .Parameters.Item("@DataFileSizeInMegabytes").Value IsNot DBNull.Value Then
              dataFileSizeInMegabytes = System.Convert.ToInt32(.Parameters.Item("@DataFileSizeInMegabytes").Value)
            End If

            Dim logDriveFreeSpaceInMegabytes As Int32

            logDriveFreeSpaceInMegabytes = 0
            If .Parameters.Item("@LogDriveFreeSpaceInMegabytes").Value IsNot DBNull.Value Then
              logDriveFreeSpaceInMegabytes = System.Convert.ToInt32(.Parameters.Item("@LogDriveFreeSpaceInMegabytes").Value)
            Else
              ' NULL free space becomes -1 instead of 0, so consumers can tell an unknown value
              ' from a drive that is really full (NULL gives -1, a returned 0 stays 0).
              logDriveFreeSpaceInMegabytes = -1
            End If

            Dim dataDriveFreeSpaceInMegabytes As Int32

            dataDriveFreeSpaceInMegabytes = 0
            If .Parameters.Item("@DataDriveFreeSpaceInMegabytes").Value IsNot DBNull.Value Then
              dataDriveFreeSpaceInMegabytes = System.Convert.ToInt32(.Parameters.Item("@DataDriveFreeSpaceInMegabytes").Value)
            Else
              ' Same -1 rule for the data drive as for the log drive above.
              dataDriveFreeSpaceInMegabytes = -1
            End If

            Dim countOfDocumentVersions As Int32

            countOfDocumentVersions = 0
            If .Parameters.Item("@CountOfDocumentVersions").Value IsNot DBNull.Value Then
              countOfDocumentVersions = System.Convert.ToInt32(.Parameters.Item("@CountOfDocumentVersions").Value)
            End If

            Dim countOfContacts As Int32

            countOfContacts = 0
            If .Parameters.Item("@CountOfContacts").Value IsNot DBNull.Value Then
              countOfContacts = System.Convert.ToInt32(.Parameters.Item("@CountOfContacts").Value)
            End If

            Dim countOfUsers As Int32

            countOfUsers = 0
            If .Parameters.Item("@CountOfUsers").Value IsNot DBNull.Value Then
              countOfUsers = System.Convert.ToInt32(.Parameters.Item("@CountOfUsers").Value)
              ' The guest session is taken out of the user count, but only when the count is
              ' positive, so the result never goes negative: 5 becomes 4, and 0 stays 0.
              If countOfUsers > 0 Then
                'minus 1 (GuestSession)
                countOfUsers -= 1
              End If
            End If

            Dim countOfMsgDocuments As Int32

            countOfMsgDocuments = 0
            If .Parameters.Item("@CountOfMsgDocuments").Value IsNot DBNull.Value Then
              countOfMsgDocuments = System.Convert.ToInt32(.Parameters.Item("@CountOfMsgDocuments").Value)
            End If

            Dim recoveryMode As String

            recoveryMode = String.Empty
            If .Parameters.Item("@RecoveryMode").Value IsNot DBNull.Value Then
              recoveryMode = System.Convert.ToString(.Parameters.Item("@RecoveryMode").Value)
            End If

            Dim sizeAllDocuments As Int64

            sizeAllDocuments = 0
            If .Parameters.Item("@SizeAllDocuments").Value IsNot DBNull.Value Then
              sizeAllDocuments = System.Convert.ToInt64(.Parameters.Item("@SizeAllDocuments").Value)
            End If

            Dim sizeAllDocumentsDate As Date

            ' The date stays MIN_DATE both when the output is NULL and when IsDateNearExtremDate
            ' accepts the returned value; only other dates are copied.
            sizeAllDocumentsDate = GartaNia.Fundamentals.General.MIN_DATE
            If .Parameters.Item("@SizeAllDocumentsDate").Value IsNot DBNull.Value Then
              If Not GartaNia.Fundamentals.General.IsDateNearExtremDate(System.Convert.ToDateTime(.Parameters.Item("@SizeAllDocumentsDate").Value)) Then
                sizeAllDocumentsDate = System.Convert.ToDateTime(.Parameters.Item("@SizeAllDocumentsDate").Value)
              End If
            End If
            ' This value has no default line here because the variable was declared at the top of
            ' the method and is still 0.
            If .Parameters.Item("@SizeAllDocumentsConfig").Value IsNot DBNull.Value Then
              sizeAllDocumentsConfig = System.Convert.ToInt32(.Parameters.Item("@SizeAllDocumentsConfig").Value)
            End If
            Dim Collation As String

            Collation = String.Empty
            If .Parameters.Item("@Collation").Value IsNot DBNull.Value Then
              Collation = System.Convert.ToString(.Parameters.Item("@Collation").Value)
            End If

            Dim sqlServerBuildVersion As String

            sqlServerBuildVersion = String.Empty
            If .Parameters.Item("@SQLServerBuildVersion").Value IsNot DBNull.Value Then
              sqlServerBuildVersion = System.Convert.ToString(.Parameters.Item("@SQLServerBuildVersion").Value)
            End If

            Dim serverVersionFullInfo As String

            serverVersionFullInfo = String.Empty
            If .Parameters.Item("@ServerVersionFullInfo").Value IsNot DBNull.Value Then
              serverVersionFullInfo = System.Convert.ToString(.Parameters.Item("@ServerVersionFullInfo").Value)
            End If

            Dim GartaNiaWebServerURL As String

            GartaNiaWebServerURL = String.Empty
            If .Parameters.Item("@GartaNiaWebServerURL").Value IsNot DBNull.Value Then
              GartaNiaWebServerURL = System.Convert.ToString(.Parameters.Item("@GartaNiaWebServerURL").Value)
            End If

            ' The model is created only after every output has been converted, so a conversion
            ' error above leaves the function returning Nothing and no half-filled object.
            GetCurrentServerInfo = New Model.PerfomanceTest.SQLServerSystemInfo(DatabaseProvider)
            With GetCurrentServerInfo
              .ServerName = serverName
              ' Plain numeric casts to the enums: a number with no named member is kept as is
              ' rather than rejected, and a NULL output gives the enum's 0 value.
              .EngineEditionId = CType(engineEdition, Enums.MSSqlServerEngineEdition)
              .EditionId = CType(editionId, Enums.MSSqlServerEditionId)
              .EditionName = editionName
              .IsLocalDB = isLocalDB
              .BuildClrVersionName = buildClrVersionName
              .ComputerNamePhysicalNetBIOS = computerNamePhysicalNetBIOS
              .InstanceName = instanceName
              .MachineName = machineName
              .HostName = hostName
              .LogDriveName = logDriveName
              .DataDriveName = dataDriveName
              .LogPhysicalFileName = logPhysicalFileName
              .DataPhysicalFileName = dataPhysicalFileName
              .LogFileSizeInMegabytes = logFileSizeInMegabytes
              .DataFileSizeInMegabytes = dataFileSizeInMegabytes
              .LogDriveFreeSpaceInMegabytes = logDriveFreeSpaceInMegabytes
              .DataDriveFreeSpaceInMegabytes = dataDriveFreeSpaceInMegabytes
              .CountOfDocumentVersions = countOfDocumentVersions
              .CountOfContacts = countOfContacts
              .CountOfUsers = countOfUsers
              .CountOfMsgDocuments = countOfMsgDocuments
              .RecoveryMode = recoveryMode
              .SizeAllDocuments = sizeAllDocuments
              ' The procedure returns no start date, so it is always set to MIN_DATE here.
              .SizeAllDocumentsStartDate = GartaNia.Fundamentals.General.MIN_DATE
              .SizeAllDocumentsDate = sizeAllDocumentsDate
              .SizeAllDocumentsConfig = sizeAllDocumentsConfig
              .Collation = Collation
              .SQLServerBuildVersion = sqlServerBuildVersion
              .ServerVersionFullInfo = serverVersionFullInfo
              .GartaNiaWebServerURL = GartaNiaWebServerURL
            End With

          End With
        Catch ex As Exception
          ' The exception is logged together with its full text and then swallowed; the caller
          ' sees only the Nothing result.
          Model.Log.LogException.LogFromService(DatabaseProvider, "Error in GetCurrentServerInfo" & vbCrLf & ex.ToString(), Model.Log.ExceptionType.BaseService)
        Finally
          ' Closing here frees the connection before the size lookup below opens its own; the
          ' Using block still disposes it afterwards.
          connection.Close()
        End Try

        ' Runs only after a successful read. It sits outside the Try, so an exception from
        ' GetCurrentDatabaseSize reaches this method's caller instead of being logged.
        If GetCurrentServerInfo IsNot Nothing Then
          Dim databaseSize As Int64

          databaseSize = GetCurrentDatabaseSize()

          GetCurrentServerInfo.DatabaseSize = databaseSize
        End If

      End Using

    End Function

    ''' <summary>
    ''' Reads the first row of the space-used result and converts its database_size text to a number
    ''' with FromFileSizeStringToDouble. It returns 0 when no row comes back or the text is empty,
    ''' and it has no Catch, so errors reach the caller.
    ''' </summary>
    Public Overrides Function GetCurrentDatabaseSize() As Long
      Dim databaseSize As Int64 = 0
      Dim dr As SystemInfo_Spaceused = Nothing

      Try
        Using connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
          With New SqlClient.SqlCommand("SystemInfo_Spaceused", connection)
            .CommandType = CommandType.StoredProcedure

            connection.Open()
            ' The reader comes from FileLoadById_DR, which opens its own connection with
            ' CloseConnection behaviour, so closing the reader in the Finally also closes that
            ' connection.
            dr = New SystemInfo_Spaceused(FileLoadById_DR())
            If dr.Read() Then
              Dim size As String

              size = dr.database_size
              ' Returning here still runs the Finally, so the reader and its connection are closed
              ' on this path too.
              If String.IsNullOrEmpty(size) Then
                Return 0
              End If
              ' CLng rounds to the nearest whole number, with halves going to the even neighbour,
              ' so a parsed 2.5 becomes 2 and 3.5 becomes 4.
              databaseSize = CLng(Functions.String.FromFileSizeStringToDouble(size))
            End If

          End With
        End Using
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return databaseSize

    End Function

    ''' <summary>
    ''' Runs a long-running procedure and returns the calculation date it reports; the size goes
    ''' back through the ByRef argument. When the size output is NULL, the caller's incoming value
    ''' is left untouched, while any failure resets it to 0 and returns MIN_DATE.
    ''' </summary>
    Public Overrides Function CalculateSizeAllDocuments(initializerConfigEnum As Model.Configuration.ConfigurationEnum,
                                                        ByRef sizeAllDocuments As Int64) As Date
      Dim SQLCommand As SqlClient.SqlCommand = Nothing
      Dim sizeAllDocumentsDate As Date = GartaNia.Fundamentals.General.MIN_DATE
      ' Captured before connecting so the diagnostic message can report how many seconds passed
      ' before a failure.
      Dim startDate As Date = DateTime.Now
      Using GartaNiaConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionStringWithVeryLongTimeOut)
        Try
          SQLCommand = New SqlClient.SqlCommand("SystemInfo_CalculateDocumentsSize", GartaNiaConnection)
          ' 60 * 60 gives a command timeout of 3600 seconds, one hour, which works alongside the
          ' very-long-timeout connection string.
          SQLCommand.CommandTimeout = 60 * 60

          ' The enum is passed as its integer value, which is widened into the BigInt parameter.
          SQLCommand.Parameters.Add("@InitializerConfigEnum", SqlDbType.BigInt).Value = CInt(initializerConfigEnum)
          SQLCommand.Parameters.Add("@SizeAllDocumentsDate", SqlDbType.DateTime).Direction = ParameterDirection.Output
          SQLCommand.Parameters.Add("@SizeAllDocuments", SqlDbType.BigInt).Direction = ParameterDirection.Output

          SQLCommand.CommandType = CommandType.StoredProcedure
          GartaNiaConnection.Open()

          SQLCommand.ExecuteNonQuery()

          If SQLCommand.Parameters.Item("@SizeAllDocuments").Value IsNot DBNull.Value Then
            sizeAllDocuments = System.Convert.ToInt64(SQLCommand.Parameters.Item("@SizeAllDocuments").Value)
          End If

          If SQLCommand.Parameters.Item("@SizeAllDocumentsDate").Value IsNot DBNull.Value Then
            sizeAllDocumentsDate = System.Convert.ToDateTime(SQLCommand.Parameters.Item("@SizeAllDocumentsDate").Value)
          End If

          'set break point on next line
          Dim debe As Boolean

          ' debe is never assigned, so it is False and the Throw is skipped unless its value is
          ' changed while stopped at the breakpoint.
          If debe Then
            Throw New Exception("Debug exception 124359")
          End If
        Catch ex As Exception
          Dim exceptionTextMessage As String
          ' The base message always names the configuration value as an integer, so log entries
          ' can be matched to the call that produced them.
          exceptionTextMessage = String.Format("Error in CalculateSizeAllDocuments: initializerConfigEnum - {0}", CInt(initializerConfigEnum))

          ' Extra diagnostics are added only when the debug marker file exists. The inner Try with
          ' an empty Catch means a failure while gathering them cannot stop the original exception
          ' from being logged.
          Try
            Dim debug_124359 As Boolean = False
            If Not debug_124359 Then
              debug_124359 = Model.General.Debug_CheckExistsDebugFile("DEBUG_124359.txt")
            End If
            If debug_124359 Then
              Dim TS As New TimeSpan
              ' Elapsed time since startDate, for example a failure after an hour shows about 3600
              ' in TotalSeconds, which helps tell a timeout apart from an early error.
              TS = DateTime.Now.Subtract(startDate)
              exceptionTextMessage &= vbCrLf & "Debug exception 124359 (20210920_1345):"
              exceptionTextMessage &= vbCrLf & $"TS.TotalSeconds: {TS.TotalSeconds.ToString()}"
              Dim connectionStringBuilder As New SqlClient.SqlConnectionStringBuilder(GartaNiaConnection.ConnectionString)
              ' The Password key is removed from a copy of the connection string before it goes
              ' into the log text.
              connectionStringBuilder.Remove("Password")
              exceptionTextMessage &= vbCrLf & $"GartaNiaConnection.ConnectionString: {connectionStringBuilder.ToString()}"
              exceptionTextMessage &= vbCrLf & $"GartaNiaConnection.ConnectionTimeout: {GartaNiaConnection.ConnectionTimeout.ToString()}"
              ' SQLCommand can still be Nothing if the exception happened before it was created,
              ' so its timeout is reported only when it exists.
              If SQLCommand IsNot Nothing Then
                exceptionTextMessage &= vbCrLf & $"SQLCommand.CommandTimeout: {SQLCommand.CommandTimeout.ToString()}"
              End If

              Dim hostName As String = String.Empty
              Dim ipAddress As String = String.Empty
              If Model.General.Debug_GetHostNameAndIPAddress(hostName, ipAddress) Then
                ' Host and address are appended only when the lookup succeeds and both values are
                ' non-empty.
                If Not String.IsNullOrEmpty(hostName) AndAlso
                   Not String.IsNullOrEmpty(ipAddress) Then
                  exceptionTextMessage &= vbCrLf & $"HostName: {hostName}; IPAddress: {ipAddress}"
                End If
              End If

            End If
          Catch exDebug As Exception
          End Try
          Model.Log.LogException.LogFromService(DatabaseProvider, exceptionTextMessage & vbCrLf & ex.ToString(), Model.Log.ExceptionType.BaseService)
          ' Both results are reset, so a failure always yields MIN_DATE and a size of 0, even if
          ' one output had already been read.
          sizeAllDocumentsDate = GartaNia.Fundamentals.General.MIN_DATE
          sizeAllDocuments = 0
        Finally
          ' Closes only an open connection; the Using block still disposes it afterwards.
          If GartaNiaConnection IsNot Nothing AndAlso
             GartaNiaConnection.State = ConnectionState.Open Then
            GartaNiaConnection.Close()
          End If
        End Try
      End Using
      Return sizeAllDocumentsDate
    End Function

    ''' <summary>
    ''' Opens its own connection and returns a reader created with CommandBehavior.CloseConnection,
    ''' so the caller owns the reader and must close it to release the connection, as
    ''' GetCurrentDatabaseSize does.
    ''' </summary>
    Private Function FileLoadById_DR() As SqlClient.SqlDataReader
      Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlClient.SqlCommand("SystemInfo_Spaceused", connection)
      command.CommandType = CommandType.StoredProcedure

      connection.Open()
      Return command.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

#Region "Helper class SystemInfo_Spaceused"

    ''' <summary>
    ''' Wraps the space-used reader so columns are read through named properties. Their indexes are
    ''' looked up once by column name in GetOrdinal and then reused for every row.
    ''' </summary>
    Private Class SystemInfo_Spaceused
      Inherits Provider.StoredProcedureWrapperBase
      Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _database_name = GartaNiaDB.SQLDataReader.GetOrdinal("database_name")
        _database_size = GartaNiaDB.SQLDataReader.GetOrdinal("database_size")
        ' The column name really contains a space, so it must be looked up with exactly this text.
        _unallocated_space = GartaNiaDB.SQLDataReader.GetOrdinal("unallocated space")
      End Sub

      Private _database_name As Integer
      Public ReadOnly Property database_name As String
        Get
          ' Returns the text of the current row at the cached index, so it is meaningful only
          ' after a successful Read.
          Return GartaNiaDB.GetString(_database_name)
        End Get
      End Property

      Private _database_size As Integer
      Public ReadOnly Property database_size As String
        Get
          Return GartaNiaDB.GetString(_database_size)
        End Get
      End Property

      Private _unallocated_space As Integer
      Public ReadOnly Property unallocated_space As String
        Get
          Return GartaNiaDB.GetString(_unallocated_space)
        End Get
      End Property

    End Class

#End Region

  End Class

End Namespace
