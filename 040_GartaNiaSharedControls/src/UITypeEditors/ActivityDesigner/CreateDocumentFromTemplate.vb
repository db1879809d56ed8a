' Shows and edits the settings of a workflow activity that creates a document from a template,
' held in `Data`. The settings cover the template, name, description, status, folder path, draft
' or published state, location, publisher, follow-up workflow, log entries and an optional
' notification email. On load, the form first fills the status, "create as" and workflow combos,
' then copies `Data` into the controls and validates. Only after that does it set `FormLoaded`,
' which lets the workflow combo write its choice into `Data`. Many control events share one
' handler that revalidates the whole form. Closing with OK copies the remaining controls back into
' `Data`.
Imports DevComponents.DotNetBar
Imports GartaNia.Client.Common
Imports GartaNia.Client.Common.Application
Imports GartaNia.Client.Common.DNOMailingEngine
Imports GartaNia.Client.UserInterface
Imports GartaNia.CommonClasses
Imports GartaNia.CommonEnums
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.Workflow.ActivitiesV1
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.EmailTemplateGeneration

Namespace UITypeEditors.ActivityDesigner

Public Class CreateDocumentFromTemplate
    Inherits AtomicActivityPropertiesBaseForm

#Region "Fields and properties"

    ''' <summary>
    ''' Stays `False` until `Load` has finished, so `DocumentWFCombo_SelectedIndexChanged` ignores
    ''' selection changes made while the combo is filled and preselected.
    ''' </summary>
    Public FormLoaded As Boolean = False

    ''' <summary>
    ''' The setter keeps `DocumentTemplateTextBox` in step with the chosen template and shows empty
    ''' text for `Nothing`. Saving stores id 0 when no template is chosen.
    ''' </summary>
    Private Property DocumentTemplate As Document
        Set(value As Document)
            _DocumentTemplate = value
            DocumentTemplateTextBox.Text = If(value Is Nothing, "", value.Title)
        End Set
        Get
            Return _DocumentTemplate
        End Get
    End Property
    Private _DocumentTemplate As Document

    ''' <summary>
    ''' Must be assigned before the form loads; it is read on load and written on OK, and the
    ''' workflow combo also writes into it directly.
    ''' </summary>
    Public Property Data() As CreateDocumentFromTemplateActivityData

#End Region

