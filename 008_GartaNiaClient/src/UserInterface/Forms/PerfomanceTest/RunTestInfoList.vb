' Holds the ordered set of client performance tests and runs them on a BackgroundWorker. Progress
' is published through the CurrProgressTestsInfo property and its CurrentStatusOfRunChanged event.
' A run starts when a caller assigns a progress record with status Run, or calls RunTestInfoStart.
' DoWork then walks the list in insertion order and picks an iteration count per test type, and
' RunOneTest calls the matching measurement routine, sums the durations and saves successful
' totals. The shared progress record is also the control channel: callers set NeedToStop, failures
' set CurrentTestFaileded, and the worker polls that status between iterations. Upload and copy
' tests first make template files in the temp or read-only home directory, and the Finally block
' of DoWork deletes every document uploaded during a run.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.PerfomanceTest
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.WebService
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Functions.File
Imports GartaNia.Client.CommonFunctions
Imports GartaNia.Client.Common
Imports Aspose

Namespace UserInterface.Forms.PerfomanceTest

    ''' <summary>
    ''' Each entry is one test type, and the order that Initialize adds them in is the order DoWork
    ''' runs them.
    ''' </summary>
    Public Class RunTestInfoList
        Inherits List(Of RunTestInfo)

        ''' <summary>
        ''' Raised for every assignment to CurrProgressTestsInfo, on the thread that made it. During
        ''' a run that is the BackgroundWorker thread, still inside SyncLock Me, so handlers that
        ''' touch controls have to marshal to the UI thread themselves.
        ''' </summary>
        Public Event CurrentStatusOfRunChanged(ByVal sender As Object, ByVal e As ProgressTestsInfo)
        ''' <summary>
        ''' Raised from RunWorkerCompleted after the Finally block of DoWork has already published
        ''' the Finish status. It fires the same way whether the pass completed, failed or was
        ''' cancelled, and its EventArgs argument is Nothing.
        ''' </summary>
        Public Event RunAllTestCompleted(ByVal sender As Object, ByVal e As System.EventArgs)
        ''' <summary>
        ''' WithEvents lets the Handles clauses below attach DoWork and RunWorkerCompleted. There is
        ''' one worker per list, so a list runs at most one pass at a time.
        ''' </summary>
        Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
        ''' <summary>
        ''' Last published progress record, shared by the UI and the worker thread. Its StatusOfRun
        ''' doubles as the stop and failure signal that RunOneTest and CheckIsNeedCancel poll.
        ''' </summary>
        Private _CurrProgressTestsInfo As ProgressTestsInfo

        ''' <summary>
        ''' The worker must exist before Initialize runs. Initialize can already call the web
        ''' service, through TheMostContactListId and TheMostLetter, while deciding whether to add
        ''' the address book test.
        ''' </summary>
        Public Sub New()
            BackgroundWorker1 = New System.ComponentModel.BackgroundWorker
            Initialize()
        End Sub

        Friend Property CurrProgressTestsInfo As ProgressTestsInfo
            Get
                ' Locks on the list instance itself, so any other code that locks this list
                ' contends with progress reads and writes.
                SyncLock Me
                    Return _CurrProgressTestsInfo
                End SyncLock
            End Get
            Set(ByVal value As ProgressTestsInfo)
                SyncLock Me
                    ' The previous status is read before the overwrite, which needs the field to
                    ' hold a record already; Initialize assigns the backing field directly so the
                    ' first set finds one.
                    Dim prevStatusOfRun As StatusOfRun = _CurrProgressTestsInfo.StatusOfRun
                    _CurrProgressTestsInfo = value
                    ' OnStatusChanged, and the event it raises, run while the lock is still held,
                    ' so the mirrored entry update and the notification happen as one step
                    ' relative to other readers.
                    OnStatusChanged(prevStatusOfRun, _CurrProgressTestsInfo)
                End SyncLock
            End Set
        End Property

        ''' <summary>
        ''' When True, DeleteAllUploadedDocuments works without opening a RunningProcess progress
        ''' window.
        ''' </summary>
        Friend Property IsRunInDebugCycle As Boolean = False
        ''' <summary>
        ''' When True, DoWork forces a single iteration per test and RunOneTest does not save the
        ''' totals, so a trial pass leaves no statistics behind.
        ''' </summary>
        Public Property IsRunOnlyOnce As Boolean = False

        ''' <summary>
        ''' Zero means not loaded. Only a parsed nonzero id is cached, so an empty, malformed or
        ''' zero answer makes the next read ask the service again.
        ''' </summary>
        Private _TheMostContactListId As Integer = 0
        Public ReadOnly Property TheMostContactListId As Integer
            Get
                If _TheMostContactListId = 0 Then
                    ' The answer is read as semicolon-separated fields and must have exactly
                    ' three, the first being the contact list id. For example "4711;M;x" caches
                    ' 4711, while "4711;M" is rejected by the length check.
                    Dim resultString As String = PerfomanceTestResult.AddressBookGetTheMostBigContactListIdAndLetter(My.MyApplication.Provider.Clone)
                    Dim resultArray() As String = ExtractResultFromResponce(resultString)
                    If Not resultArray Is Nothing Then
                        If resultArray.Length = 3 Then
                            Dim contactListId As Integer = 0
                            ' A blank or non-numeric first field leaves the cache at 0, which also
                            ' keeps the address book test out of the list in Initialize.
                            If Not String.IsNullOrEmpty(resultArray(0).Trim) AndAlso Integer.TryParse(resultArray(0), contactListId) Then
                                _TheMostContactListId = contactListId
                            End If
                        End If
                    End If
                End If
                Return _TheMostContactListId
            End Get
        End Property

        ''' <summary>
        ''' Empty means not loaded. Like the id, only a non-blank value is cached, so a failed
        ''' lookup is retried on the next read.
        ''' </summary>
        Private _TheMostLetter As String = String.Empty
        Public Property TheMostLetter As String
            Get
                If String.IsNullOrEmpty(_TheMostLetter) Then
                    ' This is a separate service call from the one in TheMostContactListId, so the
                    ' first read of both properties costs two requests that parse the same kind of
                    ' answer.
                    Dim resultString As String = PerfomanceTestResult.AddressBookGetTheMostBigContactListIdAndLetter(My.MyApplication.Provider.Clone)
                    Dim resultArray() As String = ExtractResultFromResponce(resultString)
                    If Not resultArray Is Nothing Then
                        If resultArray.Length = 3 Then
                            If Not String.IsNullOrEmpty(resultArray(1).Trim) Then
                                ' The second field, trimmed: "4711; M ;x" yields "M".
                                _TheMostLetter = resultArray(1).Trim
                            End If
                        End If
                    End If
                End If
                Return _TheMostLetter
            End Get
            Set(ByVal value As String)
                ' A caller can override the letter. Assigning an empty string makes the next read
                ' query the service again.
                _TheMostLetter = value
            End Set
        End Property
        ''' <summary>
        ''' Trims and splits on ';' and returns Nothing for a blank answer or one with fewer than
        ''' two fields. It does not enforce the three-field shape the callers test, so "12;A;" comes
        ''' back as "12", "A" and an empty string and passes their length check.
        ''' </summary>
        Private Function ExtractResultFromResponce(ByVal wSResponceResult As String) As String()
            If String.IsNullOrEmpty(wSResponceResult.Trim) Then Return Nothing
            wSResponceResult = wSResponceResult.Trim
            Dim separatorCharsArray As Char() = ";".ToCharArray
            Dim resultArray() As String = wSResponceResult.Split(separatorCharsArray)
            If resultArray Is Nothing OrElse resultArray.Length < 2 Then
                Return Nothing
            End If
            Return resultArray
        End Function

        ''' <summary>
        ''' Sums the stored average durations of the selected tests only. For selected tests with
        ''' averages 3000 and 500 and an unselected one with 9000, the result is 3500.
        ''' </summary>
        Public ReadOnly Property PreviouseTotalDuration As Integer
            Get
                Dim totalDuration As Integer = 0
                For Each testInfo As RunTestInfo In Me
                    If testInfo.IsSelectedToRun Then
                        totalDuration += testInfo.PreviouseTestsAvgDuration
                    End If
                Next
                Return totalDuration
            End Get
        End Property

        ''' <summary>
        ''' Fills totalEstimate with the expected length of the whole pass and currentDuration with
        ''' the time spent so far, over selected tests only. Example: a finished test that took
        ''' 1200, a running one with average 3000 and 800 elapsed, and a waiting one with average
        ''' 500 give totalEstimate 1200+3000+500=4700 and currentDuration 1200+800=2000.
        ''' </summary>
        Public Sub GetEstimatedDuration(ByVal currentTestInfo As ProgressTestsInfo, ByRef totalEstimate As Integer, ByRef currentDuration As Integer)
            totalEstimate = 0
            currentDuration = 0
            For Each testInfo As RunTestInfo In Me
                If testInfo.IsSelectedToRun Then
                    ' Statuses not listed here, such as failed or stopped tests, add nothing to
                    ' either total.
                    Select Case testInfo.CurrentStatusOfRun
                        Case StatusOfRun.WaitToRun
                            totalEstimate += testInfo.PreviouseTestsAvgDuration
                        Case StatusOfRun.CurrentTestStarted, StatusOfRun.Run, StatusOfRun.InterimFinish
                            totalEstimate += testInfo.PreviouseTestsAvgDuration
                            currentDuration += testInfo.CurrentRunDuration
                        ' A finished test contributes its real duration instead of its average, so
                        ' the estimate moves toward the actual total as tests complete.
                        Case StatusOfRun.CurrentTestFinished
                            totalEstimate += testInfo.CurrentRunDuration
                            currentDuration += testInfo.CurrentRunDuration
                    End Select
                End If
            Next
        End Sub

        ''' <summary>
        ''' Copies the server-side history of each test type (average duration, run count, last
        ''' duration) into the matching entry. Any exception is swallowed, and entries keep whatever
        ''' values they had.
        ''' </summary>
        Friend Sub UpdateListByStatistics()
            Try
                Dim testStatistics As List(Of PerfomanceTestResult.TestStatistics) = PerfomanceTestResult.GetTestStatistics(My.MyApplication.Provider.Clone)
                If testStatistics Is Nothing OrElse testStatistics.Count = 0 Then
                    Return
                End If
                For Each currentStatistic As PerfomanceTestResult.TestStatistics In testStatistics
                    Dim currentTypeOfTest As Integer = currentStatistic.TypeOfTest
                    ' The server reports the type as an Integer, and values with no TestType
                    ' member are skipped rather than cast.
                    If [Enum].IsDefined(GetType(PerfomanceTestResult.TestType), currentTypeOfTest) Then
                        Dim typeOfTest As PerfomanceTestResult.TestType = CType(currentTypeOfTest, PerfomanceTestResult.TestType)
                        Dim testInfo As RunTestInfo = (From rti As RunTestInfo In Me Where rti.TestType = typeOfTest).ToArray.FirstOrDefault
                        ' A statistic for a type that is not in this list is ignored, for example
                        ' a copy test that Initialize left out.
                        If Not testInfo Is Nothing Then
                            testInfo.PreviouseTestsAvgDuration = currentStatistic.AverageDuration
                            testInfo.PreviouseTestsCountRuns = currentStatistic.CountOfTests
                            testInfo.LastPreviouseDuration = currentStatistic.LastPreviouseDuration
                        End If
                    End If
                Next

            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Clears the per-run figures on every entry before a new pass. CurrentStatusOfRun is not
        ''' touched here.
        ''' </summary>
        Friend Sub ResetProgressInfo()
            For Each testInfo As RunTestInfo In Me
                testInfo.PersentOfComplete = 0
                testInfo.CurrentRunDuration = 0
                testInfo.TestResultType = PerfomanceTestResult.TypeTestResult.UnknowResult
            Next
        End Sub

        ''' <summary>
        ''' Builds the test list in run order, with CountAtomIterations set per type. The iteration
        ''' count RunOneTest actually loops over is chosen separately in DoWork.
        ''' </summary>
        Private Function Initialize() As RunTestInfoList
            Dim noUploadDocument As Boolean = False
            ' noUploadDocument becomes True when there is no license or the license has the
            ' Send_Files module, and in that case the four copy tests are not added.
            If MyApplication.License Is Nothing OrElse MyApplication.License.HasModule(License.LicenseType.Send_Files) = True Then
                noUploadDocument = True
            End If

            ' Insert

            Dim countAtomIterations As Integer = 20000
            ' Insert comes first so that the DataBaseQueryLike and DataBaseLoadAll tests after it
            ' find the table that it fills.
            Dim RTI As Forms.PerfomanceTest.RunTestInfo = _
            New Forms.PerfomanceTest.RunTestInfo(PerfomanceTestResult.TestType.Insert) With {.CountAtomIterations = countAtomIterations}
            Add(RTI)

            countAtomIterations = 200
            RTI = New Forms.PerfomanceTest.RunTestInfo(PerfomanceTestResult.TestType.DataBaseQueryLike) With {.CountAtomIterations = countAtomIterations}
            Add(RTI)

            countAtomIterations = 50
            RTI = New Forms.PerfomanceTest.RunTestInfo(PerfomanceTestResult.TestType.DataBaseLoadAll) With {.CountAtomIterations = countAtomIterations}
            Add(RTI)

            ' Reading these two properties during construction calls the service. The heavy
            ' address book select is added only when both an id above zero and a letter came back.
            If Me.TheMostContactListId > 0 AndAlso Not String.IsNullOrEmpty(Me.TheMostLetter) Then
                countAtomIterations = 10
                RTI = New Forms.PerfomanceTest.RunTestInfo(PerfomanceTestResult.TestType.AddressBookHeavySelect) With {.CountAtomIterations = countAtomIterations}
                Add(RTI)
            End If

            countAtomIterations = 50
            RTI = New Forms.PerfomanceTest.RunTestInfo(PerfomanceTestResult.TestType.OutlookLoadTree) With {.CountAtomIterations = countAtomIterations}
            Add(RTI)

            countAtomIterations = 5000
            RTI = New Forms.PerfomanceTest.RunTestInfo(PerfomanceTestResult.TestType.WSGetEmptyDataFromWebService) With {.CountAtomIterations = countAtomIterations}
            Add(RTI)

            countAtomIterations = 50
            RTI = New Forms.PerfomanceTest.RunTestInfo(PerfomanceTestResult.TestType.WSGetHeavyDataFromWebService) With {.CountAtomIterations = countAtomIterations}
            Add(RTI)

            countAtomIterations = 10
            RTI = New Forms.PerfomanceTest.RunTestInfo(PerfomanceTestResult.TestType.NetworkByPing) With {.CountAtomIterations = countAtomIterations}
            Add(RTI)

            countAtomIterations = 45
            RTI = New Forms.PerfomanceTest.RunTestInfo(PerfomanceTestResult.TestType.DSHDUploadLotsDoc) With {.CountAtomIterations = countAtomIterations}
            Add(RTI)

            countAtomIterations = 60
            RTI = New Forms.PerfomanceTest.RunTestInfo(PerfomanceTestResult.TestType.DSHDUploadHugeDoc) With {.CountAtomIterations = countAtomIterations}
            Add(RTI)

            ' The four copy tests between the home directory, its read-only area and the document
            ' store, added only when the license check above left noUploadDocument False.
            If noUploadDocument = False Then
                Dim typeOfTest As PerfomanceTestResult.TestType = PerfomanceTestResult.TestType.CopyHD_HDRO
                countAtomIterations = 3000
                RTI = New Forms.PerfomanceTest.RunTestInfo(typeOfTest) With {.CountAtomIterations = countAtomIterations}
                Add(RTI)

                typeOfTest = PerfomanceTestResult.TestType.CopyHDRO_HD
                countAtomIterations = 12000
                RTI = New Forms.PerfomanceTest.RunTestInfo(typeOfTest) With {.CountAtomIterations = countAtomIterations}
                Add(RTI)

                typeOfTest = PerfomanceTestResult.TestType.CopyHD_DS
                countAtomIterations = 3000
                RTI = New Forms.PerfomanceTest.RunTestInfo(typeOfTest) With {.CountAtomIterations = countAtomIterations}
                Add(RTI)

                typeOfTest = PerfomanceTestResult.TestType.CopyHDRO_DS
                countAtomIterations = 3000
                RTI = New Forms.PerfomanceTest.RunTestInfo(typeOfTest) With {.CountAtomIterations = countAtomIterations}
                Add(RTI)
            End If

            ' The initial record has status WaitToRun and TestType 0. It is written to the field
            ' directly, so no event is raised and the Run branch in OnStatusChanged cannot start
            ' the worker during construction.
            Dim pptiProgress As New ProgressTestsInfo With {.StatusOfRun = StatusOfRun.WaitToRun, .TestType = CType(0, PerfomanceTestResult.TestType), .DurationOfRun = 0, .PersentOfComplete = 0}
            _CurrProgressTestsInfo = pptiProgress
        End Function

        ''' <summary>
        ''' Hides the List Add for code inside the class. It ignores Nothing and any TestType
        ''' already present, so each type occurs at most once and the FirstOrDefault lookups
        ''' elsewhere find the only match.
        ''' </summary>
        Private Sub Add(ByVal testInfo As RunTestInfo)
            If testInfo Is Nothing Then Return
            If IsContaineTestType(testInfo.TestType) Then Return
            MyBase.Add(testInfo)
        End Sub

        Private Function IsContaineTestType(ByVal testType As PerfomanceTestResult.TestType) As Boolean
            ' An empty list cannot contain the type, so the query is skipped.
            If Me.Count = 0 Then Return False
            Dim resultRunTestInfo As RunTestInfo = (From rti As RunTestInfo In Me Where rti.TestType = testType).ToArray.FirstOrDefault
            Return Not resultRunTestInfo Is Nothing
        End Function

        ''' <summary>
        ''' Mirrors the duration and percentage of the new record into the entry with the same
        ''' TestType, so the list rows reflect live progress. Records with TestType 0, used for
        ''' start, finish and generic failure, update an entry only if one has that value.
        ''' </summary>
        Private Sub OnStatusChanged(ByVal previouseStatusOfRun As StatusOfRun, ByVal progressInfo As ProgressTestsInfo)

            Dim resultRunTestInfo As RunTestInfo = (From rti As RunTestInfo In Me Where rti.TestType = progressInfo.TestType).ToArray.FirstOrDefault
            If Not resultRunTestInfo Is Nothing Then
                resultRunTestInfo.CurrentRunDuration = progressInfo.DurationOfRun
                resultRunTestInfo.PersentOfComplete = progressInfo.PersentOfComplete
            End If
            ' A record with status Run starts the worker, which is how assigning to
            ' CurrProgressTestsInfo begins a pass. Other statuses only update and notify.
            Select Case progressInfo.StatusOfRun
                Case StatusOfRun.Run
                    RunTestInfoStart()
            End Select
            ' Raised after the entry update, so handlers that read the list see the new duration
            ' and percentage.
            RaiseEvent CurrentStatusOfRunChanged(Me, progressInfo)
        End Sub

        ''' <summary>
        ''' Calls made while the worker is busy are ignored, so a second Run record during a pass
        ''' does not start a parallel one. Progress is published through CurrProgressTestsInfo, not
        ''' ReportProgress.
        ''' </summary>
        Public Sub RunTestInfoStart()
            If Not BackgroundWorker1.IsBusy Then
                BackgroundWorker1.WorkerReportsProgress = True
                BackgroundWorker1.RunWorkerAsync()
            End If
        End Sub

        ''' <summary>
        ''' Runs on a thread-pool thread. It visits every entry in list order, checks for a stop
        ''' request before each one, sets up per-type preconditions and the iteration count, and
        ''' hands over to RunOneTest. A failure or stop sets e.Cancel and ends the pass.
        ''' </summary>
        Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
            Try
                For Each testInfo As RunTestInfo In Me
                    Dim runningTestResult As PerfomanceTestResult = Nothing
                    ' The stop check runs before every entry, selected or not, so a NeedToStop
                    ' record ends the pass even while unselected tests are being skipped.
                    If CheckIsNeedCancel(runningTestResult, testInfo, testInfo.TestType) Then
                        e.Cancel = True
                        Exit Sub
                    End If
                    If testInfo.IsSelectedToRun Then
                        Try
                            ' Announces the test before its preconditions run, which can take a
                            ' while for the database refill.
                            Dim progressInfo As New ProgressTestsInfo With {.StatusOfRun = StatusOfRun.CurrentTestStarted, .TestType = testInfo.TestType, .DurationOfRun = 0, .PersentOfComplete = 0}
                            Me.CurrProgressTestsInfo = progressInfo

                            Dim countOfIterations As Integer
                            Select Case testInfo.TestType
                                Case PerfomanceTestResult.TestType.Insert
                                    ' The table is cleared first, then 10 iterations of 2000
                                    ' inserts each leave exactly 20000 rows, the count that
                                    ' CheckExistsRecordsInDataBase requires for the two query
                                    ' tests that follow.
                                    countOfIterations = 10
                                    If Not PerfomanceTestResult.DataBaseClear(My.MyApplication.Provider.Clone) Then
                                        Dim interimResult As PerfomanceTestResult = Nothing
                                        OnTestFailed(runningTestResult, interimResult, testInfo)
                                        e.Cancel = True
                                        Exit Sub
                                    End If

                                Case PerfomanceTestResult.TestType.DataBaseQueryLike
                                    ' The query test needs the 20000-row table. If the Insert test
                                    ' left a different count, for example 2000 after a
                                    ' single-iteration pass, the table is cleared and refilled
                                    ' here.
                                    If Not CheckExistsRecordsInDataBase() Then
                                        Dim interimResult As PerfomanceTestResult = Nothing
                                        OnTestFailed(interimResult, runningTestResult, testInfo)
                                        e.Cancel = True
                                        Exit Sub
                                    End If
                                    countOfIterations = 200

                                Case PerfomanceTestResult.TestType.DataBaseLoadAll
                                    If Not CheckExistsRecordsInDataBase() Then
                                        Dim interimResult As PerfomanceTestResult = Nothing
                                        OnTestFailed(runningTestResult, interimResult, testInfo)
                                        e.Cancel = True
                                        Exit Sub
                                    End If
                                    countOfIterations = 50

                                Case PerfomanceTestResult.TestType.AddressBookHeavySelect
                                    countOfIterations = 10
                                Case PerfomanceTestResult.TestType.OutlookLoadTree
                                    countOfIterations = 5
                                Case PerfomanceTestResult.TestType.WSGetEmptyDataFromWebService
                                    countOfIterations = 10
                                Case PerfomanceTestResult.TestType.WSGetHeavyDataFromWebService
                                    countOfIterations = 50
                                Case PerfomanceTestResult.TestType.NetworkByPing
                                    ' One iteration, because TestPing itself sends ten pings and
                                    ' sums their round-trip times.
                                    countOfIterations = 1
                                Case PerfomanceTestResult.TestType.DSHDUploadLotsDoc
                                    countOfIterations = 5
                                Case PerfomanceTestResult.TestType.DSHDUploadHugeDoc
                                    countOfIterations = 20
                                Case PerfomanceTestResult.TestType.CopyHD_HDRO
                                    countOfIterations = 20
                                Case PerfomanceTestResult.TestType.CopyHDRO_HD
                                    countOfIterations = 20
                                Case PerfomanceTestResult.TestType.CopyHD_DS
                                    countOfIterations = 20
                                Case PerfomanceTestResult.TestType.CopyHDRO_DS
                                    countOfIterations = 20
                                ' A type with no iteration count here stops the whole pass as a
                                ' failure.
                                Case Else
                                    Dim interimResult As PerfomanceTestResult = Nothing
                                    OnTestFailed(interimResult, runningTestResult, testInfo)
                                    e.Cancel = True
                                    Exit Sub
                            End Select
                            ' Overrides every count chosen above, including the 10 insert
                            ' iterations, so a one-off pass inserts only 2000 rows.
                            If Me.IsRunOnlyOnce Then
                                countOfIterations = 1
                            End If
                            ' RunOneTest reports a failure or stop by setting e.Cancel, which is
                            ' checked right after it returns.
                            RunOneTest(testInfo, e, countOfIterations)
                            If e.Cancel Then
                                Exit Sub
                            End If
                        Catch ex As Exception
                            Dim interimResult As PerfomanceTestResult = Nothing
                            OnTestFailed(runningTestResult, interimResult, testInfo)
                            e.Cancel = True
                            Exit Sub
                        End Try
                    End If
                Next

            Catch ex As Exception
                ' Last-resort failure outside any single test, published with TestType 0 and no
                ' entry.
                Dim interimResult As PerfomanceTestResult = Nothing
                Dim currentRunTestInfo As RunTestInfo = Nothing
                OnTestFailed(interimResult, currentRunTestInfo, CType(0, PerfomanceTestResult.TestType))
                e.Cancel = True
            Finally
                ' Runs after success, failure and cancel alike. Documents uploaded by the upload
                ' tests are deleted before Finish is published.
                DeleteAllUploadedDocuments()
                Dim progressInfo As New ProgressTestsInfo With {.StatusOfRun = StatusOfRun.Finish, .TestType = CType(0, PerfomanceTestResult.TestType), .DurationOfRun = 0, .PersentOfComplete = 0}
                ' Publishing Finish raises the status event once more. It does not match the Run
                ' branch, so it cannot restart the worker.
                Me.CurrProgressTestsInfo = progressInfo
            End Try
        End Sub

        Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
            ' RunWorkerCompleted fires after DoWork returns, including when e.Cancel was set, so
            ' listeners always get this notification at the end of a pass.
            RaiseEvent RunAllTestCompleted(Me, Nothing)
        End Sub

        ''' <summary>
        ''' Runs one test for countOfIterations iterations. Each iteration calls the measurement
        ''' routine for the type, rejects a missing or unsuccessful result, polls for stop or
        ''' failure, and folds the result into one running PerfomanceTestResult. An interim progress
        ''' record goes out after every iteration, and a successful total is saved at the end.
        ''' </summary>
        Private Sub RunOneTest(ByVal testInfo As RunTestInfo, ByVal e As System.ComponentModel.DoWorkEventArgs, ByVal countOfIterations As Integer)
            Dim resultRunning As PerfomanceTestResult = Nothing
            Try
                testInfo.CurrentStatusOfRun = StatusOfRun.CurrentTestStarted
                Dim progressInfo As New ProgressTestsInfo With {.StatusOfRun = StatusOfRun.CurrentTestStarted, .TestType = testInfo.TestType, .DurationOfRun = 0, .PersentOfComplete = 0}
                Me.CurrProgressTestsInfo = progressInfo
                For i As Integer = 1 To countOfIterations
                    ' A failure published from elsewhere since the last iteration ends the test
                    ' before more work is done.
                    If Me.CurrProgressTestsInfo.StatusOfRun = StatusOfRun.CurrentTestFaileded Then
                        Dim interimResult As PerfomanceTestResult = Nothing
                        OnTestFailed(resultRunning, interimResult, testInfo)
                        e.Cancel = True
                        Exit Sub
                    End If
                    Dim resultIteration As PerfomanceTestResult

                    Select Case testInfo.TestType

                        Case PerfomanceTestResult.TestType.Insert
                            resultIteration = PerfomanceTestResult.DataBaseInsert(My.MyApplication.Provider.Clone, 2000)

                        Case PerfomanceTestResult.TestType.DataBaseQueryLike
                            resultIteration = PerfomanceTestResult.DataBaseQueryLike(My.MyApplication.Provider.Clone)

                        Case PerfomanceTestResult.TestType.DataBaseLoadAll
                            resultIteration = PerfomanceTestResult.DataBaseLoadAll(My.MyApplication.Provider.Clone)

                        Case PerfomanceTestResult.TestType.AddressBookHeavySelect
                            ' The contact list id and letter are loaded lazily and can still be
                            ' missing. The test fails instead of querying with 0 or an empty
                            ' letter.
                            If Me.TheMostContactListId = 0 OrElse String.IsNullOrEmpty(Me.TheMostLetter) Then
                                Dim interimResult As PerfomanceTestResult = Nothing
                                OnTestFailed(resultRunning, interimResult, testInfo)
                                e.Cancel = True
                                Exit Sub
                            End If
                            resultIteration = PerfomanceTestResult.AddressBookHeavySelect(My.MyApplication.Provider.Clone, Me.TheMostContactListId, Me.TheMostLetter)

                        Case PerfomanceTestResult.TestType.OutlookLoadTree
                            resultIteration = Me.OutlookLoadTree()

                        Case PerfomanceTestResult.TestType.WSGetEmptyDataFromWebService
                            resultIteration = PerfomanceTestResult.WSGetEmptyDataFromWebService(My.MyApplication.Provider.Clone)

                        Case PerfomanceTestResult.TestType.WSGetHeavyDataFromWebService
                            resultIteration = PerfomanceTestResult.WSGetHeavyDataFromWebService(My.MyApplication.Provider.Clone)

                        Case PerfomanceTestResult.TestType.NetworkByPing
                            resultIteration = Me.TestPing(testInfo)

                        Case PerfomanceTestResult.TestType.DSHDUploadLotsDoc
                            resultIteration = Me.DS_HD_CreateLotsDocuments()

                        Case PerfomanceTestResult.TestType.DSHDUploadHugeDoc
                            resultIteration = Me.DS_HD_CreateHugeDocuments()

                        Case PerfomanceTestResult.TestType.CopyHD_HDRO, PerfomanceTestResult.TestType.CopyHDRO_HD
                            resultIteration = Me.Copy_BetweenClientHomeDirectory(testInfo.TestType)

                        Case PerfomanceTestResult.TestType.CopyHD_DS, PerfomanceTestResult.TestType.CopyHDRO_DS
                            resultIteration = Me.Copy_BetweenHomeDirectoryDocumentStore(testInfo.TestType)

                        Case Else
                            ' Only reachable for a type added to the list without a branch here.
                            ' resultIteration is still unassigned, so failure is recorded from
                            ' resultRunning or the entry.
                            OnTestFailed(resultRunning, resultIteration, testInfo)
                            e.Cancel = True
                            Exit Sub
                    End Select

                    ' An iteration counts only if it returned a result marked Successful. Nothing,
                    ' Failed or Unknown all end the test and the pass.
                    If resultIteration Is Nothing OrElse resultIteration.TestResultType <> PerfomanceTestResult.TypeTestResult.Successful Then
                        testInfo.CurrentStatusOfRun = StatusOfRun.CurrentTestFaileded
                        OnTestFailed(resultRunning, resultIteration, testInfo)
                        e.Cancel = True
                        Exit Sub
                    End If
                    ' Stop requests are honoured between iterations, so a long iteration finishes
                    ' before the pass stops.
                    If CheckIsNeedCancel(resultRunning, testInfo, testInfo.TestType) Then
                        e.Cancel = True
                        Exit Sub
                    End If
                    ' Checked again after the iteration, since a failure can be published while
                    ' the measurement ran.
                    If Me.CurrProgressTestsInfo.StatusOfRun = StatusOfRun.CurrentTestFaileded Then
                        OnTestFailed(resultRunning, resultIteration, testInfo)
                        e.Cancel = True
                        Exit Sub
                    End If

                    ' The entry goes from UnknowResult to OneIterationSuccessfull while iterations
                    ' remain and to Successful on the last one. With a count of 1 the first
                    ' iteration sets Successful directly. Failed or Cancel states are never
                    ' overwritten.
                    If i = countOfIterations Then
                        Select Case testInfo.TestResultType
                            Case PerfomanceTestResult.TypeTestResult.UnknowResult, PerfomanceTestResult.TypeTestResult.OneIterationSuccessfull
                                testInfo.TestResultType = PerfomanceTestResult.TypeTestResult.Successful
                        End Select
                    ElseIf i < countOfIterations Then
                        Select Case testInfo.TestResultType
                            Case PerfomanceTestResult.TypeTestResult.UnknowResult, PerfomanceTestResult.TypeTestResult.OneIterationSuccessfull
                                testInfo.TestResultType = PerfomanceTestResult.TypeTestResult.OneIterationSuccessfull
                        End Select
                    End If
                    ' The first iteration's result object becomes the running total, and later
                    ' durations are added to it. Iterations of 120, 130 and 110 ms leave Duration
                    ' 360.
                    If i = 1 Then
                        resultRunning = resultIteration
                    Else
                        resultRunning.Duration += resultIteration.Duration
                        ' A running total already marked Failed or Cancel keeps that mark.
                        ' Otherwise it takes the latest iteration's result type.
                        Select Case resultRunning.TestResultType
                            Case PerfomanceTestResult.TypeTestResult.Failed, PerfomanceTestResult.TypeTestResult.Cancel
                                '   Пока Ничего не делаем
                            Case Else
                                resultRunning.TestResultType = resultIteration.TestResultType
                        End Select
                    End If
                    ' Percent complete is rounded by CInt. With 3 iterations, i=1 gives 33.33→33
                    ' and i=2 gives 66.67→67.
                    Dim persentOfComplete As Integer = CInt((i * 100) / countOfIterations)
                    Dim pptiInProcess As New ProgressTestsInfo With {.StatusOfRun = StatusOfRun.InterimFinish, .TestType = testInfo.TestType, .DurationOfRun = resultRunning.Duration, .PersentOfComplete = persentOfComplete}
                    Me.CurrProgressTestsInfo = pptiInProcess
                    ' The 50 ms pause comes after the iteration's duration was measured, so it
                    ' does not enter the saved totals.
                    System.Threading.Thread.Sleep(50)
                Next
                testInfo.CurrentStatusOfRun = StatusOfRun.CurrentTestFinished
                ' Only a fully successful total is stored, and never in a one-off pass.
                If resultRunning.TestResultType = PerfomanceTestResult.TypeTestResult.Successful AndAlso Me.IsRunOnlyOnce = False Then
                    resultRunning.Save(My.MyApplication.Provider.Clone)
                End If
                ' The final record reports 100% and the summed duration, which OnStatusChanged
                ' copies into the entry.
                Dim pptiFinal As New ProgressTestsInfo With {.StatusOfRun = StatusOfRun.CurrentTestFinished, .TestType = testInfo.TestType, .DurationOfRun = resultRunning.Duration, .PersentOfComplete = 100}
                Me.CurrProgressTestsInfo = pptiFinal
                System.Threading.Thread.Sleep(50)

            Catch ex As Exception
                ' Any exception inside the iterations fails the test with whatever running total
                ' exists.
                Dim interimResult As PerfomanceTestResult = Nothing
                OnTestFailed(resultRunning, interimResult, testInfo)
                e.Cancel = True
            End Try
        End Sub

        ''' <summary>
        ''' Returns True when the test table holds exactly 20000 rows. With any other count it
        ''' clears the table, inserts 20000 rows behind a progress window, and returns whether the
        ''' count is now exactly 20000.
        ''' </summary>
        Private Function CheckExistsRecordsInDataBase() As Boolean
            Dim countOfRecords As Integer = PerfomanceTestResult.DataBaseGetCountRecords(My.MyApplication.Provider.Clone)
            If countOfRecords = 20000 Then
                Return True
            ElseIf Not PerfomanceTestResult.DataBaseClear(My.MyApplication.Provider.Clone) Then
                Return False
            Else
                Dim rp As New App.RunningProcess("Inserting records for test", Nothing, True)
                rp.StartProgress(False)
                Try
                    PerfomanceTestResult.DataBaseInsert(My.MyApplication.Provider.Clone, 20000)
                    countOfRecords = PerfomanceTestResult.DataBaseGetCountRecords(My.MyApplication.Provider.Clone)
                Catch ex As Exception
                    ' After an exception countOfRecords keeps its first value, which was not
                    ' 20000, so the function returns False.
                    CommonFunctions.ThrowDebugException(ex)
                Finally
                    If Not rp.ProgressForm Is Nothing Then
                        rp.EndProgress()
                    End If
                End Try
                Return countOfRecords = 20000
            End If
        End Function

        ''' <summary>
        ''' Reacts only to a NeedToStop status. It marks the running result and the entry as Cancel
        ''' and republishes NeedToStop with this test type. The status stays NeedToStop, so every
        ''' later check also returns True until a caller publishes something else.
        ''' </summary>
        Private Function CheckIsNeedCancel(ByRef runningTestResult As PerfomanceTestResult, ByRef testInfo As RunTestInfo, ByVal testType As PerfomanceTestResult.TestType) As Boolean
            Select Case Me.CurrProgressTestsInfo.StatusOfRun
                Case StatusOfRun.NeedToStop
                    If Not runningTestResult Is Nothing Then
                        runningTestResult.Duration = 0
                        runningTestResult.TestResultType = PerfomanceTestResult.TypeTestResult.Cancel
                    End If
                    If Not testInfo Is Nothing Then
                        testInfo.TestResultType = PerfomanceTestResult.TypeTestResult.Cancel
                    End If
                    Dim progressInfo As New ProgressTestsInfo With {.StatusOfRun = StatusOfRun.NeedToStop, .TestType = testType, .DurationOfRun = 0, .PersentOfComplete = 0}
                    Me.CurrProgressTestsInfo = progressInfo
                    Return True
            End Select
            Return False
        End Function

        ''' <summary>
        ''' Picks the running total if there is one, otherwise the interim result, and falls back to
        ''' TestType 0 when there is no entry. Callers pass both results in different orders, and
        ''' either way the non-Nothing one is chosen.
        ''' </summary>
        Private Sub OnTestFailed(ByRef runningTestResult As PerfomanceTestResult, ByRef interimResult As PerfomanceTestResult, ByRef testInfo As RunTestInfo)
            Dim resultToSet As PerfomanceTestResult
            If Not runningTestResult Is Nothing Then
                resultToSet = runningTestResult
            Else
                resultToSet = interimResult
            End If
            If Not testInfo Is Nothing Then
                OnTestFailed(resultToSet, testInfo, testInfo.TestType)
            Else
                OnTestFailed(resultToSet, testInfo, CType(0, PerfomanceTestResult.TestType))
            End If
        End Sub
        ''' <summary>
        ''' Publishes CurrentTestFaileded first, which the iteration loop of RunOneTest watches,
        ''' then marks the entry and the result as Failed. A failed result is given zero duration.
        ''' </summary>
        Private Sub OnTestFailed(ByRef runningTestResult As PerfomanceTestResult, ByRef testInfo As RunTestInfo, ByVal testType As PerfomanceTestResult.TestType)
            Dim progressInfo As New ProgressTestsInfo With {.StatusOfRun = StatusOfRun.CurrentTestFaileded, .TestType = testType, .DurationOfRun = 0, .PersentOfComplete = 0}
            Me.CurrProgressTestsInfo = progressInfo
            If Not testInfo Is Nothing Then
                testInfo.TestResultType = PerfomanceTestResult.TypeTestResult.Failed
            End If
            If Not runningTestResult Is Nothing Then
                runningTestResult.Duration = 0
                runningTestResult.TestResultType = PerfomanceTestResult.TypeTestResult.Failed
            End If
        End Sub

        ''' <summary>
        ''' Builds one result for the network test and pings the host of the configured web service
        ''' URL ten times with a large payload and a 2000 ms timeout. Duration is the sum of the
        ''' round-trip times. The first non-success reply or exception marks the result Failed and
        ''' stops pinging.
        ''' </summary>
        Private Function TestPing(ByVal testInfo As RunTestInfo) As PerfomanceTestResult
            Dim resultTest As PerfomanceTestResult = PerfomanceTestResult.Create(MyApplication.Provider.Clone)
            With resultTest
                .UserId = MyApplication.Provider.UserId
                .UserName = UserInformation.LoadById(MyApplication.Provider.Clone, MyApplication.Provider.UserId).DisplayName
                .TestDate = Date.Now
                .PCName = System.Environment.MachineName
                .TypeOfTest = PerfomanceTestResult.TestType.NetworkByPing
            End With

            ' Without a host name the test fails at once. OnTestFailed also marks the result and
            ' this test's entry as failed.
            Dim serverPCName As String = GetWebServerPCName()
            If String.IsNullOrEmpty(serverPCName) Then
                Dim interimResult As PerfomanceTestResult = Nothing
                OnTestFailed(resultTest, interimResult, testInfo)
                Return resultTest
            End If

            Dim pinger As New System.Net.NetworkInformation.Ping
            Dim testString As String = Gartania.StringHelperFunctions.String.GetLongText(65000, 10)
            ' The payload is the ASCII encoding of a generated long text, so each character
            ' becomes one byte.
            Dim bytes As Byte() = System.Text.Encoding.ASCII.GetBytes(testString)
            Dim timeOutPingInMS As Integer = 2000

            Dim durationResult As Integer = 0
            ' Ten replies of 3 ms each give Duration 30.
            For i As Integer = 0 To 9
                Try
                    Dim reply As System.Net.NetworkInformation.PingReply = pinger.Send(serverPCName, timeOutPingInMS, bytes)
                    If Not reply.Status = System.Net.NetworkInformation.IPStatus.Success Then
                        resultTest.TestResultType = PerfomanceTestResult.TypeTestResult.Failed
                        Exit For
                    Else
                        durationResult += CInt(reply.RoundtripTime)
                    End If
                Catch ex As Exception
                    resultTest.TestResultType = PerfomanceTestResult.TypeTestResult.Failed
                    Exit For
                End Try
            Next
            ' UnknowResult here means no ping failed, so the summed time becomes the result.
            If resultTest.TestResultType = PerfomanceTestResult.TypeTestResult.UnknowResult Then
                resultTest.TestResultType = PerfomanceTestResult.TypeTestResult.Successful
                resultTest.Duration = durationResult
            End If
            Return resultTest
        End Function

        Private Function GetWebServerPCName() As String
            Dim webServerPath As String = My.Settings.GartaNiaServer
            If String.IsNullOrEmpty(webServerPath) Then
                Return String.Empty
            End If
            If Not webServerPath.IndexOf("http://", StringComparison.OrdinalIgnoreCase) > -1 Then
                Return String.Empty
            End If
            If Not webServerPath.IndexOf("/service.asmx", StringComparison.OrdinalIgnoreCase) > -1 Then
                Return String.Empty
            End If
            Dim webServerPathLess As String = webServerPath.Substring("http://".Length)
            Dim indexFirstSlash As Integer = webServerPathLess.IndexOf("/")
            Return webServerPathLess.Substring(0, indexFirstSlash)
        End Function

        ''' <summary>
        ''' Times ten loads of the top level of the tree. Any exception is logged, marks the result
        ''' Failed and ends the loop.
        ''' </summary>
        Private Function OutlookLoadTree() As PerfomanceTestResult
            Dim resultTest As PerfomanceTestResult = PerfomanceTestResult.Create(MyApplication.Provider.Clone)
            With resultTest
                .UserId = MyApplication.Provider.UserId
                .UserName = UserInformation.LoadById(MyApplication.Provider.Clone, MyApplication.Provider.UserId).DisplayName
                .TestDate = Date.Now
                .PCName = System.Environment.MachineName
                .TypeOfTest = PerfomanceTestResult.TestType.OutlookLoadTree
            End With

            ' One stopwatch covers all ten loads, including the time spent before a failure.
            Dim startTime As System.DateTime = System.DateTime.Now
            For i As Integer = 0 To 9
                Try
                    Dim nodeList As New GartaNiaObjectList(Of Nodes.NodeBase)
                    ' The loaded nodes are counted but not used; only the elapsed time matters for
                    ' the test.
                    Dim countOfNodes As Integer = _
                    Nodes.NodeBase.LoadTreeLevel(MyApplication.Provider.Clone, 0, CType(9999, NodeType), CType(9999, NodeType), TreeType.Outlook, 0, 0, NodeType.Non_Specified, False, ";NoReply@mail.example", -2, 0, NodeType.Non_Specified, CommonFunctions.GetNumberOfMRU(), True, True, False, False, False, False, False, String.Empty).Count
                Catch ex As Exception
                    Dim DNE As New Exception("Exception in method OutlookLoadTree", ex)
                    Log.LogException.LogFromClient(MyApplication.Provider.Clone, DNE, True)
                    resultTest.TestResultType = PerfomanceTestResult.TypeTestResult.Failed
                    Exit For
                End Try
            Next
            Dim durationResult As TimeSpan = New TimeSpan
            durationResult = Date.Now.Subtract(startTime)
            resultTest.Duration = CInt(durationResult.TotalMilliseconds)
            If resultTest.TestResultType = PerfomanceTestResult.TypeTestResult.UnknowResult Then
                resultTest.TestResultType = PerfomanceTestResult.TypeTestResult.Successful
                resultTest.Duration = CInt(durationResult.TotalMilliseconds)
            End If
            Return resultTest
        End Function

        ''' <summary>
        ''' Parent node for the documents the upload tests create. When it is Nothing both upload
        ''' tests fail, so the caller must set it before a pass that includes them.
        ''' </summary>
        Friend Property SelectedNodeToUploadDocument As Nodes.NodeBase

        ''' <summary>
        ''' Ids of documents created by the upload tests in this pass, kept so
        ''' DeleteAllUploadedDocuments can remove them when DoWork ends.
        ''' </summary>
        Private _ListDocumentIdForDelete As New List(Of Integer)
        Private ReadOnly Property ListDocumentIdForDelete() As List(Of Integer)
            Get
                Return _ListDocumentIdForDelete
            End Get
        End Property

        ''' <summary>
        ''' Removes every recorded upload, both the normal delete and the permanent one. An id is
        ''' dropped from the list only when both calls succeed, so documents that could not be
        ''' deleted stay queued for the next call.
        ''' </summary>
        Private Sub DeleteAllUploadedDocuments()
            If Me.ListDocumentIdForDelete Is Nothing OrElse Me.ListDocumentIdForDelete.Count = 0 Then
                Return
            End If
            Dim startDate As System.DateTime = System.DateTime.Now
            Dim countUploadedDocuments As Integer = Me.ListDocumentIdForDelete.Count
            Dim procent As Integer = 0
            Dim rp As App.RunningProcess = Nothing
            If Not Me.IsRunInDebugCycle Then
                rp = New App.RunningProcess("Deleting uploaded files", Nothing, True)
                rp.StartProgress(False)
            End If
            Try

                Dim countAll As Integer = Me.ListDocumentIdForDelete.Count
                ' Walks backwards so RemoveAt does not shift the ids still to be visited.
                For i As Integer = Me.ListDocumentIdForDelete.Count - 1 To 0 Step -1
                    Try
                        Dim documentId As Integer = Me.ListDocumentIdForDelete.Item(i)
                        ' Two calls per document: the normal delete, then the permanent delete of
                        ' the same id.
                        Document.Delete(MyApplication.Provider.Clone, documentId, False)
                        Document.Delete_Permanently(MyApplication.Provider.Clone, documentId, False)
                        Me.ListDocumentIdForDelete.RemoveAt(i)

                    Catch ex As Exception

                    End Try
                    countAll -= 1
                Next

            Finally
                ' rp is Nothing in a debug cycle, and AndAlso keeps the ProgressForm check from
                ' reaching it.
                If Not Me.IsRunInDebugCycle AndAlso Not rp.ProgressForm Is Nothing Then
                    rp.EndProgress()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Uploads the large template document three times into the selected node. It records each
        ''' new document id for deletion and times the three uploads together.
        ''' </summary>
        Private Function DS_HD_CreateHugeDocuments() As PerfomanceTestResult
            Dim resultTest As PerfomanceTestResult = PerfomanceTestResult.Create(MyApplication.Provider.Clone)
            With resultTest
                .UserId = MyApplication.Provider.UserId
                .UserName = UserInformation.LoadById(MyApplication.Provider.Clone, MyApplication.Provider.UserId).DisplayName
                .TestDate = Date.Now
                .PCName = System.Environment.MachineName
                .TypeOfTest = PerfomanceTestResult.TestType.DSHDUploadHugeDoc
            End With
            If Not Me.SelectedNodeToUploadDocument Is Nothing Then
                ' Makes sure the large template exists in the temp directory and is at least
                ' 2,000,000 bytes, creating it if needed.
                If Not CheckCreateFilesAsTemplatesForDocuments(PerfomanceTestResult.TestType.DSHDUploadHugeDoc) Then
                    resultTest.TestResultType = PerfomanceTestResult.TypeTestResult.Failed
                    Return resultTest
                End If
            Else
                resultTest.TestResultType = PerfomanceTestResult.TypeTestResult.Failed
                Return resultTest
            End If

            If Me.ListDocumentIdForDelete Is Nothing Then
                Me._ListDocumentIdForDelete = New List(Of Integer)
            End If

            Dim sourceFolder As String = String.Empty
            Dim documentFileNameForResult As String = String.Empty
            ' For this test the source is the temp directory and no target directory is needed.
            Dim itemIsOk As Boolean = Copy_FilesGetSourceAndTargetDirectories(sourceFolder, documentFileNameForResult, PerfomanceTestResult.TestType.DSHDUploadHugeDoc, False)
            If Not itemIsOk Then
                resultTest.TestResultType = PerfomanceTestResult.TypeTestResult.Failed
            End If

            Dim hugeDocxFileName As String = System.IO.Path.Combine(sourceFolder, "PerfomanceEvaluationHuge.docx")
            Dim timeStart As Date = Date.Now
            For i As Integer = 0 To 2
                Try
                    Dim resultString As String = String.Empty
                    Dim doc As Document = Me.UploadDocument(hugeDocxFileName)
                    If doc Is Nothing Then
                        resultTest.TestResultType = PerfomanceTestResult.TypeTestResult.Failed
                        Exit For
                    Else
                        ' Ids are recorded without duplicates, so DeleteAllUploadedDocuments
                        ' visits each document once.
                        If Not Me.ListDocumentIdForDelete.Contains(doc.Id) Then
                            Me.ListDocumentIdForDelete.Add(doc.Id)
                        End If
                    End If
                Catch ex As Exception
                    Dim DNE As New Exception("Exception in method DS_HD_CreateHugeDocuments", ex)
                    Log.LogException.LogFromClient(MyApplication.Provider.Clone, DNE, True)
                    resultTest.TestResultType = PerfomanceTestResult.TypeTestResult.Failed
                    Exit For
                End Try
            Next
            Dim durationOfTest As New System.TimeSpan
            durationOfTest = Date.Now.Subtract(timeStart)
            resultTest.Duration = CInt(durationOfTest.TotalMilliseconds)
            If resultTest.TestResultType = PerfomanceTestResult.TypeTestResult.UnknowResult Then
                resultTest.TestResultType = PerfomanceTestResult.TypeTestResult.Successful
                resultTest.Duration = CInt(durationOfTest.TotalMilliseconds)
            End If

            Return resultTest
        End Function

        ''' <summary>
        ''' Uploads the docx, xlsx and pdf templates three rounds in a row, nine uploads in all,
        ''' records each new id for deletion and times the whole batch.
        ''' </summary>
        Private Function DS_HD_CreateLotsDocuments() As PerfomanceTestResult
            Dim resultTest As PerfomanceTestResult = PerfomanceTestResult.Create(MyApplication.Provider.Clone)
            With resultTest
                .UserId = MyApplication.Provider.UserId
                .UserName = UserInformation.LoadById(MyApplication.Provider.Clone, MyApplication.Provider.UserId).DisplayName
                .TestDate = Date.Now
                .PCName = System.Environment.MachineName
                .TypeOfTest = PerfomanceTestResult.TestType.DSHDUploadLotsDoc
            End With
            If Not Me.SelectedNodeToUploadDocument Is Nothing Then
                If Not CheckCreateFilesAsTemplatesForDocuments(PerfomanceTestResult.TestType.DSHDUploadLotsDoc) Then
                    resultTest.TestResultType = PerfomanceTestResult.TypeTestResult.Failed
                    Return resultTest
                End If
            Else
                resultTest.TestResultType = PerfomanceTestResult.TypeTestResult.Failed
                Return resultTest
            End If

            If Me.ListDocumentIdForDelete Is Nothing Then
                Me._ListDocumentIdForDelete = New List(Of Integer)
            End If

            Dim sourceFolder As String = String.Empty
            Dim documentFileNameForResult As String = String.Empty
            ' The templates are read from the temp directory, as
            ' Copy_FilesGetSourceAndTargetDirectories sets for this test.
            Dim itemIsOk As Boolean = Copy_FilesGetSourceAndTargetDirectories(sourceFolder, documentFileNameForResult, PerfomanceTestResult.TestType.DSHDUploadLotsDoc, False)
            If Not itemIsOk Then
                resultTest.TestResultType = PerfomanceTestResult.TypeTestResult.Failed
                Return resultTest
            End If
            Dim wordDocFilePath As String = System.IO.Path.Combine(sourceFolder, "PerfomanceEvaluation.docx")
            Dim excelDocFilePath As String = System.IO.Path.Combine(sourceFolder, "PerfomanceEvaluation.xlsx")
            Dim pdfDocFilePath As String = System.IO.Path.Combine(sourceFolder, "PerfomanceEvaluation.pdf")

            Dim lotsOfFilePathArray() As String = New String() {wordDocFilePath, excelDocFilePath, pdfDocFilePath}

            Dim timeStart As Date = Date.Now

            For j As Integer = 0 To 2
                For Each documentFilePath As String In lotsOfFilePathArray
                    Try
                        Dim resultString As String = String.Empty
                        Dim doc As Document = Me.UploadDocument(documentFilePath)
                        If doc Is Nothing Then
                            resultTest.TestResultType = PerfomanceTestResult.TypeTestResult.Failed
                            ' Exit For leaves only the inner loop over files, so the next round
                            ' still runs. The Failed mark stays because nothing resets it.
                            Exit For
                        Else
                            If Not Me.ListDocumentIdForDelete.Contains(doc.Id) Then
                                Me.ListDocumentIdForDelete.Add(doc.Id)
                            End If

                        End If

                    Catch ex As Exception
                        Dim DNE As New Exception("Exception in method DS_HD_CreateLotsDocuments", ex)
                        Log.LogException.LogFromClient(MyApplication.Provider.Clone, DNE, True)
                        resultTest.TestResultType = PerfomanceTestResult.TypeTestResult.Failed
                        Exit For
                    End Try
                Next
            Next
            Dim durationOfTest As New System.TimeSpan
            durationOfTest = Date.Now.Subtract(timeStart)
            resultTest.Duration = CInt(durationOfTest.TotalMilliseconds)
            If resultTest.TestResultType = PerfomanceTestResult.TypeTestResult.UnknowResult Then
                resultTest.TestResultType = PerfomanceTestResult.TypeTestResult.Successful
                resultTest.Duration = CInt(durationOfTest.TotalMilliseconds)
            End If

            Return resultTest
        End Function

        ''' <summary>
        ''' Ensures the template files for an upload or copy test exist in that test's source
        ''' directory. First it only checks. If any file is missing or too small, it creates the
        ''' missing ones behind a progress window and checks again. Problems are gathered in
        ''' listOfErrors, which is ByRef so the caller sees them.
        ''' </summary>
        Friend Function CheckCreateFilesAsTemplatesForDocuments(ByVal testType As PerfomanceTestResult.TestType, Optional ByRef listOfErrors As Dictionary(Of RunTestInfoList.ErrorType, String) = Nothing) As Boolean
            If listOfErrors Is Nothing Then
                listOfErrors = New Dictionary(Of RunTestInfoList.ErrorType, String)
            End If

            Dim result As Boolean = False
            Dim rp As App.RunningProcess
            Select Case testType
                ' The large-document test needs one file, PerfomanceEvaluationHuge.docx, of at
                ' least 2,000,000 bytes.
                Case PerfomanceTestResult.TestType.DSHDUploadHugeDoc
                    '   Check
                    Dim askSourceFolder As String = String.Empty
                    Dim askTargetFolder As String = String.Empty
                    Dim itemIsOk As Boolean = Copy_FilesGetSourceAndTargetDirectories(askSourceFolder, askTargetFolder, testType, False, listOfErrors)
                    If Not itemIsOk Then
                        Return False
                    End If
                    result = Me.CheckFileAsTemplatesForDocument(askSourceFolder, HierachyItems.Organization.Document.DocumentUsageTypes.Owner, testType, False, listOfErrors)

                ' The other tests need three files: the docx and the pdf (both Owner, with and
                ' without docAsPDF) and the xlsx (Reference).
                Case PerfomanceTestResult.TestType.DSHDUploadLotsDoc, PerfomanceTestResult.TestType.CopyHD_HDRO, PerfomanceTestResult.TestType.CopyHDRO_HD, PerfomanceTestResult.TestType.CopyHD_DS, PerfomanceTestResult.TestType.CopyHDRO_DS
                    '   Check
                    Dim askSourceFolder As String = String.Empty
                    Dim askTargetFolder As String = String.Empty
                    Dim itemIsOk As Boolean = Copy_FilesGetSourceAndTargetDirectories(askSourceFolder, askTargetFolder, testType, False, listOfErrors)
                    If Not itemIsOk Then
                        Return False
                    End If
                    result = Me.CheckFileAsTemplatesForDocument(askSourceFolder, HierachyItems.Organization.Document.DocumentUsageTypes.Owner, testType, False, listOfErrors)

                    ' AndAlso skips the remaining checks after the first missing file, so
                    ' listOfErrors holds the first problem found, not all of them.
                    result = result AndAlso Me.CheckFileAsTemplatesForDocument(askSourceFolder, HierachyItems.Organization.Document.DocumentUsageTypes.Owner, testType, True, listOfErrors)

                    result = result AndAlso Me.CheckFileAsTemplatesForDocument(askSourceFolder, HierachyItems.Organization.Document.DocumentUsageTypes.Reference, testType, False, listOfErrors)
            End Select
            ' Everything already in place: no progress window, nothing written.
            If result Then
                Return result
            End If
            ' Create phase. Each file is made in the temp directory if absent there, then copied
            ' into the source directory when that is a different folder.
            rp = New App.RunningProcess("Create files for upload", Nothing, True)
            rp.StartProgress(False)
            Try
                Dim dateStart As Date = Date.Now
                Select Case testType
                    Case PerfomanceTestResult.TestType.DSHDUploadHugeDoc
                        '   Create
                        Dim askSourceFolder As String = String.Empty
                        Dim askTargetFolder As String = String.Empty

                        Dim itemIsOk As Boolean = Copy_FilesGetSourceAndTargetDirectories(askSourceFolder, askTargetFolder, testType, False, listOfErrors)
                        If Not itemIsOk Then
                            If Not rp.ProgressForm Is Nothing Then
                                rp.EndProgress()
                            End If
                            Return False
                        End If
                        result = Me.CreateFileAsTemplatesForDocument(askSourceFolder, HierachyItems.Organization.Document.DocumentUsageTypes.Owner, testType, False, listOfErrors)

                    Case PerfomanceTestResult.TestType.DSHDUploadLotsDoc, PerfomanceTestResult.TestType.CopyHD_HDRO, PerfomanceTestResult.TestType.CopyHDRO_HD, PerfomanceTestResult.TestType.CopyHD_DS, PerfomanceTestResult.TestType.CopyHDRO_DS
                        '   Create
                        Dim askSourceFolder As String = String.Empty
                        Dim askTargetFolder As String = String.Empty

                        Dim itemIsOk As Boolean = Copy_FilesGetSourceAndTargetDirectories(askSourceFolder, askTargetFolder, testType, False, listOfErrors)
                        If Not itemIsOk Then
                            If Not rp.ProgressForm Is Nothing Then
                                rp.EndProgress()
                            End If
                            Return False
                        End If
                        result = Me.CreateFileAsTemplatesForDocument(askSourceFolder, HierachyItems.Organization.Document.DocumentUsageTypes.Owner, testType, False, listOfErrors)

                        result = result AndAlso Me.CreateFileAsTemplatesForDocument(askSourceFolder, HierachyItems.Organization.Document.DocumentUsageTypes.Owner, testType, True, listOfErrors)

                        result = result AndAlso Me.CreateFileAsTemplatesForDocument(askSourceFolder, HierachyItems.Organization.Document.DocumentUsageTypes.Reference, testType, False, listOfErrors)

                End Select
                Dim durationOfCopyFiles As New TimeSpan
                durationOfCopyFiles = Date.Now.Subtract(dateStart)
                Dim durationOfCopyFilesInMS As Integer = CInt(durationOfCopyFiles.TotalMilliseconds)
            Finally
                If Not rp.ProgressForm Is Nothing Then
                    rp.EndProgress()
                End If
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Creates a document record for the file under the selected node, with the current user as
        ''' creator, editor, publisher and responsible person, then publishes it from the uploaded
        ''' file. It returns Nothing when the local copy step fails, which the upload tests count as
        ''' failure.
        ''' </summary>
        Private Function UploadDocument(ByVal documentPath As String) As Document
            Dim newDocument As Document = Document.Create(MyApplication.Provider)
            newDocument.Created_LocalTime = GetImportedFileDate(documentPath, Setting.SettingEnum.QueryDB_OrganisationsColumns)
            newDocument.LastEdited_LocalTime = GetImportedFileDate(documentPath, Setting.SettingEnum.UiAllColumns)
            newDocument.Published_LocalTime = GetImportedFileDate(documentPath, Setting.SettingEnum.MailReadAllColumns)
            newDocument.CreatedBy = MyApplication.Provider.UserId
            newDocument.LastEditedBy = MyApplication.Provider.UserId
            newDocument.PublishedBy = MyApplication.Provider.UserId
            newDocument.SuppressSettingDefaultValues = True
            Dim resultString As String = String.Empty
            Dim iNow As DateTime = System.DateTime.Now
            ' The title suffix is the time as "_yyyyMMdd_HHmmss_" plus the fraction of a second
            ' padded to five digits. FFFFF drops trailing zeros, so .12300 becomes "123" and then
            ' "00123".
            Dim strSufix As String = String.Concat(iNow.ToString("_yyyyMMdd_HHmmss_"), CType(iNow.ToString("FFFFF"), Integer).ToString("00000"))
            Dim titleText As String = String.Concat(System.IO.Path.GetFileNameWithoutExtension(documentPath), strSufix)
            newDocument.Title = titleText
            newDocument.Extension = System.IO.Path.GetExtension(documentPath)
            newDocument.CreationPath = documentPath
            newDocument.Responsible = MyApplication.Provider.UserId
            ' A fresh GUID as the document number keeps the repeated uploads of the same file
            ' distinct.
            newDocument.Number = System.Guid.NewGuid.ToString
            ' The wrapper supplies the parent id and type from SelectedNodeToUploadDocument.
            Dim parentObject As NodeWrapper.INodeWrapper = New NodeWrapper.NodeBaseNodeWrapper(Me.SelectedNodeToUploadDocument)
            With newDocument
                .ParentId = parentObject.Id
                .ParentType = parentObject.Type
                .CheckOutToId = 0
            End With
            With newDocument
                .Type = Fundamentals.Enums.DocumentType.GartaNiaDocument
                Dim docTypeId As Integer = CommonFunctions.DocumentType_GetDefaultDocumentTypeId()

                newDocument.DocumentTypeId = docTypeId
            End With
            Dim sourcePathString As String = documentPath
            ' When LoggedUserUsed is False, the file is first copied into the current user's home
            ' directory under a GUID-prefixed name, and that copy becomes the upload source.
            If Not MyApplication.Provider.LoggedUserUsed Then

                Dim extension As String = newDocument.Extension
                Dim fileName As String = String.Concat(System.Guid.NewGuid.ToString & "_" & newDocument.Title & extension)
                Dim fullFileName As String = System.IO.Path.Combine(MyApplication.CurrentUserHomeDirectory, Gartania.StringHelperFunctions.String.FixFileName(fileName, True))

                sourcePathString = fullFileName
                Try
                    System.IO.File.Copy(documentPath, fullFileName)

                Catch ex As Exception
                    Return Nothing
                End Try
            End If
            'The document will always be an office document
            Dim metaform As Fundamentals.Model.MetaForms.Form = Nothing
            ' The meta form for the document type's design is fetched with a cloned provider,
            ' which is disposed right after.
            If Not newDocument.DocumentType(True) Is Nothing Then
                Dim p As Fundamentals.Model.Providers.WebService.Provider = MyApplication.Provider.Clone
                metaform = GartaNia.Functions.MetaFormCache.MetaForm(p, newDocument.DocumentType(True).DesignId)
                If Not p Is Nothing Then
                    p.Dispose()
                End If
                p = Nothing
            End If

            ' The returned document's Id is what the upload tests record for later deletion.
            newDocument = Fundamentals.Model.Document.CreateDocumentFromUploadedFile(newDocument, sourcePathString, MyApplication.Provider.Clone, Nothing, System.Globalization.CultureInfo.CurrentCulture.Name, CreateDocumentType.Publish, False, True, 0, 1, False, resultString, Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile.ConsiderOnlyTheFirst, metaform, Nothing, False, False, "{0}")
            Return newDocument
        End Function

        ''' <summary>
        ''' Maps usage type, test type and the PDF flag to the template file name. Owner gives the
        ''' docx or pdf, or the large docx for the huge test; Reference gives the xlsx. Any other
        ''' combination yields an empty name.
        ''' </summary>
        Private Function GetTemplateDocumentName(ByVal documentUsageType As HierachyItems.Organization.Document.DocumentUsageTypes, ByVal testType As PerfomanceTestResult.TestType, ByVal docAsPDF As Boolean) As String
            Dim result As String = String.Empty
            Select Case documentUsageType
                Case HierachyItems.Organization.Document.DocumentUsageTypes.Owner
                    Select Case testType
                        Case PerfomanceTestResult.TestType.DSHDUploadLotsDoc, PerfomanceTestResult.TestType.CopyHD_HDRO, PerfomanceTestResult.TestType.CopyHDRO_HD, PerfomanceTestResult.TestType.CopyHD_DS, PerfomanceTestResult.TestType.CopyHDRO_DS
                            If docAsPDF Then
                                result = "PerfomanceEvaluation.pdf"
                            Else
                                result = "PerfomanceEvaluation.docx"
                            End If
                        Case PerfomanceTestResult.TestType.DSHDUploadHugeDoc
                            result = "PerfomanceEvaluationHuge.docx"
                    End Select
                Case HierachyItems.Organization.Document.DocumentUsageTypes.Reference
                    result = "PerfomanceEvaluation.xlsx"
            End Select
            If String.IsNullOrEmpty(result) Then

            End If
            Return result
        End Function

        ''' <summary>
        ''' Returns True when the template exists in sourceDirectory and, for the large-document
        ''' test, is at least 2,000,000 bytes. Failures are recorded in listOfErrors under the
        ''' matching ErrorType.
        ''' </summary>
        Private Function CheckFileAsTemplatesForDocument(ByVal sourceDirectory As String, ByVal documentUsageType As HierachyItems.Organization.Document.DocumentUsageTypes, ByVal testType As PerfomanceTestResult.TestType, ByVal docAsPDF As Boolean, Optional ByRef listOfErrors As Dictionary(Of RunTestInfoList.ErrorType, String) = Nothing) As Boolean
            If listOfErrors Is Nothing Then
                listOfErrors = New Dictionary(Of RunTestInfoList.ErrorType, String)
            End If
            If String.IsNullOrEmpty(sourceDirectory) Then
                RunTestInfoList.AddErrorDescription(listOfErrors, ErrorType.EmptyPathToDirectory, "Path to source directory cannot be empty")
                Return False

            ElseIf Not My.Application.CheckCreateDirectory(sourceDirectory) Then
                RunTestInfoList.AddErrorDescription(listOfErrors, ErrorType.NotExistsDirectory, String.Format("Not exists source directory '{0}'", sourceDirectory))
                Return False
            End If

            Dim documentFullName As String = String.Empty
            Dim documentName As String = GetTemplateDocumentName(documentUsageType, testType, docAsPDF)
            documentFullName = System.IO.Path.Combine(sourceDirectory, documentName)
            Dim checkDocumentFullName As Boolean = System.IO.File.Exists(documentFullName)
            If Not checkDocumentFullName Then
                RunTestInfoList.AddErrorDescription(listOfErrors, ErrorType.NotExistsFile, String.Format("Not exists file '{0}'", documentFullName))
            End If
            Select Case testType
                Case PerfomanceTestResult.TestType.DSHDUploadHugeDoc
                    ' The size check runs only when the file exists, so a missing file is reported
                    ' once, as NotExistsFile.
                    If checkDocumentFullName Then
                        Dim documentSize As Long
                        checkDocumentFullName = Me.CheckFileSizeForCreateHugeDocuments(documentFullName, documentSize, listOfErrors)
                    End If
            End Select
            Return checkDocumentFullName
        End Function

        ''' <summary>
        ''' Reports the file length through documentSize and returns True at 2,000,000 bytes or
        ''' more. An empty path, a missing file or a failure to read the length leaves documentSize
        ''' at 0 and returns False.
        ''' </summary>
        Private Function CheckFileSizeForCreateHugeDocuments(ByVal documentFullName As String, ByRef documentSize As Long, Optional ByRef listOfErrors As Dictionary(Of RunTestInfoList.ErrorType, String) = Nothing) As Boolean
            If listOfErrors Is Nothing Then
                listOfErrors = New Dictionary(Of RunTestInfoList.ErrorType, String)
            End If
            If String.IsNullOrEmpty(documentFullName) Then
                RunTestInfoList.AddErrorDescription(listOfErrors, ErrorType.EmptyPathToFile, "Path to source file cannot be empty")
                documentSize = 0
                Return False
            ElseIf Not System.IO.File.Exists(documentFullName) Then
                RunTestInfoList.AddErrorDescription(listOfErrors, ErrorType.NotExistsFile, String.Format("Not exists file '{0}'", documentFullName))
                documentSize = 0
                Return False
            End If
            Try
                If System.IO.File.Exists(documentFullName) Then
                    Dim documentFileInfo As New System.IO.FileInfo(documentFullName)
                    documentSize = documentFileInfo.Length
                Else
                    documentSize = 0
                End If
            Catch ex As Exception
                Dim message As String = String.Format("73167 (02) Debug Exception in method CheckFileSizeForCreateHugeDocuments: documentSize - ({0})", documentSize)
                Dim DNE As New Exception(message, ex)
                Log.LogException.LogFromClient(MyApplication.Provider.Clone, DNE, True)
                documentSize = 0
            End Try
            ' The boundary is inclusive: 2,000,000 bytes passes, and 1,999,999 fails and adds a
            ' SizeOfFileNotEnought message naming the size and the file.
            Dim result As Boolean = documentSize >= 2000000
            If documentSize < 2000000 Then
                RunTestInfoList.AddErrorDescription(listOfErrors, ErrorType.SizeOfFileNotEnought, String.Format("Size {0} of file '{1}' not enough", documentSize, documentFullName))
            End If
            Return result
        End Function

        ''' <summary>
        ''' Makes one template available in sourceDirectory. An existing, sufficiently large target
        ''' is accepted as is. Otherwise the file is generated in the temp directory if absent there
        ''' and copied to the target when the two directories differ. The result is whether the
        ''' target file exists at the end.
        ''' </summary>
        Private Function CreateFileAsTemplatesForDocument(ByVal sourceDirectory As String, ByVal documentUsageType As HierachyItems.Organization.Document.DocumentUsageTypes, ByVal testType As PerfomanceTestResult.TestType, ByVal docAsPDF As Boolean, Optional ByRef listOfErrors As Dictionary(Of RunTestInfoList.ErrorType, String) = Nothing) As Boolean
            If listOfErrors Is Nothing Then
                listOfErrors = New Dictionary(Of RunTestInfoList.ErrorType, String)
            End If
            Dim tempDirectory As String = Fundamentals.Functions.IO.Path.GartaNiaTemp

            '   Check temp folder
            If Not My.Application.CheckCreateDirectory(tempDirectory) Then
                Return False
            End If
            '   Check source folder
            If Not My.Application.CheckCreateDirectory(sourceDirectory) Then
                Return False
            End If
            '   Check source/target file

            Dim targetFullName As String = String.Empty
            Dim documentName As String = GetTemplateDocumentName(documentUsageType, testType, docAsPDF)
            targetFullName = System.IO.Path.Combine(sourceDirectory, documentName)
            Dim checkTargetFullName As Boolean = System.IO.File.Exists(targetFullName)
            Dim documentSize As Long

            Select Case testType
                Case PerfomanceTestResult.TestType.DSHDUploadHugeDoc
                    If checkTargetFullName Then
                        checkTargetFullName = Me.CheckFileSizeForCreateHugeDocuments(targetFullName, documentSize, listOfErrors)
                    End If
            End Select
            ' A valid target is never regenerated or copied over.
            If checkTargetFullName Then Return True
            ' Generated files live in the temp directory under the same template name and are
            ' reused by later calls.
            Dim sourceFullName As String = System.IO.Path.Combine(tempDirectory, documentName)

            ' An existing temp file is reused without regeneration, even if it is the one that
            ' failed the target check.
            If Not System.IO.File.Exists(sourceFullName) Then
                Dim dtStart As DateTime = System.DateTime.Now
                Dim iCounter As Integer = 0
                documentSize = 0
                Select Case testType
                    Case PerfomanceTestResult.TestType.DSHDUploadLotsDoc, PerfomanceTestResult.TestType.CopyHD_HDRO, PerfomanceTestResult.TestType.CopyHDRO_HD, PerfomanceTestResult.TestType.CopyHD_DS, PerfomanceTestResult.TestType.CopyHDRO_DS
                        Select Case documentUsageType
                            Case HierachyItems.Organization.Document.DocumentUsageTypes.Owner
                                If Not CreateDocxFileAsTemplatesForDocument(sourceFullName, docAsPDF) Then Return False

                            Case HierachyItems.Organization.Document.DocumentUsageTypes.Reference
                                If Not CreateXlsxFileAsTemplatesForDocument(sourceFullName) Then Return False
                        End Select
                    Case PerfomanceTestResult.TestType.DSHDUploadHugeDoc
                        If Not CreateHugeDocxFileAsTemplatesForDocument(sourceFullName, iCounter, documentSize, listOfErrors) Then Return False
                End Select
                If System.IO.File.Exists(sourceFullName) Then
                    Dim sourceFileInfo As New System.IO.FileInfo(sourceFullName)
                    documentSize = sourceFileInfo.Length
                End If
            End If

            '   New check
            checkTargetFullName = System.IO.File.Exists(sourceFullName)
            ' Fails when generation produced no file in the temp directory.
            If Not checkTargetFullName Then Return False
            Select Case testType
                Case PerfomanceTestResult.TestType.DSHDUploadHugeDoc
                    Dim documentSize2 As Long
                    If checkTargetFullName Then
                        ' For the large-document test the source directory is the temp directory
                        ' itself, so the target path is the file just generated and its size is
                        ' rechecked here.
                        checkTargetFullName = Me.CheckFileSizeForCreateHugeDocuments(targetFullName, documentSize2, listOfErrors)
                    End If
            End Select

            If Not checkTargetFullName Then Return False
            ' Copy errors are swallowed. The outcome is decided by whether the target exists
            ' afterwards, so an already existing target also counts as success.
            If sourceDirectory <> tempDirectory Then
                Try
                    System.IO.File.Copy(sourceFullName, targetFullName)
                Catch ex As Exception

                End Try
            End If
            Return System.IO.File.Exists(targetFullName)
        End Function

        ''' <summary>
        ''' Writes one paragraph of generated text into a new Aspose.Words document, saves it as PDF
        ''' or DOCX, and returns whether the file now exists. This overload also hands the created
        ''' document back through createdDocument.
        ''' </summary>
        Private Function CreateDocxFileAsTemplatesForDocument(ByVal documentFullNameInTempDirectory As String, ByVal docAsPDF As Boolean, ByRef createdDocument As Words.Document) As Boolean
            Dim tempString As String = Gartania.StringHelperFunctions.String.GetLongText(1000, 10)

            createdDocument = New Words.Document
            Dim builder As New Words.DocumentBuilder(createdDocument)
            builder.Writeln(tempString)

            If docAsPDF Then
                createdDocument.Save(documentFullNameInTempDirectory, Words.SaveFormat.Pdf)
            Else
                createdDocument.Save(documentFullNameInTempDirectory, Words.SaveFormat.Docx)
            End If

            Return System.IO.File.Exists(documentFullNameInTempDirectory)
        End Function
        ''' <summary>
        ''' Same as the overload above without returning the document;
        ''' CreateFileAsTemplatesForDocument uses this one.
        ''' </summary>
        Private Function CreateDocxFileAsTemplatesForDocument(ByVal documentFullNameInTempDirectory As String, ByVal docAsPDF As Boolean) As Boolean
            Dim tempString As String = Gartania.StringHelperFunctions.String.GetLongText(1000, 10)
            Dim createdDocument As New Words.Document
            Dim builder As New Words.DocumentBuilder(createdDocument)
            builder.Writeln(tempString)

            If docAsPDF Then
                createdDocument.Save(documentFullNameInTempDirectory, Words.SaveFormat.Pdf)
            Else
                createdDocument.Save(documentFullNameInTempDirectory, Words.SaveFormat.Docx)
            End If

            Return System.IO.File.Exists(documentFullNameInTempDirectory)
        End Function
        ''' <summary>
        ''' Builds a one-sheet Aspose.Cells workbook with "First" in A1 and "Second" in B2, saves it
        ''' as XLSX and returns whether the file exists.
        ''' </summary>
        Private Function CreateXlsxFileAsTemplatesForDocument(ByVal documentFullNameInTempDirectory As String) As Boolean
            Dim tempString As String = Gartania.StringHelperFunctions.String.GetLongText(1000, 10)
            Dim licenseAspose As New Aspose.Cells.License
            Dim licenseFileName As String = "Aspose.Total.lic"
            ' The license file is passed by bare name, so where it is found depends on how
            ' Aspose.Cells resolves relative license paths.
            licenseAspose.SetLicense(licenseFileName)
            Dim doc As New Cells.Workbook
            Dim sheet As Cells.Worksheet = doc.Worksheets.Item(0)
            sheet.Cells.Item(0, 0).PutValue("First")
            sheet.Cells.Item(1, 1).PutValue("Second")
            doc.Save(documentFullNameInTempDirectory, Aspose.Cells.SaveFormat.Xlsx)
            Return System.IO.File.Exists(documentFullNameInTempDirectory)
        End Function

        ''' <summary>
        ''' Produces the large upload template as a plain text file of 2,002,000 characters and
        ''' verifies its size. Stale NotExistsFile and SizeOfFileNotEnought entries from the earlier
        ''' checks are cleared, so a successful creation leaves only errors that still apply.
        ''' </summary>
        Private Function CreateHugeDocxFileAsTemplatesForDocument(ByVal documentFullNameInTempDirectory As String, ByRef iCounter As Integer, ByRef documentSize As Long, Optional ByRef listOfErrors As Dictionary(Of RunTestInfoList.ErrorType, String) = Nothing) As Boolean
            If listOfErrors Is Nothing Then
                listOfErrors = New Dictionary(Of RunTestInfoList.ErrorType, String)
            End If

            If listOfErrors.ContainsKey(ErrorType.NotExistsFile) Then
                listOfErrors.Remove(ErrorType.NotExistsFile)
            End If

            If String.IsNullOrEmpty(documentFullNameInTempDirectory) Then
                RunTestInfoList.AddErrorDescription(listOfErrors, ErrorType.EmptyPathToFile, "Target file path cannot be empty")
                Return False
            End If

            Try
                ' File.WriteAllText writes UTF-8 without a byte order mark, and 'a' is one byte,
                ' so the file is 2,002,000 bytes: 2,000 above the 2,000,000-byte minimum. The
                ' content is plain text despite the .docx name.
                Dim targetContent As String = New String("a"c, 2002000)
                System.IO.File.WriteAllText(documentFullNameInTempDirectory, targetContent)
            Catch ex As Exception
                ' A write failure is recorded, not thrown. The existence check below then decides
                ' the result.
                RunTestInfoList.AddErrorDescription(listOfErrors, ErrorType.UnexptectedException, ex.Message)
            End Try
            If listOfErrors.ContainsKey(ErrorType.NotExistsFile) Then
                listOfErrors.Remove(ErrorType.NotExistsFile)
            End If
            If listOfErrors.ContainsKey(ErrorType.SizeOfFileNotEnought) Then
                listOfErrors.Remove(ErrorType.SizeOfFileNotEnought)
            End If
            Dim result As Boolean = System.IO.File.Exists(documentFullNameInTempDirectory)
            If result Then
                result = Me.CheckFileSizeForCreateHugeDocuments(documentFullNameInTempDirectory, documentSize, listOfErrors)
            End If
            Return result
        End Function

#Region "CreateAndSaveHugeBmpFile"
        ''' <summary>
        ''' Tiles the small image countGor times across and countVer times down on a white
        ''' background. A 32×32 tile with 50×50 gives a 1600×1600 bitmap.
        ''' </summary>
        <Obsolete("This method isn't used. Don't delete it while (2012.04.04)", False)>
        Private Function CreateBigBitmapByJoinSmall(ByVal smallImage As Bitmap, ByVal countGor As Integer, ByVal countVer As Integer) As Bitmap
            If smallImage Is Nothing Then Return Nothing
            '   New Bitmap
            Dim newBmp As Bitmap = New Bitmap(smallImage.Width * countGor, smallImage.Height * countVer)
            Dim g As Graphics = Graphics.FromImage(newBmp)

            '   Fill Bitmap
            Dim formatRect As New Rectangle(0, 0, smallImage.Width * countGor, smallImage.Height * countVer)
            Dim oRegionBottom As New Region(formatRect)
            Dim mySolidBrush As New System.Drawing.SolidBrush(Color.White)
            g.FillRegion(mySolidBrush, oRegionBottom)

            '   Draw Image
            For i As Integer = 0 To countGor - 1
                For jC As Integer = 0 To countVer - 1
                    g.DrawImage(smallImage, New Point(smallImage.Width * i, smallImage.Height * jC))
                Next
            Next
            g.Dispose()
            g = Nothing

            Return newBmp
        End Function

        <Obsolete("This method isn't used. Don't delete it while (2012.04.04)", False)>
        Private Sub CreateAndSaveHugeBmpFile(ByVal testType As PerfomanceTestResult.TestType)
            Dim sourceDirectory As String = String.Empty
            Dim targetFileName As String = String.Empty

            If Not Copy_FilesGetSourceAndTargetDirectories(sourceDirectory, targetFileName, testType, False) Then Return

            Dim smallBitmap As System.Drawing.Bitmap
            Dim lackBitmap As System.Drawing.Bitmap

            If Not My.Application.CheckCreateDirectory(sourceDirectory) Then Return

            smallBitmap = Images.GetBitmap(Fundamentals.Enums.Images.Document, Fundamentals.Enums.ImageResolution.Small)
            lackBitmap = Images.GetBitmap(Fundamentals.Enums.Images.TypeBitmap, Fundamentals.Enums.ImageResolution.Large)

            Dim big24Bitmap As System.Drawing.Bitmap = CreateBigBitmapByJoinSmall(lackBitmap, 50, 50)

            If big24Bitmap Is Nothing Then
                Return
            End If
            Dim bitmapFullName As String = System.IO.Path.Combine(sourceDirectory, "HugeBmp.")
            big24Bitmap.Save(bitmapFullName + "bmp", System.Drawing.Imaging.ImageFormat.Bmp)
        End Sub
#End Region

        ''' <summary>
        ''' Maps a test type to its directories. CopyHD_HDRO copies from temp into the read-only
        ''' subfolder, and CopyHDRO_HD copies back the other way. The document store tests and the
        ''' upload tests have no local target. Other types add NotImplementedCase and return False.
        ''' With checkAndTargetDirectory True the target must also be non-empty and exist.
        ''' </summary>
        Private Function Copy_FilesGetSourceAndTargetDirectories(ByRef sourceDirectory As String, ByRef targetDirectory As String, ByVal testType As PerfomanceTestResult.TestType, ByVal checkAndTargetDirectory As Boolean, Optional ByRef listOfErrors As Dictionary(Of RunTestInfoList.ErrorType, String) = Nothing) As Boolean
            If listOfErrors Is Nothing Then
                listOfErrors = New Dictionary(Of RunTestInfoList.ErrorType, String)
            End If

            Select Case testType
                Case PerfomanceTestResult.TestType.CopyHD_HDRO
                    sourceDirectory = Fundamentals.Functions.IO.Path.GartaNiaTemp
                    If Not Copy_CheckCreateGuidDirectoryInHomeDirReadOnly(targetDirectory, listOfErrors) Then Return False
                Case PerfomanceTestResult.TestType.CopyHDRO_HD
                    If Not Copy_CheckCreateGuidDirectoryInHomeDirReadOnly(sourceDirectory, listOfErrors) Then Return False
                    targetDirectory = Fundamentals.Functions.IO.Path.GartaNiaTemp
                Case PerfomanceTestResult.TestType.CopyHD_DS, PerfomanceTestResult.TestType.CopyHDRO_DS
                    If Not Copy_CheckCreateGuidDirectoryInHomeDirReadOnly(sourceDirectory, listOfErrors) Then Return False
                    targetDirectory = String.Empty
                Case PerfomanceTestResult.TestType.DSHDUploadLotsDoc, PerfomanceTestResult.TestType.DSHDUploadHugeDoc
                    sourceDirectory = Fundamentals.Functions.IO.Path.GartaNiaTemp
                    targetDirectory = String.Empty
                Case Else
                    RunTestInfoList.AddErrorDescription(listOfErrors, ErrorType.NotImplementedCase, String.Format("Debug exception: Copy_FilesGetSourceAndTargetDirectories not implemented case for TestType {0}", testType.ToString))
                    Return False
            End Select
            ' The source directory always has to be set and exist. The target is checked only on
            ' request, because several types legitimately have none.
            If String.IsNullOrEmpty(sourceDirectory) Then
                RunTestInfoList.AddErrorDescription(listOfErrors, ErrorType.EmptyPathToDirectory, "Path to source directory cannot be empty")
                Return False

            ElseIf (checkAndTargetDirectory And String.IsNullOrEmpty(targetDirectory)) Then
                RunTestInfoList.AddErrorDescription(listOfErrors, ErrorType.EmptyPathToDirectory, "Path to target directory cannot be empty")
                Return False

            ElseIf Not System.IO.Directory.Exists(sourceDirectory) Then
                RunTestInfoList.AddErrorDescription(listOfErrors, ErrorType.NotExistsDirectory, String.Format("Not exists source directory '{0}'", sourceDirectory))
                Return False

            ElseIf checkAndTargetDirectory And Not System.IO.Directory.Exists(targetDirectory) Then
                RunTestInfoList.AddErrorDescription(listOfErrors, ErrorType.NotExistsDirectory, String.Format("Not exists target directory '{0}'", targetDirectory))
                Return False

            End If

            Return True
        End Function
        ''' <summary>
        ''' Returns, through guidDirectory, a fixed subfolder of the current user's GartaNiaReadOnly
        ''' directory and creates it if needed. The read-only root itself must already exist; it is
        ''' never created here.
        ''' </summary>
        Private Function Copy_CheckCreateGuidDirectoryInHomeDirReadOnly(ByRef guidDirectory As String, Optional ByRef listOfErrors As Dictionary(Of RunTestInfoList.ErrorType, String) = Nothing) As Boolean
            If listOfErrors Is Nothing Then
                listOfErrors = New Dictionary(Of RunTestInfoList.ErrorType, String)
            End If

            guidDirectory = Fundamentals.Functions.IO.Path.GartaNiaReadOnly(MyApplication.Provider.CurrentUser)

            If String.IsNullOrEmpty(guidDirectory) Then
                RunTestInfoList.AddErrorDescription(listOfErrors, ErrorType.EmptyPathToDirectory, "GartaNiaReadOnly directory cannot be empty")
                Return False
            ElseIf Not System.IO.Directory.Exists(guidDirectory) Then
                RunTestInfoList.AddErrorDescription(listOfErrors, ErrorType.NotExistsDirectory, String.Format("Not exists GartaNiaReadOnly directory '{0}'", guidDirectory))
                Return False
            End If
            ' The subfolder name is a fixed constant, so every run and every test type shares the
            ' same folder.
            guidDirectory = System.IO.Path.Combine(guidDirectory, "06ede0ee-82d4-4f7f-817b-4c0a645807da")
            If Not String.IsNullOrEmpty(guidDirectory) AndAlso Not System.IO.Directory.Exists(guidDirectory) Then
                Try
                    System.IO.Directory.CreateDirectory(guidDirectory)
                Catch ex As System.Exception
                    RunTestInfoList.AddErrorDescription(listOfErrors, ErrorType.UnexptectedException, ex.Message)
                    Return False
                End Try
            End If
            Return System.IO.Directory.Exists(guidDirectory)
        End Function
        ''' <summary>
        ''' Parses a server job answer shaped as resultOfStoreValidate/resultOfValidate, with
        ''' optional result, duration and pcName attributes and any number of errorEntry elements.
        ''' Example: a resultOfValidate with result="true" duration="850" returns True and sets
        ''' duration to 850. An empty answer returns False and leaves every ByRef argument
        ''' untouched.
        ''' </summary>
        Friend Shared Function Copy_ValidateByErrorString(ByVal responceString As String, ByRef listOfErrors As Dictionary(Of RunTestInfoList.ErrorType, String), ByRef duration As Integer, ByRef pcName As String) As Boolean
            Dim result As Boolean = False

            If Not String.IsNullOrEmpty(responceString) Then
                If listOfErrors Is Nothing Then
                    listOfErrors = New Dictionary(Of RunTestInfoList.ErrorType, String)
                End If

                Try
                    Dim xmlDoc As New System.Xml.XmlDocument
                    xmlDoc.InnerXml = responceString
                    Dim resultOfValidate As System.Xml.XmlElement = TryCast(xmlDoc.SelectSingleNode("//resultOfStoreValidate/resultOfValidate"), System.Xml.XmlElement)
                    If Not resultOfValidate Is Nothing AndAlso resultOfValidate.HasAttribute("result") Then
                        ' CBool accepts "true" or "false" in any letter case. Any other value
                        ' throws, and the catch below returns False.
                        result = CBool(resultOfValidate.GetAttribute("result"))
                    End If
                    If Not resultOfValidate Is Nothing AndAlso resultOfValidate.HasAttribute("duration") Then
                        duration = CInt(resultOfValidate.GetAttribute("duration"))
                    End If
                    If Not resultOfValidate Is Nothing AndAlso resultOfValidate.HasAttribute("pcName") Then
                        pcName = resultOfValidate.GetAttribute("pcName")
                    End If
                    ' Every errorEntry is stored under the same NoSelectedTests key, and
                    ' AddErrorDescription overwrites, so only the last entry's errorMsg survives.
                    Dim xmlNodeListErrors As System.Xml.XmlNodeList = xmlDoc.GetElementsByTagName("errorEntry")
                    If Not xmlNodeListErrors Is Nothing Then
                        For Each xmlElementEntry As System.Xml.XmlElement In xmlNodeListErrors
                            RunTestInfoList.AddErrorDescription(listOfErrors, ErrorType.NoSelectedTests, xmlElementEntry.Attributes("errorMsg").Value)
                        Next
                    End If

                Catch ex As Exception
                    ' On a parse failure the whole raw answer is kept as the error text, and
                    ' result stays as far as parsing got before the exception.
                    RunTestInfoList.AddErrorDescription(listOfErrors, ErrorType.UnexptectedException, responceString)
                End Try
            End If

            Return result
        End Function
        ''' <summary>
        ''' Keeps at most one message per error type, the latest. Empty descriptions are ignored,
        ''' and a Nothing list is created so callers can pass Nothing.
        ''' </summary>
        Friend Shared Sub AddErrorDescription(ByRef errorList As Dictionary(Of RunTestInfoList.ErrorType, String), ByVal currentErrorType As RunTestInfoList.ErrorType, ByVal errorDescription As String)
            If String.IsNullOrEmpty(errorDescription) Then Return
            If errorList Is Nothing Then errorList = New Dictionary(Of RunTestInfoList.ErrorType, String)
            If errorList.ContainsKey(currentErrorType) Then
                errorList.Item(currentErrorType) = errorDescription
                Return
            End If
            errorList.Add(currentErrorType, errorDescription)
        End Sub

        ''' <summary>
        ''' NoSelectedTests and UnableToLoadDocumentStore share the value 8. They compare equal and
        ''' occupy the same dictionary key.
        ''' </summary>
        Friend Enum ErrorType As Integer
            UnexptectedException = 0
            EmptyPathToDirectory = 1
            NotExistsDirectory = 2
            EmptyPathToFile = 3
            NotExistsFile = 4
            SizeOfFileNotEnought = 5
            NotImplementedCase = 6
            NoSelectedNodeForUploadDocuments = 7
            NoSelectedTests = 8
            UnableToLoadDocumentStore = 8
        End Enum

#Region "Copy_BetweenHomeDirectoryDocumentStore"
        ''' <summary>
        ''' Copies the three standard templates repeatedly between the temp directory and the
        ''' read-only subfolder, timing the whole batch. Each copy gets a GUID-suffixed name, and
        ''' those copies are deleted from the target afterwards.
        ''' </summary>
        Private Function Copy_BetweenClientHomeDirectory(ByVal testType As PerfomanceTestResult.TestType) As PerfomanceTestResult
            Dim resultTest As PerfomanceTestResult = PerfomanceTestResult.Create(MyApplication.Provider.Clone)
            With resultTest
                .UserId = MyApplication.Provider.UserId
                .UserName = UserInformation.LoadById(MyApplication.Provider.Clone, MyApplication.Provider.UserId).DisplayName
                .TestDate = Date.Now
                .PCName = System.Environment.MachineName
                .TypeOfTest = testType
            End With

            Dim targetFolder As String = String.Empty
            Dim sourceFolder As String = String.Empty
            ' Passing True requires the target directory to exist, which for CopyHD_HDRO means the
            ' read-only subfolder has been created.
            Dim itemIsOk As Boolean = Copy_FilesGetSourceAndTargetDirectories(sourceFolder, targetFolder, testType, True)
            If Not itemIsOk Then
                resultTest.TestResultType = PerfomanceTestResult.TypeTestResult.Failed
                Return resultTest
            Else
                If Not Me.CheckCreateFilesAsTemplatesForDocuments(testType) Then
                    resultTest.TestResultType = PerfomanceTestResult.TypeTestResult.Failed
                    Return resultTest
                End If
            End If

            Dim docxFileNameSource As String = System.IO.Path.Combine(sourceFolder, "PerfomanceEvaluation.docx")
            Dim xlsxFileNameSource As String = System.IO.Path.Combine(sourceFolder, "PerfomanceEvaluation.xlsx")
            Dim pdfFileNameSource As String = System.IO.Path.Combine(sourceFolder, "PerfomanceEvaluation.pdf")

            Dim listFileNameSource() As String = New String() {docxFileNameSource, xlsxFileNameSource, pdfFileNameSource}
            Dim timeStart As Date = Date.Now

            ' CopyHD_HDRO runs 50 rounds of the three files (150 copies) and CopyHDRO_HD runs 200
            ' rounds (600 copies). Any other type leaves the count at 0, so no copy is made.
            Dim countIterations As Integer
            Select Case testType
                Case PerfomanceTestResult.TestType.CopyHD_HDRO
                    '   Client.HomeDirectory To Client.HomeDirectory.ReadOnly
                    countIterations = 50
                Case PerfomanceTestResult.TestType.CopyHDRO_HD
                    '   Client.HomeDirectory.ReadOnly To Client.HomeDirectory
                    countIterations = 200
            End Select

            For j As Integer = 0 To (countIterations - 1)
                For Each sourceDocuemntPath As String In listFileNameSource
                    Try
                        ' A fresh GUID in every name means no copy overwrites an earlier one, and
                        ' ClearDirectoryFromPerfomanceEvaluationFiles can find all of them.
                        Dim targetFileName As String = GetTargetFileNameWithGuid(sourceDocuemntPath)
                        Dim targetPathString As String = System.IO.Path.Combine(targetFolder, targetFileName)
                        System.IO.File.Copy(sourceDocuemntPath, targetPathString)
                    Catch ex As Exception
                        Dim exMain As New Exception("Exception in method Copy_BetweenClientHomeDirectory", ex)
                        Log.LogException.LogFromClient(MyApplication.Provider.Clone, exMain, True)
                        resultTest.TestResultType = PerfomanceTestResult.TypeTestResult.Failed
                        ' Exit For leaves only the inner loop over files, so later rounds still
                        ' copy. The Failed mark persists.
                        Exit For
                    End Try
                Next
            Next

            Dim durationValidateOnSharedServer As New System.TimeSpan
            durationValidateOnSharedServer = Date.Now.Subtract(timeStart)
            resultTest.Duration = CInt(durationValidateOnSharedServer.TotalMilliseconds)

            If resultTest.TestResultType = PerfomanceTestResult.TypeTestResult.UnknowResult Then
                resultTest.TestResultType = PerfomanceTestResult.TypeTestResult.Successful
                resultTest.Duration = CInt(durationValidateOnSharedServer.TotalMilliseconds)
            End If

            ' Only the GUID-suffixed copies are removed; the templates in the same directory match
            ' no GUID and stay.
            Me.ClearDirectoryFromPerfomanceEvaluationFiles(targetFolder)

            Return resultTest
        End Function

        ''' <summary>
        ''' Asks the server to run the HD_DS and DS_HD copy jobs for the default document store and
        ''' builds the result from the server's answers. Duration and PC name come from the server
        ''' reply, not from a local stopwatch.
        ''' </summary>
        Private Function Copy_BetweenHomeDirectoryDocumentStore(ByVal testType As PerfomanceTestResult.TestType) As PerfomanceTestResult
            Dim resultTest As PerfomanceTestResult = PerfomanceTestResult.Create(MyApplication.Provider.Clone)
            With resultTest
                .UserId = MyApplication.Provider.UserId
                .UserName = UserInformation.LoadById(MyApplication.Provider.Clone, MyApplication.Provider.UserId).DisplayName
                .TestDate = Date.Now
                ' Left empty so the server-reported pcName can fill it below, with the local
                ' machine name as the fallback.
                .PCName = String.Empty
                .TypeOfTest = testType
            End With

            Select Case testType
                Case PerfomanceTestResult.TestType.CopyHD_DS
                    If Not Me.CheckCreateFilesAsTemplatesForDocuments(testType) Then
                        resultTest.TestResultType = PerfomanceTestResult.TypeTestResult.Failed
                        Return resultTest
                    End If
                Case PerfomanceTestResult.TestType.CopyHDRO_DS
                    ' The read-only variant first has the server validate the setup with the
                    ' HD_DS_Validate job and fails unless everything is valid.
                    If Me.Copy_CheckHDToDS(testType, Nothing) <> ResultOfValidate.AllValid Then
                        resultTest.TestResultType = PerfomanceTestResult.TypeTestResult.Failed
                        Return resultTest
                    End If
            End Select
            If Me.Copy_GetDocumentStore Is Nothing Then
                resultTest.TestResultType = PerfomanceTestResult.TypeTestResult.Failed
                Return resultTest
            End If
            Dim wsRequest As New Fundamentals.Model.Providers.WebService.Provider.Request

            ' Both jobs go in one batch with the same parameter set: store id, user id and the
            ' test type as an Integer.
            Dim jobs As New GartaNiaObjectList(Of Job)
            jobs.Add(Job.HD_DS)
            jobs.Add(Job.DS_HD)

            Dim wsParameters As New Parameters
            wsParameters.Add("documentStoreId", Copy_GetDocumentStore.Id)
            wsParameters.Add("userId", MyApplication.Provider.UserId)
            wsParameters.Add("testType", CInt(testType))
            wsRequest.BatchParameters.Add(Job.HD_DS, wsParameters)
            wsRequest.BatchParameters.Add(Job.DS_HD, wsParameters)

            ' Sent through the shared provider, not a clone of the logged-in user's provider.
            Dim wsResponce As Response = DirectCast(Fundamentals.Model.Settings.SharedProvider, Fundamentals.Model.Providers.WebService.Provider).ExecuteBatch(jobs, wsRequest)

            Dim validateIsOk As Boolean = False
            ' -1 marks a duration never reported. A reply without one fails the test even when
            ' validation passed.
            Const totalKey As Integer = -1

            Dim duration As Integer = -1
            Dim listOfErrors As New Dictionary(Of RunTestInfoList.ErrorType, String)
            Dim pcName As String = String.Empty
            If Not wsResponce Is Nothing Then
                Dim jobResult As String = wsResponce.GetResponsePart(Job.HD_DS, 0)
                If Not String.IsNullOrEmpty(jobResult) Then
                    ' Errors from the HD_DS answer are discarded, since Nothing is passed as the
                    ' error list.
                    validateIsOk = RunTestInfoList.Copy_ValidateByErrorString(jobResult, Nothing, duration, pcName)
                End If
                Dim jobResultDSHD As String = wsResponce.GetResponsePart(Job.DS_HD, 0)
                If Not String.IsNullOrEmpty(jobResult) Then
                    ' The DS_HD answer must validate too. If it carries a duration or pcName,
                    ' those replace the values from the first answer.
                    validateIsOk = validateIsOk And RunTestInfoList.Copy_ValidateByErrorString(jobResultDSHD, listOfErrors, duration, pcName)
                End If
            End If
            If String.IsNullOrEmpty(resultTest.PCName) Then
                If Not String.IsNullOrEmpty(pcName) Then
                    resultTest.PCName = pcName
                Else
                    resultTest.PCName = System.Environment.MachineName
                End If
            End If

            ' Or evaluates both sides; either an invalid answer or a missing duration fails the
            ' test.
            If Not validateIsOk Or duration = totalKey Then
                resultTest.TestResultType = PerfomanceTestResult.TypeTestResult.Failed
                Return resultTest
            End If

            If resultTest.TestResultType = PerfomanceTestResult.TypeTestResult.UnknowResult Then
                resultTest.TestResultType = PerfomanceTestResult.TypeTestResult.Successful
                resultTest.Duration = duration
            End If
            Return resultTest
        End Function

        ''' <summary>
        ''' Checks that the templates exist and the default document store loads, then runs the
        ''' server validation job. It returns NoFileTemplates, NeedShowErrorsInMsgBox (with reasons
        ''' in listOfErrors) or AllValid.
        ''' </summary>
        Friend Function Copy_CheckHDToDS(ByVal testType As PerfomanceTestResult.TestType, ByRef listOfErrors As Dictionary(Of RunTestInfoList.ErrorType, String)) As ResultOfValidate
            If listOfErrors Is Nothing Then
                listOfErrors = New Dictionary(Of RunTestInfoList.ErrorType, String)
            End If

            If Not Me.CheckCreateFilesAsTemplatesForDocuments(testType, listOfErrors) Then
                Return ResultOfValidate.NoFileTemplates
            End If

            If Me.Copy_GetDocumentStore Is Nothing Then
                ' The missing store is reported under NoSelectedTests, the key it shares with
                ' UnableToLoadDocumentStore.
                RunTestInfoList.AddErrorDescription(listOfErrors, ErrorType.NoSelectedTests, "Unable to load DocumentStore")
                Return ResultOfValidate.NeedShowErrorsInMsgBox
            End If
            Dim wsRequest As New Fundamentals.Model.Providers.WebService.Provider.Request

            Dim jobs As New GartaNiaObjectList(Of Job)
            jobs.Add(Job.HD_DS_Validate)

            Dim wsParameters As New Parameters
            wsParameters.Add("documentStoreId", Copy_GetDocumentStore.Id)
            wsParameters.Add("userId", MyApplication.Provider.UserId)
            wsParameters.Add("testType", CInt(testType))
            wsRequest.BatchParameters.Add(Job.HD_DS_Validate, wsParameters)

            Dim wsResponce As Response = DirectCast(Fundamentals.Model.Settings.SharedProvider, Fundamentals.Model.Providers.WebService.Provider).ExecuteBatch(jobs, wsRequest)

            Dim validateIsOk As Boolean = False
            If Not wsResponce Is Nothing Then
                Dim jobResult As String = wsResponce.GetResponsePart(Job.HD_DS_Validate, 0)
                If Not String.IsNullOrEmpty(jobResult) Then
                    Dim duration As Integer = 0
                    Dim pcName As String = String.Empty
                    validateIsOk = RunTestInfoList.Copy_ValidateByErrorString(jobResult, listOfErrors, duration, pcName)
                End If
            End If
            If Not validateIsOk Then
                Return ResultOfValidate.NeedShowErrorsInMsgBox
            End If
            Return ResultOfValidate.AllValid
        End Function

        ''' <summary>
        ''' Loads the default document store on first use and caches it for this list.
        ''' </summary>
        Private ReadOnly Property Copy_GetDocumentStore() As DocumentStore
            Get
                ' A Static local in an instance property is kept per instance, so a load that
                ' returned Nothing is not retried on the same list.
                Static isFinishDataLoad As Boolean = False
                If Me._Copy_GetDocumentStore Is Nothing And Not isFinishDataLoad Then
                    Me._Copy_GetDocumentStore = DocumentStore.LoadById(My.MyApplication.Provider.Clone, DocumentStore.GetDefault(MyApplication.Provider.Clone).Id)
                    isFinishDataLoad = True
                End If
                Return Me._Copy_GetDocumentStore
            End Get
        End Property
        Private _Copy_GetDocumentStore As DocumentStore
