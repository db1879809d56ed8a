' Hosts a ribbon form where one workflow's editable version is designed. The constructors load the
' workflow and pick or create the version to edit; OnLoad builds the designer control around that
' version, using a field list gathered from custom fields, the table's system fields and related
' standard fields. The ribbon buttons add, edit or delete version properties and methods in both
' the version's lists and the designer, and they set the shared WorkflowHasBeenChanged flag. That
' flag drives the Save button and decides whether closing asks to save. Save writes the designer,
' then the workflow, then the version with its changed children and queued deletions; Publish
' compiles first and publishes only after success and confirmation.
Option Strict On
Imports GartaNia.Fundamentals
Imports GartaNia.Workflow.Common
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports System.Workflow.ComponentModel
Imports DevComponents.DotNetBar

Public Class DesignWorkflowForm
    Inherits Office2007RibbonForm
    Implements Client.UserInterface.General.ISilentClosable

    ''' <summary>
    ''' Set by the constructors and replaced by a fresh load after each Save, so never keep a
    ''' reference to an older instance.
    ''' </summary>
    Private _Workflow As Fundamentals.Model.Workflow.Workflow
    ''' <summary>
    ''' The version being edited. It is either the workflow's latest unpublished version or a new
    ''' one from the factory, and it is the DataSource of WorkflowVersionBindingSource.
    ''' </summary>
    Private WorkflowVersion As Fundamentals.Model.Workflow.WorkflowVersion
    ''' <summary>
    ''' Created only in ShowDesigner, which runs only when Workflow is not Nothing. Save throws when
    ''' it is Nothing, while Compile, Publish and the property and method buttons use it directly.
    ''' </summary>
    Private WithEvents Designer As DesignerControl.WorkflowDesignerControl
    ''' <summary>
    ''' Set in Publish's Finally just before closing, so OnClosing does not ask to save a version
    ''' that was just published.
    ''' </summary>
    Private Published As Boolean = False
    ''' <summary>
    ''' Methods removed in the UI, kept here until SaveWorkflowVersion deletes them from storage.
    ''' The field is created on first access through DeletedWFVersionMethods.
    ''' </summary>
    Private _DeletedWFVersionMethods As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Workflow.WorkflowVersionMethod)
    ''' <summary>
    ''' Properties removed in the UI that had already been stored (id &gt; 0). SaveWorkflowVersion
    ''' deletes them and then sets this field to Nothing.
    ''' </summary>
    Private _DeletedWFVersionProperties As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Workflow.WorkflowVersionProperty)
    Private _DeleteIfCancel As Boolean
    ''' <summary>
    ''' Becomes True only when OnClosing deletes the workflow after the user declines to save.
    ''' </summary>
    Private _IsDeleted As Boolean = False

    Private _SilentClose As Boolean
#Region "Constructor"
    ''' <summary>
    ''' Clears the custom field cache so that GetGartaNiaFields stores a freshly loaded field list.
    ''' </summary>
    Private Sub New(ByVal deleteIfCancel As Boolean)
        Me.InitializeComponent()
        Me.Icon = Client.Common.MyApplication.GetGartaNiaIcon
        Office2007StartButton.Icon = Client.Common.MyApplication.GetGartaNiaIcon
        Me.DeleteIfCancel = deleteIfCancel
        Client.UserInterface.BaseClasses.MenuLoaderForConditionGenerator.ClearCustomFieldsCache()
    End Sub

    ''' <summary>
    ''' A published latest version is never edited in place; a new version is created from the
    ''' workflow instead. A workflow with no version at all also gets a new one, flagged
    ''' WasCorrupted. An id that loads no workflow throws ArgumentOutOfRangeException before any
    ''' title or binding is set.
    ''' </summary>
    Public Sub New(ByVal workflowId As Integer, ByVal deleteIfCancel As Boolean)
        Me.New(deleteIfCancel)
        Dim wf As Model.Workflow.Workflow
        wf = Model.Workflow.Workflow.LoadById(My.MyApplication.Provider, workflowId, False)
        Me.Workflow = wf
        If Not wf Is Nothing Then
            If Not wf.LatestVersion Is Nothing Then
                If wf.LatestVersion.Published Then
                    ' Latest version already published: editing continues on a fresh version so
                    ' the published one stays unchanged.
                    Me.WorkflowVersion = DesignerControl.Factory.CreateNewVersion(My.MyApplication.Provider, wf)
                Else
                    Me.WorkflowVersion = wf.LatestVersion
                End If
            Else
                ' No version exists, so a new one is created and marked WasCorrupted.
                Me.WorkflowVersion = DesignerControl.Factory.CreateNewVersion(My.MyApplication.Provider, wf)
                Me.WorkflowVersion.WasCorrupted = True
            End If
            ' Runs for whichever version was chosen, before it is bound. Save later calls
            ' ReadFileContents on the same version object to read the designer's files back.
            DesignerControl.Factory.WriteFileContents(Me.WorkflowVersion)
        Else
            Throw New ArgumentOutOfRangeException("workflowId")
        End If
        Me.Text = Label.GetLabel("@Workflow_DesigningWorkflow", My.MyApplication.Provider, wf.Name)
        WorkflowVersionBindingSource.DataSource = Me.WorkflowVersion
        ' Shown each time the form is opened through this constructor, with the form's handle as
        ' owner.
        Client.Common.MyApplication.MsgBoxCustom(Label.GetLabel("@Workflow_WarningOldEditWorkflow"), "GartaNia", Label.GetLabel("@general_OK"), "", "", Me.Handle)
    End Sub
    ''' <summary>
    ''' _Workflow is taken from the Factory.CreateWorkflow result, not the argument itself, while
    ''' the version comes from the argument's first WorkflowVersions entry. A new version is created
    ''' only when that entry is Nothing. Unlike the id constructor, WriteFileContents is not called
    ''' here.
    ''' </summary>
    Public Sub New(ByVal workflow As Fundamentals.Model.Workflow.Workflow, ByVal deleteIfCancel As Boolean)
        Me.New(deleteIfCancel)
        Me._Workflow = DesignerControl.Factory.CreateWorkflow(My.MyApplication.Provider, workflow)
        Me.WorkflowVersion = workflow.WorkflowVersions(0)
        If Me.WorkflowVersion Is Nothing Then Me.WorkflowVersion = DesignerControl.Factory.CreateNewVersion(My.MyApplication.Provider, workflow)
        Me.Text = Label.GetLabel("@Workflow_DesigningWorkflow", My.MyApplication.Provider, workflow.Name)
        WorkflowVersionBindingSource.DataSource = Me.WorkflowVersion
    End Sub

