' Keeps the explorer form's desktop alerts and its drive-folder watch in step with the data behind
' them. Active alerts are loaded into the DesktopAlerts list, each shown as a toast and marked
' viewed. A click on an alert restores the window and selects the matching alert in the alert
' explorer, retrying once after a second if the selection did not take. For the drive folder, a
' FileSystemWatcher sets a shared flag under GartaniaDriveLockObject, and a 5-second UI timer
' consumes that flag and calls UpdateGartaniaDriveAlert. Folders that failed the check are
' remembered and skipped on later attempts.
Imports System.IO
Imports DevComponents.DotNetBar
Imports GartaNia.Client.CommonFunctions
Imports GartaNia.Client.UserInterface.Alert
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.Forms
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Functions
Imports GartaNia.Client.UI.GartaniaTreeView

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits FormBase

#Region "Members"
#End Region

#Region "Desktop alerts subitems"
    ''' <summary>
    ''' Rebuilds DesktopAlerts from scratch: the list is cleared first, so a failed load leaves it
    ''' empty or partly filled. Alerts with children collapse into one group item per event type,
    ''' carrying the child count and first child id; others wrap the alert itself. Failures are
    ''' logged, and failures of logging are swallowed.
    ''' </summary>
    Private Sub ReloadDesktopAlerts()
        Try
            'Load active alerts
            '-----------------------------------------------
            'Clear active alerts
            DesktopAlerts.Clear()
            'Load alerts
            Dim provider = Common.MyApplication.Provider.Clone()
            Dim active_alerts As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Alert.Alert) = Nothing
            ' The cloned provider is disposed in Finally even when loading throws, so the shared
            ' application provider is never disposed here.
            Try
                active_alerts = Fundamentals.Model.Alert.Alert.LoadActiveDesktop(provider)
            Finally
                provider?.Dispose()
                provider = Nothing
            End Try

            ' A Nothing result simply leaves the list empty.
            If (active_alerts IsNot Nothing) Then
                For Each alert As Global.GartaNia.Fundamentals.Model.Alert.Alert In active_alerts
                    If (alert.ChildItemsCount > 0) Then
                        Dim alert_desktop_item As AlertDesktopItem = AlertDesktopItem.CreatedGroupItem(alert.EventType)
                        alert_desktop_item.AlertDesktopItemImage = alert.Image
                        alert_desktop_item.ChildItemsCount = alert.ChildItemsCount
                        alert_desktop_item.FirstChildAlertId = alert.FirstChildAlertId
                        DesktopAlerts.Add(alert_desktop_item)
                    Else
                        Dim AlertAddItem As New AlertDesktopItem(alert)
                        DesktopAlerts.Add(AlertAddItem)
                    End If
                Next
            End If
        Catch ex As Exception
            Try
                LogException.LogFromClient(Common.MyApplication.Provider, ex.ToString, True)
            Catch
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Can be called off the UI thread; the disposed check comes first because invoking on a
    ''' disposed form would throw. Invoke is synchronous, so the caller waits until the toast has
    ''' been shown and marked viewed.
    ''' </summary>
    Private Sub Worker_ShowDesktopAlert(alert As AlertDesktopItem)
        Try
            If (IsGartaNiaDisposed()) Then
                Return
            End If

            'Check whether to switch to the correct thread
            If Me.InvokeRequired Then
                Dim d As New ShowDesktopAlertDelegate(AddressOf ShowDesktopAlert)
                Me.Invoke(d, New Object() {alert})
            Else
                ShowDesktopAlert(alert)
            End If
        Catch ex As Exception
            Try
                LogException.LogFromClient(Common.MyApplication.Provider, ex.ToString, True)
            Catch
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Shows one alert as a toast and then records it as viewed, so it is not offered again on the
    ''' next reload.
    ''' </summary>
    Private Sub ShowDesktopAlert(alert As AlertDesktopItem)
        If (alert Is Nothing) Then
            Return
        End If

        'Texts
        Dim title = FixHtmlText(alert.HeaderText)
        title = String.Concat("<div padding=""4,4,4,4""><b><font color=""White"">", title, "</font></b></div>")

        Dim text = alert.AlertDesktopItemMessage

        'Text
        Const iLenght As Integer = 200
        If (text Is Nothing) Then
            text = String.Empty
        End If
        ' Truncates before escaping: a 250-character message becomes its first 200 characters plus
        ' "...", 203 in all, and escaping may then lengthen it further.
        If (Not String.IsNullOrEmpty(text) AndAlso text.Length > iLenght) Then
            text = text.Substring(0, iLenght) + "..."
        End If

        'Get timeout (how long does the desktop alert have to be visible)
        Dim timeout As Integer = 5
        ' Default visibility is 5; missing-files drive alerts get 30 so they stay visible longer.
        Dim eventTypeId As AlertEventType = alert.GetEventType()
        If eventTypeId = AlertEventType.GartaniaDriveMissingFilesAlert Then
            timeout = 30
        End If
        'Show desktop alert (as a Windows toast alert) and set the time how long it must be visible.

        CommonFunctions.DesktopAlertShow(FixHtmlText(text), "GartaNia", alert.AlertImage, timeout)

        'Mark as viewed
        Try
            ' A group item marks every desktop alert of its event type for the current user as
            ' viewed, while a single item is marked by its own id.
            If (alert.IsAlertGroupItem) Then
                Dim group_provider = Common.MyApplication.Provider.Clone()
                Try
                    Fundamentals.Model.Alert.Alert.MarkDesktopAlertGroupAsViewed(group_provider, Common.MyApplication.Provider.UserId, alert.GetEventType())
                Finally
                    group_provider?.Dispose()
                    group_provider = Nothing
                End Try
            Else
                Dim provider = Common.MyApplication.Provider.Clone()
                Try
                    Fundamentals.Model.Alert.Alert.MarkDesktopAlertAsViewed(provider, alert.AlertDesktopItemId)
                Finally
                    provider?.Dispose()
                    provider = Nothing
                End Try
            End If
        Catch ex As Exception
            ' Logging uses its own cloned provider, and any error while logging is swallowed, so
            ' the toast path never throws.
            Try
                Dim provider = Common.MyApplication.Provider.Clone()
                LogException.LogFromClient(provider, ex.ToString, True)
                provider?.Dispose()
                provider = Nothing
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Restores a minimized window first. A positive id is looked up in DesktopAlerts and either
    ''' followed or located, depending on IsFollowAllowed. A zero or negative id falls back to the
    ''' first group item and locates its first child.
    ''' </summary>
    Private Sub DesktopAlertClicked(alertId As Int64)
        'Show alerts app
        Try
            If (WindowState = FormWindowState.Minimized) Then
                UpdateGartaNiaWindowState(True, False)
            End If
        Catch
        End Try

        'Locate alert if possible..
        If (alertId > 0) Then
            ' If the id is no longer in the list, for example after a reload, nothing happens
            ' beyond restoring the window.
            Dim alert = DesktopAlerts.Where(Function(e) e.AlertDesktopItemId = alertId).FirstOrDefault()
            If (alert IsNot Nothing) Then
                If (alert.IsFollowAllowed()) Then
                    FollowAlert(alert.GetAlert)
                Else
                    LocateAlertInAlertList(alert.GetAlert)
                End If
            End If
        Else
            'Select grouped alerts if nothing is selected
            Dim alert As AlertDesktopItem = DesktopAlerts.Where(Function(e) e.IsAlertGroupItem).FirstOrDefault()
            If (alert IsNot Nothing AndAlso alert.FirstChildAlertId > 0) Then
                LocateAlertInAlertList(alert.FirstChildAlertId)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Delegates to the id overload, which ignores non-positive ids.
    ''' </summary>
    Private Sub LocateAlertInAlertList(alert As Fundamentals.Model.Alert.Alert)
        If (alert Is Nothing) Then
            Return
        End If

        LocateAlertInAlertList(alert.AlertId)
    End Sub
    Private Sub LocateAlertInAlertList(alertId As Integer)
        ' Ids of zero or less mean there is nothing to locate.
        If (alertId <= 0) Then
            Return
        End If

        'Show tasks-tab 
        OpenTasksTab()

        'Let the explorers not respond to the select event.
        Common.MyApplication.ExplorerManager.RespondToSelect = False
        ' RespondToSelect stays False while the selection is made programmatically, and the
        ' Finally restores it even when an error dialog is shown.
        Try
            Dim activeNode As Boolean = False

            'Add Active alerts node
            If TaskListTree IsNot Nothing Then
                ' Selection is attempted only when the active-alerts node could be located.
                activeNode = TaskListTree.LocateActiveAlertsNode()
            End If

            If (activeNode AndAlso AlertExplorer IsNot Nothing) Then
                Dim itemSelected As Boolean = False

                ' The selection is read back to confirm it. If the item is not yet in the
                ' explorer, the selected alert differs and the retry timer below is started.
                AlertExplorer.SelectItem(alertId, NodeType.AlertChild)
                Dim selectedAlert As Fundamentals.Model.Alert.Alert = AlertExplorer.GetSelectedAlert()
                If (selectedAlert IsNot Nothing AndAlso selectedAlert.AlertId = alertId) Then
                    itemSelected = True
                End If

                If (Not itemSelected) Then
                    ' One-shot retry after 1000 ms with the id boxed in Tag as Integer. By the
                    ' time it fires, RespondToSelect is True again, so explorers do react to that
                    ' select.
                    Dim SelectAlertTimer = New System.Windows.Forms.Timer
                    SelectAlertTimer.Tag = alertId
                    SelectAlertTimer.Interval = 1000
                    SelectAlertTimer.Start()
                    AddHandler SelectAlertTimer.Tick, AddressOf SelectAlertTimer_Tick
                End If
            End If

        Catch ex As Exception
            Dim msg = New ExceptionMessage(ex, ExceptionMessageDialogImage.Information)
            msg.ShowDialog()
        Finally
            Common.MyApplication.ExplorerManager.RespondToSelect = True
        End Try
    End Sub
    ''' <summary>
    ''' Stops the timer on its first tick, so each retry timer selects at most once.
    ''' </summary>
    Private Sub SelectAlertTimer_Tick(sender As Object, e As EventArgs)
        Dim selectTimer As System.Windows.Forms.Timer = TryCast(sender, System.Windows.Forms.Timer)
        If (selectTimer IsNot Nothing) Then
            selectTimer.Stop()

            ' Guards against a Tag that is not the boxed Integer set by LocateAlertInAlertList.
            If (selectTimer.Tag IsNot Nothing AndAlso TypeOf (selectTimer.Tag) Is Integer) Then
                Dim alertId As Integer = CInt(selectTimer.Tag)
                If (alertId >= 0) Then
                    If (AlertExplorer IsNot Nothing) Then
                        AlertExplorer.SelectItem(alertId, NodeType.AlertChild)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Escapes only angle brackets so text shows literally in the markup-capable alert; for
    ''' example, "a&lt;b&gt;" becomes "a&amp;lt;b&amp;gt;". Null or empty input is returned
    ''' unchanged.
    ''' </summary>
    Private Function FixHtmlText(ByVal text As String) As String
        If (Not String.IsNullOrEmpty(text)) Then
            text = text.Replace("<", "&lt;")
            text = text.Replace(">", "&gt;")
        End If
        Return text
    End Function

#End Region

#Region "Alerts app"
    ''' <summary>
    ''' Closes the notification popup, then switches to the tasks tab and selects its active-alerts
    ''' node.
    ''' </summary>
    Private Sub OnAlertNotificationTaskTabOpen(sender As Object, e As EventArgs)
        AlertNotificationsButtonItem.ClosePopup()
        OpenTasksTab()
        If TaskListTree IsNot Nothing Then
            TaskListTree.LocateActiveAlertsNode()
        End If
    End Sub
    Private Sub OnAlertNotificationClosePopup(sender As Object, e As EventArgs)
        AlertNotificationsButtonItem.ClosePopup()
    End Sub
    ''' <summary>
    ''' Re-parents the notification container into the popup container, removing it first so it is
    ''' added only once. It then places the container at the client origin and sizes the popup to
    ''' fit it exactly.
    ''' </summary>
    Private Sub OnAlertNotificationControlSizeChanged(sender As Object, e As System.EventArgs)
        Dim alertContainer = AlertNotificationsButtonItem.PopupContainerControl

        If (alertContainer.Controls.Contains(AlertNotificationContainer)) Then
            alertContainer.Controls.Remove(AlertNotificationContainer)
        End If
        alertContainer.Controls.Add(AlertNotificationContainer)

        AlertNotificationContainer.Location = alertContainer.ClientRectangle.Location
        alertContainer.ClientSize = AlertNotificationContainer.Size

        ' Diagnostic output of both sizes for checking that the popup matches its content.
        Console.WriteLine(String.Format("GartaniaExplorerAlert: Size={0} x {1}", AlertNotificationContainer.Size.Width, AlertNotificationContainer.Size.Height))
        Console.WriteLine(String.Format("GartaniaExplorerAlert: after: Container ClientSize={0} x {1}", alertContainer.ClientSize.Width, alertContainer.ClientSize.Height))
    End Sub

