' Hosts a performance test control and drives its runs through one shared progress object, whose
' StatusOfRun decides whether the form may close and which toolbar buttons are enabled. The Run
' button builds a progress object with status Run and has the control validate its tests. Only
' when every test is valid does it disable the toolbar and hand the object to the control. The
' control's completion event either restarts the run for the remaining debug cycles or shows a
' summary of results. A select-all check box and the grid's run check box column keep each other
' in sync, guarded by a semaphore field so their two handlers do not re-enter each other.
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.General
Imports GartaNia.Fundamentals
Imports GartaNia.Client.Images
Imports GartaNia.Client.Label
Imports GartaNia.Client.Common
Imports GartaNia.Client.CommonFunctions
Imports DevComponents.DotNetBar
Imports GartaNia.Fundamentals.Model.PerfomanceTest
Imports GartaNia.Fundamentals.Enums

Namespace UserInterface.Forms.PerfomanceTest
Public Class PerformanceEvaluation
    Inherits GartaNiaBaseForm
    Implements IHotKeysDefinable
    Implements IOnErrorOccurForm

    ''' <summary>
    ''' Records which handler is currently updating the selection; SmNothing (-1) means no handler
    ''' holds it.
    ''' </summary>
    Private Enum SemaforeSelectTest
        SmNothing = -1
        SmFromSelectionChanged = 0
        SmFromSelectAllCheckBox = 1
    End Enum

    ''' <summary>
    ''' Starts free, so whichever of the two selection handlers runs first can claim it.
    ''' </summary>
    Private _SemaforeTests As SemaforeSelectTest = SemaforeSelectTest.SmNothing
    ''' <summary>
    ''' Number of runs one debug cycle click performs; OnRunAllTestCompleted counts it down.
    ''' </summary>
    Private Const COUNT_OF_CYCLES = 10
    Private Const DEBUG_CYCLE_RUN_BUTTONITEM_TEXT As String = "CycleRun (only for Ukraine team)"
    ''' <summary>
    ''' Runs still left in a debug cycle; it stays zero for an ordinary run, so completion goes
    ''' straight to the summary.
    ''' </summary>
    Private _NumberOfCycle As Integer = 0

