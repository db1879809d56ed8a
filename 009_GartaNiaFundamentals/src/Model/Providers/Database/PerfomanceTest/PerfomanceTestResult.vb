' Runs the database side of the performance tests on SQL Server stored procedures: it clears and
' fills a test table, runs timed queries, saves results, and reads back unsent results and
' statistics. Each timed test builds a result object stamped with the current user and runs a
' procedure, or times the work on the client. Any exception inside the test is logged and becomes
' a Failed outcome, and an outcome still Unknown afterwards becomes Success. Reader methods get a
' SqlDataReader from a private _DR helper opened with CommandBehavior.CloseConnection and wrap it
' in a nested StoredProcedureWrapperBase subclass that resolves column ordinals. The wrapper is
' closed in a Finally block, and the License property is loaded lazily, cached, and read only by
' GetTestStatistics.
Imports System.Xml
Imports Microsoft.Data

Namespace Model.Providers.Database.PerfomanceTest
    ''' <summary>
    ''' Overrides the base performance-test provider for SQL Server. The base keeps the
    ''' constructor's provider as Me.Provider, and every database method here reaches connection
    ''' strings and the user id through the DatabaseProvider cast of it.
    ''' </summary>
    Public Class PerfomanceTestResult
        Inherits Model.Providers.PerfomanceTest.PerfomanceTestResult
        ''' <summary>
        ''' Cache for the License property. It stays Nothing until a lookup succeeds, so while
        ''' GetLicense keeps returning Nothing, every read of License repeats the lookup.
        ''' </summary>
        Private _License As Fundamentals.Model.License.License

        ''' <summary>
        ''' The provider is handed to the base unchanged, and DatabaseProvider casts Me.Provider
        ''' back to this Provider type with CType whenever it is used.
        ''' </summary>
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Casts on every call rather than keeping a typed field.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return CType(Me.Provider, Provider)
            End Get
        End Property

        Private ReadOnly Property License As Fundamentals.Model.License.License
            Get
                ' Once a lookup returns a license, every later read on this object reuses that
                ' same instance.
                If _License Is Nothing Then
                    ' Asks for the license with key type Unknown and an empty key string, so only
                    ' the provider drives the lookup.
                    _License = Fundamentals.Model.License.License.GetLicense(DatabaseProvider, Fundamentals.Model.License.License.TypeCorrectLicenseKey.Unknown, String.Empty)
                    If _License IsNot Nothing Then
                        ' Server info is queried only when the loaded license lacks it, and the
                        ' value is stored on the cached license, so this query runs at most once
                        ' per cached license.
                        If _License.SQLServerSystemInfo Is Nothing Then
                            _License.SQLServerSystemInfo = Fundamentals.Model.PerfomanceTest.SQLServerSystemInfo.GetCurrentServerInfo(DatabaseProvider)
                        End If
                    End If
                End If
                Return _License
            End Get
        End Property

        ''' <summary>
        ''' Empties the test data with one stored procedure. Returns True only if the procedure ran
        ''' without an exception. Any failure, including a failed Open, is swallowed and returns
        ''' False without being logged, unlike the timed tests below.
        ''' </summary>
        Public Overrides Function DataBaseClear() As Boolean
            Dim dnConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim dnCommand As New SqlClient.SqlCommand("PerfomanceTestResult_DataBaseClear", dnConnection)
            Dim Result As Boolean = False
            Try
                dnCommand.CommandType = CommandType.StoredProcedure
                dnConnection.Open()
                dnCommand.ExecuteNonQuery()
                Result = True
            Catch ex As Exception
                Result = False
            Finally
                ' Runs on both paths. Closing a connection whose Open failed does not throw, so
                ' the Finally cannot replace the False result with an exception.
                dnConnection.Close()
            End Try
            Return Result
        End Function

        Public Overrides Function DataBaseInsert(ByVal countOfRecords As Integer) As Fundamentals.Model.PerfomanceTest.PerfomanceTestResult
            Dim PerfomanceTestResult As New Fundamentals.Model.PerfomanceTest.PerfomanceTestResult(DatabaseProvider)
            PerfomanceTestResult.UserId = DatabaseProvider.UserId
            ' The user lookup runs before the Try, so an exception here reaches the caller instead
            ' of becoming a Failed result.
            PerfomanceTestResult.UserName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(DatabaseProvider, DatabaseProvider.UserId).DisplayName
            PerfomanceTestResult.TypeOfTest = Fundamentals.Model.PerfomanceTest.PerfomanceTestResult.TestType.DataBaseInsert

            ' The longer-timeout connection string, together with a CommandTimeout of 600 seconds,
            ' lets a large insert run for up to ten minutes before ADO.NET aborts it. That timeout
            ' surfaces as an exception caught below.
            Dim dnConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionStringWithDecupleTimeOut)
            Dim dnCommand As New SqlClient.SqlCommand("PerfomanceTestResult_InsertRecords", dnConnection)
            dnCommand.CommandTimeout = 600
            dnCommand.CommandType = CommandType.StoredProcedure

            Try
                ' One random value feeds both the XML document and the @Int parameter, so each run
                ' writes a single consistent number into both forms.
                Dim rnd As Integer = CInt(GartaNia.Fundamentals.General.RndRange(0, Int32.MaxValue - 1))
                ' Captured once, so the XML content and @Date carry the same timestamp.
                Dim NowDateTime As DateTime = DateTime.Now
                Dim errorMessage As String = String.Empty
                ' The text is exactly 255 characters, the declared size of @Str below. A longer
                ' text would be truncated to that parameter size, so change both literals
                ' together.
                Dim XmlDocument As System.Xml.XmlDocument = Fundamentals.Model.PerfomanceTest.PerfomanceTestResult.CreateXMLDocument(rnd, "first second third fourth fifth sixth seventh eighth ninth tenth eleventh twelfth thirteenth fourteenth fifteenth sixteenth seventeenth eighteenth nineteenth twentieth twenty-first twenty-second twenty-third twenty-fourth twenty-fifth twenty-sixth twenty-", NowDateTime, errorMessage)

                ' CreateXMLDocument can report failure either through errorMessage or by returning
                ' Nothing. Both are checked, so DocumentElement below is never read from a missing
                ' document.
                If Not String.IsNullOrEmpty(errorMessage) OrElse XmlDocument Is Nothing Then
                    ' Being inside the Try, this lands in the Catch below, where it is logged and
                    ' the test is marked Failed.
                    Throw New Exception("Error on create XML document")
                End If
                dnCommand.CommandTimeout = 600
                With dnCommand.Parameters
                    ' The client sends one set of column values plus this count, not the rows
                    ' themselves.
                    .Add("@CountRecords", SqlDbType.Int).Value = countOfRecords
                    .Add("@Str", SqlDbType.NVarChar, 255).Value = "first second third fourth fifth sixth seventh eighth ninth tenth eleventh twelfth thirteenth fourteenth fifteenth sixteenth seventeenth eighteenth nineteenth twentieth twenty-first twenty-second twenty-third twenty-fourth twenty-fifth twenty-sixth twenty-"
                    .Add("@Int", SqlDbType.Int).Value = rnd
                    .Add("@Date", SqlDbType.DateTime).Value = NowDateTime
                    ' The root element only: the document's declaration names utf-8, which the server
                    ' refuses for XML sent as a string.
                    .Add("@Xml", SqlDbType.Xml).Value = XmlDocument.DocumentElement.OuterXml
                    ' All three values come back from the procedure rather than from this client.
                    ' By contrast, DataBaseLoadAll and AddressBookHeavySelect use
                    ' Environment.MachineName and DateTime.Now.
                    .Add("@DurationMS", SqlDbType.Int).Direction = ParameterDirection.Output
                    .Add("@PCName", SqlDbType.NVarChar, 50).Direction = ParameterDirection.Output
                    .Add("@TestDate", SqlDbType.DateTime).Direction = ParameterDirection.Output
                End With
                dnConnection.Open()
                dnCommand.ExecuteNonQuery()
                ' System.Convert.ToInt32 throws on DBNull, so the procedure must always set @DurationMS.
                ' Otherwise the test is reported as Failed even though the rows were inserted.
                Dim Duration As Integer = System.Convert.ToInt32(dnCommand.Parameters("@DurationMS").Value)
                ' Convert.ToString turns a DBNull @PCName into an empty string. Convert.ToDateTime
                ' throws on DBNull, however, so the procedure must also always set @TestDate.
                Dim PCName As String = System.Convert.ToString(dnCommand.Parameters("@PCName").Value)
                Dim TestDate As DateTime = System.Convert.ToDateTime(dnCommand.Parameters("@TestDate").Value)
                ' The three fields are assigned only after all conversions succeed. A conversion
                ' failure therefore leaves PCName, TestDate and Duration at their defaults and
                ' marks the result Failed.
                PerfomanceTestResult.PCName = PCName
                PerfomanceTestResult.TestDate = TestDate
                PerfomanceTestResult.Duration = Duration
            Catch ex As Exception
                ' The inner exception keeps the original error and its stack; the wrapper adds
                ' only the method name for the log.
                Dim ex2 As Exception = New Exception("Exception in method DataBaseInsert", ex)
                GartaNia.Fundamentals.Model.Log.LogException.LogFromServer(DatabaseProvider, ex2, True)
                PerfomanceTestResult.TestResultType = Fundamentals.Model.PerfomanceTest.PerfomanceTestResult.TypeTestResult.Failed
            Finally
                dnConnection.Close()
            End Try

            ' An outcome still Unknown after the run becomes Success, while a Failed set in the
            ' Catch is kept. In this method, this is the only place a test is marked successful.
            If PerfomanceTestResult.TestResultType = Fundamentals.Model.PerfomanceTest.PerfomanceTestResult.TypeTestResult.Unknown Then
                PerfomanceTestResult.TestResultType = Fundamentals.Model.PerfomanceTest.PerfomanceTestResult.TypeTestResult.Success
            End If
            Return PerfomanceTestResult
        End Function

        ''' <summary>
        ''' Reads the row count through an output parameter. Any failure returns 0, including a NULL
        ''' output that CType cannot convert to Int32, so the caller sees an error the same way as
        ''' an empty table.
        ''' </summary>
        Public Overrides Function DataBaseGetCountRecords() As Integer
            Dim dnConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim dnCommand As New SqlClient.SqlCommand("PerfomanceTest_GetCountRecords", dnConnection)
            Dim CountOfRecords As Integer = 0

            Try

                dnCommand.Parameters.Add("@CountOfRecords", SqlDbType.Int).Direction = ParameterDirection.Output
                dnCommand.CommandType = CommandType.StoredProcedure
                dnConnection.Open()
                dnCommand.ExecuteNonQuery()
                CountOfRecords = CType(dnCommand.Parameters("@CountOfRecords").Value, Int32)

            Catch ex As Exception
                'Ignore
                Return 0
            Finally
                ' Also runs when the Catch returns 0, so the connection is closed on every path.
                dnConnection.Close()

            End Try

            Return CountOfRecords
        End Function

        ''' <summary>
        ''' Follows the same pattern as DataBaseInsert: the server times the search and returns the
        ''' duration, machine name and date through output parameters. searchString goes to the
        ''' procedure unchanged, except that text longer than 255 characters is truncated to the
        ''' parameter size.
        ''' </summary>
        Public Overrides Function DataBaseQueryLike(searchString As String) As Fundamentals.Model.PerfomanceTest.PerfomanceTestResult
            Dim PerfomanceTestResult As New Fundamentals.Model.PerfomanceTest.PerfomanceTestResult(DatabaseProvider)
            PerfomanceTestResult.UserId = DatabaseProvider.UserId
            ' As in DataBaseInsert, the user lookup sits outside the Try, so its exceptions reach
            ' the caller.
            PerfomanceTestResult.UserName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(DatabaseProvider, DatabaseProvider.UserId).DisplayName
            PerfomanceTestResult.TypeOfTest = Fundamentals.Model.PerfomanceTest.PerfomanceTestResult.TestType.DataBaseQueryLike

            Dim dnConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionStringWithDecupleTimeOut)
            Dim dnCommand As New SqlClient.SqlCommand("PerfomanceTestResult_QueryLike", dnConnection)
            dnCommand.CommandTimeout = 600
            dnCommand.CommandType = CommandType.StoredProcedure

            Try
                dnCommand.CommandTimeout = 600
                With dnCommand.Parameters
                    .Add("@SearchString", SqlDbType.NVarChar, 255).Value = searchString
                    .Add("@DurationMS", SqlDbType.Int).Direction = ParameterDirection.Output
                    .Add("@PCName", SqlDbType.NVarChar, 50).Direction = ParameterDirection.Output
                    .Add("@TestDate", SqlDbType.DateTime).Direction = ParameterDirection.Output
                End With
                dnConnection.Open()
                dnCommand.ExecuteNonQuery()
                ' As in DataBaseInsert, a NULL @DurationMS or @TestDate makes these conversions
                ' throw, and the run is then logged and reported Failed.
                Dim Duration As Integer = System.Convert.ToInt32(dnCommand.Parameters("@DurationMS").Value)
                Dim PCName As String = System.Convert.ToString(dnCommand.Parameters("@PCName").Value)
                Dim TestDate As DateTime = System.Convert.ToDateTime(dnCommand.Parameters("@TestDate").Value)
                PerfomanceTestResult.PCName = PCName
                PerfomanceTestResult.TestDate = TestDate
                PerfomanceTestResult.Duration = Duration
            Catch ex As Exception
                Dim ex2 As Exception = New Exception("Exception in method DataBaseQueryLike", ex)
                ' Provider is the base property that DatabaseProvider casts, so the log goes to
                ' the same provider object as in the other methods.
                GartaNia.Fundamentals.Model.Log.LogException.LogFromServer(Provider, ex2, True)
                PerfomanceTestResult.TestResultType = Fundamentals.Model.PerfomanceTest.PerfomanceTestResult.TypeTestResult.Failed
            Finally
                dnConnection.Close()
            End Try

            If PerfomanceTestResult.TestResultType = Fundamentals.Model.PerfomanceTest.PerfomanceTestResult.TypeTestResult.Unknown Then
                PerfomanceTestResult.TestResultType = Fundamentals.Model.PerfomanceTest.PerfomanceTestResult.TypeTestResult.Success
            End If
            Return PerfomanceTestResult
        End Function

        Public Overrides Function Save(perfomanceTestResult As Fundamentals.Model.PerfomanceTest.PerfomanceTestResult) As Integer

            Dim dnConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim dnCommand As New SqlClient.SqlCommand("PerfomanceTestResult_Save", dnConnection)
            Dim ReturnValue As Integer = 0
            Try
                With dnCommand.Parameters
                    ' The enum is sent as its underlying integer, and FillProperties for unsent
                    ' results casts the stored integer back to TestType.
                    .Add("@TypeOfTest", SqlDbType.Int).Value = perfomanceTestResult.TypeOfTest
                    .Add("@UserId", SqlDbType.Int).Value = perfomanceTestResult.UserId
                    .Add("@UserName", SqlDbType.NVarChar, 50).Value = perfomanceTestResult.UserName
                    .Add("@PCName", SqlDbType.NVarChar, 50).Value = perfomanceTestResult.PCName
                    .Add("@TestDate", SqlDbType.DateTime).Value = perfomanceTestResult.TestDate
                    ' TestResult is a string sent as the SQL xml type, so the server parses it.
                    ' Malformed XML raises an exception here, and Save returns -1.
                    .Add("@TestResult", SqlDbType.Xml).Value = perfomanceTestResult.TestResult
                    .Add("@Duration", SqlDbType.Int).Value = perfomanceTestResult.Duration
                    .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With
                dnCommand.CommandType = CommandType.StoredProcedure
                dnConnection.Open()
                dnCommand.ExecuteNonQuery()
                ReturnValue = CType(dnCommand.Parameters("@ReturnId").Value, Integer)
            Catch ex As Exception
                Return -1
            Finally
                dnConnection.Close()
            End Try
            Return ReturnValue
        End Function

        ''' <summary>
        ''' Unlike DataBaseInsert, this test times itself on the client. Start is taken before the
        ''' user lookup, so Duration covers that lookup, opening the connection, running
        ''' PerfomanceTest_LoadAll and copying every row into a PerfomanceTestObject. PCName and
        ''' TestDate come from this machine and the client clock.
        ''' </summary>
        Public Overrides Function DataBaseLoadAll() As Fundamentals.Model.PerfomanceTest.PerfomanceTestResult
            Dim Start As DateTime = DateTime.Now
            Dim PerfomanceTestResult As New Fundamentals.Model.PerfomanceTest.PerfomanceTestResult(DatabaseProvider)
            PerfomanceTestResult.UserId = DatabaseProvider.UserId
            PerfomanceTestResult.UserName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(DatabaseProvider, DatabaseProvider.UserId).DisplayName
            PerfomanceTestResult.PCName = Environment.MachineName
            PerfomanceTestResult.TestDate = DateTime.Now
            PerfomanceTestResult.TypeOfTest = Fundamentals.Model.PerfomanceTest.PerfomanceTestResult.TestType.DataBaseLoadAll

            Dim dnConnection As SqlClient.SqlConnection
            Dim dnResults As PerfomanceTestLoadAll
            Try
                ' The helper assigns dnConnection through its ByRef argument before opening it, so
                ' the Finally can close the connection even if Open or ExecuteReader fails
                ' afterwards.
                dnResults = New PerfomanceTestLoadAll(PerfomanceTestLoadAll_DR(dnConnection))
                If dnResults Is Nothing Then
                    Return Nothing
                End If
                ' Reading every row and building an object for it is part of the measured work.
                ' Each row is copied through the LoadAll overload of FillProperties.
                Dim PerfomanceTestResultList As New GartaNiaObjectList(Of PerfomanceTestObject)
                While dnResults.Read()
                    Dim PerfomanceTestResult_ As New PerfomanceTestObject
                    FillProperties(PerfomanceTestResult_, dnResults)
                    PerfomanceTestResultList.Add(PerfomanceTestResult_)
                End While
            Catch ex As Exception
                Dim ex2 As Exception = New Exception("Exception in method DataBaseLoadAll", ex)
                GartaNia.Fundamentals.Model.Log.LogException.LogFromServer(Provider, ex2, True)
                PerfomanceTestResult.TestResultType = Fundamentals.Model.PerfomanceTest.PerfomanceTestResult.TypeTestResult.Failed
            Finally
                ' The reader was opened with CommandBehavior.CloseConnection, so closing either
                ' the connection or the reader wrapper ends the connection. Both are checked for
                ' Nothing because a failure can occur before the wrapper exists.
                If dnConnection IsNot Nothing Then dnConnection.Close()
                If dnResults IsNot Nothing Then dnResults.Close()
            End Try
            Dim Duration As TimeSpan = New TimeSpan
            Duration = DateTime.Now.Subtract(Start)
            ' CInt rounds the elapsed milliseconds to the nearest even whole number on ties:
            ' 2500.5 ms becomes 2500, and 2501.5 becomes 2502.
            PerfomanceTestResult.Duration = CInt(Duration.TotalMilliseconds)

            ' The result becomes Success unless the Catch above already marked it Failed.
            If PerfomanceTestResult.TestResultType = Fundamentals.Model.PerfomanceTest.PerfomanceTestResult.TypeTestResult.Unknown Then
                PerfomanceTestResult.TestResultType = Fundamentals.Model.PerfomanceTest.PerfomanceTestResult.TypeTestResult.Success
            End If
            Return PerfomanceTestResult
        End Function

        ''' <summary>
        ''' Copies one PerfomanceTest_LoadAll row from the reader wrapper into a separate object, so
        ''' the values survive after the reader moves on or closes.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As PerfomanceTestObject, ByVal dr As PerfomanceTestLoadAll)
            ObjectData.Id = dr.Id
            ObjectData.StringCol = dr.StringCol
            ObjectData.IntCol = dr.IntCol
            ObjectData.DateCol = dr.DateCol
            ObjectData.XMLCol = dr.XMLCol
        End Sub

        ''' <summary>
        ''' Opens a connection, runs PerfomanceTest_LoadAll, and hands back both the reader, as the
        ''' return value, and the connection, through the ByRef argument. The argument is assigned
        ''' before Open, so the caller holds the connection even if Open or ExecuteReader throws.
        ''' CloseConnection makes closing the reader close the connection too.
        ''' </summary>
        Private Function PerfomanceTestLoadAll_DR(ByRef gartaNiaConnection As SqlClient.SqlConnection) As SqlClient.SqlDataReader
            gartaNiaConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionStringWithDecupleTimeOut)
            Dim cmdGetPerfomanceTestResults As New SqlClient.SqlCommand("PerfomanceTest_LoadAll", gartaNiaConnection)
            cmdGetPerfomanceTestResults.CommandType = CommandType.StoredProcedure
            cmdGetPerfomanceTestResults.CommandTimeout = 600
            gartaNiaConnection.Open()
            Return cmdGetPerfomanceTestResults.ExecuteReader(CommandBehavior.CloseConnection)
        End Function


        ''' <summary>
        ''' Returns the first row of the procedure's result as
        ''' "ContactListId;Letter;ContactListCount", for example "42;B;1500" for list 42, letter B
        ''' and 1500 contacts. Returns an empty string when no row comes back. There is no Catch, so
        ''' errors reach the caller after the reader is closed.
        ''' </summary>
        Public Overrides Function AddressBookGetTheMostBigContactListIdAndLetter() As String
            Dim ContactListIdAndLetter As String = String.Empty
            Dim dnResults As ABGetTheMostBigContactListIdAndLetter

            Try
                dnResults = New ABGetTheMostBigContactListIdAndLetter(AddressBookGetTheMostBigContactListIdAndLetter_DR())
                If dnResults.Read Then
                    Dim ContactListId As Integer = dnResults.ContactListId
                    Dim Letter As String = dnResults.Letter
                    Dim ContactsCount As Integer = dnResults.ContactListCount
                    ' The fields are joined with semicolons, so a caller splitting the string gets
                    ' exactly three parts only while Letter contains no semicolon.
                    ContactListIdAndLetter = ContactListId.ToString + ";" + Letter + ";" + ContactsCount.ToString
                End If

            Finally
                If dnResults IsNot Nothing Then dnResults.Close()
            End Try
            Return ContactListIdAndLetter
        End Function

        ''' <summary>
        ''' Opens the connection and returns a reader that owns it through
        ''' CommandBehavior.CloseConnection. If Open or ExecuteReader fails, no reader exists to
        ''' close the connection, so it is closed here. The original exception is then rethrown with
        ''' Throw, which keeps its stack.
        ''' </summary>
        Private Function AddressBookGetTheMostBigContactListIdAndLetter_DR() As SqlClient.SqlDataReader
            Dim dnConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim dnCommand As New SqlClient.SqlCommand("PerfomanceTestResult_ABGetTheMostContactListAndLetter", dnConnection)
            dnCommand.CommandType = CommandType.StoredProcedure
            Try
                dnConnection.Open()
                Return dnCommand.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                dnConnection.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Times a filtered contact count on the client, from Start to the end of the call, for the
        ''' given contact list and letter. Start is taken after the user lookup, so unlike
        ''' DataBaseLoadAll, the lookup is not part of the duration.
        ''' </summary>
        Public Overrides Function AddressBookHeavySelect(contactListId As Integer, letter As String) As Fundamentals.Model.PerfomanceTest.PerfomanceTestResult
            Dim PerfomanceTestResult As New Fundamentals.Model.PerfomanceTest.PerfomanceTestResult(DatabaseProvider)
            PerfomanceTestResult.UserId = DatabaseProvider.UserId
            PerfomanceTestResult.UserName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(DatabaseProvider, DatabaseProvider.UserId).DisplayName
            PerfomanceTestResult.PCName = Environment.MachineName
            PerfomanceTestResult.TestDate = DateTime.Now
            PerfomanceTestResult.TypeOfTest = Fundamentals.Model.PerfomanceTest.PerfomanceTestResult.TestType.AddressBookHeavySelect

            ' A fixed table id, passed to the count procedure as @tableId.
            Dim TableId As Enums.TableId = Enums.TableId.AddressBook_Contacts
            Dim Start As DateTime = DateTime.Now

            Dim totalContactsInList As Integer
            Dim totalContactsInLetter As Integer
            Dim visibleContactsInList As Integer
            Dim visibleContactsInLetter As Integer
            ' Sends True for @CanViewDisabledContacts on every run.
            Dim canViewDisabledContacts As Boolean = True

            Try
                ' contactListId goes to the helper's contactTypeId parameter and from there to
                ' @ContactTypeId. Any exception, including a failed output conversion, is logged
                ' and marks the test Failed, and the duration is still measured.
                ContactLoadFilteredCount_DR(TableId, contactListId, letter, totalContactsInList, totalContactsInLetter, visibleContactsInList, visibleContactsInLetter, canViewDisabledContacts)
            Catch ex As Exception
                Dim ex2 As Exception = New Exception("Exception in method AddressBookHeavySelect", ex)
                GartaNia.Fundamentals.Model.Log.LogException.LogFromServer(DatabaseProvider, ex2, True)
                PerfomanceTestResult.TestResultType = Fundamentals.Model.PerfomanceTest.PerfomanceTestResult.TypeTestResult.Failed
            End Try
            Dim Duration As TimeSpan = New TimeSpan
            Duration = DateTime.Now.Subtract(Start)
            PerfomanceTestResult.Duration = CInt(Duration.TotalMilliseconds)

            If PerfomanceTestResult.TestResultType = Fundamentals.Model.PerfomanceTest.PerfomanceTestResult.TypeTestResult.Unknown Then
                PerfomanceTestResult.TestResultType = Fundamentals.Model.PerfomanceTest.PerfomanceTestResult.TypeTestResult.Success
            End If
            Return PerfomanceTestResult
        End Function

        ''' <summary>
        ''' No reader is returned here. The procedure runs with ExecuteNonQuery, and the four counts
        ''' come back through output parameters that are copied into the ByRef arguments. Exceptions
        ''' are not caught in this method.
        ''' </summary>
        Private Sub ContactLoadFilteredCount_DR(tableId As Enums.TableId, contactTypeId As Integer, letter As String,
                                                ByRef totalContactsInList As Integer, ByRef totalContactsInLetter As Integer,
                                                ByRef visibleContactsInList As Integer, ByRef visibleContactsInLetter As Integer,
                                                canViewDisabledContacts As Boolean)

            Dim gartaNiaConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmdGetContacts As New SqlClient.SqlCommand("Contact_GetFilteredContactsCount", gartaNiaConnection)

            cmdGetContacts.Parameters.Add("@tableId", SqlDbType.Int).Value = tableId
            cmdGetContacts.Parameters.Add("@letter", SqlDbType.NVarChar, 255).Value = letter
            cmdGetContacts.Parameters.Add("@ContactTypeId", SqlDbType.Int).Value = contactTypeId
            cmdGetContacts.Parameters.Add("@CanViewDisabledContacts", SqlDbType.Bit).Value = canViewDisabledContacts
            cmdGetContacts.Parameters.Add("@totalContactsInList", SqlDbType.Int).Direction = ParameterDirection.Output
            cmdGetContacts.Parameters.Add("@totalContactsInLetter", SqlDbType.Int).Direction = ParameterDirection.Output
            cmdGetContacts.Parameters.Add("@visibleContactsInList", SqlDbType.Int).Direction = ParameterDirection.Output
            cmdGetContacts.Parameters.Add("@visibleContactsInLetter", SqlDbType.Int).Direction = ParameterDirection.Output

            cmdGetContacts.Parameters.Add("@AB_view_type", SqlDbType.Int).Value = 0
            cmdGetContacts.CommandType = CommandType.StoredProcedure

            Try
                gartaNiaConnection.Open()

                cmdGetContacts.ExecuteNonQuery()
            Finally
                ' Closing before reading the outputs works because ADO.NET fills output parameters
                ' once ExecuteNonQuery completes, and the values stay on the command object.
                gartaNiaConnection.Close()
            End Try

            ' Convert.ToInt32 throws on a DBNull output. That surfaces in the Catch of
            ' AddressBookHeavySelect and makes the test Failed, and on that path the remaining
            ' ByRef arguments keep their earlier values.
            totalContactsInList = System.Convert.ToInt32(cmdGetContacts.Parameters("@totalContactsInList").Value)
            totalContactsInLetter = System.Convert.ToInt32(cmdGetContacts.Parameters("@totalContactsInLetter").Value)
            visibleContactsInList = System.Convert.ToInt32(cmdGetContacts.Parameters("@visibleContactsInList").Value)
            visibleContactsInLetter = System.Convert.ToInt32(cmdGetContacts.Parameters("@visibleContactsInLetter").Value)
        End Sub

        ''' <summary>
        ''' Reads every row the procedure returns into a new list. With no rows the list is empty
        ''' rather than Nothing. Exceptions reach the caller after the reader is closed.
        ''' </summary>
        Public Overrides Function GetUnsended() As GartaNiaObjectList(Of Fundamentals.Model.PerfomanceTest.PerfomanceTestResult)
            Dim PerfomanceTestResultList As New GartaNiaObjectList(Of Fundamentals.Model.PerfomanceTest.PerfomanceTestResult)
            Dim dnResults As PerfomanceTestResultGetUnsended
            Try
                dnResults = New PerfomanceTestResultGetUnsended(GetUnsended_DR)
                While dnResults.Read
                    Dim PerfomanceTestResult As New Fundamentals.Model.PerfomanceTest.PerfomanceTestResult(DatabaseProvider)
                    If PerfomanceTestResult IsNot Nothing Then
                        ' Overload resolution picks the FillProperties that takes
                        ' PerfomanceTestResultGetUnsended, based on the wrapper's type.
                        FillProperties(PerfomanceTestResult, dnResults)
                        PerfomanceTestResultList.Add(PerfomanceTestResult)
                    End If
                End While
            Finally
                If dnResults IsNot Nothing Then dnResults.Close()
            End Try
            Return PerfomanceTestResultList
        End Function

        ''' <summary>
        ''' Uses the same open, or close and rethrow, pattern as the other reader helpers. On
        ''' success, the connection closes together with the reader.
        ''' </summary>
        Private Function GetUnsended_DR() As SqlClient.SqlDataReader
            Dim dnConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim dnCommand As New SqlClient.SqlCommand("PerfomanceTestResult_GetUnsended", dnConnection)
            dnCommand.CommandType = CommandType.StoredProcedure
            Try
                dnConnection.Open()
                Return dnCommand.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                dnConnection.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' TypeOfTest is cast to the enum without a range check, so a stored number that TestType
        ''' does not define is carried through as that number. GetTestStatistics, by contrast,
        ''' filters such numbers with Enum.IsDefined.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Fundamentals.Model.PerfomanceTest.PerfomanceTestResult, ByVal dr As PerfomanceTestResultGetUnsended)
            objectData.TestId = dr.TestId
            objectData.TypeOfTest = CType(dr.TypeOfTest, Fundamentals.Model.PerfomanceTest.PerfomanceTestResult.TestType)
            objectData.UserId = dr.UserId
            objectData.UserName = dr.UserName
            objectData.PCName = dr.PCName
            objectData.TestDate = dr.TestDate
            objectData.TestResult = dr.TestResult
            objectData.Duration = dr.Duration
        End Sub

        ''' <summary>
        ''' Sends testResultsIdString to the procedure as one NVarChar value. With no declared size,
        ''' ADO.NET sizes the parameter from the string itself. Exceptions propagate, and the
        ''' Finally closes the connection only if it reached the Open state.
        ''' </summary>
        Public Overrides Sub MarkAsSended(testResultsIdString As String)
            Dim dnConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim dnCommand As New SqlClient.SqlCommand("PerfomanceTestResult_MarkAsSended", dnConnection)
            Try
                dnCommand.Parameters.Add("@TestResultsIdString", SqlDbType.NVarChar).Value = testResultsIdString
                dnCommand.CommandType = CommandType.StoredProcedure
                dnConnection.Open()
                dnCommand.ExecuteNonQuery()
            Finally
                If dnConnection.State = ConnectionState.Open Then dnConnection.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Builds a statistics entry for each row whose type is a defined TestType and returns the
        ''' list serialized, or an empty string when no row qualifies. Address book test types are
        ''' dropped unless the license has the PerfomanceTestAddressBook module. Exceptions reach
        ''' the caller after the reader is closed.
        ''' </summary>
        Public Overrides Function GetTestStatistics() As String
            Dim dnResults As TestStatisticsGetTestStatistics
            Dim TestStatisticsList As New Fundamentals.Model.PerfomanceTest.PerfomanceTestResult.TestStatisticsList
            Try
                dnResults = New TestStatisticsGetTestStatistics(GetTestStatistics_DR)

                Dim AllowTestAddressbook As Boolean = False
                ' The first read of License may trigger the license lookup and the server-info
                ' query. When no license is found, AllowTestAddressbook stays False.
                If (License IsNot Nothing AndAlso License.HasModule(Fundamentals.Model.License.LicenseType.PerfomanceTestAddressBook)) Then
                    AllowTestAddressbook = True
                End If

                While dnResults.Read
                    Dim TypeOfTest As Integer
                    TypeOfTest = dnResults.TypeOfTest
                    ' Rows whose TypeOfTest is a number that TestType does not define are skipped
                    ' entirely.
                    If [Enum].IsDefined(GetType(Fundamentals.Model.PerfomanceTest.PerfomanceTestResult.TestType), TypeOfTest) Then
                        Dim TypeOfTestEnumValue As Fundamentals.Model.PerfomanceTest.PerfomanceTestResult.TestType = CType(TypeOfTest, Fundamentals.Model.PerfomanceTest.PerfomanceTestResult.TestType)

                        ' The empty Then branch is how rows get skipped: a row of any of these
                        ' four address book types is added only when AllowTestAddressbook is True.
                        ' For example, without the module an AddressBookLoad row is dropped, while
                        ' a DataBaseInsert row is still added.
                        If ((TypeOfTestEnumValue = Fundamentals.Model.PerfomanceTest.PerfomanceTestResult.TestType.AddressBookGetInstanceHintsPerContactForOneContactList OrElse
                            TypeOfTestEnumValue = Fundamentals.Model.PerfomanceTest.PerfomanceTestResult.TestType.AddressBookHeavySelect OrElse
                            TypeOfTestEnumValue = Fundamentals.Model.PerfomanceTest.PerfomanceTestResult.TestType.AddressBookLoad OrElse
                            TypeOfTestEnumValue = Fundamentals.Model.PerfomanceTest.PerfomanceTestResult.TestType.AddressBookLoadListContacts) AndAlso AllowTestAddressbook = False) Then

                        Else
                            Dim TestStatistics As New Fundamentals.Model.PerfomanceTest.PerfomanceTestResult.TestStatistics
                            ' TypeOfTest is copied as the raw integer from the reader, not as the
                            ' enum value checked above.
                            TestStatistics.TypeOfTest = dnResults.TypeOfTest
                            TestStatistics.AverageDuration = dnResults.AverageDuration
                            TestStatistics.CountOfTests = dnResults.CountOfTests
                            TestStatistics.LastPreviouseDuration = dnResults.LastPreviouseDuration
                            TestStatisticsList.Add(TestStatistics)
                        End If
                    End If
                End While
            Finally
                If dnResults IsNot Nothing Then dnResults.Close()
            End Try

            Dim Result As String = String.Empty
            ' An empty list yields String.Empty rather than a serialized empty list, so callers
            ' can detect "no statistics" by checking for an empty string.
            If TestStatisticsList IsNot Nothing AndAlso TestStatisticsList.Count > 0 Then
                Result = Fundamentals.Model.PerfomanceTest.PerfomanceTestResult.TestStatisticsList.Serialize(TestStatisticsList)
            End If
            Return Result

        End Function

        ''' <summary>
        ''' Opens the statistics reader. On failure it closes the connection and rethrows; otherwise
        ''' the reader owns the connection through CloseConnection.
        ''' </summary>
        Private Function GetTestStatistics_DR() As SqlClient.SqlDataReader
            Dim dnConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim dnCommand As New SqlClient.SqlCommand("PerfomanceTestResult_GetStatistic", dnConnection)
            dnCommand.CommandType = CommandType.StoredProcedure
            Try
                dnConnection.Open()
                Return dnCommand.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                dnConnection.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Typed view over the PerfomanceTest_LoadAll reader. The Int32 fields hold column
        ''' ordinals, not values, which is why even the string and date columns use Int32 fields.
        ''' </summary>
        Private Class PerfomanceTestLoadAll
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Private _Id As Int32
            Private _StringCol As Int32
            Private _IntCol As Int32
            Private _DateCol As Int32
            Private _XMLCol As Int32
            ''' <summary>
            ''' Resolves each column by name once, so the properties can read the current row by
            ''' index. A column missing from the result makes its lookup here fail.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
                _StringCol = GartaNiaDB.SQLDataReader.GetOrdinal("StringCol")
                _IntCol = GartaNiaDB.SQLDataReader.GetOrdinal("IntCol")
                _DateCol = GartaNiaDB.SQLDataReader.GetOrdinal("DateCol")
                _XMLCol = GartaNiaDB.SQLDataReader.GetOrdinal("XMLCol")
            End Sub
            ''' <summary>
            ''' Each property reads the current row at the cached ordinal through GartaNiaDB, so it
            ''' gives row data only after Read has returned True.
            ''' </summary>
            Public ReadOnly Property Id() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_Id)
                End Get
            End Property
            Public ReadOnly Property StringCol() As String
                Get
                    Return GartaNiaDB.GetString(_StringCol)
                End Get
            End Property
            Public ReadOnly Property IntCol() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_IntCol)
                End Get
            End Property
            Public ReadOnly Property DateCol() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_DateCol)
                End Get
            End Property
            Public ReadOnly Property XMLCol() As String
                Get
                    Return GartaNiaDB.GetString(_XMLCol)
                End Get
            End Property
        End Class


        ''' <summary>
        ''' Plain holder for one PerfomanceTest_LoadAll row, filled by FillProperties so the values
        ''' outlive the reader.
        ''' </summary>
        Private Class PerfomanceTestObject
            Private _Id As Int32
            Private _StringCol As String
            Private _IntCol As Int32
            Private _DateCol As DateTime
            Private _XMLCol As String
            Public Property Id() As Int32
                Get
                    Return _Id
                End Get
                Set(ByVal Value As Int32)
                    _Id = Value
                End Set
            End Property
            Public Property StringCol() As String
                Get
                    Return _StringCol
                End Get
                Set(ByVal Value As String)
                    _StringCol = Value
                End Set
            End Property
            Public Property IntCol() As Int32
                Get
                    Return _IntCol
                End Get
                Set(ByVal Value As Int32)
                    _IntCol = Value
                End Set
            End Property
            Public Property DateCol() As DateTime
                Get
                    Return _DateCol
                End Get
                Set(ByVal Value As DateTime)
                    _DateCol = Value
                End Set
            End Property
            Public Property XMLCol() As String
                Get
                    Return _XMLCol
                End Get
                Set(ByVal Value As String)
                    _XMLCol = Value
                End Set
            End Property
        End Class

        ''' <summary>
        ''' Typed view over the largest-contact-list query, of which only the first row is read. Its
        ''' fields are column ordinals.
        ''' </summary>
        Private Class ABGetTheMostBigContactListIdAndLetter
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _ContactListId As Int32
            ''' <summary>
            ''' Holds an ordinal, hence Int32, even though the Letter column is read as a string.
            ''' </summary>
            Private _Letter As Int32
            Private _ContactListCount As Int32

            Protected Overrides Sub GetOrdinal()
                _ContactListId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactListId")
                _Letter = GartaNiaDB.SQLDataReader.GetOrdinal("Letter")
                _ContactListCount = GartaNiaDB.SQLDataReader.GetOrdinal("ContactListCount")

            End Sub

            Public ReadOnly Property ContactListId() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_ContactListId)
                End Get
            End Property
            Public ReadOnly Property Letter() As String
                Get
                    Return GartaNiaDB.GetString(_Letter)
                End Get
            End Property
            Public ReadOnly Property ContactListCount() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_ContactListCount)
                End Get
            End Property


        End Class

        ''' <summary>
        ''' Typed view over the unsent-results reader. Each Int32 field is the ordinal of the column
        ''' named in GetOrdinal, and FillProperties copies all eight columns into a result object.
        ''' </summary>
        Private Class PerfomanceTestResultGetUnsended
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _TestId As Int32
            Private _TypeOfTest As Int32
            Private _UserId As Int32
            Private _UserName As Int32
            Private _PCName As Int32
            Private _TestDate As Int32
            Private _TestResult As Int32
            Private _Duration As Int32

            Protected Overrides Sub GetOrdinal()
                _TestId = GartaNiaDB.SQLDataReader.GetOrdinal("TestId")
                _TypeOfTest = GartaNiaDB.SQLDataReader.GetOrdinal("TypeOfTest")
                _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
                _UserName = GartaNiaDB.SQLDataReader.GetOrdinal("UserName")
                _PCName = GartaNiaDB.SQLDataReader.GetOrdinal("PCName")
                _TestDate = GartaNiaDB.SQLDataReader.GetOrdinal("TestDate")
                _TestResult = GartaNiaDB.SQLDataReader.GetOrdinal("TestResult")
                _Duration = GartaNiaDB.SQLDataReader.GetOrdinal("Duration")

            End Sub

            Public ReadOnly Property TestId() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_TestId)
                End Get
            End Property
            ''' <summary>
            ''' Returned as a plain integer, which FillProperties converts to TestType.
            ''' </summary>
            Public ReadOnly Property TypeOfTest() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_TypeOfTest)
                End Get
            End Property


            Public ReadOnly Property UserId() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_UserId)
                End Get
            End Property

            Public ReadOnly Property UserName() As String
                Get
                    Return GartaNiaDB.GetString(_UserName)
                End Get
            End Property

            Public ReadOnly Property PCName() As String
                Get
                    Return GartaNiaDB.GetString(_PCName)
                End Get
            End Property
            Public ReadOnly Property TestDate() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_TestDate)
                End Get
            End Property
            Public ReadOnly Property TestResult() As String
                Get
                    Return GartaNiaDB.GetString(_TestResult)
                End Get
            End Property
            Public ReadOnly Property Duration() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_Duration)
                End Get
            End Property

        End Class


        ''' <summary>
        ''' Typed view over the statistics reader, with TypeOfTest, AverageDuration, CountOfTests
        ''' and LastPreviouseDuration per row, each held as a column ordinal.
        ''' </summary>
        Private Class TestStatisticsGetTestStatistics
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _TypeOfTest As Int32
            Private _AverageDuration As Int32
            Private _CountOfTests As Int32
            Private _LastPreviouseDuration As Int32


            Protected Overrides Sub GetOrdinal()
                _TypeOfTest = GartaNiaDB.SQLDataReader.GetOrdinal("TypeOfTest")
                _AverageDuration = GartaNiaDB.SQLDataReader.GetOrdinal("AverageDuration")
                _CountOfTests = GartaNiaDB.SQLDataReader.GetOrdinal("CountOfTests")
                _LastPreviouseDuration = GartaNiaDB.SQLDataReader.GetOrdinal("LastPreviouseDuration")

            End Sub

            ''' <summary>
            ''' Read as an integer so that GetTestStatistics can check it with Enum.IsDefined before
            ''' casting.
            ''' </summary>
            Public ReadOnly Property TypeOfTest() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_TypeOfTest)
                End Get
            End Property
            Public ReadOnly Property AverageDuration() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_AverageDuration)
                End Get
            End Property
            Public ReadOnly Property CountOfTests() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_CountOfTests)
                End Get
            End Property
            Public ReadOnly Property LastPreviouseDuration() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_LastPreviouseDuration)
                End Get
            End Property
        End Class

    End Class


End Namespace
