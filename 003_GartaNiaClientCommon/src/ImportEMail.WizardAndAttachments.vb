' Drives the email-import wizard: it sets which Next/Finish buttons are enabled and binds emails,
' document types and attachments to their grids. Changing the document type pushes the new id into
' the shared document and every child item, then rebinds the email grid. Rebinding that grid hands
' the current row to RefreshAttachments. Attachment lists are built from email attachments and
' compose-PDF output items. Each item is marked for import by exclusion patterns, node kind and
' settings, shown in the grid, and then UpdateButtons recomputes the wizard buttons. Grid and
' combo-box handlers are detached while data sources are swapped, reattached in Finally blocks,
' and invoked once by hand.
Option Explicit On
Option Strict On

Imports GartaNia.Client.Properties
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Client.Common.ComposePdf
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Client.ComposePdf
Imports GartaNia.Client.Common.ImportOutlookMessages
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.StringHelperFunctions
Imports GartaNia.FileHelperFunctions
Imports GartaNia.CacheHelperFunctions
Imports GartaNia.Client.Common.ImportEMailNodes

Partial Public Class ImportEMail
    Inherits GartaNia.Client.UserInterface.BaseClasses.SimpleFormBase

#Region "Wizard"
    ''' <summary>
    ''' Recomputes every wizard button and validation marker from the current page, checked nodes,
    ''' emails and attachments; it runs again after each attachment pass (see ProcessAttachments),
    ''' so it must tolerate partially filled state.
    ''' </summary>
    Private Sub UpdateButtons()
        Try
            ' Events can fire while the form is still being built, before the controls and lists
            ' read below exist.
            If Not IsLoaded Then Exit Sub
            OutlookAttachmentColumn.Visible = False

            ' This If closes only after the attachment checkbox logic, so the lines up to setting
            ' IsSaveAllAttachments run only while page 2 is shown.
            If MainWizard.SelectedPage Is WizardPage2 Then
                Page2InfoPanel.Visible = ParentNodeFromEmailTag IsNot Nothing AndAlso
                                         CheckedNodes IsNot Nothing AndAlso
                                         CheckedNodes.Contains(ParentNodeFromEmailTag)


            Dim attachmentCount As Integer = AttachmentsDataGrid.Rows.Count
            ImportAttachmentsCheckBox.Enabled = SaveMessageCheckBox.Checked AndAlso attachmentCount > 0

            ' The attachment checkbox stays enabled only while the separate-archiving setting is
            ' not EMailAttachmentIsNoDocumentType.
            If ImportAttachmentsCheckBox.Enabled Then ImportAttachmentsCheckBox.Enabled = ForceEMailAttachmentsToBeArchivedSeparately <> Setting.SettingDropDownItemNew.EMailAttachmentIsNoDocumentType


            ' When the user cannot toggle the checkbox and the message itself is not being saved,
            ' attachments are forced on, so the import still has something to store.
            If Not ImportAttachmentsCheckBox.Enabled AndAlso Not DocList.IsSaveMessage Then ImportAttachmentsCheckBox.Checked = True
            EnableAttachmentGroupBox(attachmentCount > 0 AndAlso ImportAttachmentsCheckBox.Checked, ImportAttachmentsCheckBox.Checked)

            ' The checkbox state is copied into DocList here, so DocList.IsSaveAllAttachments only
            ' changes while page 2 is active.
            DocList.IsSaveAllAttachments = ImportAttachmentsCheckBox.Checked
            End If


            If Not Email Is Nothing Then

                ' Edit-all needs more than one item in total. For example, 1 email plus 1
                ' attachment gives 2, which enables it, but only while the message is being saved.
                DocumentEditAllButton.Enabled = (Email.Count + AllAttachmentList.Count) > 1 AndAlso SaveMessageCheckBox.Checked

                AttachmentEditAllButton.Enabled = (AllAttachmentList.Count > 1) AndAlso (CheckAllAttachmentsHaveSameDocumentType())
                ' At most one edit-all button is shown: the attachment-only one appears only when
                ' the document-wide one is disabled.
                AttachmentEditAllButton.Visible = (Not DocumentEditAllButton.Enabled) AndAlso (AttachmentEditAllButton.Enabled)

                EditAttachmentsBar.Refresh()

                ' Any pending error message blocks both Next and Finish, whichever page is shown.
                If Not String.IsNullOrEmpty(ErrorMessage) Then
                    WizardPage1.NextButtonEnabled = DevComponents.DotNetBar.eWizardButtonState.False
                    WizardPage2.FinishButtonEnabled = DevComponents.DotNetBar.eWizardButtonState.False
                Else

                    If MainWizard.SelectedPage Is WizardPage1 Then  'step 1

                        ' A media-folder shortcut among the checked nodes blocks step 1 even when
                        ' nodes are checked.
                        If CheckedNodes.Count > 0 AndAlso Not IsMediaFolderShortcutAmongCheckedNodes Then
                            WizardPage1.NextButtonEnabled = DevComponents.DotNetBar.eWizardButtonState.True
                        Else
                            WizardPage1.NextButtonEnabled = DevComponents.DotNetBar.eWizardButtonState.False
                        End If


                        If WizardPage1.NextButtonEnabled = DevComponents.DotNetBar.eWizardButtonState.True Then
                            ' A DraggingDummy node left in the checked list also blocks Next.
                            If CheckedNodes.Where(Function(o) o.NodeKind = NodeKind.DraggingDummy).Count > 0 Then
                                WizardPage1.NextButtonEnabled = DevComponents.DotNetBar.eWizardButtonState.False
                            Else
                                WizardPage1.NextButtonEnabled = DevComponents.DotNetBar.eWizardButtonState.True
                            End If
                        End If

                    ElseIf MainWizard.SelectedPage Is WizardPage2 Then 'step 2

                        Dim documentsHaveTitle = AllDocumentsHaveTitle()
                        Dim attachmentsHaveTitle = AllAttachmentsHaveTitle()
                        ' Both titles are required: one untitled email or attachment makes this
                        ' False and blocks Finish.
                        Dim hasDocumentInImport = documentsHaveTitle AndAlso attachmentsHaveTitle

                        ' Finish also needs something to import: checked attachments, the message
                        ' itself or compose-PDF objects. Mandatory fields must be filled and the
                        ' attachment grid must pass its check.
                        If hasDocumentInImport AndAlso (DocList.IsCheckedAttachments OrElse SaveMessageCheckBox.Checked OrElse NeedImportComposePdfObjects) AndAlso
                           Not IsEmptyMandatoryFields AndAlso
                           CheckAttachmentsGrid() Then

                            WizardPage2.FinishButtonEnabled = DevComponents.DotNetBar.eWizardButtonState.True
                        Else
                            WizardPage2.FinishButtonEnabled = DevComponents.DotNetBar.eWizardButtonState.False
                        End If

                        ' Finish additionally requires a selected document type; SelectedIndex -1
                        ' means none.
                        If WizardPage2.FinishButtonEnabled = DevComponents.DotNetBar.eWizardButtonState.True AndAlso DocumentTypeComboBox.SelectedIndex > -1 Then
                            WizardPage2.FinishButtonEnabled = DevComponents.DotNetBar.eWizardButtonState.True
                        Else
                            WizardPage2.FinishButtonEnabled = DevComponents.DotNetBar.eWizardButtonState.False
                        End If
                    End If

                    ' With no document types loaded, neither step can proceed.
                    If DocumentTypes.Count = 0 Then
                        WizardPage1.NextButtonEnabled = DevComponents.DotNetBar.eWizardButtonState.False
                        WizardPage2.FinishButtonEnabled = DevComponents.DotNetBar.eWizardButtonState.False
                    End If


                    'check if wizard list has data, else disable Next + Finish button
                    If CheckedNodes.Count = 0 OrElse
                CheckedNodes(0).NodeType = NodeType.RootNode OrElse
                CheckedNodes(0).NodeType = NodeType.DAELingUserNode OrElse
                CheckedNodes(0).NodeType = NodeType.UserNode OrElse
                CheckedNodes(0).NodeType = NodeType.DocumentTypeNode OrElse
                CheckedNodes(0).NodeType = NodeType.SearchFolderNode OrElse
                CheckedNodes(0).NodeType = NodeType.UserContainer OrElse
                CheckedNodes(0).NodeType = NodeType.AttachmentsFolderNode OrElse
                CheckedNodes(0).NodeType = NodeType.PublishDocumentFolder OrElse
                CheckedNodes(0).NodeType = NodeType.UnassignedDocuments OrElse
                CheckedNodes(0).NodeType = NodeType.UnclassifiedDocuments OrElse
                CheckedNodes(0).NodeType = NodeType.ArchiveRuleAttachmentsNode OrElse
                (CheckedNodes(0).NodeType = NodeType.VirtualNode AndAlso DirectCast(CheckedNodes(0), VirtualNode).VirtualNodeType <> VirtualNodeType.PDFFolder AndAlso Not CheckedNodes(0).IsDailyMailNode) Then
                        ' Only the first checked node is inspected. The types listed above, and
                        ' any virtual node that is neither a PDF folder nor a daily-mail node,
                        ' disable both buttons.
                        WizardPage1.NextButtonEnabled = DevComponents.DotNetBar.eWizardButtonState.False
                        WizardPage2.FinishButtonEnabled = DevComponents.DotNetBar.eWizardButtonState.False
                    End If

                    'Disable next, if any email is selected for deletion
                    If MainWizard.SelectedPage Is WizardPage2 AndAlso WizardPage2.FinishButtonEnabled = DevComponents.DotNetBar.eWizardButtonState.True AndAlso
                    Not Email.Aggregate(False, Function(result, item) (result Or item.Deleted)) Then
                        WizardPage2.NextButtonEnabled = DevComponents.DotNetBar.eWizardButtonState.True
                    Else
                        WizardPage2.NextButtonEnabled = DevComponents.DotNetBar.eWizardButtonState.False
                    End If
                End If
            End If

            ' The error icon on the type combo reflects the main document's mandatory fields,
            ' independent of which page is active.
            If IsEmptyMandatoryFields_MainDocument Then
                ErrorProvider.SetError(DocumentTypeComboBox, Label.GetLabel("@Validation_RequiredFieldsAreNotFilledOut"))
            Else
                ErrorProvider.SetError(DocumentTypeComboBox, "")
            End If

            ' Direction is flagged only for a saved document type that requires it while the combo
            ' still shows its first entry.
            If DocList.SharedDocument.DocumentTypeId > 0 AndAlso
           DocList.SharedDocument.DocumentType(True).IsDocumentDirectionMandatory AndAlso
           DocumentDirectionComboBoxEx.SelectedIndex = 0 Then
                ErrorProvider.SetError(DocumentDirectionComboBoxEx, Label.GetLabel("@general_mandatory"))
            Else
                ErrorProvider.SetError(DocumentDirectionComboBoxEx, String.Empty)
            End If
        Catch ex As Exception
            ' Exceptions are logged and swallowed, so a failure leaves the buttons in whatever
            ' state was reached.
            Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString, True)
        End Try
    End Sub

#End Region

#Region "General Functions"

    ''' <summary>
    ''' Rebinds the email grid to the OutlookDocumentEmail children of DocList and rebinds the
    ''' attachment checkbox to the current email.
    ''' </summary>
    Private Sub FillDocument()
        ' Detached so that clearing and resetting the DataSource does not trigger one attachment
        ' refresh per intermediate selection.
        RemoveHandler EmailDataGrid.SelectionChanged, AddressOf EmailDataGrid_SelectionChanged
        Try
            EmailDataGrid.AutoGenerateColumns = False

            ' Clearing first forces the grid to rebuild its rows from the new binding source.
            EmailDataGrid.DataSource = Nothing

            DocumentBindingSource.DataSource = DocList.GetTypedChildItems(Of OutlookDocumentEmail)()
            EmailDataGrid.DataSource = DocumentBindingSource

            ImportAttachmentsCheckBox.DataBindings.Clear()
            ' OnPropertyChanged writes each checkbox toggle straight to the current email's
            ' IsNeedImportAttachments, and the binding follows the binding source's current item.
            ImportAttachmentsCheckBox.DataBindings.Add("Checked", DocumentBindingSource, "IsNeedImportAttachments", False, DataSourceUpdateMode.OnPropertyChanged)

            ' Called by hand once, because the handler was detached during the rebind.
            EmailDataGrid_SelectionChanged(Nothing, Nothing)
        Catch ex As Exception
            Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString, True)
        Finally
            ' Reattached in Finally, so an exception during binding does not leave the grid deaf
            ' to selection changes.
            AddHandler EmailDataGrid.SelectionChanged, AddressOf EmailDataGrid_SelectionChanged
        End Try
    End Sub

    ''' <summary>
    ''' Resets NeedImportAttachmentsCB to one False entry per email and recomputes IsNeedImport for
    ''' every attachment of every email.
    ''' </summary>
    Private Sub SetAllAttachmentsIsNeedTrue()
        NeedImportAttachmentsCB.Clear()

        For Each items In Email
            NeedImportAttachmentsCB.Add(False)
            For Each atts In items.Attachments
                Dim isNeedImport = Not AttachmentShouldBeExcluded(atts.GetFullFileName, OutlookExclusions) AndAlso Not atts.IsEmbedded

                ' Even an allowed attachment is turned off when separate archiving is set to
                ' Unchecked.
                If isNeedImport Then isNeedImport = ForceEMailAttachmentsToBeArchivedSeparately <> Setting.SettingDropDownItemNew.Unchecked

                atts.IsNeedImport = isNeedImport
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns True on the first exclusion pattern matching the file name, False for a missing list
    ''' or no match.
    ''' </summary>
    Private Function AttachmentShouldBeExcluded(ByVal attName As String, ByVal exclusionList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Outlook.OutlookExclusion)) As Boolean
        If exclusionList Is Nothing Then
            Return False
        End If

        For Each item In exclusionList
            ' Pattern and name are both lowercased, so letter case is ignored. For example,
            ' pattern "\.png$" matches "Logo.PNG" as "logo.png". A new Regex is built for every
            ' pattern on every call.
            Dim exclusionRegex As New System.Text.RegularExpressions.Regex(item.Pattern.ToLower())

            If exclusionRegex.IsMatch(attName.ToLower()) Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Loads DocumentTypes into the combo, preselects a default and applies it through the
    ''' value-changed handler.
    ''' </summary>
    Private Sub FillDocumentTypes()
        RemoveHandler DocumentTypeComboBox.SelectedValueChanged, AddressOf DocumentTypeComboBox_ValueMemberChanged
        Try
            ' DisplayMember and ValueMember are set before the DataSource is reassigned, so the
            ' list binds with the right columns in one pass.
            DocumentTypeComboBox.DataSource = Nothing
            DocumentTypeComboBox.DisplayMember = "Name"
            DocumentTypeComboBox.ValueMember = "DocumentTypeId"
            DocumentTypeComboBox.DataSource = DocumentTypes

            Dim defaultDocumentTypIdToSet As Integer
            If DailyMailNodeSelected Then
                defaultDocumentTypIdToSet = GartaNia.Fundamentals.Model.DocumentType.DefaultDocumentTypeIdForDailyMail
            Else
                defaultDocumentTypIdToSet = DefaultDocumentTypeId
            End If

            ' This tests the default chosen above, so in daily-mail mode the daily-mail default
            ' is applied when it is above zero.
            If defaultDocumentTypIdToSet > 0 Then
                ' Setting SelectedValue picks the matching DocumentTypeId. With no positive
                ' default, the first type is chosen; with an empty list nothing is selected.
                DocumentTypeComboBox.SelectedValue = defaultDocumentTypIdToSet
            ElseIf DocumentTypes.Count > 0 Then
                DocumentTypeComboBox.SelectedIndex = 0
            End If
            ' The handler is detached above, so the chosen type is pushed into DocList explicitly
            ' here.
            DocumentTypeComboBox_ValueMemberChanged(Nothing, Nothing)

        Catch ex As Exception
            Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString, False)
            ' Unlike most handlers in this class, a failure here is also shown to the user.
            MsgBox(ex.ToString, MsgBoxStyle.Critical, Label.GetLabel("@general_gartania"))
        Finally
            AddHandler DocumentTypeComboBox.SelectedValueChanged, AddressOf DocumentTypeComboBox_ValueMemberChanged
        End Try
    End Sub

    ''' <summary>
    ''' Propagates the selected type id into DocList, its shared document and every child item, then
    ''' rebinds the email grid.
    ''' </summary>
    Private Sub DocumentTypeComboBox_ValueMemberChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DocumentTypeComboBox.SelectedValueChanged
        ' CInt of Nothing yields 0, so a combo without a selection stores type id 0.
        DocList.DocumentTypeId = CInt(DocumentTypeComboBox.SelectedValue)
        DocList.SharedDocument.DocumentTypeId = DocList.DocumentTypeId

        'when changing the doc type, all child items also have to be changed
        If DocList.ChildItems IsNot Nothing AndAlso DocList.ChildItems.Count > 0 Then
            For i = 0 To DocList.ChildItems.Count - 1
                DocList.ChildItems(i).DocumentTypeId = DocList.DocumentTypeId

                If TypeOf DocList.ChildItems(i) Is OutlookDocumentEmail Then
                    Dim onlyUnprocessed = Not CType(DocList.ChildItems(i), OutlookDocumentEmail).IsDocumentCreated
                    ' The indexer argument selects, per email, whether only its not-yet-created
                    ' document is changed; the next line clears SuppressSettingDefaultValues on
                    ' the False-indexed item.
                    CType(DocList.ChildItems(i), OutlookDocumentEmail)(onlyUnprocessed).DocumentTypeId = DocList.DocumentTypeId
                    CType(DocList.ChildItems(i), OutlookDocumentEmail)(False).SuppressSettingDefaultValues = False
                End If
            Next
        End If

        ' Mandatory fields are rechecked for the new type before the grid is rebound.
        CheckIfMandatoryFieldOk(True)

        ' Rebinding after the ids are set makes the grid and attachment list reflect the new type;
        ' the custom-field cache is then cleared because its fields belong to the old type.
        FillDocument()
        ClearDesignCache()

    End Sub

    Private Sub ClearDesignCache()
        If DocList IsNot Nothing Then
            DocList.ClearCustomFields()
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the attachment list for the newly selected email; with no current row there is
    ''' nothing to show.
    ''' </summary>
    Private Sub EmailDataGrid_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If EmailDataGrid.CurrentRow Is Nothing Then
            Exit Sub
        End If

        RefreshAttachments(False)
    End Sub

    Private Sub EmailDataGrid_CellToolTipTextNeeded(ByVal sender As Object, ByVal e As DataGridViewCellToolTipTextNeededEventArgs) Handles EmailDataGrid.CellToolTipTextNeeded
        e.ToolTipText = Label.GetLabel("OutlookWizard_EditMessageNameTip")
    End Sub

    Private Sub ClearEmailGridErrors()
        ' Clears only the DisplayNameColumn error text, row by row.
        For i As Integer = 0 To EmailDataGrid.RowCount - 1
            EmailDataGrid.Rows(i).Cells(DisplayNameColumn.Index).ErrorText = String.Empty
        Next
    End Sub

#End Region

#Region "New Attachment functions"

    ''' <summary>
    ''' Builds one list of grid rows: email attachments first, then the non-empty compose-PDF output
    ''' items. A null source is skipped, so both null gives an empty list.
    ''' </summary>
    Private Function GenerateAttachmentDataSourceList(attachmentList As GartaNiaObjectList(Of OutlookDocumentAttachmentClass),
                                                      composePdfObject As ComposePdf.ComposePdfOutlookObject) As GartaNiaObjectList(Of AttachmentDataSourceObject)
        Dim returnList = New GartaNiaObjectList(Of AttachmentDataSourceObject)

        'standard attachments from email
        If attachmentList IsNot Nothing Then
            For Each item As OutlookDocumentAttachmentClass In attachmentList
                returnList.Add(New AttachmentDataSourceObject(item))
            Next
        End If

        'Add attachments from ComposePdfObject
        If composePdfObject IsNot Nothing Then
            For Each item As ComposePdf.ComposePdfOutputItem In composePdfObject.OutputItems
                If item.IsEmpty = False Then
                    ' A compose-PDF item without a type (id 0) gets the attachment default. This
                    ' writes into the output item itself, not only into the row.
                    If item.DocumentTypeId = 0 Then
                        item.DocumentTypeId = GetDefaultDocumentTypeIdForAttachment()
                    End If

                    returnList.Add(New AttachmentDataSourceObject(item))
                End If
            Next
        End If

        Return returnList
    End Function

    ''' <summary>
    ''' Stops at the first attachment whose file name is media; null or empty lists give False.
    ''' </summary>
    Private Function IsAnyMediaAttached() As Boolean
        If AllAttachmentList IsNot Nothing AndAlso AllAttachmentList.Count > 0 Then
            For Each item In AllAttachmentList
                If Global.Gartania.StringHelperFunctions.ExtensionHelper.IsDocumentMedia(item.Attachment.GetFullFileName) Then
                    Return True
                End If
            Next
        End If

        Return False
    End Function

    ''' <summary>
    ''' Stops at the first attachment that belongs to an archive.
    ''' </summary>
    Private Function IsAnyArchiveItemAttached() As Boolean
        If AllAttachmentList IsNot Nothing AndAlso AllAttachmentList.Count > 0 Then
            For Each item In AllAttachmentList
                If item.Attachment.IsPartOfArchive Then
                    Return True
                End If
            Next
        End If

        Return False
    End Function

    Private Function NeedImportAttachments(ByVal mailItem As Mail) As Boolean
        ' And evaluates both operands: the mail must have at least one attachment marked for
        ' import and the checkbox must be checked.
        Return (mailItem.CountNeedImport) > 0 And ImportAttachmentsCheckBox.Checked
    End Function

    Private Function AllowSaveAttachmentAsDocument(ByVal mailItem As Mail) As Boolean
        ' Counts all attachments, not only those marked for import.
        Return (mailItem.AttachmentsCount > 0) And ImportAttachmentsCheckBox.Checked
    End Function

    ''' <summary>
    ''' Marks each attachment row for import, picks a version-update action in attachments mode,
    ''' then fills the grid and refreshes checks and buttons in that order.
    ''' </summary>
    Private Sub ProcessAttachments(ByRef attachmentList As GartaNiaObjectList(Of AttachmentDataSourceObject),
                                   ByVal setNeedImportTrue As Boolean)

        Dim attachmentCount As Integer = attachmentList.Count
        EnableAttachmentGroupBox(attachmentCount > 0 And ImportAttachmentsCheckBox.Checked, ImportAttachmentsCheckBox.Checked)

        ' With no attachments the import checkbox is cleared, which page 2 then carries into
        ' DocList.IsSaveAllAttachments.
        If attachmentCount = 0 Then
            ImportAttachmentsCheckBox.Checked = False
        End If

        'set is need import for all attachments
        If attachmentCount > 0 Then
            For Each item In attachmentList
                If setNeedImportTrue Then
                    ' Compose-PDF rows have no OutlookDocumentAttachment, so they skip the
                    ' exclusion and embedded tests and start as wanted.
                    Dim isNeedImport = True
                    Dim allowMediaAttachment = item.IsDocumentMedia
                    Dim allowDailyMailAttachment = item.IsDocumentDailyMail

                    If item.OutlookDocumentAttachment IsNot Nothing Then
                        isNeedImport = Not AttachmentShouldBeExcluded(item.OutlookDocumentAttachment.Attachment.GetFullFileName, OutlookExclusions) AndAlso
                                       Not item.OutlookDocumentAttachment.Attachment.IsEmbedded
                    End If
                    ' Daily-mail mode keeps only daily-mail-capable items; otherwise a checked
                    ' media folder keeps only media items. Daily mail takes precedence.
                    If DailyMailNodeSelected Then
                        isNeedImport = isNeedImport And allowDailyMailAttachment
                    ElseIf IsMediaFolderAmongCheckedNodes() Then
                        isNeedImport = isNeedImport And allowMediaAttachment
                    End If

                    If isNeedImport Then
                        ' Untitled items are dropped when attachments get no document type of
                        ' their own or the archiving type is unset.
                        If String.IsNullOrEmpty(item.Title) AndAlso (ForceEMailAttachmentsToBeArchivedSeparately = Setting.SettingDropDownItemNew.EMailAttachmentIsNoDocumentType OrElse ForceEMailAttachmentsToBeArchivedSeparately = Setting.SettingDropDownItemNew.ArchiveTypeNotSet) Then
                            isNeedImport = False
                        End If
                    End If

                    item.IsNeedImport = isNeedImport

                    'for archive item, IsNeedImport has to be set to true
                    If item.IsPartOfArchive Then
                        ' Archive members are always imported, overriding every earlier rule.
                        item.IsNeedImport = True
                    Else
                        'if archive item is already imported, then set IsNeedImport to false
                        If String.Equals(item.Extension, "zip", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(item.Extension, ".zip", StringComparison.OrdinalIgnoreCase) Then
                            ' A zip container is skipped once its extracted items are in the list.
                            ' For example, report.zip plus two extracted files means the two files
                            ' are imported and the zip is not.
                            If (HasArchiveItems(attachmentList)) Then
                                item.IsNeedImport = False
                            End If
                        End If
                    End If

                End If

                ' This block runs whether or not setNeedImportTrue is set. It needs at least one
                ' checked node, because CheckedNodes(0) is read.
                If Not SaveMessageCheckBox.Checked AndAlso AttachmentActionTypeAllowed(OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument) Then 'Attachments Mode

                    Dim tmpNode As NodeBase = CheckedNodes(0)
                    ' Looks for existing documents with the same title and extension under the
                    ' first checked node.
                    item.DocumentVersionUpdateInfo = DocumentVersionUpdateInfoCache.GetDocumentsInformationByName(MyApplication.Provider, item.Document.Title, item.Document.Extension, tmpNode.GetFileId(), tmpNode.Id, tmpNode.NodeType, "")

                    ' Reads the user-level value of the Outlook new-version processing setting.
                    Dim autoVersionOutlookSetting = CType(GartaNia.Fundamentals.Model.Settings.AllSettings(Setting.SettingEnum.UpdateDocuments_NewVersionProcessingMode_OL).Value, Setting.DropDownValueNew).Value(Setting.TypeSetting.UserSetting)

                    ' Versioning applies only with matches, the auto-version-with-history setting,
                    ' a known document id, publish and create permissions, and a document that is
                    ' neither locked nor checked out.
                    If item.DocumentVersionUpdateInfo.MatchingDocumentsCount > 0 AndAlso autoVersionOutlookSetting = Setting.SettingDropDownItemNew.AutoVersionYesUseVersionHistory AndAlso
                        item.DocumentVersionUpdateInfo.DocumentId <> 0 AndAlso
                        item.DocumentVersionUpdateInfo.PublishDocumentPermission AndAlso
                        item.DocumentVersionUpdateInfo.Locked = False AndAlso
                        item.DocumentVersionUpdateInfo.DocumentCheckedOut = False AndAlso
                        item.DocumentVersionUpdateInfo.CreateDocumentPermission Then

                        Dim newDocumentParentNode As GartaNia.Fundamentals.Model.Nodes.NodeBase
                        ' Exactly one match makes the attachment a new version of that document
                        ' and uses it as parent. Several matches fall back to the email's location
                        ' and leave the parent unchanged.
                        If item.DocumentVersionUpdateInfo.MatchingDocumentsCount = 1 Then
                            item.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument
                            newDocumentParentNode = GartaNia.Fundamentals.Model.Nodes.Document.Create(GartaNia.Fundamentals.Model.Document.LoadById(MyApplication.Provider, item.DocumentVersionUpdateInfo.DocumentId, False, False, False, False, False, False, False))
                        Else
                            item.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.SameLocationAsEmail
                            newDocumentParentNode = Nothing
                        End If

                        If newDocumentParentNode IsNot Nothing Then
                            item.ParentNode = newDocumentParentNode

                            If item.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument Then
                                If item.ParentNodeIsSet Then
                                    ' Document types are reloaded only after the parent node is
                                    ' actually set, since the new parent can change them.
                                    LoadDocumentTypes()
                                End If

                            End If
                            CheckControlsHowToCreateDocumentWizardPage(Nothing, Nothing)
                        End If

                    End If

                End If

            Next
        End If

        'fill gridview
        FillAttachmentsGrid(attachmentList)

        ' The grid is filled before these calls, because UpdateButtons reads the grid's row count
        ' and grid checks.
        CheckAttachments()

        UpdateButtons()
    End Sub

    ''' <summary>
    ''' Sets ImagesPresentInAttachment when any attachment is an image and presets the hidden resize
    ''' checkbox from the resize setting.
    ''' </summary>
    Private Sub CheckResizeImages(ByVal attachmentList As GartaNiaObjectList(Of OutlookDocumentAttachmentClass))
        For Each item In attachmentList
            If Global.Gartania.StringHelperFunctions.ExtensionHelper.IsDocumentImage(item.Attachment.GetFullFileName) Then
                ' The flag is only ever set to True here, so a True from an earlier list persists.
                ImagesPresentInAttachment = True
                Exit For
            End If
        Next

        If ImagesPresentInAttachment Then
            ' The checkbox is hidden in every branch; it ends checked only under the automatic
            ' resize setting with images present.
            If ImageHelperFunctions.Image.UseResizeImage() = Setting.SettingDropDownItemNew.ResizeImageAutomaticWithoutGartaNiaSetting Then
                ResizeImageCheckBox.Visible = False
                ResizeImageCheckBox.Checked = True
            Else
                ResizeImageCheckBox.Visible = False
                ResizeImageCheckBox.Checked = False
            End If
        Else
            ResizeImageCheckBox.Visible = False
            ResizeImageCheckBox.Checked = False
        End If
    End Sub
#End Region

End Class
