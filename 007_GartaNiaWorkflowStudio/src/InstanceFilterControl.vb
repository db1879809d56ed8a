' Builds a workflow-instance filter from three combo boxes (table id, state, workflow) and two
' date filter controls, and keeps it in the last-used preferences. On Load the combos are filled
' first, then the stored filter is applied, and only then are the preference-saving handlers
' attached, so restoring does not write back at once. Choosing a table refills the workflow list,
' choosing a state enables or clears the date filters, and each date control keeps the other's
' range consistent. Consumers read WorkflowInstanceFilter when the Search button raises
' SelectionChanged.
Imports System.ComponentModel
Imports GartaNia.Client.UserInterface.Forms.ExternalPublish
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Classes
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Preferences
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.Fundamentals.Enums.Workflow

Public Class InstanceFilterControl

    Private _List As List(Of TableId)

    Public Sub New()
        InitializeComponent()

    End Sub

#Region " Properties "

    <Browsable(False)>
    Public Property CurrentTableId() As TableId
        Get
            ' Relies on an item being selected; FillTableIdComboBoxEx tries to select TableId.All
            ' right after filling.
            Dim cb As DevComponents.Editors.ComboItem = TableIdComboBoxEx.SelectedItem
            Return CType(cb.Tag, TableId)
        End Get

        Set(value As TableId)
            ' Selects the item whose Tag equals the value; if no item matches, the current
            ' selection is left as it was.
            For Each cb As DevComponents.Editors.ComboItem In TableIdComboBoxEx.Items
                If CType(cb.Tag, TableId) = value Then
                    TableIdComboBoxEx.SelectedItem = cb
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' Raised only by the Search button, not by each change of a combo or date filter.
    ''' </summary>
    Public Event SelectionChanged()

    <Browsable(False)>
    Public Property CurrentState As WorkflowInstanceState
        Get
            Dim cb As DevComponents.Editors.ComboItem = StateComboBoxEx.SelectedItem
            Return CType(cb.Tag, WorkflowInstanceState)

        End Get
        Set(value As WorkflowInstanceState)
            For Each cb As DevComponents.Editors.ComboItem In StateComboBoxEx.Items
                If CType(cb.Tag, WorkflowInstanceState) = value Then
                    StateComboBoxEx.SelectedItem = cb
                End If
            Next
        End Set
    End Property

    <Browsable(False)>
    Private Property CurrentWorkflowId As Integer
        Get
            ' With nothing selected this returns -1, the same Tag the blank first entry carries,
            ' so both mean no specific workflow.
            If WorkflowComboBoxEx.SelectedItem IsNot Nothing Then
                Dim cb As DevComponents.Editors.ComboItem = WorkflowComboBoxEx.SelectedItem
                Return CType(cb.Tag, Integer)
            Else
                Return -1
            End If

        End Get
        Set(value As Integer)
            For Each cb As DevComponents.Editors.ComboItem In WorkflowComboBoxEx.Items
                If CType(cb.Tag, Integer) = value Then
                    WorkflowComboBoxEx.SelectedItem = cb
                End If
            Next
        End Set
    End Property

    Public Property WorkflowInstanceFilter As WorkflowInstanceFilter2_8
        Get
            ' Hours keeps only the whole-hour part of the offset, so a zone at +05:30 is stored as
            ' 5.
            Me.StartedDateFilterControl.CustomTimePeriod.ClientUtcOffset = System.TimeZone.CurrentTimeZone.GetUtcOffset(DateTime.Now).Hours
            Me.CompletedDateFilterControl.CustomTimePeriod.ClientUtcOffset = System.TimeZone.CurrentTimeZone.GetUtcOffset(DateTime.Now).Hours
            ' Each read builds a new filter object from the current control values.
            Return New WorkflowInstanceFilter2_8(Me.CurrentTableId, Me.CurrentState, Me.CurrentWorkflowId, Me.StartedDateFilterControl.CustomTimePeriod, Me.CompletedDateFilterControl.CustomTimePeriod)

        End Get
        Set(value As WorkflowInstanceFilter2_8)
            ' Order matters: the table id goes first because its SelectedIndexChanged handler can
            ' refill the workflow list before the workflow id is looked up in it, and the state
            ' goes before the dates because its handler may disable and clear the date filters.
            With value

                Me.CurrentTableId = .TableId
                Me.CurrentWorkflowId = .WorkflowId
                Me.CurrentState = .WorkflowInstanceState

                If .StartedCustomTimePeriod IsNot Nothing Then
                    ' An id of 0 carries explicit from/to dates, set without raising ValueChanged;
                    ' any other id selects a predefined interval. A null period leaves that
                    ' control untouched.
                    If .StartedCustomTimePeriod.CustomTimePeriodId = 0 Then
                        Me.StartedDateFilterControl.SetFromDateWithNoEvent(.StartedCustomTimePeriod.DateFrom)
                        Me.StartedDateFilterControl.SetToDateWithNoEvent(.StartedCustomTimePeriod.DateTo)
                    Else
                        Me.StartedDateFilterControl.SelectDateInterval(.StartedCustomTimePeriod)
                    End If
                End If

                If .CompletedCustomTimePeriod IsNot Nothing Then
                    If .CompletedCustomTimePeriod.CustomTimePeriodId = 0 Then
                        Me.CompletedDateFilterControl.SetFromDateWithNoEvent(.CompletedCustomTimePeriod.DateFrom)
                        Me.CompletedDateFilterControl.SetToDateWithNoEvent(.CompletedCustomTimePeriod.DateTo)
                    Else
                        Me.CompletedDateFilterControl.SelectDateInterval(.CompletedCustomTimePeriod)
                    End If
                End If

            End With
        End Set
    End Property
#End Region

#Region " Methods "

    ''' <summary>
    ''' The fill calls must precede the preference restore, since the property setters can only
    ''' select items already present, and AddHandlers comes last so restoring does not save
    ''' preferences again.
    ''' </summary>
    Private Sub WorkflowArea_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadLabels()
        FillTableIdComboBoxEx()
        FillStateComboBoxEx()
        FillWorkflowComboBoxEx()
        ' Load Preferences
        Me.WorkflowInstanceFilter = WorkflowStudioPreferences.LastUsed.WorkflowInstanceFilter

        ' Set handles
        AddHandlers()
    End Sub

    ''' <summary>
    ''' Table combo index at the last refill of the workflow list; starts at 0 and is updated at the
    ''' end of FillWorkflowComboBoxEx.
    ''' </summary>
    Dim TableIdComboBoxEx_LastSelectedIndex As Integer = 0

    Private Sub TableIdComboBoxEx_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TableIdComboBoxEx.SelectedIndexChanged
        ' Refills only when the index really differs from the one used for the last refill,
        ' skipping repeated events for the same selection.
        If Me.TableIdComboBoxEx.SelectedIndex <> Me.TableIdComboBoxEx_LastSelectedIndex Then
            Me.FillWorkflowComboBoxEx()
        End If
    End Sub

    Private Sub SearchButtonX_Click(sender As Object, e As EventArgs) Handles SearchButtonX.Click
        RaiseEvent SelectionChanged()
    End Sub

    Private Sub StateComboBoxEx_SelectedIndexChanged(sender As Object, e As EventArgs) Handles StateComboBoxEx.SelectedIndexChanged
        ' A state with no case here leaves both date filters with whatever enabled state and values
        ' they already had.
        Select Case Me.CurrentState
            ' Initial disables both date filters and clears them, so neither date range is kept
            ' for this state.
            Case WorkflowInstanceState.Initial
                Me.StartedDateFilterControl.Enabled = False
                Me.StartedDateFilterControl.Clear()
                Me.CompletedDateFilterControl.Enabled = False
                Me.CompletedDateFilterControl.Clear()

            ' These states allow a started range only; the completed range is disabled and
            ' cleared.
            Case WorkflowInstanceState.NotRunning, WorkflowInstanceState.Suspended, WorkflowInstanceState.Running
                Me.StartedDateFilterControl.Enabled = True
                Me.CompletedDateFilterControl.Enabled = False
                Me.CompletedDateFilterControl.Clear()

            ' Both ranges are enabled and their existing values are kept.
            Case WorkflowInstanceState.Completed, WorkflowInstanceState.All
                Me.StartedDateFilterControl.Enabled = True
                Me.CompletedDateFilterControl.Enabled = True
        End Select
    End Sub

    ''' <summary>
    ''' Shows or hides the warning text and its icon together; the text itself is set once in
    ''' LoadLabels.
    ''' </summary>
    Public Sub UpdateWarning(showWarning As Boolean)
        Me.InfoLabelX.Visible = showWarning
        Me.InfoPictureBox.Visible = showWarning
    End Sub

