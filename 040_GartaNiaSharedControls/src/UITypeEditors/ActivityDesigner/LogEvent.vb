' Edits the two settings of a log-event activity, a file path and a tagged text message, and keeps
' them only in the form's controls. The FilePath and TextMessage properties read and write the
' controls directly. Validation reruns when the form loads and whenever either control raises
' Validating. The override of IsDerivedValid checks only that the message is non-empty. While the
' message editor has focus the form has no default button, and the OK button becomes the default
' again when focus leaves.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Client.UserInterface
Imports GartaNia.Fundamentals.Enums.Workflow
Imports DevComponents.DotNetBar
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Workflow.Activities.Rules
Imports GartaNia.Workflow.ActivitiesV1.Activities
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common

Namespace UITypeEditors.ActivityDesigner
Public Class LogEvent
    Inherits AtomicActivityPropertiesBaseForm


    Public Sub New(workflowVersion As Fundamentals.Model.Workflow.WorkflowVersion)
        MyBase.New(workflowVersion)
        InitializeComponent()
    End Sub

    Protected Overrides Sub FillLabels()
        MyBase.FillLabels()
        Text = Fundamentals.Label.GetLabel("@Workflow_LogEventActivity")
        FilePathLabel.Text = Fundamentals.Label.GetLabel("@General_FilePath")
        TextMessageLabel.Text = Fundamentals.Label.GetLabel("@General_TextMessage")
    End Sub

    ''' <summary>
    ''' Only the message is checked: a null or empty TaggedText puts an error on the editor and
    ''' returns False. The file path passes with any value, including empty.
    ''' </summary>
    Protected Overrides Function IsDerivedValid() As Boolean
        Dim result = True

        If String.IsNullOrEmpty(TextMessageTextEditor.TaggedText) Then
            ErrorProvider.SetError(TextMessageTextEditor, Fundamentals.Label.GetLabel("@Workflow_TextMessageEmpty"))
            result = False
        End If

        Return result
    End Function

    ''' <summary>
    ''' Hidden from the property grid, designer serialization and XML serialization. The value lives
    ''' only in the text box, so it is lost once the form is disposed unless the caller has read it.
    ''' </summary>
    <XmlIgnore()> _
   <System.ComponentModel.Browsable(False)> _
   <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property FilePath As String
        Get
            Return FilePathTextBox.Text
        End Get
        Set(value As String)
            FilePathTextBox.Text = value
        End Set
    End Property

    <XmlIgnore()> _
   <System.ComponentModel.Browsable(False)> _
   <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property TextMessage As String
        Get
            Return TextMessageTextEditor.TaggedText
        End Get
        Set(value As String)
            TextMessageTextEditor.TaggedText = value
        End Set
    End Property

    ''' <summary>
    ''' Despite its name, this handler runs on Validating of both controls, so validation is
    ''' refreshed each time focus leaves either one.
    ''' </summary>
    Private Sub TargetSiteUrlTextBox_TextChanged() Handles FilePathTextBox.Validating, TextMessageTextEditor.Validating
        ValidateAll(False)
    End Sub

    Private Sub LogEvent_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If DesignMode = False Then
            ' Skipped in the designer. The editor is initialized with the table id and the
            ' version's properties before the first validation pass.
            TextMessageTextEditor.Initialize(TableId, WorkflowVersion.WorkflowVersionProperties)

            'Validate
            ValidateAll(False)
        End If
    End Sub

    'tricky, form default button will fire form grid cell validating.
    Private Sub BodyTaggedTextEditor_Leave(sender As Object, e As EventArgs) Handles TextMessageTextEditor.Leave
        ' Leaving the editor makes OK the default button again, so Enter outside the editor
        ' confirms the form.
        AcceptButton = OkButtonX
    End Sub

    Private Sub BodyTaggedTextEditor_GotFocus(sender As Object, e As EventArgs) Handles TextMessageTextEditor.Enter
        ' Clearing the default button while the editor has focus keeps Enter inside the editor
        ' from triggering OK.
        AcceptButton = Nothing
    End Sub

End Class
End Namespace