#End Region
#Region "Properties"
    ''' <summary>
    ''' The setter is private; only the id constructor and Save replace the workflow.
    ''' </summary>
    Public Property Workflow() As Fundamentals.Model.Workflow.Workflow
        Get
            Return Me._Workflow
        End Get
        Private Set(ByVal value As Fundamentals.Model.Workflow.Workflow)
            Me._Workflow = value
        End Set
    End Property

    ''' <summary>
    ''' Created on first read, so callers never get Nothing.
    ''' </summary>
    Public ReadOnly Property DeletedWFVersionMethods() As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Workflow.WorkflowVersionMethod)
        Get
            If Me._DeletedWFVersionMethods Is Nothing Then Me._DeletedWFVersionMethods = New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Workflow.WorkflowVersionMethod)
            Return Me._DeletedWFVersionMethods
        End Get
    End Property
    ''' <summary>
    ''' Created on first read. Because SaveWorkflowVersion clears the field after deleting, the next
    ''' read starts a new empty queue.
    ''' </summary>
    Public ReadOnly Property DeletedWFVersionProperties() As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Workflow.WorkflowVersionProperty)
        Get
            If Me._DeletedWFVersionProperties Is Nothing Then Me._DeletedWFVersionProperties = New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Workflow.WorkflowVersionProperty)
            Return Me._DeletedWFVersionProperties
        End Get
    End Property
    ''' <summary>
    ''' Passed to the designer control in ShowDesigner. OnClosing uses it to decide whether a
    ''' never-saved version's workflow is deleted when the user declines to save.
    ''' </summary>
    Public Property DeleteIfCancel() As Boolean
        Get
            Return Me._DeleteIfCancel
        End Get
        Set(ByVal value As Boolean)
            Me._DeleteIfCancel = value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns Nothing when the source has no current item or it is not a method. The
    ''' setter commits any pending edit and clears the grid selection. It then moves to the value
    ''' and selects its row only if the source contains it. For example, a value at index 2 gives
    ''' Position 2 and selects row 2, which relies on grid rows following the source order. Nothing
    ''' or an absent value leaves no row selected.
    ''' </summary>
    Private Property CurrentMethod() As Fundamentals.Model.Workflow.WorkflowVersionMethod
        Get
            Return TryCast(Me.WorkflowVersionMethodBindingSource.Current, Fundamentals.Model.Workflow.WorkflowVersionMethod)
        End Get
        Set(ByVal value As Fundamentals.Model.Workflow.WorkflowVersionMethod)
            Me.WorkflowVersionMethodBindingSource.EndEdit()
            Me.MethodDataGridView.ClearSelection()
            If Not value Is Nothing Then
                If Me.WorkflowVersionMethodBindingSource.Contains(value) Then
                    Me.WorkflowVersionMethodBindingSource.Position = Me.WorkflowVersionMethodBindingSource.IndexOf(value)
                    Me.MethodDataGridView.Rows(Me.WorkflowVersionMethodBindingSource.Position).Selected = True
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same pattern as CurrentMethod, applied to the property binding source and
    ''' PropertyDataGridView.
    ''' </summary>
    Private Property CurrentProperty() As Fundamentals.Model.Workflow.WorkflowVersionProperty
        Get
            Return TryCast(Me.WorkflowVersionPropertyBindingSource.Current, Fundamentals.Model.Workflow.WorkflowVersionProperty)
        End Get
        Set(ByVal value As Fundamentals.Model.Workflow.WorkflowVersionProperty)
            Me.WorkflowVersionPropertyBindingSource.EndEdit()
            Me.PropertyDataGridView.ClearSelection()
            If Not value Is Nothing Then
                If Me.WorkflowVersionPropertyBindingSource.Contains(value) Then
                    Me.WorkflowVersionPropertyBindingSource.Position = Me.WorkflowVersionPropertyBindingSource.IndexOf(value)
                    Me.PropertyDataGridView.Rows(Me.WorkflowVersionPropertyBindingSource.Position).Selected = True
                End If
            End If
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Lets the caller learn, after the form closes, that the workflow itself was deleted.
    ''' </summary>
    Public ReadOnly Property IsDeleted() As Boolean
        Get
            Return Me._IsDeleted
        End Get
    End Property

