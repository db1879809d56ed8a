' A modal dialog for editing an email notification: its recipients, subject, plain or HTML body,
' whether a link is attached, and when to notify. The timing can be on activation, a number of
' days relative to a date-picker field, or a number of days without such a field. On load it sets
' the captions, fills the combo boxes, and then applies either the defaults or the notification
' passed to the constructor. It then validates and initializes both tagged-text editors with the
' table id and the workflow version properties. The EmailNotification getter builds a new object
' from the controls on every call, while OK writes the control values back into the passed-in
' object. With Option Compare Text, string "=" comparisons ignore case, so date-field names match
' case-insensitively.
Option Compare Text

Imports CommonEnums
Imports GartaNia.Client
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.Fundamentals.Enums.Workflow
Imports GartaNia.Fundamentals
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common

Public Class EmailEditor
    Inherits DevComponents.DotNetBar.Office2007Form

    ''' <summary>
    ''' Becomes True only when FormText is assigned.
    ''' </summary>
    Private _IsFormTextSet As Boolean = False
    ''' <summary>
    ''' The notification handed to the constructor; OK overwrites its fields in place. It stays
    ''' Nothing when the form is built from a table id alone.
    ''' </summary>
    Private _EmailNotificationOldValue As EmailNotification
    Private _EmailNotification As EmailNotification
    Private _TableId As TableId
	Private _WorkflowVersionProperties As GartaNiaObjectList(Of WorkflowVersionProperty)

    ''' <summary>
    ''' Fixes both which timing options the date-type combo offers and their order.
    ''' </summary>
    Private ReadOnly AvailableDateTypes As NotificationDateType() = New NotificationDateType() {NotificationDateType.DateActivated, NotificationDateType.AfterDatePickerMetaField, NotificationDateType.AfterDateActivatedWithoutDatePickerMetafield, NotificationDateType.BeforeDatePickerMetaField, NotificationDateType.RelativeToDateWithoutDatePickerMetaField}

#Region "Constructor"
    ''' <summary>
    ''' Initializes a new instance of the <see cref="EmailEditor"/> class with the possibility
    ''' to load a preexisting email notification object.
    ''' </summary>
	Public Sub New(tableId As TableId, emailNotification As EmailNotification, workflowVersionProperties As GartaNiaObjectList(Of WorkflowVersionProperty))
		' Chaining first runs InitializeComponent and stores the table id; the two fields set here
		' are read later, in the Load handler.
		Me.New(tableId)
		_EmailNotificationOldValue = emailNotification
		_WorkflowVersionProperties = workflowVersionProperties
    End Sub

    Public Sub New(tableId As TableId)
        MyBase.New()
        InitializeComponent()
        Me.Icon = GartaNia.Client.Common.MyApplication.GetGartaNiaIcon
        Me.TableId = tableId
    End Sub
#End Region

#Region "Private Properties"
    <Xml.Serialization.XmlIgnore()> _
    <ComponentModel.Browsable(False)> _
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Private Property NotificationDateTypeSelected As NotificationDateType
        Get
            ' With no selection this yields the enum value 0 rather than failing on the cast.
            If DateTypeComboBoxEx.SelectedItem Is Nothing Then
                Return 0
            Else
                Return DirectCast(DateTypeComboBoxEx.SelectedItem, ComboBoxItem(Of NotificationDateType)).Value
            End If
        End Get
        Set(value As NotificationDateType)
            ' Selects the first item whose value matches. If none matches, the selection is left
            ' as it was. A change raises SelectedIndexChanged, which refreshes which timing
            ' controls are enabled.
            For Each item As ComboBoxItem(Of NotificationDateType) In DateTypeComboBoxEx.Items
                If item.Value = value Then
                    DateTypeComboBoxEx.SelectedItem = item
                    Exit For
                End If
            Next
        End Set
    End Property

    <Xml.Serialization.XmlIgnore()> _
    <ComponentModel.Browsable(False)> _
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Private Property DateFieldNameSelected As String
        Get
            ' Nothing means no date field is chosen, which is what is stored in DateFieldName.
            If DatePickerComboBoxEx.SelectedItem Is Nothing Then
                Return Nothing
            Else
				Dim selectedItem = DirectCast(DatePickerComboBoxEx.SelectedItem, ComboBoxItem(Of Field))
				Return selectedItem.Value.Name
            End If
        End Get
		Set(value As String)
			' Works only after FillControls has added the fields. The names are compared without
			' regard to case, and an unknown name leaves the selection unchanged.
			For Each item As ComboBoxItem(Of Field) In DatePickerComboBoxEx.Items
				If item.Value.Name = value Then
					DatePickerComboBoxEx.SelectedItem = item
					Exit For
				End If
			Next
        End Set
    End Property
