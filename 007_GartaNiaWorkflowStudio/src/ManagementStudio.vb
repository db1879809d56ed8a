' Hosts the main ribbon window with three work areas (instance monitoring, workflow studio and
' event manager), each backed by an area manager created lazily by its property, which also docks
' the manager's panel into the navigation pane and subscribes to its SelectionChanged event.
' Changing the ribbon tab or navigation panel goes through
' MainRibbonControl_SelectedRibbonTabChanged, which swaps that manager's grid into the main
' container. Ribbon buttons forward clicks to a manager, and the SelectionChanged handlers
' re-enable buttons from the manager's state. Load applies styling, localised labels and the saved
' window size, then SelectActiveTab wires the tab and panel events after the first tab is applied.
' Monitoring polls on a timer, unsaved event manager edits live in one flag checked on close, and
' an assembly-resolve hook loads workflow assemblies from the workflow data folder, extracting
' them when missing.
Imports System.IO
Imports DevComponents.DotNetBar.Rendering
Imports DevComponents.Editors
Imports DevComponents.Editors.ComboItem
Imports DevComponents.DotNetBar
Imports GartaNia.Client
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Preferences
Imports GartaNia.SharedControls
Imports GartaNia.Client.Common.MyApplication
Imports GartaNia.Client.UserInterface.TemporaryLicense
Imports GartaNia.Fundamentals