#Region "Initialization"
    ''' <summary>
    ''' The form is registered in the application's open-forms list here, and both FormClosing and
    ''' FormClosed take it off again.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' set icon
        Me.Icon = MyApplication.GetGartaNiaIcon
        'Добавляем форму для закрытия при выходе программы
        MyApplication.GartaNiaOpenForms.Add(Me)
    End Sub

    ''' <summary>
    ''' The temp folder is cleared only while a logged-in user exists. Any failure is logged through
    ''' a cloned provider, which is disposed afterwards, so the shared provider itself is never
    ''' disposed here.
    ''' </summary>
    Private Sub PerformanceEvaluation_FormClosed(sender As Object, e As FormClosedEventArgs) _
        Handles Me.FormClosed
        'В любом случае убираем форму из списка открытых
        If MyApplication.GartaNiaOpenForms.Contains(Me) Then MyApplication.GartaNiaOpenForms.Remove(Me)
        Try
            If MyApplication.Provider.LoggedUserUsed AndAlso Not MyApplication.Provider.CurrentUser Is Nothing Then
                Functions.File.ClearDeleteFolder(Fundamentals.Functions.IO.Path.GartaNiaTemp, False)
            End If
        Catch exp As Exception
            Dim providerClone As Fundamentals.Model.Providers.WebService.Provider = MyApplication.Provider.Clone
            Fundamentals.Model.Log.LogException.LogFromClient(providerClone, "Debug exception on PerformanceEvaluation_FormClosed: " & vbCrLf & exp.ToString, True)
            If providerClone IsNot Nothing Then providerClone.Dispose()
            providerClone = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Closing is cancelled unless CanCloseForm allows it, meaning while a run is in progress or
    ''' stopping.
    ''' </summary>
    Private Sub PerformanceEvaluation_FormClosing(sender As Object, e As FormClosingEventArgs) _
    Handles Me.FormClosing
        If Not CanCloseForm() Then e.Cancel = True
        'В любом случае убираем форму из списка открытых
        If MyApplication.GartaNiaOpenForms.Contains(Me) Then MyApplication.GartaNiaOpenForms.Remove(Me)
    End Sub

    ''' <summary>
    ''' Only WaitToRun and Finish allow closing. For example, Run or NeedToStop returns False, which
    ''' also disables Close, Select all and Run in SetInfoAboutSelectedTests.
    ''' </summary>
    Private Function CanCloseForm() As Boolean
        Select Case CurrentStatusOfRun
            Case StatusOfRun.WaitToRun, StatusOfRun.Finish
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Seeds the control with a WaitToRun progress object so the form can close and Run can be
    ''' enabled at once. The event handlers are wired before SetInfoAboutSelectedTests, which sets
    ''' the initial check box and button states from the grid. The debug and help buttons start
    ''' hidden.
    ''' </summary>
    Private Sub PerformanceEvaluation_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim mycurrProgressTestsInfo As New ProgressTestsInfo()
        mycurrProgressTestsInfo.StatusOfRun = StatusOfRun.WaitToRun
        mycurrProgressTestsInfo.TestType = PerfomanceTestResult.TestType.SimpleTestEmpty
        mycurrProgressTestsInfo.DurationOfRun = 0
        mycurrProgressTestsInfo.PersentOfComplete = 0
        PerformanceEvaluationControl1.CurrentRunTestInfoList.CurrProgressTestsInfo = mycurrProgressTestsInfo
        SetLabels()
        SetImages()
        SetHotKeys()
        AddHandler PerformanceEvaluationControl1.PerformanceEvaluationControlAllTestCompleted, AddressOf OnRunAllTestCompleted
        AddHandler PerformanceEvaluationControl1.PerformanceEvaluationGridSelectionChanged, AddressOf OnPerformanceEvaluationGridSelectionChanged
        SetInfoAboutSelectedTests()
        DebugCycleRunButtonItem.Visible = False
        HelpButtonItem.Visible = False
    End Sub
    Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' If the control, its list or the progress object is missing, the status reads as Finish so
    ''' the form can still close, and setting it does nothing.
    ''' </summary>
    Private Property CurrentStatusOfRun() As StatusOfRun
        Get
            If Not PerformanceEvaluationControl1 Is Nothing AndAlso
            Not PerformanceEvaluationControl1.CurrentRunTestInfoList Is Nothing AndAlso
            Not PerformanceEvaluationControl1.CurrentRunTestInfoList.CurrProgressTestsInfo Is Nothing Then
                Return PerformanceEvaluationControl1.CurrentRunTestInfoList.CurrProgressTestsInfo.StatusOfRun
            Else
                Return StatusOfRun.Finish
            End If
        End Get
        Set(ByVal value As StatusOfRun)
            If Not PerformanceEvaluationControl1 Is Nothing AndAlso
            Not PerformanceEvaluationControl1.CurrentRunTestInfoList Is Nothing AndAlso
            Not PerformanceEvaluationControl1.CurrentRunTestInfoList.CurrProgressTestsInfo Is Nothing Then
                PerformanceEvaluationControl1.CurrentRunTestInfoList.CurrProgressTestsInfo.StatusOfRun = value
            End If
        End Set
    End Property

    Private Sub SetLabels()
        Me.Text = "Performance evaluation"
        Me.CloseToolStripButton.Text = "Close"
        Me.RunTestButtonItem.Text = "Run"
        Me.StopButtonItem.Text = "Stop"
        RunOnlyOnceCheckBoxItem.Text = "Run only once each test"
        Me.DebugCycleRunButtonItem.Text = DEBUG_CYCLE_RUN_BUTTONITEM_TEXT
    End Sub
    Private Sub SetImages()
        Me.CloseToolStripButton.Image = GetBitmap(Fundamentals.Enums.Images.Close, ImageResolution.Resolution32x32)
        Me.RunTestButtonItem.Image = GetBitmap(Fundamentals.Enums.Images.PlayIcon, ImageResolution.Resolution32x32)
        Me.StopButtonItem.Image = GetBitmap(Fundamentals.Enums.Images.StopIcon, ImageResolution.Resolution32x32)
        Me.HelpButtonItem.Image = GetBitmap(Fundamentals.Enums.Images.HelpImage, ImageResolution.Resolution32x32)
        Me.DebugCycleRunButtonItem.Image = GetBitmap(Fundamentals.Enums.Images.PlayIcon, ImageResolution.Resolution32x32)
    End Sub


