' Drives the agenda and alert parts of the explorer form. UpdateAgendaButtonActions turns a
' meeting's status into the text, job and image of the lock, unlock and start/end ribbon buttons.
' The Can… and Has… predicates decide whether agenda committees and items may be created, viewed,
' edited, deleted, checked in or have a checkout undone. The agenda explorer and tree events pass
' the current tree selection to CheckAgendaRibbonButtons, and a meeting double-click opens its
' details through an AgendaAction. A BackgroundWorker loop calls ReloadAndUpdateAlertsInfo, which
' fetches the new-alert count through a cloned provider and marshals the badge drawing onto the UI
' thread with Invoke.
Imports GartaNia.Functions.FolderTree
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports GartaNia.Client.UI.Views
Imports System.Windows.Forms
Imports GartaNia.Client.UserInterface.Controls
Imports DevComponents.DotNetBar.SuperGrid
Imports GartaNia.Client.UserInterface.Controls.Dialogs
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Functions
Imports GartaNia.Client.UserInterface.Forms.Document
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Document
Imports GartaNia.Functions.Common
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Functions.BackgroundTasks
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Functions.StringHelper
Imports GartaNia.Client.UserInterface.Common
Imports System.ComponentModel
Imports GartaNia.Fundamentals.Extensions
Imports GartaNia.Client.UserInterface.Reporting
Imports GartaNia.Client.UserInterface.Controls.Interfaces
Imports GartaNia.Functions.Agenda
Imports GartaNia.Functions.Permission
Imports GartaNia.Client.UserInterface.Dialogs
Imports GartaNia.Client.UserInterface.Agenda
Imports GartaNia.Client.Common

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits FormBase
    Implements IHiddableForm, IHotKeysDefinable, IMessageFilter

