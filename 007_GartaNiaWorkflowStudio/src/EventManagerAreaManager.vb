' Manages the event manager area, where system events are linked to workflows, with a record-kind
' panel and an EventWorkflowReferences control. For each table, it caches the system events,
' eligible workflows and object types. It also keeps one flat list of event–workflow links
' (WseContainer) that covers all tables. When the panel selection changes, the control's lists are
' rebuilt. Checking a workflow turns its link on or off. Checking object types rewrites the link's
' condition XML. Save writes enabled, modified links and deletes unchecked links that were loaded.
' The IgnoreEvents flag surrounds every programmatic update of the control, so the handlers it
' fires set Cancel instead of repopulating.
Imports GartaNia.Workflow.Studio.My.Resources
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums
Imports System.Text
Imports System.Security
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.Notification
Imports WorkflowSystemEvent = GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent
Public Class EventManagerAreaManager
  ''' <summary>
  ''' Raised only after the user checks a workflow or object type and a link has changed, not when
  ''' the selection merely moves.
  ''' </summary>
  Public Event SelectionChanged()
  Friend WithEvents EventWorkflowReferences As EventWorkflowReferences
  Friend WithEvents GartaNiaObjectItemPanel As GartaNiaObjectItemPanel
  Public Property ParentForm As System.Windows.Forms.Form
  ''' <summary>
  ''' Set to True around each programmatic change to EventWorkflowReferences, so the handlers it
  ''' fires back reject the change instead of recursing. While it is set, Save is also skipped.
  ''' </summary>
  Private IgnoreEvents As Boolean = False
  ''' <summary>
  ''' LoadSystemEvents gives every table in AvailableTableIdList an entry here, even an empty one,
  ''' so indexing by the current table only fails for tables outside the panel.
  ''' </summary>
  Private SystemEvents As Dictionary(Of TableId, GartaNiaObjectList(Of SystemEvent))
  Private Workflows As Dictionary(Of TableId, GartaNiaObjectList(Of Model.Workflow.Workflow))
  Private ObjectTypes As Dictionary(Of TableId, ArrayList)
  ''' <summary>
  ''' Holds links for every table. Loaded links are wrapped with True and links created by FindWse
  ''' with False, and no entry is removed from the list. Unchecked links are only deleted from
  ''' storage by Save.
  ''' </summary>
  Private WorkflowSystemEvents As GartaNiaObjectList(Of WseContainer)

  ''' <summary>
  ''' In the header, {0} takes the table id. In each row, {0} is the table id, {1} the field name
  ''' used for both display and name, {2} the typeMember number and {3} the object type id.
  ''' </summary>
  Private Readonly WseConditionXmlHeader As String = "<object><condition condition='' tableId='{0}'><table>"
  Private Readonly WseConditionXmlRow As String = "<row groupIndex='0' objectTypeCell='{0}' conditionCellType='GartaNia.SharedControls.ComboItem' andOrCell='1'>
  <fieldNameCell valueMember='-1' displayMember='{1}' nameMember='{1}' typeMember='{2}' baseFieldType='12' />
  <operatorCell valueMember='0' displayMember='=' nameMember='' typeMember='-1' baseFieldType='12' />
  <conditionCell valueMember='{3}' displayMember='Type {3}' nameMember='' typeMember='-1' baseFieldType='5' />
</row>"
  Private Readonly WseConditionXmlFooter As String = "</table></condition></object>"
  Private ReadOnly Property CurrentTableId As TableId
    Get
      ' Follows the panel's current record kind, so every cache lookup below uses whatever the
      ' panel has selected at that moment.
      Return GartaNiaObjectItemPanel.TableId
    End Get
  End Property

  Sub New(hostForm As System.Windows.Forms.Form)
    Me.ParentForm = hostForm

    EventWorkflowReferences = New EventWorkflowReferences()
    EventWorkflowReferences.Dock = DockStyle.Fill
    AddHandler EventWorkflowReferences.SystemEventsSelectionChanged, AddressOf EventWorkflowReferences_SystemEventsSelectionChanged
    AddHandler EventWorkflowReferences.WorkflowsSelectionChanged, AddressOf WorkflowsListView_SelectedIndexChanged
    AddHandler EventWorkflowReferences.WorkflowItemChecked, AddressOf WorkflowsListView_WorkflowsItemChecked
    AddHandler EventWorkflowReferences.ObjectTypeItemChecked, AddressOf EventWorkflowReferences_ObjectTypeItemChecked
    GartaNiaObjectItemPanel = New GartaNiaObjectItemPanel
    GartaNiaObjectItemPanel.Dock = DockStyle.Fill
    AddHandler GartaNiaObjectItemPanel.SelectionChanged, AddressOf Component_SelectionChanged
    ' Only loads the caches. The lists stay empty until the panel raises SelectionChanged or
    ' Reload runs.
    ReloadData()
  End Sub

  Private Sub Component_SelectionChanged()
    ' Returns while any cache is still Nothing, for example when the panel fires before the first
    ' load has succeeded.
    If SystemEvents Is Nothing OrElse Workflows Is Nothing OrElse ObjectTypes Is Nothing OrElse WorkflowSystemEvents Is Nothing Then Return
    SetConditionGroupboxLabel()
    PopulateSystemEventsListView()
    PopulateWorkflowsListView()
    PopulateObjectTypesListView()
    ' Runs after all lists are rebuilt, so the selected system event and workflow refer to the new
    ' items. The fresh attributes object is not read afterwards.
    EventWorkflowReferences_SystemEventsSelectionChanged(New SystemEventsSelectionAttributes)
    PopulateDescriptionBox()
  End Sub

  Private Sub EventWorkflowReferences_SystemEventsSelectionChanged(e As SystemEventsSelectionAttributes)
    If Not IgnoreEvents Then
      PopulateWorkflowCheckboxes()
      WorkflowsListView_SelectedIndexChanged(e)
    Else
      ' A change that arrives during a programmatic update is reported back as cancelled.
      e.Cancel = True
    End If
  End Sub

  Private Sub WorkflowsListView_SelectedIndexChanged(e As SystemEventsSelectionAttributes)
    If Not IgnoreEvents Then
      PopulateObjectTypesCheckboxes()
      PopulateDescriptionBox()
    Else
      e.Cancel = True
    End If
  End Sub

  Sub WorkflowsListView_WorkflowsItemChecked(e As WorkflowCheckedEventArguments)
    If Not IgnoreEvents Then
      ' FindWse creates and appends a link if none exists, so checking a workflow that has no
      ' stored link adds a new, unsaved container. This assumes a system event is selected.
      Dim wse As WseContainer = FindWse(EventWorkflowReferences.SelectedSystemEvent.SystemEventId, e.ClickedWorkflow.WorkflowId)
      ' Save deletes a loaded link that ends up not enabled, and it saves an enabled link that is
      ' marked modified.
      wse.IsEnabled = e.IsChecked
      wse.IsModified = True

      ' Refreshes the object-type checkboxes for the changed link. A cancel from that refresh is
      ' passed on to the checkbox event.
      Dim ss = New SystemEventsSelectionAttributes
      WorkflowsListView_SelectedIndexChanged(ss)
      If ss.Cancel Then
        e.Cancel = True
      End If
      RaiseEvent SelectionChanged()
    Else
      e.Cancel = True
    End If
 End Sub

  Sub EventWorkflowReferences_ObjectTypeItemChecked(e As ObjectTypeCheckedEventArguments)
    If Not IgnoreEvents Then
      ' Clicking the "all types" box sets every type box. Any other click only resyncs the "all"
      ' box. For example, with three types and two checked, checking the third makes allChecked
      ' True, and the "all" box is ticked silently.
      If e.TypeId = EventWorkflowReferences.AllTypesCheckboxId Then
        SetAllObjectTypesCheckboxes(e.IsChecked)
      Else
        Dim allChecked = EventWorkflowReferences.AreAllObjectTypesChecked
        If Not EventWorkflowReferences.IsAllObjectTypesChecked = allChecked Then
          ' The flag stops the resulting "all" box event from calling SetAllObjectTypesCheckboxes,
          ' which would overwrite the user's individual choices.
          IgnoreEvents = True
          EventWorkflowReferences.IsAllObjectTypesChecked = allChecked
          IgnoreEvents = False
        End If
      End If
      ' Rebuilds the whole condition from the types that are checked now, so the previous
      ' condition is never merged.
      StoreObjectTypesCheckboxesToCurrentWse()
      RaiseEvent SelectionChanged()
    Else
      e.Cancel = True
    End If
  End Sub

  Private Function FindAllWsesForSelectedSystemEvent() As GartaNiaObjectList(Of WseContainer)
    Dim wses = New GartaNiaObjectList(Of WseContainer)()
    ' Returns an empty list when the selection is not in the system events list, even if an event
    ' is still marked as selected.
    If EventWorkflowReferences.IsSelectionInSystemEvents Then
      For Each wse As WseContainer In WorkflowSystemEvents
        If wse.Item.SystemEventId = EventWorkflowReferences.SelectedSystemEvent.SystemEventId Then
          wses.Add(wse)
        End If
      Next
    End If
    Return wses
  End Function

  Private Sub SetAllObjectTypesCheckboxes(checked As Boolean)
    IgnoreEvents = True
    EventWorkflowReferences.SetAllObjectTypesCheckboxes(checked)
    IgnoreEvents = False
  End Sub

  Private Sub SetConditionGroupboxLabel()
    If CurrentTableId = TableId.Person OrElse CurrentTableId = TableId.Company Then
      EventWorkflowReferences.ConditionGroupLabel = Label.GetLabel("@addressbook_contacttype", My.MyApplication.Provider)
    ElseIf CurrentTableId = TableId.Document Then
      EventWorkflowReferences.ConditionGroupLabel = Label.GetLabel("@General_DocumentType", My.MyApplication.Provider)
    Else
      ' Tables other than Person, Company and Document take their label key from the enum name,
      ' so Notification gives "@Types_Notification".
      EventWorkflowReferences.ConditionGroupLabel = Label.GetLabel("@Types_" & CurrentTableId.ToString, My.MyApplication.Provider)
    End If
  End Sub

  Private Sub PopulateDescriptionBox()
    EventWorkflowReferences.PopulateDescriptionBox()
  End Sub


  Private Function GetCurrentWse() As WseContainer
    ' Returns Nothing unless both an event and a workflow are selected, so
    ' StoreObjectTypesCheckboxesToCurrentWse then writes nothing.
    If EventWorkflowReferences.SelectedSystemEvent IsNot Nothing AndAlso EventWorkflowReferences.SelectedWorkflow IsNot Nothing Then
      Return FindWse(EventWorkflowReferences.SelectedSystemEvent.SystemEventId, EventWorkflowReferences.SelectedWorkflow.WorkflowId)
    Else
      Return Nothing
    End If
  End Function

  Private Function FindWse(systemEventId As Integer, workflowId As Integer) As WseContainer
    ' A linear search over the links of all tables, matching on both ids.
    For Each wse As WseContainer In WorkflowSystemEvents
      If wse.Item.WorkflowId = workflowId AndAlso wse.Item.SystemEventId = systemEventId Then Return wse
    Next
    ' Calling this adds a link to the list, even when the user is only viewing a selection. Save
    ' then acts on it only according to its IsEnabled and IsModified flags.
    Dim newWse As WseContainer = New WseContainer(WorkflowSystemEvent.Create(My.MyApplication.Provider), False)
    newWse.Item.WorkflowId = workflowId
    newWse.Item.SystemEventId = systemEventId
    WorkflowSystemEvents.Add(newWse)
    Return newWse
  End Function

  Private Sub PopulateSystemEventsListView()
    IgnoreEvents = True
    ' Indexing by the current table throws KeyNotFoundException if the panel reports a table that
    ' LoadSystemEvents did not add.
    EventWorkflowReferences.PopulateSystemEventsListView(SystemEvents(CurrentTableId))
    IgnoreEvents = False
  End Sub

  Private Sub PopulateWorkflowsListView()
    IgnoreEvents = True
    EventWorkflowReferences.PopulateWorkflowsListView(Workflows(CurrentTableId))
    IgnoreEvents = False
  End Sub

  Private Sub PopulateWorkflowCheckboxes()
    IgnoreEvents = True
    If EventWorkflowReferences.SelectedSystemEvent Is Nothing Then
      EventWorkflowReferences.PopulateWorkflowCheckboxes(Nothing)
    Else
      EventWorkflowReferences.PopulateWorkflowCheckboxes(FindAllWsesForSelectedSystemEvent())
    End If
    IgnoreEvents = False
  End Sub

  Private Sub PopulateObjectTypesListView()
    IgnoreEvents = True
    ' ObjectTypes only has entries for the six tables that LoadObjectTypes fills.
    EventWorkflowReferences.PopulateObjectTypesListView(CurrentTableId, ObjectTypes(CurrentTableId))
    IgnoreEvents = False
  End Sub

  Private Sub PopulateObjectTypesCheckboxes()
    IgnoreEvents = True
    ' Passes Nothing when no event–workflow pair is selected.
    EventWorkflowReferences.PopulateObjectTypesCheckboxes(GetCurrentWse())
    IgnoreEvents = False
  End Sub

  Private Sub LoadSystemEvents()
    Dim available = SystemEvent.LoadAll(My.MyApplication.Provider)
    SystemEvents = New Dictionary(Of TableId, GartaNiaObjectList(Of SystemEvent))
    For Each availableTableId As TableId In GartaNiaObjectItemPanel.AvailableTableIdList
      SystemEvents(availableTableId) = New GartaNiaObjectList(Of SystemEvent)
    Next
    ' This id is filtered out before grouping, so it never appears under any table.
    Dim excludedSystemEventId As Integer = 3
    For Each [event] As SystemEvent In (From x In available Where Not x.SystemEventId = excludedSystemEventId)
      ' Events for tables the panel does not offer are dropped.
      If GartaNiaObjectItemPanel.AvailableTableIdList.Contains([event].TableId) Then
        SystemEvents([event].TableId).Add([event])
      End If
    Next
  End Sub

  Private Sub LoadWorkflows()
    Dim available = Model.Workflow.Workflow.LoadAll(My.MyApplication.Provider, True)
    Workflows = New Dictionary(Of TableId, GartaNiaObjectList(Of Model.Workflow.Workflow))
    For Each availableTableId As TableId In GartaNiaObjectItemPanel.AvailableTableIdList
      Workflows(availableTableId) = New GartaNiaObjectList(Of Model.Workflow.Workflow)
    Next
    For Each workflowItem As Model.Workflow.Workflow In available
      ' Workflows need both a table the panel offers and AllowToUseInEventManager to be listed.
      If GartaNiaObjectItemPanel.AvailableTableIdList.Contains(workflowItem.TableId) AndAlso workflowItem.AllowToUseInEventManager Then
        Workflows(workflowItem.TableId).Add(workflowItem)
      End If
    Next
  End Sub

  Private Sub LoadObjectTypes()
    ' Only these six tables (the record kinds of the panel) get entries, so indexing ObjectTypes by any
    ' other table id throws KeyNotFoundException. Person and Company load the same contact types into
    ' separate lists.
    ObjectTypes = New Dictionary(Of TableId, ArrayList)
    ObjectTypes(TableId.Document) = New ArrayList(Model.DocumentType.LoadAllGeneral(My.MyApplication.Provider, DocumentTypeAccessibility.All))
    ObjectTypes(TableId.File) = New ArrayList(Model.FileType.LoadAll(My.MyApplication.Provider))
    ObjectTypes(TableId.Person) = New ArrayList(ContactType.LoadAll(My.MyApplication.Provider))
    ObjectTypes(TableId.Company) = New ArrayList(ContactType.LoadAll(My.MyApplication.Provider))
    ObjectTypes(TableId.FormData) = New ArrayList(MetaForms.Form.LoadByType(My.MyApplication.Provider, Enums.Designer.FormType.Workflow, MetaForms.Form.SortType.ByName))
    ObjectTypes(TableId.Notification) = New ArrayList(TaskType.LoadAll(My.MyApplication.Provider))
  End Sub

  Private Sub LoadWorkflowSystemEvents()
    Dim available = WorkflowSystemEvent.LoadAll(My.MyApplication.Provider)
    ' A Nothing result from LoadAll is treated as no stored links.
    If available Is Nothing Then available = New GartaNiaObjectList(Of WorkflowSystemEvent)
    ' Replaces the whole list, so unsaved changes and created links are lost on every reload.
    WorkflowSystemEvents = New GartaNiaObjectList(Of WseContainer)
    For Each wse As WorkflowSystemEvent In available
      WorkflowSystemEvents.Add(New WseContainer(wse, True))
    Next
  End Sub

  Private Sub StoreObjectTypesCheckboxesToCurrentWse()
    Dim wse As WseContainer = GetCurrentWse()
    If wse IsNot Nothing Then
      wse.Item.Condition = GenerateWseConditionXml(EventWorkflowReferences.SelectedObjectTypeIdList.ToArray(), CurrentTableId)
      wse.IsModified = True
    End If
  End Sub

  ''' <summary>
  ''' Builds the condition stored on a link: a header, one row per checked type, then the footer.
  ''' With no types checked only the header and footer are written. For Notification with type ids 4 and 7
  ''' there are two rows, each naming Task_Type with typeMember 8005, and with conditionCell
  ''' valueMember 4 and 7 and displayMember "Type 4" and "Type 7".
  ''' </summary>
  Private Function GenerateWseConditionXml(objectTypeIds As Integer(), targetTableId As TableId) As String
    Dim builder = New StringBuilder()
    ' The table id is written as its integer value, escaped like the row values.
    builder.AppendLine(String.Format(WseConditionXmlHeader, SecurityElement.Escape(System.Convert.ToString(CInt(targetTableId)))))

    For Each objectTypeId As Integer In objectTypeIds
      Dim values As Object() = Nothing
      Select Case targetTableId
        Case TableId.Document
          values = {CInt(targetTableId), "Document_Document_Type", 2004, objectTypeId}
        Case TableId.File
          values = {CInt(targetTableId), "Project_FileType", 1049, objectTypeId}
        Case TableId.Person
          values = {CInt(targetTableId), "Person_ContactList", 7017, objectTypeId}
        Case TableId.Company
          values = {CInt(targetTableId), "Company_ContactList", 6014, objectTypeId}
        Case TableId.FormData
          values = {CInt(targetTableId), "WfForm_FormId", 9006, objectTypeId}
        Case TableId.Notification
          values = {CInt(targetTableId), "Task_Type", 8005, objectTypeId}
        Case TableId.Tag
          'ignore
      End Select

      ' Each value is converted to a string and XML-escaped before formatting. For a Document type
      ' id 12, the strings are the table id, "Document_Document_Type", "2004" and "12".
      Dim strs As String() = New String(values.Length - 1) {}
      For i As Integer = 0 To values.Length - 1
        strs(i) = SecurityElement.Escape(System.Convert.ToString(values(i)))
      Next

      builder.AppendLine(String.Format(WseConditionXmlRow, strs))
    Next

    builder.AppendLine(WseConditionXmlFooter)

    Return builder.ToString()
  End Function

  Private Sub SaveWorkflowSystemEvents()
    EventWorkflowReferences.UseWaitCursor = True
    Try
      For Each wse As WseContainer In WorkflowSystemEvents
        ' Only links that came from storage are deleted. An unchecked link that was never saved is
        ' left alone. Resetting both flags stops a second Save from deleting it again.
        If Not wse.IsEnabled AndAlso wse.IsLoadedFromStorage Then
          'Delete unchecked WSEs from storage
          WorkflowSystemEvent.Delete(My.MyApplication.Provider, wse.Item.WorkflowId, wse.Item.SystemEventId)
          wse.IsLoadedFromStorage = False
          wse.IsModified = False
        ElseIf wse.IsEnabled AndAlso wse.IsModified Then
          'Save checked WSEs when modified
          WorkflowSystemEvent.Save(My.MyApplication.Provider, wse.Item)
          wse.IsLoadedFromStorage = True
          wse.IsModified = False
        End If
      Next
    Catch
      Throw
    Finally
      EventWorkflowReferences.UseWaitCursor = False
    End Try
  End Sub

  ''' <summary>
  ''' Any exception from any loader results in False. Caches replaced before the failing step keep
  ''' their new contents.
  ''' </summary>
  Private Function LoadDataFromServer() As Boolean
    EventWorkflowReferences.UseWaitCursor = True
    Try
      LoadSystemEvents()
      LoadWorkflows()
      LoadObjectTypes()
      LoadWorkflowSystemEvents()
      Return True
    Catch ex As Exception
      Return False
    Finally
      EventWorkflowReferences.UseWaitCursor = False
    End Try
  End Function

  Public Sub Save()
    ' Skipped while a programmatic update is in progress.
    If Not IgnoreEvents Then
      SaveWorkflowSystemEvents()
    End If
  End Sub

  Public Sub Reload()
    ' Lists are repopulated only after a successful load. A failed load leaves the control
    ' disabled with its old contents.
    If ReloadData() Then
      Component_SelectionChanged()
    End If
  End Sub

  Public Function ReloadData() As Boolean
    If Not LoadDataFromServer() Then
      'Can't load data from server
      GartaNia.Client.Common.MyApplication.MsgBox(Label.GetLabel("@Workflow_ErrorLoadingData", My.MyApplication.Provider),
                              vbCritical, Label.GetLabel("@Workflow_ConnectingToServer", My.MyApplication.Provider), ParentForm, "")
      ' Disabling the control blocks user edits while the caches may be only partly loaded. The
      ' next successful ReloadData re-enables it.
      EventWorkflowReferences.Enabled = False
      Return False
    End If

    If Not EventWorkflowReferences.Enabled Then EventWorkflowReferences.Enabled = True

    Return True
  End Function
End Class