Public Class ManagementStudio
    Inherits Office2007RibbonForm

    Private DefaultZoom As DevComponents.Editors.ComboItem
    ''' <summary>
    ''' Set only in the Shown handler, so Resize events raised while Load restores the saved size
    ''' are not written back to the preferences.
    ''' </summary>
    Private IsShown As Boolean

    Public Sub New()
        InitializeComponent()
        Me.Icon = My.Resources.FW_logo__1_
        Office2007StartButton.Icon = GartaNia.Client.Common.MyApplication.GetGartaNiaIcon
    End Sub

    ''' <summary>
    ''' Stays Nothing until the MonitorArea property is first read. Click handlers that use this
    ''' field directly rely on the monitor tab having been shown first.
    ''' </summary>
    Private WithEvents _MonitorAreaManager As InstanceAreaManager = Nothing
    <CLSCompliant(False)>
    <System.ComponentModel.Browsable(False)>
    Public ReadOnly Property MonitorArea As InstanceAreaManager
        Get
            ' The Nothing check makes the setup below run once per form: polling settings, the
            ' assembly-resolve hook, the splitter position, the filter panel and the selection
            ' subscription. A second run would add the filter control and both handlers again.
            If _MonitorAreaManager Is Nothing Then
                _MonitorAreaManager = New InstanceAreaManager(Me)

                ChangeableSettings.GetInstance().Initialize(My.Settings.PollingInterval)
                ' The resolver is registered only here, so workflow assemblies are resolved from
                ' the data folder only after the monitor area has been created.
                AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf CurrentDomain_AssemblyResolve
                ExpandableSplitter1.SplitPosition = 300
                MonitorNavigationPanePanel.Controls.Add(_MonitorAreaManager.InstanceFilterControl)
                AddHandler _MonitorAreaManager.SelectionChanged, AddressOf InstanceAreaManager_SelectionChanged
                MonitorStartStopRibbonBar.RecalcLayout()
            End If

            Return Me._MonitorAreaManager
        End Get
    End Property

    Private WithEvents _WorkflowAreaManager As StudioAreaManager = Nothing
    <CLSCompliant(False)>
    <System.ComponentModel.Browsable(False)>
    Public ReadOnly Property WorkflowAreaManager As StudioAreaManager
        Get
            ' Same lazy pattern as MonitorArea: the first read builds the manager, docks its item
            ' panel in the studio navigation panel and subscribes to its selection changes.
            ' SetManageRelatedTypesButtonLabel reads this property and can therefore trigger the
            ' creation itself.
            If _WorkflowAreaManager Is Nothing Then
                _WorkflowAreaManager = New StudioAreaManager(Me)
                StudioNavigationPanePanel.Controls.Add(_WorkflowAreaManager.GartaNiaObjectItemPanel)
                AddHandler _WorkflowAreaManager.SelectionChanged, AddressOf WorkflowArea_SelectionChanged
            End If

            Return Me._WorkflowAreaManager
        End Get
    End Property

    Private WithEvents _EventManagerAreaManager As EventManagerAreaManager = Nothing

    <CLSCompliant(False)>
    <System.ComponentModel.Browsable(False)>
    Public ReadOnly Property EventManagerAreaManager As EventManagerAreaManager
        Get
            ' First access creates the manager, adds its item panel to the event manager
            ' navigation panel and routes its SelectionChanged into the unsaved-changes flag.
            If _EventManagerAreaManager Is Nothing Then
                _EventManagerAreaManager = New EventManagerAreaManager(Me)
                EventManagerNavigationPanePanel.Controls.Add(_EventManagerAreaManager.GartaNiaObjectItemPanel)
                AddHandler _EventManagerAreaManager.SelectionChanged, AddressOf EventManagerArea_SelectionChanged
            End If

            Return Me._EventManagerAreaManager
        End Get
    End Property


    <System.ComponentModel.Browsable(False)>
    Public Property SelectedRibbonTabItem As RibbonTabItem = Nothing

    ''' <summary>
    ''' Fires only while RunMonitoring has started the timer, and rebuilds the instance list on each
    ''' tick.
    ''' </summary>
    Private Sub Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer.Tick
        _MonitorAreaManager.RefreshInstanceList()
    End Sub

    Private Sub StartButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartButtonItem.Click
        RunMonitoring()
    End Sub

    Private Sub StopButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StopButtonItem.Click
        StopMonitoring()
    End Sub

    Private Sub RefreshButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshButtonItem.Click
        _MonitorAreaManager.RefreshInstanceList()
    End Sub

    Private Sub MonitorEventsToBeSentButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MonitorEventsToBeSentButtonItem.Click
        _MonitorAreaManager.ShowEvents()
    End Sub

    Private Sub ErrorButtonItem_Click(sender As Object, e As EventArgs) Handles MonitorErrorButtonItem.Click
        _MonitorAreaManager.ShowError()
    End Sub

    Private Sub MonitorEventsToBeSentAllButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MonitorEventsToBeSentAllButtonItem.Click
        _MonitorAreaManager.ShowEventsAll()
    End Sub

    Private Sub MonitorInstanceAbortButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MonitorAbortButtonItem.Click
        ' Only the abort handler checks for a missing manager. The other monitor buttons assume
        ' the monitor tab has already created it.
        If Me._MonitorAreaManager IsNot Nothing Then Me._MonitorAreaManager.AbortSelectedItem()
    End Sub

    Private Sub MonitorInstanceDeleteButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MonitorDeleteTrackingInfoButtonItem.Click
        _MonitorAreaManager.DeleteSelectedItemTrackingInfo()
    End Sub

    Private Sub MonitorTrackingInfoButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MonitorTrackingInfoButtonItem.Click
        _MonitorAreaManager.ShowTrackingInformation()
    End Sub

    Private Sub MonitorLocateButtonItem_Click(sender As Object, e As EventArgs) Handles MonitorLocateButtonItem.Click
        _MonitorAreaManager.OpenBaseFileForSelectedItem()
    End Sub


    ''' <summary>
    ''' Shared handler for AppDomain.AssemblyResolve. It handles only names starting with
    ''' "Workflow_" and maps them to a file in the workflows data folder. For example,
    ''' "Workflow_Abc, Culture=neutral" resolves to "&lt;workflows folder&gt;\Workflow_Abc.dll".
    ''' Returning Nothing lets the runtime's normal load failure stand.
    ''' </summary>
    Private Shared Function CurrentDomain_AssemblyResolve(ByVal sender As Object, ByVal args As System.ResolveEventArgs) As System.Reflection.Assembly
        'see if the assemply passed to us startswith workflow_ 
        If args.Name.StartsWith("Workflow_") Then
            'Returns e.g. Workflow_Functions_Vd40f27002ed644f, Version=1.0.4974.30899, Culture=neutral, PublicKeyToken=null
            'this is the correct dll, but does not contain Version=1.0.4974.30899, Culture=neutral and PublicKeyToken but we do not need this
            'we extract the name (the first part of the string until the first ",") and add .dll at the end to make it e.g. Workflow_Functions_Vd40f27002ed644f.dll

            Dim assemblyFileName As String =
                    args.Name.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)(0) +
                    ".dll"

            ''Returns the path where the file could be located
            Dim path As String = System.IO.Path.Combine(
                   GartaNiaEnvironments.GetInstance().
                                        GetGartaNiaInstanceDataPath(GartaNiaDataFolder.Workflows),
                   assemblyFileName
                    )
            ' Guards against an empty combined path before touching the file system.
            If path IsNot Nothing AndAlso path.Trim() <> "" Then
                'if the file is founbd at this path, we return it = Done
                If File.Exists(path) Then
                    Return Reflection.Assembly.LoadFile(path)
                    'if the file cannot be founbd, we try to extract it from the database
                Else
                    ' When the DLL is not on disk, it is asked to be written there from the
                    ' published workflow by file name. The existence check is then repeated,
                    ' because the load can succeed only if that call actually produced the file.
                    SharedControls.LoadWorkflow.LoadWorkflowAssemblyByPublishedFileName(assemblyFileName)
                    If File.Exists(path) Then
                        Return Reflection.Assembly.LoadFile(path)
                    End If
                End If
            End If
        End If
        ' Reached for non-workflow names, for an empty path, and when extraction left no file
        ' behind.
        Return Nothing
    End Function

    ''' <summary>
    ''' Each label is looked up by key through the application's label provider. ExitButtonItem gets
    ''' only its Text set, so it receives no tooltip, unlike the controls that go through
    ''' SetLabelsToControl.
    ''' </summary>
    Private Sub FillMonitorAreaLabels()
        SetLabelsToControl(StartButtonItem, GartaNia.Fundamentals.Label.GetLabel("@General_Start", My.MyApplication.Provider))
        SetLabelsToControl(StopButtonItem, GartaNia.Fundamentals.Label.GetLabel("@General_Stop", My.MyApplication.Provider))
        SetLabelsToControl(RefreshButtonItem, GartaNia.Fundamentals.Label.GetLabel("@General_Refresh", My.MyApplication.Provider))
        SetLabelsToControl(MonitorEventsToBeSentButtonItem, GartaNia.Fundamentals.Label.GetLabel("@Diagnostics_Events", My.MyApplication.Provider))
        SetLabelsToControl(MonitorEventsToBeSentAllButtonItem, GartaNia.Fundamentals.Label.GetLabel("@General_AllEvents", My.MyApplication.Provider))
        SetLabelsToControl(MonitorErrorButtonItem, GartaNia.Fundamentals.Label.GetLabel("@General_Error", My.MyApplication.Provider))
        SetLabelsToControl(MonitorAbortButtonItem, GartaNia.Fundamentals.Label.GetLabel("@General_Abort", My.MyApplication.Provider))
        SetLabelsToControl(MonitorDeleteTrackingInfoButtonItem, GartaNia.Fundamentals.Label.GetLabel("@Workflow_DeleteTrackingInfo", My.MyApplication.Provider))
        SetLabelsToControl(MonitorTrackingInfoButtonItem, GartaNia.Fundamentals.Label.GetLabel("@General_TrackingInfo", My.MyApplication.Provider))
        SetLabelsToControl(MonitorLocateButtonItem, GartaNia.Fundamentals.Label.GetLabel("@General_Locate", My.MyApplication.Provider))
        SetLabelsToControl(MonitorStartStopRibbonBar, GartaNia.Fundamentals.Label.GetLabel("@General_StartStop", My.MyApplication.Provider))
        SetLabelsToControl(MonitorStandardRibbonBar, GartaNia.Fundamentals.Label.GetLabel("@General_Show", My.MyApplication.Provider))
        SetLabelsToControl(MonitorInstanceRibbonBar, GartaNia.Fundamentals.Label.GetLabel("@Workflow_WorkflowInstance", My.MyApplication.Provider))
        SetLabelsToControl(MonitorActionsRibbonBar, GartaNia.Fundamentals.Label.GetLabel("@General_Actions", My.MyApplication.Provider))
        ' The ribbon tab and its navigation button share one label key, so both always show the
        ' same caption.
        SetLabelsToControl(MonitorRibbonTabItem, GartaNia.Fundamentals.Label.GetLabel("@General_Monitor", My.MyApplication.Provider))
        SetLabelsToControl(MonitorButtonItem, GartaNia.Fundamentals.Label.GetLabel("@General_Monitor", My.MyApplication.Provider))
        SetLabelsToControl(DeleteWorkflowButtonItem, GartaNia.Fundamentals.Label.GetLabel("@General_Delete", My.MyApplication.Provider))
        ExitButtonItem.Text = GartaNia.Fundamentals.Label.GetLabel("@General_Exit", My.MyApplication.Provider)
    End Sub

    ''' <summary>
    ''' Start and Stop are toggled so that exactly one of them is enabled, matching whether the
    ''' timer is running.
    ''' </summary>
    Private Sub RunMonitoring()
        StopButtonItem.Enabled = True
        StartButtonItem.Enabled = False
        Timer.Start()
    End Sub

    Private Sub StopMonitoring()
        StopButtonItem.Enabled = False
        StartButtonItem.Enabled = True
        Timer.Stop()
    End Sub

    ''' <summary>
    ''' With an empty instance list, every instance action is disabled regardless of selection.
    ''' Otherwise each button follows the matching manager capability, so a selected instance that
    ''' cannot be aborted leaves Abort disabled while the others may stay enabled.
    ''' </summary>
    Private Sub InstanceAreaRefreshRibbonBar()
        If _MonitorAreaManager.InstanceSearchResultItemList.Count > 0 Then
            MonitorAbortButtonItem.Enabled = _MonitorAreaManager.CanAbortSelected
            MonitorDeleteTrackingInfoButtonItem.Enabled = _MonitorAreaManager.CanDeleteSelectedItemTrackingInfo
            MonitorTrackingInfoButtonItem.Enabled = _MonitorAreaManager.CanShowTrackingInformation
            MonitorEventsToBeSentButtonItem.Enabled = _MonitorAreaManager.CanShowEvents
            MonitorLocateButtonItem.Enabled = _MonitorAreaManager.CanLocate
            MonitorErrorButtonItem.Enabled = _MonitorAreaManager.HasError
        Else
            MonitorAbortButtonItem.Enabled = False
            MonitorDeleteTrackingInfoButtonItem.Enabled = False
            MonitorTrackingInfoButtonItem.Enabled = False
            MonitorEventsToBeSentButtonItem.Enabled = False
            MonitorLocateButtonItem.Enabled = False
            MonitorErrorButtonItem.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Raised by the monitor manager. It recomputes the ribbon button states from the new
    ''' selection.
    ''' </summary>
    Private Sub InstanceAreaManager_SelectionChanged()
        InstanceAreaRefreshRibbonBar()
    End Sub

