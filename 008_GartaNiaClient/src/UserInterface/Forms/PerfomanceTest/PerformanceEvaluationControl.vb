' Shows a grid of performance tests bound to a RunTestInfoList, checks the user's choice of tests
' before a run, shows progress while the run goes on, and sends the finished results to the
' license service. Load creates the list, subscribes to its status and completion events, and
' calls RefreshTestInfo to bind it. BeforeRunTest commits the tick boxes and runs ValidateAll,
' which may open a task dialog and a location picker to choose a target node for upload tests,
' then disables the grid. Each progress report from the list updates one row. When the list
' reports that every test has completed, AfterRunTest sends the unsent results, re-enables the
' grid and reloads the statistics. Only then does the control raise its own completion event.
Imports System.Text
Imports GartaNia.Fundamentals.enums
Imports GartaNia.Fundamentals.Utility.StringConvertors

Imports GartaNia.Fundamentals.Model.PerfomanceTest
Imports GartaNia.Fundamentals.Model
Imports GartaNia.UserInterface.Forms.MsgBoxForm
Imports TestType = GartaNia.Fundamentals.Model.PerfomanceTest.PerfomanceTestResult.TestType
Imports DevComponents.DotNetBar

Namespace UserInterface.Forms.PerfomanceTest
''' <summary>
''' The public surface is RefreshTestInfo, BeforeRunTest, AfterRunTest, OnServerExceptionOccured,
''' ResultOfValidateAll and the two events. The private CurrentResultOfTaskDialog carries dialog
''' state between the validation methods.
''' </summary>
Public Class PerformanceEvaluationControl
    Inherits BaseClasses.GartaNiaBaseControl

#Region "Events"

    ''' <summary>
    ''' Raised after a tick box click in the run column and after any grid selection change, always
    ''' after the estimated total duration has been recomputed.
    ''' </summary>
    Public Event PerformanceEvaluationGridSelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Raised only after AfterRunTest has returned, passing on the sender and arguments of the
    ''' list's RunAllTestCompleted event.
    ''' </summary>
    Public Event PerformanceEvaluationControlAllTestCompleted(ByVal sender As Object, ByVal e As System.EventArgs)
#End Region '.Events

#Region "Public methods"
#Region "Public properties"
    ''' <summary>
    ''' Handlers for the list's status and completion events are attached in Load only when Load
    ''' creates the list itself. A list assigned before Load is bound as given, without those
    ''' handlers.
    ''' </summary>
    Public WithEvents CurrentRunTestInfoList As RunTestInfoList
#End Region '.Public properties

