' Dialog for creating a new workflow or editing an existing one. The constructor takes a workflow,
' or creates an empty one, plus an edit flag. Load fills the base drop-down with six table types
' and copies the workflow's values into the controls; the buttons copy them back and save.
' Validation runs through the FormWithValidation hooks: errors are cleared, set by SetError (which
' marks the form invalid), and the create button is enabled only when nothing failed. Permissions
' need a stored workflow id, so a new workflow is saved before the permission list opens, and
' changing the base clears the chosen start-up form.
Imports GartaNia.SharedControls.GartaNiaLabel
Imports System.ComponentModel

Imports DevComponents.DotNetBar
Imports GartaNia.Client.UI.Controls
Imports GartaNia.Client.Common
Imports GartaNia.Client.Forms.Permission

Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model.GartaNiaObject

Namespace Workflow
''' <summary>
''' Dette forms benyttes både for å editere eksisterende workflow/arbeidsflyt, 
''' og for å opprette nye workflows.
''' Høringsklienten åpner denne.
''' </summary>
''' <remarks></remarks>
Public Class WorkflowEditField
    Inherits FormWithValidation

#Region "Classes"

    ''' <summary>
    ''' For å håndtere verdier i workflow base drop down
    ''' </summary>
    ''' <remarks></remarks>
    Private Class WorkflowBaseComboItem
        ''' <summary>
        ''' Pairs a display caption with the TableId stored on the workflow; Load binds the combo's
        ''' DisplayMember and ValueMember to these two properties by name, so renaming them breaks
        ''' the binding.
        ''' </summary>
        Public Sub New(caption As String, tableId As TableId)
            Me.Caption = caption
            Me.TableId = tableId
        End Sub
        Public Property Caption As String
        Public Property TableId As TableId

        ''' <summary>
        ''' Returns the caption so the item still shows readable text wherever it is displayed
        ''' without DisplayMember.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Me.Caption
        End Function
    End Class

#End Region
#Region "Properties"
    Public Property Workflow As GartaNia.Fundamentals.Model.Workflow.Workflow
        Get
            Return _Workflow
        End Get
        Set(value As GartaNia.Fundamentals.Model.Workflow.Workflow)
            _Workflow = value
        End Set
    End Property

    ''' <summary>
    ''' Only the Nothing case touches the text box; when a form is assigned, callers must set
    ''' StartUpFormTextBox themselves, as GetWorkflowProperties and StartUpFormButton_Click do.
    ''' </summary>
    Public Property StartUpForm As GartaNia.Fundamentals.Model.MetaForms.Form
        Get
            Return _StartUpForm
        End Get
        Set(value As GartaNia.Fundamentals.Model.MetaForms.Form)
            _StartUpForm = value
            If _StartUpForm Is Nothing Then
                StartUpFormTextBox.Text = String.Empty
            End If
        End Set
    End Property

    Public Property WorkflowBase As GartaNia.Fundamentals.Enums.TableId
        Get
            Return _WorkflowBase
        End Get
        Set(value As GartaNia.Fundamentals.Enums.TableId)
            _WorkflowBase = value
        End Set
    End Property

    ''' <summary>
    ''' Set to True by SaveWorkFlow once a save returns a positive id, and to False when the save
    ''' returns zero or less.
    ''' </summary>
    Public Property DeleteIfCancel As Boolean = False
    ''' <summary>
    ''' Reads the bound ValueMember (TableId) of the selected item, so it is meaningful only after
    ''' Load has set the DataSource.
    ''' </summary>
    Private ReadOnly Property WorkflowBaseTableId As GartaNia.Fundamentals.Enums.TableId
        Get
            Return WFBaseComboBox.SelectedValue
        End Get
    End Property
