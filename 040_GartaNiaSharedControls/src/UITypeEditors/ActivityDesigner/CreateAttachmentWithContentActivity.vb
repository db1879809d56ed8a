' Shows and edits the settings of a workflow activity that creates an attachment with content,
' held in `Data`. On load, the three tagged-text editors and the location selector are set up for
' the Document table, and the subtype combo is filled from every stored attachment type. Then the
' values in `Data` are copied into the controls, and validation runs once. `Data` must be assigned
' before the form loads, because both loading and saving read it directly. Values go back into
' `Data` only when the form closes with OK, and `IsDerivedValid` checks the location and the
' publisher.
Imports GartaNia.Client.Common.Application
Imports GartaNia.Client.Common.DNOMailingEngine
Imports GartaNia.CommonClasses
Imports GartaNia.CommonEnums
Imports GartaNia.CommonEnums.Enums
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.SharedControls.ColumnDescription

Namespace UITypeEditors.ActivityDesigner

Public Class CreateAttachmentWithContentActivity
    Inherits AtomicActivityPropertiesBaseForm

#Region "Fields and properties"

    ''' <summary>
    ''' Edited in place: `LoadFieldsFromActivity` reads from it and `SaveFieldsToActivity` writes
    ''' into it, so after OK the caller finds the new values in the same object.
    ''' </summary>
    Public Property Data() As GartaNia.Workflow.ActivitiesV1.CreateAttachmentWithContentActivityData

#End Region