#Region " Agenda Ribbon Buttons "
    ''' <summary>
    ''' Update name and label for agenda lock/unlock button depending on agenda status.
    ''' </summary>
    ''' <param name="meeting">Currently selected agenda meeting</param>
    ''' <remarks></remarks>
    Private Sub UpdateAgendaButtonActions(ByVal meeting As Model.Agenda.AgendaMeeting)
        ' A missing meeting leaves all three buttons exactly as they were.
        If meeting Is Nothing Then Exit Sub

        ' If meeting is created and agenda is not locked.
        If meeting.Status = Fundamentals.Model.Agenda.AgendaMeetingStatus.NEW Then
            AgendaLockAgendaButtonItem.Text = Client.Label.GetLabel("@Agenda_Lock")
            AgendaLockAgendaButtonItem.Job = Job.CMD_MEETING_LOCK_AGENDA
            AgendaLockAgendaButtonItem.Image = My.Resources.calendar_lock_16x16
            AgendaUnlockAgendaGartaNiaRibbonButton.Text = Client.Label.GetLabel("@Agenda_Unlock")
            AgendaUnlockAgendaGartaNiaRibbonButton.Job = Job.CMD_MEETING_UNLOCK_AGENDA
            AgendaUnlockAgendaGartaNiaRibbonButton.Image = My.Resources.unlock_agenda_16x16
            AgendaStartMeetingButtonItem.Text = Client.Label.GetLabel("@Agenda_StartMeeting")
            AgendaStartMeetingButtonItem.Job = Job.CMD_MEETING_START_MEETING
            AgendaStartMeetingButtonItem.Image = My.Resources.meeting_start_16x16
        End If

        ' If agenda is locked.
        If meeting.Status = Fundamentals.Model.Agenda.AgendaMeetingStatus.AGENDA Then
            AgendaLockAgendaButtonItem.Text = Client.Label.GetLabel("@Agenda_LockAppendix")
            AgendaLockAgendaButtonItem.Job = Job.CMD_MEETING_LOCK_APPENDIX
            AgendaLockAgendaButtonItem.Image = My.Resources.Appendix_locked_16x16
            AgendaUnlockAgendaGartaNiaRibbonButton.Text = Client.Label.GetLabel("@Agenda_Unlock")
            AgendaUnlockAgendaGartaNiaRibbonButton.Job = Job.CMD_MEETING_UNLOCK_AGENDA
            AgendaUnlockAgendaGartaNiaRibbonButton.Image = My.Resources.unlock_agenda_16x16
            AgendaStartMeetingButtonItem.Text = Client.Label.GetLabel("@Agenda_StartMeeting")
            AgendaStartMeetingButtonItem.Job = Job.CMD_MEETING_START_MEETING
            AgendaStartMeetingButtonItem.Image = My.Resources.meeting_start_16x16
        End If

        ' Agenda is locked and Appendix is not locked.
        If meeting.Status = Fundamentals.Model.Agenda.AgendaMeetingStatus.APPENDIX Then
            AgendaLockAgendaButtonItem.Text = Client.Label.GetLabel("@Agenda_LockAppendix")
            AgendaLockAgendaButtonItem.Job = Job.CMD_MEETING_LOCK_APPENDIX
            AgendaLockAgendaButtonItem.Image = My.Resources.Appendix_locked_16x16
            AgendaUnlockAgendaGartaNiaRibbonButton.Text = Client.Label.GetLabel("@Agenda_UnlockAppendix")
            AgendaUnlockAgendaGartaNiaRibbonButton.Job = Job.CMD_MEETING_UNLOCK_APPENDIX
            AgendaUnlockAgendaGartaNiaRibbonButton.Image = My.Resources.unlock_agenda_16x16
            AgendaStartMeetingButtonItem.Text = Client.Label.GetLabel("@Agenda_StartMeeting")
            AgendaStartMeetingButtonItem.Job = Job.CMD_MEETING_START_MEETING
            AgendaStartMeetingButtonItem.Image = My.Resources.meeting_start_16x16
        End If

        ' Meeting in progress.
        If meeting.Status = Fundamentals.Model.Agenda.AgendaMeetingStatus.INPROGRESS Then
            ' Agenda is locked and Appendix is locked.
            AgendaLockAgendaButtonItem.Text = Client.Label.GetLabel("@Agenda_LockAppendix")
            AgendaLockAgendaButtonItem.Job = Job.CMD_MEETING_LOCK_APPENDIX
            AgendaLockAgendaButtonItem.Image = My.Resources.Appendix_locked_16x16

            If meeting.HasAppendixItems Then
                AgendaUnlockAgendaGartaNiaRibbonButton.Text = Client.Label.GetLabel("@Agenda_UnlockAppendix")
                AgendaUnlockAgendaGartaNiaRibbonButton.Job = Job.CMD_MEETING_UNLOCK_APPENDIX
                AgendaUnlockAgendaGartaNiaRibbonButton.Image = My.Resources.unlock_agenda_16x16
            Else
                AgendaUnlockAgendaGartaNiaRibbonButton.Text = Client.Label.GetLabel("@Agenda_Unlock")
                AgendaUnlockAgendaGartaNiaRibbonButton.Job = Job.CMD_MEETING_UNLOCK_AGENDA
                AgendaUnlockAgendaGartaNiaRibbonButton.Image = My.Resources.unlock_agenda_16x16
            End If
            AgendaStartMeetingButtonItem.Text = Client.Label.GetLabel("@Agenda_EndMeeting")
            AgendaStartMeetingButtonItem.Job = Job.CMD_MEETING_END_MEETING
            AgendaStartMeetingButtonItem.Image = My.Resources.meeting_end_16x16
        End If

        ' While minutes are incomplete the meeting is treated as ended, so the third button offers
        ' Start Meeting again.
        If meeting.Status = Fundamentals.Model.Agenda.AgendaMeetingStatus.MINUTES_INCOMPLETE Then
            AgendaLockAgendaButtonItem.Text = Client.Label.GetLabel("@Agenda_LockMinutes")
            AgendaLockAgendaButtonItem.Job = Job.CMD_MEETING_LOCK_MINUTES
            AgendaLockAgendaButtonItem.Image = My.Resources.minutes_locked_16x16
            AgendaUnlockAgendaGartaNiaRibbonButton.Text = Client.Label.GetLabel("@Agenda_UnlockMinutes")
            AgendaUnlockAgendaGartaNiaRibbonButton.Job = Job.CMD_MEETING_UNLOCK_MINUTES
            AgendaUnlockAgendaGartaNiaRibbonButton.Image = My.Resources.unlock_minutes_16x16
            AgendaStartMeetingButtonItem.Text = Client.Label.GetLabel("@Agenda_StartMeeting")
            AgendaStartMeetingButtonItem.Job = Job.CMD_MEETING_START_MEETING
            AgendaStartMeetingButtonItem.Image = My.Resources.meeting_start_16x16
        End If

        ' Complete minutes keep the lock/unlock-minutes pair but show End Meeting.
        If meeting.Status = Fundamentals.Model.Agenda.AgendaMeetingStatus.MINUTES_COMPLETE Then
            AgendaLockAgendaButtonItem.Text = Client.Label.GetLabel("@Agenda_LockMinutes")
            AgendaLockAgendaButtonItem.Job = Job.CMD_MEETING_LOCK_MINUTES
            AgendaLockAgendaButtonItem.Image = My.Resources.minutes_locked_16x16
            AgendaUnlockAgendaGartaNiaRibbonButton.Text = Client.Label.GetLabel("@Agenda_UnlockMinutes")
            AgendaUnlockAgendaGartaNiaRibbonButton.Job = Job.CMD_MEETING_UNLOCK_MINUTES
            AgendaUnlockAgendaGartaNiaRibbonButton.Image = My.Resources.unlock_minutes_16x16
            AgendaStartMeetingButtonItem.Text = Client.Label.GetLabel("@Agenda_EndMeeting")
            AgendaStartMeetingButtonItem.Job = Job.CMD_MEETING_END_MEETING
            AgendaStartMeetingButtonItem.Image = My.Resources.meeting_end_16x16
        End If

        ' Tooltips are copied only after the status blocks have run, so they always match the text
        ' just chosen.
        AgendaLockAgendaButtonItem.Tooltip = AgendaLockAgendaButtonItem.Text
        AgendaUnlockAgendaGartaNiaRibbonButton.Tooltip = AgendaUnlockAgendaGartaNiaRibbonButton.Text
        AgendaStartMeetingButtonItem.Tooltip = AgendaStartMeetingButtonItem.Text

        ' The bar is forced to a width of 500 while keeping its height, and the container then
        ' recalculates its layout. This matters because button texts of different lengths were
        ' just swapped in.
        AgendaMeetingManagementRibbonBar.Size = New Size(500, AgendaMeetingManagementRibbonBar.Size.Height)

        AgendaMeetingManagementItemContainer1.RecalcSize()
    End Sub

    ''' <summary>
    ''' Checks the user's general, non-folder-specific permission for editing the agenda admin
    ''' settings.
    ''' </summary>
    Private Function HasAgendaAdminPermission() As Boolean
        Return CommonFunctions.GeneralPermission.HasPermission([Function].EDIT_AGENDA_ADMIN_SETTINGS)
    End Function

    ''' <summary>
    ''' Returns False when no committee is given, or when the tree's current selection is not a
    ''' committee node, whatever node is passed. Otherwise the passed node's Id is used as the
    ''' committee folder id for the server-side check.
    ''' </summary>
    Private Function CanEditCommittee(ByVal committeeNode As Fundamentals.Model.Nodes.NodeBase) As Boolean
        If committeeNode Is Nothing Then Return False

        If AgendaTree.SelectedNodeBase Is Nothing OrElse AgendaTree.SelectedNodeBase.NodeType <> NodeType.AgendaCommittee Then Return False

        Dim committeeFolderId As Integer = committeeNode.Id
        Return AgendaFunctions.IsCurrentUserAllowedToEditAgendaCommittee(MyApplication.Provider, committeeFolderId)
    End Function

    Private Function CanCreateAgendaItem(ByVal selectedNode As Fundamentals.Model.Nodes.NodeBase) As Boolean
        ' In the meeting editor's ad hoc mode, permissions are not consulted: creation depends
        ' only on the selected meeting being in progress.
        If AgendaExplorer.IsMeetingEditorActive AndAlso AgendaExplorer.IsAdHocActive Then
            If AgendaExplorer.SelectedMeeting IsNot Nothing AndAlso AgendaExplorer.SelectedMeeting.Status = Model.Agenda.AgendaMeetingStatus.INPROGRESS Then
                Return True
            Else
                Return False
            End If
        Else
            Dim hasPerm As Boolean = False
            Dim userId As Integer = MyApplication.Provider.UserId
            ' The permission is checked against the parent of the selected node, because the new
            ' item is added under that parent.
            Dim parentOfAddingDocumentAgenda As Integer = selectedNode.Parent
            Dim permToCheck As [Function] = -1

            ' The permission to check follows the node type: an agenda item needs the ad hoc item
            ' permission, an appendix needs item creation and a meeting needs meeting creation.
            ' Any other node type keeps -1, so the result is False.
            Select Case selectedNode.NodeType
                Case Fundamentals.Enums.NodeType.AgendaItem
                    permToCheck = [Function].ADD_ADHOC_AGENDA_ITEM
                Case Fundamentals.Enums.NodeType.AgendaAppendix
                    permToCheck = [Function].CREATE_AGENDAITEM
                Case Fundamentals.Enums.NodeType.AgendaMeeting
                    permToCheck = [Function].CREATE_MEETING
            End Select

            If permToCheck <> -1 Then
                hasPerm = AgendaPemissionCache.CheckAgendaPermission(MyApplication.Provider, userId, parentOfAddingDocumentAgenda, permToCheck)
            End If

            Return hasPerm
        End If
    End Function

    ''' <summary>
    ''' Public committee children are viewable by anyone. Every other item is viewable only if
    ''' CanEditAgendaItem allows it, which includes its checkout rule.
    ''' </summary>
    Private Function CanViewPropertiesOfAgendaItem(ByVal ouItem As OUItem) As Boolean
        If ouItem Is Nothing OrElse ouItem.AgendaItem Is Nothing Then Return False

        Dim canView As Boolean = False

        ' A public item is viewable by everyone. Any other item is viewable if it can be edited.
        If ouItem.AgendaItem.FolderType = AgendaCommitteeChild.Public Then
            canView = True
        Else
            canView = CanEditAgendaItem(ouItem)
        End If

        Return canView
    End Function

    ''' <summary>
    ''' The checkout guard compares the checked-out user with the current user only when
    ''' CheckedOutToId is non-zero. For example, an item checked out to another user is refused
    ''' before the document-level edit check runs.
    ''' </summary>
    Private Function CanEditAgendaItem(ByVal ouItem As OUItem) As Boolean
        ' Only editable if the document is not checked out or checked out to the current user.
        If ouItem Is Nothing OrElse ouItem.AgendaItem Is Nothing Then Return False

        If ouItem.CheckedOutToId <> 0 AndAlso ouItem.CheckedOutToUserId <> My.MyApplication.Provider.UserId Then Return False

        Return ActionModel.DocumentAction.CanEditAgendaItem(ouItem.GetDocument)
    End Function

    ''' <summary>
    ''' The checks run from cheapest to costliest. Shortcuts that are not linked documents, items in
    ''' a locked parent file, and letter-merge sources or targets are refused before any permission
    ''' lookup.
    ''' </summary>
    Private Function CanDeleteAgendaItem(ByVal ouItem As OUItem) As Boolean
        ' Only deletable if the item is not locked or used for letter merge and if the user has permission to delete it.
        If ouItem Is Nothing OrElse ouItem.AgendaItem Is Nothing Then Return False

        If ouItem.IsShortCut AndAlso Not ouItem.IsLinkedDocument Then Return False
        
        If ouItem.ParentFileIsLocked Then Return False
        If ouItem.IsLetterMergeSource OrElse ouItem.IsUsedAsLetterMergeSource Then Return False
        
        ' The agenda-level permission is decided first, using ownership and whether the item is an
        ' editable ad hoc item.
        Dim hasPermission As Boolean = AgendaItemFunctions.CheckPermissionToDeleteAgendaItem(MyApplication.Provider, ouItem.IsOwnAgendaItem, ouItem.AgendaItem, ouItem.IsEditableAdHocAgendaItem)

        ' If agenda item has file attached then check DELETE_MY_DOCUMENT and DELETE_DOCUMENT.
        If hasPermission AndAlso ouItem.FileId > 0 Then
            Dim hasDeleteDocPermission As Boolean = CommonFunctions.DocumentPermission(ouItem.Id).HasPermission([Function].Document_Delete)
            Dim hasDeleteOwnDocPermission As Boolean = CommonFunctions.DocumentPermission(ouItem.Id).HasPermission([Function].DELETE_MY_DOCUMENT)
            Dim isOwnDocument As Boolean = ouItem.CreatedById = MyApplication.Provider.UserId

            hasPermission = hasDeleteDocPermission OrElse (isOwnDocument AndAlso hasDeleteOwnDocPermission)
        End If

        Return hasPermission
    End Function

    ''' <summary>
    ''' All items must be deletable, and the loop stops at the first refusal. An empty list returns
    ''' True because the flag starts as True.
    ''' </summary>
    Private Function CanDeleteAgendaItems(ByVal agendaItems As List(Of OUItem)) As Boolean
        If agendaItems Is Nothing Then Return False
        Dim deletable As Boolean = True
        For Each ouItem As OUItem In agendaItems
            deletable = CanDeleteAgendaItem(ouItem)

            If Not deletable Then Exit For
        Next
        Return deletable
    End Function

    ''' <summary>
    ''' Check-in needs the item to be checked out to the current user; it then also needs full edit
    ''' rights from CanEditAgendaItem.
    ''' </summary>
    Private Function CanCheckInAgendaItem(ByVal ouItem As OUItem) As Boolean
        If ouItem Is Nothing OrElse ouItem.AgendaItem Is Nothing Then Return False

        Dim canCheckin As Boolean = False

        ' Only checkin-able if item is checked out to the current user and has permission to edit agenda item.
        If ouItem.CheckedOutToId <> 0 AndAlso ouItem.CheckedOutToUserId = My.MyApplication.Provider.UserId Then
            canCheckin = CanEditAgendaItem(ouItem)
        End If

        Return canCheckin
    End Function

    ''' <summary>
    ''' Undo is offered for an item checked out to any user, as long as its version is not 0.0. The
    ''' document-level edit check then decides; the per-user checkout test in CanEditAgendaItem is
    ''' not applied here.
    ''' </summary>
    Private Function CanUndoCheckOutForAgendaItem(ByVal ouItem As OUItem) As Boolean
        If ouItem Is Nothing OrElse ouItem.AgendaItem Is Nothing Then Return False

        Dim canUndo As Boolean = False

        If ouItem.CheckedOutToId <> 0 Then
            If ouItem.MajorVersion <> 0 OrElse ouItem.MinorVersion <> 0 Then
                canUndo = ActionModel.DocumentAction.CanEditAgendaItem(ouItem.GetDocument)
            End If
        End If

        Return canUndo
    End Function
#End Region

#Region "Agenda Explorer"
    ''' <summary>
    ''' Update ribbon buttons when agenda explorer selection changed.
    ''' </summary>
    Private Sub OnAgendaExplorerSelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AgendaExplorer.SelectionChanged
        ' The selection change and the tree gaining focus both rebuild the ribbon from the same
        ' tree selection, so switching focus back to the tree restores its button states.
        CheckAgendaRibbonButtons(AgendaTree.SelectedNode, SelectedAgendaNode)
    End Sub

    Private Sub OnAgendaTreeGotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles AgendaTree.GotFocus
        CheckAgendaRibbonButtons(AgendaTree.SelectedNode, SelectedAgendaNode)
    End Sub

    ''' <summary>
    ''' Handle when selection of agenda meeting explorer is double clicked.
    ''' </summary>
    Private Sub OnAgendaExplorerSelectionDblClicked(ByVal sender As Object, ByVal e As EventArgs) Handles AgendaExplorer.SelectionDblClicked
        ' Only double-clicks raised by the meeting explorer control are acted on; any other sender
        ' is ignored.
        If sender Is Nothing Then Exit Sub

        If TypeOf sender Is AgendaMeetingExplorerControl Then
            OnMeetingExplorerSelectionDblClicked()
        End If
    End Sub

    ''' <summary>
    ''' Handle when selection of agenda meeting explorer is double clicked.
    ''' </summary>
    Private Sub OnMeetingExplorerSelectionDblClicked()
        ' Nothing happens without a selected meeting. The action carries the committee as ParentId
        ' and the meeting as Id.
        If AgendaExplorer.SelectedMeeting Is Nothing Then Exit Sub

        Dim selectedNodeBase As NodeBase = AgendaTree.SelectedNode.Tag

        Dim documentAction As ActionModel.ActionBase = New ActionModel.AgendaAction()
        documentAction.Job = Job.CMD_MEETING_SHOW_DETAILS
        documentAction.ParentId = AgendaExplorer.SelectedMeeting.AgendaCommitteeId
        documentAction.Id = AgendaExplorer.SelectedMeeting.AgendaMeetingId
        Dim action As New ActionModel.Action(documentAction)
        ' Wrapping the AgendaAction in ActionModel.Action and calling Execute makes it go through
        ' the common action dispatch, as the other jobs do.
        action.Execute()
    End Sub
