' Runs the archive step of an e-mail import wizard. It trims titles edited in the e-mail and
' attachment grids and copies them into the data objects. It enables controls according to the
' "save message" and "import attachments" check boxes, and stops a zip attachment and the entries
' taken from it from both being imported. ArchiveStepSelected checks the checked target nodes,
' re-parents every document in DocList to the first checked folder, archives, and then repeats for
' each remaining checked node. EventsEnabled is shared state: the check-box handler reacts only
' while it is True, and clears it while it changes controls itself.
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports GartaNia.Client.ComposePdf
Imports GartaNia.Client.Common.Archiving
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Functions
Imports Microsoft.Office.Interop

Partial Public Class ImportEMail
    Inherits SimpleFormBase

#Region " Helper functions "

    ''' <summary>
    ''' Handles edits in both grids. Only the title column of each grid (DisplayNameColumn for
    ''' e-mails, DocumentNameColumn for attachments) is copied into a data object. Other string
    ''' cells are only trimmed.
    ''' </summary>
    Private Sub EmailAttachmentsGrid_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles EmailDataGrid.CellValueChanged, AttachmentsDataGrid.CellValueChanged
        If TypeOf sender Is DataGridViewX Then
            Dim grid As DataGridViewX = CType(sender, DataGridViewX)
            ' Header cells report -1 as their index, and an event can arrive for a row that is
            ' already gone, so both indices are bounds-checked before the cell is read.
            If e.ColumnIndex >= 0 AndAlso e.RowIndex >= 0 AndAlso
               e.ColumnIndex < grid.Columns.Count AndAlso
               e.RowIndex < grid.Rows.Count Then
                Dim cell As DataGridViewCell = grid.Rows(e.RowIndex).Cells(e.ColumnIndex)
                Dim isEmailTitle As Boolean = TypeOf (sender) Is DataGridViewX _
                    AndAlso sender Is EmailDataGrid AndAlso e.ColumnIndex = DisplayNameColumn.Index
                Dim isAttachTitle As Boolean = TypeOf (sender) Is DataGridViewX _
                    AndAlso sender Is AttachmentsDataGrid AndAlso e.ColumnIndex = DocumentNameColumn.Index
                If isEmailTitle OrElse isAttachTitle Then
                    ' Convert.ToString turns a Nothing cell value into an empty string, so Trim
                    ' cannot fail. For example, "  Invoice " becomes "Invoice", and s then holds
                    ' the trimmed text, so the object receives exactly what the grid shows.
                    Dim s As String = System.Convert.ToString(cell.Value)
                    Dim ns As String = s.Trim()
                    If s <> ns Then
                        'replace value first!!! else goto end
                        cell.Value = ns
                        s = ns
                    End If
                    If TypeOf sender Is DataGridViewX Then
                        Dim dg As DataGridViewX = CType(sender, DataGridViewX)
                        If dg Is EmailDataGrid Then
                            If CurrentEmail IsNot Nothing Then
                                With CurrentEmail
                                    ' Runs only on the first edit of this e-mail. Its properties
                                    ' are filled, and custom data and date taken are loaded into
                                    ' the document with preserveValues True. Setting
                                    ' ObjectIsModified keeps later edits from repeating this, so
                                    ' they only overwrite Title.
                                    If Not .ObjectIsModified Then
                                        .Email.FillEmailProperties(String.Empty)
                                        Dim preserveValues As Boolean = True
                                        .GetCustomDataAndDateTaken(.Email, preserveValues, .Document(False).CustomData, .Document(False).DateTaken)
                                        ' HasAttachment is True only when the e-mail has at least
                                        ' one attachment and its attachments are not embedded.
                                        .Document(False).HasAttachment = (.Email.AttachmentsCount > 0 AndAlso Not .Email.AttachmentsEmbedded)
                                        .ObjectIsModified = True
                                    End If
                                    .Title = s
                                End With
                                ' The empty-title error is shown or cleared on the title cell; an
                                ' empty or whitespace title is still stored in Title.
                                SetTitleEmptyError(String.IsNullOrWhiteSpace(s), grid.Rows(e.RowIndex).Cells(DisplayNameColumn.Index))
                            End If
                        ElseIf dg Is AttachmentsDataGrid Then
                            Dim attDSo As AttachmentDataSourceObject
                            ' Maps the grid row to its attachment object. When it is Nothing,
                            ' nothing is stored, but the empty-title error below is still set.
                            attDSo = GetAttachmentObjectFromGrid(e.RowIndex)
                            If attDSo IsNot Nothing Then
                                With attDSo
                                    If Not .ObjectIsModified Then
                                        ' An attachment without an OutlookDocumentAttachment is
                                        ' only marked modified; no e-mail properties or custom
                                        ' data are loaded for it.
                                        If .OutlookDocumentAttachment IsNot Nothing Then
                                            .OutlookDocumentAttachment.Attachment.Email.FillEmailProperties(String.Empty)
                                            Dim preserveValues As Boolean = True
                                            .OutlookDocumentAttachment.GetCustomDataAndDateTaken(.OutlookDocumentAttachment.Attachment.Email,
                                                                                                preserveValues,
                                                                                                .OutlookDocumentAttachment.Document(False).CustomData,
                                                                                                .OutlookDocumentAttachment.Document(False).DateTaken)
                                        End If
                                        .ObjectIsModified = True
                                    End If
                                    .Title = s
                                End With
                            End If
                            SetTitleEmptyError(String.IsNullOrWhiteSpace(s), grid.Rows(e.RowIndex).Cells(DocumentNameColumn.Index))
                        End If
                    End If
                    ' Title cells are complete here. The Else branch below only handles other
                    ' columns.
                    Exit Sub
                Else
                    ' Non-title columns: only String values are trimmed, other value types are
                    ' left as they are, and nothing is copied to a data object.
                    If TypeOf cell.Value Is String Then
                        Dim s As String = CType(cell.Value, String)
                        Dim ns As String = s.Trim()
                        If s <> ns Then
                            'replace value first!!! else goto end
                            cell.Value = ns
                        End If
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Walks the control tree under the e-mail group box recursively. Each control is enabled only
    ''' while SaveMessageCheckBox is checked, except ComposePdfButton, TableLayoutPanel1 and
    ''' EditEmailsBarBar. ComposePdfButton takes its visibility and enabled state from its own
    ''' checks, and the other two stay enabled.
    ''' </summary>
    Private Sub CheckEmailGroupBox(ByVal controls As Control.ControlCollection)
        ' These two buttons are set again on every recursive call, always to the same value.
        DocumentEditButton.Enabled = SaveMessageCheckBox.Checked
        DocumentEditAllButton.Enabled = SaveMessageCheckBox.Checked
        If controls IsNot Nothing Then
            For Each control As Control In controls
                If control IsNot ComposePdfButton AndAlso
                   control IsNot TableLayoutPanel1 AndAlso
                   control IsNot EditEmailsBarBar Then
                    control.Enabled = SaveMessageCheckBox.Checked
                Else
                    If control Is ComposePdfButton Then
                        control.Visible = ShowComposePdfButton()
                        control.Enabled = CanComposePdf()
                    Else
                        control.Enabled = True
                    End If
                End If
                ' Recursion also enters the excluded containers, so a control inside
                ' TableLayoutPanel1 is still disabled when the box is unchecked.
                If control.Controls IsNot Nothing Then
                    CheckEmailGroupBox(control.Controls)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Runs for both check boxes. The first lines always run. The rest runs only while
    ''' EventsEnabled is True, and the flag is cleared for the body. Check-box changes made here,
    ''' such as the one that follows when SaveMessageCheckBox is unchecked, re-enter this handler,
    ''' but they only run the first lines.
    ''' </summary>
    Private Sub CheckControlsHowToCreateDocumentWizardPage(sender As Object, e As EventArgs) _
        Handles SaveMessageCheckBox.CheckedChanged, ImportAttachmentsCheckBox.CheckedChanged
        If CurrentEmail IsNot Nothing Then
            ' Keeps the current e-mail's flag in step with the box, including when the box is
            ' changed from code further down.
            CurrentEmail.IsNeedImportAttachments = ImportAttachmentsCheckBox.Checked
        End If
        If Not ImportAttachmentsCheckBox.Checked Then
            AttachmentsDataGrid.ClearSelection()
        End If
        'only change needed flags if caused by checkbox event, not by functions
        If EventsEnabled Then
            If sender IsNot Nothing Then
                If sender Is SaveMessageCheckBox Then
                    ' On unchecking, each attachment whose action is none becomes
                    ' SameLocationAsEmail; all other actions are kept. Compose-PDF output items
                    ' are then corrected to match.
                    If Not SaveMessageCheckBox.Checked Then
                        If AllAttachmentList IsNot Nothing AndAlso AllAttachmentList.Count > 0 Then
                            For Each attachItem In AllAttachmentList
                                If attachItem.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.none Then
                                    attachItem.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.SameLocationAsEmail
                                End If
                            Next
                            CorrectActionTypeForAllComposePdfOutputItems()
                        End If
                    Else
                        'Checkbox true
                        'force attachments?
                        If SaveMessageCheckBox.Checked AndAlso
                        ForceEMailAttachmentsToBeArchivedSeparately = AttachmentsArchiveSeparatelySetting.ForceArchiveSeparatelyNotPossible Then
                            ' On re-checking, only under ForceArchiveSeparatelyNotPossible,
                            ' attachments set to SameLocationAsEmail are switched back to
                            ' AttachToEmail. Under other settings, re-checking leaves actions
                            ' unchanged.
                            If AllAttachmentList IsNot Nothing AndAlso AllAttachmentList.Count > 0 Then
                                For Each attachitem In AllAttachmentList
                                    If attachitem.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.SameLocationAsEmail Then
                                        attachitem.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.AttachToEmail
                                    End If
                                Next
                                CorrectActionTypeForAllComposePdfOutputItems()
                            End If
                        End If
                    End If

                    ' The attachment list is refreshed after either branch, but only when
                    ' SaveMessageCheckBox raised the event.
                    RefreshAttachments()
                End If
            End If

            Try
                ' Cleared for the whole block. Finally sets it back even after the early Exit Sub
                ' or an exception.
                EventsEnabled = False

                If EmailDataGrid.CurrentRow IsNot Nothing Then
                    ' Commits a pending cell edit in the attachment grid, so CheckAttachmentsGrid
                    ' and the import flags below read committed values.
                    AttachmentsDataGrid.EndEdit()
                    Dim allowSave As Boolean = True
                    Dim attachmentsCount As Integer = 0
                    ' The current position in DocumentBindingSource indexes
                    ' NeedImportAttachmentsCB. It is range-checked, so with 3 entries an index of
                    ' 3 is not written. Nothing is written when the call did not come from an
                    ' event sender.
                    If sender IsNot Nothing AndAlso
                        DocumentBindingSource.IndexOf(DocumentBindingSource.Current) >= 0 AndAlso
                        DocumentBindingSource.IndexOf(DocumentBindingSource.Current) < NeedImportAttachmentsCB.Count Then
                        NeedImportAttachmentsCB(DocumentBindingSource.IndexOf(DocumentBindingSource.Current)) = ImportAttachmentsCheckBox.Checked
                    End If
                    CheckEmailGroupBox(EmailGroupBox.Controls)
                    ' The attachment grid is enabled only when AllowSaveAttachmentAsDocument
                    ' accepts the e-mail at the current binding position.
                    Dim hasAttachmentsToPresent As Boolean = AllowSaveAttachmentAsDocument(Email(DocumentBindingSource.IndexOf(DocumentBindingSource.Current)))
                    AttachmentsDataGrid.Enabled = hasAttachmentsToPresent

                    If sender Is SaveMessageCheckBox Then
                        ' The binding is dropped and re-added only while the message is saved.
                        ' While it is not saved, the box is unbound, so the value set below does
                        ' not flow back into IsNeedImportAttachments through the binding.
                        ImportAttachmentsCheckBox.DataBindings.Clear()
                        If SaveMessageCheckBox.Checked Then
                            ImportAttachmentsCheckBox.DataBindings.Add("Checked", DocumentBindingSource, "IsNeedImportAttachments", False, DataSourceUpdateMode.OnPropertyChanged)
                        End If
                    End If

                    If Not SaveMessageCheckBox.Checked Then
                        ImportAttachmentsCheckBox.Enabled = False
                        ' With the message not saved, the box is disabled and checked exactly when
                        ' AllAttachmentList has at least one item. This raises CheckedChanged,
                        ' which with EventsEnabled False only updates CurrentEmail.
                        ImportAttachmentsCheckBox.Checked = AllAttachmentList.Count > 0
                        If sender Is SaveMessageCheckBox AndAlso
                            ForceEMailAttachmentsToBeArchivedSeparately = AttachmentsArchiveSeparatelySetting.NormalBehaviour Then
                            ' A full refresh of the attachments happens only under NormalBehaviour
                            ' and only when the save check box caused this call.
                            RefreshAttachments(True)
                        End If
                    End If
                    CheckAttachments()
                    If sender Is ImportAttachmentsCheckBox Then
                        If ImportAttachmentsCheckBox.Checked AndAlso
                        ForceEMailAttachmentsToBeArchivedSeparately = AttachmentsArchiveSeparatelySetting.NormalBehaviour Then
                            RefreshAttachments(True)
                        End If
                    End If

                    UpdateButtons()

                    ' And and Or do not short-circuit, so CheckAttachmentsGrid runs every time.
                    ' Saving needs at least one of the two boxes checked and the attachment grid
                    ' to pass its check.
                    allowSave = (attachmentsCount = 0) And (SaveMessageCheckBox.Checked Or ImportAttachmentsCheckBox.Checked) And CheckAttachmentsGrid()


                    ' This can keep Finish enabled or turn it off, never turn it on. For example,
                    ' if Finish is False and allowSave is True, it stays False.
                    If WizardPage2.FinishButtonEnabled = eWizardButtonState.True AndAlso allowSave Then
                        WizardPage2.FinishButtonEnabled = eWizardButtonState.True
                    Else
                        WizardPage2.FinishButtonEnabled = eWizardButtonState.False
                    End If
                    If MainWizard.SelectedPage Is WizardPage2 AndAlso WizardPage2.FinishButtonEnabled = eWizardButtonState.True Then
                        ' Aggregate ORs the Deleted flags starting from False, so an empty Email
                        ' list counts as nothing deleted. Next is enabled only on WizardPage2 with
                        ' Finish enabled and no deleted e-mail. Exit Sub still passes through
                        ' Finally.
                        If Not Email.Aggregate(False, Function(result, item) (result OrElse item.Deleted)) Then
                            WizardPage2.NextButtonEnabled = eWizardButtonState.True
                            Exit Sub
                        End If
                    End If
                    WizardPage2.NextButtonEnabled = eWizardButtonState.False

                End If
            Finally
                ' Runs after every pass, including the early exit, before events are enabled
                ' again.
                CheckIfMandatoryFieldOk(False)
                EventsEnabled = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Zip-Archive, welches Anhänge enthält, deren Speichern aktiv ist, kann nicht mehr gespeichert werden, weil sie durch Entpacken dieses Zips importiert werden.
    ''' Umgekehrt ist es das gleiche: Anhänge, die im Zip mitgeliefert werden, können nicht gespeichert werden, wenn das Zip-Archive gespeichert wird.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CheckArchiveItems()
        ' Under ForceArchiveSeparatelyNotPossible, the zip and its entries are not excluded from
        ' each other.
        If ForceEMailAttachmentsToBeArchivedSeparately = AttachmentsArchiveSeparatelySetting.ForceArchiveSeparatelyNotPossible Then
            Exit Sub
        End If
        If IsAnyArchiveItemAttached() Then
            ' Only the first selected row is examined, and only when its save cell holds True.
            If AttachmentsDataGrid.SelectedRows.Count > 0 Then
                Dim attachmentItem = GetAttachmentObjectFromGrid(AttachmentsDataGrid.SelectedRows(0).Index)
                If attachmentItem IsNot Nothing Then
                    Dim outlookDocumentAttachment = attachmentItem.OutlookDocumentAttachment
                    If outlookDocumentAttachment IsNot Nothing AndAlso CType(AttachmentsDataGrid.SelectedRows(0).Cells(SaveAttachmentColumn.Index).Value, Boolean) Then
                        ' The extension is matched with and without a leading dot, and
                        ' case-insensitively, so "ZIP" is matched too.
                        If String.Equals(outlookDocumentAttachment.Extension, "zip", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(outlookDocumentAttachment.Extension, ".zip", StringComparison.OrdinalIgnoreCase) Then
                            'alle check des Zips off setzen
                            For Each Attach As OutlookDocumentAttachmentClass In AllAttachmentList
                                ' Entries of the selected zip are the items that are part of an
                                ' archive and carry the zip's GUID; each of them is set to not be
                                ' imported.
                                If Attach.Attachment.IsPartOfArchive AndAlso
                                    Attach.Attachment.GUID = outlookDocumentAttachment.Attachment.GUID Then
                                    Attach.Attachment.IsNeedImport = False
                                End If
                            Next
                            ' Redraws the grid so the cleared save check boxes are visible.
                            AttachmentsDataGrid.Refresh()
                        End If
                    End If
                    If outlookDocumentAttachment IsNot Nothing AndAlso CType(AttachmentsDataGrid.SelectedRows(0).Cells(SaveAttachmentColumn.Index).Value, Boolean) Then
                        ' The reverse case: when the selected item is an archive entry, the item
                        ' with the same GUID that is not part of an archive (the zip itself) is
                        ' set to not be imported.
                        If outlookDocumentAttachment.Attachment.IsPartOfArchive Then
                            For Each attachItem As OutlookDocumentAttachmentClass In AllAttachmentList
                                If attachItem.Attachment.IsPartOfArchive = False AndAlso
                                    attachItem.Attachment.GUID = outlookDocumentAttachment.Attachment.GUID Then
                                    attachItem.Attachment.IsNeedImport = False
                                End If
                            Next
                            AttachmentsDataGrid.Refresh()
                        End If
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Tracing is switched on only by placing addin_track.txt beside the assembly; without that
    ''' file nothing is written. The path comes from the assembly CodeBase with its file-URI prefix
    ''' stripped (with or without a space) and backslashes turned into slashes. TrackPath is rebuilt
    ''' on every call. Any exception is swallowed, so tracing never interrupts the caller.
    ''' </summary>
    Public Shared Sub Track(message As String)
        Try
            TrackPath = IO.Path.Combine(IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.GetName.CodeBase.Replace("file: ///", "").Replace("file:///", "").Replace("\", "/")), "addin_track.txt")
            If Functions.File.FileExists(TrackPath) Then
                ' Each line is a 12-hour timestamp with milliseconds and AM/PM, then " : " and the
                ' message.
                IO.File.AppendAllText(TrackPath, String.Concat(DateTime.Now.ToString("MM/dd/yyyy hh:mm:ss.fff tt"), " : ", message, ControlChars.NewLine))
            End If
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Archives every document in DocList to each checked node in turn. deleteIfSucceed applies
    ''' only to the first, primary folder. If archiving is not possible, or no checked folder
    ''' exists, the wizard returns to the first page.
    ''' </summary>
    Private Sub ArchiveStepSelected(Optional deleteIfSucceed As Boolean = False)
        Track("ArchiveStepSelected - START")
        MyApplication.CloseFeatureAd()
        Track("ArchiveStepSelected - FeatureAd CLOSED")
        Dim selectedLocation As NodeBase
        Dim CopyPartsToParentFile As Part.CopyPartsFromDocumentToParentFile
        Dim multiArchive As Boolean
        Dim selectedComposePdfObject As ComposePdf.ComposePdfOutlookObject
        Dim userAcccount As String
        Dim savedPasswordPdfDecrypt As String

        ' Commits any pending attachment-grid edit, so the archived data includes it.
        AttachmentsDataGrid.EndEdit()
        If Not ArchiveIsPossible() Then
            MainWizard.SelectedPage = WizardPage1
            Exit Sub
        End If
        Track("ArchiveStepSelected - Archive is possible")

        ' The first checked folder is the primary location. Checked nodes of other kinds stay in
        ' CheckedNodes and are archived in the loop further down.
        selectedLocation = CheckedNodes.Where(Function(o) o.NodeKind = (NodeKind.Folder)).FirstOrDefault()
        If selectedLocation Is Nothing Then
            MainWizard.SelectedPage = WizardPage1
            Exit Sub
        End If
        Track("ArchiveStepSelected. First Original location DETECTED")

        Track("ArchiveStepSelected. GetTypeOfCopyPartsToParentFile - START")
        CopyPartsToParentFile = GetTypeOfCopyPartsToParentFile()
        Track("ArchiveStepSelected. GetTypeOfCopyPartsToParentFile - END")

        ' Counts as a multiple archive when there is more than one document or more than one
        ' target; the progress dialog is prepared and shown only then.
        multiArchive = DocList.ChildItems.Count > 1 OrElse CheckedNodes.Count > 1

        If multiArchive Then
            Track("ArchiveStepSelected. MultiArchive - START")
            ArchivingAction.PrepareArchive()
            ArchivingAction.ShowArchivingDialog()
            Track("ArchiveStepSelected. MultiArchive - END")
        End If

        Track("ArchiveStepSelected. ClearCache - START")
        Organization_LoadDocumentsByParent_Cache.ClearCache() 'Next GetStandardNodeOrFolder may return an updated node
        Track("ArchiveStepSelected. ClearCache - END")

        UpdateParentForAllDocuments(selectedLocation)
        Track("ArchiveStepSelected. UpdateParentForAllDocuments - Done")

        Track("Archiving.ArchivingAction.Archive - START")
        selectedComposePdfObject = Nothing
        ' The compose-PDF object is used only when the message itself is not saved, and its output
        ' items are aimed at the primary folder.
        If Not SaveMessageCheckBox.Checked Then
            selectedComposePdfObject = GlobalComposePdfObject
            UpdateLocationForComposedPdf(selectedComposePdfObject, selectedLocation)
        End If

        If DocList.ChildItems.Count = 1 AndAlso Not multiArchive Then
            Dim tmp As OutlookDocumentEmail = TryCast(DocList.ChildItems(0), OutlookDocumentEmail)
            If tmp IsNot Nothing AndAlso tmp.Location IsNot Nothing AndAlso Not tmp.Location.IsSaveMessage Then
                'back to default behavior, for next archiving process to behave as normal
                UpdateGlobalComposePdfObject(tmp.ComposePdfObject)
            End If
        End If

        OutlookDocumentEmail.ImportAllPDFAsPwdProtected = False

        ' The key for the saved PDF password is the current e-mail's address, or the provider's
        ' current user account when the address is blank.
        userAcccount = CurrentEmail.Email.EmailAddress
        If userAcccount.Trim() = "" Then
            userAcccount = MyApplication.Provider.CurrentUser.Account
        End If
        ' A stored password is copied into the store used by OutlookDocumentEmail before
        ' archiving, and read back afterwards so that whatever is held there after archiving is
        ' kept.
        savedPasswordPdfDecrypt = SavedPassowrdForPDFDecryption.GetSavedPasswordForPdfDecryption(userAcccount)
        If savedPasswordPdfDecrypt <> "" Then
            OutlookDocumentEmail.SavedPassowrdForPDFDecryption.SetSavedPasswordForPdfDecryption(userAcccount, savedPasswordPdfDecrypt)
        End If

        ArchivingAction.Archive(DocList, Me, deleteIfSucceed, ResizeImageCheckBox.Checked,
                                CopyPartsToParentFile, selectedLocation, multiArchive, selectedComposePdfObject) 'Konverting done here (ToPDF file)
        ' The primary folder is removed, so the loop covers only the remaining nodes. Those
        ' archives always pass False for deleteIfSucceed.
        CheckedNodes.Remove(selectedLocation)
        Track("Archiving.ArchivingAction.Archive - END")

        OutlookDocumentEmail.ImportAllPDFAsPwdProtected = False
        For Each loc As NodeBase In CheckedNodes
            ' Before each further target, the cache is cleared, and documents and compose-PDF
            ' items are re-parented to that node.
            Organization_LoadDocumentsByParent_Cache.ClearCache() 'Next GetStandardNodeOrFolder may return an updated node
            UpdateParentForAllDocuments(loc)
            UpdateLocationForComposedPdf(selectedComposePdfObject, loc)
            ArchivingAction.Archive(DocList, Me, False, ResizeImageCheckBox.Checked,
                                    CopyPartsToParentFile, loc, multiArchive, selectedComposePdfObject)
        Next

        savedPasswordPdfDecrypt = OutlookDocumentEmail.SavedPassowrdForPDFDecryption.GetSavedPasswordForPdfDecryption(userAcccount)
        If savedPasswordPdfDecrypt <> "" Then
            SavedPassowrdForPDFDecryption.SetSavedPasswordForPdfDecryption(userAcccount, savedPasswordPdfDecrypt)
        End If

        If multiArchive Then
            ' Counts e-mails whose message is saved or that have at least one attachment to
            ' import. One is added to the node count because the primary folder was removed from
            ' CheckedNodes.
            Dim saveEmailsCount As Integer = DocList.ChildItems.Where(
                Function(o) TypeOf o Is OutlookDocumentEmail _
                    AndAlso CType(o, OutlookDocumentEmail).Email IsNot Nothing _
                    AndAlso (CType(o, OutlookDocumentEmail).Location.IsSaveMessage OrElse CType(o, OutlookDocumentEmail).Email.CountNeedImport > 0)).Count()
            Dim saveComposePdfCount As Integer = 0
            If selectedComposePdfObject IsNot Nothing Then
                saveComposePdfCount = selectedComposePdfObject.OutputItems.Where(
                    Function(o) o.IsGlobalObject _
                    AndAlso o.IsNeedImport _
                    AndAlso Not o.IsEmpty).Count()
            End If
            ArchivingAction.ShowFinalMessageInArchiveDialog(saveEmailsCount, CheckedNodes.Count + 1, saveComposePdfCount)

            ' The dialog closes by itself after two seconds only when every archive succeeded;
            ' otherwise it stays open with its final message.
            If ArchivingAction.TotalArchivedCount = ArchivingAction.SuccessfullyArchivedCount Then
                System.Threading.Thread.Sleep(2000)
                ArchivingAction.HideArchivingDialog()
            End If
        End If
        ReleaseComposePdfObject()
        ClearAppDataAddInReadOnly()
    End Sub

    ''' <summary>
    ''' Points every compose-PDF output item at the given location; a Nothing object is ignored.
    ''' </summary>
    Private Sub UpdateLocationForComposedPdf(ByRef composePdfObject As ComposePdf.ComposePdfOutlookObject, location As NodeBase)
        If composePdfObject IsNot Nothing Then
            For Each item As ComposePdf.ComposePdfOutputItem In composePdfObject.OutputItems
                item.CurrentImportLocation = location
            Next
        End If
    End Sub

    ''' <summary>
    ''' Sets the target parent for every document before archiving. Compose-PDF items are placed
    ''' using the first e-mail only. Every DocList child is placed under parentNode. The shared
    ''' document is moved only when updateSharedDocument is True, which the calls in
    ''' ArchiveStepSelected never pass.
    ''' </summary>
    Private Sub UpdateParentForAllDocuments(parentNode As NodeBase, Optional updateSharedDocument As Boolean = False)
        If DocList Is Nothing OrElse DocList.ChildItems Is Nothing OrElse DocList.ChildItems.Count <= 0 Then
            Exit Sub
        End If
        'Update composePdf to parent folder
        If GlobalComposePdfObject IsNot Nothing Then
            'only first email!!
            Dim firstEmail As OutlookDocumentEmail = TryCast(DocList.ChildItems(0), OutlookDocumentEmail)
            If firstEmail IsNot Nothing Then
                For Each outputItem As ComposePdf.ComposePdfOutputItem In GlobalComposePdfObject.OutputItems
                    ' The parent depends on the action. For none it is the first e-mail's
                    ' document, for SameLocationAsEmail it is parentNode, for OtherLocation it is
                    ' the item's own ParentNode, and for NewVersionToDocument it is the item's
                    ' ParentDocument. Other actions get no parent but are still marked modified.
                    If outputItem.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.none Then
                        UpdateDocumentBeforeArchive(outputItem.Document(False),
                                                    firstEmail.Location,
                                                    Nodes.Document.Create(firstEmail(False)))
                    ElseIf outputItem.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.SameLocationAsEmail Then
                        UpdateDocumentBeforeArchive(outputItem.Document(False),
                                                    firstEmail.Location,
                                                    parentNode)
                    ElseIf outputItem.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.OtherLocation Then
                        UpdateDocumentBeforeArchive(outputItem.Document(False),
                                                    firstEmail.Location,
                                                    outputItem.ParentNode)
                    ElseIf outputItem.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument Then
                        UpdateDocumentBeforeArchive(outputItem.Document(False),
                                                    firstEmail.Location,
                                                    Nodes.Document.Create(outputItem.ParentDocument))
                    End If
                    outputItem.ObjectIsModified = True
                Next
            End If
        End If
        ' Every child in DocList gets parentNode as its parent, walked from the last to the first.
        For counter As Integer = DocList.ChildItems.Count - 1 To 0 Step -1
            Dim emailItem As OutlookDocumentEmail = TryCast(DocList.ChildItems(counter), OutlookDocumentEmail)
            UpdateDocumentBeforeArchive(emailItem, parentNode)
        Next
        If updateSharedDocument AndAlso DocList.SharedDocument IsNot Nothing Then
            Dim sharedEmail As OutlookDocumentEmail = TryCast(DocList.ChildItems(0), OutlookDocumentEmail)
            If sharedEmail IsNot Nothing Then
                UpdateDocumentBeforeArchive(DocList.SharedDocument,
                                        sharedEmail.Location,
                                        parentNode)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Returns False as soon as one checked node is not found by DocList.IsLocationExistsInDN. It
    ''' returns True when CheckedNodes is empty.
    ''' </summary>
    Private Function ArchiveIsPossible() As Boolean
        For Each ChildNode As NodeBase In CheckedNodes
            If Not DocList.IsLocationExistsInDN(ChildNode) Then
                Return False
            End If
        Next
        Return True
    End Function
#End Region

End Class
