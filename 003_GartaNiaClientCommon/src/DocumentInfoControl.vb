' Edits the metadata of a document being filed: title, description, document type, direction,
' status, version kind (draft or published) and lock. The control keeps a Document object and its
' controls in step both ways. FillControlsFromDocumentProperties pushes document values into the
' controls, and each user edit ends in OnValueChanged, which copies control values back and raises
' ValueChanged. The selected node supplies permissions for the version buttons and the lock
' checkbox, and the selected direction supplies lock and check-in suggestions. Handlers check the
' shared EventsAllowed flag so that programmatic updates don't cascade, and the Load handler must
' create the version buttons and fill the combo boxes before they are read.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Client.ClientObjects
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Functions
Imports System.Linq
Imports GartaNia.Fundamentals.Model.Log.LogException
Imports GartaNia.Fundamentals.Model.MailList
Imports GartaNia.Fundamentals.Model.Tasks
Imports GartaNia.Fundamentals.Enums.Settings_EnumDefinition
Imports GartaNia.Fundamentals.Enums.Settings_EnumDefinition.DropDownValue
Imports GartaNia.Fundamentals.Enums.Settings_EnumDefinition.SettingEnum
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Client.ActionModel
Imports GartaNia.Client.ActionModel.Action
Imports GartaNia.Client.UserInterface.Designer.NewModelFormDesignBase
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Fundamentals.Model.ConversationV2

Public Class DocumentInfoControl

#Region "Public Events"

    ''' <summary>
    ''' Raised only after the document has been refreshed from the controls, so a subscriber reading
    ''' Document sees the current input.
    ''' </summary>
    Public Event ValueChanged()

#End Region

#Region "Private Events Computed"

    ''' <summary>
    ''' The order matters: the document is updated first and the event raised second, so listeners
    ''' never see stale values.
    ''' </summary>
    Private Sub OnValueChanged()
        FillDocumentPropertiesFromControls()
        RaiseEvent ValueChanged()
    End Sub

#End Region

#Region "Public Properties"

    Private _Document As Fundamentals.Model.Document

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property Document As Fundamentals.Model.Document
        Get
            ' The getter creates a document when none is set, so code that reads Document always
            ' gets a document and its Is Nothing checks don't skip work.
            If _Document Is Nothing Then
                _Document = Document.Create(MyApplication.Provider)
                ImportOfficeDocument.Debug_TrackInfoAboutDocument(_Document, "DocumentInfoControl (lazy creation on Get)")
            End If
            Return _Document
        End Get
        Set
            ' Setting Nothing leaves the field empty only briefly, because
            ' FillControlsFromDocumentProperties reads Document and the getter then creates a
            ' fresh document.
            _Document = Value
            ImportOfficeDocument.Debug_TrackInfoAboutDocument(_Document, "DocumentInfoControl (Set)")
            FillControlsFromDocumentProperties()
        End Set
    End Property

    ''' <summary>
    ''' Becomes True only when the edit-properties dialog returns OK; nothing in this class resets
    ''' it.
    ''' </summary>
    Friend Property PropertiesOfDocumentWasEditedAndSaved As Boolean = False

    Private _SelectedNode As Fundamentals.Model.Nodes.NodeBase
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property SelectedNode As Fundamentals.Model.Nodes.NodeBase
        Get
            Return _SelectedNode
        End Get
        Set
            ' Defaults are reapplied when the first node arrives or when neither version button is
            ' checked. Switching between two non-null nodes while one button is checked keeps the
            ' user's choice. This reads the version buttons, which exist only after
            ' CreateRadioButtons has run.
            Dim NodeChanged = (_SelectedNode Is Nothing AndAlso Value IsNot Nothing) OrElse (Not (CreatePublishedRadioButton.Checked) AndAlso Not (CreateDraftRadioButton.Checked))
            _SelectedNode = Value
            If NodeChanged Then
                SetDefaultValuesForVersionRadioButtons()
            End If
            FillControlsFromDocumentProperties()
            If _SelectedNode IsNot Nothing Then
                ' Lock permission comes from the node's checkout right and stays Nothing while no
                ' node is set, which AllowLock reads as False.
                _AllowLock = HasPermissions(_SelectedNode, (Fundamentals.Enums.Function.Document_CheckOut))
            Else
                _AllowLock = Nothing
            End If
            ' CheckButtons re-evaluates the version buttons against the new node's permissions,
            ' and only then is the lock state recomputed.
            CheckButtons()
            DefineLockCheckBoxState()
        End Set
    End Property

    Public ReadOnly Property Title As String
        Get
            Return DocumentTitleTextBox.Text.Trim
        End Get
    End Property
    Public ReadOnly Property Description As String
        Get
            Return DescriptionTextBox.Text.Trim
        End Get
    End Property
    Public ReadOnly Property DocumentTypeId As Integer
        Get
            ' SelectedValue is an Object converted implicitly, so an empty selection gives 0.
            Return DocumentTypeComboBox.SelectedValue
        End Get
    End Property


    Public ReadOnly Property Comment As String
        Get
            ' Unlike Title and Description, the comment text is returned untrimmed.
            Return CommentTextBox.Text
        End Get
    End Property

    Public ReadOnly Property SelectedDirection As Fundamentals.Model.DocumentDirection
        Get
            Return TryCast(DocumentDirectionComboBox.SelectedItem, Fundamentals.Model.DocumentDirection)
        End Get
    End Property

    Public ReadOnly Property SelectedDocumentStatus As Fundamentals.Model.DocumentStatus
        Get
            Dim selectedItem As Fundamentals.Model.DocumentStatus = Nothing
            ' Position 0 is treated as "no status": the first entry and an empty selection (-1)
            ' both return Nothing. RadioButton_CheckedChanged relies on this when it resets the
            ' index to 0 to clear an invalid status.
            If DocumentStatusComboBox.SelectedIndex > 0 Then
                selectedItem = TryCast(DocumentStatusComboBox.SelectedItem, Fundamentals.Model.DocumentStatus)
            End If
            Return selectedItem
        End Get
    End Property

    Public ReadOnly Property CreateDocumentType As CreateDocumentType
        Get
            Dim value As CreateDocumentType
            ' Publish is returned whenever draft isn't checked, including when neither button is
            ' checked; CheckButtons reports that case separately.
            If CreateDraftRadioButton.Checked Then
                value = Global.GartaNia.Fundamentals.Enums.CreateDocumentType.Draft
            Else
                value = Global.GartaNia.Fundamentals.Enums.CreateDocumentType.Publish
            End If
            Return value
        End Get
    End Property

    Public ReadOnly Property Locked As Boolean
        Get
            Dim isLocked As Boolean = False
            ' When visible, the checkbox overrides the document's own flag. For example, a
            ' document with Locked True and a visible, unchecked box gives False.
            If Document IsNot Nothing Then
                isLocked = Document.Locked
            End If
            If LockCheckbox.Visible Then
                isLocked = LockCheckbox.Checked
            End If
            Return isLocked
        End Get
    End Property

    Private ReadOnly Property CheckinVersionSuggestion As DocumentDirectionCheckinSuggestion
        Get
            Dim valueToSelect As DocumentDirectionCheckinSuggestion
            ' Position 0 is the None entry that DocumentDirection_FillCombobox inserts, so that
            ' entry and an empty list both take the else branch.
            If DocumentDirectionComboBox.SelectedIndex > 0 AndAlso DocumentDirectionComboBox.SelectedValue IsNot Nothing Then
                valueToSelect = CType(DocumentDirectionComboBox.SelectedItem, Fundamentals.Model.DocumentDirection).CheckinSuggestion
            Else
                valueToSelect = -1 'unknown
            End If
            Return valueToSelect
        End Get
    End Property