#End Region

    ''' <summary>
    ''' Assigns the initial job for each agenda ribbon button. The lock, unlock and start jobs set
    ''' here are defaults only; UpdateAgendaButtonActions replaces them according to meeting status.
    ''' </summary>
    Private Sub SetupAgendaMeetingButtons()
        AgendaMeetingModeButtonItem.Job = Job.CMD_MEETING_SHOW_MEETING_EDITOR
        AgendaLockAgendaButtonItem.Job = Job.CMD_MEETING_LOCK_AGENDA
        AgendaGenerateAgendaButtonItem.Job = Job.CMD_MEETING_GENERATE_AGENDA
        AgendaGenerateAppendixButtonItem.Job = Job.CMD_MEETING_GENERATE_APPENDIX
        AgendaGenerateMinutesButtonItem.Job = Job.CMD_MEETING_GENERATE_MINUTES
        AgendaGenerateProformaAgendaButtonItem.Job = Job.CMD_MEETING_GENERATE_PROFORMA_AGENDA
        AgendaGenerateProformaAppendixButtonItem.Job = Job.CMD_MEETING_GENERATE_PROFORMA_APPENDIX
        AgendaGenerateProformaMinutesButtonItem.Job = Job.CMD_MEETING_GENERATE_PROFORMA_MINUTES
        AgendaStartMeetingButtonItem.Job = Job.CMD_MEETING_START_MEETING
        AgendaUnlockAgendaGartaNiaRibbonButton.Job = Job.CMD_MEETING_UNLOCK_AGENDA
        AgendaMeetingCreateButtonItem.Job = Job.CMD_CREATE_MEETING
        AgendaMeetingPresenceButtonItem.Job = Job.CMD_MEETING_SET_PRESENCE
        AgendaCommitteeAddGartaNiaRibbonButton.Job = Job.CMD_CREATE_AGENDA_ITEM
        AgendaMeetingGetFixedItemsButtonItem.Job = Job.CMD_MEETING_ADD_FIXED_ITEMS
        AgendaJournalizeDecisionsButtonItem.Job = Job.CMD_MEETING_JOURNALIZE_DECISIONS
        AgendaPublishButtonItem.Job = Job.CMD_MEETING_PUBLISH
    End Sub