#End Region

        ''' <summary>
        ''' Deletes files in the directory whose name, without extension, is "PerfomanceEvaluation_"
        ''' followed by a GUID. All errors are swallowed, so a locked file or a missing directory
        ''' leaves files in place without failing the test.
        ''' </summary>
        Private Sub ClearDirectoryFromPerfomanceEvaluationFiles(ByVal directoryPath As String)
            Static countCall As Integer = 0
            Try
                countCall = countCall + 1
                If String.IsNullOrEmpty(directoryPath) OrElse Not System.IO.Directory.Exists(directoryPath) Then Return
                Dim fileNames As String() = System.IO.Directory.GetFiles(directoryPath)
                If fileNames Is Nothing OrElse fileNames.Count = 0 Then Return
                For Each fullFileName As String In fileNames
                    Dim shortFileName As String = System.IO.Path.GetFileNameWithoutExtension(fullFileName)
                    If Me.IsPathLikePerfomanceEvaluationAndGuid(shortFileName) Then
                        Try
                            System.IO.File.Delete(fullFileName)
                        Catch ex As Exception

                        End Try
                    End If
                Next
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' "PerfomanceEvaluation_" plus a GUID matches, while the templates "PerfomanceEvaluation"
        ''' and "PerfomanceEvaluationHuge" do not. The test is ordinal and case-sensitive on the
        ''' prefix.
        ''' </summary>
        Private Function IsPathLikePerfomanceEvaluationAndGuid(ByVal fileOrDirectoryName As String) As Boolean
            If String.IsNullOrEmpty(fileOrDirectoryName) Then Return False
            If Not fileOrDirectoryName.StartsWith(PerfomanceEvaluationText) Then Return False
            If Not Gartania.StringHelperFunctions.String.IsGuid(fileOrDirectoryName.Substring(PerfomanceEvaluationText.Length)) Then Return False
            Return True
        End Function
        ''' <summary>
        ''' Prefix shared by GetTargetFileNameWithGuid output and the cleanup match; the underscore
        ''' separates it from the GUID.
        ''' </summary>
        Private Const PerfomanceEvaluationText As String = "PerfomanceEvaluation" & "_"

        ''' <summary>
        ''' "…\PerfomanceEvaluation.xlsx" becomes "PerfomanceEvaluation_" plus a new GUID plus
        ''' ".xlsx", which is the exact shape that IsPathLikePerfomanceEvaluationAndGuid later
        ''' accepts.
        ''' </summary>
        Private Function GetTargetFileNameWithGuid(ByVal sourceFilePath As String) As String
            Return System.IO.Path.GetFileNameWithoutExtension(sourceFilePath) & "_" & System.Guid.NewGuid.ToString & System.IO.Path.GetExtension(sourceFilePath)
        End Function
    End Class
End Namespace
