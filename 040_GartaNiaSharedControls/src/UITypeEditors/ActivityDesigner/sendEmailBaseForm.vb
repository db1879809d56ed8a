' Dialog for editing a send-email workflow activity. It hosts an email editor control and a
' document list editor, and most public properties pass straight through to them, so the form
' keeps almost no state of its own. It adds a tab for saving a PDF copy, whose settings travel in
' PDFData. PDFData has no default and is read during Load, so it must be assigned before the form
' loads. IsDerivedValid combines the email editor's validation with checks on the PDF-copy inputs
' and selects a tab that shows an error, and edits in either editor or the PDF fields call
' ValidateAll(False).
Imports GartaNia.Client.UI.Controls
Imports GartaNia.Client.UI.UITypeEditors.ActivityDesigner
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.Fundamentals.Enums.Workflow
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Workflow.ActivitiesV1
Imports GartaNia.Fundamentals
Imports DevComponents.DotNetBar

Namespace UITypeEditors.ActivityDesigner
Public Class SendEmailBaseForm
    Inherits AtomicActivityPropertiesBaseForm


    ''' <summary>
    ''' The workflow version goes to the base constructor before InitializeComponent, so
    ''' WorkflowVersion is already set when the Load handler passes its properties to the email
    ''' editor.
    ''' </summary>
    Public Sub New(workflowVersion As GartaNia.Fundamentals.Model.Workflow.WorkflowVersion)
        MyBase.New(workflowVersion)
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Gets or sets GartaNiaEmail
    ''' </summary>
    ''' <value>GartaNiaEmail value</value>
    ''' <returns>GartaNiaEmail</returns>
    <Xml.Serialization.XmlIgnore> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property GartaNiaEmail As GartaNiaEmail
        Get
            ' The value is held by the email editor control, so reading and writing it here always
            ' reflects what the editor currently shows.
            Return GartaNiaEmailEditor.GartaNiaEmail
        End Get

        Set(ByVal value As GartaNiaEmail)
            GartaNiaEmailEditor.GartaNiaEmail = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets WhatToSend
    ''' </summary>
    ''' <value>WhatToSend value</value>
    ''' <returns>WhatToSend</returns>
    <Xml.Serialization.XmlIgnore> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property WhatToSend As GartaniaEmailAttachmentType
        Get
            Return GartaNiaEmailEditor.WhatToSend
        End Get

        Set(ByVal value As GartaniaEmailAttachmentType)
            ' Setting goes through SetWhatToSend with Nothing as its second argument, while the
            ' getter reads the editor's WhatToSend property directly.
            GartaNiaEmailEditor.SetWhatToSend(value, Nothing)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets AttachDnoLink
    ''' </summary>
    ''' <value>AttachDnoLink value</value>
    ''' <returns>AttachDnoLink</returns>
    <Xml.Serialization.XmlIgnore> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property AttachDnoLink As Boolean
        Get
            Return GartaNiaEmailEditor.AttachDnoInstanceLink
        End Get

        Set(ByVal value As Boolean)
            GartaNiaEmailEditor.AttachDnoInstanceLink = value
        End Set
    End Property

    ''' <summary>
    ''' Becomes True the first time the FormText setter runs.
    ''' </summary>
    Dim _IsFormTextSet As Boolean = False
    ''' <summary>
    ''' Gets or sets FormText
    ''' </summary>
    ''' <value>FormText value</value>
    ''' <returns>FormText</returns>
    <Xml.Serialization.XmlIgnore> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FormText As String
        Get
            ' Reads and writes the base Text, i.e. the form caption. Because the property is
            ' declared Shadows, code holding the form through a base-class reference gets the
            ' inherited member instead.
            Return MyBase.Text
        End Get

        Set(ByVal value As String)
            MyBase.Text = value
            _IsFormTextSet = True
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets if the bcc recipients are visible
    ''' </summary>
    ''' <value>BCCRecipientsVisible value</value>
    ''' <returns>BCCRecipientsVisible</returns>
    <Xml.Serialization.XmlIgnore> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property BCCRecipientsVisible As Boolean
        Get
            Return GartaNiaEmailEditor.BCCRecipientsVisible

        End Get

        Set(ByVal value As Boolean)
            GartaNiaEmailEditor.BCCRecipientsVisible = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets if the cc reciepients are visible
    ''' </summary>
    ''' <value>CCRecipientsVisible value</value>
    ''' <returns>CCRecipientsVisible</returns>
    <Xml.Serialization.XmlIgnore> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property CCRecipientsVisible As Boolean
        Get
            Return GartaNiaEmailEditor.CCRecipientsVisible
        End Get

        Set(ByVal value As Boolean)
            GartaNiaEmailEditor.CCRecipientsVisible = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets WorkflowEmailDocumentList
    ''' </summary>
    ''' <value>WorkflowEmailDocumentList value</value>
    ''' <returns>WorkflowEmailDocumentList</returns>
    <Xml.Serialization.XmlIgnore> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property WorkflowEmailDocuments As WorkflowEmailDocumentList
        Get
            ' The document list lives in the documents editor control, not on this form.
            Return WorkflowEmailDocumentListEditor.WorkflowEmailDocumentList
        End Get

        Set(ByVal value As WorkflowEmailDocumentList)
            WorkflowEmailDocumentListEditor.WorkflowEmailDocumentList = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets if the Documents Tab is visible
    ''' </summary>
    ''' <value>DocumentsTabVisible value</value>
    ''' <returns>DocumentsTabVisible</returns>
    <Xml.Serialization.XmlIgnore> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property DocumentsTabVisible As Boolean
        Get
            ' Shows or hides the documents tab; the list editor keeps its data either way.
            Return DocumentsTabItem.Visible
        End Get

        Set(ByVal value As Boolean)
            Me.DocumentsTabItem.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Specifies if the activity is saving a pdf copy of selected attachments
    ''' </summary>
    <Xml.Serialization.XmlIgnore> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property SavePDFCopy As Boolean
        Get
            ' Bound directly to the checkbox, so a set that changes the checked state goes through
            ' the CheckedChanged handler, which enables or disables the PDF-copy inputs.
            Return Me.SavePDFCheckBoxX.Checked
        End Get
        Set(ByVal value As Boolean)
            Me.SavePDFCheckBoxX.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' Specifies the pdf data
    ''' </summary>
    <Xml.Serialization.XmlIgnore> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property PDFData As SaveToPDFParams

    ''' <summary>
    ''' Gets or sets if the send as pdf option is visible
    ''' </summary>
    ''' <value>SendAsPdfAvailable value</value>
    ''' <returns>SendAsPdfAvailable</returns>
    <Xml.Serialization.XmlIgnore> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property SendAsPdfAvailable As Boolean
        Get
            Return GartaNiaEmailEditor.SendAsPdfAvailable
        End Get

        Set(ByVal value As Boolean)
            GartaNiaEmailEditor.SendAsPdfAvailable = value
        End Set
    End Property

    ''' <summary>
    ''' Sets/gets values of controls on form load
    ''' </summary>
    Private Sub SendEmailBaseActivityForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Skipped in the designer, because the code below reads WorkflowVersion and PDFData and
        ' loads document types through the application provider.
        If DesignMode = False Then
            ' Tab indices step by 5 so the PDF-copy inputs are visited in the order checkbox,
            ' location, title, document type.
            Me.SavePDFCheckBoxX.TabIndex = 5
            Me.PDFLocationSelector.TabIndex = 10
            Me.CopyPDFTitleTextBoxX.TabIndex = 15
            Me.CopyPDFDocumentTypeComboBoxEx.TabIndex = 20

            ' Subtracts 20 from row 2's current height on each load, e.g. 120 becomes 100.
            Me.TableLayoutPanel1.RowStyles(2).Height -= 20

            ' TableId is assigned before Initialize, so it is already in place when the editor is
            ' initialized with the workflow version properties.
            GartaNiaEmailEditor.TableId = TableId
            GartaNiaEmailEditor.Initialize(Me.WorkflowVersion.WorkflowVersionProperties)

            ' The location selector picks folders, scoped to the same table id as the email
            ' editor.
            Me.PDFLocationSelector.ObjectToLocate = TableId.Folder
            Me.PDFLocationSelector.WorkflowBaseTableId = TableId
            '--  fill the documentType comboBox
            Dim documentTypeList As GartaNiaObjectList(Of Fundamentals.Model.DocumentType) = Fundamentals.Model.DocumentType.LoadAll(GartaNia.Client.Common.MyApplication.Provider)
            ' Every document type from the provider becomes a combo entry, so SelectedValue can be
            ' matched against the stored PDFCopyDocumentType.
            Me.CopyPDFDocumentTypeComboBoxEx.DataSource = documentTypeList
            Me.CopyPDFDocumentTypeComboBoxEx.SelectedValue = Me.PDFData.PDFCopyDocumentType
            Me.PDFLocationSelector.SetSelectedLocation(Me.PDFData.PDFLocation)
            Me.CopyPDFTitleTextBoxX.Text = Me.PDFData.PDFCopyTitlePattern
            Me.CopyPDFDocumentTypeComboBoxEx.SelectedValue = Me.PDFData.PDFCopyDocumentType
            Me.DocFolderPathTextBoxX.Text = Me.PDFData.PDFDocumentFolderPath

            ' Matches the enabled state of the four PDF-copy inputs to the checkbox as it stands
            ' after loading.
            Me.EnableSendPDFCopy(Me.SavePDFCheckBoxX.Checked)

            ' Each pipe-separated entry pairs a label key with a placeholder name after %, for
            ' example @general_date with DATE.
            Me.CopyPDFTitleTextBoxX.TagString = "@general_templatetitle%TEMPLATE_TITLE|@File_FileTitle%PROJECT_TITLE|@File_Number%PROJECT_NUMBER|@General_ParentFileTitle%PARENT_PROJECT_TITLE|@General_ParentFileNumber%PARENT_PROJECT_NUMBER|@general_date%DATE|@General_Subject%SUBJECT"

            ' Runs validation once all loaded values are in the controls, so existing errors are
            ' visible as soon as the form opens.
            ValidateAll(False)
        End If
    End Sub

    ''' <summary>
    ''' Validates the email settings and the pdf copy settings
    ''' </summary>
    Protected Overrides Function IsDerivedValid() As Boolean
        ' valid only ever goes from True to False below, so any single failing check makes the
        ' whole result False.
        Dim valid As Boolean = True
        Dim atLeastOneVisibleTabIsInvalid As Boolean = False
        Dim pdfTabIsInvalid As Boolean = False

        '---general email tab page
        valid = Me.GartaNiaEmailEditor.IsDerivedValid()

        ' Keeps the email editor's result on its own, because valid is later also cleared by the
        ' PDF-copy checks.
        atLeastOneVisibleTabIsInvalid = Not valid

        '--send as PDF tab page
        If Me.SavePDFCheckBoxX.Checked Then
            ' PDFData is updated only while the checkbox is checked; when unchecked it keeps its
            ' previous values. With no selection, CInt(Nothing) gives 0, which is stored before
            ' the check below reports the missing type.
            Me.PDFData.PDFCopyDocumentType = CInt(Me.CopyPDFDocumentTypeComboBoxEx.SelectedValue)
            Me.PDFData.PDFCopyTitlePattern = Me.CopyPDFTitleTextBoxX.Text
            Me.PDFData.PDFLocation = Me.PDFLocationSelector.GetSelectedLocation()
            Me.PDFData.PDFDocumentFolderPath = Me.DocFolderPathTextBoxX.Text

            ' A null or empty title pattern is an error. Setting String.Empty as the error text
            ' removes the error icon.
            If String.IsNullOrEmpty(Me.CopyPDFTitleTextBoxX.Text) Then
                Me.ErrorProvider.SetError(Me.CopyPDFTitleTextBoxX, Label.GetLabel("@Workflow_TitlePatternRequired"))
                valid = False
                pdfTabIsInvalid = True
            Else
                Me.ErrorProvider.SetError(Me.CopyPDFTitleTextBoxX, String.Empty)
            End If

            ' SelectedIndex -1 means no document type is selected, including when the data source
            ' is empty.
            If Me.CopyPDFDocumentTypeComboBoxEx.SelectedIndex = -1 Then
                Me.ErrorProvider.SetError(Me.CopyPDFDocumentTypeComboBoxEx, Label.GetLabel("@Workflow_DocumentTypeRequired"))
                valid = False
                pdfTabIsInvalid = True
            Else
                Me.ErrorProvider.SetError(Me.CopyPDFDocumentTypeComboBoxEx, String.Empty)
            End If

            ' The location error is attached to the panel around the selector rather than to the
            ' selector itself.
            If Not Me.PDFLocationSelector.ValueIsValid Then
                Me.ErrorProvider.SetError(Me.PanelEx3, Label.GetLabel("@Workflow_LocationRequired"))
                valid = False
                pdfTabIsInvalid = True
            Else
                Me.ErrorProvider.SetError(Me.PanelEx3, String.Empty)
            End If
        End If

        ' Picks the tab to show. If both parts fail, only tab 1 is switched to 0, and tab 0 or 2
        ' is left alone. If only the email fails, tab 0 is selected. If only the PDF copy fails,
        ' tab 2 is selected. If nothing fails, the selection is unchanged.
        If atLeastOneVisibleTabIsInvalid AndAlso pdfTabIsInvalid Then
            If Me.PDFCopyTabControl.SelectedTabIndex = 1 Then
                Me.PDFCopyTabControl.SelectedTabIndex = 0
            End If
        ElseIf atLeastOneVisibleTabIsInvalid And Not pdfTabIsInvalid Then
            Me.PDFCopyTabControl.SelectedTabIndex = 0
        ElseIf pdfTabIsInvalid And Not atLeastOneVisibleTabIsInvalid Then
            Me.PDFCopyTabControl.SelectedTabIndex = 2
        End If

        ' The result covers the email editor and, only when the PDF copy is checked, the three
        ' PDF-copy inputs.
        Return valid
    End Function

    ''' <summary>
    ''' Fills labels
    ''' </summary>
    Protected Overrides Sub FillLabels()
        ' Base labels are filled first, then the tab and PDF-copy captions are looked up by label
        ' key.
        MyBase.FillLabels()

        Me.EmailPropertiesTabItem.Text = Label.GetLabel("@General_GeneralProperties")
        Me.DocumentsTabItem.Text = Label.GetLabel("@General_Documents")
        Me.CopyPDFLabelX.Text = Label.GetLabel("@Workflow_SavePDFCopy")
        Me.CopyLocationLabelX.Text = Label.GetLabel("@General_Location")
        Me.CopyTitlePatternLabelX.Text = Label.GetLabel("@Workflow_DocumentTitlePattern")
        Me.PDFCopyDocumentTypeLabelX.Text = Label.GetLabel("@General_DocumentType")
        Me.PDFCopyTabItem.Text = Label.GetLabel("@Workflow_PDFCopy")
        Me.DocFolderPathLabelX.Text = Label.GetLabel("@General_DocumentFolderPath")

    End Sub

    Private Sub PublisherListEditor_DataChanged() Handles GartaNiaEmailEditor.DataChanged
        ' Any data change in the email editor revalidates, so error icons and the selected tab
        ' follow the edit.
        ValidateAll(False)
    End Sub

    Private Sub BodyTaggedTextEditor_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GartaNiaEmailEditor.EditorLeave
        ' Restores OK as the accept button once focus leaves the email editor.
        Me.AcceptButton = Me.OkButtonX
    End Sub

    ''' <summary>
    ''' Handles the EditorEnter event.
    ''' </summary>
    Private Sub BodyTaggedTextEditor_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GartaNiaEmailEditor.EditorEnter
        ' While the email editor has focus there is no accept button, so pressing Enter stays in
        ' the editor instead of clicking OK.
        Me.AcceptButton = Nothing
    End Sub

    Private Sub CheckBoxX1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SavePDFCheckBoxX.CheckedChanged
        ' Keeps the PDF-copy inputs enabled only while the checkbox is checked.
        EnableSendPDFCopy(Me.SavePDFCheckBoxX.Checked)

    End Sub

    ''' <summary>
    ''' Toggles the four PDF-copy inputs together; the checkbox itself stays enabled so the option
    ''' can be turned back on.
    ''' </summary>
    Private Sub EnableSendPDFCopy(ByVal enable As Boolean)
        Me.CopyPDFTitleTextBoxX.Enabled = enable
        Me.CopyPDFDocumentTypeComboBoxEx.Enabled = enable
        Me.PDFLocationSelector.Enabled = enable
        Me.DocFolderPathTextBoxX.Enabled = enable
    End Sub

    ''' <summary>
    ''' Handles the Leave event.
    ''' </summary>
    Private Sub CopyPDFTitleTextBoxX_Leave(sender As System.Object, e As System.EventArgs) Handles CopyPDFTitleTextBoxX.Leave
        ' Revalidates when focus leaves the title box instead of on every keystroke.
        ValidateAll(False)
    End Sub

    Private Sub CopyPDFDocumentTypeComboBoxEx_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles CopyPDFDocumentTypeComboBoxEx.SelectedIndexChanged
        ' A new document type selection revalidates, clearing or setting the required-type error.
        ValidateAll(False)
    End Sub

    Private Sub PDFLocation_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PDFLocationSelector.ValueChanged
        ' A change of location revalidates, so the error on the location panel follows
        ' ValueIsValid.
        ValidateAll(False)
    End Sub


End Class
End Namespace
