' Shows the fields available for document distribution in a grouped list, and raises an event
' carrying the chosen field when an item is double-clicked. On load, the pane starts a background
' worker that checks whether the server can be reached and keeps the outcome in a shared result.
' Before each of up to three load attempts, the list refresh reads that result. On failure it asks
' the worker for a fresh check and sleeps before retrying. The UI thread and the worker share the
' check request flag, the in-progress flag and the last result through plain properties.
' Diagnostic text is appended to a track file beside the assembly, but only when that file already
' exists.
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Abstract
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Enums.Documents
Imports GartaNia.Fundamentals.Enums.Phrases
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Documents
Imports GartaNia.Fundamentals.Model.Exceptions
Imports GartaNia.Fundamentals.Model.General
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.MainLibrary
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.Phrases
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Model.Versioning
Imports GartaNia.WebService
Imports ReportBase
Imports Provider = GartaNia.Fundamentals.Model.Providers.WebService.Provider

Public Class DistributionPane

#Region "Public Events"

    ''' <summary>
    ''' Raised with a status text such as the loading label, so the host can display progress.
    ''' </summary>
    Public Event LabelChangeRequested(ByVal label As String)
    ''' <summary>
    ''' Raised on double-click with the Field stored in the clicked item's Tag.
    ''' </summary>
    Public Event MergeCodePasteRequested(ByVal item As Field)

#End Region

#Region "Private vars"

    Private RefreshThread As Thread
    ''' <summary>
    ''' Upper bound on load attempts in RefreshList; HandleFailRefresh separately hard-codes the
    ''' same limit of 3.
    ''' </summary>
    Private Const COUNT_ATTEMPT_OF_REFRESH As Integer = 3

