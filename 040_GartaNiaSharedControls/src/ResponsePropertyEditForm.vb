' Lets the user map one workflow property name to a response path. On load, the combo box is
' filled from WorkflowProperties, the entry matching ResponseProperty.Key is preselected, and
' Value is shown as the path. OK validates both fields, writes them back into ResponseProperty,
' and closes with DialogResult.OK. The caller must set both properties before showing the form,
' because Load reads them.
Option Compare Text

Imports System.Workflow.ComponentModel.Design
Imports System.Workflow.ComponentModel.Compiler
Imports System.Workflow.ComponentModel
Imports System.Linq
Imports GartaNia.SharedControls.UITypeEditors
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model.Workflow

Public Class ResponsePropertyEditForm

    ''' <summary>
    ''' Edited in place: Key receives the chosen workflow property name and Value receives the
    ''' mapping path.
    ''' </summary>
    Public Property ResponseProperty As UITypeEditors.ActivityDesigner.ExecuteWebRequest.Header
    Public Property WorkflowProperties As GartaNiaObjectList(Of WorkflowVersionProperty)

    Private Sub ResponsePropertyEditForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        SetValues()
        ApplyLabels()
    End Sub

    Private Sub ApplyLabels()
        OKButtonX.Text = Label.GetLabel("@General_OK")
        CancelButtonX.Text = Label.GetLabel("@General_Cancel")

        PropertyLabelX.Text = Label.GetLabel("@Workflow_Property")
        PathLabelX.Text = Label.GetLabel("@WebRequest_Mapping")

        Me.Text = Label.GetLabel("@WebRequest_PropertyMapping")
    End Sub

    Private Sub SetValues()
        'Populate comnbo box
        For Each workflowProperty In WorkflowProperties
            PropertyComboBoxEx.Items.Add(workflowProperty.Name)
        Next

        ''Disable ok button if there is no design property
        If WorkflowProperties Is Nothing OrElse WorkflowProperties.Count = 0 Then OKButtonX.Enabled = False

        ' Because of Option Compare Text, this name match ignores case, and the first match wins.
        Dim selectedWorkflowProperty = WorkflowProperties.Where(Function(x) x.Name = ResponseProperty.Key).FirstOrDefault()
        If (selectedWorkflowProperty IsNot Nothing) Then
            ' Items were added in WorkflowProperties order, so a list index equals the combo
            ' index; a match at position 2 selects the third item.
            PropertyComboBoxEx.SelectedIndex = WorkflowProperties.IndexOf(selectedWorkflowProperty)
        End If

        PathTextBoxX.Text = ResponseProperty.Value
    End Sub

    Private Sub SetProperties()
        ' SelectedItem is the name string, and it is non-null here because Validate has already
        ' required a selection.
        ResponseProperty.Key = PropertyComboBoxEx.SelectedItem.ToString()
        ResponseProperty.Value = PathTextBoxX.Text
    End Sub

    ''' <summary>
    ''' Validates user input
    ''' </summary>
    Private Function Validate() As Boolean
        ' Both fields are checked even after one fails, so every invalid field gets its error mark
        ' at once.
        Dim valid = True

        If String.IsNullOrEmpty(PathTextBoxX.Text) Then
            ErrorProvider.SetError(PathTextBoxX, Label.GetLabel("@General_mandatory"))
            valid = False
        Else
            ' An empty message clears an error icon left by an earlier failed attempt.
            ErrorProvider.SetError(PathTextBoxX, String.Empty)
        End If

        If PropertyComboBoxEx.SelectedItem Is Nothing Then
            ErrorProvider.SetError(PropertyComboBoxEx, Label.GetLabel("@General_mandatory"))
            valid = False
        Else
            ErrorProvider.SetError(PropertyComboBoxEx, String.Empty)
        End If

        Return valid
    End Function

    ''' <summary>
    ''' Handles click on OK buttton
    ''' </summary>
    Private Sub OKButtonX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButtonX.Click
        ' When validation fails, the form stays open and ResponseProperty is not touched.
        If Validate() Then
            SetProperties()

            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Handles click on CancelButtton
    ''' </summary>
    Private Sub CancelButtonX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButtonX.Click
        ' Closing here skips SetProperties, so ResponseProperty keeps its original Key and Value.
        Me.Close()
    End Sub

End Class
