' Sets up and validates the e-mail import wizard form. The constructor prepares the shared data
' provider, the grid error display, the visual style, the attachments mark-all column and the
' document-direction list, and it clears cached lookup and permission data so the wizard starts
' from current server data. AddEmail puts each mail into the Email list and into the tree control.
' The title, locked-file and create-permission checks all read the shared DocList,
' AllAttachmentList, the compose-PDF objects and the nodes checked in the tree. Title errors
' appear through the ErrorProvider for plain controls and as per-cell error text on the grids, and
' the e-mail grid asks for its error text on demand.
Imports GartaNia.Fundamentals
Imports GartaNia.Client.UI.Controls
Imports DevComponents.DotNetBar.Controls
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew
Imports GartaNia.Client.ClientObjects
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model

Partial Public Class ImportEMail
    Inherits GartaNia.Client.UserInterface.BaseClasses.SimpleFormBase

#Region "Controls"

#End Region

#Region "Global variables"

    ''' <summary>
    ''' Declared WithEvents so its events can be handled with Handles clauses; it is created
    ''' together with the form.
    ''' </summary>
    Private WithEvents LoadTreeBackGroundWorker As New System.ComponentModel.BackgroundWorker
    Private IsSecondPageLoaded As Boolean = False
    Private _IsLoaded As Boolean = False
    Private _TreeIsLoaded As Boolean = False
    Private _EventsEnabled As Boolean = True

#End Region

