' Shows the number of pending alerts on the Windows taskbar overlay and on the ribbon's Task tab
' and button, and moves the explorer to whatever an alert points at. ShowHideAlertTaskbarMark
' moves the call onto the form's thread; the ribbon marks are updated there before the taskbar
' overlay. FollowAlert sends each alert to a follow function chosen by its event type, and each of
' those returns whether it got anywhere. Only after a successful follow is the alert reloaded and
' stamped as followed by the user. Agenda alerts are located through the Agenda tab and browser,
' while journalized and signing alerts are located as documents in the tree explorer.
Imports GartaNia
Imports GartaNia.Fundamentals
Imports GartaNia.Functions.Permission
Imports GartaNia.Client.UserInterface.Search
Imports GartaNia.Client.Common
Imports GartaNia.Client.BeforeUpgrade
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.ActionModel
Imports GartaNia.Client.Forms
Imports GartaNia.Client.UserService
Imports GartaNia.Client.UserInterface.Agenda
Imports GartaNia.Client.ClientSegments.Search
Imports System.Threading
Imports GartaNia.Client.UI
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Alert
Imports System.Windows.Automation
Imports GartaNia.Client.Utilities

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits GartaNia.Client.UserInterface.BaseClasses.FormBase
    Implements IMessageFilter, IHiddableForm, IHotKeysDefinable


