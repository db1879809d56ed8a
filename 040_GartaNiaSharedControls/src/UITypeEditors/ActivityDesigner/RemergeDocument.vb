' Dialog that edits a remerge-document activity: the document action, the log entry definitions
' and the publisher to remerge as. The caller sets Data before the form loads. Load copies Data
' into the controls and validates at once. Closing with OK copies the controls back into Data, so
' a cancelled dialog leaves Data unchanged. Publisher changes trigger revalidation, and
' IsDerivedValid adds the publisher check to the base class's validation.
Imports GartaNia.Workflow.ActivitiesV1

Namespace UITypeEditors.ActivityDesigner
Public Class RemergeDocument

    Public Sub New(ByVal workflowVersion As Fundamentals.Model.Workflow.WorkflowVersion)
        MyBase.New(workflowVersion)

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If Me.DesignMode = False Then
            FillControls()
        End If
    End Sub

#Region "Data Property"

    ''' <summary>
    ''' Access the data used in the form
    ''' </summary>
    Public Property Data() As RemergeDocumentActivityData

#End Region

#Region "Form Events"

    Private Sub RemergeDocument_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        LoadFieldsFromActivity()

        ' Validating right after loading flags an invalid publisher as soon as the dialog opens,
        ' not only after the user edits it.
        ValidateAll(False)

    End Sub

    Private Sub RemergeDocument_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        ' Only an OK close writes back; any other dialog result discards the edits.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            SaveFieldsToActivity()
        End If

    End Sub

#End Region

#Region "Label Methods"

    Protected Overrides Sub FillLabels()

        MyBase.FillLabels()

        Me.Text = Fundamentals.Label.GetLabel("@Workflow_RemergeDocumentActivity")
        Me.DocumentActionLabel.Text = Fundamentals.Label.GetLabel("@General_DocumentAction")
        Me.PublisherSelector.LabelText = Fundamentals.Label.GetLabel("@Workflow_RemergeDocumentAs")
    End Sub

#End Region

#Region "Fields to form methods"

    ''' <summary>
    ''' Data must already be set when the form loads, because a Nothing Data fails on its first
    ''' member access here.
    ''' </summary>
    Private Sub LoadFieldsFromActivity()

        Me.DocumentActionComboBox.SelectedValue = Data.DocumentAction

        Me.LogEntryDefinitionsEditor.SetValues(Me.TableId, Data.ActivityLogEntries, WorkflowVersion)

        Me.PublisherSelector.SetPublisherInformation(Data.DocumentPublisher.PublisherType, Data.DocumentPublisher.PublisherIdentifier)

    End Sub

    Private Sub SaveFieldsToActivity()

        ' If no item is selected, SelectedValue is Nothing and CType turns it into the enum's zero
        ' value.
        Data.DocumentAction = CType(Me.DocumentActionComboBox.SelectedValue, RemergeDocumentActionType)

        Data.ActivityLogEntries() = Me.LogEntryDefinitionsEditor.GetValues()

        Data.DocumentPublisher = New GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.PublisherInformation(Me.PublisherSelector.PublisherType, Me.PublisherSelector.PublisherIdentifier, Nothing, Nothing)


    End Sub

    Protected Overrides Function IsDerivedValid() As Boolean

        Dim isValid As Boolean = True
        If Not Me.PublisherSelector.IsValid Then
            ' The error is attached to the selector itself, so the ErrorProvider marks that
            ' control.
            Me.ErrorProvider.SetError(Me.PublisherSelector, Fundamentals.Label.GetLabel("@General_DocumentPublisherRequired"))
            isValid = False
        End If
        Return isValid
    End Function

    ''' <summary>
    ''' Full validation runs on each publisher change, so the error mark follows the selector's
    ''' current state.
    ''' </summary>
    Private Sub FieldControls_Validating() Handles PublisherSelector.ValueChanged

        Me.ValidateAll(False)

    End Sub

#End Region

#Region "Helper Classes"

    ''' <remarks>
    ''' Mostly here to generate the same classification used for UI 
    ''' </remarks>
    Private Class ActionTypeWrapper

        Private ReadOnly WrappedValue As RemergeDocumentActionType

        Public Sub New(ByVal value As RemergeDocumentActionType)
            Me.WrappedValue = value
        End Sub

        ReadOnly Property Name() As String
            Get
                ' Name returns the localized label, so binding by Name shows the same text as
                ' ToString.
                Return Me.ToString
            End Get
        End Property

        ReadOnly Property Value() As RemergeDocumentActionType
            Get
                Return Me.WrappedValue
            End Get
        End Property

        Public Overrides Function ToString() As String
            ' The label key is the prefix plus the enum member's name, so a member named X reads
            ' the label "@RemergeAction_X".
            Return Fundamentals.Label.GetLabel("@RemergeAction_" & Me.WrappedValue.ToString)
        End Function

        Public Shared Function GenerateList() As ActionTypeWrapper()
            ' Builds one wrapper for each declared enum value, in the order Enum.GetValues returns
            ' them.
            Return [Enum].GetValues(GetType(RemergeDocumentActionType)).Cast(Of RemergeDocumentActionType)().Select(Function(t) New ActionTypeWrapper(t)).ToArray

        End Function

    End Class

#End Region

End Class
End Namespace