#Region "Constructor"

    Public Sub New()

        ' The lock object is created first in the constructor, so it already exists for any code
        ' that runs while InitializeComponent builds the controls.
        ObjectAtLock = New Object()

        ' If the application provider is missing it is recreated, and the settings model gets the
        ' same instance so setting reads, such as the document-direction setting below, go through
        ' it.
        If MyApplication.Provider Is Nothing Then
            MyApplication.RecreateProvider()
            GartaNia.Fundamentals.Model.Settings.SharedProvider = MyApplication.Provider
        End If
        ' The web-service request layer is given the application provider only when it has none,
        ' so a provider that is already set is kept.
        If GartaNia.Client.WebService.WSRequest.Provider Is Nothing Then
            GartaNia.Client.WebService.WSRequest.Provider = MyApplication.Provider
        End If

        ' Call to mandatory procedure for Designer-Support
        InitializeComponent()

        'Set the show Errors properties
        EmailDataGrid.ShowCellErrors = True
        EmailDataGrid.ShowRowErrors = True
        AttachmentsDataGrid.ShowCellErrors = True
        AttachmentsDataGrid.ShowRowErrors = True


        'change color scheme
        DevComponents.DotNetBar.StyleManager.ChangeStyle(
            GartaNia.Client.CommonFunctions.ConvertStyleToDevComponentsStyle(MyApplication.ApplicationUserPreferences.Style), System.Drawing.Color.Empty
        )
        ' The tint is applied only when the user picked a color; otherwise ChangeStyle above used
        ' Color.Empty and the style keeps its own colors.
        If Not MyApplication.ApplicationUserPreferences.IsColorEmpty Then 'SFS00181082:Style kiezen voor account-base titlebar (donkergrijs, lichtgrijs of Blauw) & SFS00181154: "Default" style dark grijs maken
            DevComponents.DotNetBar.StyleManager.ColorTint = MyApplication.ApplicationUserPreferences.StyleColor
        End If
        'NECESSARY For the BalloonTip Icon Alignment. Default Is 0. It should be at least 2 to work properly
        ErrorProvider.SetIconPadding(DocumentTypeComboBox, 2)
        ErrorProvider.SetIconPadding(DocumentDirectionComboBoxEx, 2)

        ' The archive-separately value is reset before the Select below reads
        ' ForceEMailAttachmentsToBeArchivedSeparately, so the grid setup uses the current value.
        ForceEMailAttachmentsToBeArchivedSeparatelyReset()

        ' Set before the Select so that a mark-all checkbox created there works on the
        ' save-attachment column.
        AttachmentsDataGrid.MarkColumnIndex = SaveAttachmentColumn.Index

        ' Unchecked and ForceUnchecked add no mark-all checkbox; Checked and ForceChecked both
        ' create one.
        Select Case ForceEMailAttachmentsToBeArchivedSeparately
            Case eConfidentialSetting.ForceUnchecked, eConfidentialSetting.Unchecked
                'Do nothing
            Case eConfidentialSetting.ForceChecked
                AttachmentsDataGrid.CreateMarkAllCheckbox()
            Case eConfidentialSetting.Checked
                AttachmentsDataGrid.CreateMarkAllCheckbox()
            Case eConfidentialSetting.ForceChecked
                'Hide "Mark all" checkbox and disable column
                AttachmentsDataGrid.Columns(SaveAttachmentColumn.Index).ReadOnly = True
                AttachmentsDataGrid.Columns(SaveAttachmentColumn.Index).SortMode = DataGridViewColumnSortMode.NotSortable
                AttachmentsDataGrid.Columns(SaveAttachmentActionColumn.Index).ReadOnly = True
                AttachmentsDataGrid.Columns(SaveAttachmentActionColumn.Index).SortMode = DataGridViewColumnSortMode.NotSortable
                AttachmentsDataGrid.Columns(SaveAttachmentLocationColumn.Index).ReadOnly = True
                AttachmentsDataGrid.Columns(SaveAttachmentLocationColumn.Index).SortMode = DataGridViewColumnSortMode.NotSortable
        End Select

        Me.Icon = MyApplication.GetGartaNiaIcon
        ' Clears the form, custom-field, path and version caches and the cached file and
        ' organizational-unit permissions, so data from an earlier import is loaded again rather
        ' than reused.
        GartaNia.Functions.MetaFormCache.ClearCache()
        GartaNia.Functions.CustomFieldsCache.ClearCache()
        GartaNia.Functions.OrganizationalUnit_CheckDocumentName_Cache.ClearCache()
        GartaNia.Functions.GetPathCache.ClearCache()
        Gartania.CacheHelperFunctions.DocumentVersionUpdateInfoCache.ClearCache()
        GartaNia.Client.CommonFunctions.ResetFilePermission()
        GartaNia.Client.CommonFunctions.ResetOuPermission()

        'change color scheme
        If Not MyApplication.ApplicationUserPreferences.IsColorEmpty Then 'SFS00181082:Style kiezen voor account-base titlebar (donkergrijs, lichtgrijs of Blauw)
            DevComponents.DotNetBar.StyleManager.ColorTint = MyApplication.ApplicationUserPreferences.StyleColor
        End If

        ' Gives the direction combo its data source during construction, before the wizard is
        ' shown.
        FillDirectionsComboBox()

        ' All four wizard buttons get the same visual style.
        MainWizard.NextButtonControl.Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeMobile2014
        MainWizard.BackButtonControl.Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeMobile2014
        MainWizard.FinishButtonControl.Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeMobile2014
        MainWizard.CancelButtonControl.Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeMobile2014

        Page2InfoPanel.Visible = False
    End Sub

#End Region

