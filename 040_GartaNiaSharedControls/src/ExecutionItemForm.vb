' A dialog for editing the command and parameters of an external execution item. The caller sets
' ExecutionItem, WorkflowVersion and TableId before showing it, because Load reads all three. Load
' fills the text boxes from the item, and Cancel or Escape closes the dialog with Cancel.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common

Public Class ExecutionItemForm

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SetLabels()
    End Sub

    Public Property ErrorProvider As ErrorProvider
    Public Property WorkflowVersion As WorkflowVersion
    Public Property ExecutionItem As ExternalExecutionItem
    Public Property TableId As TableId

#Region "Form Methods"

    Private Sub SetLabels()
        Me.Text = label.GetLabel("@General_ProgramDetails")
        CommandLabelX.Text = label.GetLabel("@General_Command")
        ParametersLabelX.Text = label.GetLabel("@General_Parameters")
    End Sub

    Private Sub ButtonXOK_Click(sender As Object, e As EventArgs) Handles ButtonXOK.Click
        ' Copied into the item before validation because ValidateControls checks
        ' ExecutionItem.Command, not the text box.
        ExecutionItem.Command = TextBoxXCommand.Text
        ExecutionItem.Parameters = TextBoxXParameters.TaggedText

        If ValidateControls() Then
            DialogResult = DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub ButtonXCancel_Click(sender As Object, e As EventArgs) Handles ButtonXCancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

#End Region

#Region "Methods"

    Private Sub ExecutionItemForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TextBoxXCommand.Text = ExecutionItem.Command
        TextBoxXParameters.TaggedText = ExecutionItem.Parameters
        TextBoxXParameters.Initialize(TableId, WorkflowVersion.WorkflowVersionProperties)

        ' ValidateControls calls Clear and SetError on this provider, so it can run only after
        ' Load has created it.
        ErrorProvider = New ErrorProvider(Me)
    End Sub

    Private Function ValidateControls() As Boolean
        Dim proceedSave As Boolean
        proceedSave = True

        ErrorProvider.Clear()

        ' Only a null or empty command is rejected, so a command of spaces still passes and the
        ' dialog closes with OK.
        If String.IsNullOrEmpty(ExecutionItem.Command) Then
            proceedSave = False
            ErrorProvider.SetError(TextBoxXCommand, label.GetLabel("@General_CommandMustBeFilledIn"))
        End If

        Return proceedSave
    End Function

#End Region

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Dim keyEventArgs As New KeyEventArgs(keyData)

        ' Escape runs the Cancel handler and then still passes the key on to the base class.
        If keyEventArgs.KeyCode = Keys.Escape Then
            Me.ButtonXCancel_Click(Me, System.EventArgs.Empty)
        End If

        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

End Class