#Region "Form Events"
    ''' <summary>
    ''' The order matters. Labels are set before the ribbon bars are laid out so their sizes fit the
    ''' new texts. The designer exists only when a workflow is loaded. The dirty flag is cleared
    ''' after all setup, and only then is the WorkflowChanged handler attached.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        SetLabels()
        RibbonBarsRecalLayout()
        DisableMethods()
        If Not Me.Workflow Is Nothing Then ShowDesigner()
        ' Mono drops the DataMember that InitializeComponent sets before the version's source has its type, so the
        ' property source listed the version itself (Current a WorkflowVersion): named again, it lists its properties,
        ' and the grid, bound again, maps its columns to a property's (Mono maps them to the type first bound).
        Me.WorkflowVersionPropertyBindingSource.DataMember = "WorkflowVersionProperties"
        Me.PropertyDataGridView.DataSource = Nothing
        Me.PropertyDataGridView.DataSource = Me.WorkflowVersionPropertyBindingSource
        ' Called after the grid is rebound, so the edit and delete buttons match the rebound
        ' source's Current.
        CheckButtons()
        ' Starts the session clean; the property setter also disables the Save button.
        WorkflowHasBeenChanged = False
        ' Designer_WorkflowChanged has no parameters; VB's relaxed delegate conversion lets it
        ' handle the event.
        AddHandler Designer.WorkflowChanged, AddressOf Designer_WorkflowChanged
        ' Returns at once when no designer was built.
        AssignDesignerEvents()
    End Sub
    ''' <summary>
    ''' Asks only when the close is not silent, nothing was just published, and the flag is set. Yes
    ''' saves, No may delete the workflow, and Cancel keeps the form open. The WorkflowChanged
    ''' handler is removed only when the close goes ahead, so a cancelled close keeps tracking
    ''' changes.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnClosing(e)
        If Not SilentClose AndAlso Not Published AndAlso WorkflowHasBeenChanged Then
            Select Case Me.MsgBox(Label.GetLabel("@General_ConfirmSaveChanges"), MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, Label.GetLabel("@Newdesigner_ConfirmClosingGartaNia"))
                Case MsgBoxResult.Yes
                    Save()
                Case MsgBoxResult.No
                    ' WorkflowVersionId 0 means the version was never stored. Combined with
                    ' DeleteIfCancel, the whole workflow is deleted by id and IsDeleted reports
                    ' it.
                    If Me.DeleteIfCancel AndAlso Me.WorkflowVersion.WorkflowVersionId = 0 Then
                        Model.Workflow.Workflow.Delete(My.MyApplication.Provider, Me.Workflow.WorkflowId)
                        Me._IsDeleted = True
                    End If
                Case MsgBoxResult.Cancel
                    e.Cancel = True
            End Select
        End If
        If Not e.Cancel Then RemoveHandler Designer.WorkflowChanged, AddressOf Designer_WorkflowChanged

    End Sub

    Private Sub EditButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditButtonItem.Click

        ' Opens the workflow's field editor; only an OK result marks the form as changed.
        Dim wef As New SharedControls.Workflow.WorkflowEditField(Me.Workflow, True)
        If wef.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            WorkflowHasBeenChanged = True
        End If

    End Sub

    Private Sub CompileButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompileButtonItem.Click
        ' Compile and Publish both stamp the version with the current workflow's id and object
        ' before running. Publish stamps again after Workflow.Save, so the version carries the id
        ' as it stands after saving.
        WorkflowVersion.WorkflowId = Workflow.WorkflowId
        WorkflowVersion.Workflow = Workflow
        Compile()
    End Sub
    Private Sub PublishButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PublishButtonItem.Click
        WorkflowVersion.WorkflowId = Workflow.WorkflowId
        WorkflowVersion.Workflow = Workflow
        Publish()
    End Sub
    Private Sub ExitButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitButtonItem.Click
        Me.Close()
    End Sub

    Private Sub SaveButtonItem_Click(sender As Object, e As EventArgs) Handles SaveButtonItem.Click
        Me.Save()
    End Sub

    ''' <summary>
    ''' Every text comes from Label.GetLabel. The button and tab overloads also copy the text into
    ''' the tooltip, and the ribbon bar overload resizes the bar to the new text.
    ''' </summary>
    Private Sub SetLabels()
        Me.CompilerOutputBar.Text = Label.GetLabel("@Workflow_CompilerOutput", My.MyApplication.Provider)

        SetLabelsToControl(Me.MainRibbonTabItem, Label.GetLabel("@License_Workflow", My.MyApplication.Provider))
        SetLabelsToControl(Me.SaveRibbonBar, Label.GetLabel("@General_Save", My.MyApplication.Provider))
        SetLabelsToControl(Me.ActionRibbonBar, Label.GetLabel("@General_Action", My.MyApplication.Provider))
        SetLabelsToControl(Me.WorkflowMethodRibbonBar, Label.GetLabel("@Workflow_Methods", My.MyApplication.Provider))
        SetLabelsToControl(Me.WorkflowPropertyRibbonBar, Label.GetLabel("@Property_Property", My.MyApplication.Provider))

        SetLabelsToControl(Me.SaveButtonItem, Label.GetLabel("@General_Save", My.MyApplication.Provider))
        SetLabelsToControl(Me.PublishButtonItem, Label.GetLabel("@General_Publish", My.MyApplication.Provider))
        SetLabelsToControl(Me.CompileButtonItem, Label.GetLabel("@Worlflow_Compile", My.MyApplication.Provider))
        SetLabelsToControl(Me.EditButtonItem, Label.GetLabel("@General_EditProperties", My.MyApplication.Provider))

        SetLabelsToControl(Me.AddPropertyButtonItem, Label.GetLabel("@Workflow_AddProperty", My.MyApplication.Provider))
        SetLabelsToControl(Me.EditPropertyButtonItem, Label.GetLabel("@Property_EditProperty", My.MyApplication.Provider))
        SetLabelsToControl(Me.DeletePropertyButtonItem, Label.GetLabel("@OfficeProfile_DeleteProperty", My.MyApplication.Provider))

        SetLabelsToControl(Me.AddMethodButtonItem, Label.GetLabel("@Workflow_AddMethod", My.MyApplication.Provider))
        SetLabelsToControl(Me.EditMethodButtonItem, Label.GetLabel("@General_EditMethod", My.MyApplication.Provider))
        SetLabelsToControl(Me.DeleteMethodButtonItem, Label.GetLabel("@General_DeleteMethod", My.MyApplication.Provider))

        WorkflowPropertyBar.Text = Label.GetLabel("@General_Properties", My.MyApplication.Provider)
        WorkflowPropertyDockContainerItem.Text = Label.GetLabel("@General_Properties", My.MyApplication.Provider)
        WorkflowMethodBar.Text = Label.GetLabel("@Workflow_Methods", My.MyApplication.Provider)
        WorkflowMethodDockContainerItem.Text = Label.GetLabel("@Workflow_Methods", My.MyApplication.Provider)

        Me.CompilerOutputBar.Text = Label.GetLabel("@General_Output", My.MyApplication.Provider)
        CompilerOutputDockContainerItem.Text = Label.GetLabel("@General_Output", My.MyApplication.Provider)

    End Sub
    ''' <summary>
    ''' Docks each ribbon bar left and recalculates its layout after SetLabels has changed its
    ''' texts.
    ''' </summary>
    Private Sub RibbonBarsRecalLayout()
        RibbonBarRecalLayout(Me.SaveRibbonBar)
        RibbonBarRecalLayout(Me.ActionRibbonBar)
        RibbonBarRecalLayout(Me.WorkflowPropertyRibbonBar)
        RibbonBarRecalLayout(Me.WorkflowMethodRibbonBar)
    End Sub
    Private Sub RibbonBarRecalLayout(ByVal ribbonBar As RibbonBar)
        ribbonBar.Dock = DockStyle.Left
        ribbonBar.RecalcLayout()
        ribbonBar.Refresh()
    End Sub
    ''' <summary>
    ''' Hides and disables both the method ribbon bar and the method dock bar, so the method buttons
    ''' on that ribbon bar are not shown.
    ''' </summary>
    Private Sub DisableMethods()
        Me.WorkflowMethodRibbonBar.Visible = False
        Me.WorkflowMethodRibbonBar.Enabled = False
        Me.WorkflowMethodBar.Visible = False
        Me.WorkflowMethodBar.Enabled = False
    End Sub
    ''' <summary>
    ''' Loads the field list on each call. The toolbox goes into its own panel, the properties bar
    ''' is hidden, and the designer fills the designer panel with the workflow's name as its title.
    ''' </summary>
    Private Sub ShowDesigner()
        Designer = New DesignerControl.WorkflowDesignerControl(GetGartaNiaFields(), WorkflowVersion, Me.DeleteIfCancel)
        ToolBoxContainerPanelEx.Controls.Add(Designer.Toolbox(True))
        Me.PropertiesBar.Visible = False
        Me.WorkfloeDesignerPanelEx.Controls.Add(Designer)
        Designer.Dock = DockStyle.Fill
        Designer.WorkflowTitle = Me.Workflow.Name

    End Sub
    ''' <summary>
    ''' Builds the field list from three sources, each with its own pair of flags. Custom fields use
    ''' (True, False), the workflow table's own system fields use (False, True), and standard fields
    ''' of a related table use (True, True). The type string is the full .NET type name, for example
    ''' "System.Int32".
    ''' </summary>
    Private Function GetGartaNiaFields() As List(Of Common.GartaNiaField)
        Dim lstfields = New List(Of GartaNiaField)
        Dim t = Model.MetaForms.Field.LoadAll(My.MyApplication.Provider)
        ' Receives the whole loaded list, before any filtering below, so the condition generator's
        ' cache holds every field.
        Client.UserInterface.BaseClasses.MenuLoaderForConditionGenerator.SetCustomFieldList(t)
        For Each tt In t

            ' Skips fields whose name is empty, does not start with a letter, or is exactly
            ' "Name". For example, "1Amount" is dropped while "Amount1" is kept.
            If Not String.IsNullOrEmpty(tt.Name) AndAlso Char.IsLetter(tt.Name(0)) AndAlso tt.Name <> "Name" Then
                Select Case tt.Type
                    ' These types match a Case with no statements, so such fields are left out; a
                    ' type that matches no Case is left out too.
                    Case BaseFieldType.ActionDate, BaseFieldType.Email, BaseFieldType.HyperLink, _
                        BaseFieldType.IdGenerator, BaseFieldType.Labels, BaseFieldType.ListBox, BaseFieldType.ListControl, _
                        BaseFieldType.Table, BaseFieldType.Lookup, BaseFieldType.MultiSelectCombo, _
                        BaseFieldType.MultiSelectList, BaseFieldType.SelectCombo, BaseFieldType.MultiSelectComboAndTextBox, _
                        BaseFieldType.SelectList, BaseFieldType.AutoSearchTextBox, BaseFieldType.MultiAutoSearchTextBox
                    ' The remaining types map as follows: Bool to Boolean; DropDown, Numeric and
                    ' ComboBox to Integer; Currency to Double; CreatableDate to DateTime;
                    ' text-like types to String.
                    Case BaseFieldType.Bool 'Use boolean type, when boolean
                        lstfields.Add(New GartaNiaField(tt.Name, GetType(Boolean).ToString, True, False))
                    Case BaseFieldType.DropDown, BaseFieldType.Numeric 'Use Integer type, when dropdown or numeric
                        lstfields.Add(New GartaNiaField(tt.Name, GetType(Integer).ToString, True, False))
                    Case BaseFieldType.Currency
                        lstfields.Add(New GartaNiaField(tt.Name, GetType(Double).ToString, True, False))
                    Case BaseFieldType.CreatableDate
                        lstfields.Add(New GartaNiaField(tt.Name, GetType(DateTime).ToString, True, False))
                    Case BaseFieldType.TextBox, BaseFieldType.RichTextBox, BaseFieldType.SystemColumn, _
                        BaseFieldType.NoneCharacteristic, BaseFieldType.MaskedTextBox, BaseFieldType.FileChooser
                        lstfields.Add(New GartaNiaField(tt.Name, GetType(String).ToString, True, False))
                    Case BaseFieldType.ComboBox
                        lstfields.Add(New GartaNiaField(tt.Name, GetType(Integer).ToString, True, False))
                End Select
            End If
        Next
        ' System fields of the workflow's own table; a Nothing or empty result adds nothing.
        Dim lstSystemFields = Functions.Field.FillSystemFields(Me.Workflow.TableId, True, False)
        If Not lstSystemFields Is Nothing AndAlso lstSystemFields.Count > 0 Then
            For Each fld As Model.MicrosoftOfficeProperty.GartaniaBuiltInField In lstSystemFields
                Dim strfld As String = fld.ToString
                Dim tp As Type = Functions.Field.GetFieldSystemType(fld)
                lstfields.Add(New GartaNiaField(strfld, tp.ToString, False, True))
            Next
        End If
        ' Only Action and IncomingInvoice (Person fields) and Mail (Document fields) add related
        ' standard fields. For any other table the list stays empty and the loop below adds
        ' nothing.
        Dim lststandardfields = New List(Of Model.MicrosoftOfficeProperty.GartaniaBuiltInField)
        Select Case Me.Workflow.TableId
            Case TableId.Action
                lststandardfields = Functions.Field.FillSystemFields(TableId.Person, True, False)
            Case TableId.Mail
                lststandardfields = Functions.Field.FillSystemFields(TableId.Document, True, False)
            Case TableId.IncomingInvoice
                lststandardfields = Functions.Field.FillSystemFields(TableId.Person, True, False)
        End Select
        For Each fld As Model.MicrosoftOfficeProperty.GartaniaBuiltInField In lststandardfields
            Dim strfld As String = fld.ToString
            Dim tp As Type = Functions.Field.GetFieldSystemType(fld)
            lstfields.Add(New GartaNiaField(strfld, tp.ToString, True, True))
        Next
        Return lstfields
    End Function
    ''' <summary>
    ''' Edit and delete are enabled only while the matching grid has a current row. This runs on
    ''' load and after each add or delete.
    ''' </summary>
    Private Sub CheckButtons()
        Me.EditMethodButtonItem.Enabled = Me.HasCurrentMethod
        Me.DeleteMethodButtonItem.Enabled = Me.HasCurrentMethod
        Me.EditPropertyButtonItem.Enabled = Me.HasCurrentProperty
        Me.DeletePropertyButtonItem.Enabled = Me.HasCurrentProperty
    End Sub
    Private Function HasCurrentMethod() As Boolean
        Return Not Me.WorkflowVersionMethodBindingSource.Current Is Nothing
    End Function
    Private Function HasCurrentProperty() As Boolean
        Return Not Me.WorkflowVersionPropertyBindingSource.Current Is Nothing
    End Function
    ''' <summary>
    ''' When no tooltip is passed, the tooltip repeats the text; every call in SetLabels passes
    ''' none.
    ''' </summary>
    Private Sub SetLabelsToControl(ByVal control As ButtonItem, ByVal text As String, Optional ByVal tooltip As String = Nothing)

        control.Text = text
        If tooltip Is Nothing Then
            control.Tooltip = text
        Else
            control.Tooltip = tooltip
        End If
        control.Refresh()
    End Sub
    Private Sub SetLabelsToControl(ByVal control As RibbonTabItem, ByVal text As String, Optional ByVal tooltip As String = Nothing)

        control.Text = text
        If tooltip Is Nothing Then
            control.Tooltip = text
        Else
            control.Tooltip = tooltip
        End If
        control.Refresh()
    End Sub
    ''' <summary>
    ''' The tooltip argument is ignored here. The bar resizes to its text and scrolling is turned
    ''' off.
    ''' </summary>
    Private Sub SetLabelsToControl(ByVal control As RibbonBar, ByVal text As String, Optional ByVal tooltip As String = Nothing)
        control.Text = text
        control.AutoSyncSize()
        control.AutoScroll = False
    End Sub
    ''' <summary>
    ''' Throws NotSupportedException when no designer exists. The designer saves first, then the
    ''' workflow, which is then reloaded by id so the version points at the stored object.
    ''' ReadFileContents reads the designer's files into the version before the version and its
    ''' children are stored. The flag is cleared last, so an exception in any step leaves the form
    ''' marked as changed.
    ''' </summary>
    Private Sub Save()
        If Designer Is Nothing Then Throw New NotSupportedException("The designer is not initialized and it is not possible to save the workflow")
        Me.Designer.Save()
        Me.Workflow.Save()
        Me.Workflow = Model.Workflow.Workflow.LoadById(My.MyApplication.Provider, Me.Workflow.WorkflowId, False)
        DesignerControl.Factory.ReadFileContents(WorkflowVersion)
        WorkflowVersion.WorkflowId = Workflow.WorkflowId
        WorkflowVersion.Workflow = Workflow
        SaveWorkflowVersion()
        WorkflowHasBeenChanged = False
    End Sub

    ''' <summary>
    ''' The version is stored first, and its returned id is written into each changed property and
    ''' method before each is saved, so children of a new version point at it. For example, if Save
    ''' returns 57, a changed property gets WorkflowVersionId 57; unchanged children are skipped.
    ''' Queued deletions run after the saves.
    ''' </summary>
    Private Sub SaveWorkflowVersion()
        Dim wvId As Integer
        wvId = GartaNia.Fundamentals.Model.Workflow.WorkflowVersion.Save(My.MyApplication.Provider, WorkflowVersion)
        If Not WorkflowVersion.WorkflowVersionProperties Is Nothing Then
            For Each p As Model.Workflow.WorkflowVersionProperty In WorkflowVersion.WorkflowVersionProperties
                If p.IsChanged Then
                    p.WorkflowVersionId = wvId
                    p.Save()
                End If
            Next
        End If
        If Not Me.DeletedWFVersionProperties Is Nothing AndAlso Me.DeletedWFVersionProperties.Count > 0 Then
            For Each p As Model.Workflow.WorkflowVersionProperty In Me.DeletedWFVersionProperties
                p.Delete()
            Next
            ' Dropping the list lets the property getter start an empty queue, so the same items
            ' are not deleted again on the next save.
            Me._DeletedWFVersionProperties = Nothing
        End If
        If Not WorkflowVersion.WorkflowVersionMethods Is Nothing Then
            For Each p As Model.Workflow.WorkflowVersionMethod In WorkflowVersion.WorkflowVersionMethods
                If p.IsChanged Then
                    p.WorkflowVersionId = wvId
                    p.Save()
                End If
            Next
        End If
        If Not Me.DeletedWFVersionMethods Is Nothing AndAlso Me.DeletedWFVersionMethods.Count > 0 Then
            For Each p As Model.Workflow.WorkflowVersionMethod In Me.DeletedWFVersionMethods
                p.Delete()
            Next
        End If

    End Sub
    ''' <summary>
    ''' Compiles without saving. On errors, each one is listed with its text, number and line,
    ''' followed by the compiler's raw output and a failure line. The Finally restores both cursors
    ''' even if CompileWorkflow throws.
    ''' </summary>
    Private Sub Compile()
        ClearOutput()
        Try
            Me.Cursor = Cursors.WaitCursor
            WriteLineToOutput(Label.GetLabel("@Workflow_CompilationInProgress", My.MyApplication.Provider))
            Dim wcr As System.Workflow.ComponentModel.Compiler.WorkflowCompilerResults = Me.Designer.CompileWorkflow()
            If wcr.Errors.Count = 0 Then
                WriteLineToOutput(Label.GetLabel("@Workflow_CompilationCompletedNoErrors", My.MyApplication.Provider))
            Else
                For Each ce As System.CodeDom.Compiler.CompilerError In wcr.Errors
                    WriteLineToOutput(Label.GetLabel("@Workflow_ErrorCode", My.MyApplication.Provider, ce.ErrorText, ce.ErrorNumber, ce.Line.ToString))
                Next
                WriteLineToOutput("-------------------------------------------- OUTPUT ---------------------------------------")
                For Each s As String In wcr.Output
                    WriteLineToOutput(s)
                Next
                WriteLineToOutput(Label.GetLabel("@Workflow_CompilationFailed", My.MyApplication.Provider))
            End If
        Finally
            Me.Cursor = Cursors.Default
            Me.Designer.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Compiles like Compile and publishes only with no errors and a Yes answer; a No answer
    ''' returns with the cursors restored by the outer Finally. Unlike Save, this path does not call
    ''' Designer.Save or reload the workflow; Factory.Publish receives the version as it stands. The
    ''' inner Finally sets Published and closes even when a step throws, so OnClosing does not ask
    ''' to save, and the exception still propagates.
    ''' </summary>
    Private Sub Publish()
        Me.CompilerOutput.ClearText()
        Try
            Me.Cursor = Cursors.WaitCursor
            WriteLineToOutput(Label.GetLabel("@Workflow_PublishingInProgress", My.MyApplication.Provider))
            Dim wcr As System.Workflow.ComponentModel.Compiler.WorkflowCompilerResults = Me.Designer.CompileWorkflow()
            If wcr.Errors.Count = 0 Then
                WriteLineToOutput(Label.GetLabel("@Workflow_CompilationCompletedNoErrors", My.MyApplication.Provider))
                Select Case MsgBox(Label.GetLabel("@Workflow_ConfirmPublishWorkflow", My.MyApplication.Provider) & vbCrLf & Label.GetLabel("@Workflow_DesignerWillBeClosed", My.MyApplication.Provider), MsgBoxStyle.YesNo, Label.GetLabel("@Workflow_PublishWorkflow", My.MyApplication.Provider))
                    Case MsgBoxResult.No
                        Return
                    Case MsgBoxResult.Yes
                        Try
                            Me.Workflow.Save()
                            WorkflowVersion.WorkflowId = Workflow.WorkflowId
                            WorkflowVersion.Workflow = Workflow
                            DesignerControl.Factory.Publish(WorkflowVersion)
                            SaveWorkflowVersion()
                            WorkflowHasBeenChanged = False
                        Finally
                            Published = True
                            Me.Close()
                        End Try
                End Select

            Else
                For Each ce As System.CodeDom.Compiler.CompilerError In wcr.Errors
                    WriteLineToOutput(Label.GetLabel("@Workflow_ErrorCode", My.MyApplication.Provider, ce.ErrorText, ce.ErrorNumber, ce.Line.ToString))
                Next
                WriteLineToOutput("-------------------------------------------- OUTPUT ---------------------------------------")
                For Each s As String In wcr.Output
                    WriteLineToOutput(s)
                Next
                WriteLineToOutput(Label.GetLabel("@Workflow_CompilationFailed", My.MyApplication.Provider))
            End If
        Finally
            Me.Cursor = Cursors.Default
            Me.Designer.Cursor = Cursors.Default
        End Try
    End Sub
    Private Sub AddPropertyButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddPropertyButtonItem.Click
        ' A cancelled dialog changes nothing. On OK the property goes into the version's list, the
        ' grid, and the designer, and becomes the selected row.
        Dim ap As New AddPropertyForm(WorkflowVersion, My.MyApplication.Provider)
        If ap.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            WorkflowVersion.WorkflowVersionProperties.Add(ap.Property)
            ' The list raises no change events: the source is reset so that the grid has the new row.
            Me.WorkflowVersionPropertyBindingSource.ResetBindings(False)
            Designer.AddWFProperty(ap.Property)
            Me.CurrentProperty = ap.Property
            CheckButtons()
            WorkflowHasBeenChanged = True
        End If
    End Sub

    ''' <summary>
    ''' The property is removed from the designer before the dialog and re-added with ap.Property
    ''' whatever the dialog returns. Only an OK result marks the form as changed.
    ''' </summary>
    Private Sub EditPropertyButtonItem_Click(sender As Object, e As EventArgs) Handles EditPropertyButtonItem.Click
        If HasCurrentProperty() Then
            Designer.DeleteWFProperty(Me.CurrentProperty)
            Dim ap As New AddPropertyForm(Me.CurrentProperty, WorkflowVersion, My.MyApplication.Provider)
            If ap.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                WorkflowHasBeenChanged = True
            End If
            Designer.AddWFProperty(ap.Property)
        End If
    End Sub
    ''' <summary>
    ''' After confirmation, a property with an id above 0 is already stored and is queued for
    ''' deletion at the next save; an unsaved property is simply dropped. The designer removal and
    ''' the list Remove must both read CurrentProperty before the list changes, because Current
    ''' moves after the Remove.
    ''' </summary>
    Private Sub DeletePropertyButtonItem_Click(sender As Object, e As EventArgs) Handles DeletePropertyButtonItem.Click
        If HasCurrentProperty() AndAlso MsgBox(Label.GetLabel("@Workflow_ConfirmSelectedPropertyDelete", My.MyApplication.Provider), MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            If Me.CurrentProperty.WorkflowVersionPropertyId > 0 Then
                Me.DeletedWFVersionProperties.Add(Me.CurrentProperty)
            End If
            Designer.DeleteWFProperty(Me.CurrentProperty)
            WorkflowVersion.WorkflowVersionProperties.Remove(Me.CurrentProperty)
            Me.WorkflowVersionPropertyBindingSource.ResetBindings(False)
            ' After the Remove and the reset, the binding source's Current is whichever item moved into the
            ' freed position (the one before it where the last was removed), or Nothing when the list is empty. This assignment therefore
            ' re-selects that item in the grid and commits any pending edit; it is not a no-op.
            Me.CurrentProperty = Me.CurrentProperty
            CheckButtons()
            WorkflowHasBeenChanged = True
        End If

    End Sub


#End Region
#Region "Output related methods"
    ''' <summary>
    ''' Refresh after each change makes the text appear while the compile blocks the UI thread.
    ''' </summary>
    Public Sub ClearOutput()
        Me.CompilerOutput.ClearText()
        Me.CompilerOutput.Refresh()
    End Sub
    Public Sub WriteLineToOutput(ByVal text As String)
        Me.CompilerOutput.WriteLine(text)
        Me.CompilerOutput.Refresh()
    End Sub


#End Region

#Region "Interface implementations"
    ''' <summary>
    ''' Occurs when the IsGoingToCancel property was changed
    ''' </summary>
    Public Event ChangeGoingToCancel(ByVal sender As Object, ByVal e As Client.UserInterface.General.GoingToCancelArgs) Implements Client.UserInterface.General.ISilentClosable.ChangeGoingToCancel
    ''' <summary>
    ''' Gets a value indicating whether the form is silent closable
    ''' </summary>
    Public Property SilentClose() As Boolean Implements Client.UserInterface.General.ISilentClosable.SilentClose
        Get
            Return Me._SilentClose
        End Get
        Set(ByVal value As Boolean)
            Me._SilentClose = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Raises ChangeGoingToCancel only on a real change. For example, False to True raises it with
    ''' True, while setting True again raises nothing.
    ''' </summary>
    Private _IsGoingToCancel As Boolean = False
    ''' <summary>
    ''' Gets a value which indicates whether a form is going to be cancelled
    ''' </summary>
    Public Property IsGoingToCancel() As Boolean Implements Client.UserInterface.General.ISilentClosable.IsGoingToCancel
        Get
            Return Me._IsGoingToCancel
        End Get
        Set(ByVal value As Boolean)
            Dim bHasChanged As Boolean = Not Me._IsGoingToCancel = value
            Me._IsGoingToCancel = value
            If bHasChanged Then
                RaiseEvent ChangeGoingToCancel(Me, New Client.UserInterface.General.GoingToCancelArgs(value))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same flow as adding a property, except the method binding source is not reset here.
    ''' </summary>
    Private Sub AddMethodButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddMethodButtonItem.Click
        Dim fm As New FrmMethod(WorkflowVersion)
        If fm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            WorkflowVersion.WorkflowVersionMethods.Add(fm.Method)
            Designer.AddWFMethod(fm.Method)
            Me.CurrentMethod = fm.Method
            CheckButtons()
            WorkflowHasBeenChanged = True
        End If
    End Sub

    ''' <summary>
    ''' The dialog result is not checked: the method is re-added to the designer and the form is
    ''' marked as changed in every case.
    ''' </summary>
    Private Sub EditMethodButtonItem_Click(sender As Object, e As EventArgs) Handles EditMethodButtonItem.Click
        If HasCurrentMethod() Then
            Designer.DeleteWFMethod(Me.CurrentMethod)
            Dim fm As New FrmMethod(Me.CurrentMethod, WorkflowVersion)
            fm.ShowDialog(Me)
            Designer.AddWFMethod(fm.Method)
            WorkflowHasBeenChanged = True
        End If
    End Sub

    ''' <summary>
    ''' Every deleted method is queued, whatever its id, unlike properties, which are queued only
    ''' when their id is above 0.
    ''' </summary>
    Private Sub DeleteMethodButtonItem_Click(sender As Object, e As EventArgs) Handles DeleteMethodButtonItem.Click
        If HasCurrentMethod() AndAlso MsgBox(Label.GetLabel("@Workflow_ConfirmSelectedMethodDelete", My.MyApplication.Provider), MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Me.DeletedWFVersionMethods.Add(Me.CurrentMethod)
            Designer.DeleteWFMethod(Me.CurrentMethod)
            WorkflowVersion.WorkflowVersionMethods.Remove(Me.CurrentMethod)
            Me.CurrentMethod = Me.CurrentMethod
            CheckButtons()
            WorkflowHasBeenChanged = True
        End If
    End Sub

    ''' <summary>
    ''' A method added from inside the designer also marks the form as changed.
    ''' </summary>
    Private Sub Designer_DesignerAddedMethod(ByVal sender As Object, ByVal e As DesignerControl.WorkflowLoader.DesignerAddedMethodEventArgs) Handles Designer.DesignerAddedMethod
        WorkflowHasBeenChanged = True
    End Sub
    Private _WorkflowHasBeenChanged As Boolean = False
    ''' <summary>
    ''' Each write also sets the Save button's Enabled to the new value, so the button always
    ''' follows the flag.
    ''' </summary>
    Public Property WorkflowHasBeenChanged() As Boolean
        Get
            Return Me._WorkflowHasBeenChanged
        End Get
        Set(ByVal value As Boolean)
            Me._WorkflowHasBeenChanged = value
            Me.SaveButtonItem.Enabled = Me.WorkflowHasBeenChanged
        End Set
    End Property
    ''' <summary>
    ''' Attached with AddHandler in OnLoad and removed in OnClosing.
    ''' </summary>
    Public Sub Designer_WorkflowChanged()
        WorkflowHasBeenChanged = True
    End Sub
    ''' <summary>
    ''' Passes the designer to its own FindTabStrip; nothing happens when no designer exists.
    ''' </summary>
    Public Sub AssignDesignerEvents()
        If Me.Designer Is Nothing Then Return
        Me.Designer.FindTabStrip(Me.Designer)
    End Sub

    ''' <summary>
    ''' Shadows VB's MsgBox inside this form, so the calls in OnClosing, Publish and the delete
    ''' handlers go through MyApplication.MsgBox with this form as owner.
    ''' </summary>
    Protected Function MsgBox(ByVal prompt As Object, Optional ByVal buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal title As Object = Nothing) As MsgBoxResult
        Return Client.Common.MyApplication.MsgBox(prompt, buttons, CStr(title), Me, "")
    End Function
End Class
