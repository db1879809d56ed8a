' Provides a user control for editing an e-mail definition: subject, a plain or HTML body,
' To/CC/BCC recipient lists, which attachment to send, and whether to attach links. Data comes in
' through the GartaNiaEmail setter, which pushes each member into its child control. It goes out
' through the getter, which reads the controls back into a new object. The host sets TableId
' before calling Initialize, and calls SetWhatToSend to fill and select the attachment combo box.
' Optional controls such as that combo box, the HTML check box and the link check boxes appear
' only once their value is assigned.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Dal
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Workflow
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.SharedControls.Common
Imports GartaNia.Workflow.Common
Imports GartaNia.Workflow.Enums
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common
Imports DevComponents.DotNetBar.SuperTabStripStyle
Imports GartaNia.Client.Dal
Imports GartaNia.Fundamentals.Model

Public Class GartaNiaEmailEditor


#Region "Event Declarations"
    ''' <summary>
    ''' Raised only when the To recipient list reports a change; edits to subject, body, CC or BCC
    ''' do not raise it.
    ''' </summary>
    Public Event DataChanged()
    ''' <summary>
    ''' Forwarded from the body editor's Leave event with the original sender and arguments.
    ''' </summary>
    Public Event EditorLeave(sender As Object, e As EventArgs)
    Public Event EditorEnter(sender As Object, e As EventArgs)
#End Region


#Region "Private Members"
    ''' <summary>
    ''' Passed to both child editors in Initialize, so it has to be assigned before Initialize is
    ''' called.
    ''' </summary>
    Private _TableId As Fundamentals.Enums.TableId
    Private _GartaNiaEmail As GartaNiaEmail
    ''' <summary>
    ''' Attachment types offered in the combo box; SetWhatToSend fills it with a default set when it
    ''' is still Nothing.
    ''' </summary>
    Private _AvailableAttachmentTypeList As Fundamentals.Enums.Workflow.GartaniaEmailAttachmentType()
    ''' <summary>
    ''' Read only when SetWhatToSend builds the default list, where it adds LetterPdf as a third
    ''' choice.
    ''' </summary>
    Private _SendAsPdfAvailable As Boolean

#End Region

#Region "Constructor"
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub
#End Region

#Region "Public Properties"
    <Xml.Serialization.XmlIgnore(), ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property TableId As TableId
        Set(value As TableId)
            _TableId = value
        End Set
        Get
            Return _TableId
        End Get
    End Property

    <Xml.Serialization.XmlIgnore(), ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property GartaNiaEmail As GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaEmail
        Set(value As GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaEmail)
            ' The value is dereferenced right below, so it must not be Nothing.
            _GartaNiaEmail = value
            Subject = value.Subject
            ' IsBodyHtml has to be set before Body, because the Body setter writes to HtmlText or
            ' SimpleText depending on this check box.
            IsBodyHtml = value.IsBodyHtml
            Body = value.Body
            ToRecipients = value.To
            CCRecipients = value.Cc
            BCCRecipients = value.Bcc
        End Set
        Get
            ' Builds a new instance from the controls with only these six members filled. The
            ' object given to the setter is kept in _GartaNiaEmail but is not what is returned.
            Return New GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaEmail() With {.Subject = Subject, .IsBodyHtml = IsBodyHtml, .Body = Body, .To = ToRecipients, .Cc = CCRecipients, .Bcc = BCCRecipients}
        End Get
    End Property

    ''' <summary>
    ''' Read by callers, but set only inside the control through SetWhatToSend, which makes sure the
    ''' combo box holds items first.
    ''' </summary>
    <Xml.Serialization.XmlIgnore(), ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property WhatToSend As Fundamentals.Enums.Workflow.GartaniaEmailAttachmentType
        Private Set(value As Fundamentals.Enums.Workflow.GartaniaEmailAttachmentType)

            ' Selects the first item whose enum value equals the requested one.
            For Each item As ComboBoxItem(Of Fundamentals.Enums.Workflow.GartaniaEmailAttachmentType) In WhatToSendComboBoxEx.Items
                If CType(item, ComboBoxItem(Of Fundamentals.Enums.Workflow.GartaniaEmailAttachmentType)).Value = value Then
                    WhatToSendComboBoxEx.SelectedItem = item
                    Exit For
                End If
            Next
            ' Falls back to the first item only when nothing is selected yet. If an earlier
            ' selection exists and the new value is not in the list, the earlier selection stays.
            If WhatToSendComboBoxEx.SelectedIndex < 0 AndAlso WhatToSendComboBoxEx.Items.Count > 0 Then WhatToSendComboBoxEx.SelectedItem = WhatToSendComboBoxEx.Items.Item(0)
            WhatToSendVisible = True
            WhatToSendComboBoxEx.Refresh()
        End Set
        Get
            ' Returning Nothing from an enum-typed property yields the enum's default (zero)
            ' value.
            If WhatToSendComboBoxEx.SelectedItem Is Nothing Then Return Nothing
            Return CType(WhatToSendComboBoxEx.SelectedItem, ComboBoxItem(Of Fundamentals.Enums.Workflow.GartaniaEmailAttachmentType)).Value
        End Get
    End Property

    <Xml.Serialization.XmlIgnore(), ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property AttachDnoLink As Boolean
        Get
            Return AttachDnoLinkCheckBoxX.Checked
        End Get
        Set(value As Boolean)
            ' Assigning any value, True or False, also makes the shared link label and this check
            ' box visible, so the option appears only for callers that set it.
            AttachDnoLinkCheckBoxX.Checked = value
            AttachDnoLinkVisible = True
            AttachDnoLinkCheckBoxX.Visible = True
        End Set
    End Property

    <Xml.Serialization.XmlIgnore(), ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property AttachDnoInstanceLink As Boolean
        Get
            Return AttachDnoInstanceLinkCheckBoxX.Checked
        End Get
        Set(value As Boolean)
            ' Shows the same shared link label as AttachDnoLink, plus its own check box.
            AttachDnoInstanceLinkCheckBoxX.Checked = value
            AttachDnoLinkVisible = True
            AttachDnoInstanceLinkCheckBoxX.Visible = True
        End Set
    End Property

    <Xml.Serialization.XmlIgnore(), ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property CCRecipientsVisible As Boolean
        Get
            ' Hiding the tab hides the CC list from the user, but the CC recipients are still read
            ' and written through the GartaNiaEmail property.
            Return CCTabItem.Visible
        End Get
        Set(value As Boolean)
            CCTabItem.Visible = value
        End Set
    End Property

    <Xml.Serialization.XmlIgnore(), ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property BCCRecipientsVisible As Boolean
        Get
            Return BCCTabItem.Visible
        End Get
        Set(value As Boolean)
            BCCTabItem.Visible = value
        End Set
    End Property

    <Xml.Serialization.XmlIgnore(), ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property AvailableAttachmentTypeList As Fundamentals.Enums.Workflow.GartaniaEmailAttachmentType()
        Get
            Return _AvailableAttachmentTypeList
        End Get
        Set(value As Fundamentals.Enums.Workflow.GartaniaEmailAttachmentType())
            _AvailableAttachmentTypeList = value
        End Set
    End Property

    <Xml.Serialization.XmlIgnore(), ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property SendAsPdfAvailable As Boolean
        Get
            Return _SendAsPdfAvailable
        End Get
        Set(value As Boolean)
            _SendAsPdfAvailable = value
        End Set
    End Property

#End Region

#Region "Private Properties"
    <Xml.Serialization.XmlIgnore(), ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Protected Property Subject As String
        Get
            Return SubjectTaggedTextEditor.TaggedText
        End Get
        Set(value As String)
            SubjectTaggedTextEditor.TaggedText = value
        End Set
    End Property

    ''' <summary>
    ''' Reads or writes the HTML text or the simple text of the same editor, depending on the HTML
    ''' check box at the moment of access.
    ''' </summary>
    Private Property Body As String
        Get
            Dim bodyText As String
            If IsBodyHtml Then
                bodyText = BodyHtmlEditor.HtmlText
            Else
                bodyText = BodyHtmlEditor.SimpleText
            End If
            Return bodyText
        End Get
        Set(value As String)
            If IsBodyHtml Then
                BodyHtmlEditor.HtmlText = value
            Else
                BodyHtmlEditor.SimpleText = value
            End If
        End Set
    End Property

    Private Property ToRecipients As PublisherInformationList
        Get
            Return ToPublisherListEditor.PublisherList
        End Get
        Set(value As PublisherInformationList)
            ToPublisherListEditor.PublisherList = value
        End Set
    End Property

    Private WriteOnly Property WhatToSendVisible As Boolean
        Set(value As Boolean)
            WhatToSendLabelX.Visible = value
            WhatToSendComboBoxEx.Visible = value
        End Set
    End Property

    Private Property IsBodyHtml As Boolean
        Get
            Return IsBodyHtmlCheckBoxX.Checked
        End Get
        Set(value As Boolean)
            IsBodyHtmlCheckBoxX.Checked = value
            ' Assigning the flag also reveals the HTML label and check box, which stay hidden
            ' until a value is given.
            IsBodyHtmlVisible = True
        End Set
    End Property

    Private WriteOnly Property IsBodyHtmlVisible As Boolean
        Set(value As Boolean)
            IsBodyHtmlLabelX.Visible = value
            IsBodyHtmlCheckBoxX.Visible = value
        End Set
    End Property

    Private WriteOnly Property AttachDnoLinkVisible As Boolean
        Set(value As Boolean)
            ' Only the label is changed here; each link check box is made visible by its own
            ' property setter.
            AttachDnoLinkLabelX.Visible = value
        End Set
    End Property

    Private Property CCRecipients As PublisherInformationList
        Get
            Return CCPublisherListEditor.PublisherList
        End Get
        Set(value As PublisherInformationList)
            CCPublisherListEditor.PublisherList = value
        End Set
    End Property

    Private Property BCCRecipients As PublisherInformationList
        Get
            Return BCCPublisherListEditor.PublisherList
        End Get
        Set(value As PublisherInformationList)
            BCCPublisherListEditor.PublisherList = value
        End Set
    End Property

#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Runs only at runtime; in the designer the controls keep their designer texts. The CC, BCC
    ''' and To editors get the same column and recipient captions but different dialog headers.
    ''' </summary>
    Protected Sub FillLabels()
        If Me.DesignMode = False Then
            SubjectLabelX.Text = Fundamentals.Label.GetLabel("@General_Subject")
            BodyLabelX.Text = Fundamentals.Label.GetLabel("@Workflow_Body")
            IsBodyHtmlLabelX.Text = Fundamentals.Label.GetLabel("@General_HTMLBody")
            AttachDnoLinkLabelX.Text = Fundamentals.Label.GetLabel("@General_AttachDNOLink")
            WhatToSendLabelX.Text = Fundamentals.Label.GetLabel("@General_WhatToSend")
            ToTabItem.Text = Fundamentals.Label.GetLabel("@General_To")
            ToPublisherListEditor.PublisherColumnName = Fundamentals.Label.GetLabel("@workflow_recipient")
            ToPublisherListEditor.PublisherName = Fundamentals.Label.GetLabel("@General_Recipient")
            ToPublisherListEditor.AddEditDialogHeader = Fundamentals.Label.GetLabel("@General_ToRecipientEditor")
            CCTabItem.Text = Fundamentals.Label.GetLabel("@Contact_Cc")
            CCPublisherListEditor.PublisherColumnName = Fundamentals.Label.GetLabel("@workflow_recipient")
            CCPublisherListEditor.PublisherName = Fundamentals.Label.GetLabel("@General_Recipient")
            CCPublisherListEditor.AddEditDialogHeader = Fundamentals.Label.GetLabel("@General_CCRecipientEditor")
            BCCTabItem.Text = Fundamentals.Label.GetLabel("@Contact_Bb")
            BCCPublisherListEditor.PublisherColumnName = Fundamentals.Label.GetLabel("@workflow_recipient")
            BCCPublisherListEditor.PublisherName = Fundamentals.Label.GetLabel("@General_Recipient")
            BCCPublisherListEditor.AddEditDialogHeader = Fundamentals.Label.GetLabel("@General_BCCRecipientEditor")
            AttachDnoLinkCheckBoxX.Text = Fundamentals.Label.GetLabel("@Workflow_ToCreatedObject")
            AttachDnoInstanceLinkCheckBoxX.Text = Fundamentals.Label.GetLabel("@Workflow_ToBaseObject")
        End If
    End Sub
#End Region

#Region "Public Methods"
    Public Sub SetWhatToSend(value As Fundamentals.Enums.Workflow.GartaniaEmailAttachmentType, Optional attachmentTypeList As Fundamentals.Enums.Workflow.GartaniaEmailAttachmentType() = Nothing)
        ' Rebuilds the item list when no list is stored yet, when an explicit list is passed, or
        ' when the combo box is empty. Otherwise it only changes the selection. Example: the first
        ' call with no list and SendAsPdfAvailable False stores {None, SourcePdf} and adds two
        ' items. A second call without a list keeps those two items and just selects the value.
        If AvailableAttachmentTypeList Is Nothing OrElse attachmentTypeList IsNot Nothing OrElse WhatToSendComboBoxEx.Items.Count = 0 Then

            ' Clearing first keeps items from an earlier list from mixing with the new one.
            WhatToSendComboBoxEx.Items.Clear()
            If attachmentTypeList IsNot Nothing Then
                ' A passed list replaces the stored one and is reused by later calls that pass no
                ' list.
                AvailableAttachmentTypeList = attachmentTypeList
            Else
                ' The default is built only once. Setting SendAsPdfAvailable after a default list
                ' exists does not add LetterPdf, unless a list is passed explicitly.
                If AvailableAttachmentTypeList Is Nothing Then
                    AvailableAttachmentTypeList = {Fundamentals.Enums.Workflow.GartaniaEmailAttachmentType.None, Fundamentals.Enums.Workflow.GartaniaEmailAttachmentType.SourcePdf}
                    If SendAsPdfAvailable Then
                        AvailableAttachmentTypeList = {Fundamentals.Enums.Workflow.GartaniaEmailAttachmentType.None, Fundamentals.Enums.Workflow.GartaniaEmailAttachmentType.SourcePdf, Fundamentals.Enums.Workflow.GartaniaEmailAttachmentType.LetterPdf}
                    End If
                End If
            End If
            For Each a As Fundamentals.Enums.Workflow.GartaniaEmailAttachmentType In AvailableAttachmentTypeList
                ' Each item pairs the enum value with its display text, so the WhatToSend getter
                ' can read back the value without parsing text.
                WhatToSendComboBoxEx.Items.Add(New Fundamentals.ComboBoxItem(Of Fundamentals.Enums.Workflow.GartaniaEmailAttachmentType)(a, Common.EnumValueToLabel.EnumValueToString(a)))
            Next
            WhatToSendComboBoxEx.Refresh()
        End If
        ' Selection happens after the rebuild, so the matching item exists in the combo box when
        ' the private setter searches it.
        WhatToSend = value
    End Sub

    ''' <summary>
    ''' Uses the current TableId, so that property has to be set first; the workflow properties go
    ''' to both the body editor and the subject editor.
    ''' </summary>
    Public Sub Initialize(workflowVersionProperties As GartaNiaObjectList(Of WorkflowVersionProperty))
        BodyHtmlEditor.Initialize(TableId, workflowVersionProperties)
        SubjectTaggedTextEditor.Initialize(TableId, workflowVersionProperties)
    End Sub

#End Region

#Region "Eventhandler"
    ''' <summary>
    ''' Fills the captions at runtime, then shows the link label when the instance-link check box is
    ''' already checked.
    ''' </summary>
    Private Sub GartaNiaDateEditor_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Me.DesignMode = False Then
            Me.FillLabels()
        End If
        If AttachDnoInstanceLink Or AttachDnoInstanceLink Then
            AttachDnoLinkLabelX.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Clears every earlier error mark first, so only the current problems are shown. Only the To
    ''' list is required; CC, BCC, subject and body are not checked.
    ''' </summary>
    Public Function IsDerivedValid() As Boolean
        Dim valid As Boolean = True

        ErrorProvider.Clear()
        ' Example: with an empty To list the editor is marked with the recipient-required text and
        ' False is returned.
        If ToRecipients.Count = 0 Then
            ErrorProvider.SetError(ToPublisherListEditor, Fundamentals.Label.GetLabel("@General_RecipientRequired"))
            valid = False
        End If

        Return valid
    End Function

    Private Sub ToPublisherListEditor_DataChanged() Handles ToPublisherListEditor.DataChanged
        RaiseEvent DataChanged()
    End Sub

    ''' <summary>
    ''' Leave and Enter of the body editor are passed on unchanged, so the host sees the body editor
    ''' itself as sender.
    ''' </summary>
    Private Sub BodyHtmlEditor_Leave(sender As Object, e As System.EventArgs) Handles BodyHtmlEditor.Leave
        RaiseEvent EditorLeave(sender, e)
    End Sub

    Private Sub BodyHtmlEditor_Enter(sender As Object, e As System.EventArgs) Handles BodyHtmlEditor.Enter
        RaiseEvent EditorEnter(sender, e)
    End Sub


#End Region
End Class