#End Region

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Design mode is skipped so the designer never touches the application provider or starts a
    ''' server load. Any exception from styling or loading is swallowed, so a failure leaves the
    ''' pane empty instead of breaking the host.
    ''' </summary>
    Public Sub Initialize()
        If Me.DesignMode Then Exit Sub

        Try
            'Set class instance to be used in static classes
            Settings.SharedProvider = MyApplication.Provider

            'Set style
            StyleManager.ChangeStyle(CType(13, DevComponents.DotNetBar.eStyle), System.Drawing.Color.Empty)

            'Set style color tab
            If Not MyApplication.ApplicationUserPreferences.IsColorEmpty Then
                StyleManager.ColorTint = MyApplication.ApplicationUserPreferences.StyleColor
            End If

            'Load all fields from server
            RefreshTask()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub PhraseLibraryPane_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The worker is started before Initialize. When the shared result is not yet Available,
        ' this blocks briefly for a first connection check, so RefreshList has a real result to
        ' test.
        InitializeBackgroundWorker()
        Initialize()

        ' The hint is set once here; MouseHover also shows the same text explicitly near the
        ' cursor.
        Tooltip.SetToolTip(MainListViewEx, Label.GetLabel("@General_UseDoubleClick"))
        Tooltip.ShowAlways = True
    End Sub


#Region "Refresh"

    Private Sub RenderLabels()
        Me.RefreshToolStripButton.ToolTipText = Label.GetLabel("@General_Refresh")
        Me.NameColumnHeader.Text = Label.GetLabel("@general_name")
    End Sub


    ''' <summary>
    ''' Full refresh path used at initialization. It renders labels, reports progress and keeps the
    ''' toolbar disabled while the list loads, so the refresh button cannot re-enter the load.
    ''' </summary>
    Private Sub RefreshTask()
        Try
            RenderLabels()
            RaiseEvent LabelChangeRequested(Label.GetLabel("@PL_LoadingProgress"))

            ' Disable top panel while fields loading
            MainToolStrip.Enabled = False
            Me.RefreshList()

        Finally
            'Enable top panel when fields loaded
            MainToolStrip.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Loads the fields into the list with up to COUNT_ATTEMPT_OF_REFRESH attempts. An attempt only
    ''' loads when the last connection check said Available; otherwise HandleFailRefresh decides
    ''' whether to wait and retry. The list is hidden while it fills and shown again in Finally.
    ''' </summary>
    Private Sub RefreshList()
        Dim numberOfAttempts As Integer = 0

        Try
            Cursor = Cursors.WaitCursor
            ActivateDebugMode()
            MainListViewEx.Visible = False
            MainListViewEx.Items.Clear()

            While (numberOfAttempts < COUNT_ATTEMPT_OF_REFRESH)
                numberOfAttempts += 1
                ' Items and groups are cleared on every attempt, so a partly filled list from a
                ' failed attempt is not duplicated by the next one.
                MainListViewEx.Items.Clear()
                MainListViewEx.Groups.Clear()
                Try
                    If ConnectionCheckLastResult = Provider.CheckWebServerResult.Available Then
                        Dim fields As GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field) = Fundamentals.Model.MetaForms.Field.LoadFieldsForDocumentDistribution(MyApplication.Provider)

                        Dim builtinFieldsDescriptionsGroup As New System.Windows.Forms.ListViewGroup(Label.GetLabel("@newdesigner_buildinfileds"))
                        Dim _dictionaryEntryDescriptionsGroup As New System.Windows.Forms.ListViewGroup(Label.GetLabel("@MF_CustomFields"))

                        Me.MainListViewEx.Groups.Add(builtinFieldsDescriptionsGroup)
                        Me.MainListViewEx.Groups.Add(_dictionaryEntryDescriptionsGroup)

                        For Each item As Field In fields
                            Dim lsvItem As New ListViewItem()
                            Dim descriptionText As String = String.Empty

                            ' Built-in fields show only their display name. Other fields get their
                            ' type appended, e.g. "Amount (Number)" if the type's label were
                            ' "Number".
                            If item.Type = BaseFieldType.BuiltInField Then
                                descriptionText = item.DisplayName
                            Else
                                descriptionText = String.Format("{0} ({1})", item.DisplayName, EnumValueToLabel.EnumValueToString(item.Type))
                            End If

                            lsvItem.Text = descriptionText
                            ' Built-in fields go to the first group and every other type to the
                            ' custom group.
                            lsvItem.Group = IIf(item.Type = BaseFieldType.BuiltInField, builtinFieldsDescriptionsGroup, _dictionaryEntryDescriptionsGroup)
                            ' The Field is kept in Tag so the double-click handler can hand it
                            ' back without a lookup.
                            lsvItem.Tag = item

                            MainListViewEx.Items.Add(lsvItem)
                        Next

                        ' One successful load ends the retries.
                        Exit While
                    Else
                        Dim needContinueAttemptsToRefres As Boolean = False
                        ' The flag comes back True only for attempts 1 and 2, after a connection
                        ' check has been requested and a pause taken.
                        HandleFailRefresh(needContinueAttemptsToRefres, numberOfAttempts)

                        If Not needContinueAttemptsToRefres Then Exit While
                    End If
                Catch ex As Exception
                    ' An exception during loading is handled like an unavailable server: retry
                    ' after a pause, or show the error and stop on the last attempt.
                    Dim needContinueAttemptsToRefres As Boolean = False
                    HandleFailRefresh(needContinueAttemptsToRefres, numberOfAttempts)
                    If Not needContinueAttemptsToRefres Then
                        Exit While
                    Else
                        ' Written regardless of debug mode, but only if the track file exists.
                        Track($"RefreshTree: NumberOfAttempts - {numberOfAttempts}" + vbCrLf + ex.ToString(), False)
                    End If
                End Try
            End While
        Catch ex As Exception
            ' Reached only if something outside the per-attempt handler throws; the exception text
            ' is appended to the connection message.
            ShowErrorMessage(ConnectionCheckLastResult, ex.ToString)
        Finally
            MainListViewEx.Visible = True
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' For attempts below 3, it sets the check request flag so the background worker runs
    ''' ConnectionCheck, then blocks this thread so the shared result can update before the next
    ''' attempt. Attempt 1 waits 500 ms and attempt 2 waits 1000 ms. On attempt 3 it shows the
    ''' connection error and leaves the flag False, which ends the loop.
    ''' </summary>
    Private Sub HandleFailRefresh(ByRef needContinueAttemptsToRefresh As Boolean, ByVal numberOfAttempts As Integer)
        If numberOfAttempts < 3 Then
            RequestOfConnectionCheck = True
            Dim sleepTime As Integer = 500
            If numberOfAttempts = 2 Then
                sleepTime = 1000
            ElseIf numberOfAttempts = 3 Then
                sleepTime = 1500
            End If

            Threading.Thread.Sleep(sleepTime)

            needContinueAttemptsToRefresh = True
        Else
            ShowErrorMessage(ConnectionCheckLastResult, String.Empty)
        End If

    End Sub

#End Region