#End Region

#Region "Public Properties computed"

    Private _DocumentTypes As GartaNiaObjectList(Of Fundamentals.Model.DocumentType)
    Public ReadOnly Property DocumentTypes As GartaNiaObjectList(Of Fundamentals.Model.DocumentType)
        Get
            If _DocumentTypes Is Nothing Then
                ' Loaded once and cached for the control's lifetime. A Nothing result is replaced
                ' by an empty list so that data binding and the Count checks still work.
                _DocumentTypes = Fundamentals.Model.DocumentType.LoadAllAllowed(MyApplication.Provider, DocumentTypeAccessibility.All, True, Nothing)
                If _DocumentTypes Is Nothing Then
                    _DocumentTypes = New GartaNiaObjectList(Of Fundamentals.Model.DocumentType)
                End If
            End If
            Return _DocumentTypes
        End Get
    End Property

    Private _DefaultDocumentTypeId As Integer?
    Private ReadOnly Property DefaultDocumentTypeId As Integer
        Get
            ' The nullable field caches the lookup after the first read. A result of 0 or less
            ' makes FillDocumentTypes fall back to the first type.
            If Not _DefaultDocumentTypeId.HasValue Then
                _DefaultDocumentTypeId = CommonFunctions.DocumentType_GetDefaultDocumentTypeId
            End If

            Return _DefaultDocumentTypeId
        End Get
    End Property

    Public ReadOnly Property ShowDocumentStatus As Boolean
        Get
            ' Read from the user-level setting on every access, without caching. Only Checked and
            ' ForceChecked show the status controls.
            Dim value As SettingDropDownItemNew = CType(Settings.AllSettings(SettingEnum.ShowDocumentStatusOnDialogs).Value, DropDownValueNew).Value(TypeSetting.UserSetting)
            Return value = SettingDropDownItemNew.Checked OrElse value = SettingDropDownItemNew.ForceChecked
        End Get
    End Property

    Public ReadOnly Property ShowDocumentDirection As Boolean
        Get
            ' Also decides whether the direction handler runs and whether the lock checkbox starts
            ' out visible.
            Dim value As SettingDropDownItemNew = CType(Settings.AllSettings(SettingEnum.EnableDocumentDirections).Value, DropDownValueNew).Value(TypeSetting.UserSetting)
            Return value = SettingDropDownItemNew.Checked OrElse value = SettingDropDownItemNew.ForceChecked
        End Get
    End Property

    Private ReadOnly Property LockSuggestion As Integer
        Get
            Dim suggestion As DocumentDirectionLockSuggestion
            If DocumentDirectionComboBox.SelectedIndex > 0 AndAlso DocumentDirectionComboBox.SelectedValue IsNot Nothing Then
                ' The assignment converts implicitly from the selected item.
                Dim actionType As Fundamentals.Model.DocumentDirection = DocumentDirectionComboBox.SelectedItem
                ' The None entry always yields NoLock, whatever its own LockSuggestion holds.
                If actionType.DocumentDirection = Fundamentals.Enums.DocumentDirection.None Then
                    suggestion = DocumentDirectionLockSuggestion.NoLock
                Else
                    suggestion = actionType.LockSuggestion
                End If
            Else
                suggestion = DocumentDirectionLockSuggestion.NoLock
            End If
            Return suggestion
        End Get
    End Property

    ''' <summary>
    ''' Three states: Nothing until a node is set, then the result of the checkout permission check.
    ''' </summary>
    Private _AllowLock As Boolean? = Nothing

    Private ReadOnly Property AllowLock As Boolean
        Get
            ' AndAlso short-circuits, so Nothing is read as False without unwrapping the nullable.
            Return _AllowLock IsNot Nothing AndAlso _AllowLock
        End Get
    End Property

    ''' <summary>
    ''' Guards every handler against changes made by code. The methods that mute it restore it to
    ''' True rather than to its previous value, except FillControlsFromDocumentProperties, so a
    ''' nested call ends any outer muting.
    ''' </summary>
    Private Property EventsAllowed As Boolean = True