#End Region

#Region "GartaniaDrive folder"
    ''' <summary>
    ''' Created once by GartaniaDriveWorkerStart; later calls reuse them.
    ''' </summary>
    Private WithEvents GartaniaDriveFolderWatcher As FileSystemWatcher
    Private WithEvents GartaniaDriveTimer As System.Windows.Forms.Timer

    ''' <summary>
    ''' Lazily created, so this property never returns Nothing.
    ''' </summary>
    Private ReadOnly Property ListWrongWatchFolder As List(Of String)
        Get
            If (_ListWrongWatchFolder Is Nothing) Then
                _ListWrongWatchFolder = New List(Of String)
            End If
            Return _ListWrongWatchFolder
        End Get
    End Property

    ''' <summary>
    ''' Adds each failing path only once.
    ''' </summary>
    Private Sub ListWrongWatchFolderAddWrongPath(ByVal watchFolder As String)
        If ListWrongWatchFolder IsNot Nothing AndAlso Not ListWrongWatchFolder.Contains(watchFolder) Then
            ListWrongWatchFolder.Add(watchFolder)
        End If
    End Sub

    ''' <summary>
    ''' Returns False for an empty path or one already known to fail. A False result from
    ''' GartaniaDrive, or an access-denied error (which also shows a warning), blacklists the path.
    ''' Other exceptions are only logged, so that path is tried again on the next call.
    ''' </summary>
    Private Function CheckAndCreateWatchFolder(ByVal watchFolder As String) As Boolean
        Dim Result As Boolean
        If String.IsNullOrEmpty(watchFolder) Then Return False

        Result = False
        If ListWrongWatchFolder IsNot Nothing AndAlso ListWrongWatchFolder.Contains(watchFolder) Then Return False
        Try
            If Not GartaniaDrive.CheckAndCreateWatchFolder(Common.MyApplication.Provider, watchFolder) Then
                ListWrongWatchFolderAddWrongPath(watchFolder)
                Return False
            End If
            Result = True
        Catch ex As UnauthorizedAccessException
            Try
                ListWrongWatchFolderAddWrongPath(watchFolder)
                Dim message As String = Label.GetLabel("@General_NoAccessToFolderCheckSetting", watchFolder, "@Settings_ImportPath")
                Dim detail As String = ex.ToString()
                Dim msg = New ExceptionMessage(message, detail, ExceptionMessageDialogImage.Warning)
                msg.ShowDialog()
            Catch
            End Try
            Result = False
        Catch ex As Exception
            Fundamentals.Model.Log.LogException.LogFromClient(Common.MyApplication.Provider, ex.ToString, True)
            Result = False
        End Try

        Return Result
    End Function

    ''' <summary>
    ''' Resolves the watch folder and, if it checks out, starts the poll timer and the watcher. Each
    ''' is created only when its field is Nothing, so repeated calls add no duplicate handlers.
    ''' </summary>
    Public Sub GartaniaDriveWorkerStart()
        Dim WatchFolder As String = GartaniaDrive.GetWatchFolder(Common.MyApplication.Provider, True)
        'FileOutput
        Try
            ' Optional trace written only when the debug marker file exists; any error in tracing
            ' is ignored.
            If (General.Debug_CheckExistsDebugFile("DEBUG_116273.txt")) Then
                Dim info = String.Format("GartaniaDriveWorkerStart: {0}", WatchFolder)
                Dim FolderInfo = New System.IO.DirectoryInfo(WatchFolder)
                If (FolderInfo IsNot Nothing) Then
                    info = info + vbNewLine + String.Format("FolderInfo.FullName: {0}", FolderInfo.FullName)
                End If

                General.Debug_CheckExistsDebugFileAndTrackToIt(info, "DEBUG_116273.txt")
            End If
        Catch ex As Exception
        End Try
        'FileOutput
        If CheckAndCreateWatchFolder(WatchFolder) Then

            If Me.GartaniaDriveTimer Is Nothing Then
                GartaniaDriveTimer = New System.Windows.Forms.Timer()
                ' Five-second poll: file events arriving within one interval collapse into a
                ' single update.
                GartaniaDriveTimer.Interval = 5000
                GartaniaDriveTimer.Enabled = True
                AddHandler GartaniaDriveTimer.Tick, AddressOf OnGartaniaDriveTimerRaised
                GartaniaDriveTimer.Start()
            End If

            ' Only creations and deletions are watched; changes to or renames of existing files do
            ' not set the flag.
            If GartaniaDriveFolderWatcher Is Nothing AndAlso Not String.IsNullOrEmpty(WatchFolder) Then
                Try
                    GartaniaDriveFolderWatcher = New FileSystemWatcher
                    GartaniaDriveFolderWatcher.Path = WatchFolder
                    AddHandler GartaniaDriveFolderWatcher.Created, AddressOf OnGartaniaDriveWatcherRaised
                    AddHandler GartaniaDriveFolderWatcher.Deleted, AddressOf OnGartaniaDriveWatcherRaised
                    GartaniaDriveFolderWatcher.EnableRaisingEvents = True
                Catch ex As System.IO.FileNotFoundException
                    Try
                        If GartaniaDriveFolderWatcher IsNot Nothing Then
                            GartaniaDriveFolderWatcher.EnableRaisingEvents = False
                        End If
                        ListWrongWatchFolderAddWrongPath(WatchFolder)
                        Dim message As String = Label.GetLabel("@General_NoAccessToFolderCheckSetting", WatchFolder, "@Settings_ImportPath")
                        Dim detail As String = ex.ToString()
                        Dim msg = New ExceptionMessage(message, detail, ExceptionMessageDialogImage.Warning)
                        msg.ShowDialog()
                    Catch
                    End Try
                Catch ex As Exception
                    Fundamentals.Model.Log.LogException.LogFromClient(Common.MyApplication.Provider, ex.ToString, True)
                End Try
            End If
        End If
    End Sub


    ''' <summary>
    ''' Watcher events arrive on pool threads, so the handler only sets the shared flag under the
    ''' lock and leaves the UI work to the timer.
    ''' </summary>
    Private Sub OnGartaniaDriveWatcherRaised(ByVal source As Object, ByVal e As FileSystemEventArgs)
        SyncLock GartaniaDriveLockObject
            GartaniaDriveContentChanged = True
        End SyncLock
    End Sub

    ''' <summary>
    ''' Runs on the UI thread. The flag is tested and cleared atomically, and the update runs
    ''' outside the lock so watcher events are not blocked meanwhile. For example, 20 files created
    ''' within one interval cause one UpdateGartaniaDriveAlert call.
    ''' </summary>
    Private Sub OnGartaniaDriveTimerRaised(ByVal sender As Object, ByVal e As EventArgs)
        Dim fireEvent As Boolean = False
        SyncLock GartaniaDriveLockObject
            If GartaniaDriveContentChanged Then
                GartaniaDriveContentChanged = False
                fireEvent = True
            End If
        End SyncLock

        If fireEvent Then
            UpdateGartaniaDriveAlert()
        End If
    End Sub
#End Region

End Class
End Namespace