#Region "Connecton check"

    ''' <summary>
    ''' Set by any caller wanting a fresh check; the worker polls it, and ConnectionCheck clears it
    ''' when done.
    ''' </summary>
    Private Property RequestOfConnectionCheck As Boolean = False
    ''' <summary>
    ''' Shared, so every pane instance sees the latest outcome. It starts as NotAvailable, so the
    ''' first pane always waits for a real check.
    ''' </summary>
    Private Shared Property ConnectionCheckLastResult As Provider.CheckWebServerResult = Provider.CheckWebServerResult.NotAvailable

    ''' <summary>
    ''' True while ConnectionCheck runs; it blocks re-entry and lets waiters poll for completion.
    ''' </summary>
    Private Property InConnectionCheck As Boolean = False

    ''' <summary>
    ''' Requests a check and blocks for about 100 ms plus at most 10 × 50 ms, i.e. about 600 ms,
    ''' while a check is in progress. It returns after that time even if the check has not finished.
    ''' </summary>
    Private Sub ConnectionCheckWaitFinish()
        RequestOfConnectionCheck = True
        Threading.Thread.Sleep(100) 'Just time request start
        Dim counter = 0
        Do While InConnectionCheck And counter < 10
            Threading.Thread.Sleep(50)
            counter += 1
        Loop
        If IsNeedTrack Then Track($"ConnectionCheckWaitFinish, Counter: {counter}", False)
    End Sub

    ''' <summary>
    ''' Decides where an exception is recorded. If the server is believed reachable, the exception
    ''' is sent to the server log. Otherwise it goes to the local track file. When the result is not
    ''' Available and waiting is allowed, a fresh check is awaited first and the result is read
    ''' again.
    ''' </summary>
    Private Sub HandleWrongConnectionException(ex As Exception, needWaitCheckConnection As Boolean)
        Dim handleAsLoggedOut As Boolean = ConnectionCheckLastResult = Provider.CheckWebServerResult.Available

        If Not (handleAsLoggedOut) And needWaitCheckConnection Then
            ConnectionCheckWaitFinish()
        End If

        handleAsLoggedOut = ConnectionCheckLastResult = Provider.CheckWebServerResult.Available

        Try
            If handleAsLoggedOut Then
                Fundamentals.Model.Log.LogException.LogFromClient(MyApplication.Provider, ex, True)
            Else
                Track("Error in UpdateTemplatePermission:" + vbCrLf + ex.ToString(), False)
            End If
        Catch ex2 As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the background worker. The loop body runs while i ≤ 3 after incrementing, so there
    ''' are up to four passes, i = 1 to 4. Without a logged-in user, the web server check gives the
    ''' result. With one, a successful license query counts as Available and any exception from it
    ''' counts as NotAvailable.
    ''' </summary>
    Private Sub ConnectionCheck()
        If InConnectionCheck Then Exit Sub

        Try
            InConnectionCheck = True
            Dim i = 0
            Dim message As String

            While i <= 3
                Try
                    i += 1

                    If Not MyApplication.Provider.LoggedUserUsed Then
                        ConnectionCheckLastResult = MyApplication.Provider.CheckWebServer(message)
                    Else
                        Try
                            Fundamentals.Model.License.License.GetCountOtherActiveUsers(MyApplication.Provider, MyApplication.Provider.Session.Guid.ToString())
                            ConnectionCheckLastResult = Provider.CheckWebServerResult.Available
                        Catch ex As Exception
                            ConnectionCheckLastResult = Provider.CheckWebServerResult.NotAvailable
                            Track("ConnectionCheck - exception:" + vbCrLf + ex.ToString, False)
                        End Try
                    End If

                    If ConnectionCheckLastResult = Provider.CheckWebServerResult.Available Then
                        If MyApplication.Provider Is Nothing Then
                            Track("ConnectionCheckBackgroundWorker_DoWork. Provider is Nothing.Creating.", False)
                            MyApplication.Provider = Provider.Create(Session.WebServiceSession.Create(), "", "", False, False, False)
                        End If

                        ' Available, NotAvailableForADUser and DatabaseNotAccessible end the check
                        ' at once; only other results pause 500 ms and try again.
                        Exit Sub
                    ElseIf ConnectionCheckLastResult = Provider.CheckWebServerResult.NotAvailableForADUser Then
                        Exit Sub
                    ElseIf ConnectionCheckLastResult = Provider.CheckWebServerResult.DatabaseNotAccessible Then
                        Exit Sub
                    Else
                        Track("ConnectionCheckBackgroundWorker_DoWork. Something is wrong with server(most likely NotAvailable) then we should sleep before the next retry", True)
                        Thread.Sleep(500)
                    End If
                Catch ex As Exception
                    ' Exceptions are traced only on the third pass; earlier ones are retried
                    ' silently.
                    If i = 3 Then
                        Track("Error in ConnectionCheck" + vbCrLf + ex.ToString, True)
                    End If
                End Try
            End While
        Finally
            ' Both flags are reset here, so a request made while this check ran is treated as
            ' served.
            InConnectionCheck = False
            RequestOfConnectionCheck = False
        End Try
    End Sub


    ''' <summary>
    ''' The message is chosen from the shared ConnectionCheckLastResult; the checkResult argument is
    ''' not consulted. A box appears unless both the message and additionalInfo are empty. With
    ''' Available and extra info, the box shows a line break followed by the info.
    ''' </summary>
    Private Sub ShowErrorMessage(ByVal checkResult As Provider.CheckWebServerResult, ByVal additionalInfo As String)
        Dim message As String = String.Empty

        Select Case ConnectionCheckLastResult

            Case Provider.CheckWebServerResult.Available
                message = String.Empty
            Case Provider.CheckWebServerResult.DatabaseNotAccessible
                message = "Database is not accessible. Contact administrator for details."
            Case Provider.CheckWebServerResult.NotAvailable
                message = "Server is not available. Contact administrator for details."
            Case Provider.CheckWebServerResult.NotAvailableForADUser
                message = "Server is not available for current AD user. Contact administrator for details."
            Case Provider.CheckWebServerResult.NotAvailableForCurrentUser
                message = "Server is not available for current user. Contact administrator for details."
            Case Else
                message = "Server is not available. Contact administrator for details."
        End Select

        If Not (String.IsNullOrEmpty(message) And String.IsNullOrEmpty(additionalInfo)) Then
            If Not String.IsNullOrEmpty(additionalInfo) Then
                message += vbCrLf + additionalInfo
            End If
            MyApplication.MsgBox(message, MsgBoxStyle.OkOnly, Nothing, Nothing, "")
        End If
    End Sub