#End Region

#Region "Public Properties"
    <Xml.Serialization.XmlIgnore()> _
    <ComponentModel.Browsable(False)> _
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property EmailNotification As EmailNotification
        Get
            ' A new object is returned on each read, so the original notification passed in is not
            ' changed by reading this property.
            Dim newNotification As New EmailNotification
            UpdateCurrentValues(newNotification)
            Return newNotification
        End Get
        Set(value As EmailNotification)
            ' Nothing resets only the date type; the recipients, subject, body and days keep their
            ' current values.
            If value Is Nothing Then
                SetDefaultValue()
            Else
                AttachDnoLinkCheckBoxX.Checked = value.AttachDnoLink
                PublisherListEditor.PublisherList = value.EmailRecipients
                IsBodyHtmlCheckBoxX.Checked = value.IsBodyHtml
                SubjectTaggedTextEditor.TaggedText = value.Subject

                ' Assigning the date type fires the combo's change handler, so the date-field and
                ' days controls are enabled or disabled to match the loaded value.
                NotificationDateTypeSelected = value.NotificationDateType
                DateFieldNameSelected = value.DateFieldName
                DaysIntegerInput.Value = value.Days

                ' The stored IsBodyHtml flag decides whether the body goes into the editor's HTML
                ' or its plain-text property.
                If value.IsBodyHtml Then
                    BodyTaggedTextEditor.HtmlText = value.Body
                Else
                    BodyTaggedTextEditor.SimpleText = value.Body
                End If
            End If
        End Set
    End Property

    <Xml.Serialization.XmlIgnore()> _
    <ComponentModel.Browsable(False)> _
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FormText As String
        Get
            Return MyBase.Text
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

    <Xml.Serialization.XmlIgnore()> _
    <ComponentModel.Browsable(False)> _
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property WorkflowVersionProperties As GartaNiaObjectList(Of WorkflowVersionProperty)
		Get
			Return _WorkflowVersionProperties
		End Get
	End Property