#End Region

#Region " Helpers "

    Private Sub LoadLabels()
        Me.TableIdLabelX.Text = Fundamentals.Label.GetLabel("@General_Type")
        Me.StateLabelX.Text = Fundamentals.Label.GetLabel("@Workflow_State")
        Me.WorkflowLabelX.Text = Fundamentals.Label.GetLabel("@General_Name")
        Me.StartedLabelX.Text = Fundamentals.Label.GetLabel("@Workflow_Started")
        Me.CompletedLabelX.Text = Fundamentals.Label.GetLabel("@General_TaskCompleted")
        Me.SearchButtonX.Text = Fundamentals.Label.GetLabel("@General_Search")
        ' The limit 10000 is passed into the label text only; when to show it is decided by
        ' callers of UpdateWarning.
        Me.InfoLabelX.Text = Fundamentals.Label.GetLabel("@Workflow_Warning_TooManyRecords", 10000.ToString())
    End Sub

    Private Sub FillTableIdComboBoxEx()
        For Each availableTableId In AvailableTableIdList
            Dim newItem As New DevComponents.Editors.ComboItem
            newItem.Image = CommonMethods.EnumToImage16x16(availableTableId)
            newItem.Text = CommonMethods.EnumToLabel(availableTableId)
            newItem.FontSize = 20
            newItem.Tag = availableTableId
            Me.TableIdComboBoxEx.Items.Add(newItem)
        Next
        ' Default selection after filling; it can raise TableIdComboBoxEx_SelectedIndexChanged.
        Me.CurrentTableId = TableId.All
    End Sub

    Private Sub FillStateComboBoxEx()
        ' The array order is the display order, with All first and selected as the default below.
        For Each state In {WorkflowInstanceState.All, WorkflowInstanceState.Initial, WorkflowInstanceState.Suspended, WorkflowInstanceState.NotRunning, WorkflowInstanceState.Running, WorkflowInstanceState.Completed}
            Dim newItem As New DevComponents.Editors.ComboItem
            newItem.Image = CommonMethods.EnumToImage16x16(state)
            newItem.Text = CommonMethods.EnumToLabel(state)
            newItem.Tag = state
            Me.StateComboBoxEx.Items.Add(newItem)
        Next
        Me.CurrentState = WorkflowInstanceState.All
    End Sub

    Private Sub FillWorkflowComboBoxEx()
        ' Layout is suspended while the items are replaced and resumed once below.
        Me.WorkflowComboBoxEx.SuspendLayout()
        ' For a specific table the list is rebuilt with a blank entry tagged -1 first; for All the
        ' combo is deselected and disabled, and its items are left in place.
        If Me.CurrentTableId <> TableId.All Then
            Me.WorkflowComboBoxEx.Items.Clear()
            Me.WorkflowComboBoxEx.Items.Add(New DevComponents.Editors.ComboItem("") With {.Tag = -1})
            ' Each item shows the workflow name with the image of its table, and its Tag holds the
            ' WorkflowId read back by CurrentWorkflowId.
            Me.WorkflowComboBoxEx.Items.AddRange(Fundamentals.Model.Workflow.Workflow.LoadByTableId(My.MyApplication.Provider, Me.CurrentTableId, False).Select(Function(workflowItem) New DevComponents.Editors.ComboItem(workflowItem.Name, CommonMethods.EnumToImage16x16(workflowItem.TableId)) With {.Tag = workflowItem.WorkflowId}).ToArray())
            Me.WorkflowComboBoxEx.Enabled = True
        Else
            Me.WorkflowComboBoxEx.SelectedIndex = -1
            Me.WorkflowComboBoxEx.Enabled = False
        End If
        Me.WorkflowComboBoxEx.ResumeLayout()
        ' Recorded so the SelectedIndexChanged handler can tell a real table change from a repeat.
        Me.TableIdComboBoxEx_LastSelectedIndex = Me.TableIdComboBoxEx.SelectedIndex
    End Sub

    Private Sub StartedDateFilterControl_ValueChanged(ByVal sender As DateFilterControl) Handles StartedDateFilterControl.ValueChanged
        ' Pushes the completed range up so it never starts before the started range: started from
        ' day 10 and completed from day 5 moves completed from to day 10. An empty bound on either
        ' side skips the check, and the NoEvent setters stop this from cascading back into
        ' CompletedDateFilterControl_ValueChanged.
        If Not Me.CompletedDateFilterControl.IsFromDateEmpty AndAlso
            Not Me.StartedDateFilterControl.IsFromDateEmpty AndAlso
            Me.CompletedDateFilterControl.FromDate < Me.StartedDateFilterControl.FromDate Then
            Me.CompletedDateFilterControl.SetFromDateWithNoEvent(Me.StartedDateFilterControl.FromDate)
        End If

        If Not Me.CompletedDateFilterControl.IsToDateEmpty AndAlso
            Not Me.StartedDateFilterControl.IsToDateEmpty AndAlso
            Me.CompletedDateFilterControl.ToDate < Me.StartedDateFilterControl.ToDate Then
            Me.CompletedDateFilterControl.SetToDateWithNoEvent(Me.StartedDateFilterControl.ToDate)
        End If
    End Sub

    Private Sub CompletedDateFilterControl_ValueChanged(ByVal sender As DateFilterControl) Handles CompletedDateFilterControl.ValueChanged
        ' Mirror of the started handler: pulls the started bounds down so they never lie after the
        ' completed ones, again without raising events.
        If Not Me.StartedDateFilterControl.IsFromDateEmpty AndAlso
                Not Me.CompletedDateFilterControl.IsFromDateEmpty AndAlso
                Me.StartedDateFilterControl.FromDate > Me.CompletedDateFilterControl.FromDate Then
            Me.StartedDateFilterControl.SetFromDateWithNoEvent(Me.CompletedDateFilterControl.FromDate)
        End If

        If Not Me.CompletedDateFilterControl.IsToDateEmpty AndAlso
            Not Me.StartedDateFilterControl.IsToDateEmpty AndAlso
            Me.StartedDateFilterControl.ToDate > Me.CompletedDateFilterControl.ToDate Then
            Me.StartedDateFilterControl.SetToDateWithNoEvent(Me.CompletedDateFilterControl.ToDate)
        End If
    End Sub