#End Region

#Region "Background Worker"

#Region "Initialize"


    ''' <summary>
    ''' Guards against starting the worker twice. The backing field is set in Finally, so even a
    ''' failed start marks the worker as started.
    ''' </summary>
    Private ReadOnly Property IsBackroundWorkerWork As Boolean = False
    Public Sub InitializeBackgroundWorker()
        If Me.DesignMode Then Exit Sub
        If IsBackroundWorkerWork Then Exit Sub

        Try
            Dim waitFinishIs As Boolean = False

            ' Waiting is needed only when the shared result is not already Available, e.g. on the
            ' first pane of the session.
            If ConnectionCheckLastResult <> Provider.CheckWebServerResult.Available Then
                waitFinishIs = True
            End If

            If waitFinishIs Then RequestOfConnectionCheck = True
            CheckWebServerBackgroundWorker.WorkerSupportsCancellation = True
            CheckWebServerBackgroundWorker.RunWorkerAsync()
            If waitFinishIs Then ConnectionCheckWaitFinish()
        Finally
            _IsBackroundWorkerWork = True
        End Try
    End Sub

    ''' <summary>
    ''' Never calls ConnectionCheck while one is running. Requests made via RequestOfConnectionCheck
    ''' are served at the next 50 ms poll after the current check ends.
    ''' </summary>
    Private Sub CheckWebServerBackgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles CheckWebServerBackgroundWorker.DoWork
        Dim timerCounter As Long = 0

        ' Runs until cancellation is requested when the pane is disposed. Polling is every 50 ms; a check
        ' runs when requested, or every 1200 ticks (1200 × 50 ms = about 60 s).
        While Not CheckWebServerBackgroundWorker.CancellationPending
            Thread.Sleep(50)
            timerCounter += 1

            If Not InConnectionCheck Then
                If (timerCounter = 0 OrElse timerCounter Mod 1200 = 0) OrElse RequestOfConnectionCheck Then
                    ConnectionCheck()
                End If
            End If
        End While
    End Sub

    Private Sub DistributionPane_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        ' Cancellation only sets a flag; the DoWork loop notices it on its next 50 ms poll and
        ' exits.
        If CheckWebServerBackgroundWorker.WorkerSupportsCancellation Then
            CheckWebServerBackgroundWorker.CancelAsync()
        End If
    End Sub

#End Region

#End Region