#Region "Public methods"
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Everything here runs only outside design mode, so the designer never builds a list or loads
    ''' statistics.
    ''' </summary>
    Private Sub PerformanceEvaluationControl_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Not Me.DesignMode Then
            Me.SetLabels()
            ' The list is created once, so a second Load does not attach the handlers a second
            ' time.
            If Me.CurrentRunTestInfoList Is Nothing Then
                Me.CurrentRunTestInfoList = New RunTestInfoList
                AddHandler Me.CurrentRunTestInfoList.CurrentStatusOfRunChanged, AddressOf Me.OnCurrentStatusOfRunChanged
                AddHandler Me.CurrentRunTestInfoList.RunAllTestCompleted, AddressOf OnRunAllTestCompleted
            End If

            ' RefreshTestInfo needs CurrentRunTestInfoList to be set, which the branch above
            ' guarantees.
            Me.RefreshTestInfo()
        End If
    End Sub 'PerformanceEvaluationControl_Load

    ''' <summary>
    ''' Marks the test in progress as failed when a server exception is reported while its status is
    ''' started, interim finish or finished. Any other status is left as it is, and nothing happens
    ''' when there is no list or no progress record.
    ''' </summary>
    Public Sub OnServerExceptionOccured(sender As Object, e As Fundamentals.Model.Providers.WebService.Provider.ServerExceptionOccuredEventArgs)

        If Me.CurrentRunTestInfoList Is Nothing = False AndAlso Me.CurrentRunTestInfoList.CurrProgressTestsInfo Is Nothing = False Then
            Dim status As StatusOfRun = Me.CurrentRunTestInfoList.CurrProgressTestsInfo.StatusOfRun
            Select Case status
                Case StatusOfRun.CurrentTestStarted, StatusOfRun.InterimFinish, StatusOfRun.CurrentTestFinished
                    Me.CurrentRunTestInfoList.CurrProgressTestsInfo.StatusOfRun = StatusOfRun.CurrentTestFaileded
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Overwrites the header texts of six designed columns each time Load runs outside the
    ''' designer.
    ''' </summary>
    Private Sub SetLabels()
        Me.RunCheckBoxColumn.HeaderText = "Run"
        Me.TestTypeNameTextBoxColumn.HeaderText = "Type of test"
        Me.PreviouseTestsCountRuns.HeaderText = "Count of previsious runs"
        Me.PreviouseResultTextBoxColumn.HeaderText = "Average results"
        Me.CurrentResultTextBoxColumn.HeaderText = "Current results"
        Me.LastDurationTextBoxColumn.HeaderText = "Last result"

    End Sub 'SetLabels

    ''' <summary>
    ''' Rows are cleared, progress is reset and statistics are reloaded before the list is bound
    ''' through the binding source. AutoGenerateColumns is False, so only the designed columns
    ''' appear. CurrentRunTestInfoList must not be Nothing.
    ''' </summary>
    Public Sub RefreshTestInfo()
        Me.PerformanceEvaluationGrid.AutoGenerateColumns = False
        Me.PerformanceEvaluationGrid.Rows.Clear()
        Me.CurrentRunTestInfoList.ResetProgressInfo()
        Me.CurrentRunTestInfoList.UpdateListByStatistics()
        Me.RunTestInfoListBindingSource.DataSource = Me.CurrentRunTestInfoList
        Me.PerformanceEvaluationGrid.DataSource = Me.RunTestInfoListBindingSource
    End Sub

    ''' <summary>
    ''' Progress handler for the list. Reports with test type NONE are ignored. The lock on Me keeps
    ''' a row update from running at the same time as BeforeRunTest or AfterRunTest.
    ''' </summary>
    Private Sub OnCurrentStatusOfRunChanged(sender As Object, e As ProgressTestsInfo)
        If e.TestType <> PerfomanceTestResult.TestType.NONE Then
            Try

                SyncLock Me
                    Dim currRecIndex As Integer = -1

                    Dim indexTestRowSelection As Integer =
                            Me.PerformanceEvaluationGrid.Columns("RunCheckBoxColumn").Index

                    Dim indexTestRowType As Integer =
                            Me.PerformanceEvaluationGrid.Columns("TestTypeTextBoxColumn").Index
                    Dim max As Integer = Me.PerformanceEvaluationGrid.Rows.Count
                    ' The row is found by matching the TestTypeTextBoxColumn cell against the
                    ' numeric enum value as text. For example, a test type whose value is 3 is
                    ' looked up as "3". A negative index means no row matched, and nothing is
                    ' written.
                    currRecIndex = CommonFunctions.GridFindRowIndex(Me.PerformanceEvaluationGrid, indexTestRowType, CInt(e.TestType).ToString)
                    ' A report above zero percent takes this branch. It sets the failure text
                    ' when the status is failed and clears it otherwise. A report at zero percent
                    ' sets the failure text only when the status is failed.
                    If currRecIndex > -1 AndAlso e.PersentOfComplete > 0 Then
                        Try
                            ' Duration and percentage are written straight into the cells.
                            ' RefreshEdit then makes the grid show the new values.
                            Me.PerformanceEvaluationGrid.Rows(currRecIndex).Cells("CurrentResultTextBoxColumn").Value =
                            e.DurationOfRun
                            Me.PerformanceEvaluationGrid.Rows(currRecIndex).Cells("PersentOfCompleteTextBoxColumn").Value = e.PersentOfComplete
                            Me.PerformanceEvaluationGrid.Rows(currRecIndex).Cells("TestTypeNameTextBoxColumn").ErrorText =
                                If(e.StatusOfRun = StatusOfRun.CurrentTestFaileded, "Unsuccess run test", String.Empty)
                            Me.PerformanceEvaluationGrid.RefreshEdit()
                        Catch ex As Exception

                        End Try
                        ' Only the updated row stays selected, so the selection follows the
                        ' running test. This raises SelectionChanged, which recomputes the
                        ' estimate.
                        For Each row As DataGridViewRow In Me.PerformanceEvaluationGrid.Rows
                            row.Selected = ((row.Index = currRecIndex))
                        Next
                    ElseIf currRecIndex > -1 AndAlso e.StatusOfRun = StatusOfRun.CurrentTestFaileded Then
                        Me.PerformanceEvaluationGrid.Rows(currRecIndex).Cells("TestTypeNameTextBoxColumn").ErrorText =
                            "Unsuccess run test"
                    End If
                End SyncLock
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' AfterRunTest runs first, so results are sent and the grid is re-enabled before outside
    ''' listeners hear that the run completed.
    ''' </summary>
    Private Sub OnRunAllTestCompleted(sender As Object, e As EventArgs)
        Me.AfterRunTest()
        RaiseEvent PerformanceEvaluationControlAllTestCompleted(sender, e)
    End Sub
    ''' <summary>
    ''' Callers read ResultOfValidateAll after this returns. The grid is disabled only when that
    ''' value is AllValid.
    ''' </summary>
    Public Sub BeforeRunTest()
        SyncLock Me

            ' Resetting to NONE makes the first missing-node check in this validation open the
            ' location picker directly, without the task dialog.
            Me.CurrentResultOfTaskDialog = Jobs.NONE
            ' Both EndEdit calls commit a pending tick box edit to the cell and to the bound item
            ' before ValidateAll reads them.
            Me.PerformanceEvaluationGrid.EndEdit()
            Me.RunTestInfoListBindingSource.EndEdit()
            Dim listOfErrors As Dictionary(Of RunTestInfoList.ErrorType, String) =
                New Dictionary(Of RunTestInfoList.ErrorType, String)
            Me.ResultOfValidateAll = Me.ValidateAll(listOfErrors)
            If Me.ResultOfValidateAll = ResultOfValidate.AllValid Then
                Me.CurrentRunTestInfoList.ResetProgressInfo()
                Me.PerformanceEvaluationGrid.EndEdit()
                Me.RunTestInfoListBindingSource.EndEdit()
                ' Disabling the grid freezes the ticked tests for the length of the run.
                ' AfterRunTest enables it again.
                Me.PerformanceEvaluationGrid.Enabled = False
            Else
                ' The message box is shown only when the NeedShowErrorsInMsgBox flag is set. For
                ' example, NoFileTemplates Or NeedShowErrorsInMsgBox shows the errors, but
                ' NoSelectedItems alone shows nothing.
                If (Me.ResultOfValidateAll And ResultOfValidate.NeedShowErrorsInMsgBox) = ResultOfValidate.NeedShowErrorsInMsgBox _
                    AndAlso listOfErrors IsNot Nothing AndAlso listOfErrors.Count > 0 Then
                    Dim textError As New StringBuilder
                    For Each builder As String In listOfErrors.Values
                        textError.Append(builder & vbCrLf)
                    Next
                    ' Each message is followed by a line break, so the last one is cut off. For
                    ' example, two messages give "A" CrLf "B" CrLf, which is trimmed to "A" CrLf
                    ' "B".
                    If textError.ToString.EndsWith(vbCrLf) Then
                        textError.Length -= vbCrLf.Length
                    End If
                    MyBase.MsgBox(textError.ToString, MsgBoxStyle.OkOnly, Nothing)
                End If
            End If

        End SyncLock


    End Sub

    ''' <summary>
    ''' Runs when every test has completed. Results are sent before the grid is enabled again, and
    ''' Rows(0) requires the grid to have at least one row.
    ''' </summary>
    Public Sub AfterRunTest()
        SyncLock Me

            Me.SendResultsToTemporaryLicenseService()

            Me.PerformanceEvaluationGrid.Enabled = True

            Me.PerformanceEvaluationGrid.Rows(0).Selected = True
            ' Statistics are reloaded after the send so the grid shows the list's updated values.
            ' Refresh then repaints the grid.
            Me.CurrentRunTestInfoList.UpdateListByStatistics()
            Me.PerformanceEvaluationGrid.Refresh()
        End SyncLock


    End Sub

    ''' <summary>
    ''' Uses a clone of the application provider, which is disposed in Finally on every path. Unsent
    ''' results go to the service as one XML string, together with the licensed customer and
    ''' database name. They are marked as sent only when the service returns a positive value.
    ''' </summary>
    Private Sub SendResultsToTemporaryLicenseService()
        Dim Provider As Fundamentals.Model.Providers.WebService.Provider = Nothing

        Try
            Provider = Common.MyApplication.Provider.Clone()
            If Provider Is Nothing Then
                Exit Sub
            End If

            Dim unsendedResults As Fundamentals.Model.GartaNiaObjectList(Of PerfomanceTestResult)

            ' An empty or missing set ends the method here without calling the service.
            unsendedResults = PerfomanceTestResult.GetUnsended(Provider)
            If unsendedResults Is Nothing OrElse unsendedResults.Count = 0 Then
                Exit Sub
            End If

            Dim listOfResultsInXml As String = unsendedResults.ToXmlString()
            Dim customerName As String = My.Application.License.CustomerName
            Dim dataBaseName As String = My.Application.License.DataBaseName
            If Common.MyApplication.LicenseServiceClient.StorePerfomanceTestResults(listOfResultsInXml, customerName, dataBaseName) > 0 Then
                Dim testIdList As New StringBuilder
                ' Ids are joined with ";" and flushed once the text passes 3500 characters. For
                ' example, if each id plus its separator takes 10 characters, the first flush
                ' happens after 351 ids, at 3510 characters.
                For Each result As PerfomanceTestResult In unsendedResults
                    testIdList.Append(result.TestId.ToString)
                    testIdList.Append(";")
                    If testIdList.Length > 3500 Then
                        PerfomanceTestResult.MarkAsSended(Provider, testIdList.ToString)
                        testIdList = New StringBuilder
                    End If
                Next
                ' Sends whatever ids remain after the last flush.
                If testIdList.Length > 0 Then
                    PerfomanceTestResult.MarkAsSended(Provider, testIdList.ToString)
                End If
            End If


        Catch ex As Exception
            ' Errors are logged through the cloned provider, so nothing is logged when cloning
            ' failed. A SoapException with an Actor logs only the Actor; any other exception logs
            ' its message and stack trace.
            If Provider IsNot Nothing Then
                If TypeOf (ex) Is System.Web.Services.Protocols.SoapException AndAlso
                    String.IsNullOrEmpty(DirectCast(ex, System.Web.Services.Protocols.SoapException).Actor) = False Then

                    Fundamentals.Model.Log.LogException.LogFromClient(Provider, "Error storing PerfomanceTestResults: " & DirectCast(ex, System.Web.Services.Protocols.SoapException).Actor, True)
                Else
                    Fundamentals.Model.Log.LogException.LogFromClient(Provider, "Error storing PerfomanceTestResults: " & ex.Message & vbCrLf & ex.StackTrace, True)
                End If

            End If
        Finally

            If Provider IsNot Nothing Then
                Provider.Dispose()
            End If
            Provider = Nothing
        End Try
    End Sub


    Private Sub StatusBarRefresh()

    End Sub


    ''' <summary>
    ''' Returns True at once when a target node is already set. Otherwise it loops until the dialog
    ''' result ends it or an acceptable node is picked. Unknown or Cancel returns False.
    ''' ContinueWithoutDocumentsTest unticks the upload tests and returns True. ChooseLocation opens
    ''' the picker, and an empty pick loops again.
    ''' </summary>
    Private Function CheckSelectedNode() As Boolean

        If Me.CurrentRunTestInfoList.SelectedNodeToUploadDocument IsNot Nothing Then
            Return True
        End If

        Dim sourceNode As Nodes.NodeBase = Nothing
        Do While sourceNode Is Nothing
            ' On the first pass after BeforeRunTest the value is NONE, so this goes straight to
            ' the picker. Later passes show the task dialog.
            Me.CurrentResultOfTaskDialog = CheckSelectedNodeShowTaskDialog()
            Select Case Me.CurrentResultOfTaskDialog
                Case Jobs.Unknown, Jobs.Cancel
                    Return False
                Case Jobs.ChooseLocation
                    sourceNode =
                        Client.UserInterface.Dialogs.SelectGartaNiaItem.PromptForImportLocation(Nothing,
                                                                                                Client.UserInterface.Dialogs.
                                                                                                    SelectGartaNiaItem.
                                                                                                    LocationDialogMode.Document,
                                                                                                "",
                                                                                                False,
                                                                                                False,
                                                                                                True)
                Case Jobs.ContinueWithoutDocumentsTest
                    Me.UncheckUploadDocumentsTests()

                    Return True
            End Select
            ' A Document node is rejected without a message. A Media folder is rejected with a
            ' message. Both send the loop round again, and this time the task dialog is shown.
            If sourceNode Is Nothing = False Then
                If TypeOf (sourceNode) Is Nodes.Document Then
                    sourceNode = Nothing
                ElseIf TypeOf (sourceNode) Is Nodes.FileFolder AndAlso
                DirectCast(sourceNode, Nodes.FileFolder).FolderType = Fundamentals.Model.FileFolder.FolderTypes.Media Then
                    MyBase.MsgBox("Media folder cannot be the target node for uploading temporary documents",
                                  MsgBoxStyle.Exclamation,
                                  "Information")
                    sourceNode = Nothing
                End If
                ' The node is stored on the list, so later upload rows in the same validation
                ' return True at once.
                Me.CurrentRunTestInfoList.SelectedNodeToUploadDocument = sourceNode
            End If
        Loop
        Return Me.CurrentRunTestInfoList.SelectedNodeToUploadDocument Is Nothing = False
    End Function

    ''' <summary>
    ''' Shared by BeforeRunTest, which resets it, by ValidateAll, which skips node checks after
    ''' Cancel, and by CheckSelectedNode, which sets it from each dialog answer.
    ''' </summary>
    Private Property CurrentResultOfTaskDialog As Jobs = Jobs.NONE

    ''' <summary>
    ''' When the state is NONE, this returns ChooseLocation without showing anything. Otherwise it
    ''' builds a dialog with the choose, optional skip and cancel buttons, each tagged with its Jobs
    ''' name.
    ''' </summary>
    Private Function CheckSelectedNodeShowTaskDialog() As Jobs
        Select Case Me.CurrentResultOfTaskDialog
            Case Jobs.NONE
                Return Jobs.ChooseLocation
            Case Else
        End Select
        Dim listOfDialogButtons As List(Of GartaNiaTaskDialog.DialogButton)

        listOfDialogButtons = New List(Of GartaNiaTaskDialog.DialogButton)

        Dim dialogButtonChooseLocation = New GartaNiaTaskDialog.DialogButton With _
                            {
                             .MainText = "Choose the location",
                             .SubText = "Go back and choose the target node for temporary documents.",
                             .Image = Client.Images.GetBitmap(Fundamentals.enums.Images.Folder)
                            }
        dialogButtonChooseLocation.ExecutionTag = Jobs.ChooseLocation.ToString

        listOfDialogButtons.Add(dialogButtonChooseLocation)


        ' The skip button is offered only if some ticked test is not an upload test, so skipping
        ' the uploads still leaves something to run.
        Dim createImage As Boolean = False
        For Each row As DataGridViewRow In Me.PerformanceEvaluationGrid.Rows
            ' The binding source is indexed by the grid row index, which assumes the rows follow
            ' the list order one to one.
            Dim currRunTestInfo As RunTestInfo = DirectCast(Me.RunTestInfoListBindingSource(row.Index), RunTestInfo)
            If currRunTestInfo.IsSelectedToRun Then
                Select Case currRunTestInfo.TestType
                    Case PerfomanceTestResult.TestType.UploadDocuments,
                         PerfomanceTestResult.TestType.UploadDocumentsAsHTML
                    Case Else
                        createImage = True
                        Exit For
                End Select
            End If
        Next row
        If createImage Then
            Dim dialogButtonSkipDocumentsTest = New GartaNiaTaskDialog.DialogButton With _
                            {
                             .MainText = "Run evaluation tests",
                             .SubText = "Run evaluation tests anyway. " &
                                        "Tests which require the creation of temporary documents will be skipped.",
                             .Image = Client.Images.GetBitmap(Fundamentals.enums.Images.Warning)
                            }
            dialogButtonSkipDocumentsTest.ExecutionTag = Jobs.ContinueWithoutDocumentsTest.ToString
            listOfDialogButtons.Add(dialogButtonSkipDocumentsTest)
        End If
        Dim dialogButtonCancel =
            New GartaNiaTaskDialog.DialogButton With _
                            {
                             .MainText = "Cancel",
                             .SubText = "Return to the main form.",
                             .Image = Client.Images.GetBitmap(Fundamentals.Enums.Images.Cancel)
                            }
        dialogButtonCancel.ExecutionTag = Jobs.Cancel.ToString
        listOfDialogButtons.Add(dialogButtonCancel)

        Dim r As New GartaNiaTaskDialog()
        With r

            .Title = "Options to run selected tests"
            .Header = "Evaluation tests"
            .Text =
                "The destination for temporary documents has not been specified. What would you like to do?"
            .TaskDialogIcon = DevComponents.DotNetBar.eTaskDialogIcon.OpenFolder
            .SetCommandButtons(listOfDialogButtons)
        End With

        Return r.ShowTaskDialogAndReturnResult()
    End Function

    ''' <summary>
    ''' Clears the tick box cell of both upload test types and leaves all other rows as they are.
    ''' Later passes in ValidateAll therefore see those rows as not ticked.
    ''' </summary>
    Private Sub UncheckUploadDocumentsTests()
        Dim indexTestRowSelection As Integer =
                            Me.PerformanceEvaluationGrid.Columns("RunCheckBoxColumn").Index
        For Each row As DataGridViewRow In Me.PerformanceEvaluationGrid.Rows
            Dim checkBoxCell As DataGridViewCell = row.Cells(indexTestRowSelection)
            Dim rowTest As RunTestInfo = DirectCast(Me.RunTestInfoListBindingSource(row.Index), RunTestInfo)
            Select Case rowTest.TestType
                Case PerfomanceTestResult.TestType.UploadDocumentsAsHTML,
                     PerfomanceTestResult.TestType.UploadDocuments
                    checkBoxCell.Value = False
            End Select
        Next row
    End Sub

    ''' <summary>
    ''' Holds the flag set from the last BeforeRunTest. The run may start only when it equals
    ''' AllValid.
    ''' </summary>
    Public Property ResultOfValidateAll As ResultOfValidate
    ''' <summary>
    ''' Works in three passes over the grid: node checks for ticked upload tests, then a check that
    ''' anything is ticked, then template and copy checks. NoSelectedNode and NoSelectedItems do not
    ''' set NeedShowErrorsInMsgBox, so BeforeRunTest shows no box for them.
    ''' </summary>
    Private Function ValidateAll(ByRef listOfErrors As Dictionary(Of RunTestInfoList.ErrorType, String)) As ResultOfValidate
        Dim validateResult As ResultOfValidate = ResultOfValidate.AllValid
        If listOfErrors Is Nothing Then
            listOfErrors = New Dictionary(Of RunTestInfoList.ErrorType, String)
        End If
        Dim indexTestRowSelection As Integer =
                            Me.PerformanceEvaluationGrid.Columns("RunCheckBoxColumn").Index
        For Each row As DataGridViewRow In Me.PerformanceEvaluationGrid.Rows
            Dim checkBoxCell As DataGridViewCell = row.Cells(indexTestRowSelection)
            ' A row counts as ticked when its value is True, or when it is being edited and the
            ' edited value is True. This catches a click that has not been committed yet.
            If CBool(checkBoxCell.Value) = True Or ((checkBoxCell.IsInEditMode AndAlso CBool(checkBoxCell.EditedFormattedValue))) Then
                Dim rowTest As RunTestInfo = DirectCast(Me.RunTestInfoListBindingSource(row.Index), RunTestInfo)
                Select Case rowTest.TestType
                    Case PerfomanceTestResult.TestType.UploadDocumentsAsHTML,
                         PerfomanceTestResult.TestType.UploadDocuments
                        ' After Cancel, later upload rows skip the check, so the user is asked at
                        ' most once. The NoSelectedNode flag from the first row remains set.
                        Select Case Me.CurrentResultOfTaskDialog
                            Case Jobs.Cancel

                            Case Else
                                If Me.CheckSelectedNode() = False Then
                                    validateResult = validateResult Or ResultOfValidate.NoSelectedNode
                                    RunTestInfoList.AddErrorDescription(listOfErrors,
                                                                        RunTestInfoList.ErrorType.
                                                                            NoSelectedNodeForUploadDocuments,
                                                                        "No selected node for upload documents")
                                End If
                        End Select

                End Select
            End If
        Next row

        ' Second pass: the first ticked row ends the search. With no ticked row, NoSelectedItems
        ' is added.
        Dim exists As Boolean = False
        For Each row As DataGridViewRow In Me.PerformanceEvaluationGrid.Rows
            Dim checkBoxCell As DataGridViewCell = row.Cells(indexTestRowSelection)
            If CBool(checkBoxCell.Value) = True Or ((checkBoxCell.IsInEditMode AndAlso CBool(checkBoxCell.EditedFormattedValue))) Then
                exists = True
                Exit For
            End If
        Next row
        If exists = False Then
            validateResult = validateResult Or ResultOfValidate.NoSelectedItems
            RunTestInfoList.AddErrorDescription(listOfErrors,
                                                RunTestInfoList.ErrorType.NoSelectedTests,
                                                "There is any selected test")
        End If
        ' The third pass runs only when nothing failed before, so template and copy checks never
        ' run while the node or the selection is missing.
        If validateResult = ResultOfValidate.AllValid Then
            For Each row As DataGridViewRow In Me.PerformanceEvaluationGrid.Rows
                Dim checkBoxCell As DataGridViewCell = row.Cells(indexTestRowSelection)
                If CBool(checkBoxCell.Value) = True Or ((checkBoxCell.IsInEditMode AndAlso CBool(checkBoxCell.EditedFormattedValue))) Then
                    Dim rowTestInfo As RunTestInfo = _
                        DirectCast(Me.RunTestInfoListBindingSource(row.Index), RunTestInfo)
                    Select Case rowTestInfo.TestType
                        ' Covers every test type whose enum value lies from UploadDocuments up to
                        ' CheckHDToDS, inclusive.
                        Case TestType.UploadDocuments To TestType.CheckHDToDS
                            If Me.CurrentRunTestInfoList.CheckCreateFilesAsTemplatesForDocuments(rowTestInfo.TestType,
                                                                                                 listOfErrors) = False Then
                                ' A template failure also sets NeedShowErrorsInMsgBox, so
                                ' BeforeRunTest shows the collected messages.
                                validateResult = validateResult Or ResultOfValidate.NoFileTemplates _
                                    Or ResultOfValidate.NeedShowErrorsInMsgBox
                            End If
                            ' CheckHDToDS gets an extra copy check. Its flags are ORed into the
                            ' result as returned.
                            If rowTestInfo.TestType = TestType.CheckHDToDS Then
                                Dim resultOfCopyCheck As ResultOfValidate =  _
                                  Me.CurrentRunTestInfoList.Copy_CheckHDToDS(rowTestInfo.TestType,
                                                                            listOfErrors)
                                validateResult = validateResult Or resultOfCopyCheck

                            End If
                    End Select
                End If
            Next
        End If


        Return validateResult
   End Function

    ''' <summary>
    ''' Only clicks on the run column of a data row count; the header row has index -1. EndEdit
    ''' commits the tick at once, so the estimate and listeners see the new value.
    ''' </summary>
    Private Sub PerformanceEvaluationGrid_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) _
        Handles PerformanceEvaluationGrid.CellContentClick
        If e.RowIndex >= 0 AndAlso e.ColumnIndex = Me.RunCheckBoxColumn.Index Then

            Me.PerformanceEvaluationGrid.EndEdit()
            Me.OnPerformanceEvaluationGridSelectionChanged(sender, e)

        End If
    End Sub

    ''' <summary>
    ''' In the average and last-duration columns, a value that is zero or not an Integer is shown as
    ''' blank. For example, 0 shows as empty, while 1500 keeps the default formatting.
    ''' </summary>
    Private Sub PerformanceEvaluationGrid_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) _
        Handles PerformanceEvaluationGrid.CellFormatting
        If e.RowIndex >= 0 Then
            Dim columnName As String = _
                Me.PerformanceEvaluationGrid.Columns(e.ColumnIndex).Name
            If String.IsNullOrEmpty(columnName) = False AndAlso
               (columnName = "PreviouseResultTextBoxColumn" Or columnName = "LastDurationTextBoxColumn") Then

                Dim durationValue As Integer = 0

                If e.Value IsNot Nothing AndAlso TypeOf (e.Value) Is Integer Then
                    durationValue = CInt(e.Value)
                End If

                If durationValue = 0 Then
                    e.Value = String.Empty
                    e.FormattingApplied = True
                End If

            End If
        End If
    End Sub


    ''' <summary>
    ''' Having a handler, even an empty one, stops the grid from showing its default error dialog
    ''' for data errors.
    ''' </summary>
    Private Sub PerformanceEvaluationGrid_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) _
        Handles PerformanceEvaluationGrid.DataError
    End Sub

    ''' <summary>
    ''' Selection changes and tick box clicks both pass through one method, so the estimate is
    ''' recomputed the same way for each.
    ''' </summary>
    Private Sub PerformanceEvaluationGrid_SelectionChanged(sender As Object, e As EventArgs) _
        Handles PerformanceEvaluationGrid.SelectionChanged

        Me.OnPerformanceEvaluationGridSelectionChanged(sender, e)


    End Sub

    Private Sub OnPerformanceEvaluationGridSelectionChanged(sender As Object, e As EventArgs)

        Me.RecalculateEstimateTotalDuration()

        RaiseEvent PerformanceEvaluationGridSelectionChanged(sender, e)
    End Sub

    ''' <summary>
    ''' The progress bar maximum is taken from the list's PreviouseTotalDuration each time the
    ''' selection or a tick changes. The value is converted to Decimal so the division keeps its
    ''' fraction before rounding up.
    ''' </summary>
    Private Sub RecalculateEstimateTotalDuration()

        ' Ceiling is applied after the division by 1000, so any remainder rounds up. For
        ' example, 12345 gives 12.345 and then 13, and 2500 gives 2.5 and then 3.
        Me.CountActiveUsersProgressBarItem.Maximum = CInt(
            Math.Ceiling(CDec(Me.CurrentRunTestInfoList.PreviouseTotalDuration) / CDec(1000)))

        ' Refresh redraws the bar so the new maximum shows at once.
        Me.CountActiveUsersProgressBarItem.Refresh()

    End Sub
#End Region '.Public methods

#End Region '.Public methods

End Class
End Namespace
