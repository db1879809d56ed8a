' Edits a CreateFileActivityData object for a workflow activity in a dialog. On Load the form
' fills the file-type list, sets labels, prepares the tagged-text editors, copies Data into the
' controls and validates. Closing with OK copies the controls back into Data, so Data must be
' assigned before Load fires. Relative-path values live in the RelativePath control, while
' IsRelativePath is kept in a field and mirrored to its checkbox. Control changes re-run
' ValidateAll(False), and the relative-path controls are shown and wired only when the base table
' is Case or Workflow.
Option Compare Text

Imports GartaNia.Client.Common
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.Workflow.ActivitiesV1

Namespace UITypeEditors.ActivityDesigner
Public Class CreateFile
    Public Property IsRelativePath As Boolean

        Get
            Return _IsRelativePath
        End Get
        Set
            _IsRelativePath = value
            ' When the CheckedChanged handler is wired, changing Checked here runs
            ' RelativeCheckBoxX_CheckedChanged, which assigns this property again with the same
            ' value.
            RelativeCheckBoxX.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' These properties hold no state of their own; they read and write the RelativePath control,
    ''' so the values exist only as long as the control keeps them.
    ''' </summary>
    Public Property LevelsUpCount As Integer
        Get
            Return RelativePath.LevelsUpCount
        End Get
        Set
            RelativePath.LevelsUpCount = value
        End Set
    End Property

    Public Property PathItemList As PathItemList
        Get
            Return RelativePath.PathItemList
        End Get
        Set
            RelativePath.PathItemList = value
        End Set
    End Property

    Public Property RootNodeType As Integer
        Get
            Return RelativePath.RootNodeType
        End Get
        Set
            RelativePath.RootNodeType = value
        End Set
    End Property

    Public Property RootRecordId As Integer
        Get
            Return RelativePath.RootRecordId
        End Get
        Set
            RelativePath.RootRecordId = value
        End Set
    End Property

    Dim _IsRelativePath As Boolean
    Dim _Data As CreateFileActivityData

    Public Property Data() As CreateFileActivityData
        Get
            Return _Data
        End Get
        Set(ByVal value As CreateFileActivityData)
            _Data = value
        End Set
    End Property

    Public Sub New(workflowVersion As WorkflowVersion)
        MyBase.New(workflowVersion)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        OkButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010

        ' For any other table the relative-path controls stay hidden and their handlers are never
        ' attached, so toggling the checkbox in code updates nothing else.
        If {TableId.Case, TableId.Workflow}.Contains(Me.TableId) Then
            UseRelativePathLabelX.Visible = True
            RelativeCheckBoxX.Visible = True
            RelativePath.Visible = True
            AddHandler RelativeCheckBoxX.CheckedChanged, AddressOf RelativeCheckBoxX_CheckedChanged
            AddHandler RelativePath.ValueChanged, AddressOf RelativePath_ValueChanged
        End If
    End Sub

    Private Sub CreateFile_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Called directly with Nothing so the notification tab matches the checkbox before data is
        ' loaded; later Checked changes arrive through the Handles clause.
        SendCheckBox_CheckedChanged(Nothing, Nothing)

        FillControls()

        RelativePath.GoUpLabelX.Text = Label.GetLabel("@Workflow_GoUpXLevelsBeforeCreate")
        UseRelativePathLabelX.Text = Label.GetLabel("@Workflow_UseRelativePath")
        SendEmailLabel.Text = Label.GetLabel("@General_SendMail")
        SendNotificationCheckBox.Text = Label.GetLabel("@Workflow_SendNotification")

        ' The editors are initialized before LoadFieldsFromActivity assigns their TaggedText.
        FileNameTextEditor.Initialize(TableId, WorkflowVersion.WorkflowVersionProperties)
        FileDescriptionTextEditor.Initialize(TableId, WorkflowVersion.WorkflowVersionProperties)

        LoadFieldsFromActivity()
        ' Runs once the controls hold the activity's values, so errors for saved data show as soon
        ' as the form opens.
        ValidateAll(False)
    End Sub

    Private Sub RelativeCheckBoxX_CheckedChanged(sender As Object, e As EventArgs)
        ' The fixed location selector and the relative path are enabled in opposition, so only one
        ' way of choosing the location is active at a time.
        FileLocationSelector.Enabled = Not RelativeCheckBoxX.Checked
        RelativePath.Enabled = RelativeCheckBoxX.Checked
        IsRelativePath = RelativeCheckBoxX.Checked
        ValidateAll(False)
    End Sub

    Private Sub CreateFile_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Data changes only on OK; any other close leaves the activity as it was.
        If DialogResult = DialogResult.OK Then
            SaveFieldsToActivity()
        End If
    End Sub

    Private Sub SendCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles SendNotificationCheckBox.CheckedChanged
        SendNotificationTabItem.Visible = SendNotificationCheckBox.Checked
    End Sub
