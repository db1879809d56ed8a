' A dialog for editing the CreateDepartmentData of a workflow activity. On Load it copies Data
' into the name box, tagged description editor, location selector and log entry editor. It
' revalidates as fields change and copies the values back into Data only when closed with OK. Data
' must be assigned before the form loads, because Load reads it.
Option Compare Text

Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Workflow.ActivitiesV1

Namespace UITypeEditors.ActivityDesigner
Public Class CreateDepartmentForm
    Inherits AtomicActivityPropertiesBaseForm

    Public Sub New(workflowVersion As Fundamentals.Model.Workflow.WorkflowVersion)
        MyBase.New(workflowVersion)
        Me.InitializeComponent()
        Me.OkButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Windows7
    End Sub

#Region "Overrides"
    ''' <summary>
    ''' override this sub instead of FillLabels
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub FillLabels()
        ' Base labels are filled first, then the texts for this form's own fields.
        MyBase.FillLabels()

        Me.Text = Fundamentals.Label.GetLabel("@Function.OU_Create")
        Me.DepartmentNameLabel.Text = Fundamentals.Label.GetLabel("@General_DepartamentName")
        Me.DepartmentDescriptionLabel.Text = Fundamentals.Label.GetLabel("@General_DepartamentDescription")

    End Sub

    ''' <summary>
    ''' Override this to check if extra fields are valid. If a field is invalid you 
    ''' should set a Errprovider for this field.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function IsDerivedValid() As Boolean
        ' Starts true and each failed check clears it, so both checks always run and every invalid
        ' field gets its error marker at once.
        IsDerivedValid = True

        ' A name of only spaces, such as "   ", trims to "" and counts as missing.
        If Me.DepartmentNameTextBox.Text.Trim = "" Then
            ErrorProvider.SetError(Me.DepartmentNameTextBox, Fundamentals.Label.GetLabel("@General_ProjectNameRequired"))
            IsDerivedValid = False
        End If

        If Not Me.DepartmentLocationSelector.ValueIsValid Then
            ErrorProvider.SetError(Me.DepartmentLocationSelector, Fundamentals.Label.GetLabel("@General_IncorrectDepartmentLocation"))
            IsDerivedValid = False
        End If

    End Function

#End Region

#Region "Properties"
    Public Property Data As GartaNia.Workflow.ActivitiesV1.CreateDepartmentData
#End Region

#Region "Form Events"

    Private Sub CreateArchiveCabinetForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Skipped in the designer, since loading needs Data and the workflow version.
        If DesignMode Then Return

        ' The editor is initialized before LoadFieldsFromActivity assigns its TaggedText.
        Me.DepartmentDescriptionTextEditor.Initialize(Me.TableId, Me.WorkflowVersion.WorkflowVersionProperties)

        LoadFieldsFromActivity()
        ' Validates right after loading so errors on the stored values show immediately.
        ValidateAll(False)

    End Sub

    ''' <summary>
    ''' Bound to Validating, so validation reruns when focus leaves these fields, not on each
    ''' keystroke.
    ''' </summary>
    Private Sub TargetSiteUrlTextBox_TextChanged() Handles DepartmentNameTextBox.Validating, DepartmentDescriptionTextEditor.Validating
        ValidateAll(False)
    End Sub

    Private Sub CreateFile_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Cancel or any other result leaves Data unchanged.
        If Me.DialogResult = DialogResult.OK Then
            SaveFieldsToActivity()
        End If
    End Sub

#End Region

#Region "Field Events"

    Private Sub FieldControls_Validating() Handles DepartmentLocationSelector.ValueChanged
        ValidateAll(False)
    End Sub

#End Region

#Region "Load and Set Fields"

    Private Sub LoadFieldsFromActivity()
        Me.DepartmentNameTextBox.Text = Data.Name
        Me.DepartmentDescriptionTextEditor.TaggedText = Data.Description

        ' The table id is set before the stored location is selected.
        Me.DepartmentLocationSelector.WorkflowBaseTableId = Me.TableId
        DepartmentLocationSelector.SetSelectedLocation(Data.DepartmentLocation)

        Me.LogEntryDefinitionsEditor.SetValues(Me.TableId, Me.Data.ActivityLogEntries, Me.WorkflowVersion)
    End Sub

    Private Sub SaveFieldsToActivity()
        ' The name is saved untrimmed, although validation trims it.
        Data.Name = Me.DepartmentNameTextBox.Text
        Data.Description = Me.DepartmentDescriptionTextEditor.TaggedText

        Data.DepartmentLocation = DepartmentLocationSelector.GetSelectedLocation

        Me.Data.ActivityLogEntries = Me.LogEntryDefinitionsEditor.GetValues
    End Sub
#End Region

    Private Sub BodyTaggedTextEditor_Leave(sender As Object, e As System.EventArgs) Handles DepartmentDescriptionTextEditor.Leave
        ' Restores OK as the Enter default once focus leaves the description editor.
        Me.AcceptButton = Me.OkButtonX
    End Sub

    Private Sub BodyTaggedTextEditor_GotFocus(sender As Object, e As System.EventArgs) Handles DepartmentDescriptionTextEditor.Enter
        Me.AcceptButton = Nothing   'to avoid going out of this textbox whith enter
    End Sub

End Class
End Namespace