#Region "Methods"

    Public Sub New(ByVal workflowVersion As WorkflowVersion)
        MyBase.New(workflowVersion)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        LogEntryDefinitionsEditor.TrackingCreatedDocumentsEnabled = True

        ' Add any initialization after the InitializeComponent() call.
    End Sub


    ''' <summary>
    ''' A single-space string is the first item and stands for "no workflow". Only workflows of the
    ''' Document table that are published follow it.
    ''' </summary>
    Public Sub FillDocumentWorkflowsCombo()
        Dim wfList = Fundamentals.Model.Workflow.Workflow.LoadByTableId(MyApplication.Provider, TableId.Document, True)
        DocumentWFCombo.Items.Clear()
        DocumentWFCombo.Items.Add(" ") 'Ingen workflows

        If wfList IsNot Nothing Then
            For Each wf In wfList
                If wf.IsPublished Then
                    DocumentWFCombo.Items.Add(wf) 'add only published workflows
                End If
            Next
        End If
        ' Clears any selection, so `LoadFieldsFromActivity` decides which item ends up selected.
        DocumentWFCombo.SelectedIndex = -1
    End Sub

    Private Sub CreateDocumentFromTemplate_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'send tabs visible
        SendCheckBox_CheckedChanged(Nothing, Nothing)

        DocumentNameEditor.Initialize(TableId.Document, WorkflowVersion.WorkflowVersionProperties)
        DocumentLocationSelector.ObjectToLocate = TableId.Document

        ' Both fill methods run before `LoadFieldsFromActivity` because it selects stored values
        ' in the combos they populate.
        FillControls()
        FillDocumentWorkflowsCombo()
        LoadFieldsFromActivity()

        'Sjekker gyldigheten
        ValidateAll(False)

        FormLoaded = True
    End Sub

    Private Sub LoadFieldsFromActivity()
        DocumentNameEditor.TaggedText = Data.DocumentName
        DocumentDescriptionTextBox.Text = Data.DocumentDescription

        DocumentStatusComboBox.SelectedValue = Data.DocumentStatusId
        DocumentFolderPathTextBox.Text = Data.DocumentFolderPath
        CreateDocumentAsComboBox.SelectedValue = Data.PublishCreatedDocument

        ' The loop runs from 1 to `Count` and reads `wfIt - 1`, so it covers every item. The
        ' placeholder string fails the `TypeOf` test, and the first workflow whose id matches is
        ' selected. With a stored id of 0 or no match, nothing stays selected.
        For wfIt = 1 To DocumentWFCombo.Items.Count
            If TypeOf DocumentWFCombo.Items(wfIt - 1) Is Fundamentals.Model.Workflow.Workflow Then
                Dim wf = CType(DocumentWFCombo.Items(wfIt - 1), Fundamentals.Model.Workflow.Workflow)
                If wf.WorkflowId = Data.AfterDocumentCreateWorkflowId Then
                    DocumentWFCombo.SelectedItem = wf
                    Exit For
                End If
            End If
        Next

        LogEntryDefinitionsEditor.SetValues(TableId, Data.ActivityLogEntries, WorkflowVersion)

        'get the document template
        DocumentTemplate = Document.LoadById(MyApplication.Provider, Data.DocumentTemplateId, False, False, False, False, False, False, False)

        ' The base table id is given to the selector before the stored location is restored into
        ' it.
        DocumentLocationSelector.WorkflowBaseTableId = Me.TableId
        DocumentLocationSelector.SetSelectedLocation(Data.DocumentLocation)

        ' `Data.DocumentPublisher` must be set, because its members are read without a check.
        PublisherSelector.SetPublisherInformation(Data.DocumentPublisher.PublisherType, Data.DocumentPublisher.PublisherIdentifier)

        ' The checkbox is checked exactly when an email is stored. If none is stored, the editor
        ' gets a new empty email, so it always has an object to edit. `TableId` is set before
        ' `Initialize`.
        SendNotificationCheckBox.Checked = Data.NotificationEmail IsNot Nothing
        NotificationEmailEditor.TableId = TableId.Document
        NotificationEmailEditor.Initialize(WorkflowVersion.WorkflowVersionProperties)
        NotificationEmailEditor.GartaNiaEmail = If(Data.NotificationEmail, New GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaEmail())
        NotificationEmailEditor.AttachDnoLink = Data.AddDnoLinkToNotification
        NotificationEmailEditor.AttachDnoInstanceLink = Data.AddDnoInstanceLinkToNotification
    End Sub

    Private Sub SaveFieldsToActivity()
        Data.DocumentName = DocumentNameEditor.TaggedText
        Data.DocumentTemplateId = If(DocumentTemplate Is Nothing, 0, DocumentTemplate.Id)
        Data.DocumentDescription = DocumentDescriptionTextBox.Text

        Data.DocumentStatusId = DirectCast(DocumentStatusComboBox.SelectedValue, Integer)
        Data.DocumentFolderPath = DocumentFolderPathTextBox.Text
        ' With nothing selected, the flag is saved as `False` (draft) instead of casting an empty
        ' selection.
        Data.PublishCreatedDocument = CreateDocumentAsComboBox.SelectedIndex >= 0 _
            AndAlso DirectCast(CreateDocumentAsComboBox.SelectedValue, Boolean)

        Data.ActivityLogEntries = LogEntryDefinitionsEditor.GetValues()

        Data.DocumentLocation = DocumentLocationSelector.GetSelectedLocation()
        Data.DocumentPublisher = New PublisherInformation(PublisherSelector.PublisherType, PublisherSelector.PublisherIdentifier, Nothing, Nothing)

        Data.NotificationEmail = If(SendNotificationCheckBox.Checked, NotificationEmailEditor.GartaNiaEmail, Nothing)
        Data.AddDnoLinkToNotification = SendNotificationCheckBox.Checked AndAlso NotificationEmailEditor.AttachDnoLink
        Data.AddDnoInstanceLinkToNotification = SendNotificationCheckBox.Checked AndAlso NotificationEmailEditor.AttachDnoInstanceLink
    End Sub

    ''' <summary>
    ''' Sets the form title and every caption from label keys, after the base class has set its own.
    ''' </summary>
    Protected Overrides Sub FillLabels()
        MyBase.FillLabels()
        Text = GartaNia.Fundamentals.Label.GetLabel("@Workflow_CreateDocumentFromTemplateActivity")

        DocumentNameLabel.Text = GartaNia.Fundamentals.Label.GetLabel("@General_DocumentName")
        DocumentTemplateLabel.Text = GartaNia.Fundamentals.Label.GetLabel("@General_DocumentTemplate")
        DocumentLocationLabel.Text = GartaNia.Fundamentals.Label.GetLabel("@General_DocumentLocation")
        DocumentDescriptionLabel.Text = GartaNia.Fundamentals.Label.GetLabel("@General_DocumentDescription")
        DocumentStatusLabel.Text = GartaNia.Fundamentals.Label.GetLabel("@Document_Status")
        PublisherSelector.LabelText = GartaNia.Fundamentals.Label.GetLabel("@General_DocumentLastEditor")
        DocumentFolderPathLabel.Text = GartaNia.Fundamentals.Label.GetLabel("@General_DocumentFolderPath")
        CreateDocumentAsLabel.Text = GartaNia.Fundamentals.Label.GetLabel("@General_CreateDocumentAs")
        SendEmailLabel.Text = GartaNia.Fundamentals.Label.GetLabel("@General_SendMail")
        SendNotificationCheckBox.Text = GartaNia.Fundamentals.Label.GetLabel("@General_Notification")
        SendDocumentCheckBox.Text = GartaNia.Fundamentals.Label.GetLabel("@General_Document")

        StartWorkflowLabel.Text = GartaNia.Fundamentals.Label.GetLabel("@workflow_startworkflowactivity")
    End Sub

    ''' <summary>
    ''' Override inherited method to ensure that form's fields are valid
    ''' </summary>
    ''' <returns><c>True</c> if form's fields are valid otherwise <c>false</c></returns>
    Protected Overrides Function IsDerivedValid() As Boolean
        ' Every check runs, so several errors can show at once.
        Dim isValid As Boolean = True

        'Ikke sjemaverdi?
        If DocumentTemplate Is Nothing Then
            ErrorProvider.SetError(DocumentTemplateButton, GartaNia.Fundamentals.Label.GetLabel("@General_DocumentTemplateRequired"))
            isValid = False
        End If

        'Ikke satt?
        If Not DocumentLocationSelector.ValueIsValid Then
            ErrorProvider.SetError(DocumentLocationSelectorPanel, GartaNia.Fundamentals.Label.GetLabel("@General_IncorrectDocumentLocation"))
            isValid = False
        End If

        'Ikke satt?
        If DocumentStatusComboBox.SelectedValue Is Nothing OrElse DirectCast(DocumentStatusComboBox.SelectedValue, Integer) = 0 Then
            ErrorProvider.SetError(DocumentStatusComboBox, GartaNia.Fundamentals.Label.GetLabel("@General_DocumentStatusRequired"))
            isValid = False
        End If
        ' Each email editor is validated only while its checkbox is checked. This form sets no
        ' error mark for it, and a failed check only turns `isValid` to `False`; it never turns
        ' `False` back to `True`.
        isValid = If(SendNotificationCheckBox.Checked AndAlso Not NotificationEmailEditor.IsDerivedValid(), False, isValid)
        isValid = If(SendDocumentCheckBox.Checked AndAlso Not DocumentEmailEditor.IsDerivedValid(), False, isValid)

        If Not PublisherSelector.IsValid Then
            ErrorProvider.SetError(PublisherSelector, GartaNia.Fundamentals.Label.GetLabel("@General_DocumentPublisherRequired"))
            isValid = False
        End If

        Return isValid
    End Function

    Private Sub FillControls()
        ' Limits the description typed here to 300 characters.
        DocumentDescriptionTextBox.MaxLength = 300

        'Dokumentstatuser
        Dim statuses As New GartaNiaObjectList(Of Fundamentals.Model.DocumentStatus)
        ' The entry from `Create` is placed first, ahead of the loaded statuses. Selection then
        ' starts at value 0, which `IsDerivedValid` rejects, so a real status has to be picked.
        statuses.Add(Fundamentals.Model.DocumentStatus.Create(MyApplication.Provider))
        statuses.AddRange(Fundamentals.Model.DocumentStatus.LoadAll(MyApplication.Provider))
        For Each status As Fundamentals.Model.DocumentStatus In statuses
            ' Each status text is treated as a label key and replaced by its label, changing the
            ' loaded objects that the combo then shows.
            status.Status = GartaNia.Fundamentals.Label.GetLabel(status.Status, My.Application.Provider)
        Next
        DocumentStatusComboBox.DataSource = statuses
        DocumentStatusComboBox.SelectedValue = 0

        PublisherSelector.PublisherSelectorMode = GartaNia.SharedControls.UserInterface.Controls.PublisherSelectorMode.DocumentFromTemplateCreator

        ' Two choices, draft (`False`) then published (`True`), with published selected by
        ' default.
        CreateDocumentAsComboBox.DataSource = (New CreateDocumentAsWrapper() {
                                                 New CreateDocumentAsWrapper(False),
                                                 New CreateDocumentAsWrapper(True)
                                               })
        CreateDocumentAsComboBox.SelectedValue = True
    End Sub

    ''' <summary>
    ''' The template changes only on OK with a non-`Nothing` result, and only the first item of
    ''' `form.Template` is used. Revalidation afterwards clears the missing-template error.
    ''' </summary>
    Private Sub DocumentTemplateButton_Click(sender As Object, e As System.EventArgs) Handles DocumentTemplateButton.Click
        Using form As New FileType.AddFavouriteTemplateForm
            If form.ShowDialog() = DialogResult.OK AndAlso form.Template IsNot Nothing Then
                DocumentTemplate = form.Template.Item(0)
                FieldControls_Validating()
            End If
        End Using
    End Sub

    Private Sub CreateDocumentFromTemplate_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        If DialogResult = DialogResult.OK Then
            SaveFieldsToActivity()
        End If
    End Sub

    ''' <summary>
    ''' The notification tab is shown only while its checkbox is checked.
    ''' </summary>
    Private Sub SendCheckBox_CheckedChanged(sender As Object, e As System.EventArgs) Handles SendNotificationCheckBox.CheckedChanged
        SendNotificationTabItem.Visible = SendNotificationCheckBox.Checked
    End Sub

    ''' <summary>
    ''' One handler for value, validating and data-changed events of several controls; each of them
    ''' revalidates the whole form without showing a message.
    ''' </summary>
    Private Sub FieldControls_Validating() Handles _
            PublisherSelector.ValueChanged,
            DocumentDescriptionTextBox.Validating,
            DocumentNameEditor.Validating,
            DocumentStatusComboBox.SelectedIndexChanged,
            DocumentLocationSelector.ValueChanged,
            NotificationEmailEditor.DataChanged,
            DocumentEmailEditor.DataChanged

        ValidateAll(False)
    End Sub

    Private Sub BodyTaggedTextEditor_Leave(ByVal sender As Object, _
                                           ByVal e As EventArgs) Handles NotificationEmailEditor.EditorLeave, DocumentEmailEditor.EditorLeave
        'Av en eller annen grunn aktiveres "ok"  hver gang en taggedtext-editor aktiveres.
        'Dette rettes ved å kople "ok" til type knapp "enter" i den aktive editoren. Må endres
        'til knappen "Ok" når strengen ikke er i fokus, for å hindre at andre enter-kommandoer påvirkers
        Me.AcceptButton = OkButtonX
    End Sub

    Private Sub BodyTaggedTextEditor_GotFocus(sender As Object, e As System.EventArgs) Handles DocumentEmailEditor.EditorEnter, NotificationEmailEditor.EditorEnter
        'se extensive kommentar ovenfor.
        Me.AcceptButton = Nothing
    End Sub

    ''' <summary>
    ''' Before `FormLoaded` is set, changes are ignored. Afterwards, a workflow item stores its id
    ''' and the placeholder or an empty selection stores 0.
    ''' </summary>
    Private Sub DocumentWFCombo_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles DocumentWFCombo.SelectedIndexChanged
        If Not FormLoaded Then
            Exit Sub
        End If


        If TypeOf DocumentWFCombo.SelectedItem Is Fundamentals.Model.Workflow.Workflow AndAlso Data IsNot Nothing Then
            Dim selectedWF = CType(DocumentWFCombo.SelectedItem, Fundamentals.Model.Workflow.Workflow)
            Data.AfterDocumentCreateWorkflowId = selectedWF.WorkflowId
        Else
            Data.AfterDocumentCreateWorkflowId = 0
        End If
    End Sub

#End Region

#Region "Events"
    ''' <summary>
    ''' Converts to text as its `Name`.
    ''' </summary>
    Public Class DocumentWorkflowItem
        Inherits Fundamentals.Model.Workflow.Workflow
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ''' <summary>
    ''' Wraps a `Boolean` for the "create as" combo: `Value` gives the stored flag, while `Name` and
    ''' `ToString` give the localized Published or Draft label.
    ''' </summary>
    Private Class CreateDocumentAsWrapper

        Private ReadOnly WrappedValue As Boolean
        Public Sub New(value As Boolean)
            WrappedValue = value
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return ToString()
            End Get
        End Property
        Public ReadOnly Property Value() As Boolean
            Get
                Return WrappedValue
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return If(WrappedValue, GartaNia.Fundamentals.Label.GetLabel("@DocumentStatus_Published"), GartaNia.Fundamentals.Label.GetLabel("@DocumentStatus_Draft"))
        End Function

    End Class
#End Region

End Class

End Namespace
