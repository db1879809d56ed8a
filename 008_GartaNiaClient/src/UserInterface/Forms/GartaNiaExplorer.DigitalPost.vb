' Keeps a desktop alert in step with the import watch folder and drives the digital post ribbon
' tab of the explorer form. UpdateGartaniaDriveAlert lists the files in the watch folder that are
' not yet imported. It then creates or updates the WatchFolderNotEmpty alert, or executes it when
' the folder is empty, and finally reloads the alert info. The digital post handlers lazily create
' the DigitalPostExplorer, reload the selected shipment by Id before acting on it, and open
' ShipmentForm modally. Each such form gets a FormClosed handler that refreshes the explorer,
' detaches itself and disposes the form. Status changes, prints and retries are sent to
' ActionModel actions or saved directly on the reloaded shipment.
Imports GartaNia.Client.Action
Imports DevComponents.DotNetBar

Imports GartaNia.Client.UserInterface.BaseClasses

Imports System.IO
Imports GartaNia.Client.App
Imports GartaNia.Client.Common
Imports GartaNia.Functions
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.DigitalPost
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Alert
Imports GartaNia.Client.UserInterface.Forms.UserControls
Imports GartaNia.Client.ActionModel
Imports GartaNia.Client.UserInterface.DigitalPost

Namespace UserInterface.Forms
    Partial Public Class GartaNiaExplorer
        Inherits FormBase
        Implements IHiddableForm
        Implements IMessageFilter
        Implements IHotKeysDefinable

        Private Sub UpdateGartaniaDriveAlert()
            ' An empty or missing watch folder path ends the method before any provider clone is
            ' made, so nothing needs disposing.
            Dim WatchFolder = GartaniaDrive.GetWatchFolder(CType(MyApplication.Provider, Provider), False)
            If String.IsNullOrEmpty(WatchFolder) Then Exit Sub
            ' When access to a folder is denied, it is recorded through
            ' ListWrongWatchFolderAddWrongPath below, and here a recorded folder is skipped so the
            ' warning dialog is not raised again on every call.
            If Not ListWrongWatchFolder Is Nothing AndAlso ListWrongWatchFolder.Contains(WatchFolder) Then Exit Sub
            Dim providerClone As GartaNia.Fundamentals.Model.Providers.WebService.Provider = Nothing
            Try
                ' Alert loading and saving use a clone with WebServerOfflineEventAllowed set to
                ' False, leaving the shared provider's setting untouched; the GartaniaDrive checks
                ' still use MyApplication.Provider, and the clone is disposed in the Finally
                ' block.
                providerClone = MyApplication.Provider.Clone
                providerClone.WebServerOfflineEventAllowed = False
                Dim ImportedFileName = GartaniaDrive.GetWatchFolderImportedFileName(CType(MyApplication.Provider, Provider))

                Dim ListFiles As New List(Of String)
                Try
                    ' Directory.GetFiles returns only the top level of the folder; the imported
                    ' file list itself and already imported documents are left out, so only
                    ' pending files count.
                    For Each FileName As String In Directory.GetFiles(WatchFolder)
                        If FileName = ImportedFileName Then Continue For
                        If GartaniaDrive.IsDocumentImported(CType(MyApplication.Provider, Provider), FileName) Then Continue For
                        ListFiles.Add(FileName)
                    Next
                Catch ex As UnauthorizedAccessException
                    Try
                        ListWrongWatchFolderAddWrongPath(WatchFolder)
                        Dim Message As String = Label.GetLabel("@General_NoAccessToFolderCheckSetting", WatchFolder, "@Settings_ImportPath")
                        Dim Tech As String = ex.ToString
                        Dim myMessageBox = New GartaNia.Client.Forms.ExceptionMessage(Message, Tech, GartaNia.Client.Forms.ExceptionMessageDialogImage.Warning)
                        Call myMessageBox.ShowDialog()
                    Catch
                    End Try

                Catch ex As Exception
                    ' Any other failure is only logged, and the method still goes on to compare
                    ' the (possibly empty) list with the alerts.
                    LogException.LogFromClient(CType(MyApplication.Provider, Provider), ex.ToString(), True)
                End Try

                If ListFiles.Count > 0 Then
                    ' Snoozed alerts are added to the active ones, so a snoozed watch-folder alert
                    ' is found and updated instead of a second one being created.
                    Dim DocumentAlerts As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Alert.Alert) = GartaNia.Fundamentals.Model.Alert.Alert.LoadActive(providerClone, False, False)
                    DocumentAlerts.AddRange(GartaNia.Fundamentals.Model.Alert.Alert.LoadSnoozed(providerClone))
                    ' Only the first WatchFolderNotEmpty alert is used; Nothing here means a new
                    ' alert must be created.
                    Dim GartaniaDriveAlertAlert = CType(DocumentAlerts.Where(Function(x) x.EventType = AlertEventType.WatchFolderNotEmpty).FirstOrDefault, GartaNia.Fundamentals.Model.Alert.Alert)
                    If GartaniaDriveAlertAlert Is Nothing Then
                        'Create new GartaniaDriveAlert
                        GartaniaDriveAlertAlert = GartaniaDriveAlert.Create(providerClone)
                        ' The new alert's DocumentsList is the ListFiles instance itself, and
                        ' UpdateCustomData is called after assigning it.
                        CType(GartaniaDriveAlertAlert, GartaniaDriveAlert).DocumentsList = ListFiles
                        CType(GartaniaDriveAlertAlert, GartaniaDriveAlert).UpdateCustomData()

                        GartaniaDriveAlertAlert.EventUserId = -2
                        GartaniaDriveAlertAlert.UserId = CType(MyApplication.Provider, Provider).UserId
                        ' Expire is local midnight two days ahead, while Occurred and ShowTime are
                        ' UTC; for example, a call at 15:00 on day D gives an Expire of 00:00 on
                        ' day D+2.
                        GartaniaDriveAlertAlert.Expire = Date.Today.AddDays(2)                  'expire in 2 days
                        GartaniaDriveAlertAlert.Occurred = Date.Now.ToUniversalTime
                        GartaniaDriveAlertAlert.ShowTime = Date.Now.ToUniversalTime()
                        GartaniaDriveAlertAlert.DeskTopAlert = True
                        GartaniaDriveAlertAlert.Save()
                    Else
                        'Update existing GartaniaDriveAlert
                        Dim CurrentGartaniaDriveAlert = CType(GartaniaDriveAlertAlert, GartaniaDriveAlert)
                        Dim DoUpdate = False
                        ' A different count is enough to update; with equal counts each stored
                        ' name is looked up in the new list, e.g. stored {a, b} and new {a, c}
                        ' both count 2, but b is missing, so DoUpdate becomes True.
                        If CurrentGartaniaDriveAlert.DocumentsList.Count <> ListFiles.Count Then
                            DoUpdate = True
                        Else
                            For Each FileName As String In CurrentGartaniaDriveAlert.DocumentsList
                                If (From T In ListFiles Where T = FileName).Count = 0 Then DoUpdate = True
                            Next
                        End If
                        If DoUpdate Then
                            ' The existing list is cleared and refilled in place rather than
                            ' replaced, then UpdateCustomData is called after the contents change.
                            CurrentGartaniaDriveAlert.DocumentsList.Clear()
                            For Each FileName As String In ListFiles
                                CurrentGartaniaDriveAlert.DocumentsList.Add(FileName)
                            Next
                            CurrentGartaniaDriveAlert.UpdateCustomData()
                            GartaniaDriveAlertAlert.Occurred = Date.Now.ToUniversalTime()
                            ' Only an alert whose ShowTime has already passed is reactivated,
                            ' shown now and given a fresh two-day expiry; a ShowTime still in the
                            ' future is kept as it is.
                            If GartaniaDriveAlertAlert.ShowTime < Date.Now.ToUniversalTime() Then
                                GartaniaDriveAlertAlert.ReactivateAlert = True
                                GartaniaDriveAlertAlert.ShowTime = Date.Now.ToUniversalTime()
                                CurrentGartaniaDriveAlert.Expire = Date.Today.AddDays(2)                  'expire in 2 days
                            End If
                            ' Save runs only when the file list changed, so repeated calls with
                            ' the same files write nothing.
                            GartaniaDriveAlertAlert.Save()
                        End If
                    End If
                Else
                    'No item in the watchfolder
                    'check if there is a gartania drive alert, if true, then execute it to set the "stop" Alert property to true
                    Dim DocumentAlerts As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Alert.Alert) = GartaNia.Fundamentals.Model.Alert.Alert.LoadActive(providerClone, False, False)
                    Dim GartaniaDriveAlertAlert = CType(DocumentAlerts.Where(Function(x) x.EventType = AlertEventType.WatchFolderNotEmpty).FirstOrDefault, GartaNia.Fundamentals.Model.Alert.Alert)
                    If Not GartaniaDriveAlertAlert Is Nothing Then
                        ' The alert is executed through an AlertAction built from its AlertId with
                        ' the AlertForm opener, and it runs immediately.
                        Dim Act = New ActionModel.AlertAction
                        Act.Job = Job.AlertExecute_10659005
                        Act.Id = GartaniaDriveAlertAlert.AlertId
                        Act.Type = NodeType.Alert
                        Act.Name = String.Empty
                        Act.OpenerType = ActionModel.Action.OpenerType.AlertForm
                        Dim docAct = New ActionModel.Action(Act)
                        docAct.Execute()
                    End If
                End If

                ' Runs on every path that reaches the end of the Try, including after the caught
                ' folder errors; exceptions from alert loading skip it, but the Finally still
                ' disposes the clone.
                ReloadAndUpdateAlertsInfo()
            Finally
                If Not IsNothing(providerClone) Then providerClone.Dispose()
                providerClone = Nothing
            End Try
        End Sub
