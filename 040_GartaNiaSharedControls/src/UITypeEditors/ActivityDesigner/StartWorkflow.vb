' Edits a start-workflow activity: the user picks a target table and one of its published
' workflows, and the choice is kept in WorkflowId. On load, the target combo is filled first, then
' the workflow combo for the current target table. A stored workflow id then reselects both the
' target and the workflow, unless that workflow is deleted. The _SuspendChangeWorkflowId flag
' keeps list rebinding from overwriting WorkflowId. Activity log entries are put into the log
' editor on load and written back to Data only when the dialog closes with OK.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals
Imports GartaNia.Workflow.ActivitiesV1

Namespace UITypeEditors.ActivityDesigner
Public Class StartWorkflow
    Inherits AtomicActivityPropertiesBaseForm

    ''' <summary>
    ''' While True, selection changes in the workflow combo are ignored, so filling or rebinding the
    ''' list cannot overwrite WorkflowId.
    ''' </summary>
    Private _SuspendChangeWorkflowId As Boolean = False
    Public Sub New(ByVal version As Fundamentals.Model.Workflow.WorkflowVersion)
        MyBase.New(version)

        ' This call is required by the designer.
        InitializeComponent()

        If DesignMode Then
        End If
    End Sub

    ''' <summary>
    ''' Id of the chosen workflow; Load resets it to 0 when the stored workflow is deleted.
    ''' </summary>
    Public Property WorkflowId() As Int32
        Get
            Return _WorkflowId
        End Get
        Set(ByVal value As Int32)
            _WorkflowId = value
        End Set
    End Property
    <Xml.Serialization.XmlIgnore()> _
    <ComponentModel.Browsable(False)> _
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Private _WorkflowId As Int32

    ''' <summary>
    ''' Table whose workflows are listed; choosing another target in the combo changes it, so it can
    ''' end up as File or Company instead of the table passed in.
    ''' </summary>
    Public Property TargetWorkflowTableId() As Fundamentals.Enums.TableId
        Get
            Return _TableId
        End Get
        Set(ByVal value As Fundamentals.Enums.TableId)
            _TableId = value
        End Set
    End Property
    <Xml.Serialization.XmlIgnore()> _
    <ComponentModel.Browsable(False)> _
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Private _TableId As Fundamentals.Enums.TableId

    Private _Data As StartWorkflowActivityData
    Public Property Data() As StartWorkflowActivityData
        Get
            Return _Data
        End Get
        Set(ByVal value As StartWorkflowActivityData)
            _Data = value
        End Set
    End Property

    Private Sub FillWorflowCombo()
        ' Loads the workflows of the current target table, passing False to LoadByTableId; only
        ' those with a positive PublishedBy are bound to the combo.
        Dim workflows As GartaNiaObjectList(Of Fundamentals.Model.Workflow.Workflow) = Fundamentals.Model.Workflow.Workflow.LoadByTableId(My.Application.Provider, TargetWorkflowTableId, False)

        'Only display published workflows
        Dim publishedWorkflows As New GartaNiaObjectList(Of Fundamentals.Model.Workflow.Workflow)

        For Each workflow As Fundamentals.Model.Workflow.Workflow In workflows
            If workflow.PublishedBy > 0 Then
                publishedWorkflows.Add(workflow)
            End If
        Next

        Me.ComboBoxExWorkflows.DataSource = publishedWorkflows
        ' Binding selects the first item, so the selection is cleared here and nothing counts as
        ' chosen until a value is set.
        Me.ComboBoxExWorkflows.SelectedItem = Nothing
    End Sub

    Private Sub FillTargetCombo()
        ' The first entry is the current table itself. JournalItem adds File and AddressBook adds
        ' Company, so a JournalItem form offers two targets.
        Dim row As New Fundamentals.ComboBoxItem(Of Fundamentals.Enums.TableId)(TargetWorkflowTableId, Fundamentals.Label.GetLabel("@Workflow_CurrentObject"))
        Me.ComboBoxExTarget.Items.Add(row)
        Me.ComboBoxExTarget.SelectedItem = row

        If TargetWorkflowTableId = Enums.TableId.JournalItem Then
            row = New Fundamentals.ComboBoxItem(Of Fundamentals.Enums.TableId)(Enums.TableId.File, Fundamentals.Label.GetLabel("@General_File"))
            Me.ComboBoxExTarget.Items.Add(row)
        End If

        If TargetWorkflowTableId = Enums.TableId.AddressBook Then
            row = New Fundamentals.ComboBoxItem(Of Fundamentals.Enums.TableId)(Enums.TableId.Company, Fundamentals.Label.GetLabel("@AddressBook_Company"))
            Me.ComboBoxExTarget.Items.Add(row)
        End If
    End Sub

    Private Sub StartWorkflow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Kept suspended while both combos are filled, so the binding steps do not write into
        ' WorkflowId.
        Me._SuspendChangeWorkflowId = True
        FillTargetCombo()
        FillWorflowCombo()

        Dim IsDeleted As Boolean
        If WorkflowId > 0 Then
            Dim loadedWorkflow As Fundamentals.Model.Workflow.Workflow = Fundamentals.Model.Workflow.Workflow.LoadById(My.Application.Provider, WorkflowId, True)
            ' IsDeleted stays False when WorkflowId is 0 or less.
            IsDeleted = loadedWorkflow.IsDeleted

            'Try to set the target table id based on selected workflow's table id.
            If loadedWorkflow.TableId <> TargetWorkflowTableId Then
                ' If the saved workflow belongs to another table in the target list, selecting
                ' that item fires ComboBoxExTarget_SelectedValueChanged, which rebinds the
                ' workflow list for that table before the id is applied.
                For Each item As ComboBoxItem(Of Enums.TableId) In Me.ComboBoxExTarget.Items
                    If item.Value = loadedWorkflow.TableId Then
                        Me.ComboBoxExTarget.SelectedItem = item
                    End If
                Next
            End If
        End If

        ' With WorkflowId 0, SelectedValue is set to 0; a deleted workflow is not selected and its
        ' id is cleared instead.
        If Not IsDeleted Then
            Me.ComboBoxExWorkflows.SelectedValue = WorkflowId
        Else
            WorkflowId = 0
        End If

        Me.LabelXWorkflow.Text = Fundamentals.Label.GetLabel("@License_Workflow")
        Me.LabelXTarget.Text = Fundamentals.Label.GetLabel("@General_Target")
        Me.Text = Fundamentals.Label.GetLabel("@Workflow_StartWorkflowActivity")

        ' From here on, user choices in the workflow combo update WorkflowId.
        Me._SuspendChangeWorkflowId = False

        'Fill in activity log tab page
        LogEntryDefinitionsEditor.SetValues(Me.TableId, Me.Data.ActivityLogEntries, Me.WorkflowVersion)
    End Sub

    Private Sub ComboBoxExTarget_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxExTarget.SelectedValueChanged

        If Me.ComboBoxExTarget.SelectedItem Is Nothing Then Return

        TargetWorkflowTableId = DirectCast(Me.ComboBoxExTarget.SelectedItem, ComboBoxItem(Of Enums.TableId)).Value

        ' Binding the new list briefly selects its first workflow, which is no real selection.
        Dim suspended As Boolean = Me._SuspendChangeWorkflowId
        Me._SuspendChangeWorkflowId = True
        FillWorflowCombo()
        ' Restores the earlier flag instead of clearing it, so a call made during Load stays
        ' suspended.
        Me._SuspendChangeWorkflowId = suspended
    End Sub

    Private Sub ComboBoxExWorkflows_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxExWorkflows.SelectedValueChanged
        If Me._SuspendChangeWorkflowId Then Return
        ' A cleared selection leaves WorkflowId unchanged.
        If Me.ComboBoxExWorkflows.SelectedItem Is Nothing Then Return
        WorkflowId = CType(Me.ComboBoxExWorkflows.SelectedValue, Int32)

    End Sub

    Private Sub StartWorkflow_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If Me.DialogResult = DialogResult.OK Then
            ' Log entries are copied back only on OK, although WorkflowId and
            ' TargetWorkflowTableId may already have changed during editing.
            Me.Data.ActivityLogEntries = LogEntryDefinitionsEditor.GetValues()
        End If
    End Sub

End Class
End Namespace