#Region "Agenda Browser"
    ''' <summary>
    ''' The first call creates the browser instead of refreshing it. Later calls reload the existing
    ''' list.
    ''' </summary>
    Public Sub RefreshAgendaBrowser()
        If AgendaBrowser IsNot Nothing Then
            AgendaBrowser.RefreshList()
        Else
            CreateAgendaBrowserIfNotExists()
        End If
    End Sub

    ''' <summary>
    ''' The new browser is hidden before it is docked and added, so it stays invisible until
    ''' ShowAgendaBrowser is called.
    ''' </summary>
    Private Sub CreateAgendaBrowserIfNotExists()
        If AgendaBrowser Is Nothing Then
            AgendaBrowser = New Agenda.AgendaBrowser(AgendaTree)
            HideExplorerInDocumentArea(AgendaBrowser)
            AgendaBrowser.Dock = DockStyle.Fill
            AddExplorerToDocumentArea(AgendaBrowser)
        End If
    End Sub

    ''' <summary>
    ''' Hiding also disables the browser so it cannot take input. Both Hide and Show do nothing
    ''' until the browser has been created.
    ''' </summary>
    Private Sub HideAgendaBrowser()
        If AgendaBrowser IsNot Nothing Then
            AgendaBrowser.Visible = False
            AgendaBrowser.Enabled = False
        End If
    End Sub

    Private Sub ShowAgendaBrowser()
        If AgendaBrowser IsNot Nothing Then
            AgendaBrowser.Visible = True
            AgendaBrowser.Enabled = True
        End If
    End Sub