#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Shared by the EmailNotification getter and the OK handler. The body is read from HtmlText or
    ''' SimpleText, according to the checkbox state at the moment of the call.
    ''' </summary>
    Private Sub UpdateCurrentValues(emailNotification As EmailNotification)
        emailNotification.AttachDnoLink = AttachDnoLinkCheckBoxX.Checked
        emailNotification.EmailRecipients = PublisherListEditor.PublisherList
        emailNotification.IsBodyHtml = IsBodyHtmlCheckBoxX.Checked
        emailNotification.Subject = SubjectTaggedTextEditor.TaggedText

        emailNotification.NotificationDateType = NotificationDateTypeSelected
        emailNotification.DateFieldName = DateFieldNameSelected
        emailNotification.Days = DaysIntegerInput.Value

        If emailNotification.IsBodyHtml Then
            emailNotification.Body = BodyTaggedTextEditor.HtmlText
        Else
            emailNotification.Body = BodyTaggedTextEditor.SimpleText
        End If
    End Sub
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Used when no notification is given; the default timing is notification on activation.
    ''' </summary>
    Public Sub SetDefaultValue()
        NotificationDateTypeSelected = NotificationDateType.DateActivated
    End Sub
#End Region

#Region "Event Handlers"
    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OkButtonX.Click
        ' Without an original object, OK only sets the result; the caller must read
        ' EmailNotification to obtain the edited values.
        If _EmailNotificationOldValue IsNot Nothing Then
            UpdateCurrentValues(_EmailNotificationOldValue)
        End If
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles CancelButtonX.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

	Private Sub EmailEditor_Load(sender As Object, e As EventArgs) Handles Me.Load
		' Skipped in the designer so that label lookups and the field query do not run at design
		' time.
		If Not Me.DesignMode Then
			LoadLabels()
			' The combos must be filled before values are assigned, because the selection setters
			' search the existing items.
			FillControls()
			If _EmailNotificationOldValue Is Nothing Then
				SetDefaultValue()
			Else
				Me.EmailNotification = _EmailNotificationOldValue
			End If
			' Sets the initial enabled state of OK from the recipients just loaded.
			ValidateAll()
			' WorkflowVersionProperties is Nothing when the single-argument constructor was used.
			Me.SubjectTaggedTextEditor.Initialize(Me.TableId, WorkflowVersionProperties)
			BodyTaggedTextEditor.Initialize(Me.TableId, WorkflowVersionProperties)
		End If
	End Sub

    Private Sub DateTypeComboBoxEx_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DateTypeComboBoxEx.SelectedIndexChanged
        ' Each timing value maps to an enable state. For example, BeforeDatePickerMetaField
        ' enables both the field combo and the days input;
        ' RelativeToDateWithoutDatePickerMetaField enables only the days input; DateActivated
        ' disables both.
        Select Case NotificationDateTypeSelected
            Case NotificationDateType.BeforeDatePickerMetaField,
                    NotificationDateType.AfterDatePickerMetaField
                'Enable this controls 
                DatePickerComboBoxEx.Enabled = True
                DaysIntegerInput.Enabled = True
            Case NotificationDateType.AfterDateActivatedWithoutDatePickerMetafield,
                    NotificationDateType.RelativeToDateWithoutDatePickerMetaField
                'Only the numeric control should be enabled;
                DatePickerComboBoxEx.Enabled = False
                DaysIntegerInput.Enabled = True
            Case Else
                'Disable this controls 
                DatePickerComboBoxEx.Enabled = False
                DaysIntegerInput.Enabled = False
        End Select
    End Sub
#End Region

#Region "Public Methods"
    Public Sub LoadLabels()
        SubjectLabelX.Text = Fundamentals.Label.GetLabel("@General_Subject")
        BodyLabelX.Text = Fundamentals.Label.GetLabel("@Workflow_Body")
        IsBodyHtmlLabelX.Text = Fundamentals.Label.GetLabel("@General_HTMLBody")
        AttachDnoLinkLabelX.Text = Fundamentals.Label.GetLabel("@General_AttachDNOLink")
        DaysLabelX.Text = Fundamentals.Label.GetLabel("@General_DaysAmount")
        PublisherListEditor.PublisherColumnName = Fundamentals.Label.GetLabel("@workflow_recipient")
        PublisherListEditor.PublisherName = Fundamentals.Label.GetLabel("@General_Recipient")
        PublisherListEditor.AddEditDialogHeader = Fundamentals.Label.GetLabel("@workflow_recipienteditor")
        'DateType
        DateTypeLabelX.Text = Fundamentals.Label.GetLabel("@Workflow_WhenToNotify")
    End Sub
#End Region

#Region "Private Methods" 
    Private Sub FillControls()

        'DateType
        DateTypeComboBoxEx.Items.Clear()
        For Each _activationEvent As NotificationDateType In AvailableDateTypes
            ' Each item keeps the enum value and shows the text produced by EnumValueToString for
            ' it.
            DateTypeComboBoxEx.Items.Add(New ComboBoxItem(Of NotificationDateType)(_activationEvent, Common.EnumValueToLabel.EnumValueToString(_activationEvent)))
        Next

        'DatePicker MetaFields
        Dim fieldList As GartaNiaObjectList(Of Field) = Field.LoadByType(My.Application.Provider, BaseFieldType.DatePicker)

        'get the datepicker list
        DatePickerComboBoxEx.Items.Clear()
        ' Every date-picker field of the provider is listed by its label, and the Field object is
        ' kept for lookup by name.
        For Each dateField As Field In fieldList
            DatePickerComboBoxEx.Items.Add(New ComboBoxItem(Of Field)(dateField, dateField.Label))
        Next
        DatePickerComboBoxEx.Refresh()
    End Sub


    ''' <summary>
    ''' The only rule checked is that at least one recipient exists. If none does, the recipient
    ''' editor is flagged with an error and OK is disabled. Earlier errors are cleared first, so a
    ''' fixed list removes the mark.
    ''' </summary>
    Private Function ValidateAll() As Boolean
        ErrorProvider.Clear()
        Dim ok As Boolean = True
        If PublisherListEditor.PublisherList.Count = 0 Then
            ok = False
            ErrorProvider.SetError(PublisherListEditor, Fundamentals.Label.GetLabel("@General_RecipientRequired"))
        End If


        OkButtonX.Enabled = ok
    End Function

    ''' <summary>
    ''' Re-runs validation on each recipient-list change, so OK becomes available as soon as the
    ''' first recipient is added.
    ''' </summary>
    Private Sub PublisherListEditor_DataChanged() Handles PublisherListEditor.DataChanged
        ValidateAll()
    End Sub
#End Region
End Class