#Region "Mandatory Fields and DocumentType Combobox on 2nd page"

    Private _IsEmptyMandatoryFields As Boolean = False


    Private Property IsEmptyMandatoryFields() As Boolean
        Get
            Return _IsEmptyMandatoryFields
        End Get
        Set(ByVal value As Boolean)
            _IsEmptyMandatoryFields = value
        End Set
    End Property

    Private _IsEmptyMandatoryFields_MainDocument As Boolean = False

    Private Property IsEmptyMandatoryFields_MainDocument() As Boolean
        Get
            Return _IsEmptyMandatoryFields_MainDocument
        End Get
        Set(ByVal value As Boolean)
            _IsEmptyMandatoryFields_MainDocument = value
        End Set
    End Property


    Private _IsEmptyMandatoryFields_Attachments As Boolean = False

    Private Property IsEmptyMandatoryFields_Attachments() As Boolean
        Get
            Return _IsEmptyMandatoryFields_Attachments
        End Get
        Set(ByVal value As Boolean)
            _IsEmptyMandatoryFields_Attachments = value
        End Set
    End Property

    ''' <summary>
    ''' Created on first use with the application provider; the same helper is then reused for every
    ''' later check.
    ''' </summary>
    Private ReadOnly Property MandatoryFieldsHelper() As GartaNia.Functions.MandatoryFieldsHelper
        Get
            If _MandatoryFieldsHelper Is Nothing Then
                _MandatoryFieldsHelper = New GartaNia.Functions.MandatoryFieldsHelper(MyApplication.Provider)
            End If

            Return _MandatoryFieldsHelper
        End Get
    End Property

    ''' <summary>
    ''' The helper is first updated with this document and the distribute permission of the
    ''' document's mail list, and only then asked whether all mandatory fields are filled, so the
    ''' check runs against this document's values.
    ''' </summary>
    Private Function CheckMandatoryFields(document As Fundamentals.Model.Document) As Boolean

        MandatoryFieldsHelper.UpdatePropertiesByDocument(document, MailListDistributePermission(document.MailListId))

        Return MandatoryFieldsHelper.CheckMandatoryFields(document)

    End Function

#End Region

#Region "Add/Edit attachments on 3rd page"

    Dim Tooltip As New System.Windows.Forms.ToolTip

    Protected WithEvents SuperToolTip As New DevComponents.DotNetBar.SuperTooltip

    ''' <summary>
    ''' Both row-index fields start at -1, which means no row has been recorded yet.
    ''' </summary>
    Private _CurrentRowIndex As Integer = -1


    Dim LastRow As Integer = -1