#End Region

#Region " DB Operations "

    ''' <summary>
    ''' Two overloads so one name fits both the DateFilterControl.ValueChanged signature and the
    ''' standard EventHandler of the combos; each stores the whole current filter, whose getter also
    ''' refreshes the UTC offsets.
    ''' </summary>
    Private Sub UpdatePreferences(ByVal sender As DateFilterControl)
        Preferences.WorkflowStudioPreferences.LastUsed.WorkflowInstanceFilter = Me.WorkflowInstanceFilter
    End Sub

    Private Sub UpdatePreferences(ByVal sender As Object, ByVal e As EventArgs)
        Preferences.WorkflowStudioPreferences.LastUsed.WorkflowInstanceFilter = Me.WorkflowInstanceFilter
    End Sub

    ''' <summary>
    ''' Attached at runtime, after the Handles wiring from InitializeComponent, so for the same
    ''' event the Handles handlers run first, e.g. a table change refills the workflow list before
    ''' preferences are saved.
    ''' </summary>
    Private Sub AddHandlers()
        AddHandler Me.StartedDateFilterControl.ValueChanged, AddressOf UpdatePreferences
        AddHandler Me.CompletedDateFilterControl.ValueChanged, AddressOf UpdatePreferences
        AddHandler Me.WorkflowComboBoxEx.SelectedIndexChanged, AddressOf UpdatePreferences
        AddHandler Me.StateComboBoxEx.SelectedIndexChanged, AddressOf UpdatePreferences
        AddHandler Me.TableIdComboBoxEx.SelectedIndexChanged, AddressOf UpdatePreferences
    End Sub

#End Region

End Class
