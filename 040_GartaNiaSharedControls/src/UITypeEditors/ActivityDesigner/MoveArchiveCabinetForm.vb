' Edits a MoveArchiveCabinetData object in a designer dialog. On load outside design mode, the
' item-to-move and target-location selectors and the log-entry editor are filled from Data, and
' validation runs. Validation runs again on each selector change. Only an OK close copies the
' three values back into that same Data object, so a cancelled dialog leaves it unchanged. Data
' must be set before the form loads, because loading reads it without a null check.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Extensions
Imports GartaNia.Workflow.ActivitiesV1
Imports GartaNia.Fundamentals.Model.Workflow

Namespace UITypeEditors.ActivityDesigner
Public Class MoveArchiveCabinetForm

    ''' <summary>
    ''' The workflow version goes to the base form before the designer controls are built. The OK
    ''' button then takes StyleManagerControlled, so the DotNetBar style manager decides its look.
    ''' </summary>
    Public Sub New(ByVal workflowVersion As WorkflowVersion)
        MyBase.New(workflowVersion)
        InitializeComponent()
        Me.OkButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
    End Sub
    Protected Overrides Sub FillLabels()
        MyBase.FillLabels()
        Me.Text = Fundamentals.Label.GetLabel("@DNWE_MoveArchiveCabinet")
        Me.ItemToMoveLabelX.Text = Fundamentals.Label.GetLabel("@General_ItemToMove")
        Me.TargetLocationLabelX.Text = Fundamentals.Label.GetLabel("@General_TargetLocation")
    End Sub
    ''' <summary>
    ''' Both selectors are checked without stopping at the first failure, so each bad field gets its
    ''' own error mark. With both invalid, two errors are set and False is returned.
    ''' </summary>
    Protected Overrides Function IsDerivedValid() As Boolean
        Dim valid As Boolean = True
        If Not Me.ItemToMoveSelector.ValueIsValid Then
            ErrorProvider.SetError(Me.ItemToMoveSelector, Fundamentals.Label.GetLabel("@FieldProp_IncorrectValue"))
            valid = False
        End If
        If Not Me.TargetLocationSelector.ValueIsValid Then
            ErrorProvider.SetError(Me.TargetLocationSelector, Fundamentals.Label.GetLabel("@FieldProp_IncorrectValue"))
            valid = False
        End If
        Return valid
    End Function
    Public Property Data() As MoveArchiveCabinetData

    Private Sub MoveArchiveCabinetForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Not DesignMode Then
            ItemToMoveSelector.ObjectToLocateStrict = True
            LoadFieldsFromActivity()
            ValidateAll(False)
        End If
    End Sub

    Private Sub LogEvent_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Not DesignMode Then
            ValidateAll(False)
        End If
    End Sub

    Private Sub CreateFile_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        If Me.DialogResult = DialogResult.OK Then
            SaveFieldsToActivity()
        End If
    End Sub

    ''' <summary>
    ''' Re-checks on every change of the item to move or of the target location.
    ''' </summary>
    Private Sub FieldControls_Validating() Handles ItemToMoveSelector.ValueChanged, TargetLocationSelector.ValueChanged
        ValidateAll(False)
    End Sub
    Private Sub LoadFieldsFromActivity()
        ItemToMoveSelector.WorkflowBaseTableId = TableId
        ItemToMoveSelector.SetSelectedLocation(Data.ItemToMove)

        TargetLocationSelector.WorkflowBaseTableId = TableId
        TargetLocationSelector.SetSelectedLocation(Data.TargetLocation)

        LogEntryDefinitionsEditor.SetValues(Me.TableId, Me.Data.ActivityLogEntries, Me.WorkflowVersion)

    End Sub
    ''' <summary>
    ''' Runs only after an OK close, and writes into the same Data instance that was read on load.
    ''' </summary>
    Private Sub SaveFieldsToActivity()
        Data.ItemToMove = ItemToMoveSelector.GetSelectedLocation()
        Data.TargetLocation = TargetLocationSelector.GetSelectedLocation()
        Data.ActivityLogEntries = LogEntryDefinitionsEditor.GetValues()
    End Sub

    Private Sub FieldControls_Validating(sender As Object, e As EventArgs) Handles ItemToMoveSelector.ValueChanged

    End Sub
End Class
End Namespace
