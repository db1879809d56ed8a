' Shows the tracking-database record of one workflow instance: on load it fetches the tracked
' instance by its GUID, hosts its workflow definition in a designer view and fills a grid with its
' tracked events. The grid and the event list are linked through ActivitiesBindingSource, so
' reloads refill the same list instead of rebinding. Selecting a grid row highlights the activity
' of the same name in the designer view. When no tracked instance is found, the grid, designer
' panel and Refresh button are disabled instead.
Imports GartaNia.Workflow.Common
Imports System.Workflow.Runtime.Tracking
Imports GartaNia.Client.Common
Imports GartaNia.Fundamentals

Public Class TrackingInfo

#Region "Member variables"

    ''' <summary>
    ''' Holds the tracked instance fetched in Load; Nothing means no tracking data was found, which
    ''' picks the disabled branch of Load.
    ''' </summary>
    Private _SqlTrackingWorkflowInstance As SqlTrackingWorkflowInstance

#End Region

#Region "Constructors"

    Public Sub New(ByVal instanceSearchResultItem As InstanceSearchResultItem)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Icon = MyApplication.GetGartaNiaIcon

        Me._InstanceSearchResultItem = instanceSearchResultItem
    End Sub


#End Region

#Region "Properties"

    Private _InstanceSearchResultItem As InstanceSearchResultItem
    Public Property InstanceSearchResultItem() As InstanceSearchResultItem
        Get
            Return _InstanceSearchResultItem
        End Get
        Set(ByVal value As InstanceSearchResultItem)
            _InstanceSearchResultItem = value
        End Set
    End Property

    ''' <summary>
    ''' The list is created with the form and bound in Load; replacing it through the setter after
    ''' Load does not rebind the grid.
    ''' </summary>
    Private _EventList As New SharedControls.DisplayEventItemBindingList()
    Public Property EventList() As SharedControls.DisplayEventItemBindingList
        Get
            Return _EventList
        End Get
        Set(ByVal value As SharedControls.DisplayEventItemBindingList)
            _EventList = value
        End Set
    End Property

    ''' <summary>
    ''' Returns 0 both when SelectedRows is Nothing and when it is empty, so callers only need to
    ''' test for a value above 0.
    ''' </summary>
    Private ReadOnly Property SelectedActivityCount As Integer
        Get
            If Me.ActivitiesDataGridViewX.SelectedRows IsNot Nothing _
                AndAlso Me.ActivitiesDataGridViewX.SelectedRows.Count > 0 Then
                Return Me.ActivitiesDataGridViewX.SelectedRows.Count
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing unless a row is selected and the binding source has a current item; the cast
    ''' assumes every bound item is a DisplayEventItem.
    ''' </summary>
    Private ReadOnly Property SelectedDisplayEventItem() As SharedControls.DisplayEventItem
        Get
            If Me.SelectedActivityCount > 0 _
                AndAlso Me.ActivitiesBindingSource IsNot Nothing _
                AndAlso Me.ActivitiesBindingSource.Current IsNot Nothing Then

                Return DirectCast(Me.ActivitiesBindingSource.Current, SharedControls.DisplayEventItem)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Private WithEvents ViewHost As SharedControls.ViewHost


#End Region

#Region "Eventhandlers"
    Private Sub WorkflowInstanceDetails_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The window title is a localized label filled with the workflow name and its version.
        MyBase.Text = Fundamentals.Label.GetLabel("@Workflow_TrackingDatabaseInformation", Me.InstanceSearchResultItem.WorkflowInstanceNode.WorkflowName, Me.InstanceSearchResultItem.WorkflowInstanceNode.WorkflowVersion.ToString)

        'Binding
        Me.ActivitiesBindingSource.DataSource = Me.EventList
        ' True signals changed metadata, so the grid rebuilds its columns for the newly assigned
        ' list.
        Me.ActivitiesBindingSource.ResetBindings(True)
        Me.ActivitiesDataGridViewX.Refresh()

        ' The instance id is held as a string and parsed here; New Guid throws if it is not in a
        ' valid GUID format.
        _SqlTrackingWorkflowInstance = SharedControls.TrackingDBFunctions.GetWorkflow(New Guid(_InstanceSearchResultItem.WorkflowInstanceNode.WorkflowInstance))

        Me.BackButtonItem.Text = Label.GetLabel("@General_Back")
        Me.RefreshButtonItem.Text = Label.GetLabel("@General_Refresh")

        If Not _SqlTrackingWorkflowInstance Is Nothing Then
            Me.ViewHost = New SharedControls.ViewHost()
            Me.ViewHost.Dock = DockStyle.Fill
            ' Layout stays suspended while the view is swapped in and is resumed by
            ' RefreshInformation below.
            Me.WorkflowDesignerPanelEx.SuspendLayout()
            Me.WorkflowDesignerPanelEx.Controls.Clear()
            Me.WorkflowDesignerPanelEx.Controls.Add(Me.ViewHost)
            Me.ViewHost.OpenWorkflow(_SqlTrackingWorkflowInstance.WorkflowDefinition)

            Me.WorkflowDesignerPanelEx.Enabled = True

            'Get details of the workflow.
            RefreshInformation()


            'Update labels
            Me.EventsLabel.Text = Label.GetLabel("@General_XEvents", Me.EventList.Count.ToString)

        Else
            Me.EventsLabel.Text = Label.GetLabel("@General_NoInformation")
            Me.EventList.Clear()
            Me.ActivitiesDataGridViewX.DataSource = Nothing
            Me.ActivitiesDataGridViewX.Enabled = False

            Me.WorkflowDesignerPanelEx.Controls.Clear()
            Me.WorkflowDesignerPanelEx.Enabled = False
            Me.RefreshButtonItem.Enabled = False
        End If

    End Sub

    Private Sub BackButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BackButtonItem.Click
        Me.Close()
    End Sub


    Private Sub ActivitySelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles ActivitiesDataGridViewX.SelectionChanged

        If Me.SelectedActivityCount > 0 Then
            ' Activities are matched by the Name of the selected event item; with no selection an
            ' empty name is passed.
            Me.ViewHost.HighlightActivity(Me.SelectedDisplayEventItem.Name)
        Else
            Me.ViewHost.HighlightActivity("")
        End If

    End Sub

    Private Sub RefreshButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RefreshButtonItem.Click
        RefreshInformation()
    End Sub
#End Region

#Region "Methods"

    Private Sub RefreshInformation()
        ' Resumes the layout suspended in Load before the event list is reloaded.
        Me.WorkflowDesignerPanelEx.ResumeLayout(True)
        ' Refills the existing EventList in place, which the binding source already uses, so
        ' ResetBindings(False) only refreshes the rows without rebuilding columns.
        SharedControls.DisplayEventItemList.GetInstance.ReloadTrackingInformation(New Guid(_InstanceSearchResultItem.WorkflowInstanceNode.WorkflowInstance), Me.EventList)
        Me.ActivitiesDataGridViewX.Enabled = True
        Me.ActivitiesBindingSource.ResetBindings(False)
        Me.EventsLabel.Text = Label.GetLabel("@General_XEvents", Me.EventList.Count.ToString)
    End Sub

#End Region

    ''' <summary>
    ''' Closes the form the same way the Back button does.
    ''' </summary>
    Private Sub CancelInvisibleButtonX_Click(sender As Object, e As EventArgs) Handles CancelInvisibleButtonX.Click
        Me.Close()
    End Sub
End Class