#Region "DigitalPost"

#Region "TabDefinition"
        '*****************************************************************************************************************************************
        '* digital post Tab
        '*****************************************************************************************************************************************
        Private Sub SetLabels_DigitalPost()
            ' The tab, the tab button and the ribbon bar share one label key, and the button
            ' tooltip copies the button text.
            DigitalPostRibbonTabItem.Text = Label.GetLabel("@general_digitalmail")
            DigitalPostButtonItem.Text = Label.GetLabel("@general_digitalmail")
            DigitalPostButtonItem.Tooltip = DigitalPostButtonItem.Text

            DigitalPostDigitalPostRibbonBar.Text = Label.GetLabel("@general_digitalmail")
            DigitalPostHelpRibbonBar.Text = Label.GetLabel("@General_Help")

            '*NEW SHIPMENT*
            DigitalPostNewShipmentButtonItem.Text = Label.GetLabel("@General_Newshipment")
            DigitalPostNewShipmentButtonItem.Tooltip = Label.GetLabel("@General_Newshipment")
        End Sub

        ''' <summary>
        ''' Checks the tab first, then makes sure the filter view is in the panel before the
        ''' explorer is created or reused.
        ''' </summary>
        Private Sub DigitalPostButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DigitalPostButtonItem.Click
            DigitalPostRibbonTabItem.Checked = True

            CheckCreateDigitalPostFilterView()
            RemovePathSelectorAndViewBar()
            ' The explorer is created once and kept in the DigitalPostExplorer field; later clicks
            ' reuse it, and HideExplorerInDocumentArea is called for both a new and an existing
            ' explorer.
            If DigitalPostExplorer Is Nothing Then
                DigitalPostExplorer = New GartaNia.Client.UserInterface.DigitalPost.DigitalPostExplorer
                DigitalPostExplorer.Dock = DockStyle.Fill
                AddExplorerToDocumentArea(DigitalPostExplorer)
                If DigitalPostRibbonTabItem.Checked = True Then
                    HideExplorerInDocumentArea(DigitalPostExplorer)
                End If
                ' The filter view is attached before ShowDigitalPostTreeExplorer, so the tree is
                ' shown with the filter view already in place.
                DigitalPostExplorer.DigitalPostFilterView = DigitalPostFilterView
                DigitalPostExplorer.ShowDigitalPostTreeExplorer()
            Else
                HideExplorerInDocumentArea(DigitalPostExplorer)
            End If
            ' Any missing explorer was assigned just above, so FirstLoaded is True on every pass
            ' through here.
            Dim FirstLoaded As Boolean = DigitalPostExplorer IsNot Nothing
            If DigitalPostRibbonTabItem.Checked Then
                DigitalPostExplorer.Show()
                DigitalPostExplorer.Focus()
                If FirstLoaded Then
                    ' The filter view's current refresh args are handed to the explorer before the
                    ' shipment list is refreshed, so the list reflects the filter selection.
                    DigitalPostExplorer.SetDigitalPostExplorerRefreshArgs(DigitalPostFilterView.GetDigitalPostExplorerRefreshArgs)
                    DigitalPostExplorer.RefreshShipmentList()
                    DigitalPostExplorer.ShowFilterViewAdv()
                End If
            Else
                ' If the tab ended up unchecked, control returns to whichever tab is checked; the
                ' processing flag is reset first so AllTab_CheckedChanged runs.
                Dim _RibbonTabItem = GetCheckedTab()
                If _RibbonTabItem Is Nothing = False Then
                    AllTab_CheckedChanged_ProcessingFlag = False
                    AllTab_CheckedChanged(_RibbonTabItem, Nothing)
                End If
            End If
            ' The repaint and DoEvents let the UI update after the switch, and any failure there
            ' is ignored.
            Try
                Refresh()
                Application.DoEvents()
            Catch
            End Try
        End Sub

        Private Sub CheckCreateDigitalPostFilterView()
            ' The filter view is added to the panel only once, so repeated clicks don't add it
            ' again.
            If DigitalPostPanel.Controls.Contains(DigitalPostFilterView) = False Then
                DigitalPostPanel.Controls.Add(DigitalPostFilterView)
            End If
            DigitalPostFilterView.Focus()
            TopTableLayoutPanel.Refresh()
        End Sub