#Region "Studio"

    Private Sub NewWorkflowButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewWorkflowButtonItem.Click
        _WorkflowAreaManager.CreateNewWorkflow()
    End Sub

    Private Sub EditWorkflowButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditWorkflowButtonItem.Click
        _WorkflowAreaManager.EditSelectedWorkflow()
    End Sub

    Private Sub CopyWorkflowButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyWorkflowButtonItem.Click
        _WorkflowAreaManager.CopySelectedWorkflow()
    End Sub

    Private Sub EditPropertiesButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditPropertiesButtonItem.Click
        _WorkflowAreaManager.EditSelectedWorkflowProperties()
    End Sub

    Private Sub StudioPermissionsButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StudioPermissionsButtonItem.Click
        _WorkflowAreaManager.EditSelectedWorkflowPermissions()
    End Sub


    Private Sub ExportWorkflowButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportWorkflowButtonItem.Click
        _WorkflowAreaManager.ExportSelectedWorkflow()
    End Sub

    Private Sub ImportWorkflowButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportWorkflowButtonItem.Click
        _WorkflowAreaManager.ImportWorkflows()
    End Sub

    ''' <summary>
    ''' A new selection changes both which buttons apply and which related-type label fits the
    ''' selected item panel's table, so both are refreshed.
    ''' </summary>
    Private Sub WorkflowArea_SelectionChanged()
        WorkflowAreaRefreshRibbonBar()
        SetManageRelatedTypesButtonLabel()
    End Sub

    Private Sub DeleteWorkflowButtonItem_Click(sender As Object, e As EventArgs) Handles DeleteWorkflowButtonItem.Click
        _WorkflowAreaManager.DisableSelectedWorkflow()
    End Sub

    Private Sub ManageRelatedTypesButtonItem_Click(sender As Object, e As EventArgs) Handles ManageRelatedTypesButtonItem.Click
        _WorkflowAreaManager.ManageWorkflowRelatedTypes()
    End Sub

    ''' <summary>
    ''' The manage-related-types button first gets the document-type caption.
    ''' SetManageRelatedTypesButtonLabel replaces it on each workflow selection change.
    ''' </summary>
    Private Sub FillWorkflowAreaLabels()
        SetLabelsToControl(NewWorkflowButtonItem, GartaNia.Fundamentals.Label.GetLabel("@Workflow_NewWorkflow", My.MyApplication.Provider))
        SetLabelsToControl(EditWorkflowButtonItem, GartaNia.Fundamentals.Label.GetLabel("@Workflow_EditWorkflow", My.MyApplication.Provider))
        SetLabelsToControl(CopyWorkflowButtonItem, GartaNia.Fundamentals.Label.GetLabel("@Workflow_CreateCopy", My.MyApplication.Provider))
        SetLabelsToControl(EditPropertiesButtonItem, GartaNia.Fundamentals.Label.GetLabel("@General_EditProperties", My.MyApplication.Provider))
        SetLabelsToControl(ExportWorkflowButtonItem, GartaNia.Fundamentals.Label.GetLabel("@Diagnostics_Export", My.MyApplication.Provider))
        SetLabelsToControl(ImportWorkflowButtonItem, GartaNia.Fundamentals.Label.GetLabel("@MailList_Import", My.MyApplication.Provider))
        SetLabelsToControl(StudioPermissionsButtonItem, GartaNia.Fundamentals.Label.GetLabel("@General_Rights", My.MyApplication.Provider))
        SetLabelsToControl(ManageRelatedTypesButtonItem, GartaNia.Fundamentals.Label.GetLabel("@Function.General_DocumentTypeEdit", My.MyApplication.Provider))
        SetLabelsToControl(WorkflowMainRibbonBar, GartaNia.Fundamentals.Label.GetLabel("@General_Main", My.MyApplication.Provider))
        SetLabelsToControl(ExportImportRibbonBar, GartaNia.Fundamentals.Label.GetLabel("@General_Manage", My.MyApplication.Provider))
        SetLabelsToControl(StudioRibbonTabItem, GartaNia.Fundamentals.Label.GetLabel("@General_Studio", My.MyApplication.Provider))
        SetLabelsToControl(StudioButtonItem, GartaNia.Fundamentals.Label.GetLabel("@General_Studio", My.MyApplication.Provider))
        SetLabelsToControl(MigrateButtonItem, GartaNia.Fundamentals.Label.GetLabel("@WF_Migrate", My.MyApplication.Provider))
        ' Labels change the button widths, so the bar's layout is recalculated before it is
        ' repainted.
        WorkflowMainRibbonBar.RecalcLayout()
        WorkflowMainRibbonBar.Refresh()
    End Sub

    ''' <summary>
    ''' Both bars are always re-enabled, and individual buttons are then gated by the selection.
    ''' Editing, copying, deleting, properties, export and permissions need only a selected
    ''' workflow. Manage related types also needs the workflow to be published and startable
    ''' manually, while Migrate needs it published and not new. For example, a published workflow
    ''' that cannot be started manually enables Migrate but not Manage related types.
    ''' </summary>
    Private Sub WorkflowAreaRefreshRibbonBar()
        WorkflowMainRibbonBar.Enabled = True
        ExportImportRibbonBar.Enabled = True
        ' Checks the manager before the selection, because this also runs from the license-expired
        ' handler, which does not go through the lazy property.
        Dim hasWorfklow As Boolean = Not _WorkflowAreaManager Is Nothing AndAlso (Not _WorkflowAreaManager.SelectedWorkflow Is Nothing)
        EditWorkflowButtonItem.Enabled = hasWorfklow
        CopyWorkflowButtonItem.Enabled = hasWorfklow
        DeleteWorkflowButtonItem.Enabled = hasWorfklow
        EditPropertiesButtonItem.Enabled = hasWorfklow
        ExportWorkflowButtonItem.Enabled = hasWorfklow
        StudioPermissionsButtonItem.Enabled = hasWorfklow
        ManageRelatedTypesButtonItem.Enabled = Not _WorkflowAreaManager Is Nothing AndAlso (Not _WorkflowAreaManager.SelectedWorkflow Is Nothing) AndAlso _WorkflowAreaManager.SelectedWorkflow.IsPublished AndAlso _WorkflowAreaManager.SelectedWorkflow.AllowToStartManually
        MigrateButtonItem.Enabled = Not _WorkflowAreaManager Is Nothing AndAlso (Not _WorkflowAreaManager.SelectedWorkflow Is Nothing) AndAlso _WorkflowAreaManager.SelectedWorkflow.IsPublished AndAlso Not _WorkflowAreaManager.SelectedWorkflow.IsNewWorkflow
    End Sub

    ''' <summary>
    ''' The caption depends on the TableId of the studio item panel: 5 gives the document-type
    ''' caption, 4 the file-type one, 7 and 8 share the contact-type one, 19 the task-type one and
    ''' 18 the forms one.
    ''' </summary>
    Private Sub SetManageRelatedTypesButtonLabel()
        Dim text As String = ""
        Select Case WorkflowAreaManager.GartaNiaObjectItemPanel.TableId
            Case 5
                text = GartaNia.Fundamentals.Label.GetLabel("@Function.General_DocumentTypeEdit", My.MyApplication.Provider)
            Case 4
                text = GartaNia.Fundamentals.Label.GetLabel("@Function.General_FileTypeEdit", My.MyApplication.Provider)
            Case 7, 8
                text = GartaNia.Fundamentals.Label.GetLabel("@permissions_EditContactTYpe", My.MyApplication.Provider)
            Case 19
                text = GartaNia.Fundamentals.Label.GetLabel("@General_EditTasktype", My.MyApplication.Provider)
            Case 18
                text = GartaNia.Fundamentals.Label.GetLabel("@General_ManageWorkflowForms", My.MyApplication.Provider)
            Case 6
                'for documents and archives no manageable types now
            Case Else
                'no manageable types
        End Select
        ' For table id 6 and any unlisted id, the text stays empty, so the button is left with an
        ' empty caption and tooltip.
        SetLabelsToControl(ManageRelatedTypesButtonItem, text)
    End Sub


