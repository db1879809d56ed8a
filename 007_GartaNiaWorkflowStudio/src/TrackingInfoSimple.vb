' Shows the tracking events recorded for one workflow instance in a grid on a form. The
' constructor stores the search result item and a flag that chooses the data source. On Load the
' captions are localized and then the data is loaded, and the Refresh button repeats that load.
' Items come either from the workflow tracking model or from the tracking database functions, and
' the grid is bound to whichever list results. The Back button and the hidden cancel button both
' close the form.
Imports System.Workflow.ComponentModel

Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.Client.Common

Public Class TrackingInfoSimple

  Public Sub New(instanceSearchResultItem As InstanceSearchResultItem, newWorkflow As Boolean)
    InitializeComponent()

    Icon = MyApplication.GetGartaNiaIcon()
    ' The item must be set before Load, because the captions and the instance Guid are both read
    ' from its WorkflowInstanceNode.
    _InstanceSearchResultItem = instanceSearchResultItem
    IsNewWorkflow = newWorkflow
  End Sub

  Private _InstanceSearchResultItem As InstanceSearchResultItem
  Public Property InstanceSearchResultItem As InstanceSearchResultItem
    Get
      Return _InstanceSearchResultItem
    End Get
    Set(ByVal value As InstanceSearchResultItem)
      _InstanceSearchResultItem = value
    End Set
  End Property

  Private _TrackingItems As GartaNiaObjectList(Of WorkflowTrackingItem)
  Public Property TrackingItems As GartaNiaObjectList(Of WorkflowTrackingItem)
    Get
      ' The list is created lazily, so the getter never returns Nothing. Assigning Nothing through
      ' the setter only makes the next read create a fresh empty list.
      If _TrackingItems Is Nothing Then
        _TrackingItems = New GartaNiaObjectList(Of WorkflowTrackingItem)()
      End If
      Return _TrackingItems
    End Get
    Set(ByVal value As GartaNiaObjectList(Of WorkflowTrackingItem))
      _TrackingItems = value
    End Set
  End Property


  Private _IsNewWorkflow As Boolean
  Public Property IsNewWorkflow As Boolean
    Get
      Return _IsNewWorkflow
    End Get
    Set(ByVal value As Boolean)
      _IsNewWorkflow = value
    End Set
  End Property

#Region "Initialize"

  Private Sub WorkflowInstanceDetails_Load(sender As Object, e As System.EventArgs) Handles Me.Load
    SetLabels()
    RefreshInformation()
  End Sub


  Private Sub SetLabels()
    ' Captions are localized only when a shared settings provider exists; otherwise the designer
    ' text stays.
    If Fundamentals.Model.Settings.SharedProvider IsNot Nothing Then
      Text = Fundamentals.Label.GetLabel("@Workflow_TrackingDatabaseInformation", InstanceSearchResultItem.WorkflowInstanceNode.WorkflowName, InstanceSearchResultItem.WorkflowInstanceNode.WorkflowVersion.ToString())
      BackButtonItem.Text = Fundamentals.Label.GetLabel("@General_Back")

      RefreshButtonItem.Text = Fundamentals.Label.GetLabel("@General_Refresh")

      IdColumn.ToolTipText = Fundamentals.Label.GetLabel("@general_id")
      IdColumn.HeaderText = Fundamentals.Label.GetLabel("@general_id")
      NameColumn.ToolTipText = Fundamentals.Label.GetLabel("@general_name")
      NameColumn.HeaderText = Fundamentals.Label.GetLabel("@general_name")
      StatusColumn.ToolTipText = Fundamentals.Label.GetLabel("@general_status")
      StatusColumn.HeaderText = Fundamentals.Label.GetLabel("@general_status")
      OccurredColumn.ToolTipText = Fundamentals.Label.GetLabel("@general_occured")
      OccurredColumn.HeaderText = Fundamentals.Label.GetLabel("@general_occured")
      DurationColumn.HeaderText = Fundamentals.Label.GetLabel("@general_duration")
      DurationColumn.ToolTipText = Fundamentals.Label.GetLabel("@general_duration")
    End If
  End Sub

#End Region

#Region "Tool Bar"

  Private Sub BackButtonItem_Click(sender As Object, e As System.EventArgs) Handles BackButtonItem.Click
    Close()
  End Sub

  Private Sub RefreshButtonItem_Click(sender As Object, e As System.EventArgs) Handles RefreshButtonItem.Click
    RefreshInformation()
  End Sub

  Private Sub RefreshInformation()
    ActivitiesGrid.AutoGenerateColumns = False

    If IsNewWorkflow Then
      ' For new workflows the instance string is parsed with Guid.Parse. If no tracking object
      ' comes back, TrackingItems keeps the list it already had.
      Dim tracking As WorkflowTracking = WorkflowTracking.LoadTrackingWorkflowItems(My.MyApplication.Provider, Guid.Parse(_InstanceSearchResultItem.WorkflowInstanceNode.WorkflowInstance))

      If tracking IsNot Nothing Then
        TrackingItems = tracking.Items
      End If

      ' Only this path binds the Status and Duration columns to these item properties.
      StatusColumn.DataPropertyName = "StatusString"
      DurationColumn.DataPropertyName = "Duration"
    Else
      ' The Occurred column is hidden when items come from the tracking database functions.
      OccurredColumn.Visible = False
      TrackingItems = SharedControls.TrackingDBFunctions.GetWorkflowTrackingItems(New Guid(_InstanceSearchResultItem.WorkflowInstanceNode.WorkflowInstance))
    End If


    ' If there are no events, the grid is unbound and disabled and Refresh is disabled too. After
    ' an empty result the form cannot reload until it is reopened.
    If TrackingItems IsNot Nothing AndAlso TrackingItems.Count > 0 Then
      EventsLabel.Text = Fundamentals.Label.GetLabel("@General_XEvents", TrackingItems.Count.ToString())
      ActivitiesGrid.Enabled = True
      ActivitiesGrid.DataSource = TrackingItems
      ActivitiesGrid.Refresh()
    Else
      EventsLabel.Text = Fundamentals.Label.GetLabel("@General_NoInformation")
      ActivitiesGrid.DataSource = Nothing
      ActivitiesGrid.Enabled = False
      RefreshButtonItem.Enabled = False
    End If
  End Sub

#End Region

  ''' <summary>
  ''' Closes the form, just as the Back button does.
  ''' </summary>
  Private Sub CancelInvisibleButtonX_Click(sender As System.Object, e As System.EventArgs) Handles CancelInvisibleButtonX.Click
    Close()
  End Sub

End Class