#End Region

#Region "AlertTimer"
    'Delegates for alert acions
    Private Delegate Sub ShowHideAlertMarkInNotificationIconDelegate(ByVal alertsCount As Integer)
    ''' <summary>
    ''' Used with Invoke, so a background thread can read IsDisposed on the UI thread.
    ''' </summary>
    Private Delegate Function GetIsDisposedValueDelegate() As Boolean

    ''' <summary>
    ''' Returns the form's IsDisposed value and marshals the read through Invoke when called off the
    ''' UI thread. Any exception, for example from Invoke on a torn-down form, is swallowed and
    ''' leaves the result False.
    ''' </summary>
    Private Function IsGartaNiaDisposed() As Boolean
        Dim isDisposed As Boolean = False
        Try
            If Me.InvokeRequired Then
                'we are in background thread
                Dim isDisposedDelegate As New GetIsDisposedValueDelegate(AddressOf GetIsDisposedValue)
                isDisposed = CBool(Me.Invoke(isDisposedDelegate))
            Else
                'we are in GUI thread 
                isDisposed = Me.IsDisposed
            End If
        Catch ex As Exception
            'If control is disposed then error occurs
        End Try

        Return isDisposed
    End Function

    Private Function GetIsDisposedValue() As Boolean
        Return Me.IsDisposed
    End Function

