' Edits the settings of a workflow step that sends a form as a task: the form to send, the task
' type, the task list, the due date, the subject, the recipients and the email notifications. The
' constructor calls FillControls, which loads the lookup lists into the combo boxes and binds
' their selections to this form's own integer properties. Callers then read and write the settings
' through these properties, and several of them pass straight through to child controls.
' Validation runs on load and again after edits in the bound controls. IsDerivedValid marks every
' missing field.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Workflow
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common
Imports System.Xml.Serialization
Imports System.Collections.Generic
Imports System.ComponentModel
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.SharedControls.UserInterface.Controls

Namespace UITypeEditors.ActivityDesigner
Public Class SendForm
    Inherits AtomicActivityPropertiesBaseForm
    ''' <summary>
    ''' The base constructor receives the workflow version before anything else runs, because
    ''' FillControls reads WorkflowVersion.WorkflowVersionProperties.
    ''' </summary>
    Public Sub New(ByVal workflowVersion As WorkflowVersion)
        MyBase.New(workflowVersion)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If Not DesignMode Then
            ' RecordId starts at 0. The lookups are queried through My.Application.Provider, so
            ' they are skipped in the designer.
            FillControls(0)
        End If
    End Sub

    ''' <summary>
    ''' The base labels are filled first and then the localized texts for this form's own tabs,
    ''' labels and editor dialogs. Nothing is looked up in design mode.
    ''' </summary>
    Protected Overrides Sub FillLabels()
        MyBase.FillLabels()
        If Not DesignMode Then
            Me.Text = Label.GetLabel("@Workflow_SendFormActivity")
            Me.MainTabControl.Text = Label.GetLabel("@Workflow_FormProperties")
            EmailNotificationTabItem.Text = Label.GetLabel("@SettingGroup_EMailsGroup")
            Me.LabelX1.Text = Label.GetLabel("@Workflow_SendForm")
            Me.LabelX2.Text = Label.GetLabel("@Task_TaskType")
            Me.LabelX3.Text = Label.GetLabel("@TaskList_TaskList")
            Me.LabelX4.Text = Label.GetLabel("@General_DueDate")
            LabelX5.Text = Label.GetLabel("@Workflow_TaskSubject")
            Me.FormPropertiesTabItem.Text = Label.GetLabel("@Workflow_FormProperties")
            TaskRecepientsControl.PublisherColumnName = Label.GetLabel("@workflow_responsible")
            TaskRecepientsControl.PublisherName = Label.GetLabel("@Workflow_ResponsibleLowCase")
            TaskRecepientsControl.AddEditDialogHeader = Label.GetLabel("@workflow_responsibleeditor")
            EmailNotificationListEditor.AddEditDialogHeader = Label.GetLabel("@General_NotificationEditor")
        End If
    End Sub

    ''' <summary>
    ''' Each check runs even after an earlier one has failed, so every empty control gets its own
    ''' error marker in one pass. The method returns False if any check fails.
    ''' </summary>
    Protected Overrides Function IsDerivedValid() As Boolean
        Dim ok As Boolean = True

        ' The combo boxes are tested by their display Text, not by SelectedValue, so a selection
        ' whose text is empty counts as missing.
        If String.IsNullOrEmpty(TaskListComboBoxEx.Text) Then
            ok = False
            ErrorProvider.SetError(TaskListComboBoxEx, Label.GetLabel("@General_TaskListMustBeSelected"))
        End If

        If String.IsNullOrEmpty(TaskTypeComboBoxEx.Text) Then
            ok = False
            ErrorProvider.SetError(TaskTypeComboBoxEx, Label.GetLabel("@General_TaskTypeMustBeSelected"))
        End If

        If String.IsNullOrEmpty(FormComboBoxEx.Text) Then
            ok = False
            ErrorProvider.SetError(FormComboBoxEx, Label.GetLabel("@General_SendFormMustBeSelected"))
        End If

        If String.IsNullOrEmpty(DueDateComboBoxEx.Text) Then
            ok = False
            ErrorProvider.SetError(DueDateComboBoxEx, Label.GetLabel("@General_DueDataMustBeSeleced"))
        End If

        ' The subject is read through TaskSubject, which is the TaggedText of SubjectTextBoxX.
        If String.IsNullOrEmpty(TaskSubject) Then
            ok = False
            ErrorProvider.SetError(SubjectTextBoxX, Label.GetLabel("@General_TaskSubjectMustBeFilledIn"))
        End If

        ' At least one recipient is required. The count comes from the recipient control's
        ' PublisherList.
        If TaskRecepientsControl.PublisherList.Count = 0 Then
            ok = False
            ErrorProvider.SetError(TaskRecepientsControl, Label.GetLabel("@General_TaskRecipientsMustBeSet"))
        End If

        Return ok
    End Function


    ''' <summary>
    ''' TaskType, TaskList and FormId are plain auto-properties that receive the selected ids
    ''' through the bindings set up in FillControls. The attributes hide them from the property
    ''' grid, designer serialization and XML serialization.
    ''' </summary>
    <XmlIgnore(), Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property TaskType() As Integer
    <XmlIgnore(), Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property TaskList() As Integer
    ''' <summary>
    ''' TaskBody is not bound to any control in this class and is only stored here.
    ''' </summary>
    <XmlIgnore(), Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property TaskBody() As String


    ''' <summary>
    ''' Has no backing field: reads and writes go straight to SubjectTextBoxX.TaggedText. The
    ''' TaggedText binding in FillControls therefore ties the control to its own value.
    ''' </summary>
    <XmlIgnore(), Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property TaskSubject() As String
        Get
            Return SubjectTextBoxX.TaggedText
        End Get
        Set(ByVal value As String)
            SubjectTextBoxX.TaggedText = value
        End Set
    End Property
    <XmlIgnore(), Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property FormId() As Integer
    ''' <summary>
    ''' Set to 0 by the constructor through FillControls.
    ''' </summary>
    <XmlIgnore(), Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property RecordId As Integer
    ''' <summary>
    ''' Passes the list object to and from the recipients control.
    ''' </summary>
    <XmlIgnore(), Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property TaskRecipients() As PublisherInformationList
        Get
            Return TaskRecepientsControl.PublisherList
        End Get
        Set(ByVal value As PublisherInformationList)
            TaskRecepientsControl.PublisherList = value
        End Set
    End Property
    ''' <summary>
    ''' The value is either one of the four DueDateValue members or the FieldId of a date field,
    ''' matching the ValueMember values of the DueDateItem entries.
    ''' </summary>
    <XmlIgnore(), Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property DueDate() As Integer
        Get
            Return DueDateComboBoxEx.SelectedValue
        End Get
        Set(ByVal value As Integer)
            DueDateComboBoxEx.SelectedValue = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the shown text of the selected due date. For NextWeek this is the Today label
    ''' followed by " + 7".
    ''' </summary>
    <XmlIgnore(), Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public ReadOnly Property DueDateString() As String
        Get
            Return DueDateComboBoxEx.Text
        End Get
    End Property
    <XmlIgnore(), Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property EmailNotificationList() As EmailNotificationList
        Get
            Return EmailNotificationListEditor.EmailNotificationList
        End Get
        Set(ByVal value As EmailNotificationList)
            EmailNotificationListEditor.EmailNotificationList = value
        End Set
    End Property

    ''' <summary>
    ''' The string form of the notification list. The editor converts it in both directions.
    ''' </summary>
    <XmlIgnore(), Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property EmailNotificationListString() As String
        Get
            Return EmailNotificationListEditor.EmailNotificationListString
        End Get
        Set(ByVal value As String)
            EmailNotificationListEditor.EmailNotificationListString = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the display text for a relative due date as the Today label plus a day offset. For
    ''' example, NextWorkdayBlock gives "&lt;Today&gt; + 10". Any other value throws, so a new
    ''' relative option added to the list in FillControls also needs a case here.
    ''' </summary>
    Private Function ConvertEnumToText(ByVal enumValue As DueDateValue) As String
        Select Case enumValue
            Case DueDateValue.NextWeek
                Return Label.GetLabel("@Search_Today") & " + 7"
            Case DueDateValue.NextWorkdayBlock
                Return Label.GetLabel("@Search_Today") & " + 10"
            Case DueDateValue.NextMonth
                Return Label.GetLabel("@Search_Today") & " + 30"
            Case DueDateValue.NextWorkday
                Return Label.GetLabel("@Search_Today") & " + 1"
            Case Else
                Throw New NotImplementedException(String.Format("{0} enum value is not supported yet", enumValue.ToString))
        End Select
    End Function

    ''' <summary>
    ''' Calling the tab handler with Nothing arguments gives focus to the control on the tab
    ''' selected at load time. ValidateAll(False) then shows the missing-field markers right away.
    ''' </summary>
    Private Sub SendForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not DesignMode Then

            MainTabControl_SelectedTabChanged(Nothing, Nothing)

            ' TableId comes from the base form and is passed on so the notification editor works
            ' on the same table.
            Me.EmailNotificationListEditor.TableId = TableId

            'set publisher selector mode
            Me.TaskRecepientsControl.PublisherSelectorMode = PublisherSelectorMode.Publisher

            ValidateAll(False)

        End If
    End Sub

    ''' <summary>
    ''' Focuses the recipients control on the form properties tab and the notification editor on any
    ''' other tab.
    ''' </summary>
    Private Sub MainTabControl_SelectedTabChanged(sender As Object, e As DevComponents.DotNetBar.TabStripTabChangedEventArgs) Handles MainTabControl.SelectedTabChanged
        If MainTabControl.SelectedTab.Equals(FormPropertiesTabItem) Then
            TaskRecepientsControl.Focus()
        Else
            EmailNotificationListEditor.Focus()
        End If
    End Sub

    ''' <summary>
    ''' One parameterless handler serves the recipient DataChanged event and the Validating events
    ''' of four controls, and re-runs the full validation each time.
    ''' </summary>
    Private Sub OnControlsValidating() Handles TaskRecepientsControl.DataChanged, TaskTypeComboBoxEx.Validating, SubjectTextBoxX.Validating, FormComboBoxEx.Validating, DueDateComboBoxEx.Validating
        ValidateAll(False)
    End Sub

    ''' <summary>
    ''' Each DataSource is assigned before its SelectedValue binding is added, so the bound id can
    ''' be matched against items that are already loaded. Only forms of FormType.Create are offered,
    ''' sorted by name.
    ''' </summary>
    Private Sub FillControls(ByVal initialRecordId As Integer)
        Me.RecordId = initialRecordId
        EmailNotificationListEditor.WorkflowVersionProperties = Me.WorkflowVersion.WorkflowVersionProperties
        SubjectTextBoxX.Initialize(TableId, WorkflowVersion.WorkflowVersionProperties)
        Dim forms As GartaNiaObjectList(Of Form) = Form.LoadByType(My.Application.Provider, FormType.Create, Form.SortType.ByName)
        FormComboBoxEx.ValueMember = "FormId"
        FormComboBoxEx.DisplayMember = "TranslatedLabel"
        FormComboBoxEx.DataSource = forms
        Dim taskTypes As GartaNiaObjectList(Of Notification.TaskType) = Notification.TaskType.LoadAll(My.Application.Provider)
        TaskTypeComboBoxEx.ValueMember = "TaskTypeId"
        TaskTypeComboBoxEx.DisplayMember = "Name"
        TaskTypeComboBoxEx.DataSource = taskTypes
        Dim taskLists As GartaNiaObjectList(Of Notification.TaskList) = Notification.TaskList.LoadAll(My.Application.Provider)
        TaskListComboBoxEx.ValueMember = "TaskListId"
        TaskListComboBoxEx.DisplayMember = "Name"
        TaskListComboBoxEx.DataSource = taskLists

        ' The bindings use this form as their data source, so a selection in a combo box updates
        ' FormId, TaskType or TaskList, and setting those properties moves the selection.
        FormComboBoxEx.DataBindings.Add(New Binding("SelectedValue", Me, "FormId"))
        TaskTypeComboBoxEx.DataBindings.Add(New Binding("SelectedValue", Me, "TaskType"))
        TaskListComboBoxEx.DataBindings.Add(New Binding("SelectedValue", Me, "TaskList"))
        SubjectTextBoxX.DataBindings.Add(New Binding("TaggedText", Me, "TaskSubject"))

        ' The list holds the four relative options first, in the order NextWorkday, NextWeek,
        ' NextWorkdayBlock, NextMonth, and then one entry for each date field.
        Dim dueDates As New List(Of DueDateItem)

        Dim item As New DueDateItem(DueDateValue.NextWorkday, ConvertEnumToText(DueDateValue.NextWorkday))
        dueDates.Add(item)

        item = New DueDateItem(DueDateValue.NextWeek, ConvertEnumToText(DueDateValue.NextWeek))
        dueDates.Add(item)

        item = New DueDateItem(DueDateValue.NextWorkdayBlock, ConvertEnumToText(DueDateValue.NextWorkdayBlock))
        dueDates.Add(item)

        item = New DueDateItem(DueDateValue.NextMonth, ConvertEnumToText(DueDateValue.NextMonth))
        dueDates.Add(item)

        ' Each date field is offered with its own label as the text and its FieldId as the value.
        For Each dateField As Field In Field.LoadByType(My.Application.Provider, BaseFieldType.Date)
            item = New DueDateItem(dateField.FieldId, dateField.Label)
            dueDates.Add(item)
        Next

        ' These strings name the properties of DueDateItem, which are themselves called
        ' ValueMember and DisplayMember.
        DueDateComboBoxEx.ValueMember = "ValueMember"
        DueDateComboBoxEx.DisplayMember = "DisplayMember"
        DueDateComboBoxEx.DataSource = dueDates
    End Sub

    ''' <summary>
    ''' Pairs an integer due-date value with its display text for the due-date combo box.
    ''' </summary>
    Private Class DueDateItem
        Public Property ValueMember As Integer
        Public Property DisplayMember As String

        Public Sub New(ByVal itemValue As Integer, ByVal itemText As String)
            Me.ValueMember = itemValue
            Me.DisplayMember = itemText
        End Sub


        ''' <summary>
        ''' Returning the text lets the item display correctly even where DisplayMember is not
        ''' applied.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return DisplayMember
        End Function
    End Class


End Class
End Namespace