#End Region

#Region "EventManager"

    ''' <summary>
    ''' The undo button starts with the Refresh caption because there are no unsaved changes yet.
    ''' EventManagerRefreshRibbonBar switches it to Undo once the change flag is set.
    ''' </summary>
    Private Sub FillEventManagerAreaLabels()
        SetLabelsToControl(EventManagerSaveButtonItem, GartaNia.Fundamentals.Label.GetLabel("@General_Save", My.MyApplication.Provider))
        SetLabelsToControl(EventManagerUndoButtonItem, GartaNia.Fundamentals.Label.GetLabel("@General_Refresh", My.MyApplication.Provider))
        SetLabelsToControl(EventManagerMainRibbonBar, GartaNia.Fundamentals.Label.GetLabel("@General_Main", My.MyApplication.Provider))
        SetLabelsToControl(EventManagerRibbonTabItem, GartaNia.Fundamentals.Label.GetLabel("@Workflow_EventManager", My.MyApplication.Provider))
        SetLabelsToControl(EventManagerButtonItem, GartaNia.Fundamentals.Label.GetLabel("@Workflow_EventManager", My.MyApplication.Provider))

        EventManagerMainRibbonBar.RecalcLayout()
        EventManagerMainRibbonBar.Refresh()
    End Sub
    ''' <summary>
    ''' In both its Undo and Refresh modes, this button reloads the event manager from storage,
    ''' which discards pending edits. The flag is then cleared so the button reverts to Refresh and
    ''' Save is disabled.
    ''' </summary>
    Private Sub EventManagerUndoButtonItem_Click(sender As Object, e As EventArgs) Handles EventManagerUndoButtonItem.Click
        _EventManagerAreaManager.Reload()
        _HasEventManagerChanges = False
        EventManagerRefreshRibbonBar()
    End Sub

    ''' <summary>
    ''' After saving, the change flag is cleared so that closing the form no longer prompts.
    ''' </summary>
    Private Sub EventManagerSaveButtonItem_Click(sender As Object, e As EventArgs) Handles EventManagerSaveButtonItem.Click
        _EventManagerAreaManager.Save()
        _HasEventManagerChanges = False
        EventManagerRefreshRibbonBar()
    End Sub

    ''' <summary>
    ''' Set by any SelectionChanged from the event manager area and cleared only by Save or Reload.
    ''' FormClosing and the ribbon state both read it.
    ''' </summary>
    Private _HasEventManagerChanges As Boolean = False

    Private Sub EventManagerArea_SelectionChanged()
        ' Only the transition from no changes to changes refreshes the ribbon. Later selection
        ' changes leave the already switched buttons alone.
        If Not _HasEventManagerChanges Then
            _HasEventManagerChanges = True
            EventManagerRefreshRibbonBar()
        End If
    End Sub

    ''' <summary>
    ''' Prompts only when there are unsaved event manager changes. Yes saves them and lets the form
    ''' close, No closes without saving, and Cancel keeps the form open.
    ''' </summary>
    Private Sub WorkflowEventManager_FormClosing(sender As Object, e As Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If _HasEventManagerChanges Then
            Dim res As MsgBoxResult = MsgBox(GartaNia.Fundamentals.Label.GetLabel("@General_ConfirmSaveChanges", My.MyApplication.Provider),
                                    MsgBoxStyle.YesNoCancel,
                                    Me.Text)

            If res = MsgBoxResult.Yes Then
                EventManagerSaveButtonItem_Click(sender, e)
            ElseIf res = MsgBoxResult.Cancel Then
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The Undo/Refresh button changes both caption and image with the flag, and Save is enabled
    ''' only while there are changes to save.
    ''' </summary>
    Private Sub EventManagerRefreshRibbonBar()

        If _HasEventManagerChanges Then
            SetLabelsToControl(EventManagerUndoButtonItem, GartaNia.Fundamentals.Label.GetLabel("@General_Undo", My.MyApplication.Provider))
            EventManagerUndoButtonItem.Image = My.Resources.Undo_32x32
        Else
            SetLabelsToControl(EventManagerUndoButtonItem, GartaNia.Fundamentals.Label.GetLabel("@General_Refresh", My.MyApplication.Provider))
            EventManagerUndoButtonItem.Image = My.Resources.Refresh_32x32
        End If
        EventManagerSaveButtonItem.Enabled = _HasEventManagerChanges

        EventManagerMainRibbonBar.Refresh()
    End Sub

#End Region

#Region "Common"
    ''' <summary>
    ''' When no tooltip is passed, the caption doubles as the tooltip.
    ''' </summary>
    Private Sub SetLabelsToControl(ByVal control As ButtonItem, ByVal text As String, Optional tooltip As String = Nothing)
        control.Text = text

        If tooltip Is Nothing Then
            control.Tooltip = text
        Else
            control.Tooltip = tooltip
        End If

        control.Refresh()
    End Sub
    Private Sub SetLabelsToControl(ByVal control As ComboBoxItem, ByVal text As String, Optional tooltip As String = Nothing)
        control.Tooltip = text
    End Sub
    Private Sub SetLabelsToControl(ByVal control As RibbonTabItem, ByVal text As String, Optional tooltip As String = Nothing)
        control.Text = text
        If tooltip Is Nothing Then
            control.Tooltip = text
        Else
            control.Tooltip = tooltip
        End If

        control.Refresh()
    End Sub
    ''' <summary>
    ''' After the caption changes, AutoSyncSize resizes the bar to fit it, and auto-scrolling is
    ''' switched off.
    ''' </summary>
    Private Sub SetLabelsToControl(ByVal control As RibbonBar, ByVal text As String, Optional tooltip As String = Nothing)
        control.Text = text
        control.AutoSyncSize()
        control.AutoScroll = False

    End Sub
    ''' <summary>
    ''' Clears the selection first, then picks the Studio tab when the Studio command-line key is
    ''' present and the Monitor tab otherwise.
    ''' </summary>
    Private Sub SelectActiveTab()
        MainRibbonControl.SelectedRibbonTabItem = Nothing

        If My.Application.ExistsInCommandLineKey(My.MyApplication.CommandLineKeys.Studio, Nothing) Then
            MainRibbonControl.SelectedRibbonTabItem = StudioRibbonTabItem
        Else
            MainRibbonControl.SelectedRibbonTabItem = MonitorRibbonTabItem
        End If
        If MainRibbonControl.SelectedRibbonTabItem Is Nothing Then MainRibbonControl.SelectedRibbonTabItem = MonitorRibbonTabItem

        ' The tab-changed handler is called directly once, so the initial tab's content is loaded.
        ' The handlers are attached only afterwards, so the assignments above do not trigger them.
        ' Calling this method again would attach both handlers a second time.
        MainRibbonControl_SelectedRibbonTabChanged(Nothing, Nothing)
        AddHandler MainRibbonControl.SelectedRibbonTabChanged, AddressOf MainRibbonControl_SelectedRibbonTabChanged
        AddHandler MainNavigationPane.PanelChanging, AddressOf MainNavigationPane_PanelChanging

    End Sub
    ''' <summary>
    ''' The main container holds exactly one area at a time: it is cleared before the new grid is
    ''' added. The matching navigation button is then clicked programmatically, and the current tab
    ''' is recorded so that later tab-change events for the same tab are ignored.
    ''' </summary>
    Private Sub ApplySelectedComponent(ByVal buttonItem As ButtonItem, ByVal control As Windows.Forms.Control)
        MainContainerPanelEx.Controls.Clear()
        MainContainerPanelEx.Controls.Add(control)
        buttonItem.RaiseClick()
        Me.SelectedRibbonTabItem = MainRibbonControl.SelectedRibbonTabItem
    End Sub
    Private Sub CloseButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitButtonItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Order matters here. The style and colour tint are applied before the first grid-background
    ''' pass, labels are filled before the splash screen is hidden, and SelectActiveTab runs before
    ''' the saved window size and state are restored.
    ''' </summary>
    Private Sub WorkflowMonitor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Re-applies the white grid background whenever the renderer's colour table changes,
        ' because a style or tint change replaces the colour table.
        AddHandler TryCast(GlobalManager.Renderer, Office2007Renderer).ColorTableChanged, AddressOf ApplyGridBackgroundColor
        StyleManager.ChangeStyle(eStyle.Office2010Black)

        ' Set Theme Colors and the Style color selection
        If Not Global.GartaNia.Client.Common.MyApplication.ApplicationUserPreferences.IsColorEmpty Then
            StyleManager.ColorTint = Global.GartaNia.Client.Common.MyApplication.ApplicationUserPreferences.StyleColor
        End If
        ' Called directly once, so the colour table already active gets the white grid background.
        ApplyGridBackgroundColor(Nothing, Nothing)

        Office2007StartButton.Text = "GartaNia"
        Me.Text = GartaNia.Fundamentals.Label.GetLabel("@Workflow_GartaniaWorkflowStudio", My.MyApplication.Provider)
        AboutButtonItem.Text = GartaNia.Fundamentals.Label.GetLabel("@General_About", My.MyApplication.Provider)

        FillWorkflowAreaLabels()
        FillEventManagerAreaLabels()
        FillMonitorAreaLabels()


        SplashScreen.DoHideSplashScreen()
        EventManagerRibbonTabItem.Visible = True
        EventManagerButtonItem.Visible = EventManagerRibbonTabItem.Visible


        SelectActiveTab()
        ' A stored width or height of zero or less means nothing was saved, so the designer size
        ' is kept.
        If WorkflowStudioPreferences.LastUsed.WorkflowStudioWidth > 0 Then Me.Width = WorkflowStudioPreferences.LastUsed.WorkflowStudioWidth
        If WorkflowStudioPreferences.LastUsed.WorkflowStudioHeight > 0 Then Me.Height = WorkflowStudioPreferences.LastUsed.WorkflowStudioHeight
        ' The stored state uses the application's own enum, and Undefined means no state was saved
        ' yet.
        If WorkflowStudioPreferences.LastUsed.WorkflowStudioWindowState <> FormWindowState.Undefined Then Me.WindowState = WorkflowStudioPreferences.LastUsed.WorkflowStudioWindowState.ToFormsState

        MainNavigationPane.NavigationBarHeight = 157
        MainNavigationPane.RecalcLayout()
        ' Any exception from ShowMoreButtons is caught and ignored, so Load still completes.
        Try
            MainNavigationPane.ShowMoreButtons()
        Catch ex As Exception

        End Try

        EventManagerButtonItem.Refresh()
    End Sub

    Private Sub AboutButtonItem_Click(sender As Object, e As EventArgs) Handles AboutButtonItem.Click
        Using newAboutBox As New GartaNia.Client.AboutBox
            newAboutBox.ShowDialog()
        End Using
    End Sub


    ''' <summary>
    ''' Updates the stored state on every resize after the form has been shown. Width and height are
    ''' stored only in the Normal state, so maximising or minimising keeps the last restored size.
    ''' For example, a 1200x800 window that is then maximised still stores 1200x800.
    ''' </summary>
    Private Sub ManagementStudio_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If IsShown Then
            WorkflowStudioPreferences.LastUsed.WorkflowStudioWindowState = Me.WindowState.ToFundamentalsState
            If Me.WindowState = FormWindowState.Normal Then
                WorkflowStudioPreferences.LastUsed.WorkflowStudioWidth = Me.Width
                WorkflowStudioPreferences.LastUsed.WorkflowStudioHeight = Me.Height
            End If
        End If
    End Sub

    Private Sub ManagementStudio_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        IsShown = True
    End Sub

    ''' <summary>
    ''' Leaves early when the tab is the one already applied. Otherwise, reading MonitorArea,
    ''' WorkflowAreaManager or EventManagerAreaManager creates that manager on first use before its
    ''' grid is shown.
    ''' </summary>
    Private Sub MainRibbonControl_SelectedRibbonTabChanged(sender As Object, e As EventArgs)

        If MainRibbonControl.SelectedRibbonTabItem Is SelectedRibbonTabItem Then Exit Sub

        If MainRibbonControl.SelectedRibbonTabItem Is MonitorRibbonTabItem Then
            ApplySelectedComponent(MonitorButtonItem, MonitorArea.InstanceDataGridViewX)
        ElseIf MainRibbonControl.SelectedRibbonTabItem Is StudioRibbonTabItem Then
            ApplySelectedComponent(StudioButtonItem, WorkflowAreaManager.StudioDataGridViewX)
        ElseIf MainRibbonControl.SelectedRibbonTabItem Is EventManagerRibbonTabItem Then
            ApplySelectedComponent(EventManagerButtonItem, Me.EventManagerAreaManager.EventWorkflowReferences)
        End If
    End Sub

    ''' <summary>
    ''' Keeps the navigation pane and ribbon in step by selecting the tab that matches the new
    ''' panel. The tab-changed handler then swaps the main content.
    ''' </summary>
    Private Sub MainNavigationPane_PanelChanging(sender As Object, e As PanelChangingEventArgs)
        If e.NewPanel Is e.OldPanel Then Exit Sub
        If e.NewPanel Is MonitorNavigationPanePanel Then
            MainRibbonControl.SelectedRibbonTabItem = MonitorRibbonTabItem


        ElseIf e.NewPanel Is StudioNavigationPanePanel Then
            MainRibbonControl.SelectedRibbonTabItem = StudioRibbonTabItem
        ElseIf e.NewPanel Is EventManagerNavigationPanePanel Then
            MainRibbonControl.SelectedRibbonTabItem = EventManagerRibbonTabItem

        End If
    End Sub


#End Region

#Region "License"

    ''' <summary>
    ''' Shows the remaining minutes through the label provider as a system-modal information box
    ''' owned by this form.
    ''' </summary>
    Private Sub LicenseActivation_LicenseExpiresSoon(sender As Object, e As LicenseExpiresSoonEventArgs)
        Me.MsgBox(GartaNia.Fundamentals.Label.GetLabel("@Workflow_LicenseExpiresInMinutes", My.MyApplication.Provider, e.MinutesToGo.ToString), MsgBoxStyle.Information + MsgBoxStyle.SystemModal)
    End Sub

    Private Sub LicenseActivation_LicenseExpired(sender As Object, e As EventArgs)

        ' Closes every other open form. The Contains check skips forms that are no longer in the
        ' open-forms collection by the time the loop reaches them, for example when closing an
        ' earlier form has already closed them.
        For Each openForm As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) Not f Is Me)
            If Application.OpenForms.Cast(Of Form)().Contains(openForm) Then
                ' Forms that support silent closing are flagged first, so their own close logic
                ' can skip any prompts.
                If TypeOf openForm Is Client.UserInterface.General.ISilentClosable Then
                    DirectCast(openForm, Client.UserInterface.General.ISilentClosable).SilentClose = True
                End If
                openForm.Close()
            End If
        Next

        ' Raising the Undo/Refresh click reloads the event manager and clears the change flag.
        ' This discards pending edits before the tab is hidden, so closing the window later does
        ' not ask to save them.
        If EventManagerUndoButtonItem.Enabled AndAlso _EventManagerAreaManager IsNot Nothing Then
            EventManagerUndoButtonItem.RaiseClick()
        End If

        EventManagerRibbonTabItem.Visible = False
        ' Re-evaluates the studio buttons after the other forms have been closed.
        WorkflowAreaRefreshRibbonBar()
        Me.MsgBox(GartaNia.Fundamentals.Label.GetLabel("@Workflow_LicenseExpired", My.MyApplication.Provider), MsgBoxStyle.Information + MsgBoxStyle.SystemModal)


    End Sub


#End Region

#Region "Style"
    ''' <summary>
    ''' The parameters are ignored, so the method serves both as the ColorTableChanged handler and
    ''' as a direct call with Nothing. It does nothing when the global renderer is not an
    ''' Office2007Renderer.
    ''' </summary>
    Private Sub ApplyGridBackgroundColor(sender As Object, e As EventArgs)
        Dim renderer As Office2007Renderer = TryCast(GlobalManager.Renderer, Office2007Renderer)
        If Not renderer Is Nothing Then
            renderer.ColorTable.DataGridView.BackgroundColor = System.Drawing.Color.White
            RibbonPredefinedColorSchemes.ApplyOffice2007ColorTable()
        End If
    End Sub


    ''' <summary>
    ''' Shadows the Visual Basic MsgBox inside this form, so every prompt here goes through the
    ''' application's message box with this form as owner.
    ''' </summary>
    Protected Function MsgBox(prompt As Object, Optional buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional title As Object = Nothing) As MsgBoxResult
        Return GartaNia.Client.Common.MyApplication.MsgBox(prompt, buttons, title, Me, "")
    End Function


#End Region


    ''' <summary>
    ''' Enabled by WorkflowAreaRefreshRibbonBar only for a selected workflow that is published and
    ''' not new.
    ''' </summary>
    Private Sub MigrateButtonItem_Click(sender As Object, e As EventArgs) Handles MigrateButtonItem.Click
        _WorkflowAreaManager.MigrateSelectedWorkflow()
    End Sub
End Class