#Region "Alert Background Worker"
    Private WithEvents AlertBackgroundWorker As BackgroundWorker

    ''' <summary>
    ''' The sleep interval in seconds. It is 600 until the settings are loaded; after that it is the
    ''' alert reload setting multiplied by 60, so a setting of 5 gives 300 seconds, and DoWork
    ''' sleeps 300000 ms.
    ''' </summary>
    Private ReadOnly Property AlertBackgroundWorkerTimeoutSeconds As Integer
        Get
            ' Default timeout if settings is not yet loaded.
            If Not Model.Setting.Value.AllValueStringsNewAreLoaded Then Return 600

            Return Model.Setting.Values.GetSettingAlertSystem_RelaodAlertsInfoSleep * 60
        End Get
    End Property

    Public Sub AlertWorkerStart()
        ' A new worker starts only when none exists or the last one has stopped. The DoWork loop
        ' ends only if reloading throws or the form is disposed, so calling this while the worker
        ' runs does nothing.
        If AlertBackgroundWorker Is Nothing OrElse Not AlertBackgroundWorker.IsBusy Then
            ' A fresh worker is created on each start, and cancellation support is turned on so
            ' CancelAsync can end the loop.
            AlertBackgroundWorker = New BackgroundWorker()
            AlertBackgroundWorker.WorkerReportsProgress = False
            AlertBackgroundWorker.WorkerSupportsCancellation = True
            AlertBackgroundWorker.RunWorkerAsync()
        End If
    End Sub

    Private Sub AlertWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles AlertBackgroundWorker.DoWork
        ' Cancellation is checked only once per pass, so after CancelAsync the worker can still
        ' sleep up to one full interval before it exits.
        Do Until DirectCast(sender, BackgroundWorker).CancellationPending
            ' Only load alerts if form is visible otherwise put worker to sleep.
            If Me.Visible Then
                ' Because of Finally, the sleep happens even when reloading throws. The exception
                ' then leaves the loop and ends the worker.
                Try
                    ReloadAndUpdateAlertsInfo()
                Finally
                    Threading.Thread.Sleep(AlertBackgroundWorkerTimeoutSeconds * 1000)
                End Try
            Else
                ' A hidden form skips the server call but still waits one interval before looking
                ' again.
                Threading.Thread.Sleep(AlertBackgroundWorkerTimeoutSeconds * 1000)
            End If
        Loop
    End Sub
#End Region

    ''' <summary>
    ''' This is called from the worker thread. The badge helpers it calls do their own marshalling
    ''' onto the UI thread.
    ''' </summary>
    Public Sub ReloadAndUpdateAlertsInfo()
        Dim alertsCount As Integer = GetAlertsCount()

        ' A count of -1 marks a failed fetch. The method returns without touching either mark, so
        ' the previous badge stays on screen.
        If alertsCount < 0 Then Exit Sub

        ShowHideAlertTaskbarMark(alertsCount)
        ShowHideAlertNotificationIconMark(alertsCount)
    End Sub

    Private Function GetAlertsCount() As Integer
        Dim alertsCount As Integer

        Try
            ' The request runs on a clone of the application provider, with the offline event
            ' turned off on the clone only. The clone is disposed in Finally whether or not the
            ' call succeeds.
            Dim clonedProvider As Fundamentals.Model.Providers.WebService.Provider = MyApplication.Provider.Clone()
            Try
                clonedProvider.WebServerOfflineEventAllowed = False

                alertsCount = Model.Alert.Alert.GetNewAlertsCount(clonedProvider)
            Finally
                If clonedProvider IsNot Nothing Then clonedProvider.Dispose()
                clonedProvider = Nothing
            End Try
        Catch ex As Exception
            ' Every failure yields -1. Endpoint-not-found errors are not logged, so an unreachable
            ' server does not write a log entry on every poll.
            alertsCount = -1
            If Not ex.ToString.Contains("System.ServiceModel.EndpointNotFoundException") Then
                Try
                    ' Logging uses another clone with the offline event turned off, and any error
                    ' during logging is swallowed so the worker keeps running.
                    Dim clonedProvider As Fundamentals.Model.Providers.WebService.Provider = MyApplication.Provider.Clone()
                    clonedProvider.WebServerOfflineEventAllowed = False
                    Fundamentals.Model.Log.LogException.LogFromClient(clonedProvider, ex.ToString, True)
                    If clonedProvider IsNot Nothing Then clonedProvider.Dispose()
                    clonedProvider = Nothing
                Catch

                End Try
            End If
        End Try

        Return alertsCount
    End Function

#Region "Show/Hide AlertMark"

    'TrayIcon mark
    Public Sub ShowHideAlertNotificationIconMark(alertsCount As Integer)
        ' Exits early if the form is disposed. Otherwise it redraws through Invoke when called
        ' from the worker. Exceptions are logged with the main provider, and a failure to log is
        ' ignored.
        Try
            If IsGartaNiaDisposed() Then Exit Sub

            If Me.InvokeRequired Then
                'we are in background thread
                Dim showHideAlertMarkInNotificationIcon As New ShowHideAlertMarkInNotificationIconDelegate(AddressOf Me.ShowHideAlertMarkInNotificationIcon)
                Me.Invoke(showHideAlertMarkInNotificationIcon, alertsCount)
            Else
                'we are in GUI thread 
                ShowHideAlertMarkInNotificationIcon(alertsCount)
            End If
        Catch ex As Exception
            Try
                Fundamentals.Model.Log.LogException.LogFromClient(MyApplication.Provider, ex.ToString, True)
            Catch
            End Try
        End Try
    End Sub

    Private Sub ShowHideAlertMarkInNotificationIcon(alertsCount As Integer)
        ' A count of 0 restores the plain 16x16 icon; any other count draws a numbered badge.
        If alertsCount = 0 Then
            AlertNotificationsButtonItem.Image = My.Resources.icon_notification_16x16
        Else
            Dim baseIcon As Bitmap = My.Resources.icon_notification_16x16

            ' The 24x24 canvas puts the 16x16 icon at offset (4,4). It then draws a 12x12 red
            ' circle at (12,12), filling the bottom-right corner, and writes the count in white
            ' inside it.
            Dim resultBitmap As New Bitmap(24, 24)
            Dim counter As String = alertsCount.ToString()
            ' Only one character fits in the circle, so counts above 9 show "9+". For example, 12
            ' alerts show "9+" and 3 alerts show "3".
            If alertsCount > 9 Then counter = "9+"
            Using g As Graphics = Graphics.FromImage(resultBitmap)
                g.DrawImage(baseIcon, New Point(4, 4))
                g.FillEllipse(Brushes.Red, New Rectangle(12, 12, 12, 12))
                g.DrawString(counter, New Font("Segoe UI", 8, FontStyle.Bold), Brushes.White, New PointF(13, 12))
                g.Flush()
            End Using

            AlertNotificationsButtonItem.Image = resultBitmap
        End If
    End Sub

#End Region

#End Region

End Class
End Namespace
