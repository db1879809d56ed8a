' A designer dialog for a create-task workflow activity, exposing subject, title, user list,
' send-email flag, task type, task list and start and due dates as properties that read and write
' its controls directly. The constructor binds the task type and task list combo boxes to loaded
' records, and the Load handler initializes the two tagged-text editors against the workflow
' version's properties. The date buttons open a date selection dialog and store the result as
' GartaNiaDate values, which are mirrored into text boxes. IsDerivedValid checks required fields
' and date order, and editor change events rerun validation and re-enable or disable the
' send-email checkbox based on whether the user list has entries.
Imports System.ComponentModel

Namespace UITypeEditors.ActivityDesigner
Public Class CreateTaskForUser
    Inherits AtomicActivityPropertiesBaseForm
    ''' <summary>
    ''' The combo boxes are filled here, before any caller sets TaskTypeId or TaskListId, because
    ''' those setters can only select an item that is already in the list.
    ''' </summary>
    Public Sub New(workflowVersion As Fundamentals.Model.Workflow.WorkflowVersion)
        MyBase.New(workflowVersion)
        InitializeComponent()
        If Not Me.DesignMode Then
            FillControls()
        End If
    End Sub

    '/// <summary>
    '/// FormText - Default Text form header.
    '/// </summary>
    <Xml.Serialization.XmlIgnore, Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FormText As String
        Get
            Return MyBase.Text
        End Get
        Set
            ' Text is shadowed so that a value set from outside is recorded in _IsFormTextSet;
            ' FillLabels assigns Text directly and so leaves the flag False.
            MyBase.Text = Value
            _IsFormTextSet = True
        End Set
    End Property
    Private _IsFormTextSet As Boolean = False
    <Xml.Serialization.XmlIgnore, Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Subject As String
        Get
            ' Subject and Title hold whatever tagged text the editors contain, and an empty value
            ' fails IsDerivedValid.
            Return SubjectTaggedTextEditor.TaggedText
        End Get
        Set
            SubjectTaggedTextEditor.TaggedText = Value
        End Set
    End Property
    <Xml.Serialization.XmlIgnore, Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Title As String
        Get
            Return TitleTaggedTextEditor.TaggedText
        End Get
        Set
            TitleTaggedTextEditor.TaggedText = Value
        End Set
    End Property
    <Xml.Serialization.XmlIgnore, Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property PublisherList As GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.PublisherInformationList
        Get
            Return UserListPublisherListEditor.PublisherList
        End Get
        Set(value As GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.PublisherInformationList)
            UserListPublisherListEditor.PublisherList = value
            ' A list that is Nothing or empty disables the checkbox but leaves its Checked state
            ' alone, so SendEmail can still read True while the box is disabled.
            SendEmailCheckBoxX.Enabled = (Not value Is Nothing AndAlso value.Count > 0)
        End Set
    End Property
    <Xml.Serialization.XmlIgnore, Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property WhatToSend As Fundamentals.Enums.Workflow.GartaniaEmailAttachmentType
        Get
            ' This reads the same combo box as TaskTypeId, and any selection that is not a
            ' ComboBoxItem of the attachment type, including no selection, yields None.
            Dim item = TaskTypeComboBoxEx.SelectedItem
            If Not TypeOf item Is Fundamentals.ComboBoxItem(Of Fundamentals.Enums.Workflow.GartaniaEmailAttachmentType) Then
                Return Fundamentals.Enums.Workflow.GartaniaEmailAttachmentType.None
            Else
                Return CType(item, Fundamentals.ComboBoxItem(Of Fundamentals.Enums.Workflow.GartaniaEmailAttachmentType)).Value
            End If
        End Get
        Set
            ' OfType skips items of other types, and the first item whose Value matches is
            ' selected.
            For Each contentType As Fundamentals.ComboBoxItem(Of Fundamentals.Enums.Workflow.GartaniaEmailAttachmentType) In TaskTypeComboBoxEx.Items.OfType(Of Fundamentals.ComboBoxItem(Of Fundamentals.Enums.Workflow.GartaniaEmailAttachmentType))()
                If contentType.Value = Value Then
                    TaskTypeComboBoxEx.SelectedItem = contentType
                    Exit For
                End If
            Next
            ' The fallback applies only when nothing is selected, so if no item matches, an
            ' earlier selection stays; for example, with item 2 selected and no match, item 2
            ' remains.
            If (TaskTypeComboBoxEx.SelectedIndex) < 0 AndAlso TaskTypeComboBoxEx.Items.Count > 0 Then
                TaskTypeComboBoxEx.SelectedItem = TaskTypeComboBoxEx.Items(0)
            End If
        End Set
    End Property
    <Xml.Serialization.XmlIgnore, Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property SendEmail As Boolean
        Get
            Return SendEmailCheckBoxX.Checked
        End Get
        Set
            SendEmailCheckBoxX.Checked = Value
        End Set
    End Property
    <Xml.Serialization.XmlIgnore, Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property TaskTypeId As Integer
        Get
            ' Returning 0 for no selection lets IsDerivedValid treat any value of 0 or less as a
            ' missing task type.
            If TaskTypeComboBoxEx.SelectedItem Is Nothing Then
                Return 0
            End If
            Return CType(TaskTypeComboBoxEx.SelectedItem, Fundamentals.Model.Notification.TaskType).TaskTypeId
        End Get
        Set
            ' Zero, negative or unmatched ids fall back to the first item, or to no selection when
            ' the list is empty; for example, setting 7 when no item has id 7 selects Items(0), so
            ' the getter then returns that item's id rather than 7.
            If Value > 0 Then
                For Each item As Fundamentals.Model.Notification.TaskType In TaskTypeComboBoxEx.Items
                    If item.TaskTypeId = Value Then
                        TaskTypeComboBoxEx.SelectedItem = item
                        Exit Property
                    End If
                Next
            End If
            If TaskTypeComboBoxEx.Items.Count > 0 Then
                TaskTypeComboBoxEx.SelectedItem = TaskTypeComboBoxEx.Items(0)
            Else
                TaskTypeComboBoxEx.SelectedItem = Nothing
            End If
        End Set
    End Property
    <Xml.Serialization.XmlIgnore, Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property TaskListId As Integer
        Get
            If TaskListComboBoxEx.SelectedItem Is Nothing Then
                Return 0
            End If
            Return CType(TaskListComboBoxEx.SelectedItem, Fundamentals.Model.Notification.TaskList).TaskListId
        End Get
        Set
            ' Same rule as TaskTypeId: a positive matching id is selected, and anything else falls
            ' back to the first task list or to no selection.
            If Value > 0 Then
                For Each item As Fundamentals.Model.Notification.TaskList In TaskListComboBoxEx.Items
                    If item.TaskListId = Value Then
                        TaskListComboBoxEx.SelectedItem = item
                        Exit Property
                    End If
                Next
            End If
            If TaskListComboBoxEx.Items.Count > 0 Then
                TaskListComboBoxEx.SelectedItem = TaskListComboBoxEx.Items(0)
            Else
                TaskListComboBoxEx.SelectedItem = Nothing
            End If
        End Set
    End Property
    <Xml.Serialization.XmlIgnore, Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property StartDate As GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate
        Get
            Return _StartDate
        End Get
        Set
            ' The text box is what IsDerivedValid tests for emptiness, so setting Nothing clears
            ' it and triggers the start-date-required error.
            _StartDate = Value
            If _StartDate Is Nothing Then
                StartDateTextBoxX.Text = ""
            Else
                StartDateTextBoxX.Text = GartaNiaDateToString(Value)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Holds Nothing until a caller or the date dialog assigns a value.
    ''' </summary>
    Dim _StartDate As GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate
    <Xml.Serialization.XmlIgnore, Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property DueDate As GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate
        Get
            Return _DueDate
        End Get
        Set
            ' As with StartDate, Nothing clears the text box and fails the due-date-required
            ' check.
            _DueDate = Value
            If _DueDate Is Nothing Then
                DueDateTextBoxX.Text = ""
            Else
                DueDateTextBoxX.Text = GartaNiaDateToString(Value)
            End If
        End Set
    End Property
    Dim _DueDate As GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate


    Private Sub SendEmailBaseActivityForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Not Me.DesignMode Then
            UserListPublisherListEditor.PublisherSelectorMode = SharedControls.UserInterface.Controls.PublisherSelectorMode.Publisher
            ' TableId and WorkflowVersion come from the base form; both editors get the same
            ' context, so they offer the same tags.
            SubjectTaggedTextEditor.Initialize(TableId, WorkflowVersion.WorkflowVersionProperties)
            TitleTaggedTextEditor.Initialize(TableId, WorkflowVersion.WorkflowVersionProperties)
            ' Validation runs once on load so that missing fields are flagged before the user
            ' edits anything.
            ValidateAll(False)
        End If
    End Sub


    Private Sub StartDateButtonX_Click(sender As Object, e As EventArgs) Handles StartDateButtonX.Click
        ' The dialog is preset with the current date type and value when one exists; only OK
        ' replaces StartDate, and Cancel keeps the previous value.
        Dim selectForm As New Client.UserInterface.Date.DateSelectForm
        selectForm.HidePickerOption = True
        If StartDate IsNot Nothing Then
            selectForm.SetDate(StartDate.DateTypeInteger, StartDate.Value)
        End If

        If selectForm.ShowDialog() = DialogResult.OK Then
            ' The property setter is used so that the text box is refreshed before validation
            ' reads it.
            StartDate = New GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate(selectForm.DateType, selectForm.DateValue)
            ValidateAll(False)
        End If
    End Sub

    Private Sub DueDateButtonX_Click(sender As Object, e As EventArgs) Handles DueDateButtonX.Click
        ' Mirrors the start-date button: the dialog is preset from DueDate, only OK stores a new
        ' value, and validation then reruns.
        Dim selectForm As New Client.UserInterface.Date.DateSelectForm
        selectForm.HidePickerOption = True
        If DueDate IsNot Nothing Then
            selectForm.SetDate(DueDate.DateTypeInteger, DueDate.Value)
        End If

        If selectForm.ShowDialog() = DialogResult.OK Then
            DueDate = New GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate(selectForm.DateType, selectForm.DateValue)
            ValidateAll(False)
        End If
    End Sub

    Protected Overrides Sub FillLabels()
        ' The base labels are set first, and then the window text and field captions are
        ' overwritten with localized strings looked up by key.
        MyBase.FillLabels()
        Text = Fundamentals.Label.GetLabel("@Workflow_CreateTaskActivity")
        SubjectLabelX.Text = Fundamentals.Label.GetLabel("@General_Subject")
        TitleLabelX.Text = Fundamentals.Label.GetLabel("@GartaNiaControl_FormTitle")
        SendEmailLabelX.Text = Fundamentals.Label.GetLabel("@General_SendMail")
        TaskListLabelX.Text = Fundamentals.Label.GetLabel("@TaskList_TaskList")
        TaskTypeLabelX.Text = Fundamentals.Label.GetLabel("@Task_TaskType")
        UserListTabItem.Text = Fundamentals.Label.GetLabel("@Workflow_UserList")
        UserListPublisherListEditor.PublisherColumnName = Fundamentals.Label.GetLabel("@General_User")
        UserListPublisherListEditor.PublisherName = Fundamentals.Label.GetLabel("@General_UserLowCase")
        UserListPublisherListEditor.AddEditDialogHeader = Fundamentals.Label.GetLabel("@Workflow_UserEditor")
        StartDateLabelX.Text = Fundamentals.Label.GetLabel("@Task_StartDate")
        DueDateLabelX.Text = Fundamentals.Label.GetLabel("@General_DueDate")


    End Sub
    Private Sub FillControls()
        ' ValueMember and DisplayMember use TaskTypeId, TaskListId and Name, so the items are the
        ' loaded TaskType and TaskList objects that the id setters and getters cast to.
        TaskTypeComboBoxEx.Items.Clear()
        With TaskTypeComboBoxEx
            .Items.Clear()
            .ValueMember = "TaskTypeId"
            .DisplayMember = "Name"
            .DataSource = Fundamentals.Model.Notification.TaskType.LoadAll(My.Application.Provider)
            .Refresh()
        End With
        With TaskListComboBoxEx
            .Items.Clear()
            .ValueMember = "TaskListId"
            .DisplayMember = "Name"
            .DataSource = Fundamentals.Model.Notification.TaskList.LoadAll(My.Application.Provider)
            .Refresh()
        End With
    End Sub
    Protected Overrides Function IsDerivedValid() As Boolean
        ' Every check runs, rather than stopping at the first failure, so all invalid fields get a
        ' message and the result is False if any check fails.
        Dim allValid As Boolean = True
        If String.IsNullOrEmpty(StartDateTextBoxX.Text) Then
            ErrorProvider.SetError(StartDateTableLayoutPanel, Fundamentals.Label.GetLabel("@Workflow_StartDateMustBeSet"))
            allValid = False
        ElseIf (Not StartDate Is Nothing) AndAlso StartDate.CompareTo(DueDate) > 0 Then
            ErrorProvider.SetError(StartDateTableLayoutPanel, Fundamentals.Label.GetLabel("@Task_DueDateBeforeStartDate"))
            allValid = False
        End If

        ' The task type, task list and due date errors all go to DueDateTableLayoutPanel, and
        ' ErrorProvider keeps one message per control, so the last failing check's text wins; for
        ' example, a missing task type plus an empty due date shows only the due date message.
        If TaskTypeId <= 0 Then
            ErrorProvider.SetError(DueDateTableLayoutPanel, Fundamentals.Label.GetLabel("@General_TaskTypeMustBeSelected"))
            allValid = False
        End If
        If TaskListId <= 0 Then
            ErrorProvider.SetError(DueDateTableLayoutPanel, Fundamentals.Label.GetLabel("@General_TaskListMustBeSelected"))
            allValid = False
        End If

        If String.IsNullOrEmpty(DueDateTextBoxX.Text) Then
            ErrorProvider.SetError(DueDateTableLayoutPanel, Fundamentals.Label.GetLabel("@General_DueDataMustBeSeleced"))
            allValid = False
        ElseIf (Not DueDate Is Nothing) AndAlso DueDate.CompareTo(StartDate) < 0 Then
            ErrorProvider.SetError(DueDateTableLayoutPanel, Fundamentals.Label.GetLabel("@Task_DueDateBeforeStartDate"))
            allValid = False
        End If
        ' The subject and title are required, and their errors are placed on the editors
        ' themselves.
        If String.IsNullOrEmpty(SubjectTaggedTextEditor.TaggedText) Then
            ErrorProvider.SetError(SubjectTaggedTextEditor, Fundamentals.Label.GetLabel("@General_TaskSubjectMustBeFilledIn"))
            allValid = False
        End If
        If String.IsNullOrEmpty(TitleTaggedTextEditor.TaggedText) Then
            ErrorProvider.SetError(TitleTaggedTextEditor, Fundamentals.Label.GetLabel("@ImportEmailWizard_TitleCannotBeEmpty"))
            allValid = False
        End If
        Return allValid
    End Function

    ''' <summary>
    ''' One handler serves user-list changes and both editors' CustomValidating events; after
    ''' revalidating, it applies the same non-empty-list rule as the PublisherList setter to the
    ''' send-email checkbox.
    ''' </summary>
    Private Sub UserListPublisherListEditor_DataChanged() Handles UserListPublisherListEditor.DataChanged, SubjectTaggedTextEditor.CustomValidating, TitleTaggedTextEditor.CustomValidating
        ValidateAll(False)
        SendEmailCheckBoxX.Enabled = (Not UserListPublisherListEditor.PublisherList Is Nothing AndAlso UserListPublisherListEditor.PublisherList.Count > 0)
    End Sub

End Class
End Namespace
