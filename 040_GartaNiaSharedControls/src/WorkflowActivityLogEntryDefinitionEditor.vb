' A modal dialog edits the tracking level and text of a workflow activity log entry definition.
' Callers go through the shared EditLogEntryDefinition overloads, which create the form, store the
' table, definition, version and tracking flag, and then show it. On load the dialog sets its
' captions, builds the tracking-level choices from the table, and selects the level already
' stored. Only the OK click writes the choices back into the same definition object the caller
' passed in.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Label
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.Workflow.ActivitiesV1

Public Class WorkflowActivityLogEntryDefinitionEditor

    ''' <summary>
    ''' Decides which tracking levels FillControls offers and gives the text box its table context.
    ''' </summary>
    Private TableId As TableId
    ''' <summary>
    ''' Edited in place, so the caller sees the changes through its own reference.
    ''' </summary>
    Private LogEntryDefinition As WorkflowActivityLogEntryDefinition
    Private WorkflowVersion As WorkflowVersion
    Public Property TrackingCreatedDocumentsEnabled As Boolean

    ''' <summary>
    ''' Private, so every instance comes from EditLogEntryDefinition with its fields set before Load
    ''' runs.
    ''' </summary>
    Private Sub New()

        ' Designer method
        InitializeComponent()

        ' Setzen des Applicationsymbols
        Me.Icon = Client.Common.MyApplication.GetGartaNiaIcon()

    End Sub

    ''' <summary>
    ''' Using disposes the form once ShowDialog returns its result.
    ''' </summary>
    Public Shared Function EditLogEntryDefinition(tableId As TableId, logEntryDefinition As WorkflowActivityLogEntryDefinition,
                                                  workflowVersion As WorkflowVersion, trackingCreatedDocumentsEnabled As Boolean) As DialogResult
        Using form As New WorkflowActivityLogEntryDefinitionEditor


            form.TableId = tableId
            form.LogEntryDefinition = logEntryDefinition
            form.WorkflowVersion = workflowVersion
            form.TrackingCreatedDocumentsEnabled = trackingCreatedDocumentsEnabled
            Return form.ShowDialog()
        End Using

    End Function
    ''' <summary>
    ''' Leaves TrackingCreatedDocumentsEnabled at its default of False, so DocumentRegistration is
    ''' never offered.
    ''' </summary>
    Public Shared Function EditLogEntryDefinition(tableId As TableId, logEntryDefinition As WorkflowActivityLogEntryDefinition,
                                                  workflowVersion As WorkflowVersion) As DialogResult
        Using form As New WorkflowActivityLogEntryDefinitionEditor


            form.TableId = tableId
            form.LogEntryDefinition = logEntryDefinition
            form.WorkflowVersion = workflowVersion
            Return form.ShowDialog()
        End Using

    End Function

    ''' <summary>
    ''' For example, DocumentMain with tracking enabled gives four choices: DocumentMain,
    ''' DocumentFolder, Document, DocumentRegistration.
    ''' </summary>
    Private Sub FillControls()

        Dim items As New List(Of TableIdWrapper)

        Select Case TableId
            Case TableId.DocumentMain
                items.Add(New TableIdWrapper(TableId.DocumentMain))
                items.Add(New TableIdWrapper(TableId.DocumentFolder))
                items.Add(New TableIdWrapper(TableId.Document))
            Case TableId.DocumentWorkflow
                items.Add(New TableIdWrapper(TableId.DocumentWorkflow))
                items.Add(New TableIdWrapper(TableId.ActivatableWorkflowActivity))
            Case Else
                items.Add(New TableIdWrapper(TableId))
        End Select

        ' Added last, so it is never the default first entry.
        If TrackingCreatedDocumentsEnabled Then
            items.Add(New TableIdWrapper(TableId.DocumentRegistration))
        End If

        TrackingLevelComboBox.DataSource = items
        TrackingLevelComboBox.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Gives the combo box a localized display name while keeping the raw TableId in Value.
    ''' </summary>
    Private Class TableIdWrapper

        Private ReadOnly WrappedValue As TableId
        Public Sub New(value As TableId)
            Me.WrappedValue = value
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return EnumValueToLabel.EnumValueToString(My.Application.Provider, WrappedValue)
            End Get
        End Property

        Public ReadOnly Property Value As TableId
            Get
                Return WrappedValue
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return Name
        End Function

    End Class

    Private Sub WorkflowActivityLogEntryDefinitionEditor_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.Text = GetLabel("@General_ActivityLogEntry")
        Me.TrackingLevelLabel.Text = GetLabel("@General_TrackingLevel")
        Me.TextLabel.Text = GetLabel("@Note_Text")
        Me.OkButton.Text = GetLabel("@General_OK")
        Me.ExitButton.Text = GetLabel("@General_Cancel")
        ' Initialized before TaggedText is assigned below.
        Me.TextTextBox.Initialize(TableId, WorkflowVersion.WorkflowVersionProperties)
        FillControls()

        ' If the stored level is not one of the choices, the index is -1, so the next line falls
        ' back to the first choice.
        TrackingLevelComboBox.SelectedValue = LogEntryDefinition.TrackingLevel
        If TrackingLevelComboBox.SelectedIndex < 0 Then TrackingLevelComboBox.SelectedIndex = 0
        TextTextBox.TaggedText = LogEntryDefinition.Text

        ' With only one choice, such as an unlisted table without tracking, the level cannot be
        ' changed.
        TrackingLevelComboBox.Enabled = TrackingLevelComboBox.Items.Count > 1

    End Sub

    Private Sub OkButton_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        ' Only this handler writes, so closing any other way leaves the definition untouched.
        LogEntryDefinition.TrackingLevel = CType(TrackingLevelComboBox.SelectedValue, TableId)
        LogEntryDefinition.Text = TextTextBox.TaggedText
    End Sub

End Class