#Region "Override methods"

    ''' <summary>
    ''' Can be called from any thread. The count goes through Invoke so every control change runs on
    ''' the form's thread. Exceptions are logged and swallowed, and the inner Try stops a logging
    ''' failure from escaping as well.
    ''' </summary>
    Public Sub ShowHideAlertTaskbarMark(ByVal alertsCount As Integer)
        Try
            ' Checked first because invoking on a disposed form would throw instead of doing
            ' nothing.
            If Me.IsGartaNiaDisposed() Then Exit Sub
            If Me.InvokeRequired Then
                Dim d As New ShowHideAlertMarkInTaskbarDelegate(AddressOf ShowHideAlertMarkInTaskbar)
                ' Invoke is synchronous, so a background caller waits until both marks are
                ' updated.
                Me.Invoke(d, alertsCount)
            Else
                ShowHideAlertMarkInTaskbar(alertsCount)
            End If
        Catch ex As Exception
            'ignore
            Try
                Log.LogException.LogFromClient(MyApplication.Provider, ex.ToString, True)
            Catch
            End Try
        End Try
    End Sub

    Private Sub ShowHideAlertMarkInTaskbar(ByVal alertsCount As Integer)
        ' The ribbon's mark (the Task tab and button) goes with the taskbar's, on the form's thread.
        ShowHideAlertMarkInRibbon(alertsCount)
        Try
            ' The overlay is only touched where the taskbar API reports support; elsewhere only
            ' the ribbon mark, already updated above, reflects the count.
            If Microsoft.WindowsAPICodePack.Taskbar.TaskbarManager.IsPlatformSupported Then
                If alertsCount > 0 Then
                    'Show remind icon in taskbar
                    Dim alertIcon As System.Drawing.Icon = Icon.FromHandle(My.Resources.Alarm_red_16x16.GetHicon)
                    ' A new icon is built from the red alarm bitmap on each call with a positive
                    ' count; passing Nothing in the other branch removes the overlay.
                    Microsoft.WindowsAPICodePack.Taskbar.TaskbarManager.Instance.SetOverlayIcon(alertIcon, String.Empty)
                Else
                    'Clear remind icon in taskbar
                    Microsoft.WindowsAPICodePack.Taskbar.TaskbarManager.Instance.SetOverlayIcon(Nothing, Nothing)
                End If
            End If
        Catch ex As Exception
            'ignore
            Try
                Log.LogException.LogFromClient(MyApplication.Provider, ex.ToString, True)
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Show or hide the number of alerts on the Task button as well as the Task tab
    ''' </summary>
    ''' <param name="alertsCount"></param>
    ''' <remarks></remarks>
    Private Sub ShowHideAlertMarkInRibbon(ByVal alertsCount As Integer)
        Try
            ' A zero or negative count takes the clearing branch.
            If alertsCount > 0 Then
                ' The offset is only set when a mark is shown and is not reset when the mark is
                ' cleared.
                TaskButtonItem.NotificationMarkOffset = New Point(-1, 0)
                'Show alerts count on Task tab
                If alertsCount < MAX_NOTIFICATION_MARK_NUMBER Then
                    'Display the actual alerts count
                    TaskTabItem.NotificationMarkText = alertsCount.ToString
                    ' Below the limit the plain count is shown with size 0; for example, 5 alerts
                    ' show "5" on both the tab and the button.
                    TaskTabItem.NotificationMarkSize = 0
                    'Show alerts count on Task button
                    TaskButtonItem.NotificationMarkText = alertsCount.ToString
                    TaskButtonItem.NotificationMarkSize = 0
                Else
                    'Limit the number of alert displayed
                    TaskTabItem.NotificationMarkText = MAX_NOTIFICATION_MARK_NUMBER.ToString + "+"
                    ' The comparison above is strict, so a count equal to
                    ' MAX_NOTIFICATION_MARK_NUMBER already lands here and shows the constant
                    ' followed by "+", with a fixed mark size of 22 instead of 0. The size is not
                    ' reset when the mark is cleared.
                    TaskTabItem.NotificationMarkSize = 22
                    'Show alerts count on Task button
                    TaskButtonItem.NotificationMarkText = MAX_NOTIFICATION_MARK_NUMBER.ToString + "+"
                    TaskButtonItem.NotificationMarkSize = 22
                End If
            Else
                'Clear number of alerts on Task tab
                TaskTabItem.NotificationMarkText = String.Empty
                'Clear number of alerts on Task button 
                TaskButtonItem.NotificationMarkText = String.Empty
            End If
            ' Tab, panel, ribbon and button are each repainted so the new mark text shows on all
            ' of them at once.
            TaskTabItem.Refresh()
            TaskRibbonPanel.Refresh()
            MainRibbon.Refresh()
            TaskButtonItem.Refresh()

            ' The navigation pane recalculates its layout before its own repaint, so a change in
            ' mark size is laid out before it is drawn.
            MainNavigationPane.RecalcLayout()

            MainNavigationPane.Refresh()
        Catch ex As Exception
            'ignore
            Try
                Log.LogException.LogFromClient(MyApplication.Provider, ex.ToString, True)
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing for Nothing or for alerts that don't allow following. Event types without a
    ''' case leave followSuccess False, so they are never marked as followed.
    ''' </summary>
    Public Sub FollowAlert(ByVal alert As Fundamentals.Model.Alert.Alert)
        If alert Is Nothing Then Exit Sub
        If alert.IsFollowAllowed() = False Then Exit Sub
        Dim followSuccess As Boolean = False

        Select Case alert.EventType
            Case Enums.AlertEventType.System
                ' System alerts always return False here, so they are never stamped as followed.
                followSuccess = FollowSystemAlert(alert)
            Case Enums.AlertEventType.AgendaInternalPublishedDocumentUpdated
                followSuccess = FollowAgendaInternalPublishedDocumentUpdatedAlert(alert)
            Case Enums.AlertEventType.AgendaItemJournalized
                followSuccess = FollowAgendaItemJournalizedAlert(alert)
            Case Enums.AlertEventType.Signing
                followSuccess = FollowSigningAlert(alert)
            Case Enums.AlertEventType.AlertNotification
                followSuccess = FollowAlertNotification(alert)
        End Select
        If followSuccess Then
            Try
                'Mark the alert as FollowedByUser
                alert = Fundamentals.Model.Alert.Alert.LoadById(MyApplication.Provider, alert.AlertId)
                If Not alert Is Nothing Then
                    If alert.EventType = Enums.AlertEventType.AgendaInternalPublishedDocumentUpdated Then
                        ' Published-document-updated alerts also get an expiry one day after being
                        ' followed. All times are UTC.
                        alert.Expire = Date.UtcNow.AddDays(1)
                    End If
                    alert.LinkFollowedByUser = Date.UtcNow
                    alert.Save()
                End If

            Catch ex As Exception
                ' A save failure is reported in a dialog, but the navigation that already happened
                ' is kept.
                Dim userControl As New ExceptionMessage(ex, ExceptionMessageDialogImage.Error)
                userControl.ShowDialog()
            End Try
        End If
    End Sub

#End Region
    '___________________________________________________________________________________________________
    '   Method: FollowSystemAlert
    '___________________________________________________________________________________________________
    Private Function FollowSystemAlert(ByVal alert As Fundamentals.Model.Alert.Alert) As Boolean
        ' No navigation exists for system alerts, which keeps FollowAlert from saving them.
        Return False
    End Function