#End Region


        '*****************************************************************************************************************************************
        '* digital post RibbonBar
        '*****************************************************************************************************************************************
#Region "RibbonBar buttons"

        '*NEW+SHIPMENT*
        Private Sub Shipment_RefreshExplorer(sender As GartaNia.Client.UserInterface.DigitalPost.ShipmentForm)
            'On Shipment Save refresh the explorer list of shipments and select it
            If sender.GetShipment.Id > 0 Then
                ' Only a saved shipment (Id > 0) is refreshed in the list and selected; closing an
                ' unsaved new shipment only detaches and disposes the form.
                DigitalPostExplorer.RefreshShipmentList()
                DigitalPostExplorer.SelectItem(sender.GetShipment.Id, NodeType.Shipment)
            End If
            ' The handler is detached before Dispose so the closed form holds no subscription;
            ' setting sender to Nothing clears only the local parameter.
            RemoveHandler sender.FormClosed, AddressOf Shipment_RefreshExplorer
            sender.Dispose()
            sender = Nothing
        End Sub
        Private Sub Shipment_RefreshItem(sender As GartaNia.Client.UserInterface.DigitalPost.ShipmentForm)
            ' For an edited shipment only that one item is refreshed, not the whole list.
            If sender.GetShipment.Id > 0 Then DigitalPostExplorer.RefreshItem(sender.GetShipment.Id, NodeType.Shipment)
            RemoveHandler sender.FormClosed, AddressOf Shipment_RefreshItem
            sender.Dispose()
            sender = Nothing
        End Sub

        Private Sub DigitalPostNewShipmentButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DigitalPostNewShipmentButtonItem.Click, DigitalPostExplorer.CreateNewShipment
            ' Raised both by the ribbon button and by the explorer's CreateNewShipment event; the
            ' Add form is modal and owned by the explorer form, and closing it triggers
            ' Shipment_RefreshExplorer.
            Dim MyShipmentForm As New GartaNia.Client.UserInterface.DigitalPost.ShipmentForm(DigitalPost.ShipmentForm.ActionType.Add)
            AddHandler MyShipmentForm.FormClosed, AddressOf Shipment_RefreshExplorer
            MyShipmentForm.ShowDialog(MyApplication.ExplorerManager.GetGartaniaExplorerForm)
        End Sub

        Private Sub DigitalPostExplorer_ShowShipmentProperties(ByVal sender As Object, ByVal e As System.EventArgs) Handles DigitalPostExplorer.ShowShipmentProperties
            ' The shipment is reloaded by Id so the form edits stored data rather than the list
            ' copy; HideProgress is called here only when that load returns Nothing.
            If DigitalPostExplorer.SelectedShipment Is Nothing Then Exit Sub
            RunningProcess.ShowProgress(Label.GetLabel("@general_gartaniaisworking"), False)
            Dim NewShipment = Shipment.LoadById(CType(MyApplication.Provider, Provider), DigitalPostExplorer.SelectedShipment.Id)
            If NewShipment Is Nothing = False Then
                Dim MyShipmentForm As New GartaNia.Client.UserInterface.DigitalPost.ShipmentForm(GartaNia.Client.UserInterface.DigitalPost.ShipmentForm.ActionType.Edit, NewShipment)
                AddHandler MyShipmentForm.FormClosed, AddressOf Shipment_RefreshItem
                MyShipmentForm.ShowDialog(MyApplication.ExplorerManager.GetGartaniaExplorerForm)
            Else
                RunningProcess.HideProgress()
            End If

        End Sub

        Private Sub SelectionDoubleClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles DigitalPostExplorer.SelectionDblClicked
            RunningProcess.ShowProgress(Label.GetLabel("@general_gartaniaisworking"), False)
            ' Follows the same steps as ShowShipmentProperties: show progress, reload by Id, then
            ' open the Edit form whose closing refreshes the single item.
            Dim NewShipment = Shipment.LoadById(CType(MyApplication.Provider, Provider), DigitalPostExplorer.SelectedShipment.Id)
            If NewShipment Is Nothing = False Then
                Dim MyShipmentForm As New GartaNia.Client.UserInterface.DigitalPost.ShipmentForm(GartaNia.Client.UserInterface.DigitalPost.ShipmentForm.ActionType.Edit, NewShipment)
                AddHandler MyShipmentForm.FormClosed, AddressOf Shipment_RefreshItem
                MyShipmentForm.ShowDialog(MyApplication.ExplorerManager.GetGartaniaExplorerForm)
            Else
                RunningProcess.HideProgress()
            End If
        End Sub

        Private Sub DigitalPostStartButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DigitalPostExplorer.StartShipment
            Dim Shp = DigitalPostExplorer.SelectedShipment
            If Shp Is Nothing Then Exit Sub
            ' The fresh copy decides the status test, so a status changed since the list was
            ' loaded is respected.
            Shp = Shipment.LoadById(CType(MyApplication.Provider, Provider), Shp.Id)
            If Shp Is Nothing Then Exit Sub

            ' Only a shipment in FinishedProcessingDocuments opens the edit form; every other
            ' status does nothing.
            If Shp.Status = Shipment.StatusEnum.FinishedProcessingDocuments Then
                Dim MyShipmentForm As New ShipmentForm(ShipmentForm.ActionType.Edit, Shp)
                AddHandler MyShipmentForm.FormClosed, AddressOf Shipment_RefreshItem
                MyShipmentForm.ShowDialog(MyApplication.ExplorerManager.GetGartaniaExplorerForm)
            End If
        End Sub

        Private Sub DigitalPostCancelButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DigitalPostExplorer.CancelShipment
            Dim Shp = DigitalPostExplorer.SelectedShipment
            If Shp Is Nothing Then Exit Sub
            Shp = Shipment.LoadById(CType(MyApplication.Provider, Provider), Shp.Id)
            If Shp Is Nothing Then Exit Sub
            ' Only an InProgress shipment can be canceled, and only after a Yes answer; Save's
            ' return value becomes the Id used for the item refresh.
            If Shp.Status = Shipment.StatusEnum.InProgress Then
                If Common.MyApplication.MsgBoxCustom(Label.GetLabel("@General_ConfirmCancelingShipment"), "GartaNia", Label.GetLabel("@general_yes"), "", Label.GetLabel("@general_no")) = DialogResult.Yes Then
                    Shp.Status = Shipment.StatusEnum.Canceled
                    Shp.Id = Shp.Save(False)
                    DigitalPostExplorer.RefreshItem(Shp.Id, NodeType.Shipment)
                End If

            End If
        End Sub

        Private Sub DigitalPostCompleteButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DigitalPostExplorer.CompleteShipment
            Dim Shp = DigitalPostExplorer.SelectedShipment
            If Shp Is Nothing Then Exit Sub
            Shp = Shipment.LoadById(CType(MyApplication.Provider, Provider), Shp.Id)
            If Shp Is Nothing Then Exit Sub
            ' Only FinishedWithErrors can be marked ManuallyFinished, after confirmation; the
            ' change is then logged against the shipment's document.
            If Shp.Status = Shipment.StatusEnum.FinishedWithErrors Then
                If Common.MyApplication.MsgBoxCustom(Label.GetLabel("@General_ShipmentWErrorsConfirmAsCompleted"), "GartaNia", Label.GetLabel("@general_complete"), Label.GetLabel("@general_cancel"), "") = DialogResult.Yes Then
                    Shp.Status = Shipment.StatusEnum.ManuallyFinished
                    Shp.Id = Shp.Save(False)
                    ' A logging failure is reported with LogException but does not stop the item
                    ' refresh that follows.
                    Try
                        Dim EventLogData As String
                        ' The log data carries the shipment Id under the key "Shipment Id".
                        EventLogData = LogEntry.GetLogEntryDataString(EventLogData, "Shipment Id", "", Shp.Id.ToString)
                        LogEntry.Log(CType(MyApplication.Provider, Provider), Shp.DocumentId, TableId.Document, CType(MyApplication.Provider, Provider).UserId, LogEntry.ActionType.DigitalPostShipmentCompleted, "", EventLogData, 0)
                    Catch ex As Exception
                        LogException.LogFromClient(CType(MyApplication.Provider, Provider), ex, True)
                    End Try
                    DigitalPostExplorer.RefreshItem(Shp.Id, NodeType.Shipment)
                End If
            End If
        End Sub

        Private Sub DigitalPostExplorer_RefreshShipment(ByVal sender As Object, ByVal e As System.EventArgs) Handles DigitalPostExplorer.RefreshShipment
            ' Reloads the whole shipment list on the explorer's request.
            DigitalPostExplorer.RefreshShipmentList()
        End Sub
        Private Sub DigitalPostExplorer_RefreshMessage(ByVal sender As Object, ByVal e As System.EventArgs) Handles DigitalPostExplorer.RefreshMessage
            ' Reloads the message list on the explorer's request.
            DigitalPostExplorer.RefreshMessageList()
        End Sub
        Private Sub DigitalPostPrintUndeliveredButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DigitalPostExplorer.PrintUndelivered
            Dim SelShp = DigitalPostExplorer.SelectedShipment
            ' Without a selected shipment nothing happens; otherwise a DigitalPostAction for the
            ' print-undelivered job is run with the shipment Id and the explorer.
            If SelShp Is Nothing = False Then
                Dim CurAct As New ActionModel.DigitalPostAction
                CurAct.Job = Fundamentals.Enums.Job.DigitalPostPrintUndelivered_10711011
                CurAct.Explorer = DigitalPostExplorer
                CurAct.OpenerType = ActionModel.Action.OpenerType.Explorer
                CurAct.Id = SelShp.Id
                Dim UnDeliveredAction = New ActionModel.Action(CurAct)
                UnDeliveredAction.Execute()
            End If
        End Sub
        Private Sub DigitalPostPrintAllButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DigitalPostExplorer.PrintAll
            Dim SelShp = DigitalPostExplorer.SelectedShipment
            ' Same pattern as the undelivered print, but with the print-all job.
            If SelShp Is Nothing = False Then
                Dim CurAct As New ActionModel.DigitalPostAction
                CurAct.Job = Fundamentals.Enums.Job.DigitalPostPrintAll_10711017
                CurAct.Explorer = DigitalPostExplorer
                CurAct.OpenerType = ActionModel.Action.OpenerType.Explorer
                CurAct.Id = SelShp.Id
                Dim UnDeliveredAction = New ActionModel.Action(CurAct)
                UnDeliveredAction.Execute()
            End If
        End Sub
        Private Sub DigitalPostRetrySelectedButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DigitalPostExplorer.RetrySelected
            Dim SelectedMessages As GartaNiaObjectList(Of Message) = DigitalPostExplorer.SelectedMessages
            Dim Act = New ActionModel.DigitalPostAction
            Act.Job = Job.DigitalPostSendSelected_10712009
            Act.OpenerType = ActionModel.Action.OpenerType.Explorer

            ' Message Ids are joined with semicolons, e.g. messages 5, 8 and 13 give "5;8;13", and
            ' an empty selection gives an empty string.
            Act.UserDefinedTag = String.Join(";", SelectedMessages.Select(Function(n) n.Id.ToString).ToArray)
            ' The form is passed as Owner and the explorer is attached before the action is run.
            Act.Owner = Me
            Act.Explorer = DigitalPostExplorer

            Dim docAct = New ActionModel.Action(Act)
            docAct.Execute()
        End Sub

#End Region

#End Region

    End Class
End Namespace