#Region " Field Validation "
    ''' <summary>
    ''' One parameterless handler serves all three events, since it needs neither the sender nor the
    ''' arguments.
    ''' </summary>
    Private Sub FieldControls_Validating() Handles _
        NotificationEmailEditor.DataChanged,
        FileLocationSelector.ValueChanged,
        FileTypeComboBox.SelectedIndexChanged
        ValidateAll(False)
    End Sub

    Private Sub RelativePath_ValueChanged()
        ValidateAll(False)
    End Sub
#End Region

#Region " Load/Save/Cancel "

    Private Sub LoadFieldsFromActivity()
        ' Set first, so any CheckedChanged handler runs before the remaining values are loaded.
        IsRelativePath = Data.IsRelativePath
        PathItemList = Data.PathItemList
        LevelsUpCount = Data.LevelsUpCount
        RootNodeType = Data.RootNodeType
        RootRecordId = Data.RootRecordId
        FileNameTextEditor.TaggedText = Data.FileName
        FileDescriptionTextEditor.TaggedText = Data.FileDescription


        FileTypeComboBox.SelectedValue = Data.FileTypeId
        LogEntryDefinitionsEditor.SetValues(TableId, Data.ActivityLogEntries, WorkflowVersion)

        FileLocationSelector.WorkflowBaseTableId = TableId
        FileLocationSelector.SetSelectedLocation(Data.FileLocation)

        ' A saved email decides the checkbox: Nothing leaves sending off, and the editor then gets
        ' a fresh GartaNiaEmail instead.
        SendNotificationCheckBox.Checked = Data.NotificationEmail IsNot Nothing

        NotificationEmailEditor.TableId = TableId
        NotificationEmailEditor.Initialize(WorkflowVersion.WorkflowVersionProperties)
        NotificationEmailEditor.GartaNiaEmail = If(Data.NotificationEmail, New GartaNiaEmail)
        NotificationEmailEditor.AttachDnoLink = Data.AddDnoLinkToNotification
        NotificationEmailEditor.AttachDnoInstanceLink = Data.AddDnoInstanceLinkToNotification
        ' Outside Case and Workflow, relative mode is forced off even when Data says otherwise, so
        ' the next OK saves IsRelativePath as False.
        If Not {TableId.Case, TableId.Workflow}.Contains(TableId) Then
            IsRelativePath = False
        End If
    End Sub

    Private Sub SaveFieldsToActivity()
        Data.FileName = FileNameTextEditor.TaggedText
        Data.FileDescription = FileDescriptionTextEditor.TaggedText
        Data.FileTypeId = FileTypeComboBox.SelectedValue
        Data.ActivityLogEntries = LogEntryDefinitionsEditor.GetValues
        Data.FileLocation = FileLocationSelector.GetSelectedLocation

        ' When sending is off, the email is stored as Nothing and both link flags as False,
        ' whatever the editor still holds.
        Data.NotificationEmail = If(SendNotificationCheckBox.Checked, NotificationEmailEditor.GartaNiaEmail, Nothing)
        Data.AddDnoLinkToNotification = SendNotificationCheckBox.Checked AndAlso NotificationEmailEditor.AttachDnoLink
        Data.AddDnoInstanceLinkToNotification = SendNotificationCheckBox.Checked AndAlso NotificationEmailEditor.AttachDnoInstanceLink
        Data.IsRelativePath = IsRelativePath
        Data.PathItemList = PathItemList
        Data.LevelsUpCount = LevelsUpCount
        Data.RootNodeType = RootNodeType
        Data.RootRecordId = RootRecordId
    End Sub

