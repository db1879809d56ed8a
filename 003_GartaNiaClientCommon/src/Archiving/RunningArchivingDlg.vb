' Runs an archiving progress dialog on its own background thread and lets other threads update it.
' StartRunningArchivingDlg starts a thread that creates the dialog and shows it modally, then
' waits up to about two seconds for it to appear. The shared ArchivingDlg field is set only when
' the dialog is shown. Each public update method first blocks in CheckWaitConversionDialog until
' the field is set or creation has failed. It then calls a private wrapper that uses Invoke when
' the caller is not on the dialog's thread. A failed call is retried once after one second, and a
' second failure is swallowed. CloseRunningArchivingDlg closes the dialog in the same way and
' clears IsProgressRunning.
Imports GartaNia.Client.Common.UserInterface.General
Imports GartaNia.Fundamentals.Model
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports System.Threading


Namespace Archiving
Public Class RunningArchivingDlg
    ''' <summary>
    ''' This is the list given to the dialog's constructor. The getter replaces Nothing with a new
    ''' empty list.
    ''' </summary>
    Private _List As GartaNiaObjectList(Of OutlookItem)
    ''' <summary>
    ''' Written on the dialog thread by the Shown handler and read by the calling threads. It stays
    ''' Nothing until the dialog is visible.
    ''' </summary>
    Private _ArchivingDlg As ArchivingDlg
    ''' <summary>
    ''' Becomes True at the end of StartRunningArchivingDlg and False at the end of
    ''' CloseRunningArchivingDlg.
    ''' </summary>
    Private _IsProgressRunning As Boolean
    ''' <summary>
    ''' Holds the form that was active when StartRunningArchivingDlg ran. It keeps its old value
    ''' when that form was a ProgressForm.
    ''' </summary>
    Private _ActiveForm As Form
    ''' <summary>
    ''' Set by Execute when building or showing the dialog throws, so that CheckWaitConversionDialog
    ''' can stop waiting.
    ''' </summary>
    Private _DialogFailed As Boolean

    Private Property List As GartaNiaObjectList(Of OutlookItem)
        Get
            If _List Is Nothing Then _List = New GartaNiaObjectList(Of OutlookItem)
            Return _List
        End Get
        Set(value As GartaNiaObjectList(Of OutlookItem))
            _List = value
        End Set
    End Property

    Private Property ArchivingDlg As ArchivingDlg
        Get
            Return _ArchivingDlg
        End Get
        Set(value As ArchivingDlg)
            _ArchivingDlg = value
        End Set
    End Property

    Public Property IsProgressRunning As Boolean
        Get
            Return _IsProgressRunning
        End Get
        Set(value As Boolean)
            _IsProgressRunning = value
        End Set
    End Property

    Public Property ActiveForm As Form
        Get
            Return _ActiveForm
        End Get
        Set(value As Form)
            _ActiveForm = value
        End Set
    End Property

    Public Sub New(list As GartaNiaObjectList(Of OutlookItem))
        Me.List = list
        Me._IsProgressRunning = False

    End Sub

    ''' <summary>
    ''' Blocks while ArchivingDlg is Nothing and its creation has not failed, polling every 10 ms,
    ''' so updates wait for the dialog instead of being dropped.
    ''' </summary>
    Private Sub CheckWaitConversionDialog()
        ' Conversion dialog is loaded in async manner. So Add() may occure before the form is running.

        While ArchivingDlg Is Nothing AndAlso Not _DialogFailed
            ' There is no time limit. Only the Shown handler setting ArchivingDlg, or Execute
            ' catching an exception, ends this loop.
            Thread.Sleep(10) ' wait 10 mS for the dialog
        End While

    End Sub

