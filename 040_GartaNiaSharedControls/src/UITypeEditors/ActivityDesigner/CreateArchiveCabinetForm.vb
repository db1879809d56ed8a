' Edits a CreateArchiveCabinetData object in a dialog. On load it copies the name, description,
' location and log entries from Data into the controls. It writes them back only when the form
' closes with OK. Validation runs once on load, again when the name or description controls
' validate, and whenever the location selector's value changes. IsDerivedValid adds the checks for
' this form. Data must be assigned before the form loads, because LoadFieldsFromActivity reads its
' members directly. Text comparison mode makes string comparisons in this file case-insensitive.
Option Compare Text

Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Workflow.ActivitiesV1
Imports GartaNia.Fundamentals

Namespace UITypeEditors.ActivityDesigner
Public Class CreateArchiveCabinetForm

    Public Sub New(ByVal workflowVersion As Fundamentals.Model.Workflow.WorkflowVersion)
        MyBase.new(workflowVersion)
        InitializeComponent()
        OkButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
    End Sub

    Protected Overrides Sub FillLabels()
        MyBase.FillLabels()
        Me.Text = Label.GetLabel("@Function.OUFolder_Create")
        OUFolderNameLabel.Text = Label.GetLabel("@General_ACName")
        OUFolderDescriptionLabel.Text = Label.GetLabel("@General_ArchiveCabinetDescription")
        LocationLabelX.Text = Label.GetLabel("@General_Location")
    End Sub

    ''' <summary>
    ''' Both checks always run, so an empty name and a bad location are flagged together instead of
    ''' stopping at the first error.
    ''' </summary>
    Protected Overrides Function IsDerivedValid() As Boolean
        Dim valid As Boolean = True

        ' Trim makes a name of only spaces count as empty.
        If OUFolderNameTextBox.Text.Trim = "" Then
            ErrorProvider.SetError(OUFolderNameTextBox, Label.GetLabel("@General_ProjectNameRequired"))
            valid = False
        End If

        If Not OUFolderLocationSelector.ValueIsValid Then
            ErrorProvider.SetError(OUFolderLocationSelector, Label.GetLabel("@Workflow_IncorrectACLocation"))
            valid = False
        End If

        Return valid
    End Function

    Public Property Data As CreateArchiveCabinetData

    Private Sub CreateArchiveCabinetForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Skipped in the designer, where Data and the workflow version are not available.
        If Not DesignMode Then
            ' The editor is initialized before LoadFieldsFromActivity assigns its TaggedText.
            OUFolderDescriptionTextEditor.Initialize(Me.TableId, WorkflowVersion.WorkflowVersionProperties)
            LoadFieldsFromActivity()
            ValidateAll(False)
        End If
    End Sub

    Private Sub TargetSiteUrlTextBox_TextChanged() Handles OUFolderNameTextBox.Validating, OUFolderDescriptionTextEditor.Validating
        ValidateAll(False)
    End Sub

    Private Sub CreateFile_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Cancelling or closing any other way leaves Data unchanged.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            SaveFieldsToActivity()
        End If
    End Sub

    Private Sub FieldControls_Validating() Handles OUFolderLocationSelector.ValueChanged
        ValidateAll(False)
    End Sub

    Private Sub LoadFieldsFromActivity()
        OUFolderNameTextBox.Text = Data.Name
        OUFolderDescriptionTextEditor.TaggedText = Data.Description
        ' The table id is set before SetSelectedLocation, since the selector depends on it.
        OUFolderLocationSelector.WorkflowBaseTableId = TableId
        OUFolderLocationSelector.SetSelectedLocation(Data.OUFolderLocation)
        LogEntryDefinitionsEditor.SetValues(TableId, Data.ActivityLogEntries, WorkflowVersion)
    End Sub

    Private Sub SaveFieldsToActivity()
        Data.Name = OUFolderNameTextBox.Text
        Data.Description = OUFolderDescriptionTextEditor.TaggedText
        Data.OUFolderLocation = OUFolderLocationSelector.GetSelectedLocation
        Data.ActivityLogEntries = LogEntryDefinitionsEditor.GetValues
    End Sub

    Private Overloads Sub BodyTaggedTextEditor_Leave(sender As Object, e As EventArgs) Handles OUFolderDescriptionTextEditor.Leave
        AcceptButton = OkButtonX
    End Sub

    ''' <summary>
    ''' While the description editor has focus, AcceptButton is cleared so that pressing Enter does
    ''' not trigger OK; Leave restores it.
    ''' </summary>
    Private Overloads Sub BodyTaggedTextEditor_GotFocus(sender As Object, e As EventArgs) Handles OUFolderDescriptionTextEditor.Enter
        AcceptButton = Nothing
    End Sub

End Class
End Namespace