#End Region

#Region "Constructor"

    Public Sub New()
        InitializeComponent()
        ' Padding is set for the three controls that CheckButtons marks with errors.
        ErrorProvider.Icon = My.Resources.ErrorProvider_ico_16x16
        ErrorProvider.SetIconPadding(DocumentTypeComboBox, 2)
        ErrorProvider.SetIconPadding(DocumentDirectionComboBox, 2)
        ErrorProvider.SetIconPadding(EditPropertiesButton, 2)
    End Sub

#End Region

#Region "Events"

    Private Sub DocumentInfoControl_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Skipped in the designer and before a settings provider exists, because the fill steps
        ' query settings and the server.
        If Not (Me.DesignMode) AndAlso Settings.SharedProvider IsNot Nothing Then
            ' The order matters. The buttons are created before anything reads them, and
            ' directions are bound before the document's direction index is applied. Types are
            ' bound before the status list, which reads the selected type. Lock and version
            ' defaults follow the applied direction, and the status list comes last because it
            ' depends on the draft button.
            EventsAllowed = False
            Try
                CreateRadioButtons()
                SetLabels()
                DefineVisibilityOfControls()
                DocumentDirection_FillCombobox()
                FillDocumentTypes()
                FillControlsFromDocumentProperties()
                DefineLockCheckBoxState()
                SetDefaultValuesForVersionRadioButtons()
                DocumentStatus_FillCombobox()
                DocumentTitleTextBox.Focus()
            Finally
                EventsAllowed = True
            End Try
        End If
    End Sub

    Private Sub SetLabels()
        If Not (Me.DesignMode) AndAlso Settings.SharedProvider IsNot Nothing Then
            ' The control's caption is cleared. Every visible text comes from label keys, which
            ' replace the placeholder texts given in CreateRadioButtons.
            Me.Text = String.Empty
            DocumentTitleLabel.Text = GartaNia.Client.Label.GetLabel("@general_title")
            EditPropertiesButton.Tooltip = GartaNia.Client.Label.GetLabel("@General_EditItemProperties")
            DocumentTypeLabel.Text = GartaNia.Client.Label.GetLabel("@property_category")
            CommentTextBox.WatermarkText = GartaNia.Client.Label.GetLabel("@general_comment")
            DocumentStatusLabel.Text = GartaNia.Client.Label.GetLabel("@general_status")
            DescriptionLabel.Text = GartaNia.Client.Label.GetLabel("@General_Description")
            CreateDraftRadioButton.Text = GartaNia.Client.Label.GetLabel("@document_createasdraft")
            CreatePublishedRadioButton.Text = GartaNia.Client.Label.GetLabel("@document_createaspublishedversion")
            DocumentDirectionLabel.Text = GartaNia.Client.Label.GetLabel("@general_type")
            LockCheckbox.Text = GartaNia.Client.Label.GetLabel("@ImportEmail_LockDocument")
        End If
    End Sub

    Private Sub DocumentTypeComboBox_SelectedValueChanged(sender As Object, e As EventArgs) Handles DocumentTypeComboBox.SelectedValueChanged
        If EventsAllowed Then
            ' An empty selection converts to 0.
            Dim id As Integer = CInt(DocumentTypeComboBox.SelectedValue)
            Me.Document.DocumentTypeId = id
            ' The status list depends on the chosen type, so it is rebuilt here.
            Me.DocumentStatus_FillCombobox()
            If Document.DocumentType IsNot Nothing Then
                If ShowDocumentDirection Then
                    ' The type's default direction is applied as a list position, the same
                    ' position-to-enum mapping the direction handler uses. While events are
                    ' allowed this also runs the direction handler.
                    DocumentDirectionComboBox.SelectedIndex = CInt(Document.DocumentType.DefaultDocumentDirection)
                End If
            End If
            ' Validation runs before the change is published, so error marks are current when
            ' listeners react.
            CheckButtons()
            OnValueChanged()
        End If
    End Sub

    Private Sub DocumentDirectionComboBox_SelectedValueChanged(sender As Object, e As EventArgs) Handles DocumentDirectionComboBox.SelectedValueChanged
        ' The direction is ignored until the type list is bound, so binding the direction list
        ' during Load can't write into the document before types exist.
        If EventsAllowed AndAlso DocumentTypeComboBox.Items IsNot Nothing AndAlso DocumentTypeComboBox.Items.Count <> 0 AndAlso
            Not (DocumentDirectionComboBox.SelectedItem Is Nothing) AndAlso ShowDocumentDirection Then
            ' List position is cast to the enum. Position 0, the inserted None entry, becomes
            ' DocumentDirection.None.
            Me.Document.DocumentDirection = CType(DocumentDirectionComboBox.SelectedIndex, Fundamentals.Enums.DocumentDirection)
            ' Lock and version defaults follow the new direction's suggestions.
            ' SetDefaultValuesForVersionRadioButtons sets EventsAllowed back to True when it ends.
            DefineLockCheckBoxState()
            SetDefaultValuesForVersionRadioButtons()
            CheckButtons()
            OnValueChanged()
        End If
    End Sub

    ''' <summary>
    ''' Handles both text boxes. Only Description is written here; the title reaches the document
    ''' through OnValueChanged, which copies all control values.
    ''' </summary>
    Private Sub DocumentTitleTextBox_TextChanged(sender As Object, e As EventArgs) Handles DocumentTitleTextBox.TextChanged, DescriptionTextBox.TextChanged
        If EventsAllowed Then
            Me.Document.Description = DescriptionTextBox.Text.Trim
            CheckButtons()
            OnValueChanged()
        End If
    End Sub

    Private Sub EditPropertiesButton_Click(sender As Object, e As EventArgs) Handles EditPropertiesButton.Click
        ' This is only an output argument for Document_Edit, and its value isn't used.
        Dim dummy As Action.ActionType = Nothing
        ' Current input is pushed into the document first, so the dialog opens on what the user
        ' typed.
        FillDocumentPropertiesFromControls()
        ' The dialog edits a copy, so cancelling leaves Me.Document unchanged.
        Dim documentToEdit As Fundamentals.Model.Document = CopyDocumentToEdit(Me.Document)
        If documentToEdit IsNot Nothing Then
            Dim dlgresult = CommonDocumentAction.Document_Edit(documentToEdit, Me.ParentForm, 0, True, False, Nothing, True, False, dummy, OpenFormMode.ModifyDefaultControl, True, False, Nothing, False)
            ' Validation is refreshed whatever the dialog result.
            CheckButtons()
            If dlgresult = Windows.Forms.DialogResult.OK Then
                PropertiesOfDocumentWasEditedAndSaved = True
                documentToEdit.SuppressSettingDefaultValues = True
                ' Edited properties are copied back into the control's document. The controls are
                ' refilled and OnValueChanged then writes the control values back over the
                ' document.
                Gartania.AsposeFunctions.DocumentHelper.CopyDocumentProperties(documentToEdit, Me.Document, Nothing, True, True, True, False)
                FillControlsFromDocumentProperties()
                OnValueChanged()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Builds a separate document for editing. General properties are merged by the helper, a few
    ''' fields are assigned explicitly, and mail list parts and conversation items are cloned item
    ''' by item into new lists, so edits to the copy's lists don't reach the source. Nothing in
    ''' gives Nothing out.
    ''' </summary>
    Public Function CopyDocumentToEdit(sourceDocument As Fundamentals.Model.Document) As Fundamentals.Model.Document
        If sourceDocument Is Nothing Then Return Nothing
        Dim documentToEdit As Fundamentals.Model.Document = Document.Create(MyApplication.Provider)
        Gartania.AsposeFunctions.DocumentHelper.MergeAllDocumentProperties(sourceDocument, documentToEdit, Nothing)
        documentToEdit.DocumentTypeId = sourceDocument.DocumentTypeId
        documentToEdit.OutlookItemKind = sourceDocument.OutlookItemKind
        documentToEdit.ArchivingAction = sourceDocument.ArchivingAction
        documentToEdit.Confidential = sourceDocument.Confidential
        Dim dailyMailParts As New GartaNiaObjectList(Of DocumentMailListPart)
        For Each part In sourceDocument.DailyMailParts
            dailyMailParts.Add(part.Clone)
        Next
        documentToEdit.DailyMailParts = dailyMailParts
        If sourceDocument.ConversationItems IsNot Nothing Then
            Dim newConversationItems As New GartaNiaObjectList(Of Fundamentals.Model.ConversationV2.Conversation)
            For Each conversationItem In sourceDocument.ConversationItems
                newConversationItems.Add(conversationItem.Clone)
            Next
            documentToEdit.ConversationItems = newConversationItems
        End If
        ImportOfficeDocument.Debug_TrackInfoAboutDocument(sourceDocument, "CopyDocumentToEdit -  sourceDocument")
        ' The source identifier is captured for the debug trace, so the copy can be linked to its
        ' origin.
        Dim sourceGuid As String = sourceDocument.DebugGuidAndTimeCreate
        ImportOfficeDocument.Debug_TrackInfoAboutDocument(documentToEdit, $"CopyDocumentToEdit (from {sourceGuid})")
        Return documentToEdit
    End Function