#End Region
#Region "RunTest"
    ''' <summary>
    ''' IsRunOnlyOnce is copied from the check box before validation. The new Run progress object is
    ''' assigned only when BeforeRunTest leaves ResultOfValidateAll at AllValid. That assignment is
    ''' what makes CanCloseForm return False; disabling Run also enables Stop through
    ''' RunTestButtonItem_EnabledChanged.
    ''' </summary>
    Private Sub RunTestButtonItem_Click(sender As Object, e As EventArgs) Handles RunTestButtonItem.Click
        If Not Me.PerformanceEvaluationControl1.CurrentRunTestInfoList Is Nothing Then
            Me.PerformanceEvaluationControl1.CurrentRunTestInfoList.IsRunOnlyOnce = Me.RunOnlyOnceCheckBoxItem.Checked
            Dim currProgressTestsInfo As New ProgressTestsInfo()
            currProgressTestsInfo.StatusOfRun = StatusOfRun.Run
            currProgressTestsInfo.TestType = PerfomanceTestResult.TestType.SimpleTestEmpty
            currProgressTestsInfo.DurationOfRun = 0
            currProgressTestsInfo.PersentOfComplete = 0
            Me.PerformanceEvaluationControl1.BeforeRunTest()
            If Me.PerformanceEvaluationControl1.ResultOfValidateAll = ResultOfValidate.AllValid Then
                Me.RunTestButtonItem.Enabled = False
                Me.CloseToolStripButton.Enabled = False
                Me.SelectAllCheckBoxItem.Enabled = False
                ' Debug cycle run always mirrors Run, so it is disabled here as well.
                Me.DebugCycleRunButtonItem.Enabled = Me.RunTestButtonItem.Enabled
                Me.PerformanceEvaluationControl1.CurrentRunTestInfoList.CurrProgressTestsInfo = currProgressTestsInfo
            End If
        End If
    End Sub

    ''' <summary>
    ''' Example: a debug cycle sets the count to 10. The first completion lowers it to 9 and
    ''' restarts the run, and the tenth completion reaches 0 and shows the summary. An ordinary run
    ''' keeps the count at 0 and goes straight to the summary.
    ''' </summary>
    Private Sub OnRunAllTestCompleted(sender As Object, e As EventArgs)
        If NumberOfCycle > 0 Then NumberOfCycle -= 1
        ' Recomputes the select-all state and button enablement from the grid and the current
        ' status before either branch runs.
        SetInfoAboutSelectedTests()
        If NumberOfCycle > 0 Then
            DebugCycleRunButtonItem.Text = DEBUG_CYCLE_RUN_BUTTONITEM_TEXT & String.Format("Rest run {0} cycles", NumberOfCycle)
            ' Re-enters the Run handler with no sender, so a new progress object is built and
            ' validated again for each cycle.
            RunTestButtonItem_Click(Nothing, Nothing)
        Else
            DebugCycleRunButtonItem.Text = DEBUG_CYCLE_RUN_BUTTONITEM_TEXT
            If Not Me.PerformanceEvaluationControl1 Is Nothing AndAlso Not Me.PerformanceEvaluationControl1.CurrentRunTestInfoList Is Nothing Then
                Me.PerformanceEvaluationControl1.CurrentRunTestInfoList.IsRunInDebugCycle = False
            End If
            ' The summary is built only when the sender is a RunTestInfoList. Only tests selected
            ' to run are counted, and a result other than Success, Error or ErrorService counts as
            ' run but adds to neither success nor error.
            If Not sender Is Nothing AndAlso TypeOf (sender) Is RunTestInfoList Then
                Dim RunTestInfoList As RunTestInfoList = TryCast(sender, RunTestInfoList)
                Dim countRunnedTest As Integer = 0
                Dim countuccessTestCount As Integer = 0
                Dim countErrorTestCount As Integer = 0
                If Not RunTestInfoList Is Nothing AndAlso RunTestInfoList.Count > 0 Then
                    For Each runtest As RunTestInfo In RunTestInfoList
                        If runtest.IsSelectedToRun Then
                            countRunnedTest += 1
                            Select Case runtest.TestResultType
                                Case PerfomanceTestResult.TypeTestResult.Success
                                    countuccessTestCount += 1
                                Case PerfomanceTestResult.TypeTestResult.Error, PerfomanceTestResult.TypeTestResult.ErrorService
                                    countErrorTestCount += 1
                            End Select

                        End If
                    Next
                End If
                Dim message As String = String.Empty
                ' Example: 5 tests run with 5 successes gives the all-completed label; 5 run with
                ' 3 successes fills the second label with "3" and "5". When no tests were counted,
                ' the message stays empty.
                If countRunnedTest > 0 And countuccessTestCount = countRunnedTest Then
                    message = GetLabel("@General_AllSelectedTestsHaveBeenCompleted")
                ElseIf countRunnedTest > 0 And countuccessTestCount < countRunnedTest Then
                    message = GetLabel("@General_TestsCompleted", New String() {countuccessTestCount.ToString, countRunnedTest.ToString})
                End If
                MsgBox(message, MsgBoxStyle.Exclamation, GetLabel("@General_TestCompleted"))
            End If
        End If

    End Sub
#End Region
    Private Sub CloseToolStripButton_Click(sender As Object, e As EventArgs) Handles CloseToolStripButton.Click
        Me.Close()
    End Sub

#Region "Tests Selection"

    ''' <summary>
    ''' Read by both selection handlers and by SetInfoAboutSelectedTests to decide who is updating
    ''' the selection.
    ''' </summary>
    Private Property SemaforeTests As SemaforeSelectTest
        Get
            Return _SemaforeTests
        End Get
        Set(ByVal value As SemaforeSelectTest)
            _SemaforeTests = value
        End Set
    End Property
    ''' <summary>
    ''' Returns at once if any handler already holds the semaphore; otherwise claims it and writes
    ''' the select-all value into every row's run cell. While it holds SmFromSelectAllCheckBox,
    ''' SetInfoAboutSelectedTests does nothing, so the tri-state box is not recomputed in the middle
    ''' of the update. Finally releases the semaphore only if this handler claimed it.
    ''' </summary>
    Private Sub SelectAllCheckBoxItem_CheckedChanged(sender As Object, e As CheckBoxChangeEventArgs) Handles SelectAllCheckBoxItem.CheckedChanged
        Try
            If SemaforeTests <> SemaforeSelectTest.SmNothing Then Exit Sub
            If SemaforeTests = SemaforeSelectTest.SmNothing Then SemaforeTests = SemaforeSelectTest.SmFromSelectAllCheckBox
            For Each Row As DataGridViewRow In Me.PerformanceEvaluationControl1.PerformanceEvaluationGrid.Rows
                Me.PerformanceEvaluationControl1.PerformanceEvaluationGrid.Rows(Row.Index).Cells(Me.PerformanceEvaluationControl1.RunCheckBoxColumn.Index).Value = Me.SelectAllCheckBoxItem.Checked
            Next
            ' Run is enabled exactly when all rows were just checked, and disabled when all were
            ' cleared.
            Me.RunTestButtonItem.Enabled = Me.SelectAllCheckBoxItem.Checked
            Me.DebugCycleRunButtonItem.Enabled = Me.RunTestButtonItem.Enabled
            Me.PerformanceEvaluationControl1.PerformanceEvaluationGrid.Refresh()
        Finally
            If SemaforeTests = SemaforeSelectTest.SmFromSelectAllCheckBox Then SemaforeTests = SemaforeSelectTest.SmNothing
        End Try
    End Sub

    ''' <summary>
    ''' Ignores a nested call from itself. If the select-all handler holds the semaphore, this
    ''' handler does not claim it, and SetInfoAboutSelectedTests returns without changes.
    ''' </summary>
    Private Sub OnPerformanceEvaluationGridSelectionChanged(sender As Object, e As EventArgs)
        Try
            If SemaforeTests = SemaforeSelectTest.SmFromSelectionChanged Then Exit Sub
            If SemaforeTests = SemaforeSelectTest.SmNothing Then SemaforeTests = SemaforeSelectTest.SmFromSelectionChanged
            SetInfoAboutSelectedTests()
        Finally
            If SemaforeTests = SemaforeSelectTest.SmFromSelectionChanged Then SemaforeTests = SemaforeSelectTest.SmNothing
        End Try
    End Sub

    ''' <summary>
    ''' Counts the rows whose run cell converts to True. A cell whose value fails to convert to
    ''' Boolean is treated as unchecked.
    ''' </summary>
    Public Sub SetInfoAboutSelectedTests()
        If SemaforeTests <> SemaforeSelectTest.SmFromSelectAllCheckBox Then
            Dim countRows As Integer = Me.PerformanceEvaluationControl1.PerformanceEvaluationGrid.Rows.Count
            Dim selectdRows As Integer
            For Each row As DataGridViewRow In Me.PerformanceEvaluationControl1.PerformanceEvaluationGrid.Rows
                Dim isSelectdRow As Boolean = False
                Try
                    isSelectdRow = CType(Me.PerformanceEvaluationControl1.PerformanceEvaluationGrid.Rows(row.Index).Cells(Me.PerformanceEvaluationControl1.RunCheckBoxColumn.Index).Value, Boolean)
                Catch ex As Exception

                End Try
                If isSelectdRow Then selectdRows += 1
            Next
            ' Example with 4 rows: 4 checked gives Checked, 0 gives Unchecked and 2 gives
            ' Indeterminate. An empty grid matches 0 = 0 in the first test, so it shows Checked.
            If selectdRows = countRows Then
                SelectAllCheckBoxItem.CheckState = CheckState.Checked
            ElseIf selectdRows = 0 Then
                SelectAllCheckBoxItem.CheckState = CheckState.Unchecked
            Else
                SelectAllCheckBoxItem.CheckState = CheckState.Indeterminate
            End If
            ' Run needs at least one selected row and a status that allows closing; Debug cycle
            ' run follows Run.
            Me.RunTestButtonItem.Enabled = selectdRows > 0 AndAlso CanCloseForm()
            Me.DebugCycleRunButtonItem.Enabled = Me.RunTestButtonItem.Enabled
            Me.CloseToolStripButton.Enabled = CanCloseForm()
            Me.SelectAllCheckBoxItem.Enabled = CanCloseForm()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Opens the temp folder and then the user's home directory in Explorer. Each is in its own
    ''' Try, so a failure on the first does not stop the second. The button is hidden at load.
    ''' </summary>
    Private Sub HelpButtonItem_Click(sender As Object, e As EventArgs) Handles HelpButtonItem.Click
        Try
            Dim tempDirectory As String = Fundamentals.Functions.IO.Path.GartaNiaTemp
            If Not String.IsNullOrEmpty(tempDirectory) AndAlso IO.Directory.Exists(tempDirectory) Then
                Process.Start("explorer.exe", tempDirectory)
            End If
        Catch exp As Exception
            ThrowDebugException(New Exception("Debug exception on HelpButtonItem_Click", exp), True, True)
        End Try

        Try
            Dim currentDirDirectory As String = MyApplication.CurrentUserHomeDirectory
            If Not String.IsNullOrEmpty(currentDirDirectory) AndAlso IO.Directory.Exists(currentDirDirectory) Then
                Process.Start("explorer.exe", currentDirDirectory)
            End If
        Catch exp As Exception
            ThrowDebugException(New Exception("Debug exception on HelpButtonItem_Click", exp), True, True)
        End Try
    End Sub

    Public Sub SetHotKeys() Implements IHotKeysDefinable.SetHotKeys
        HotKeysManager.SetShortCutForCloseButton(Me.CloseToolStripButton)
    End Sub

    ''' <summary>
    ''' Forwards server errors unchanged to the control.
    ''' </summary>
    Public Sub OnServerExceptionOccured(sender As Object, e As Fundamentals.Model.Providers.WebService.Provider.ServerExceptionOccuredEventArgs) Implements General.IOnErrorOccurForm.OnServerExceptionOccured
        Me.PerformanceEvaluationControl1.OnServerExceptionOccured(sender, e)
    End Sub