#End Region


    ''' <summary>
    ''' Empties only the Email list; mails already passed to the tree control are not removed here.
    ''' </summary>
    Public Sub ClearEmail()
        Me.Email.Clear()
    End Sub

    ''' <summary>
    ''' Logs the mail's two keys and subject inside Try, so a failure while reading them, for
    ''' example a key list with fewer than two entries, is only traced and the mail is still added
    ''' to the list and the tree.
    ''' </summary>
    Public Sub AddEmail(mail As ImportOutlookMessages.Mail)

        Try
            Track(String.Format("ImportEmail.AddEmail, keyNewStyle = {0}, keyOldStyle = {1}, subject = {2}", mail.EmailKey(0), mail.EmailKey(1), mail.Subject))
        Catch ex As Exception
            Track("AddEmail: " + ex.ToString)
        End Try

        Me.Email.Add(mail)
        TreeControl.AddEmail(mail)

    End Sub


    Public Function GetEmail() As GartaNiaObjectList(Of GartaNia.Client.Common.ImportOutlookMessages.Mail)
        Return Me.Email
    End Function

    ''' <summary>
    ''' Returns True when every e-mail in DocList has a non-empty title on Item(False), or when the
    ''' message is not being saved, because titles then don't matter. An empty DocList gives True,
    ''' and after the first empty title AndAlso skips the remaining checks. A title made only of
    ''' spaces counts as present here.
    ''' </summary>
    Private Function AllDocumentsHaveTitle() As Boolean

        Dim allOK As Boolean = True

        For Each d As OutlookDocument In DocList.ChildItems
            allOK = allOK AndAlso Not String.IsNullOrEmpty(d.Item(False).Title)
        Next

        Return allOK OrElse Not SaveMessageCheckBox.Checked
    End Function

    Private Sub FillDirectionsComboBox()

        ' Reads the user-level value of the EnableDocumentDirections setting. When it is
        ' ForceUnchecked, the direction combo, its label and the lock checkbox are hidden, but the
        ' combo is still filled below.
        If CInt(CType(Fundamentals.Model.Settings.AllSettings(eSetting.EnableDocumentDirections).Value, Fundamentals.Model.Setting.DropDownValueNew).Value(Fundamentals.Model.Setting.TypeSetting.UserSetting)) = eConfidentialSetting.ForceUnchecked Then
            DocumentDirectionComboBoxEx.Visible = False
            DocumentDirectionLabelX.Visible = False
            LockCheckBox.Visible = False

        End If

        ' DropDownList blocks free text, so only a loaded direction can be selected.
        DocumentDirectionComboBoxEx.DropDownStyle = ComboBoxStyle.DropDownList
        '
        ' Create the documentdirection ADOnet object and the combobox data
        '

        Dim direction As GartaNiaObjectList(Of Fundamentals.Model.DocumentDirection)
        ' The list is loaded through a cloned provider that Using disposes afterwards, while the
        ' list itself is kept. A None entry at index 0 makes "no direction" the first item, which
        ' binding selects by default.
        Using provider As Fundamentals.Model.Provider = MyApplication.Provider.Clone
            direction = Fundamentals.Model.DocumentDirection.LoadAll(provider)
            direction.Insert(0, New Fundamentals.Model.DocumentDirection(provider) With {.DocumentDirection = Fundamentals.Enums.DocumentDirection.None})
        End Using

        ' Fill the combobox
        DocumentDirectionComboBoxEx.ValueMember = "DocumentDirection"
        ' Each item shows DocumentDirectionString and yields its DocumentDirection enum value;
        ' both members are set before DataSource so the binding uses them from the start.
        DocumentDirectionComboBoxEx.DisplayMember = "DocumentDirectionString"
        DocumentDirectionComboBoxEx.DataSource = direction
    End Sub

    ''' <summary>
    ''' Does its work only when AllAttachmentList has items; otherwise nothing is touched and the
    ''' checkbox alone decides the result. Attachments and global compose-PDF outputs with a blank
    ''' title get the placeholder "Empty title" before the title test, and items whose IsNeedImport
    ''' is False pass regardless. The result is also True whenever ImportAttachmentsCheckBox is
    ''' unchecked.
    ''' </summary>
    Private Function AllAttachmentsHaveTitle() As Boolean

        Dim allOK As Boolean = True
        Dim attachmentDataSourceObjectList As Fundamentals.Model.GartaNiaObjectList(Of AttachmentDataSourceObject)

        If Not AllAttachmentList Is Nothing AndAlso AllAttachmentList.Count > 0 Then
            For Each localAttachment As OutlookDocumentAttachmentClass In AllAttachmentList
                If String.IsNullOrEmpty(localAttachment.Title) Then
                    localAttachment.Title = "Empty title"
                End If
                allOK = allOK AndAlso ((Not String.IsNullOrEmpty(localAttachment.Title)) OrElse (Not localAttachment.IsNeedImport))
            Next

            If Not GlobalComposePdfObject Is Nothing Then
                For Each localComposePdfOutputItem As ComposePdf.ComposePdfOutputItem In GlobalComposePdfObject.OutputItems
                    If String.IsNullOrEmpty(localComposePdfOutputItem.Title) Then
                        localComposePdfOutputItem.Title = "Empty title"
                    End If
                    allOK = allOK AndAlso ((Not String.IsNullOrEmpty(localComposePdfOutputItem.Title)) OrElse (Not localComposePdfOutputItem.IsNeedImport))
                Next
            End If

            'Update Attachment Data Items (ADI) if needed
            If Not DocList.ChildItems Is Nothing AndAlso DocList.ChildItems.Count > 0 Then
                ' For each e-mail, the attachment rows are built from the source that applies.
                ' When the message is saved, the e-mail shown now uses the grid rows, so unsaved
                ' edits are included, and the other e-mails use their own attachments and
                ' compose-PDF object. When it is not saved, all attachments are paired with either
                ' the global or that e-mail's compose-PDF object.
                For lc As Integer = 0 To DocList.ChildItems.Count - 1
                    Dim localOutlookDocumentEmail As OutlookDocumentEmail = DocList.ChildItems(lc)
                    If SaveMessageCheckBox.Checked Then
                        If (Not CurrentEmail Is Nothing) AndAlso (CurrentEmail Is localOutlookDocumentEmail) Then
                            attachmentDataSourceObjectList = GetAttachmentsListFromGrid()
                        Else
                            attachmentDataSourceObjectList = GenerateAttachmentDataSourceList(localOutlookDocumentEmail.GetTypedChildItems(Of OutlookDocumentAttachmentClass)(), localOutlookDocumentEmail.ComposePdfObject)
                        End If
                    Else
                        If UseGlobalComposePdfObject Then
                            attachmentDataSourceObjectList = GenerateAttachmentDataSourceList(AllAttachmentList, GlobalComposePdfObject)
                        Else
                            attachmentDataSourceObjectList = GenerateAttachmentDataSourceList(AllAttachmentList, localOutlookDocumentEmail.ComposePdfObject)
                        End If
                    End If

                    ' A Nothing or empty list is skipped; these lists only receive placeholder
                    ' titles and do not affect the returned value.
                    If Not attachmentDataSourceObjectList Is Nothing AndAlso attachmentDataSourceObjectList.Count <> 0 Then
                        For Each localAttachmentDataSourceObject As AttachmentDataSourceObject In attachmentDataSourceObjectList
                            If String.IsNullOrEmpty(localAttachmentDataSourceObject.Title) Then
                                localAttachmentDataSourceObject.Title = "Empty title"
                            End If
                        Next
                    End If
                Next
            End If
        End If

        Return allOK OrElse Not ImportAttachmentsCheckBox.Checked

    End Function

    ''' <summary>
    ''' Returns True at the first checked File that is Locked, or FileFolder whose parent file is
    ''' locked, and puts that node's name in lockedNodeName. Daily-mail nodes and other node types
    ''' are skipped. With no checked nodes, or none locked, it returns False and leaves
    ''' lockedNodeName unchanged.
    ''' </summary>
    Private Function IsAnyCheckedFileLocked(ByRef lockedNodeName As String) As Boolean

        If CheckedNodes.Count = 0 Then
            Return False
        Else
            For Each tocheck As Fundamentals.Model.Nodes.NodeBase In CheckedNodes
                If Not tocheck.IsDailyMailNode Then
                    If TypeOf tocheck Is Fundamentals.Model.Nodes.File Then
                        If DirectCast(tocheck, Fundamentals.Model.Nodes.File).Locked Then
                            lockedNodeName = tocheck.Name
                            Return True
                        End If
                    ElseIf TypeOf tocheck Is Fundamentals.Model.Nodes.FileFolder Then
                        If DirectCast(tocheck, Fundamentals.Model.Nodes.FileFolder).ParentFileIsLocked Then
                            lockedNodeName = tocheck.Name
                            Return True
                        End If
                    End If
                End If
            Next
        End If

        Return False
    End Function

#Region "Can create document in selected nodes"

    ''' <summary>
    ''' Checks the checked nodes in order and stops at the first one that fails, returning False
    ''' with a label text in msgError. With no checked nodes the message says the selection is
    ''' empty. Daily-mail nodes are not checked, and permissions are looked up by node id for files
    ''' and for file folders.
    ''' </summary>
    Private Function CanCreateDocumentsInFile(ByRef msgError As String) As Boolean
        'return if new documents can be created in the nodes checked in tree
        If CheckedNodes.Count = 0 Then
            msgError = Label.GetLabel("@General_SelectedFileIsEmpty")
            Return False
        Else
            For Each tocheck As Fundamentals.Model.Nodes.NodeBase In CheckedNodes
                Dim locPermission As Permission
                If Not tocheck.IsDailyMailNode Then
                    If TypeOf tocheck Is Fundamentals.Model.Nodes.File Then
                        locPermission = FilePermission(tocheck.Id)
                    ElseIf TypeOf tocheck Is Fundamentals.Model.Nodes.FileFolder Then
                        locPermission = FileFolderPermission(tocheck.Id)
                    End If
                    ' A shortcut node needs the shortcut-change right; every other node needs the
                    ' document-create right.
                    If tocheck.NodeKind = eNodeKind.Shortcut Then
                        If Not locPermission.HasPermission(eFunction.ShortcutChange) Then
                            msgError = Label.GetLabel("@General_NoPermissionForShortcutInLocationX", tocheck.Name)
                            Return False
                        End If
                    Else
                        If Not locPermission.HasPermission(eFunction.Document_Create) Then
                            msgError = Label.GetLabel("@General_NoPermissionToCreateDocuments", tocheck.Name)
                            Return False
                        End If
                        If Not locPermission.HasPermission(eFunction.Document_EditProperties) AndAlso Not locPermission.HasPermission(eFunction.Document_Create) Then
                            msgError = Label.GetLabel("@General_NoPermissionInLocationX", tocheck.Name)
                            Return False
                        End If
                    End If
                    ' A file or folder with a public-access reference (PACReferenceId not 0)
                    ' refuses new documents even when the permissions allow them; files and
                    ' folders each get their own message.
                    If TypeOf tocheck Is Fundamentals.Model.Nodes.File Then
                        If CType(tocheck, GartaNia.Fundamentals.Model.Nodes.File).PACReferenceId <> 0 Then
                            msgError = Label.GetLabel("@PublicaAccess_CannotCreateDocumentInPACFile")
                            Return False
                        End If
                    ElseIf TypeOf tocheck Is GartaNia.Fundamentals.Model.Nodes.FileFolder Then
                        If CType(tocheck, GartaNia.Fundamentals.Model.Nodes.FileFolder).PACReferenceId <> 0 Then
                            msgError = Label.GetLabel("@PublicAccess_CannotCreateDocumentInPacFolder")
                            Return False
                        End If
                    End If
                End If
            Next
            Return True
        End If
    End Function


    ''' <summary>
    '''  Enables or disables the controls in the AttachmentEdit groupBox. The ResizeImageCheckBox should have an extra check because it should be
    ''' disabled when something else is selected than an image.
    ''' </summary>
    ''' <param name="enableAllExceptResize">Enable everything But Resize</param>
    ''' <param name="enableResize">Enable or disable Resize</param>
    ''' <remarks></remarks>
    Private Sub EnableAttachmentGroupBox(ByVal enableAllExceptResize As Boolean, ByVal enableResize As Boolean)
        AttachmentEditAllButton.Enabled = enableAllExceptResize
        ShowDocumentBarButton.Enabled = enableAllExceptResize
        Dim enableEdit As Boolean = enableAllExceptResize
        ' The single-edit button needs more than the flag: exactly one row must be selected, and
        ' its attachment must not be set to become a new version of an existing document. With
        ' zero or several selected rows, or no object behind the row, it stays disabled.
        If enableEdit Then
            If AttachmentsDataGrid.SelectedRows.Count = 1 Then
                Dim attachment As AttachmentDataSourceObject = GetAttachmentObjectFromGrid(AttachmentsDataGrid.SelectedRows(0).Index)
                If Not attachment Is Nothing Then
                    enableEdit = Not (attachment.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument)
                Else
                    enableEdit = False
                End If
            Else
                enableEdit = False
            End If
        End If
        AttachmentEditButton.Enabled = enableEdit
        AttachmentsDataGrid.Enabled = enableAllExceptResize

        ResizeImageCheckBox.Enabled = enableResize

        ' Visibility and enabled state of the compose-PDF button come from their own checks and
        ' don't depend on the two arguments.
        ComposePdfButton.Visible = ShowComposePdfButton()
        ComposePdfButton.Enabled = CanComposePdf()
    End Sub

    ''' <summary>
    ''' Enables the attachments area in the right corner
    ''' </summary>
    Private Sub EnableAttachmentsArea()
        'If allowed, Then enable the attachments area
        ImportAttachmentsCheckBox.Enabled = True
        ' The box is checked first, so the True value passed on also enables the resize checkbox.
        ImportAttachmentsCheckBox.Checked = True
        EnableAttachmentGroupBox(True, ImportAttachmentsCheckBox.Checked)
        AttachmentsDataGrid.Enabled = True
    End Sub

#End Region

#Region " Error Provider handling - Email & Attachment"

    ''' <summary>
    ''' Set or clear the empty title error for a control, a grid cell, or a grid row.
    ''' These errors are shown by substituting an icon in the (not sortable) sort-it column.
    ''' </summary>
    ''' <param name="setError">True: set the error or false: clear the error</param>
    ''' <param name="item">The concerning control or grid (cell, row)</param>
    Public Sub SetTitleEmptyError(ByVal setError As Boolean, ByVal item As Object)
        ' Only Control and DataGridViewCell items are handled; any other object is left as it is.
        ' For a control, setting an empty string removes the ErrorProvider message.
        If TypeOf item Is Control Then
            ' Use the ErrorProvider
            Dim itemControl As Control = DirectCast(item, Control)
            If setError Then
                ErrorProvider.SetError(itemControl, Label.GetLabel("@General_TitleIsMandatory"))
            Else
                ErrorProvider.SetError(itemControl, String.Empty)
            End If
        ElseIf TypeOf item Is DataGridViewCell Then
            Dim cell As DataGridViewCell = DirectCast(item, DataGridViewCell)
            Dim grid As DataGridView = cell.DataGridView
            If grid IsNot Nothing Then
                Dim cellText As String = If(setError, Label.GetLabel("@General_TitleIsMandatory"), String.Empty)
                cell.ErrorText = cellText
                ' Cells with a negative index are header cells, so the smallest matching area is
                ' repainted: the cell itself, the row for a row-header cell, or the whole grid
                ' otherwise. A cell not attached to a grid is skipped.
                If cell.RowIndex >= 0 AndAlso cell.ColumnIndex >= 0 Then
                    grid.InvalidateCell(cell.ColumnIndex, cell.RowIndex)
                ElseIf cell.RowIndex >= 0 Then
                    grid.InvalidateRow(cell.RowIndex)
                Else
                    grid.Invalidate()
                End If
                ' For the e-mail grid, the error display is worked out again from the bound
                ' titles.
                If grid Is Me.EmailDataGrid Then
                    UpdateEmailGridErrorVisibility()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stops at the first bound row with a blank or whitespace title; a row that isn't an
    ''' OutlookDocumentEmail counts as blank. Row errors are turned off, cell errors are shown only
    ''' if such a row exists, and the display-name column is repainted. Example: titles "Offer" and
    ''' "  " give ShowCellErrors = True.
    ''' </summary>
    Private Sub UpdateEmailGridErrorVisibility()
        Dim hasTitleError As Boolean = False
        If Me.DocumentBindingSource IsNot Nothing Then
            For rowIndex As Integer = 0 To Me.DocumentBindingSource.Count - 1
                Dim doc As OutlookDocumentEmail = TryCast(Me.DocumentBindingSource(rowIndex), OutlookDocumentEmail)
                Dim title As String = If(doc IsNot Nothing, doc.Title, String.Empty)
                If String.IsNullOrWhiteSpace(title) Then
                    hasTitleError = True
                    Exit For
                End If
            Next
        End If
        EmailDataGrid.ShowRowErrors = False
        EmailDataGrid.ShowCellErrors = hasTitleError
        EmailDataGrid.InvalidateColumn(DisplayNameColumn.Index)
    End Sub


    ''' <summary>
    ''' Supplies error text on demand for display-name cells of bound rows within range. A blank or
    ''' whitespace title, or a row that isn't an OutlookDocumentEmail, gets the mandatory-title
    ''' message; a filled title gets empty text. Other cells keep whatever text the grid already
    ''' has.
    ''' </summary>
    Private Sub EmailDataGrid_CellErrorTextNeeded(sender As Object, e As DataGridViewCellErrorTextNeededEventArgs) Handles EmailDataGrid.CellErrorTextNeeded
        If e.RowIndex >= 0 AndAlso e.ColumnIndex = DisplayNameColumn.Index AndAlso Me.DocumentBindingSource IsNot Nothing AndAlso e.RowIndex < Me.DocumentBindingSource.Count Then
            Dim doc As OutlookDocumentEmail = TryCast(Me.DocumentBindingSource(e.RowIndex), OutlookDocumentEmail)
            Dim title As String = If(doc IsNot Nothing, doc.Title, String.Empty)
            If String.IsNullOrWhiteSpace(title) Then
                e.ErrorText = Label.GetLabel("@General_TitleIsMandatory")
            Else
                e.ErrorText = String.Empty
            End If
        End If
    End Sub

#End Region

End Class