#End Region

#Region "Methods"

    ''' <summary>
    ''' Sets title and extension without raising ValueChanged. The extension goes only to the
    ''' document because no control shows it, and EventsAllowed ends as True whatever it was before.
    ''' </summary>
    Public Sub SetDocumentTitleAndExtension(title As String, [extension] As String)
        EventsAllowed = False
        Try
            If Document IsNot Nothing Then
                Document.Title = title
                ' The text box shows the title as the document stores it, not the raw argument.
                DocumentTitleTextBox.Text = Document.Title
                Document.Extension = [extension]
            End If
        Finally
            EventsAllowed = True
        End Try
    End Sub

    Private Sub FillControlsFromDocumentProperties()

        If Me.Document Is Nothing Then Return
        ' Only the text boxes are muted here. The direction and status assignments below fire their
        ' handlers unless the caller has already muted them, so the lock and version state follow
        ' the document's direction.
        Dim eventsWereAllowed As Boolean = EventsAllowed
        EventsAllowed = False
        Try
            DocumentTitleTextBox.Text = Document.Title
            DescriptionTextBox.Text = Document.Description
        Finally
            EventsAllowed = eventsWereAllowed
        End Try
        ' The document's direction number is used directly as the list position.
        If ShowDocumentDirection Then
            DocumentDirectionComboBox.SelectedIndex = Document.DocumentDirectionInt
        End If
        If ShowDocumentStatus Then
            ' The status is matched by id among the items currently loaded. With no match, the
            ' previous selection stays.
            Dim matchingStatus = DocumentStatusComboBox.Items.OfType(Of Fundamentals.Model.DocumentStatus)().FirstOrDefault(Function(s) s.DocumentStatusId = Document.Status)
            If matchingStatus IsNot Nothing Then DocumentStatusComboBox.SelectedItem = matchingStatus
        End If
    End Sub

    ''' <summary>
    ''' The handler is detached while rebinding, because resetting DataSource and assigning a
    ''' selection both raise SelectedValueChanged. The Finally reattaches it even when binding
    ''' fails.
    ''' </summary>
    Private Sub FillDocumentTypes()
        RemoveHandler DocumentTypeComboBox.SelectedValueChanged, AddressOf Me.DocumentTypeComboBox_SelectedValueChanged
        Try
            ' DataSource is cleared before the display and value members change, so they apply to
            ' the new binding.
            DocumentTypeComboBox.DataSource = Nothing
            DocumentTypeComboBox.DisplayMember = "Name"
            DocumentTypeComboBox.ValueMember = "DocumentTypeId"
            DocumentTypeComboBox.DataSource = Me.DocumentTypes
            ' For example, a default id of 0 selects the first type. A default id that isn't in
            ' the allowed list leaves SelectedValue Nothing, which the next check also turns into
            ' the first type.
            If DefaultDocumentTypeId > 0 Then
                DocumentTypeComboBox.SelectedValue = DefaultDocumentTypeId
            ElseIf Me.DocumentTypes.Count > 0 Then
                DocumentTypeComboBox.SelectedIndex = 0
            End If
            If DocumentTypeComboBox.SelectedValue Is Nothing AndAlso Me.DocumentTypes.Count > 0 Then
                DocumentTypeComboBox.SelectedIndex = 0

            End If

            ' Runs the type handler once for the selection made while it was detached. From Load
            ' it sees EventsAllowed False and does nothing, and Load's later steps fill the status
            ' and version state instead.
            DocumentTypeComboBox_SelectedValueChanged(Nothing, Nothing)
        Catch ex As Exception
            ' Errors are logged and shown, and the control stays usable with whatever was bound.
            LogFromOutlook(MyApplication.Provider, ex.ToString, False)
            MsgBox(ex.ToString, MsgBoxStyle.Critical, GartaNia.Client.Label.GetLabel("@general_gartania"))
        Finally
            AddHandler DocumentTypeComboBox.SelectedValueChanged, AddressOf Me.DocumentTypeComboBox_SelectedValueChanged
        End Try
    End Sub

    ''' <summary>
    ''' Builds a temporary document carrying the selected type and, when draft is checked, minor
    ''' version 1. The shared helper fills the status list from that type and version state.
    ''' </summary>
    Private Sub DocumentStatus_FillCombobox()
        If ShowDocumentStatus Then
            Dim selectedType As Fundamentals.Model.DocumentType
            ' SelectedIndex is -1 when no type is selected, and then no type is passed.
            If DocumentTypeComboBox.SelectedIndex <> -1 Then
                selectedType = DirectCast(Me.DocumentTypeComboBox.SelectedItem, Fundamentals.Model.DocumentType)
            Else
                selectedType = Nothing
            End If
            Dim tempDoc As Fundamentals.Model.Document = Document.Create(MyApplication.Provider)
            If selectedType IsNot Nothing Then
                tempDoc.DocumentTypeId = selectedType.DocumentTypeId
            End If
            If CreateDraftRadioButton.Checked Then tempDoc.LatestVersion.MinorVersion = 1

            CommonFunctions.DocumentStatusCombo_FillDocumentStatusInComboBox(DocumentStatusComboBox, selectedType, Nothing, tempDoc, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Directions are loaded through a cloned provider that is disposed right after loading. A None
    ''' entry is inserted at position 0, which the rest of the control treats as "no direction".
    ''' </summary>
    Private Sub DocumentDirection_FillCombobox()
        If ShowDocumentDirection Then
            Dim localProvider = MyApplication.Provider.Clone
            Dim documentDirections = Fundamentals.Model.DocumentDirection.LoadAll(localProvider)
            documentDirections.Insert(0, New Fundamentals.Model.DocumentDirection(localProvider) With {.DocumentDirection = Fundamentals.Enums.DocumentDirection.None})
            If localProvider IsNot Nothing Then
                localProvider.Dispose()
            End If
            localProvider = Nothing
            ' The members are set before DataSource, so binding uses them straight away.
            DocumentDirectionComboBox.ValueMember = "DocumentDirection"
            DocumentDirectionComboBox.DisplayMember = "DocumentDirectionString"
            DocumentDirectionComboBox.DataSource = documentDirections
        End If
    End Sub

    ''' <summary>
    ''' Copies every control value into the document. The status is written only when a real status
    ''' is selected, and parent and file ids come only from the selected node, so without a node
    ''' they keep their previous values.
    ''' </summary>
    Private Sub FillDocumentPropertiesFromControls()
        With Me.Document
            .Title = DocumentTitleTextBox.Text.Trim
            .Description = DescriptionTextBox.Text.Trim
            ' An empty type selection is stored as 0.
            .DocumentTypeId = CInt(DocumentTypeComboBox.SelectedValue)
            If SelectedDocumentStatus IsNot Nothing AndAlso ShowDocumentStatus Then
                Document.Status = SelectedDocumentStatus.DocumentStatusId
            End If
            If Me.SelectedNode IsNot Nothing Then
                .ParentId = Me.SelectedNode.Id
                ' A smart organizer parent is stored with the parent type FileFolder; every other
                ' node keeps its own type.
                If Me.SelectedNode.NodeType = NodeType.SmartOrganizer Then
                    .ParentType = NodeType.FileFolder
                Else
                    .ParentType = Me.SelectedNode.NodeType
                End If
            End If

            ' Only File and FileFolder nodes set FileId; other node types leave it as it was.
            If TypeOf Me.SelectedNode Is Fundamentals.Model.Nodes.File Then
                .FileId = DirectCast(Me.SelectedNode, Fundamentals.Model.Nodes.File).Id
            ElseIf TypeOf Me.SelectedNode Is Fundamentals.Model.Nodes.FileFolder Then
                .FileId = DirectCast(Me.SelectedNode, Fundamentals.Model.Nodes.FileFolder).FileID
            End If

            ' When the document has a file, its public access follows that file.
            If .File IsNot Nothing Then
                .PublicAccess = .File.PublicAccess
            End If

        End With
    End Sub

    ''' <summary>
    ''' These are created in code during Load rather than in the designer, and their handlers are
    ''' attached there with AddHandler.
    ''' </summary>
    Private WithEvents CreatePublishedRadioButton As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents CreateDraftRadioButton As DevComponents.DotNetBar.Controls.CheckBoxX

    ''' <summary>
    ''' Creates the draft and publish buttons as radio-style checkboxes. Draft goes in row 0 and
    ''' publish in row 1 of the version panel, both report to one handler, and their placeholder
    ''' texts are replaced by SetLabels.
    ''' </summary>
    Private Sub CreateRadioButtons()
        Me.CreatePublishedRadioButton = New DevComponents.DotNetBar.Controls.CheckBoxX
        Me.CreateDraftRadioButton = New DevComponents.DotNetBar.Controls.CheckBoxX
        VersionPanel.Controls.Add(Me.CreatePublishedRadioButton, 0, 1)
        VersionPanel.Controls.Add(Me.CreateDraftRadioButton, 0, 0)
        'CreatePublishedRadioButton
        Me.CreatePublishedRadioButton.AutoSize = True
        Me.CreatePublishedRadioButton.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CreatePublishedRadioButton.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.CreatePublishedRadioButton.Location = New System.Drawing.Point(2, 23)
        Me.CreatePublishedRadioButton.Margin = New System.Windows.Forms.Padding(2)
        Me.CreatePublishedRadioButton.Name = "CreatePublishedRadioButton"
        Me.CreatePublishedRadioButton.Size = New System.Drawing.Size(110, 17)
        Me.CreatePublishedRadioButton.TabIndex = 5
        Me.CreatePublishedRadioButton.Text = "!Create publish"
        'CreateDraftRadioButton
        Me.CreateDraftRadioButton.AutoSize = True
        Me.CreateDraftRadioButton.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CreateDraftRadioButton.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.CreateDraftRadioButton.Location = New System.Drawing.Point(2, 2)
        Me.CreateDraftRadioButton.Margin = New System.Windows.Forms.Padding(2)
        Me.CreateDraftRadioButton.Name = "CreateDraftRadioButton"
        Me.CreateDraftRadioButton.Size = New System.Drawing.Size(95, 17)
        Me.CreateDraftRadioButton.TabIndex = 4
        Me.CreateDraftRadioButton.Text = "!Create draft"
        AddHandler Me.CreateDraftRadioButton.CheckedChanged, AddressOf RadioButton_CheckedChanged
        AddHandler Me.CreatePublishedRadioButton.CheckedChanged, AddressOf RadioButton_CheckedChanged
    End Sub

    ''' <summary>
    ''' Re-applies permissions and forced suggestions without changing a valid choice. When one
    ''' button is disabled, the other is set to its permission. For example, ForcedDraft with the
    ''' draft right disables publish, checks draft and returns True. With neither right, both end
    ''' unchecked and the result is False, which fails CheckButtons.
    ''' </summary>
    Private Function CheckVersionRadioButtons() As Boolean
        EventsAllowed = False
        Dim totalyRightToDraftOrCreateMinorVersion As Boolean
        Dim totalyRightToPublish As Boolean
        Try
            CheckPermissionsForVersionsRadioButtons(totalyRightToPublish, totalyRightToDraftOrCreateMinorVersion)
            CreateDraftRadioButton.Enabled = totalyRightToDraftOrCreateMinorVersion AndAlso CheckinVersionSuggestion <> DocumentDirectionCheckinSuggestion.ForcedPublish
            CreatePublishedRadioButton.Enabled = totalyRightToPublish AndAlso CheckinVersionSuggestion <> DocumentDirectionCheckinSuggestion.ForcedDraft
            ' The comment box is enabled when the user may create either kind of version.
            CommentTextBox.Enabled = If(totalyRightToDraftOrCreateMinorVersion, True, totalyRightToPublish)
            If Not (CreateDraftRadioButton.Enabled) Then
                CreatePublishedRadioButton.Checked = totalyRightToPublish
                CreateDraftRadioButton.Checked = False
            ElseIf Not (CreatePublishedRadioButton.Enabled) Then
                CreateDraftRadioButton.Checked = totalyRightToDraftOrCreateMinorVersion
                CreatePublishedRadioButton.Checked = False
            End If
        Finally
            EventsAllowed = True
        End Try

        ' The result is read after events are re-enabled, but only the checked states matter.
        Return CreatePublishedRadioButton.Checked OrElse CreateDraftRadioButton.Checked
    End Function

    ''' <summary>
    ''' Picks the initial version button from the direction's check-in suggestion and the node's
    ''' rights. For example, RecommendedDraft with both rights checks draft only, while with just
    ''' the publish right it checks publish only.
    ''' </summary>
    Private Sub SetDefaultValuesForVersionRadioButtons()
        EventsAllowed = False
        Dim totalyRightToDraftOrCreateMinorVersion As Boolean
        Dim totalyRightToPublish As Boolean
        Try
            CheckPermissionsForVersionsRadioButtons(totalyRightToPublish, totalyRightToDraftOrCreateMinorVersion)
            CreateDraftRadioButton.Enabled = totalyRightToDraftOrCreateMinorVersion
            CreatePublishedRadioButton.Enabled = totalyRightToPublish
            ' Suggestions outside the listed cases change nothing beyond the Enabled states
            ' already set.
            Select Case CheckinVersionSuggestion
                Case DocumentDirectionCheckinSuggestion.RecommendedDraft
                    CreatePublishedRadioButton.Checked = (totalyRightToPublish AndAlso Not totalyRightToDraftOrCreateMinorVersion)
                    CreateDraftRadioButton.Checked = totalyRightToDraftOrCreateMinorVersion
                Case DocumentDirectionCheckinSuggestion.RecommendedPublish
                    CreateDraftRadioButton.Checked = (totalyRightToDraftOrCreateMinorVersion AndAlso Not totalyRightToPublish)
                    CreatePublishedRadioButton.Checked = totalyRightToPublish
                Case DocumentDirectionCheckinSuggestion.ForcedDraft
                    CreateDraftRadioButton.Checked = totalyRightToDraftOrCreateMinorVersion
                    CreatePublishedRadioButton.Enabled = False
                    CreatePublishedRadioButton.Checked = False
                Case DocumentDirectionCheckinSuggestion.ForcedPublish
                    CreatePublishedRadioButton.Checked = totalyRightToPublish
                    CreateDraftRadioButton.Enabled = False
                    CreateDraftRadioButton.Checked = False
                ' With no suggestion, publish is preferred whenever it is enabled.
                Case DocumentDirectionCheckinSuggestion.Unknown 'Unknown - do not select now
                    If CreatePublishedRadioButton.Enabled Then
                        CreatePublishedRadioButton.Checked = totalyRightToPublish
                    ElseIf CreateDraftRadioButton.Enabled Then
                        CreateDraftRadioButton.Checked = totalyRightToDraftOrCreateMinorVersion
                    End If
            End Select
        Finally
            EventsAllowed = True
        End Try
    End Sub

    ''' <summary>
    ''' Both outputs require the save right as well as their own version right, and a missing node
    ''' gives False for both.
    ''' </summary>
    Private Sub CheckPermissionsForVersionsRadioButtons(ByRef allowedToPublish As Boolean, ByRef allowedToDraft As Boolean)
        Dim allowedToAddVersion As Boolean = HasPermissions(Me.SelectedNode, Fundamentals.Enums.Function.Document_SaveDocument)
        allowedToPublish = allowedToAddVersion AndAlso HasPermissions(Me.SelectedNode, Fundamentals.Enums.Function.Document_VersionPublish)
        allowedToDraft = allowedToAddVersion AndAlso HasPermissions(Me.SelectedNode, Fundamentals.Enums.Function.Document_VersionDraft)
    End Sub

    ''' <summary>
    ''' Switching to draft clears a status that is valid only for published versions, and switching
    ''' to publish clears a draft-only status. With no status selected, the list is rebuilt for the
    ''' new version state.
    ''' </summary>
    Private Sub RadioButton_CheckedChanged(sender As Object, e As EventArgs)
        If EventsAllowed Then
            If Me.SelectedDocumentStatus IsNot Nothing Then
                If sender Is CreateDraftRadioButton Then
                    If Me.SelectedDocumentStatus.StatusOnlyOnPublished Then
                        DocumentStatusComboBox.SelectedIndex = 0
                    End If
                ElseIf sender Is CreatePublishedRadioButton Then
                    If Me.SelectedDocumentStatus.StatusOnlyOnDraft Then
                        DocumentStatusComboBox.SelectedIndex = 0
                    End If
                Else
                    Me.DocumentStatus_FillCombobox()
                End If
            Else
                Me.DocumentStatus_FillCombobox()
            End If

            OnValueChanged()
        End If
    End Sub

    ''' <summary>
    ''' The permission object is looked up by node kind. Any other node kind leaves nodePermission
    ''' as Nothing, and a missing node or missing permission object gives False.
    ''' </summary>
    Private Function HasPermissions(node As Fundamentals.Model.Nodes.NodeBase, permissionType As Fundamentals.Enums.Function) As Boolean
        Dim isPermitted As Boolean
        Dim nodePermission As ClientObjects.Permission
        If node Is Nothing Then
            isPermitted = False
        Else
            If TypeOf node Is Fundamentals.Model.Nodes.File Then
                nodePermission = CommonFunctions.FilePermission(node.Id)
            ElseIf TypeOf node Is Fundamentals.Model.Nodes.FileFolder Then
                nodePermission = CommonFunctions.FileFolderPermission(node.Id)
            ElseIf TypeOf node Is Fundamentals.Model.Nodes.Document Then
                nodePermission = CommonFunctions.DocumentPermission(node.Id)
            End If
            isPermitted = (nodePermission IsNot Nothing AndAlso nodePermission.HasPermission(permissionType))
        End If
        Return isPermitted
    End Function

    Private Sub DefineVisibilityOfControls()
        DocumentStatusComboBox.Visible = ShowDocumentStatus
        DocumentStatusLabel.Visible = ShowDocumentStatus

        DocumentDirectionComboBox.Visible = ShowDocumentDirection
        DocumentDirectionLabel.Visible = ShowDocumentDirection

        ' This is only the starting visibility; DefineLockCheckBoxState later hides or shows the
        ' box from the direction's lock suggestion.
        LockCheckbox.Visible = ShowDocumentDirection
    End Sub

    ''' <summary>
    ''' Each call resets the tick to the suggestion's default, so a user's choice is overwritten
    ''' when the direction or node changes. For example, RecommendedLock without checkout permission
    ''' shows the box checked but disabled.
    ''' </summary>
    Private Sub DefineLockCheckBoxState()
        With LockCheckbox
            Select Case LockSuggestion
                Case DocumentDirectionLockSuggestion.NoLock
                    .Visible = False
                    .Checked = False
                    .Enabled = False
                Case DocumentDirectionLockSuggestion.NotRecommendedLock
                    .Visible = True
                    .Checked = False
                    .Enabled = AllowLock
                Case DocumentDirectionLockSuggestion.RecommendedLock
                    .Visible = True
                    .Checked = True
                    .Enabled = AllowLock
                Case DocumentDirectionLockSuggestion.ForcedLock
                    .Visible = True
                    .Checked = True
                    .Enabled = False
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Runs every check even after one fails, marks each failing control and returns False if any
    ''' failed. An exception is logged and the result gathered so far is returned.
    ''' </summary>
    Public Function CheckButtons() As Boolean
        Dim result As Boolean = True
        Try
            ' Document always yields an object, so this always enables the button.
            If Me.Document IsNot Nothing Then
                EditPropertiesButton.Enabled = True
            End If
            If DocumentTypeComboBox.SelectedValue Is Nothing Then
                ErrorProvider.SetError(DocumentTypeComboBox, GartaNia.Client.Label.GetLabel("@Validation_RequiredFieldsAreNotFilledOut"))
                result = False
            Else
                ErrorProvider.SetError(DocumentTypeComboBox, "")
            End If

            ' The mark is cleared first and set again only when a mandatory direction is still at
            ' position 0, the None entry.
            ErrorProvider.SetError(DocumentDirectionComboBox, "")
            If ShowDocumentDirection AndAlso DocumentDirectionComboBox.SelectedIndex = 0 AndAlso Me.Document.DocumentType IsNot Nothing AndAlso Me.Document.DocumentType.IsDocumentDirectionMandatory Then
                ErrorProvider.SetError(DocumentDirectionComboBox, GartaNia.Client.Label.GetLabel("@General_DocumentTypeRequired"))
                result = False
            End If

            ' Besides validating, this re-applies the version button rules as a side effect.
            If Not CheckVersionRadioButtons() Then
                result = False
            End If

            If DocumentTitleTextBox.Text.Trim = "" Then
                ErrorProvider.SetError(EditPropertiesButton, GartaNia.Client.Label.GetLabel("@publicaccess_titlerequired"))
                result = False
            Else
                ErrorProvider.SetError(EditPropertiesButton, "")
            End If

            ' The edit button shows both the title error and the mandatory-field error. The
            ' mandatory message wins, and the mark is cleared only when the title is filled, so a
            ' title error isn't erased.
            CheckMandatoryFields()
            If IsEmptyMandatoryFields Then
                ErrorProvider.SetError(EditPropertiesButton, GartaNia.Client.Label.GetLabel("@Validation_RequiredFieldsAreNotFilledOut"))
                result = False
            ElseIf DocumentTitleTextBox.Text.Trim <> "" Then
                ErrorProvider.SetError(EditPropertiesButton, "")
            End If

        Catch ex As Exception
            LogFromOutlook(MyApplication.Provider, ex.ToString, True)
        End Try
        Return result
    End Function