#End Region

#Region " Validation business logic "
    Protected Overrides Sub FillLabels()
        MyBase.FillLabels()
        Text = Label.GetLabel("@General_CreateProjectActivity")

        FileNameLabel.Text = Label.GetLabel("@File_Name")
        FileLocationLabel.Text = Label.GetLabel("@General_FileLocation")
        FileDescriptionLabel.Text = Label.GetLabel("@General_ProjectDescription")
        FileTypeLabel.Text = Label.GetLabel("@FileType_FileType")
    End Sub

    ''' <summary>
    ''' Every check runs instead of returning at the first failure, so each invalid control gets its
    ''' own error; for example, a blank name plus file type 0 sets two errors and returns False.
    ''' </summary>
    Protected Overrides Function IsDerivedValid() As Boolean
        Dim ok = True

        If FileNameTextEditor.TaggedText.Trim = "" Then
            ErrorProvider.SetError(FileNameTextEditor, Label.GetLabel("@General_ProjectNameRequired"))
            ok = False
        End If

        ' The fixed location is checked only when relative mode is off.
        If Not IsRelativePath AndAlso Not FileLocationSelector.ValueIsValid Then
            ErrorProvider.SetError(FileLocationSelectorPanel, Label.GetLabel("@General_IncorrectFileLocation"))
            ok = False
        End If

        ' Value 0 counts as no type chosen, which is the selection FillControls starts with.
        If FileTypeComboBox.SelectedValue Is Nothing OrElse FileTypeComboBox.SelectedValue = 0 Then
            ErrorProvider.SetError(FileTypeComboBox, Label.GetLabel("@General_ProjectTypeRequired"))
            ok = False
        End If

        ' Requiring a visible checkbox limits this check to Case and Workflow tables.
        If RelativeCheckBoxX.Visible AndAlso _
            RelativeCheckBoxX.Checked AndAlso _
            RelativePath.PathItemListIsEmpty Then

            ErrorProvider.SetIconAlignment(RelativePath, Windows.Forms.ErrorIconAlignment.MiddleLeft)
            ErrorProvider.SetError(RelativePath, Label.GetLabel("@General_RelativePathCannotBeEmpty"))
            ok = False
        End If

        ' The email editor's own validation matters only when a notification will be sent;
        ' otherwise ok is kept unchanged.
        ok = If(SendNotificationCheckBox.Checked AndAlso Not NotificationEmailEditor.IsDerivedValid, False, ok)

        Return ok
    End Function

    Private Sub FillControls()
        ' A FileType from Create is placed ahead of all loaded types, and the combo box then
        ' starts at value 0.
        Dim oldTypes = New GartaNiaObjectList(Of Fundamentals.Model.FileType)()
        oldTypes.Add(Fundamentals.Model.FileType.Create(MyApplication.Provider))
        oldTypes.AddRange(Fundamentals.Model.FileType.LoadAll(MyApplication.Provider))
        FileTypeComboBox.DataSource = oldTypes
        FileTypeComboBox.SelectedValue = 0
    End Sub


    Private Sub BodyTaggedTextEditor_Leave(ByVal sender As Object, ByVal e As EventArgs) _
    Handles NotificationEmailEditor.EditorLeave
        ' Leaving the email editor restores OK as the accept button, undoing the clear done on
        ' enter.
        Me.AcceptButton = OkButtonX
    End Sub

    Private Sub BodyTaggedTextEditor_GotFocus(ByVal sender As Object, ByVal e As EventArgs) _
    Handles NotificationEmailEditor.EditorEnter
        ' Clearing AcceptButton while the email editor has focus lets Enter reach the editor
        ' instead of closing the dialog with OK.
        Me.AcceptButton = Nothing
    End Sub
#End Region

End Class
End Namespace