#Region "Methods"

    Public Sub New(ByVal workflowVersion As WorkflowVersion)
        MyBase.New(workflowVersion)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Set right after `InitializeComponent`, because the editor control only exists from that
        ' call on.
        LogEntryDefinitionsEditor.TrackingCreatedDocumentsEnabled = True

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub CreateAttachmentWithContentActivity_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Cancelling or closing any other way leaves `Data` unchanged, since the edits live only
        ' in the controls until this point.
        If DialogResult = DialogResult.OK Then
            'lagre verdiene
            SaveFieldsToActivity()
        End If
    End Sub


    Private Sub CreateAttachmentWithContentActivity_Load(ByVal sender As Object, _
                                                         ByVal e As EventArgs) Handles Me.Load
        ' The editors are initialized before `LoadFieldsFromActivity` assigns `TaggedText` into
        ' them.
        AttachmentNameEditor.Initialize(TableId.Document, WorkflowVersion.WorkflowVersionProperties)
        FileNameEditor.Initialize(TableId.Document, WorkflowVersion.WorkflowVersionProperties)
        AttachmentContentEditor.Initialize(TableId.Document, WorkflowVersion.WorkflowVersionProperties)
        AttachmentLocationSelector.ObjectToLocate = TableId.Document

        ' `FillControls` must run before `LoadFieldsFromActivity`: the subtype combo needs its
        ' items before `FindStringExact` can select the stored subtype.
        FillControls()
        LoadFieldsFromActivity()
        'Sjekker gyldigheten
        ValidateAll(False)

    End Sub

    ''' <summary>
    ''' Sets the form title and the captions from label keys, after the base class has set its own.
    ''' </summary>
    Protected Overrides Sub FillLabels()
        MyBase.FillLabels()
        Text = GartaNia.Fundamentals.Label.GetLabel("@Workflow_CreateAttachmentWithContentActivity")

        AttachmentNameLabel.Text = GartaNia.Fundamentals.Label.GetLabel("@General_AttachmentName")
        AttachmentContentLabel.Text = GartaNia.Fundamentals.Label.GetLabel("@General_AttachmentContent")
        AttachmentDescriptionLabel.Text = GartaNia.Fundamentals.Label.GetLabel("@General_AttachmentDescription_Txt")
        FileNameLabel.Text = GartaNia.Fundamentals.Label.GetLabel("@General_FileName")
        MimeTypeLabel.Text = GartaNia.Fundamentals.Label.GetLabel("@General_Subtype")
        AttachmentStatusLabel.Text = GartaNia.Fundamentals.Label.GetLabel("@Attachment_Status")
        PublisherSelector.LabelText = GartaNia.Fundamentals.Label.GetLabel("@General_DocumentLastEditor")
        AttachmentLocationLabel.Text = GartaNia.Fundamentals.Label.GetLabel("@General_Location")

    End Sub

    Private Sub SaveFieldsToActivity()
        Data.AttachmentName = AttachmentNameEditor.TaggedText
        Data.AttachmentContent = AttachmentContentEditor.TaggedText
        Data.AttachmentDescription = AttachmentDescriptionTextBox.Text
        Data.FileName = FileNameEditor.TaggedText
        Data.ActivityLogEntries = LogEntryDefinitionsEditor.GetValues

        ' Stores the text of the selected subtype, or Nothing when no subtype is selected.
        Data.AttachmentMimeType = MimeTypeComboBox.SelectedItem?.ToString()
        Data.AttachmentLocation = AttachmentLocationSelector.GetSelectedLocation

        ' The publisher is rebuilt from the selector's type and identifier, and the last two
        ' constructor arguments are passed as `Nothing`.
        Data.AttachmentPublisher = New GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.PublisherInformation(PublisherSelector.PublisherType, PublisherSelector.PublisherIdentifier, Nothing, Nothing)
    End Sub

    Private Sub LoadFieldsFromActivity()
        AttachmentNameEditor.TaggedText = Data.AttachmentName
        AttachmentContentEditor.TaggedText = Data.AttachmentContent
        AttachmentDescriptionTextBox.Text = Data.AttachmentDescription
        FileNameEditor.TaggedText = Data.FileName
        LogEntryDefinitionsEditor.SetValues(TableId.Document, Data.ActivityLogEntries, WorkflowVersion)

        ' `FindStringExact` returns -1 when no item has exactly this text, which leaves nothing
        ' selected. For example, a subtype that is no longer loaded shows as empty and is saved
        ' back as `Nothing`.
        MimeTypeComboBox.SelectedIndex = MimeTypeComboBox.FindStringExact(Data.AttachmentMimeType)
        AttachmentLocationSelector.SetSelectedLocation(Data.AttachmentLocation)
        ' `Data.AttachmentPublisher` must be set here, because its members are read without a
        ' check.
        PublisherSelector.SetPublisherInformation(Data.AttachmentPublisher.PublisherType, Data.AttachmentPublisher.PublisherIdentifier)
    End Sub

    Private Sub FillControls()
        AttachmentContentEditor.Multiline = True

        ' Each attachment type adds one combo item, carrying only its `MimeSubType` string, in the
        ' order `LoadAll` returns. That string is what loading matches against and what saving
        ' stores.
        Dim list = Model.Workflow.AttachmentType.LoadAll(My.Application.Provider)
        Dim myItems As New List(Of DevComponents.Editors.ComboItem)
        For Each attType As Model.Workflow.AttachmentType In list
            Dim combItem = New DevComponents.Editors.ComboItem(attType.MimeSubType)
            myItems.Add(combItem)
        Next

        MimeTypeComboBox.Items.AddRange(myItems.ToArray)

        PublisherSelector.PublisherSelectorMode = GartaNia.SharedControls.UserInterface.Controls.PublisherSelectorMode.AttachmentCreator
    End Sub

    ''' <summary>
    ''' Override inherited method to ensure that form's fields are valid
    ''' </summary>
    ''' <returns><c>True</c> if form's fields are valid otherwise <c>false</c></returns>
    Protected Overrides Function IsDerivedValid() As Boolean
        ' Both checks always run, so the location error and the publisher error can show together;
        ' the result is `False` if either fails.
        Dim isValid As Boolean = True

        'Ikke satt?
        If Not AttachmentLocationSelector.ValueIsValid Then
            ErrorProvider.SetError(AttachmentLocationSelectorPanel, Label.GetLabel("@General_IncorrectAttachmentLocation"))
            isValid = False
        End If
        If Not PublisherSelector.IsValid Then
            ErrorProvider.SetError(PublisherSelector, GartaNia.Fundamentals.Label.GetLabel("@General_DocumentPublisherRequired"))
            isValid = False
        End If

        Return isValid
    End Function

#End Region

#Region "Events"
#End Region


End Class

End Namespace