#Region "Thread stuff"
    ''' <summary>
    ''' Runs on the background thread. ShowDialog keeps this thread in the dialog's message loop
    ''' until the dialog closes, so the dialog's controls belong to this thread and other threads
    ''' must go through Invoke.
    ''' </summary>
    Private Sub Execute()
        Try
            Dim dlg As New ArchivingDlg(Me.List)
            ' The field is assigned in Shown rather than right after construction, so waiting
            ' callers only continue once the window handle that Invoke needs exists.
            AddHandler dlg.Shown, Sub(sender, e) ArchivingDlg = dlg
            dlg.ShowDialog()
        Catch
            ' Any exception from construction or ShowDialog lands here. A dialog that closes
            ' normally leaves ArchivingDlg still pointing at the closed form.
            _DialogFailed = True
        End Try
    End Sub

    Private Delegate Sub CloseDelegate()
    ''' <summary>
    ''' Every wrapper below follows this pattern. If the caller is on another thread, Invoke runs
    ''' the dialog method on the dialog's thread and waits for it; otherwise the method is called
    ''' directly. If ArchivingDlg is Nothing, this throws, which is why the public methods wait
    ''' first.
    ''' </summary>
    Private Sub CloseArchivingDlg()
        If (Me.ArchivingDlg.InvokeRequired) Then
            Dim d As New CloseDelegate(AddressOf ArchivingDlg.Close)
            Me.ArchivingDlg.Invoke(d)
        Else
            ArchivingDlg.Close()
        End If
    End Sub

    Private Delegate Sub ActivateDelegate()
    Private Sub ActivateArchivingDlg()
        If (Me.ArchivingDlg.InvokeRequired) Then
            Dim d As New ActivateDelegate(AddressOf ArchivingDlg.Activate)
            Me.ArchivingDlg.Invoke(d)
        Else
            ArchivingDlg.Activate()
        End If
    End Sub

    Private Delegate Sub BringToFrontDelegate()
    Private Sub BringToFrontArchivingDlg()
        If (Me.ArchivingDlg.InvokeRequired) Then
            Dim d As New BringToFrontDelegate(AddressOf ArchivingDlg.BringToFront)
            Me.ArchivingDlg.Invoke(d)
        Else
            ArchivingDlg.BringToFront()
        End If
    End Sub

    Private Delegate Sub RefreshDelegate()
    ''' <summary>
    ''' ActivateForm uses this wrapper to repaint the dialog before each update.
    ''' </summary>
    Private Sub RefreshArchivingDlg()
        If (Me.ArchivingDlg.InvokeRequired) Then
            Dim d As New RefreshDelegate(AddressOf ArchivingDlg.Refresh)
            Me.ArchivingDlg.Invoke(d)
        Else
            ArchivingDlg.Refresh()
        End If
    End Sub

    Private Delegate Sub UpdateItemDelegate(item As Object, documentState As ArchivingDlg.DocumentEmailState, errorText As String)
    Private Sub ArchivingDlg_UpdateItem(item As Object, documentState As ArchivingDlg.DocumentEmailState, errorText As String)
        If (Me.ArchivingDlg.InvokeRequired) Then
            Dim d As New UpdateItemDelegate(AddressOf Me.ArchivingDlg.UpdateItem)
            Me.ArchivingDlg.Invoke(d, New Object() {item, documentState, errorText})
        Else
            Me.ArchivingDlg.UpdateItem(item, documentState, errorText)
        End If
    End Sub

    Private Delegate Sub UpdateItemDelegate2(item As Object, documentState As ArchivingDlg.DocumentEmailState, importEmailResult As List(Of GartaNia.Client.Common.ImportResultItem))
    ''' <summary>
    ''' An overload that passes a list of ImportResultItem results instead of a single error text.
    ''' </summary>
    Private Sub ArchivingDlg_UpdateItem(item As Object, documentState As ArchivingDlg.DocumentEmailState, importEmailResult As List(Of GartaNia.Client.Common.ImportResultItem))
        If (Me.ArchivingDlg.InvokeRequired) Then
            Dim d As New UpdateItemDelegate2(AddressOf Me.ArchivingDlg.UpdateItem)
            Me.ArchivingDlg.Invoke(d, New Object() {item, documentState, importEmailResult})
        Else
            Me.ArchivingDlg.UpdateItem(item, documentState, importEmailResult)
        End If
    End Sub

    Private Delegate Sub UpdateArchivingActionDelegate(item As Object, archivingAction As String)
    Private Sub ArchivingDlg_UpdateArchivingAction(item As Object, archivingAction As String)
        If (Me.ArchivingDlg.InvokeRequired) Then
            Dim d As New UpdateArchivingActionDelegate(AddressOf Me.ArchivingDlg.UpdateArchivingAction)
            Me.ArchivingDlg.Invoke(d, New Object() {item, archivingAction})
        Else
            Me.ArchivingDlg.UpdateArchivingAction(item, archivingAction)
        End If
    End Sub

    Private Delegate Sub UpdateProgressDelegate(ByVal progressText As String, progressState As ArchivingDlg.ProgressState)
    Private Sub ArchivingDlg_UpdateProgress(ByVal progressText As String, progressState As ArchivingDlg.ProgressState)
        If (Me.ArchivingDlg.InvokeRequired) Then
            Dim d As New UpdateProgressDelegate(AddressOf Me.ArchivingDlg.UpdateProgress)
            Me.ArchivingDlg.Invoke(d, New Object() {progressText, progressState})
        Else
            Me.ArchivingDlg.UpdateProgress(progressText, progressState)
        End If
    End Sub

    Private Delegate Sub UpdateTitleDelegate(newTitle As String)
    Private Sub ArchivingDlg_UpdateTitle(newTitle As String)
        If (Me.ArchivingDlg.InvokeRequired) Then
            Dim d As New UpdateTitleDelegate(AddressOf Me.ArchivingDlg.UpdateTitle)
            Me.ArchivingDlg.Invoke(d, New Object() {newTitle})
        Else
            Me.ArchivingDlg.UpdateTitle(newTitle)
        End If
    End Sub

    Private Delegate Sub AddListDelegate(ByVal list As GartaNiaObjectList(Of OutlookItem), isShortcut As Boolean)
    ''' <summary>
    ''' Unlike the update methods, this does not wait for the dialog. If ArchivingDlg is still
    ''' Nothing, the list is silently ignored.
    ''' </summary>
    Public Sub AddListToArchivingDialog(ByVal list As GartaNiaObjectList(Of OutlookItem), isShortcut As Boolean)
        If Not Me.ArchivingDlg Is Nothing Then
            If (Me.ArchivingDlg.InvokeRequired) Then
                Dim d As New AddListDelegate(AddressOf Me.ArchivingDlg.AddList)
                Me.ArchivingDlg.Invoke(d, New Object() {list, isShortcut})
            Else
                Me.ArchivingDlg.AddList(list, isShortcut)
            End If
        End If
    End Sub

    Private Delegate Sub AddComposePdfListDelegate(ByVal list As GartaNiaObjectList(Of ComposePdf.ComposePdfOutputItem), isShortcut As Boolean)
    ''' <summary>
    ''' The same as the overload above, but for ComposePdf output items, forwarded to
    ''' AddComposePdfList.
    ''' </summary>
    Public Sub AddListToArchivingDialog(ByVal list As GartaNiaObjectList(Of ComposePdf.ComposePdfOutputItem), isShortcut As Boolean)
        If Not Me.ArchivingDlg Is Nothing Then
            If (Me.ArchivingDlg.InvokeRequired) Then
                Dim d As New AddComposePdfListDelegate(AddressOf Me.ArchivingDlg.AddComposePdfList)
                Me.ArchivingDlg.Invoke(d, New Object() {list, isShortcut})
            Else
                Me.ArchivingDlg.AddComposePdfList(list, isShortcut)
            End If
        End If
    End Sub


#End Region

    ''' <summary>
    ''' This only repaints the dialog. Any exception is swallowed so the update that follows still
    ''' runs.
    ''' </summary>
    Public Sub ActivateForm()
        If Not Me.ArchivingDlg Is Nothing Then
            Try
                RefreshArchivingDlg()
            Catch
            End Try
        End If
    End Sub

    Public Sub StartRunningArchivingDlg()
        ' Form.ActiveForm is the application's currently active form and can be Nothing.
        If Not TypeOf (Form.ActiveForm) Is Client.App.ProgressForm Then
            ' Save current active form
            ActiveForm = Form.ActiveForm
        End If

        Dim t As New Thread(AddressOf Me.Execute)
        ' As a background thread it does not keep the process alive, and it runs at AboveNormal
        ' priority.
        t.IsBackground = True
        t.Priority = ThreadPriority.AboveNormal

        t.Start()

        Try
            ' Wait until the dialog is created
            Dim attempts As Integer = 0

            ' Polls at most 20 times with 100 ms sleeps, about 2 seconds in total. If the dialog
            ' has not been shown by then, the method returns anyway, and later update calls wait
            ' in CheckWaitConversionDialog.
            While Me.ArchivingDlg Is Nothing And attempts < 20
                Thread.Sleep(100)
                attempts = attempts + 1
            End While
        Catch ex As Exception

        End Try

        ' Set even when the wait timed out or the dialog failed to open.
        _IsProgressRunning = True
    End Sub

    Public Sub CloseRunningArchivingDlg()
        ' If creation failed, ArchivingDlg stays Nothing. CloseArchivingDlg then throws, and both
        ' attempts are caught.
        Me.CheckWaitConversionDialog()
        ActivateForm()
        Try
            CloseArchivingDlg()
        Catch ex As Exception
            ' One retry after one second. A second failure is ignored, and the flag below is
            ' cleared either way.
            Thread.Sleep(1000)
            Try
                CloseArchivingDlg()
            Catch ex2 As Exception

            End Try
        End Try

        _IsProgressRunning = False
    End Sub

#Region "Exposed - Updating methods"

    ''' <summary>
    ''' Every update method uses the same sequence: wait for the dialog, repaint it, apply the
    ''' update, and retry once after one second. Exceptions never reach the caller.
    ''' </summary>
    Public Sub UpdateItem(item As Object, documentEmailState As ArchivingDlg.DocumentEmailState, errorText As String)
        Me.CheckWaitConversionDialog()
        ActivateForm()
        Try
            ArchivingDlg_UpdateItem(item, documentEmailState, errorText)
        Catch ex As Exception
            ' Try again -> sometimes threading issue
            Thread.Sleep(1000)
            Try
                ArchivingDlg_UpdateItem(item, documentEmailState, errorText)
            Catch ex2 As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' The same sequence as above, passing the import result list to the dialog.
    ''' </summary>
    Public Sub UpdateItem(item As Object, documentEmailState As ArchivingDlg.DocumentEmailState, importEmailResult As List(Of GartaNia.Client.Common.ImportResultItem))
        Me.CheckWaitConversionDialog()

        ActivateForm()
        Try
            ArchivingDlg_UpdateItem(item, documentEmailState, importEmailResult)
        Catch ex As Exception
            ' Try again -> sometimes threading issue
            Thread.Sleep(1000)
            Try
                ArchivingDlg_UpdateItem(item, documentEmailState, importEmailResult)
            Catch ex2 As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' The same sequence, setting the action text shown for one item.
    ''' </summary>
    Public Sub UpdateArchivingAction(item As Object, archivingAction As String)
        Me.CheckWaitConversionDialog()

        ActivateForm()
        Try
            ArchivingDlg_UpdateArchivingAction(item, archivingAction)
        Catch ex As Exception
            ' Try again -> sometimes threading issue
            Thread.Sleep(1000)
            Try
                ArchivingDlg_UpdateArchivingAction(item, archivingAction)
            Catch ex2 As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' The same sequence, passing the progress text and state to the dialog.
    ''' </summary>
    Public Sub UpdateProgress(ByVal progressText As String, progressState As ArchivingDlg.ProgressState)
        Me.CheckWaitConversionDialog()

        ActivateForm()
        Try
            ArchivingDlg_UpdateProgress(progressText, progressState)
        Catch ex As Exception
            ' Try again -> sometimes threading issue
            Thread.Sleep(1000)
            Try
                ArchivingDlg_UpdateProgress(progressText, progressState)
            Catch ex2 As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' The same sequence, changing the dialog's title.
    ''' </summary>
    Public Sub UpdateTitle(ByVal newTitle As String)
        Me.CheckWaitConversionDialog()

        ActivateForm()
        Try
            ArchivingDlg_UpdateTitle(newTitle)
        Catch ex As Exception
            ' Try again -> sometimes threading issue
            Thread.Sleep(1000)
            Try
                ArchivingDlg_UpdateTitle(newTitle)
            Catch ex2 As Exception

            End Try
        End Try
    End Sub

#End Region

End Class
End Namespace
