''' <summary>
''' Dialog that collects the settings for migrating an existing workflow into a new one: a new name,
''' and whether to copy permissions and object types. The constructor proposes a name that CheckName
''' reports as unused. Start checks the name again and closes with DialogResult OK only when the
''' name is non-empty and free. The caller then reads WorkflowName, CopyPermissions and CopyTypes,
''' while Cancel simply closes the form.
''' </summary>
Public Class WorkflowMigrationForm

    Private Property OriginalWorkflow As Fundamentals.Model.Workflow.Workflow

    Public ReadOnly Property WorkflowName As String
        Get
            Return NameTextBoxX.Text
        End Get
    End Property

    Public ReadOnly Property CopyPermissions As Boolean
        Get
            Return CopyPermissionsCheckBoxX.Checked
        End Get
    End Property

    Public ReadOnly Property CopyTypes As Boolean
        Get
            Return CopyTypesCheckBoxX.Checked
        End Get
    End Property

    Public Sub New(workflow As Fundamentals.Model.Workflow.Workflow)
        OriginalWorkflow = workflow
        ' This call is required by the designer.
        InitializeComponent()

        ' For a workflow named "Orders", this tries "Orders(migrated)", then "Orders(migrated2)",
        ' "Orders(migrated3)" and so on, until CheckName returns False for the candidate.
        Dim newName = OriginalWorkflow.Name & "(migrated)"
        Dim index = 2
        Do While Fundamentals.Model.Workflow.Workflow.CheckName(Client.Common.MyApplication.Provider, 0, newName)
            newName = OriginalWorkflow.Name & "(migrated" & index.ToString & ")"
            index += 1
        Loop

        NameTextBoxX.Text = newName

        ApplyLabels()
    End Sub

    Private Sub ApplyLabels()
        CancelButtonX.Text = Fundamentals.Label.GetLabel("@General_Cancel")
        NameLabelX.Text = Fundamentals.Label.GetLabel("@General_Name")
        CopyTypesLabelX.Text = Fundamentals.Label.GetLabel("@WF_CopyObjectTypes")
        CopyPermissionsLabelX2.Text = Fundamentals.Label.GetLabel("@WF_CopyPermissions")
        MigrateButtonX.Text = Fundamentals.Label.GetLabel("@General_Start")
        InfoLabelX.Text = Fundamentals.Label.GetLabel("@WF_EventsNotMigrated")
        HelpButtonX.Text = Fundamentals.Label.GetLabel("@General_Help")
        Text = Fundamentals.Label.GetLabel("@WF_MigrateCaption")
    End Sub

    Private Function ValidateForm() As Boolean
        If String.IsNullOrEmpty(NameTextBoxX.Text) Then
            ErrorProvider.SetError(NameTextBoxX, Fundamentals.Label.GetLabel("@general_validaterequiredfield"))
            Return False
        End If
        ' Clearing after each passed check keeps an earlier error message from staying on the
        ' field.
        ErrorProvider.SetError(NameTextBoxX, String.Empty)

        ' The name is checked again because the user may have edited the proposed name.
        If Fundamentals.Model.Workflow.Workflow.CheckName(Client.Common.MyApplication.Provider, 0, NameTextBoxX.Text) Then
            ErrorProvider.SetError(NameTextBoxX, Fundamentals.Label.GetLabel("@workflow_namealreadyexists"))
            Return False
        End If
        ErrorProvider.SetError(NameTextBoxX, String.Empty)

        Return True
    End Function

    Private Sub CancelButtonX_Click(sender As System.Object, e As System.EventArgs) Handles CancelButtonX.Click
        Close()
    End Sub

    Private Sub MigrateButtonX_Click(sender As System.Object, e As System.EventArgs) Handles MigrateButtonX.Click
        If ValidateForm() Then
            ' On failure the form stays open with the error shown, so the caller only sees OK for
            ' a validated name.
            DialogResult = Windows.Forms.DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub HelpButtonX_Click(sender As System.Object, e As System.EventArgs) Handles HelpButtonX.Click
        Functions.GartaNiaHelp.ShowHelp("WFMigrate", Client.Common.MyApplication.Provider.CurrentUser)
    End Sub
End Class
