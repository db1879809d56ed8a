' Dialog that asks for a workflow name. The caller assigns NewName to prefill the box through a
' localized label, and reads NewName back after an OK result. The form closes with OK only when
' the entered text is non-empty and Workflow.CheckName does not report it as taken. All captions
' are filled from localized labels when the form loads.
#Region "Imports"

Imports GartaNia.Fundamentals.Model.Workflow
#End Region

Public Class NewNameSelection

#Region "Properties"

    Public Property NewName() As String
        Get
            Return NameTextBoxTrim.Text
        End Get
        Set(ByVal value As String)
            NameTextBoxTrim.Text = Fundamentals.Label.GetLabel("@PropertyProfile_CopyOfParam", My.MyApplication.Provider, value)
        End Set
    End Property

#End Region


#Region "Create/Load/Show"


    ''' <summary>
    ''' Construction
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    Private Sub NewNameSelection_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        SelectNewNameLabelX.Text = Fundamentals.Label.GetLabel("@Workflow_SpecifyNewWorkflowName", My.MyApplication.Provider)
        Me.Text = Fundamentals.Label.GetLabel("@NewName_SelectNewName", My.MyApplication.Provider)
        OKButtonX.Text = Fundamentals.Label.GetLabel("@general_ok", My.MyApplication.Provider)
        CancelButtonX.Text = Fundamentals.Label.GetLabel("@general_cancel", My.MyApplication.Provider)
    End Sub


    Private Sub OKButtonX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButtonX.Click

        ' Empty text puts an error on the text box and returns without setting DialogResult, so
        ' the dialog stays open.
        If String.IsNullOrEmpty(NewName) Then

            NameTextBoxTrim.ErrorProvider.SetError(NameTextBoxTrim, Fundamentals.Label.GetLabel("@NewName_NameCannotBeEmpty", My.MyApplication.Provider))
            Exit Sub

        End If

        ' A True result from CheckName is treated as a name clash, and the dialog stays open.
        If Fundamentals.Model.Workflow.Workflow.CheckName(My.MyApplication.Provider, 0, NewName) Then

            NameTextBoxTrim.ErrorProvider.SetError(NameTextBoxTrim, Fundamentals.Label.GetLabel("@General_AlreadyExists", My.MyApplication.Provider))
            Exit Sub

        End If

        ' DialogResult is set before Close so that a ShowDialog caller receives OK.
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

#End Region


End Class
