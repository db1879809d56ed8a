' Edits the field list of a set-meta-form-fields workflow activity. The constructor binds the
' embedded list editor to the workflow version. Load copies the activity log and the existing
' field list from Data into the form, then runs validation. Value reads and writes the list
' through that same editor, so the editor is the only store for the fields. Data must be assigned
' before the form loads, because Load reads Data without checking it for Nothing.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Workflow.ActivitiesV1
Imports GartaNia.Workflow.ActivitiesV1.DesigneClasses
Imports GartaNia.Fundamentals.Privileges
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Rss
Namespace UITypeEditors.ActivityDesigner
Public Class SetMetaFormFields

#Region " Windows Form Designer generated code "

    Public Sub New(ByVal workflowVersion As WorkflowVersion)
        MyBase.New(workflowVersion)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' This must come after InitializeComponent, which creates SetMetaFormFieldListEditor;
        ' called earlier, the editor reference would still be Nothing.
        Me.SetMetaFormFieldListEditor.Initialize(TableId, workflowVersion.WorkflowVersionProperties, workflowVersion.Workflow.IsNewWorkflow)
    End Sub

#End Region
    Protected Overrides Sub FillLabels()
        MyBase.FillLabels()


        ' The default title is applied only when no text has been set yet, so a title already
        ' present, for example one set by the base FillLabels, is kept.
        If String.IsNullOrEmpty(Text) Then Text = GartaNia.Fundamentals.Label.GetLabel("@Workflow_SetMetaformFieldsActivity")
    End Sub

#Region " Properties "


    Public Property Value() As SetMetaFormFieldList
        Get
            Return SetMetaFormFieldListEditor.SetMetaFormFieldList(True, False)
        End Get
        Set(ByVal value As SetMetaFormFieldList)
            SetMetaFormFieldListEditor.SetMetaFormFieldList(False, False) = value
        End Set
    End Property


    Public Property Data() As SetMetaFormFieldsActivityData

#End Region

    Private Sub SetMetaFormFields_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.ActivityLogEntries = Me.Data.ActivityLogEntries

        ' Only a SetMetaFormFieldList is loaded. Any other collection type, or Nothing, leaves the
        ' editor as the constructor initialized it.
        If Data.SetFieldsCollection IsNot Nothing AndAlso TypeOf Data.SetFieldsCollection Is SetMetaFormFieldList Then
            SetMetaFormFieldListEditor.SetMetaFormFieldList(False, False) = CType(Data.SetFieldsCollection, Global.GartaNia.Workflow.ActivitiesV1.DesigneClasses.SetMetaFormFieldList)
        End If

        ' This runs last so validation sees the loaded field list and log entries.
        ValidateAll(False)
    End Sub

End Class
End Namespace
