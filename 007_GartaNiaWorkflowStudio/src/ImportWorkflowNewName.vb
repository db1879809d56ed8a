' Prompts for a new workflow name during import, with captions fetched as localized labels on
' Load. OK stays open until the name is non-empty and not already in use, then closes with OK.
' Cancel and Cancel All close with Cancel and Abort, so the caller reads the result and NewName
' after the dialog closes.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals
Public Class ImportWorkflowNewName
    Inherits DevComponents.DotNetBar.Office2007Form
    ''' <summary>
    ''' Reads and writes the text box directly, so a caller can preset a name before showing the
    ''' dialog.
    ''' </summary>
    Public Property NewName() As String
        Get
            Return NameTextBoxTrim.Text
        End Get
        Set(ByVal value As String)
            NameTextBoxTrim.Text = value
        End Set
    End Property


    Private Sub NewNameSelection_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        NameLabelX.Text = Label.GetLabel("@Workflow_SpecifyNewWorkflowName", My.MyApplication.Provider)
        Me.Text = Label.GetLabel("@Workflow_ImportWorkflow", My.MyApplication.Provider)
        OKButtonX.Text = Label.GetLabel("@general_ok", My.MyApplication.Provider)
        CancelAllButtonX.Text = Label.GetLabel("@Workflow_CancellAll", My.MyApplication.Provider)
        CancelButtonX.Text = Label.GetLabel("@general_cancel", My.MyApplication.Provider)
    End Sub

    Private Sub OKButtonX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButtonX.Click
        ' Each failed check flags the text box and returns early, leaving the dialog open.
        If String.IsNullOrEmpty(NewName) Then
            NameTextBoxTrim.ErrorProvider.SetError(NameTextBoxTrim, Label.GetLabel("@NewName_NameCannotBeEmpty", My.MyApplication.Provider))
            Exit Sub
        End If
        ' A True result means the name already exists.
        If GartaNia.Fundamentals.Model.Workflow.Workflow.CheckName(My.MyApplication.Provider, 0, NewName) = True Then
            NameTextBoxTrim.ErrorProvider.SetError(NameTextBoxTrim, Label.GetLabel("@General_AlreadyExists", My.MyApplication.Provider))
            Exit Sub
        Else
            DialogResult = System.Windows.Forms.DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub CancelButtonX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButtonX.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub CancelAllButtonX_Click(sender As Object, e As EventArgs) Handles CancelAllButtonX.Click
        ' Abort separates this button's result from plain Cancel.
        DialogResult = System.Windows.Forms.DialogResult.Abort
        Me.Close()
    End Sub
End Class