#End Region

#Region " Mandatory Fields "

    ''' <summary>
    ''' Created on first use and reused for every later check.
    ''' </summary>
    Private _MandatoryFieldsHelper As MandatoryFieldsHelper
    Private ReadOnly Property MandatoryFieldsHelper As MandatoryFieldsHelper
        Get
            If _MandatoryFieldsHelper Is Nothing Then _MandatoryFieldsHelper = New MandatoryFieldsHelper(MyApplication.Provider)
            Return _MandatoryFieldsHelper
        End Get
    End Property


    ''' <summary>
    ''' Written by CheckMandatoryFields and read by CheckButtons right after it runs.
    ''' </summary>
    Private _IsEmptyMandatoryFields As Boolean = False
    Private Property IsEmptyMandatoryFields As Boolean
        Get
            Return _IsEmptyMandatoryFields
        End Get
        Set(value As Boolean)
            _IsEmptyMandatoryFields = value
        End Set
    End Property

    ''' <summary>
    ''' Check if mandatory fields are anyhow filled out.
    ''' </summary>
    Public Function CheckMandatoryFields() As Boolean

        ' Reset first, so a type without mandatory fields counts as complete.
        Me.IsEmptyMandatoryFields = False

        CheckAndUpdateMailList_CanEditFieldContent()

        Dim mailListDistributePermission As Boolean = CommonFunctions.MailListDistributePermission(Document.MailListId)

        ' The helper reports whether the current type has mandatory fields and fills its field
        ' lists. Only then is the document itself checked.
        If MandatoryFieldsHelper.CheckIfThereAreMandatoryFieldsAndFillLists(Document.DocumentTypeId, False, False, mailListDistributePermission) = True Then
            Me.IsEmptyMandatoryFields = Not CheckMandatoryFields(Document)
        End If

        Return Not (Me.IsEmptyMandatoryFields)

    End Function

    ''' <summary>
    ''' Refreshes the helper's view of the given document, with the mail list edit right, before
    ''' checking it.
    ''' </summary>
    Private Function CheckMandatoryFields(documentToCheck As Fundamentals.Model.Document) As Boolean
        Dim mailListDistributePermission As Boolean = CheckAndUpdateMailList_CanEditFieldContent()

        MandatoryFieldsHelper.UpdatePropertiesByDocument(documentToCheck, mailListDistributePermission)
        Return MandatoryFieldsHelper.CheckMandatoryFields(documentToCheck)

    End Function

    ''' <summary>
    ''' Stores the distribute right in the helper, which then knows whether mail list content can be
    ''' edited, and returns it for callers.
    ''' </summary>
    Private Function CheckAndUpdateMailList_CanEditFieldContent() As Boolean
        Dim mailListDistributePermission As Boolean = CommonFunctions.MailListDistributePermission(Document.MailListId)
        MandatoryFieldsHelper.MailList_CanEditFieldContent = mailListDistributePermission
        Return mailListDistributePermission
    End Function

#End Region

#Region " Tooltip for document type"

    ''' <summary>
    ''' One tooltip instance is reused for every hover.
    ''' </summary>
    Private TypeToolTip As New ToolTip()

    Private Sub DocumentTypeComboBox_MouseHover(sender As Object, e As EventArgs) Handles DocumentTypeComboBox.MouseHover
        Dim selected As Fundamentals.Model.DocumentType
        If DocumentTypeComboBox.SelectedItem IsNot Nothing Then
            selected = DirectCast(DocumentTypeComboBox.SelectedItem, Fundamentals.Model.DocumentType)
            If selected IsNot Nothing Then
                ' The tooltip appears 10 by 20 pixels below and right of the cursor and hides
                ' after 2000 milliseconds.
                Dim p As Point = DocumentTypeComboBox.PointToClient(Cursor.Position)
                TypeToolTip.Show(selected.Name, DocumentTypeComboBox, p.X + 10, p.Y + 20, 2000)
            End If
        End If
    End Sub
#End Region

End Class
