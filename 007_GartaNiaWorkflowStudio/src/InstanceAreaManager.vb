' Owns the instance grid and its filter control and connects them: a filter change reloads the
' list through RefreshInstanceList, and a grid selection change is re-raised as SelectionChanged.
' The Can* properties decide from the selected instance's state which actions apply. The action
' methods read SelectedItem directly, so callers are expected to check the matching Can* property
' first. Data changes go through My.MyApplication.Provider or TrackingDBFunctions, and
' AbortSelectedItem reloads the list afterwards.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Workflow
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.SharedControls

Public Class InstanceAreaManager

  ''' <summary>
  ''' RefreshInstanceList shows the filter warning when the loaded count equals this exactly: 10000
  ''' items gives true, 9999 gives false.
  ''' </summary>
  Public Const ItemsMaxCount As Integer = 10000
  Public Event SelectionChanged()

  Friend WithEvents InstanceDataGridViewX As InstanceDataGridViewX
  Friend WithEvents InstanceFilterControl As InstanceFilterControl
  Public Property ParentForm As Form
  Private InternalOperationIsBeingPerformed As Boolean = False

  Private _InstanceSearchResultItemList As GartaNiaObjectList(Of InstanceSearchResultItem)
  ''' <summary>
  ''' Created on first read, so callers never get Nothing; RefreshInstanceList clears and refills
  ''' this same object rather than replacing it.
  ''' </summary>
  Public Property InstanceSearchResultItemList As GartaNiaObjectList(Of InstanceSearchResultItem)
    Get
      If _InstanceSearchResultItemList Is Nothing Then
        _InstanceSearchResultItemList = New GartaNiaObjectList(Of InstanceSearchResultItem)
      End If
      Return _InstanceSearchResultItemList
    End Get
    Set(ByVal value As GartaNiaObjectList(Of InstanceSearchResultItem))
      _InstanceSearchResultItemList = value
    End Set
  End Property

  Public ReadOnly Property CanAbortSelected() As Boolean
    Get
      If Me.InstanceDataGridViewX.SelectedItem IsNot Nothing Then
        ' Abort is offered only for NotStarted and Executing, the two states AbortSelectedItem
        ' acts on.
        Return (New WorkflowInstanceState() {WorkflowInstanceState.Executing, WorkflowInstanceState.NotStarted}).Contains(Me.InstanceDataGridViewX.SelectedItem.WorkflowInstanceNode.State)
      End If
      Return False
    End Get
  End Property

  Public ReadOnly Property CanDeleteSelectedItemTrackingInfo() As Boolean
    Get
      If Me.InstanceDataGridViewX.SelectedItem IsNot Nothing Then
        ' Tracking data can be deleted only for finished instances, either Aborted or Completed.
        Return Me.InstanceDataGridViewX.SelectedItem.WorkflowInstanceNode.State = WorkflowInstanceState.Aborted OrElse Me.InstanceDataGridViewX.SelectedItem.WorkflowInstanceNode.State = WorkflowInstanceState.Completed
      End If
      Return False
    End Get
  End Property

  Public ReadOnly Property CanShowTrackingInformation() As Boolean
    Get
      Return Me.InstanceDataGridViewX.SelectedItem IsNot Nothing AndAlso Me.InstanceDataGridViewX.SelectedItem.WorkflowInstanceNode.State <> WorkflowInstanceState.NotStarted
    End Get
  End Property

  Public ReadOnly Property CanShowEvents As Boolean
    Get
      Return Me.InstanceDataGridViewX.SelectedItem IsNot Nothing AndAlso Me.InstanceDataGridViewX.SelectedItem.WorkflowInstanceNode.EventCount > 0
    End Get
  End Property

  Public ReadOnly Property CanLocate As Boolean
    Get
      Return Me.InstanceDataGridViewX.SelectedItem IsNot Nothing AndAlso Me.InstanceDataGridViewX.SelectedItem.WorkflowInstanceNode.CanLocate
    End Get
  End Property

  Public ReadOnly Property HasError As Boolean
    Get
      Return Me.InstanceDataGridViewX.SelectedItem IsNot Nothing AndAlso Me.InstanceDataGridViewX.SelectedItem.WorkflowInstanceNode.HasError
    End Get
  End Property

  ''' <summary>
  ''' Both controls are created and docked to fill here but not added to any container; this
  ''' constructor loads no data.
  ''' </summary>
  Public Sub New(ByVal parent As Form)
    Me.ParentForm = parent
    InstanceDataGridViewX = New InstanceDataGridViewX
    InstanceDataGridViewX.Dock = DockStyle.Fill
    AddHandler InstanceDataGridViewX.SelectionChanged, AddressOf InstanceDataGridViewX_SelectionChanged
    InstanceFilterControl = New InstanceFilterControl
    InstanceFilterControl.Dock = DockStyle.Fill
    AddHandler InstanceFilterControl.SelectionChanged, AddressOf RefreshInstanceList
  End Sub


  Private Sub InstanceDataGridViewX_SelectionChanged()
    RaiseEvent SelectionChanged()
  End Sub

  ''' <summary>
  ''' Aborts selected workflow instance
  ''' </summary>
  Public Sub AbortSelectedItem()
    Dim instance As WorkflowInstanceNode = InstanceDataGridViewX.SelectedItem.WorkflowInstanceNode

    If instance.State = WorkflowInstanceState.NotStarted Then
      ' The node comes from the last loaded list, so the instance is reloaded by id and its state
      ' checked again. If it is gone or no longer NotStarted, the user is told the state changed
      ' instead.
      Dim wi As WorkflowInstance = WorkflowInstance.LoadById(My.MyApplication.Provider, instance.WorkflowInstanceId)
      If wi IsNot Nothing AndAlso wi.State = WorkflowInstanceState.NotStarted Then
        wi.AbortNotStarted("@General_AbortedManually")
      Else
        Client.Common.MyApplication.MsgBox(Fundamentals.Label.GetLabel("@Workflow_InstanceStateChanged", InstanceDataGridViewX.SelectedItem.WorkflowInstanceNode.WorkflowInstance, InstanceDataGridViewX.SelectedItem.DisplayText), MsgBoxStyle.OkOnly, Fundamentals.Label.GetLabel("@General_ConfirmWorkflowAbort"), ParentForm, "")
      End If
    ElseIf instance.State = WorkflowInstanceState.Executing Then
      ' A running instance is aborted only after a Yes answer.
      If Client.Common.MyApplication.MsgBox(Fundamentals.Label.GetLabel("@Workflow_AbortWorkflowInstanceIDName", InstanceDataGridViewX.SelectedItem.WorkflowInstanceNode.WorkflowInstance, InstanceDataGridViewX.SelectedItem.DisplayText), MsgBoxStyle.YesNo, Fundamentals.Label.GetLabel("@General_ConfirmWorkflowAbort"), ParentForm, "") = MsgBoxResult.Yes Then
        WorkflowInstance.Abort(My.MyApplication.Provider, InstanceDataGridViewX.SelectedItem.WorkflowInstanceNode.WorkflowInstance)
      End If
    Else
      ' Any other state returns before the reload, so nothing changes on screen.
      Return
    End If
    ' Reached after both the NotStarted and Executing paths, including a No answer or the
    ' state-changed message, so the grid then shows current states.
    RefreshInstanceList()
  End Sub


  ''' <summary>
  ''' Deletes selected workflow instance tracking information
  ''' </summary>
  Public Sub DeleteSelectedItemTrackingInfo()
    If InstanceDataGridViewX.SelectedItem IsNot Nothing Then
      Dim instance As WorkflowInstanceNode = InstanceDataGridViewX.SelectedItem.WorkflowInstanceNode
      ' NotStarted instances are skipped; this method does not reload the list.
      If instance.State <> WorkflowInstanceState.NotStarted Then
        ' Without the persistence database, tracking is deleted by the instance Guid. With it, the
        ' SQL tracking record is looked up first and deleted by its internal id, and a missing
        ' record is ignored. New Guid throws if WorkflowInstance is not a valid Guid string.
        If Not TrackingDBFunctions.PersistanceDBIsAvailable Then
          TrackingDBFunctions.DeleteWorkflowTracking(New Guid(instance.WorkflowInstance))
        Else
          Dim wi As System.Workflow.Runtime.Tracking.SqlTrackingWorkflowInstance = TrackingDBFunctions.GetWorkflow(New Guid(instance.WorkflowInstance))
          If wi IsNot Nothing Then
            TrackingDBFunctions.DeleteWorkflowInstance(wi.WorkflowInstanceInternalId)
          End If
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' Loads list of workflow instances from DB
  ''' </summary>
  Public Sub RefreshInstanceList()

    Try

      ' The Finally block hides the progress indicator even when loading or binding throws.
      Client.App.RunningProcess.GetProgress().StartProgress()

      InstanceSearchResultItemList.Clear()
      ' Loads only the instances that match the filter control's current criteria.
      Dim objAttach As GartaNiaObjectList(Of WorkflowInstanceNode) = WorkflowInstanceNode.LoadAll(My.MyApplication.Provider, InstanceFilterControl.WorkflowInstanceFilter)

      For Each item As WorkflowInstanceNode In objAttach
        InstanceSearchResultItemList.Add(New InstanceSearchResultItem(item))
      Next

      ' Sorted by InitiatedTitle, descending, before binding, so the grid shows rows in that
      ' order.
      InstanceSearchResultItemList.Sort("InitiatedTitle", ComponentModel.ListSortDirection.Descending)
      InstanceDataGridViewX.BindingSource.DataSource = InstanceSearchResultItemList
      ' The same list, refilled (it raises no change events): the grid takes its rows again.
      InstanceDataGridViewX.BindingSource.ResetBindings(False)

      ' Prevents a row from the previous list from staying selected.
      InstanceDataGridViewX.ClearSelection()
      InstanceDataGridViewX.SetStatusBar()

      InstanceFilterControl.UpdateWarning(InstanceSearchResultItemList.Count = ItemsMaxCount)

    Finally
      Client.App.RunningProcess.HideProgress()
    End Try
  End Sub

  ''' <summary>
  ''' Shows tracking information for selected instance 
  ''' </summary>
  Public Sub ShowTrackingInformation()
    Dim f As Form
    ' LoadById may return Nothing, and the instance is then treated as not new.
    Dim wi As WorkflowInstance = WorkflowInstance.LoadById(My.MyApplication.Provider, InstanceDataGridViewX.SelectedItem.WorkflowInstanceNode.WorkflowInstanceId)
    Dim isNew As Boolean = False
    If wi IsNot Nothing Then
      isNew = wi.IsNewWorkflow
    End If

    ' New workflows open the WPF tracking window and return without using the forms below.
    If isNew = True Then
      Dim f1 As New Workflow.WPFDesigner.TrackingInformationWindow(My.MyApplication.Provider, New Guid(InstanceDataGridViewX.SelectedItem.WorkflowInstanceNode.WorkflowInstance))
      f1.ShowDialog()
      Return
    End If
    ' The simple form is used when there is no persistence database, otherwise the full
    ' TrackingInfo form; isNew is always False at this point.
    If Not TrackingDBFunctions.PersistanceDBIsAvailable Then
      f = New TrackingInfoSimple(InstanceDataGridViewX.SelectedItem, isNew)
    Else
      f = New TrackingInfo(InstanceDataGridViewX.SelectedItem)
    End If
    If f IsNot Nothing Then f.ShowDialog()
  End Sub

  ''' <summary>
  ''' Shows list of waiting events for each selected instance
  ''' </summary>
  Public Sub ShowEvents()
    Dim tf As New EventsToBeSentForm(InstanceDataGridViewX.SelectedItem)
    tf.ShowDialog()
  End Sub

  ''' <summary>
  ''' Shows list of all waiting events
  ''' </summary>
  Public Sub ShowEventsAll()
    Dim tf As New EventsToBeSentForm(Nothing)
    tf.ShowDialog()
  End Sub

  Public Sub ShowError()
    Dim tf As New ErrorForm(InstanceDataGridViewX.SelectedItem.WorkflowInstanceNode)
    tf.ShowDialog()
  End Sub

  ''' <summary>
  ''' The last located node and the time it was located, used to ignore repeated requests.
  ''' </summary>
  Dim lastLocated As WorkflowInstanceNode
  Dim lastLocatedDate As Date


  Public Sub OpenBaseFileForSelectedItem()
    If InstanceDataGridViewX.SelectedItem IsNot Nothing Then

      ' A request for the same node object, compared by reference, within 5 seconds is ignored:
      ' one at 0 s opens the file, one at 3 s does nothing, one at 6 s opens it again. After a
      ' list reload the nodes are new objects, so this check no longer matches.
      If lastLocated Is InstanceDataGridViewX.SelectedItem.WorkflowInstanceNode Then
        If Now - lastLocatedDate < New TimeSpan(0, 0, 0, 5) Then
          Return
        End If
      End If

      With InstanceDataGridViewX.SelectedItem.WorkflowInstanceNode
        Dim dno As Xml.XmlDocument = EmailHelperFunctions.DnoLink.CreateDno(.TableId, .RecordNumber, TypeDNOShortcutAction.NotDefined, .RecordId, False, 0, Fundamentals.Model.Email.DNODetails.SelectedTabFieldType.CurrentTab)
        ' The link is always written to locate.dno in the Temp data folder, overwriting the
        ' previous one. Process.Start then opens it through the shell's file association.
        Dim path As String = IO.Path.Combine(GartaNiaEnvironments.GetInstance.GetGartaNiaInstanceDataPath(GartaNiaDataFolder.Temp), "locate.dno")
        dno.Save(path)
        Process.Start(path)

        lastLocated = InstanceDataGridViewX.SelectedItem.WorkflowInstanceNode
        lastLocatedDate = Now
      End With
    End If
  End Sub

End Class