#End Region

    Private _Workflow As GartaNia.Fundamentals.Model.Workflow.Workflow
    Private _StartUpForm As GartaNia.Fundamentals.Model.MetaForms.Form
    Private _WorkflowBase As GartaNia.Fundamentals.Enums.TableId

    Private _IsEditMode As Boolean

    Public Sub New(ByVal workflow As GartaNia.Fundamentals.Model.Workflow.Workflow, Optional isEditMode As Boolean = False)

        ' Dette kallet kreves av Windows Form Designer.
        Me.InitializeComponent()
        Me.Icon = MyApplication.GetGartaNiaIcon

        ' A Nothing argument gets a freshly created workflow, so the rest of the form can always
        ' dereference Workflow.
        If Not workflow Is Nothing Then
            Me._Workflow = workflow
        Else
            Me._Workflow = GartaNia.Fundamentals.Model.Workflow.Workflow.Create(My.Application.Provider)
        End If

        Me._IsEditMode = isEditMode

        ' The handler is wired here and then called once directly, so the permissions button
        ' starts in the correct enabled state before the user types anything.
        AddHandler WFNameTextBox.TextChanged, AddressOf WFNameTextBox_TextChanged
        WFNameTextBox_TextChanged(Nothing, Nothing)
    End Sub

    Private Sub RenderLabels()

        ' Edit mode changes only the window title and the create button's caption; every other
        ' label is the same in both modes.
        If Me._IsEditMode Then
            Me.Text = Label.GetLabel("@Workflow_EditWorkflowProcess")
            Me.CreateButtonX.Text = Label.GetLabel("@General_Save")
        Else
            Me.Text = Label.GetLabel("@Workflow_CreateNewWorkflowProcess")
            Me.CreateButtonX.Text = Label.GetLabel("@general_create")
        End If

        Me.WFNameLabel.Text = Label.GetLabel("@Workflow_Name")
        Me.WFBaseLabel.Text = Label.GetLabel("@Workflow_Base")
        Me.StartUpFormLabel.Text = Label.GetLabel("@Workflow_StartUpForm")

        Me.StartUpFormButton.Text = Label.GetLabel("@general_browse")

        Me.CancelButtonX.Text = Label.GetLabel("@general_cancel")

        Me.DescriptionLabel.Text = Label.GetLabel("@General_Description")
        Me.AllowInEventManagerLabelX.Text = Label.GetLabel("@Workflow_AvailableInEventManager")
        Me.AllowManuallyLabelX.Text = Label.GetLabel("@Workflow_AvailableForManualStart")
        Me.PermissionsLabel.Text = Label.GetLabel("@General_Rights")
        Me.NoticeLabel.Text = Label.GetLabel("@Workflow_GiveYourselfPermission")
    End Sub

    ''' <summary>
    ''' The base is selected before the start-up form is loaded because changing the selection runs
    ''' WFBaseComboBox_SelectedIndexChanged, which clears StartUpForm; in the other order the loaded
    ''' form would be wiped.
    ''' </summary>
    Private Sub GetWorkflowProperties()

        Me.WFNameTextBox.Text = Me.Workflow.Name
        Me.WFBaseComboBox.SelectedValue = Me.Workflow.TableId
        ' A workflow with no start-up form gives a lookup result of Nothing, and then the text box
        ' is left as the setter cleared it.
        Me.StartUpForm = GartaNia.Fundamentals.Model.MetaForms.Form.LoadById(My.Application.Provider, Me.Workflow.StartUpFormId)
        If Not Me.StartUpForm Is Nothing Then
            Me.StartUpFormTextBox.Text = GartaNia.Fundamentals.Label.GetLabel(Me.StartUpForm.Label, My.Application.Provider)
        End If
        Me.DescriptionTextBox.Text = Me.Workflow.Description
        Me.AllowManuallyCheckBoxX.Checked = Me.Workflow.AllowToStartManually
        Me.AllowInEventManagerCheckBoxX.Checked = Me.Workflow.AllowToUseInEventManager
        Me.NewWorkflowCheckBoxX.Checked = Me.Workflow.IsNewWorkflow
        Me.ValidateAll(False)
    End Sub

    ''' <summary>
    ''' Copies the controls back onto Workflow without saving; SaveWorkFlow and CreateButton_Click
    ''' call it only after validation passed.
    ''' </summary>
    Private Sub SetWorkflowProperties()

        Me.Workflow.Name = Me.WFNameTextBox.Text
        Me.Workflow.TableId = Me.WorkflowBaseTableId
        ' FormBaseId is reset to 0 on every save from this dialog, whatever it held before.
        Me.Workflow.FormBaseId = 0
        If Not Me.StartUpForm Is Nothing Then
            Me.Workflow.StartUpFormId = Me.StartUpForm.FormId
        Else
            ' 0 is written when no start-up form is chosen, so clearing the selection also clears
            ' the stored id.
            Me.Workflow.StartUpFormId = 0
        End If
        ' An empty description box leaves the workflow's existing description unchanged rather
        ' than blanking it.
        If Not String.IsNullOrEmpty(DescriptionTextBox.Text) Then
            Me.Workflow.Description = DescriptionTextBox.Text
        End If
        Me.Workflow.AllowToUseInEventManager = AllowInEventManagerCheckBoxX.Checked
        Me.Workflow.AllowToStartManually = AllowManuallyCheckBoxX.Checked
        Me.Workflow.IsNewWorkflow = Me.NewWorkflowCheckBoxX.Checked
    End Sub

#Region "Validation"

    Protected Overrides Sub BeforeCustomValidating()
        MyBase.BeforeCustomValidating()
        ' Clearing here and again in CustomValidating means errors from an earlier pass never
        ' linger on a control that is now valid.
        Me.ErrorProvider.Clear()
    End Sub

    Protected Overrides Sub AfterCustomValidating()
        MyBase.AfterCustomValidating()
        ' IsValidated is False if any SetError call ran during this pass, so the button is
        ' disabled exactly when an error is shown.
        Me.CreateButtonX.Enabled = Me.IsValidated
    End Sub

    Protected Overrides Sub CustomValidating()

        Me.ErrorProvider.Clear()
        ' Trimming writes back to the text box, which raises TextChanged and so also refreshes the
        ' permissions button; a name of only spaces becomes empty and fails the next check.
        Me.WFNameTextBox.Text = Me.WFNameTextBox.Text.Trim()

        Me.ErrorProvider.SetIconPadding(Me.WFNameTextBox, 3)
        Me.ErrorProvider.SetIconPadding(Me.WFBaseComboBox, 3)

        If String.IsNullOrEmpty(Me.WFNameTextBox.Text) Then
            SetError(WFNameTextBox, Label.GetLabel("@Workflow_NameMustBeFilled"))
        End If
        If Me.WFBaseComboBox.SelectedItem Is Nothing Then
            SetError(WFBaseComboBox, Label.GetLabel("@Workflow_BaseTypeMustBeFilled"))
        End If
        ' CheckName returns True when the name is already taken; the workflow's own id is passed
        ' along with the name.
        If GartaNia.Fundamentals.Model.Workflow.Workflow.CheckName(My.Application.Provider, Me.Workflow.WorkflowId, WFNameTextBox.Text) Then
            SetError(WFNameTextBox, Label.GetLabel("@Workflow_NameAlreadyExists"))
        End If
    End Sub

    ''' <summary>
    ''' ved feil, da skal tilhørende bilde komme med
    ''' </summary>
    ''' <param name="control"></param>
    ''' <param name="errorText"></param>
    ''' <remarks></remarks>
    Protected Sub SetError(control As Control, errorText As String)
        ' Every reported error goes through here so the invalid state and the visible error icon
        ' are always set together.
        Me.IsValidated = False
        Me.ErrorProvider.SetError(control, errorText)
    End Sub

#End Region

    Private Sub WFNameTextBox_TextChanged(sender As Object, e As System.EventArgs)

        Dim workflowName As String = Me.WFNameTextBox.Text
        ' The permissions button needs the same conditions as validation: a non-empty name, a
        ' selected base and a name not already in use.
        If String.IsNullOrEmpty(workflowName) OrElse Me.WFBaseComboBox.SelectedItem Is Nothing OrElse
            GartaNia.Fundamentals.Model.Workflow.Workflow.CheckName(My.Application.Provider, Me.Workflow.WorkflowId, workflowName) Then
            Me.PermissionsButton.Enabled = False
        Else
            Me.PermissionsButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when validation passes, the name is still free and Save returns a positive
    ''' id; the name is checked again right before saving.
    ''' </summary>
    Private Function SaveWorkFlow() As Boolean

        Me.ValidateAll(True)
        If Me.IsValidated Then
            SetWorkflowProperties()

            ' Hvis navnet finnes fra før
            If GartaNia.Fundamentals.Model.Workflow.Workflow.CheckName(My.Application.Provider, Me.Workflow.WorkflowId, Me.WFNameTextBox.Text) Then
                Me.ErrorProvider.SetError(WFNameTextBox, GartaNia.Fundamentals.Label.GetLabel("@Workflow_NameAlreadyExists"))
                Return False
            End If

            ' Save returns the stored id, which is written back so a new workflow gets its id; a
            ' result of 0 or less counts as failure.
            Me.Workflow.WorkflowId = Me.Workflow.Save()

            If Me.Workflow.WorkflowId > 0 Then
                DeleteIfCancel = True
                Return True

            Else
                DeleteIfCancel = False
            End If
        End If

        Return False

    End Function

    Private Sub CreateButton_Click(sender As System.Object, e As System.EventArgs) Handles CreateButtonX.Click

        ' Validation runs before the warning, so the error icons are already up while the
        ' old-style warning is shown.
        Me.ValidateAll(True)

        'Hvis det er valgt å gå over til 2.0, skal ikke brukeren få advarsel
        If Not NewWorkflowCheckBoxX.Checked AndAlso MyApplication.MsgBoxCustom(Label.GetLabel("@Workflow_WarningOldCreateWorkflow"),
                                                                              "GartaNia",
                                                                              Label.GetLabel("@general_Ignore"), ,
                                                                              Label.GetLabel("@general_Cancel"), Me.Handle) = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        If Me.IsValidated Then
            SetWorkflowProperties()
            ' Setting DialogResult closes a modal dialog. In create mode the filled-in Workflow is
            ' not saved here; only edit mode saves and closes explicitly.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK

            If _IsEditMode Then
                Me.Workflow.WorkflowId = Me.Workflow.Save()
                Me.Close()
            End If
        End If
    End Sub

    Private Sub CancelButton_Click(sender As System.Object, e As System.EventArgs) Handles CancelButtonX.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Velger brukeren ny base, slettes valgt startskjemaet
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub WFBaseComboBox_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles WFBaseComboBox.SelectedIndexChanged
        ' Changing the base clears the start-up form, and the StartUpForm setter also empties its
        ' text box.
        Me.WorkflowBase = WorkflowBaseTableId
        Me.StartUpForm = Nothing
        Me.ValidateAll(False)
    End Sub

    Private Sub StartUpFormButton_Click(sender As System.Object, e As System.EventArgs) Handles StartUpFormButton.Click

        Dim formSelectionList As FormDesignSelectionList = Nothing

        ' Only forms of type StartUpForm are offered for selection.
        formSelectionList = New FormDesignSelectionList(Label.GetLabel("@Workflow_SelectFormDesignForStartUpForm", My.Application.Provider),
                                                                                                    GartaNia.Fundamentals.Model.MetaForms.Form.LoadByType(My.Application.Provider,
                                                                                                                                                          Fundamentals.Enums.Designer.FormType.StartUpForm),
                                                                                                    True)

        If Not formSelectionList Is Nothing Then
            If (formSelectionList.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                ' The chosen form replaces the current one only when the dialog returns OK;
                ' cancelling keeps the previous choice.
                Me.StartUpForm = formSelectionList.Form
                If Me.StartUpForm Is Nothing Then
                    StartUpFormTextBox.Text = String.Empty
                Else
                    StartUpFormTextBox.Text = GartaNia.Fundamentals.Label.GetLabel(Me.StartUpForm.Label, My.Application.Provider)
                End If
            End If
            ' The selection dialog is disposed whether or not a form was chosen.
            formSelectionList.Dispose()
        End If

        Me.ValidateAll(False)

    End Sub

    Private Sub WFNameTextBox_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles WFNameTextBox.Validating
        Me.ValidateAll(False)
    End Sub

    Private Sub ShowPermissions()

        ' Permissions are stored against the workflow id, so an unsaved workflow (id 0 or less)
        ' gets no permission list.
        If Me.Workflow.WorkflowId <= 0 Then
            Exit Sub
        End If

        Dim permissionListForm As New PermissionList(Me.Workflow.WorkflowId,
                                                 GartaNia.Fundamentals.Enums.NodeType.Workflow,
                                                 GartaNia.Fundamentals.Label.GetLabel(Me.Workflow.Name, My.Application.Provider),
                                                 isWriteable:=True)

        permissionListForm.ShowDialog()
        permissionListForm.Dispose()

    End Sub

    Private Sub PermissionsButton_Click(sender As System.Object, e As System.EventArgs) Handles PermissionsButton.Click
        ' A new workflow is saved first so it has an id to attach permissions to; if the save
        ' fails, the permission list is not opened.
        If Me.Workflow.IsNewObject Then
            If SaveWorkFlow() Then
                ShowPermissions()
            End If
        Else
            ShowPermissions()
        End If
    End Sub

    Private Sub WorkflowEditField_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The six bases are built in this fixed order, and binding them here replaces any items
        ' the combo held before.
        Dim workflowBaseComboItems = New GartaNiaObjectList(Of WorkflowBaseComboItem)
        Dim wfbci = New WorkflowBaseComboItem(Label.GetLabel("@general_document"), TableId.Document)
        workflowBaseComboItems.Add(wfbci)
        wfbci = New WorkflowBaseComboItem(Label.GetLabel("@general_file"), TableId.Archive)
        workflowBaseComboItems.Add(wfbci)
        wfbci = New WorkflowBaseComboItem(Label.GetLabel("@adressbook_company"), TableId.Company)
        workflowBaseComboItems.Add(wfbci)
        wfbci = New WorkflowBaseComboItem(Label.GetLabel("@general_person"), TableId.Person)
        workflowBaseComboItems.Add(wfbci)
        wfbci = New WorkflowBaseComboItem(Label.GetLabel("@general_form"), TableId.SimpleForm)
        workflowBaseComboItems.Add(wfbci)
        wfbci = New WorkflowBaseComboItem(Label.GetLabel("@Task_Task"), TableId.Task)
        workflowBaseComboItems.Add(wfbci)
        Me.WFBaseComboBox.ValueMember = "TableId"
        Me.WFBaseComboBox.DisplayMember = "Caption"
        Me.WFBaseComboBox.DataSource = workflowBaseComboItems

        Me.RenderLabels()
        Me.GetWorkflowProperties()

        Me.NewWorkflowLabelX.Text = Label.GetLabel("Workflow 2.0")

        Me.NewWorkflowLabelX.Visible = False
        Me.NewWorkflowCheckBoxX.Visible = False

        ' A workflow with id 0 has never been saved, so it is created as a 2.0 workflow by
        ' default.
        If Me.Workflow.WorkflowId = 0 Then Me.NewWorkflowCheckBoxX.Checked = True

        ' The 2.0 option is shown only when the user setting selects the new workflow version, and
        ' then only for unsaved workflows (id 0); otherwise it stays hidden with the value set
        ' above.
        If CType(Settings.AllSettings([Setting].SettingEnum.UserVariable_WorkflowVersion).Value, [Setting].DropDownValueNew).Value([Setting].TypeSetting.UserSetting) = [Setting].SettingDropDownItemNew.UserVariable_WorkflowVersion_New Then
            Me.NewWorkflowLabelX.Visible = Me.Workflow.WorkflowId = 0
            Me.NewWorkflowCheckBoxX.Visible = Me.Workflow.WorkflowId = 0
        End If

        ' The base cannot be changed in edit mode, which also keeps the stored start-up form from
        ' being cleared by a base change.
        Me.WFBaseComboBox.Enabled = Not Me._IsEditMode
    End Sub
End Class
End Namespace