#Region "Agenda"
    ''' <summary>
    ''' Closes the Start menu first, then switches views by raising a mouse click on the Task
    ''' button, so the same handler as a user click runs. The button is made visible before the
    ''' click, and nothing happens if the task list is already showing.
    ''' </summary>
    Private Sub OpenTasksTab()
        'Collapse Start button if needed
        If StartButton.Expanded = True Then
            StartButton.Expanded = False
        End If
        'Swtich to Tasks tab
        If TaskList Is Nothing OrElse TaskList.Visible = False Then
            If TaskButtonItem.Visible = False Then
                TaskButtonItem.Visible = True
            End If
            TaskButtonItem.RaiseClick(DevComponents.DotNetBar.eEventSource.Mouse)
        End If
    End Sub
    ''' <summary>
    ''' Works the same way as OpenTasksTab, but for the Agenda button and the AgendaExplorer.
    ''' </summary>
    Private Sub OpenAgendaTab()
        'Collapse Start button if needed
        If StartButton.Expanded = True Then
            StartButton.Expanded = False
        End If
        'Swtich to Agenda tab
        If Me.AgendaExplorer Is Nothing OrElse Me.AgendaExplorer.Visible = False Then
            If AgendaButtonItem.Visible = False Then
                AgendaButtonItem.Visible = True
            End If
            AgendaButtonItem.RaiseClick(DevComponents.DotNetBar.eEventSource.Mouse)
        End If
    End Sub
    '___________________________________________________________________________________________________
    '   Method: FollowAgendaInternalPublishedDocumentUpdatedAlert
    '___________________________________________________________________________________________________
    Private Function FollowAgendaInternalPublishedDocumentUpdatedAlert(ByVal alert As Fundamentals.Model.Alert.Alert) As Boolean
        ' The type test guards the DirectCast below, so a mismatched alert returns False instead
        ' of throwing.
        If alert Is Nothing OrElse Not TypeOf alert Is AgendaInternalPublishedDocumentUpdatedAlert Then Return False
        Dim agendaAlert As AgendaInternalPublishedDocumentUpdatedAlert = DirectCast(alert, AgendaInternalPublishedDocumentUpdatedAlert)

        If agendaAlert.AgendaMeetingId <= 0 Then Return False
        ' The location check shows its own message box on failure, so this function just returns
        ' False.
        If CheckAgendaInternalPublishedDocumentUpdatedAlertForLocation(agendaAlert) = False Then Return False
        Dim success As Boolean = False
        'Show Agenda tab
        OpenAgendaTab()
        'So that there is no NodeChildren reload
        MyApplication.ExplorerManager.RespondToSelect = False
        ' RespondToSelect, switched off above, is restored in the Finally block even when locating
        ' or selecting throws.
        Try
            Dim isAvailableAgendaCommittee As Boolean = False
            ' If the tree or the meeting is missing, isAvailableAgendaCommittee stays False and
            ' the function returns False without a message.
            If Not AgendaTree Is Nothing AndAlso Not agendaAlert.AgendaMeeting(True) Is Nothing Then
                'Locate the Published Committees Node of an Agenda Committee
                isAvailableAgendaCommittee = AgendaTree.LocateAgendaPublishedCommitee(agendaAlert.AgendaMeeting(True).AgendaCommitteeId, Enums.AgendaCommitteeChild.AgendaPublishedCommitee)
                'Display the Committees
                HideExplorerInDocumentArea(Me.AgendaExplorer)
                CreateAgendaBrowserIfNotExists()
                If Not Me.AgendaBrowser Is Nothing Then Me.AgendaBrowser.UpdateExplorerTypeAfterTreeSelectionChanged()
                Me.ShowAgendaBrowser()
            End If
            ' The meeting is only selected when the committee's published node was found. Only
            ' this path sets success.
            If isAvailableAgendaCommittee = True AndAlso Not AgendaBrowser Is Nothing Then
                AgendaBrowser.SelectItem(agendaAlert.AgendaMeetingId, Enums.NodeType.Meeting)
                success = True
            End If
        Catch ex As Exception
            Dim userControl As New ExceptionMessage(ex, ExceptionMessageDialogImage.Error)
            userControl.ShowDialog()
        Finally
            MyApplication.ExplorerManager.RespondToSelect = True
        End Try
        Return success
    End Function

    ''' <summary>
    ''' Runs three checks in order: the meeting still exists, its committee still exists, and the
    ''' current user has LoadAgenda permission on that committee. The first check that fails picks
    ''' the message, and the result is False.
    ''' </summary>
    Private Function CheckAgendaInternalPublishedDocumentUpdatedAlertForLocation(ByVal agendaAlert As AgendaInternalPublishedDocumentUpdatedAlert) As Boolean
        Dim canGenerateLocation As Boolean = True
        Dim errorMessage As String = String.Empty
        If agendaAlert.AgendaMeeting(True) Is Nothing Then
            'The meeting was delete or moved
            canGenerateLocation = False
            errorMessage = Label.GetLabel("@Agenda_MeetingEitherMovedOrDeleted", agendaAlert.MeetingTitle)
        Else
            'Check the user has permission to Read on the meeting
            Dim userId As Integer = MyApplication.Provider.UserId
            Dim agendaCommittee As Fundamentals.Model.Agenda.Committee = agendaAlert.AgendaMeeting(True).AgendaCommitee(True)
            If agendaCommittee Is Nothing Then
                'The committee was delete or moved
                canGenerateLocation = False
                errorMessage = Label.GetLabel("@Agenda_CommitteeEitherMovedOrDeleted", agendaAlert.MeetingTitle)
            Else
                Dim committeeId As Integer = agendaCommittee.Id
                If AgendaPemissionCache.CheckAgendaPermission(MyApplication.Provider, userId, committeeId, Enums.[Function].LoadAgenda) = False Then
                    canGenerateLocation = False
                    errorMessage = Label.GetLabel("@Agenda_NoPermissionsAccessCommittee", agendaAlert.MeetingTitle)
                End If
            End If
        End If

        If canGenerateLocation = False Then
            ' The user sees why the alert can't be followed; the caller only gets the Boolean.
            MsgBox(errorMessage, MsgBoxStyle.Critical, Label.GetLabel("@Agenda_ConflictWithAlert"), Nothing)
        End If

        Return canGenerateLocation
    End Function

    '___________________________________________________________________________________________________
    '   Method: FollowAgendaItemJournalizedAlert
    '___________________________________________________________________________________________________
    Private Function FollowAgendaItemJournalizedAlert(ByVal alert As Fundamentals.Model.Alert.Alert) As Boolean
        ' The journalized alert's EventRecordId is used as a document id and loaded with every
        ' optional flag False.
        If alert Is Nothing OrElse Not TypeOf alert Is AgendaItemJournalizedAlert Then Return False
        Dim agendaAlert As AgendaItemJournalizedAlert = DirectCast(alert, AgendaItemJournalizedAlert)
        If agendaAlert.EventRecordId <= 0 Then Return False
        Dim documentModel As Document = Document.LoadById(My.MyApplication.Provider, agendaAlert.EventRecordId, False, False, False, False, False, False, False)
        'Document (internal or external but not archive) can be downloaded by any user that has access to that Document
        Dim isValidToViewDocument As DocumentAction.ReasonForbiddenShow = DocumentAction.CanViewDocument(documentModel)
        ' Continues when viewing is allowed, and also when the reason is NotExist, which leaves
        ' that case to LocateDocumentInOuTreeExplorer. Any other forbidden reason returns False
        ' without a message.
        If isValidToViewDocument = DocumentAction.ReasonForbiddenShow.None OrElse _
            isValidToViewDocument = DocumentAction.ReasonForbiddenShow.NotExist Then
            Dim result As Boolean = False
            Try
                ' The Boolean arguments are the same as in FollowSigningAlert, so both kinds of
                ' alert locate their document the same way.
                result = LocateDocumentInOuTreeExplorer(documentModel, False, True)
            Catch ex As Exception
                Dim userControl As New ExceptionMessage(ex, ExceptionMessageDialogImage.Error)
                userControl.ShowDialog()
            End Try
            Return result
        End If
        Return False
    End Function

    ''' <summary>
    ''' Follows the same path as FollowAgendaItemJournalizedAlert, except that the document comes
    ''' from the alert's Document property after a positive DocumentId check.
    ''' </summary>
    Private Function FollowSigningAlert(ByVal alert As Fundamentals.Model.Alert.Alert) As Boolean
        If alert Is Nothing OrElse Not TypeOf alert Is SigningAlert Then Return False
        Dim signAlert As SigningAlert = DirectCast(alert, SigningAlert)
        If signAlert.DocumentId <= 0 Then Return False
        Dim documentModel As Document = signAlert.Document(True)
        'Document (internal or external but not archive) can be downloaded by any user that has access to that Document
        Dim isValidToViewDocument As DocumentAction.ReasonForbiddenShow = DocumentAction.CanViewDocument(documentModel)
        If isValidToViewDocument = DocumentAction.ReasonForbiddenShow.None OrElse _
            isValidToViewDocument = DocumentAction.ReasonForbiddenShow.NotExist Then
            Dim result As Boolean = False
            Try
                result = LocateDocumentInOuTreeExplorer(documentModel, False, True)
            Catch ex As Exception
                Dim userControl As New ExceptionMessage(ex, ExceptionMessageDialogImage.Error)
                userControl.ShowDialog()
            End Try
            Return result
        End If
        Return False
    End Function

#End Region

End Class
End Namespace