#Region "DebugCycleRun"
    Public Property NumberOfCycle() As Integer
        Get
            Return _NumberOfCycle
        End Get
        Set(ByVal value As Integer)
            _NumberOfCycle = value
        End Set
    End Property

    ''' <summary>
    ''' Starts the countdown at COUNT_OF_CYCLES, shows the remaining count on the button and marks
    ''' the list as running in a debug cycle before starting the first run.
    ''' </summary>
    Private Sub DebugCycleRunButtonItem_Click(sender As Object, e As EventArgs) Handles DebugCycleRunButtonItem.Click
        NumberOfCycle = COUNT_OF_CYCLES
        DebugCycleRunButtonItem.Text = DEBUG_CYCLE_RUN_BUTTONITEM_TEXT & String.Format("Rest run {0} cycles", NumberOfCycle)
        If Not Me.PerformanceEvaluationControl1 Is Nothing AndAlso Not Me.PerformanceEvaluationControl1.CurrentRunTestInfoList Is Nothing Then
            Me.PerformanceEvaluationControl1.CurrentRunTestInfoList.IsRunInDebugCycle = True
        End If
        RunTestButtonItem_Click(Nothing, Nothing)
    End Sub

#End Region

    ''' <summary>
    ''' Does not halt anything directly; it only sets NeedToStop in the shared progress object.
    ''' CanCloseForm keeps refusing to close while that status holds.
    ''' </summary>
    Private Sub StopButtonItem_Click(sender As Object, e As EventArgs) Handles StopButtonItem.Click
        If Not Me.PerformanceEvaluationControl1 Is Nothing AndAlso
               Not Me.PerformanceEvaluationControl1.CurrentRunTestInfoList Is Nothing AndAlso Not Me.PerformanceEvaluationControl1.CurrentRunTestInfoList.CurrProgressTestsInfo Is Nothing Then
            Me.PerformanceEvaluationControl1.CurrentRunTestInfoList.CurrProgressTestsInfo.StatusOfRun = StatusOfRun.NeedToStop
        End If
    End Sub

    ''' <summary>
    ''' Stop is enabled exactly when Run is disabled, so it follows every change to Run. This
    ''' includes the case where Run is disabled because no rows are selected.
    ''' </summary>
    Private Sub RunTestButtonItem_EnabledChanged(sender As Object, e As EventArgs) Handles RunTestButtonItem.EnabledChanged
        StopButtonItem.Enabled = Not RunTestButtonItem.Enabled
    End Sub
End Class
End Namespace
