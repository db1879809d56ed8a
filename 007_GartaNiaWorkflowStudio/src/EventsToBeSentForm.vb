' Shows a grid of workflow send events, either every event or only those of one workflow instance,
' depending on whether an instance search result was supplied. On load the form sets its localized
' title, button texts and column headers, then calls ReloadData to query and bind the events. The
' Refresh button re-runs that query. The Back button and the invisible close button both close the
' form.
Imports GartaNia.Client.Common
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Workflow

Public Class EventsToBeSentForm

    ''' <summary>
    ''' When Nothing, the form lists all events under a generic title; otherwise both the query and
    ''' the title use this item's workflow instance node.
    ''' </summary>
    Private _InstanceSearchResultItem As InstanceSearchResultItem

#Region "Constructor"

    Public Sub New(ByVal instanceSearchResultItem As InstanceSearchResultItem)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Icon = MyApplication.GetGartaNiaIcon
        _InstanceSearchResultItem = instanceSearchResultItem

    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Setting this after the form has loaded does not re-query or retitle the grid until Refresh
    ''' is clicked.
    ''' </summary>
    Public Property InstanceSearchResultItem() As InstanceSearchResultItem
        Get
            Return _InstanceSearchResultItem
        End Get
        Set(ByVal value As InstanceSearchResultItem)
            _InstanceSearchResultItem = value
        End Set
    End Property

#End Region

#Region "Private Methods"

    Private Sub ReloadData()
        Dim eventList As GartaNiaObjectList(Of WorkflowSendEvent)
        If _InstanceSearchResultItem Is Nothing Then
            eventList = WorkflowSendEvent.LoadAll(My.MyApplication.Provider)
        Else
            eventList = WorkflowSendEvent.LoadByInstanceId(My.MyApplication.Provider, Me.InstanceSearchResultItem.WorkflowInstanceNode.WorkflowInstanceId)
        End If

        ' Turned off before binding so the grid keeps only its designer-defined columns instead of
        ' adding one per WorkflowSendEvent property.
        EventsGrid.AutoGenerateColumns = False
        EventsGrid.DataSource = eventList
        ' Binding can select the first row, so selection is cleared to show nothing as chosen.
        EventsGrid.ClearSelection()

    End Sub

    'CONTROL EVENTS
    Private Sub EventsToBeSentForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If _InstanceSearchResultItem Is Nothing Then
            Me.Text = Fundamentals.Label.GetLabel("@Workflow_EventsToBeSent")
        Else
            Me.Text = Fundamentals.Label.GetLabel("@Workflow_XYEventsToBeSent", Me.InstanceSearchResultItem.WorkflowInstanceNode.WorkflowName, Me.InstanceSearchResultItem.WorkflowInstanceNode.WorkflowVersion.ToString)
        End If

        Me.BackButtonItem.Text = Fundamentals.Label.GetLabel("@General_Back")
        Me.RefreshButtonItem.Text = Fundamentals.Label.GetLabel("@General_Refresh")

        EventLastErrorColumn.HeaderText = Fundamentals.Label.GetLabel("@scan_lasterror")
        EventWfInstanceColumn.HeaderText = Fundamentals.Label.GetLabel("@workflow_workflowinstance")
        EventNumberColumn.HeaderText = Fundamentals.Label.GetLabel("@General_EventNumber")

        ' Runs after the captions are set, so the first load happens with localized headers
        ' already in place.
        ReloadData()

    End Sub

    Private Sub BackButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackButtonItem.Click
        Me.Close()
    End Sub

    Private Sub RefreshButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshButtonItem.Click
        ReloadData()
    End Sub

    Private Sub CloseInvisibleButtonX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseInvisibleButtonX.Click
        Me.Close()
    End Sub

#End Region

End Class
