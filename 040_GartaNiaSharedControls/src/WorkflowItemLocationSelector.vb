' Provides a user control for picking where a workflow item is located: WorkflowBaseLocation,
' WorkflowBase, or HARDCODED with a node chosen through a dialog. Callers set ObjectToLocate first
' and then WorkflowBaseTableId, because that setter clears the choice and uses both ids to decide
' which radio buttons show. SetSelectedLocation loads a stored location into the radio buttons and
' HardcodedNode, and GetSelectedLocation builds a new one back from them. Most changes raise
' ValueChanged, often several times per action, and ValueIsValid checks the current value against
' both table ids. For OU folders and OUs the radio buttons are hidden and only the hardcoded
' picker is used.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Workflow

Imports GartaNia.Client
Imports GartaNia.Client.Forms.TreeOrganization

Public Class WorkflowItemLocationSelector

    ''' <summary>
    ''' Setting this clears the selection and recomputes which options are visible, so
    ''' ObjectToLocate must already hold its final value. Hiding it from designer serialization
    ''' keeps the designer from triggering that reset.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property WorkflowBaseTableId As TableId
        Get
            Return _WorkflowBaseTableId
        End Get
        Set(value As TableId)
            _WorkflowBaseTableId = value
            ' Clear runs before visibility is recomputed, so it unchecks only the buttons visible
            ' under the previous table id.
            Me.Clear()
            Me.SetVisisbility()
            Me.OnValueChanged(Me, EventArgs.Empty)
        End Set
    End Property
    Private _WorkflowBaseTableId As TableId = TableId.NONE
    <System.ComponentModel.DefaultValue(5)>
    Public Property ObjectToLocate As TableId = TableId.NONE
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
     System.ComponentModel.Browsable(False)>
    Public Property ObjectToLocateStrict As Boolean = False

    ''' <summary>
    ''' The setter keeps the text box in step with the node, showing an empty string for Nothing,
    ''' and raises ValueChanged.
    ''' </summary>
    Private Property HardcodedNode As NodeBase
        Set(value As NodeBase)
            _HardcodedNode = value
            Me.HardcodedLocationTextBox.Text = If(value Is Nothing, "", value.Name)
            Me.OnValueChanged(Me, EventArgs.Empty)
        End Set
        Get
            Return _HardcodedNode
        End Get
    End Property
    Private _HardcodedNode As NodeBase

    Public Event ValueChanged(sender As Object, e As EventArgs)
    Protected Sub OnValueChanged(sender As Object, e As EventArgs)
        RaiseEvent ValueChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Unchecks only the visible radio buttons and drops the node. Clearing HardcodedNode already
    ''' raises ValueChanged once, so listeners get at least two notifications.
    ''' </summary>
    Public Sub Clear()
        If Me.HardcodedRadioButton.Visible Then Me.HardcodedRadioButton.Checked = False
        If Me.WorkflowBaseLocationRadioButton.Visible Then Me.WorkflowBaseLocationRadioButton.Checked = False
        If Me.WorkflowBaseRadioButton.Visible Then Me.WorkflowBaseRadioButton.Checked = False
        Me.HardcodedNode = Nothing
        Me.OnValueChanged(Me, EventArgs.Empty)
    End Sub

    Private Sub SetVisisbility()
        ' For OU folders and OUs, all three radio buttons are hidden and the hardcoded picker is
        ' the only input.
        If ObjectToLocate = TableId.OU_FOLDER OrElse ObjectToLocate = TableId.OU Then
            Me.HardcodedRadioButton.Visible = False
            Me.WorkflowBaseLocationRadioButton.Visible = False
            Me.WorkflowBaseRadioButton.Visible = False
        Else
            ' Each option shows only when ActivitiesV1.WorkflowItemLocation reports that type
            ' available for this pair of table ids. HardcodedRadioButton keeps whatever visibility
            ' it already had.
            Me.WorkflowBaseLocationRadioButton.Visible = ActivitiesV1.WorkflowItemLocation.IsLocationTypeAvailable(ActivitiesV1.WorkflowItemLocationType.WorkflowBaseLocation, WorkflowBaseTableId, ObjectToLocate)
            Me.WorkflowBaseRadioButton.Visible = ActivitiesV1.WorkflowItemLocation.IsLocationTypeAvailable(ActivitiesV1.WorkflowItemLocationType.WorkflowBase, WorkflowBaseTableId, ObjectToLocate)
            If Me.WorkflowBaseRadioButton.Visible Then
                ' Gives back the 15 pixels the constructor removed, making room for this option. A
                ' designer height of 100 becomes 85 in New and 100 again here. The adjustment is
                ' applied on every call that finds the option visible.
                Me.Size = New Size(Me.Size.Width, Me.Size.Height + 15)
            End If
        End If
    End Sub

    ''' <summary>
    ''' HardcodedId and HardcodedNodeType are filled only for HARDCODED with a node chosen.
    ''' Otherwise they stay at their defaults, for IsValid to judge.
    ''' </summary>
    Public Function GetSelectedLocation() As ActivitiesV1.WorkflowItemLocation
        Dim result As New ActivitiesV1.WorkflowItemLocation
        result.LocationType = Me.GetSelectedLocationType
        If result.LocationType = ActivitiesV1.WorkflowItemLocationType.HARDCODED Then
            If Not Me.HardcodedNode Is Nothing Then
                result.HardcodedId = HardcodedNode.Id
                result.HardcodedNodeType = HardcodedNode.NodeType
            End If
        End If
        Return result
    End Function

    Public Sub SetSelectedLocation(location As ActivitiesV1.WorkflowItemLocation)
        ' Clearing first means a Nothing location leaves every visible option unchecked and no
        ' node selected.
        Me.Clear()
        If Not location Is Nothing Then
            Me.SetSelectedLocationType(location.LocationType)
            If location.LocationType = ActivitiesV1.WorkflowItemLocationType.HARDCODED Then
                ' A zero id or NodeType.NONE skips the load, leaving HARDCODED checked with an
                ' empty text box.
                If location.HardcodedId <> 0 AndAlso location.HardcodedNodeType <> NodeType.NONE Then
                    Me.HardcodedNode = NodeBase.LoadByIdAndType(GartaNia.Client.Common.MyApplication.Provider, location.HardcodedId, location.HardcodedNodeType, False)
                End If
            End If
        End If
    End Sub

    Private Function GetSelectedLocationType() As ActivitiesV1.WorkflowItemLocationType
        If ObjectToLocate = TableId.OU_FOLDER Then Return ActivitiesV1.WorkflowItemLocationType.HARDCODED 'Not comfortable: this is because OU folders are hardcoded but it is not a location type but a special rule...
        If Me.WorkflowBaseLocationRadioButton.Checked Then Return ActivitiesV1.WorkflowItemLocationType.WorkflowBaseLocation
        If Me.WorkflowBaseRadioButton.Checked Then Return ActivitiesV1.WorkflowItemLocationType.WorkflowBase
        If Me.HardcodedRadioButton.Checked Then Return ActivitiesV1.WorkflowItemLocationType.HARDCODED
        ' Returning Nothing yields the enum's zero value when no radio button is checked.
        Return Nothing
    End Function

    Private Sub SetSelectedLocationType(locationType As ActivitiesV1.WorkflowItemLocationType)
        ' These assignments leave at most one button checked, and a type matching none unchecks
        ' them all. Each Checked change can also fire RadioButton_CheckedChanged when its handlers
        ' are attached.
        Me.HardcodedRadioButton.Checked = (locationType = ActivitiesV1.WorkflowItemLocationType.HARDCODED)
        Me.WorkflowBaseLocationRadioButton.Checked = (locationType = ActivitiesV1.WorkflowItemLocationType.WorkflowBaseLocation)
        Me.WorkflowBaseRadioButton.Checked = (locationType = ActivitiesV1.WorkflowItemLocationType.WorkflowBase)
        Me.OnValueChanged(Me, EventArgs.Empty)
    End Sub

    Public ReadOnly Property ValueIsValid As Boolean
        Get
            ' Validity is recomputed from the controls on every read, so it reflects the latest
            ' radio and node state.
            Return Me.GetSelectedLocation.IsValid(WorkflowBaseTableId, ObjectToLocate)
        End Get
    End Property

    Private Sub RadioButton_CheckedChanged(sender As Object, e As EventArgs)
        ' The node picker panel is enabled only while the effective type is HARDCODED.
        Me.HardcodedLocationPanel.Enabled = Me.GetSelectedLocationType = ActivitiesV1.WorkflowItemLocationType.HARDCODED
        Me.OnValueChanged(Me, EventArgs.Empty)
    End Sub

    Private Sub HardcodedLocationButton_Click(sender As Object, e As EventArgs)
        ' Dispatches on ObjectToLocate to a different picker, and any other table id makes the
        ' button do nothing. A Nothing result keeps the current node.
        If Me.ObjectToLocate = TableId.CASE Then
            Dim locationForm As New DocumentLocationSelect(True, Nothing, False, False, False)
            locationForm.InitialNode = Me.HardcodedNode
            If locationForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                If Not locationForm.TargetNode Is Nothing Then
                    Me.HardcodedNode = locationForm.TargetNode
                End If
            End If
        ElseIf Me.ObjectToLocate = TableId.FILE Then
            Dim selectedNode = GartaNia.Client.UserInterface.Dialogs.SelectGartaNiaItem.PromptForCreateFileLocation(Me.HardcodedNode)
            If Not selectedNode Is Nothing Then
                Me.HardcodedNode = selectedNode
            End If
        ElseIf Me.ObjectToLocate = TableId.OU_FOLDER Then
            Dim selectedNode As NodeBase
            ' ObjectToLocateStrict chooses between the select prompt and the create-location
            ' prompt. Both start from the current node.
            If Me.ObjectToLocateStrict Then
                selectedNode = GartaNia.Client.UserInterface.Dialogs.SelectGartaNiaItem.PromptForSelectOUFolder(Me.HardcodedNode)
            Else
                selectedNode = GartaNia.Client.UserInterface.Dialogs.SelectGartaNiaItem.PromptForCreateOUFolderLocation(Me.HardcodedNode)
            End If
            If Not selectedNode Is Nothing Then
                Me.HardcodedNode = selectedNode
            End If
        ElseIf ObjectToLocate = TableId.OU Then
            Dim selectedNode As NodeBase
            If Me.ObjectToLocateStrict Then
                selectedNode = GartaNia.Client.UserInterface.Dialogs.SelectGartaNiaItem.PromptForSelectOU(Me.HardcodedNode)
            Else
                selectedNode = GartaNia.Client.UserInterface.Dialogs.SelectGartaNiaItem.PromptForCreateOULocation(Me.HardcodedNode)
            End If
            If Not selectedNode Is Nothing Then
                Me.HardcodedNode = selectedNode
            End If
        End If
    End Sub

    Private Sub WorkflowItemLocationSelector_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The radio handlers are attached only when ObjectToLocate is neither OU_FOLDER nor OU at
        ' load time, so that value must be set before the control loads.
        AddHandler Me.HardcodedLocationButton.Click, AddressOf HardcodedLocationButton_Click
        If ObjectToLocate <> TableId.OU_FOLDER AndAlso ObjectToLocate <> TableId.OU Then
            AddHandler Me.WorkflowBaseLocationRadioButton.CheckedChanged, AddressOf RadioButton_CheckedChanged
            AddHandler Me.HardcodedRadioButton.CheckedChanged, AddressOf RadioButton_CheckedChanged
            AddHandler Me.WorkflowBaseRadioButton.CheckedChanged, AddressOf RadioButton_CheckedChanged
        End If
        ' Captions come from label keys at load, replacing any designer text.
        Me.WorkflowBaseLocationRadioButton.Text = Fundamentals.Label.GetLabel("@General_SameAsOriginalItem")
        Me.HardcodedRadioButton.Text = Fundamentals.Label.GetLabel("@General_DefinedLocation")
        Me.WorkflowBaseRadioButton.Text = Fundamentals.Label.GetLabel("@General_CurrentItem")
    End Sub

    Private Sub WorkflowItemLocationSelector_HandleDestroyed(sender As Object, e As EventArgs) Handles Me.HandleDestroyed
        RemoveHandler Me.HardcodedLocationButton.Click, AddressOf HardcodedLocationButton_Click
        ' The same condition as in Load applies here, so the set of handlers removed matches the
        ' set attached.
        If ObjectToLocate <> TableId.OU_FOLDER AndAlso ObjectToLocate <> TableId.OU Then
            RemoveHandler Me.WorkflowBaseLocationRadioButton.CheckedChanged, AddressOf RadioButton_CheckedChanged
            RemoveHandler Me.HardcodedRadioButton.CheckedChanged, AddressOf RadioButton_CheckedChanged
            RemoveHandler Me.WorkflowBaseRadioButton.CheckedChanged, AddressOf RadioButton_CheckedChanged
        End If
    End Sub

    Private Sub OneEnabledChanged(sender As Object, e As EventArgs) Handles Me.EnabledChanged
        ' Skips propagation while the designer fields are still Nothing. Otherwise the child
        ' controls follow this control's Enabled state.
        If Me.WorkflowBaseLocationRadioButton IsNot Nothing Then
            Me.WorkflowBaseLocationRadioButton.Enabled = Me.Enabled
            Me.WorkflowBaseRadioButton.Enabled = Me.Enabled
            Me.HardcodedRadioButton.Enabled = Me.Enabled
            Me.HardcodedLocationTextBox.Enabled = Me.Enabled
            Me.HardcodedLocationButton.Enabled = Me.Enabled
        End If
    End Sub

    ''' <summary>
    ''' The height starts 15 pixels below the designer value, and SetVisisbility adds it back when
    ''' the WorkflowBase option is shown.
    ''' </summary>
    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        'Size adjusts
        Me.Size = New Size(Me.Size.Width, Me.Size.Height - 15)

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().


    End Sub
End Class
