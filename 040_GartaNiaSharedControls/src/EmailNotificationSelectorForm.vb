' Provides a modal dialog for editing an e-mail notification: its recipients, sender, subject,
' body, link-attachment flags and the rule that decides when it is sent. On Load the form fills
' its lists, then either applies defaults or pushes the supplied notification into the controls,
' validates, and initializes the tagged text editors with the table and workflow version
' properties. The EmailNotification property reads by building a new object from the controls and
' writes by copying an object's fields into them. UpdateCurrentValues is the single mapping from
' controls back to a notification. Pressing OK writes the edited values into the notification
' passed to the constructor, so the caller sees the changes in its own instance.
Option Compare Text
Option Strict On
Option Explicit On
Option Infer Off
Imports GartaNia.Fundamentals.Enums.Workflow
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common
Imports GartaNia.SharedControls.Common
Imports GartaNia.Fundamentals.Enums
Imports DevComponents.DotNetBar
Imports GartaNia.Fundamentals

''' <summary>
''' The dialog is confirmed through OkButtonX, which ValidateAll keeps disabled until the recipient
''' and sender checks pass.
''' </summary>
Public Class EmailNotificationSelectorForm

    ''' <summary>
    ''' Set once FormText is assigned, marking that the title came from the caller.
    ''' </summary>
    Private _IsFormTextSet As Boolean

    ''' <summary>
    ''' The notification supplied by the caller. Load uses it to choose between defaults and loading
    ''' values, and OK writes into this same object.
    ''' </summary>
    Private _EmailNotificationOldValue As EmailNotification

    Private _EmailNotification As EmailNotification

    Private _TableId As TableId

    Private _WorkflowVersionProperties As GartaNiaObjectList(Of WorkflowVersionProperty)

    ''' <summary>
    ''' Delegates to the two-argument constructor, then keeps the notification for Load to display
    ''' and for OK to update. Enter is mapped to OK by default.
    ''' </summary>
    Sub New(tableId As TableId, emailNotification As EmailNotification, workflowVersionProperties As GartaNiaObjectList(Of WorkflowVersionProperty))
        Me.New(tableId, workflowVersionProperties)
        _EmailNotificationOldValue = emailNotification
        Me.AcceptButton = OkButtonX
    End Sub

    <Xml.Serialization.XmlIgnore(), System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    Private Property NotificationDateTypeSelected As NotificationDateType
        Get
            ' With no selection this yields the enum's default (zero) value instead of failing on
            ' the cast.
            Return If(DateTypeComboBoxEx.SelectedItem Is Nothing, Nothing, CType(DateTypeComboBoxEx.SelectedItem, ComboBoxItem(Of NotificationDateType)).Value)
        End Get
        Set(value As NotificationDateType)
            ' Selects the first item whose value equals the requested type. If none matches, the
            ' current selection is left unchanged.
            For Each i As ComboBoxItem(Of NotificationDateType) In DateTypeComboBoxEx.Items
                If i.Value = value Then
                    DateTypeComboBoxEx.SelectedItem = i
                    Exit For
                End If
            Next
        End Set
    End Property

    <Xml.Serialization.XmlIgnore(), System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    Private Property DateFieldNameSelected As String
        Get
            ' Returns Nothing when no date field is chosen, and that Nothing is what gets stored
            ' as DateFieldName.
            Return If(DatePickerComboBoxEx.SelectedItem Is Nothing, Nothing, CType(DatePickerComboBoxEx.SelectedItem, ComboBoxItem(Of Field)).Value.Name)
        End Get
        Set(value As String)
            For Each i As ComboBoxItem(Of Field) In DatePickerComboBoxEx.Items
                ' Because of Option Compare Text, this name comparison ignores case, so "DueOn"
                ' would select a field named "dueon".
                If i.Value.Name = value Then
                    DatePickerComboBoxEx.SelectedItem = i
                    Exit For
                End If
            Next
        End Set
    End Property

    <Xml.Serialization.XmlIgnore(), System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property EmailNotification As EmailNotification
        Get
            ' Each read builds a fresh object, so a caller gets a snapshot that later edits in the
            ' dialog do not change.
            Dim notification As New EmailNotification
            UpdateCurrentValues(notification)
            Return notification
        End Get
        Set(value As EmailNotification)
            ' Nothing resets only the date type and sender to defaults. The other controls keep
            ' what they show.
            If value Is Nothing Then
                SetDefaultValue()
            Else
                AttachDnoLinkCheckBoxX.Checked = value.AttachDnoLink
                AttachDnoLinkToCreatedObjectCheckBoxX.Checked = value.AttachDnoLinkToCreatedObject
                PublisherListEditor.PublisherList = value.EmailRecipients
                IsBodyHtmlCheckBoxX.Checked = value.IsBodyHtml
                SubjectTaggedTextEditor.TaggedText = value.Subject
                ' The date type is set before the field name and days. Changing the selection
                ' raises SelectedIndexChanged, which enables or disables the date field and days
                ' controls.
                NotificationDateTypeSelected = value.NotificationDateType
                DateFieldNameSelected = value.DateFieldName
                DaysIntegerInput.Value = value.Days
                SenderPublisherSelector.SetPublisherInformation(value.EmailSender.PublisherType, value.EmailSender.PublisherIdentifier)
                ' The body goes through HtmlText or SimpleText according to the flag, mirroring
                ' how UpdateCurrentValues reads it back.
                If value.IsBodyHtml Then
                    BodyTaggedTextEditor.HtmlText = value.Body
                Else
                    BodyTaggedTextEditor.SimpleText = value.Body
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Shadows the base Text so that assigning a title also records it in _IsFormTextSet.
    ''' </summary>
    <Xml.Serialization.XmlIgnore(), System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FormText As String
        Get
            Return Me.Text
        End Get
        Set(value As String)
            MyBase.Text = value
            _IsFormTextSet = True
        End Set
    End Property

    Public Property TableId As TableId
        Get
            Return _TableId
        End Get
        Set(value As TableId)
            _TableId = value
        End Set
    End Property

    <Xml.Serialization.XmlIgnore(), System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property WorkflowVersionProperties As GartaNiaObjectList(Of WorkflowVersionProperty)
        Get
            Return _WorkflowVersionProperties
        End Get
    End Property

    Private Sub UpdateCurrentValues(emailNotification As EmailNotification)
        ' Copies every editable control into the target. This is used both by the
        ' EmailNotification getter and by OK to write into the caller's object.
        emailNotification.AttachDnoLink = AttachDnoLinkCheckBoxX.Checked
        emailNotification.AttachDnoLinkToCreatedObject = AttachDnoLinkToCreatedObjectCheckBoxX.Checked
        emailNotification.EmailRecipients = PublisherListEditor.PublisherList
        emailNotification.IsBodyHtml = IsBodyHtmlCheckBoxX.Checked
        emailNotification.Subject = SubjectTaggedTextEditor.TaggedText
        emailNotification.NotificationDateType = NotificationDateTypeSelected
        emailNotification.DateFieldName = DateFieldNameSelected
        ' Days is stored even when its input is disabled, so an earlier value survives switching
        ' to a date type that ignores it.
        emailNotification.Days = DaysIntegerInput.Value

        ' Only the sender's type and identifier are kept. The other two constructor arguments are
        ' passed as Nothing.
        emailNotification.EmailSender = New PublisherInformation(SenderPublisherSelector.PublisherType, SenderPublisherSelector.PublisherIdentifier, Nothing, Nothing)
        If emailNotification.IsBodyHtml Then
            emailNotification.Body = BodyTaggedTextEditor.HtmlText
        Else
            emailNotification.Body = BodyTaggedTextEditor.SimpleText
        End If
    End Sub

    Public Sub SetDefaultValue()
        ' DueDate is the default schedule and the current user is the default sender.
        NotificationDateTypeSelected = NotificationDateType.DueDate
        SenderPublisherSelector.SetPublisherInformation(PublisherType.CurrentUser, Nothing)
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OkButtonX.Click
        ' When no original object was supplied, nothing is written here, and the edited values are
        ' available only through the EmailNotification property.
        If _EmailNotificationOldValue IsNot Nothing Then UpdateCurrentValues(_EmailNotificationOldValue)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles CancelButtonX.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub EmailNotificationSelectorForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Everything below needs runtime services such as the label lookup and
        ' My.Application.Provider, so it runs only outside the designer.
        If Not Me.DesignMode Then
            LoadLabels()
            ' Lists are filled before values are applied, because the selection setters can only
            ' pick items that already exist.
            FillControls()
            If _EmailNotificationOldValue Is Nothing Then
                SetDefaultValue()
            Else
                EmailNotification = _EmailNotificationOldValue
            End If
            ' Validation runs after the values are in place, so the OK button and error icons
            ' match the loaded notification.
            ValidateAll()
            ' The editors get the table and workflow version properties only after the subject and
            ' body text have been assigned.
            SubjectTaggedTextEditor.Initialize(Me.TableId, Me.WorkflowVersionProperties)
            BodyTaggedTextEditor.Initialize(Me.TableId, Me.WorkflowVersionProperties)
        End If
    End Sub

    Private AvailableDateTypes() As NotificationDateType

    Private Sub DateTypeComboBoxEx_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DateTypeComboBoxEx.SelectedIndexChanged
        ' For example, DateFieldPlusAmountOfDays enables both the date field and the days input.
        ' PlannedExpiryDateMinusAmountOfDays enables only the days input. DueDate falls to Case
        ' Else and disables both.
        Select Case NotificationDateTypeSelected
            Case NotificationDateType.DateFieldMinusAmountOfDays, NotificationDateType.DateFieldPlusAmountOfDays
                DatePickerComboBoxEx.Enabled = True
                DaysIntegerInput.Enabled = True

            Case NotificationDateType.PlannedActivationDateMinusAmountOfDays, NotificationDateType.PlannedExpiryDateMinusAmountOfDays
                DatePickerComboBoxEx.Enabled = False
                DaysIntegerInput.Enabled = True

            Case Else
                DatePickerComboBoxEx.Enabled = False
                DaysIntegerInput.Enabled = False

        End Select

    End Sub

    Public Sub LoadLabels()
        SubjectLabelX.Text = GartaNia.Fundamentals.Label.GetLabel("@General_Subject")
        BodyLabelX.Text = GartaNia.Fundamentals.Label.GetLabel("@Workflow_Body")
        IsBodyHtmlLabelX.Text = GartaNia.Fundamentals.Label.GetLabel("@General_HTMLBody")
        AttachDnoLinkLabelX.Text = GartaNia.Fundamentals.Label.GetLabel("@General_AttachDNOLink")
        DaysLabelX.Text = GartaNia.Fundamentals.Label.GetLabel("@General_DaysAmount")
        SenderPublisherSelector.LabelText = GartaNia.Fundamentals.Label.GetLabel("@MailList_Sender")
        AttachDnoLinkCheckBoxX.Text = GartaNia.Fundamentals.Label.GetLabel("@Workflow_ToBaseObject")
        AttachDnoLinkToCreatedObjectCheckBoxX.Text = GartaNia.Fundamentals.Label.GetLabel("@Workflow_ToAssignedTask")

        ' The recipient editor takes three captions: its column header, the item name and the
        ' header of its add/edit dialog.
        PublisherListEditor.PublisherColumnName = GartaNia.Fundamentals.Label.GetLabel("@workflow_recipient")
        PublisherListEditor.PublisherName = GartaNia.Fundamentals.Label.GetLabel("@General_Recipient")
        PublisherListEditor.AddEditDialogHeader = GartaNia.Fundamentals.Label.GetLabel("@workflow_recipienteditor")

        DateSourceLabelX.Text = GartaNia.Fundamentals.Label.GetLabel("@Workflow_DateMetafield")
    End Sub

    Private Sub FillControls()
        ' Clearing first keeps repeated calls from duplicating entries.
        DateTypeComboBoxEx.Items.Clear()
        ' Adds one item per entry in AvailableDateTypes, with a display label derived from the
        ' enum value.
        For Each i As NotificationDateType In AvailableDateTypes
            DateTypeComboBoxEx.Items.Add(New ComboBoxItem(Of NotificationDateType)(i, Common.EnumValueToLabel.EnumValueToString(i)))

        Next
        ' Offers every date-type field from the provider as a source for the relative date. Each
        ' item shows the field's label and keeps the Field so it can be found by name.
        Dim dateFields As GartaNiaObjectList(Of Field) = Field.LoadByType(My.Application.Provider, BaseFieldType.DateField)
        DatePickerComboBoxEx.Items.Clear()
        For Each i As Field In dateFields
            DatePickerComboBoxEx.Items.Add(New ComboBoxItem(Of Field)(i, i.Label))
        Next
        DatePickerComboBoxEx.Refresh()
    End Sub

    Private Function ValidateAll() As Boolean
        ' Old error icons are cleared first, so a control that has become valid loses its icon.
        ErrorProvider.Clear()
        Dim result As Boolean = True

        ' At least one recipient is required.
        If PublisherListEditor.PublisherList.Count = 0 Then
            result = False
            ErrorProvider.SetError(PublisherListEditor, GartaNia.Fundamentals.Label.GetLabel("@General_RecipientRequired"))
        End If

        If Not SenderPublisherSelector.IsValid Then
            result = False
            ' Prefers the selector's own message and falls back to a generic sender-required label
            ' when it has none.
            Dim message As String = If(String.IsNullOrEmpty(SenderPublisherSelector.ErrorMessage), GartaNia.Fundamentals.Label.GetLabel("@General_SenderRequired"), SenderPublisherSelector.ErrorMessage)
            ErrorProvider.SetError(SenderPublisherSelector, message)
        End If

        ' OK is enabled only when both checks pass, so the dialog cannot be confirmed through that
        ' button while either check fails.
        OkButtonX.Enabled = result
        Return result
    End Function

    ''' <summary>
    ''' Revalidates whenever the recipients or the sender change, keeping the OK button state
    ''' current.
    ''' </summary>
    Private Sub Field_DataChanged() Handles PublisherListEditor.DataChanged, SenderPublisherSelector.ValueChanged
        ValidateAll()
    End Sub

    Private Sub BodyTaggedTextEditor_Leave(sender As Object, e As EventArgs) Handles BodyTaggedTextEditor.Leave
        ' Restores Enter as the OK shortcut once focus leaves the body editor.
        Me.AcceptButton = OkButtonX
    End Sub

    Private Sub BodyTaggedTextEditor_GotFocus(sender As Object, e As EventArgs) Handles BodyTaggedTextEditor.Enter
        ' While the body editor has focus, the accept button is removed so that pressing Enter
        ' stays in the editor instead of clicking OK.
        Me.AcceptButton = Nothing
    End Sub

End Class