#Region "Debug"

    ''' <summary>
    ''' Cached tracking decision; Nothing means not yet decided.
    ''' </summary>
    Private Shared _IsNeedTrack As Boolean? = Nothing

    ''' <summary>
    ''' Resolves once per process. First the provider's debug mode is used; if that is not True, a
    ''' matching account also enables tracking. A False debug mode with a non-matching account
    ''' caches False. If neither source sets a value, or an exception occurs, tracking defaults to
    ''' True.
    ''' </summary>
    Private Shared ReadOnly Property IsNeedTrack As Boolean
        Get
            If Not _IsNeedTrack.HasValue Then
                Try
                    If Not _IsNeedTrack.HasValue OrElse Not _IsNeedTrack Then
                        If MyApplication.Provider IsNot Nothing AndAlso TypeOf MyApplication.Provider Is Provider Then
                            _IsNeedTrack = Provider.DebugMode
                        End If
                    End If

                    If Not _IsNeedTrack.HasValue OrElse Not _IsNeedTrack Then
                        If MyApplication.Provider IsNot Nothing Then
                            Dim account As String = String.Empty
                            If MyApplication.Provider.CurrentUser IsNot Nothing Then
                                account = MyApplication.Provider.CurrentUser.Account
                            End If
                            If Fundamentals.Model.Users.User.IsAccountDevelopersUkraine(account) Then
                                _IsNeedTrack = True
                            End If
                        End If
                    End If
                Catch ex As Exception
                    _IsNeedTrack = True
                End Try
            End If

            If Not _IsNeedTrack.HasValue Then
                _IsNeedTrack = True
            End If

            Return _IsNeedTrack.Value
        End Get
    End Property

    ''' <summary>
    ''' Appends a timestamped line to the track file. Messages flagged writeOnlyInDebugMode are
    ''' dropped when IsNeedTrack is False. All other messages are written whenever the file exists.
    ''' </summary>
    Public Shared Sub Track(message As String, writeOnlyInDebugMode As Boolean)
        'Do not use Debug try catch!
        Try
            If writeOnlyInDebugMode And Not IsNeedTrack Then Exit Sub

            ' used to track DistributionPane Loading
            If String.IsNullOrEmpty(TrackPath) Then
                ' The path is built once from the executing assembly's CodeBase, turned from a
                ' file URI into a directory, and combined with a fixed file name.
                TrackPath = Path.Combine(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase.Replace("file:///", "").Replace("\", "/")), "PhraseLibraryPane_track.txt")
            End If

            ' The file is never created here, so tracking stays off until someone places the file
            ' next to the assembly.
            If (Not String.IsNullOrEmpty(TrackPath) AndAlso System.IO.File.Exists(TrackPath)) Then
                System.IO.File.AppendAllText(TrackPath, $"{DateTime.Now.ToShortDateString()} {DateTime.Now.ToLongTimeString()} : {message}{vbCrLf}")
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Shared TrackPath As String = String.Empty

    Private Sub ActivateDebugMode()
    End Sub

#End Region


#Region "List view events"

    ''' <summary>
    ''' Is used to set the column width to the width of the list view
    ''' </summary>
    Private Sub MainListViewEx_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MainListViewEx.Resize
        ' Keeps the single name column 20 pixels narrower than the list view as it resizes.
        Me.NameColumnHeader.Width = Me.MainListViewEx.Width - 20
    End Sub

    Private Sub MainListViewEx_DoubleClick(sender As Object, e As EventArgs) Handles MainListViewEx.DoubleClick
        ' Only a single selection raises the event; multi-selection double-clicks are ignored.
        If MainListViewEx.SelectedItems IsNot Nothing AndAlso
            MainListViewEx.SelectedItems.Count = 1 Then

            RaiseEvent MergeCodePasteRequested(CType(MainListViewEx.SelectedItems(0).Tag, Field))
        End If
    End Sub

#End Region

#Region "Toolstrip events"

    ''' <summary>
    ''' Reloads the list directly, without RefreshTask, so labels are not re-rendered and the
    ''' toolbar stays enabled during the reload.
    ''' </summary>
    Private Sub RefreshToolStripButton_Click(sender As Object, e As EventArgs) Handles RefreshToolStripButton.Click
        Try
            Cursor = Cursors.WaitCursor
            RefreshList()
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub
#End Region

    Private Sub MainListViewEx_MouseHover(sender As Object, e As EventArgs) Handles MainListViewEx.MouseHover
        ' Shows the hint for 2000 ms at 10 px right and 20 px below the cursor, in parent-form
        ' coordinates.
        Tooltip.Show(Label.GetLabel("@General_UseDoubleClick"), Me.ParentForm, Me.ParentForm.PointToClient(MousePosition).X + 10, Me.ParentForm.PointToClient(MousePosition).Y + 20, 2000)
    End Sub

    ''' <summary>
    ''' Created with the control and used both for the hover hint and for the permanent tooltip set
    ''' on load.
    ''' </summary>
    Private Tooltip As System.Windows.Forms.ToolTip = New System.Windows.Forms.ToolTip

End Class
