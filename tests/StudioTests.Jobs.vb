Imports System.IO
Imports System.Windows.Forms
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Workflow.Studio

' The jobs of the Studio, Event Manager and Monitor tabs, each from its ribbon button in the studio's main
' window behind its licence checks (StudioTests.InStudio), the dialogs they open answered as a user would
' (WhenShown), what they saved read again from the stand-in.
Partial Public Class StudioTests

    ' ---- the Studio tab ----

    ''' <summary>The record types clicked in the Studio tab's panel, File and then Document again: the grid lists each type's workflows.</summary>
    <Fact>
    Public Sub ChoosingAnotherRecordTypeListsItsWorkflowsInTheGrid()
        InStudio(Sub(studio)
                     Dim panel = studio.WorkflowAreaManager.GartaNiaObjectItemPanel
                     Dim grid = Find(Of DataGridView)(studio, "CustomDataGridViewX")
                     Dim rows = Function() grid.Rows.Cast(Of DataGridViewRow)().Select(Function(row) DirectCast(row.DataBoundItem, WorkflowSearchResultItem).WorkflowId).ToArray()
                     Click(panel.FileButtonItem)
                     Assert.Equal({3}, rows())
                     Click(panel.DocumentButtonItem)
                     Assert.Equal({1, 2}, rows())
                 End Sub)
    End Sub

    <Fact>
    Public Sub CopyEditPropertiesAndDeleteFromTheRibbon()
        InStudio(Sub(studio)
                     SelectWorkflow(studio, "Contract approval")
                     ' The copy of a version 1 workflow is confirmed first, then named.
                     WhenShown("Form", Sub(box) UserInput.Press(Find(Of Button)(box, "save")))
                     WhenShown("NewNameSelection", Sub(dialog)
                                                       Find(Of TextBox)(dialog, "NameTextBoxTrim").Text = "Contract approval 2"
                                                       UserInput.Press(Find(Of Button)(dialog, "OKButtonX"))
                                                   End Sub)
                     Click(studio.CopyWorkflowButtonItem)
                     Assert.Equal("Contract approval 2", studio.WorkflowAreaManager.SelectedWorkflow.Name)

                     ' Saving a version 1 workflow's properties is confirmed too.
                     WhenShown("WorkflowEditField", Sub(dialog)
                                                        Find(Of TextBox)(dialog, "DescriptionTextBox").Text = "Approval of a changed contract"
                                                        UserInput.Press(Find(Of Button)(dialog, "CreateButtonX"))
                                                    End Sub)
                     WhenShown("Form", Sub(box) UserInput.Press(Find(Of Button)(box, "save")))
                     Click(studio.EditPropertiesButtonItem)

                     SelectWorkflow(studio, "Invoice review")
                     WhenShown("MessageBoxForm", Sub(box) ClickButton(box, "Yes"))
                     Click(studio.DeleteWorkflowButtonItem)
                     Assert.DoesNotContain("Invoice review", Listed(studio))
                     ' Shown again after a refresh: the list as the panel loads it anew.
                     studio.WorkflowAreaManager.GartaNiaObjectItemPanel.TableId = TableId.File
                     studio.WorkflowAreaManager.GartaNiaObjectItemPanel.TableId = TableId.Document
                     Assert.Equal({"Contract approval", "Contract approval 2"}, Listed(studio).OrderBy(Function(name) name))
                 End Sub)
        Dim copy = Global.GartaNia.Fundamentals.Model.Workflow.Workflow.LoadByTableId(_provider, TableId.Document, False).Single(Function(w) w.Name = "Contract approval 2")
        Assert.Equal("Approval of a changed contract", copy.Description)
        Dim version = Global.GartaNia.Fundamentals.Model.Workflow.WorkflowVersion.LoadLatestVersion(_provider, copy.WorkflowId)
        Assert.Equal(1, version.Version)
        Assert.Contains("x:Class=""Workflow_" & copy.GUID & "_build1""", Text.Encoding.UTF8.GetString(version.XomlFile))
    End Sub

    <Fact>
    Public Sub RelatedTypesAndPermissionsOfAWorkflow()
        Dim permissions As String = Nothing, related As String = Nothing
        InStudio(Sub(studio)
                     SelectWorkflow(studio, "Contract approval")
                     WhenShown("PermissionList", Sub(dialog)
                                                     permissions = String.Join(", ", FindOf(Of DataGridView)(dialog).Rows.Cast(Of DataGridViewRow)().
                                                                               Select(Function(row) CStr(row.Cells("Name").Value) & " " & CStr(row.Cells("RoleName").Value)))
                                                     UserInput.Press(DirectCast(dialog.AcceptButton, Button))
                                                 End Sub)
                     Click(studio.StudioPermissionsButtonItem)

                     Assert.True(studio.ManageRelatedTypesButtonItem.Enabled)
                     WhenShown("MultipleItemsSelectionDialog`1", Sub(dialog)
                                                                     Dim types = FindOf(Of CheckedListBox)(dialog)
                                                                     related = String.Join(", ", types.CheckedItems.Cast(Of String)())
                                                                     types.SetItemChecked(types.Items.IndexOf("General document"), False)
                                                                     UserInput.Press(DirectCast(dialog.AcceptButton, Button))
                                                                 End Sub)
                     Click(studio.ManageRelatedTypesButtonItem)
                 End Sub)
        Assert.Equal("Demo User Workflow designer", permissions)
        ' The dialog shows the type related before checked.
        Assert.Equal("General document", related)
        Assert.Empty(Global.GartaNia.Fundamentals.Model.Workflow.Workflow.LoadRelatedObjectTypeIds(_provider, 1, TableId.Document))
    End Sub

    <Fact>
    Public Sub ExportedWorkflowIsImportedUnderANewName()
        Dim file = Path.Combine(Path.GetTempPath(), "studio-export-" & Guid.NewGuid().ToString("N") & ".xml")
        Try
            InStudio(Sub(studio)
                         SelectWorkflow(studio, "Contract approval")
                         WhenShown("DialogForm", Sub(dialog) ChooseFile(dialog, file))
                         Click(studio.ExportWorkflowButtonItem)

                         ' The name is in use: the import asks for another.
                         WhenShown("DialogForm", Sub(dialog) ChooseFile(dialog, file))
                         WhenShown("ImportWorkflowNewName", Sub(dialog)
                                                                Find(Of TextBox)(dialog, "NameTextBoxTrim").Text = "Contract approval (imported)"
                                                                UserInput.Press(Find(Of Button)(dialog, "OKButtonX"))
                                                            End Sub)
                         Click(studio.ImportWorkflowButtonItem)
                         Assert.Contains("Contract approval (imported)", Listed(studio))
                     End Sub)
            Dim imported = Global.GartaNia.Fundamentals.Model.Workflow.Workflow.LoadByTableId(_provider, TableId.Document, False).Single(Function(w) w.Name = "Contract approval (imported)")
            Dim version = Global.GartaNia.Fundamentals.Model.Workflow.WorkflowVersion.LoadLatestVersion(_provider, imported.WorkflowId)
            Assert.False(version.Published)
            Assert.Contains("CodeActivity x:Name=""Step1""", Text.Encoding.UTF8.GetString(version.XomlFile))
            Assert.Equal("approverId", Assert.Single(Global.GartaNia.Fundamentals.Model.Workflow.WorkflowVersionProperty.LoadByWorkflowVersionId(_provider, version.WorkflowVersionId)).Name)
        Finally
            If IO.File.Exists(file) Then IO.File.Delete(file)
        End Try
    End Sub

    ''' <summary>
    ''' Migrating a published workflow: its ribbon job (StudioAreaManager.MigrateSelectedWorkflow) names 013's
    ''' WPF DesignerWindow, which Mono cannot load. Its migration form is made as the job makes it and proposes
    ''' a name not in use; once the designer has saved the new workflow, the job copies the permissions and
    ''' related types to it.
    ''' </summary>
    <Fact>
    Public Sub MigrationProposesAFreeNameAndCopiesPermissionsAndTypes()
        Dim source = Global.GartaNia.Fundamentals.Model.Workflow.Workflow.LoadById(_provider, 1, False)
        Dim taken = Global.GartaNia.Fundamentals.Model.Workflow.Workflow.Copy(_provider, 1, "Contract approval(migrated)")
        Using form As New WorkflowMigrationForm(source)
            Assert.Equal("Contract approval(migrated2)", form.WorkflowName)
        End Using
        Global.GartaNia.Fundamentals.Model.Workflow.Workflow.CopyPermissionAndTypes(_provider, source.WorkflowId, taken.WorkflowId, True, True)
        Assert.Equal({1}, Global.GartaNia.Fundamentals.Model.Workflow.Workflow.LoadRelatedObjectTypeIds(_provider, taken.WorkflowId, TableId.Document))
        Assert.Equal(2, Assert.Single(Global.GartaNia.Fundamentals.Model.Permission.AllowablePermission.LoadByNodeIdAndType(_provider, taken.WorkflowId, NodeType.WorkFlow)).RoleId)
    End Sub

    ' ---- the Event Manager tab ----

    <Fact>
    Public Sub EventManagerLinksAWorkflowToAnEventForATypeAndSavesIt()
        Dim before As String = Nothing, after As String = Nothing
        InStudio(Sub(studio)
                     Click(studio.EventManagerRibbonTabItem)
                     Dim references = studio.EventManagerAreaManager.EventWorkflowReferences
                     Dim events = DirectCast(Member(references, "SystemEventsListView"), ListView)
                     Dim workflows = DirectCast(Member(references, "WorkflowsListView"), ListView)
                     Dim types = DirectCast(Member(references, "ObjectTypesListView"), ListView)
                     ' In the data, creating a document of the general type starts Invoice review.
                     Item(events, "Document created").Selected = True
                     Item(workflows, "Invoice review").Selected = True
                     before = Checked(workflows) & " / " & Checked(types)
                     ' Changing a general document starts it too: the link checked (for all types), then only that type.
                     Item(events, "Document changed").Selected = True
                     Item(workflows, "Invoice review").Selected = True
                     Item(workflows, "Invoice review").Checked = True
                     types.Items(0).Checked = False
                     Item(types, "General document").Checked = True
                     Assert.True(studio.EventManagerSaveButtonItem.Enabled)
                     Click(studio.EventManagerSaveButtonItem)
                     ' Refresh: the links as the server gives them back.
                     Click(studio.EventManagerUndoButtonItem)
                     Item(events, "Document changed").Selected = True
                     Item(workflows, "Invoice review").Selected = True
                     after = Checked(workflows) & " / " & Checked(types)
                 End Sub)
        Assert.Equal("Invoice review / General document", before)
        Assert.Equal("Invoice review / General document", after)
        Dim saved = Global.GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent.LoadAll(_provider).Single(Function(link) link.SystemEventId = 2)
        Assert.Equal(2, saved.WorkflowId)
        Assert.Contains("conditionCell valueMember='1'", saved.Condition)
    End Sub

    <Fact>
    Public Sub EventManagerUndoDiscardsAnUnsavedLink()
        Dim undone As String = Nothing, saveEnabled As Boolean = True
        InStudio(Sub(studio)
                     Click(studio.EventManagerRibbonTabItem)
                     Dim references = studio.EventManagerAreaManager.EventWorkflowReferences
                     Dim events = DirectCast(Member(references, "SystemEventsListView"), ListView)
                     Dim workflows = DirectCast(Member(references, "WorkflowsListView"), ListView)
                     Item(events, "Document changed").Selected = True
                     Item(workflows, "Invoice review").Selected = True
                     Item(workflows, "Invoice review").Checked = True
                     ' The refresh button is Undo while there are changes.
                     Click(studio.EventManagerUndoButtonItem)
                     saveEnabled = studio.EventManagerSaveButtonItem.Enabled
                     Item(events, "Document changed").Selected = True
                     undone = Checked(workflows)
                 End Sub)
        Assert.Equal("", undone)
        Assert.False(saveEnabled)
        Assert.DoesNotContain(Global.GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent.LoadAll(_provider), Function(link) link.SystemEventId = 2)
    End Sub

    ' ---- the Monitor tab ----

    <Fact>
    Public Sub MonitorListsTheInstancesWithTheirStatesAndFiltersThem()
        ' The web service's address, as the studio's start sets it.
        Global.GartaNia.Workflow.ActivitiesV1.WebService.Shared.GartaNiaWebServerUrl = _url & "/GartaNia/GartaNiaWebServer/Service.asmx"
        Dim listed As String = Nothing, counts As String = Nothing, completed As String = Nothing
        InStudio(Sub(studio)
                     Click(studio.MonitorRibbonTabItem)
                     Dim monitor = studio.MonitorArea
                     Click(studio.RefreshButtonItem)
                     listed = Instances(monitor)
                     counts = String.Join(" /", monitor.InstanceDataGridViewX.ItemsInformationItemContainer.SubItems.Cast(Of DevComponents.DotNetBar.BaseItem)().Skip(1).Select(Function(label) label.Text))
                     monitor.InstanceFilterControl.CurrentState = Global.GartaNia.Fundamentals.Enums.Workflow.WorkflowInstanceState.Completed
                     Click(Find(Of Button)(monitor.InstanceFilterControl, "SearchButtonX"))
                     completed = Instances(monitor)
                 End Sub)
        Assert.Equal("Floor plan Contract approval NotStarted, Lease agreement Contract approval Executing, Floor plan Invoice review Completed", listed)
        Assert.Equal(" 1 @General_NotStarted / 1 @General_Running / 1 @General_TaskCompleted", counts)
        Assert.Equal("Floor plan Invoice review Completed", completed)
    End Sub

    <Fact>
    Public Sub MonitorFiltersRunningInstancesByTheirStartOnly()
        Global.GartaNia.Workflow.ActivitiesV1.WebService.Shared.GartaNiaWebServerUrl = _url & "/GartaNia/GartaNiaWebServer/Service.asmx"
        Dim startedEnabled, completedEnabled As Boolean
        InStudio(Sub(studio)
                     Click(studio.MonitorRibbonTabItem)
                     Dim filter = studio.MonitorArea.InstanceFilterControl
                     ' The states listed: All, Initial, Suspended, NotRunning, Running, Completed.
                     Click(Find(Of ComboBox)(filter, "StateComboBoxEx"))
                     UserInput.Keys("Down", "Down", "Down", "Down", "Return")
                     Settle()
                     Assert.Equal(Global.GartaNia.Fundamentals.Enums.Workflow.WorkflowInstanceState.Running, filter.CurrentState)
                     startedEnabled = Find(Of Control)(filter, "StartedDateFilterControl").Enabled
                     completedEnabled = Find(Of Control)(filter, "CompletedDateFilterControl").Enabled
                     ' All again, the filter the studio keeps for the next start.
                     Click(Find(Of ComboBox)(filter, "StateComboBoxEx"))
                     UserInput.Keys("Up", "Up", "Up", "Up", "Return")
                     Settle()
                 End Sub)
        Assert.True(startedEnabled)
        Assert.False(completedEnabled)
    End Sub

    <Fact>
    Public Sub MonitorAbortsInstancesAndStartsAndStopsPolling()
        Global.GartaNia.Workflow.ActivitiesV1.WebService.Shared.GartaNiaWebServerUrl = _url & "/GartaNia/GartaNiaWebServer/Service.asmx"
        Dim aborted As String = Nothing, polling As Boolean, stopped As Boolean
        InStudio(Sub(studio)
                     Click(studio.MonitorRibbonTabItem)
                     Dim monitor = studio.MonitorArea
                     Click(studio.RefreshButtonItem)
                     SelectInstance(monitor, 3)
                     Assert.True(studio.MonitorAbortButtonItem.Enabled)
                     ' Not started: aborted without a question, the list loaded again.
                     Click(studio.MonitorAbortButtonItem)
                     aborted = Instances(monitor)
                     ' A running one: asked first, then its abort is queued as an event to be sent to it.
                     SelectInstance(monitor, 1)
                     WhenShown("MessageBoxForm", Sub(box) ClickButton(box, "Yes"))
                     Click(studio.MonitorAbortButtonItem)
                     Click(studio.StartButtonItem)
                     polling = studio.Timer.Enabled AndAlso studio.StopButtonItem.Enabled AndAlso Not studio.StartButtonItem.Enabled
                     Click(studio.StopButtonItem)
                     stopped = Not studio.Timer.Enabled AndAlso studio.StartButtonItem.Enabled
                 End Sub)
        Assert.Contains("Floor plan Contract approval Aborted", aborted)
        Assert.Equal("@General_AbortedManually", Global.GartaNia.Fundamentals.Model.Workflow.WorkflowInstance.LoadById(_provider, 3).LastError)
        Assert.Equal({1, Global.GartaNia.Fundamentals.Model.Workflow.WorkflowInstance.CONST_SYSTEM_EVENT_NUMBER_ABORT_WORKFLOW},
                     Global.GartaNia.Fundamentals.Model.Workflow.WorkflowSendEvent.LoadByInstanceId(_provider, 1).Select(Function(e) e.EventNumber).ToArray())
        Assert.True(polling)
        Assert.True(stopped)
    End Sub

    <Fact>
    Public Sub MonitorShowsAnInstancesEventsToBeSentAndError()
        Global.GartaNia.Workflow.ActivitiesV1.WebService.Shared.GartaNiaWebServerUrl = _url & "/GartaNia/GartaNiaWebServer/Service.asmx"
        Dim events As String = Nothing, allEvents As String = Nothing, shownError As String = Nothing, tracking As String = Nothing
        InStudio(Sub(studio)
                     Click(studio.MonitorRibbonTabItem)
                     Dim monitor = studio.MonitorArea
                     Click(studio.RefreshButtonItem)
                     SelectInstance(monitor, 1)
                     Dim eventsOf = Function(dialog As Form) String.Join(", ", Find(Of DataGridView)(dialog, "EventsGrid").Rows.Cast(Of DataGridViewRow)().
                                                                              Select(Function(row) CStr(row.Cells("EventNumberColumn").Value) & " " & CStr(row.Cells("EventWfInstanceColumn").Value)))
                     WhenShown("EventsToBeSentForm", Sub(dialog)
                                                         events = eventsOf(dialog)
                                                         dialog.Close()
                                                     End Sub)
                     Click(studio.MonitorEventsToBeSentButtonItem)
                     WhenShown("EventsToBeSentForm", Sub(dialog)
                                                         allEvents = eventsOf(dialog)
                                                         dialog.Close()
                                                     End Sub)
                     Click(studio.MonitorEventsToBeSentAllButtonItem)
                     WhenShown("ErrorForm", Sub(dialog)
                                                shownError = FindOf(Of TextBox)(dialog).Text
                                                dialog.Close()
                                            End Sub)
                     Click(studio.MonitorErrorButtonItem)
                     ' Tracking info can be asked for; its job (ShowTrackingInformation) names 013's WPF window, which Mono cannot load.
                     tracking = studio.MonitorTrackingInfoButtonItem.Enabled.ToString()
                 End Sub)
        Assert.Equal("1 6f1c2a50-0000-4000-8000-0000000c0001", events)
        Assert.Equal(events, allEvents)
        Assert.Equal("The approver 7 is no user.", shownError)
        Assert.Equal("True", tracking)
    End Sub

    Private Shared Sub SelectInstance(monitor As InstanceAreaManager, id As Integer)
        Dim grid = monitor.InstanceDataGridViewX.CustomDataGridViewX
        Dim row = grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) DirectCast(r.DataBoundItem, InstanceSearchResultItem).WorkflowInstanceNode.WorkflowInstanceId = id)
        grid.CurrentCell = row.Cells.Cast(Of DataGridViewCell)().First(Function(c) c.Visible)
        row.Selected = True
    End Sub

    Private Shared Function Instances(monitor As InstanceAreaManager) As String
        Return String.Join(", ", monitor.InstanceSearchResultItemList.Select(Function(item) item.WorkflowInstanceNode.Title & " " & item.WorkflowInstanceNode.WorkflowName & " " & item.WorkflowInstanceNode.State.ToString()))
    End Function

    ' ---- the harmless mistakes: the studio's own messages ----

    <Fact>
    Public Sub NewWorkflowWithoutANameAndAnImportOfNoExportAreRefused()
        Dim file = Path.Combine(Path.GetTempPath(), "studio-noexport-" & Guid.NewGuid().ToString("N") & ".xml")
        IO.File.WriteAllText(file, "Minutes of the board meeting")
        Dim nameError As String = Nothing, importMessage As String = Nothing, createEnabled As Boolean = True
        Try
            InStudio(Sub(studio)
                         WhenShown("WorkflowEditField", Sub(dialog)
                                                            Dim create = Find(Of Button)(dialog, "CreateButtonX")
                                                            Click(create)
                                                            createEnabled = create.Enabled
                                                            nameError = DirectCast(Member(dialog, "ErrorProvider"), ErrorProvider).GetError(Find(Of Control)(dialog, "WFNameTextBox"))
                                                            UserInput.Press(Find(Of Button)(dialog, "CancelButtonX"))
                                                        End Sub)
                         ' The New button's job (StudioAreaManager.CreateNewWorkflow) names 013's WPF DesignerWindow,
                         ' which Mono cannot load: its name dialog is opened as that job opens it.
                         Dim workflow = Global.GartaNia.Fundamentals.Model.Workflow.Workflow.Create(_provider)
                         workflow.TableId = studio.WorkflowAreaManager.GartaNiaObjectItemPanel.TableId
                         Using dialog As New Global.GartaNia.SharedControls.Workflow.WorkflowEditField(workflow, False)
                             Assert.Equal(DialogResult.Cancel, dialog.ShowDialog())
                         End Using

                         WhenShown("DialogForm", Sub(dialog) ChooseFile(dialog, file))
                         WhenShown("MessageBoxForm", Sub(box)
                                                         importMessage = CStr(Member(box, "msgbox_text"))
                                                         ClickButton(box, "OK")
                                                     End Sub)
                         Click(studio.ImportWorkflowButtonItem)
                     End Sub)
        Finally
            IO.File.Delete(file)
        End Try
        Assert.False(createEnabled)
        Assert.Contains("Workflow_NameMustBeFilled", nameError)
        Assert.Contains("Workflow_NotValidExportFile", importMessage)
        Assert.Equal(7, Global.GartaNia.Fundamentals.Model.Workflow.Workflow.LoadAll(_provider, False).Count)
    End Sub

    ' ---- driving the studio ----

    ''' <summary>The row of the workflow of that name, selected as a click selects it.</summary>
    Private Shared Sub SelectWorkflow(studio As ManagementStudio, name As String)
        Dim grid = Find(Of DataGridView)(studio, "CustomDataGridViewX")
        Dim row = grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) DirectCast(r.DataBoundItem, WorkflowSearchResultItem).Workflow.Name = name)
        grid.CurrentCell = row.Cells.Cast(Of DataGridViewCell)().First(Function(c) c.Visible)
        row.Selected = True
        Application.DoEvents()
    End Sub

    Private Shared Function Item(list As ListView, text As String) As ListViewItem
        Return list.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = text)
    End Function

    Private Shared Function Checked(list As ListView) As String
        Return String.Join(", ", list.Items.Cast(Of ListViewItem)().Where(Function(i) i.Checked).Select(Function(i) i.Text))
    End Function

    Private Shared Function Listed(studio As ManagementStudio) As String()
        Return studio.WorkflowAreaManager.WorkflowToDisplay.Select(Function(item) item.Workflow.Name).ToArray()
    End Function

    Private Shared Sub ClickButton(form As Form, text As String)
        UserInput.Press(AllControls(form).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = text))
    End Sub

    Private Shared Function FindOf(Of T As Control)(parent As Control) As T
        Return AllControls(parent).OfType(Of T)().First()
    End Function

    Private Shared Function AllControls(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    ''' <summary>The file name put into Mono's file dialog, its Open/Save button clicked.</summary>
    Private Shared Sub ChooseFile(dialogForm As Form, fileName As String)
        Dim fileDialog = Member(dialogForm, "owner")
        DirectCast(Member(fileDialog, "fileNameComboBox"), ComboBox).Text = fileName
        UserInput.Press(DirectCast(Member(fileDialog, "openSaveButton"), Button))
    End Sub

    ''' <summary>Clicks the ribbon item (a button, a tab) on the screen as a user does; the studio then does what the click starts (the windows it opens answered meanwhile).</summary>
    Private Shared Sub Click(item As DevComponents.DotNetBar.BaseItem)
        UserInput.Press(item)
        Settle()
    End Sub

    ''' <summary>Clicks the control on the screen as a user does and lets the window do what the click starts.</summary>
    Private Shared Sub Click(control As Control)
        UserInput.Press(control)
        Settle()
    End Sub

    Private ReadOnly _answers As New Queue(Of KeyValuePair(Of String, Action(Of Form)))

    ''' <summary>Once a window of that class is shown (after the ones asked for before), the user does work in it.</summary>
    Private Sub WhenShown(typeName As String, work As Action(Of Form))
        _answers.Enqueue(New KeyValuePair(Of String, Action(Of Form))(typeName, work))
    End Sub

    ''' <summary>
    ''' Answers the windows asked for in turn while work runs; a window nobody answers within a minute
    ''' is closed, so that a broken job ends its test.
    ''' </summary>
    Private Sub AnswerWindows(studio As Form, work As Action)
        Dim since = DateTime.Now
        Dim timer As New Timer With {.Interval = 250}
        AddHandler timer.Tick, Sub()
                                   Dim shown = Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot studio AndAlso f.Visible).LastOrDefault()
                                   If shown Is Nothing Then Return
                                   If _answers.Count > 0 AndAlso shown.GetType().Name = _answers.Peek().Key Then
                                       since = DateTime.Now
                                       ' Posted, so that the timer ticks on in the windows the work opens.
                                       Dim answer = _answers.Dequeue().Value
                                       shown.BeginInvoke(New MethodInvoker(Sub() answer(shown)))
                                   ElseIf DateTime.Now - since > TimeSpan.FromMinutes(1) Then
                                       since = DateTime.Now
                                       Console.WriteLine("unanswered: {0} {1}: {2}", shown.GetType().Name, shown.Text, Texts(shown))
                                       shown.Close()
                                   End If
                               End Sub
        timer.Start()
        Try
            work()
        Finally
            timer.Dispose()
        End Try
        Assert.Empty(_answers)
    End Sub

End Class
