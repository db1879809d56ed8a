' Turns ribbon and media-panel clicks in the explorer form into save, send and copy operations on
' the selected documents, and also opens the administration and preference windows. The share
' handlers pass a singular job value to SaveDocument. SaveDocument works out which explorer holds
' the selection, switches the job to its plural counterpart when more than one document is chosen,
' and resolves a document id. It then fills a DocumentAction for the loaded document, or a
' FileAction, with the tree, the active explorer and the user tag, and runs it through
' ActionModel.Action. A separate handler copies item numbers, or envelope details on the signing
' tab, to the Windows clipboard. The settings and preferences handlers reuse a window of the same
' type that is already open, and otherwise save preferences before creating a new one.
#Region " Imports "
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Client.UserInterface.OU
#End Region

Namespace UserInterface.Forms
    Partial Public Class GartaNiaExplorer
        Inherits BaseClasses.FormBase
        Implements System.Windows.Forms.IMessageFilter, IHiddableForm, IHotKeysDefinable

#Region "Private Methods"

#Region "Save Document To...."

        ''' <summary>
        ''' Resolves which explorer holds the current selection, turns the singular job into its
        ''' plural form when several documents are selected, picks the document id and runs the
        ''' resulting action. The explorers are tested in a fixed order and the first match wins. If
        ''' no explorer branch matches, documentId stays 0 and job keeps its default value.
        ''' userDefinedTag is handed to the action unchanged.
        ''' </summary>
        Private Sub SaveDocument(ByVal documentJob As Enums.Job, Optional ByVal userDefinedTag As String = "")

            ' IsSelectionHomogeneous receives the current selection and True. A False result stops
            ' the method here, before any job, id or action is worked out, so nothing is executed.
            If IsSelectionHomogeneous(GetSelectedOUItems(), True) = False Then
                Exit Sub
            End If

            Dim documentId As Int32
            Dim job As Enums.Job
            ' Becomes either a DocumentAction or a FileAction. Both kinds are then given the same
            ' tree, explorer, id, job and tag below, so these settings apply to both paths.
            Dim actionToExecute As ActionModel.ActionBase
            ' Set only in the branches that take their id from the form's OUItem. The type check
            ' further down uses it to know it must inspect OUItem rather than the related projects
            ' list.
            Dim isOUItemDocument As Boolean = False

            'Documents can also be selected in the related projects tree of the contact group explorer
            Dim isRelatedProjectsTreeVisible As Boolean = False
            Dim relatedProjectsOUItems As List(Of OUItem) = Nothing
            ' Every reference is tested before use. A missing contact group explorer, a missing
            ' tree or a hidden tree simply leaves the flag False.
            If ContactGroupExplorer IsNot Nothing AndAlso ContactGroupExplorer.RelatedProjectsTreeExplorer IsNot Nothing AndAlso ContactGroupExplorer.RelatedProjectsTreeExplorer.Visible Then
                relatedProjectsOUItems = GetSelectedOUItems()
                ' The flag is True only when the tree is visible and something is selected, so an
                ' empty selection falls through to the other explorers.
                isRelatedProjectsTreeVisible = relatedProjectsOUItems IsNot Nothing AndAlso relatedProjectsOUItems.Count > 0
            End If

            ' The OU explorer, the daily mail explorer and the related projects tree share this
            ' branch because all three supply their documents as OU items.
            If IsOUExplorerSelected() = True OrElse IsDailyMailExplorerSelected() = True OrElse (isRelatedProjectsTreeVisible AndAlso relatedProjectsOUItems IsNot Nothing AndAlso relatedProjectsOUItems.Count > 0) Then
                'Documents can be found either in OU explorer or in daily mail explorer

                'Establish document job
                job = documentJob

                ' ###--- ??? If not Daily Mail then Multiple Document selected ---### '

                ' Here we decide do we need multiple descision, or not
                ' Multiple descision - show the form with a list of all checked documents to save
                ' If not Daily Mail, e.g. Search Results ==> do not use Multiple Descision
                Dim multipleDocumentDescision As Boolean = False

                ' Daily mail never switches to a plural job. Every other source here counts its
                ' selection in CurrentOUTreeExplorer.
                If Not IsDailyMailExplorerSelected() Then
                    ' Multiple Document selected
                    ' If Documents and Shortcuts total more than 1
                    Dim nSelectedDocumentsCount As Int32 = CurrentOUTreeExplorer.SelectedDocumentsCount(False)
                    Dim nSelectedShortCutsCount As Int32 = CurrentOUTreeExplorer.SelectedDocumentShortCutsCount(False)
                    ' Documents and shortcuts are added together. For example, one document plus
                    ' one shortcut gives 2, which is more than 1 and selects the plural job.
                    multipleDocumentDescision = (nSelectedDocumentsCount + nSelectedShortCutsCount) > 1
                End If

                ' Maps each single-document job to its multi-document counterpart. A job without a
                ' case here keeps the value that was copied into job above.
                If multipleDocumentDescision = True Then
                    'Set multiple document job
                    Select Case documentJob
                        Case Enums.Job.Save_Document_To_Clipboard_Desc
                            job = Enums.Job.Save_Documents_To_Clipboard_Desc
                        Case Enums.Job.Save_Document_To_Email_Desc
                            job = Enums.Job.Save_Documents_To_Email_Desc
                        Case Enums.Job.Save_Document_To_File_Desc
                            job = Enums.Job.Save_Documents_To_File_Desc
                        Case Enums.Job.Save_Document_To_Email_With_Template_Desc
                            job = Enums.Job.Save_Documents_To_Email_With_Template_Desc
                        Case Enums.Job.Save_Document_To_Email_Desc_Garrazo
                            job = Enums.Job.Save_Documents_To_Email_Desc_Garrazo
                        Case Enums.Job.Save_Document_To_PDF_Clipboard_Desc_Numbered
                            job = Enums.Job.Save_Documents_To_PDF_Clipboard_Desc_Numbered
                        Case Enums.Job.Save_Document_To_PDF_Email_Desc_Numbered
                            job = Enums.Job.Save_Documents_To_PDF_Email_Desc_Numbered
                        Case Enums.Job.Save_Document_To_PDF_Clipboard_Desc
                            job = Enums.Job.Save_Documents_To_PDF_Clipboard_Desc
                        Case Enums.Job.Save_Document_To_PDF_Email_Desc
                            job = Enums.Job.Save_Documents_To_PDF_Email_Desc
                        Case Enums.Job.Save_Document_To_PDF_File_Desc
                            job = Enums.Job.Save_Documents_To_PDF_File_Desc
                        Case Enums.Job.Save_Document_To_PDF_File_Desc_Numbered
                            job = Enums.Job.Save_Documents_To_PDF_File_Desc_Numbered
                        Case Enums.Job.Save_Document_To_PDF_Contact_Desc
                            job = Enums.Job.Save_Documents_To_PDF_Contact_Desc
                        Case Enums.Job.Save_Document_To_PDF_Clipboard_Desc_NoTOC
                            job = Enums.Job.Save_Documents_To_PDF_Clipboard_Desc_NoTOC
                        Case Enums.Job.Save_Document_To_PDF_Email_Desc_NoTOC
                            job = Enums.Job.Save_Documents_To_PDF_Email_Desc_NoTOC
                        Case Enums.Job.Save_Document_To_PDF_File_Desc_NoTOC
                            job = Enums.Job.Save_Documents_To_PDF_File_Desc_NoTOC
                        Case Enums.Job.Save_Document_To_PDF_File_Desc_Numbered_NoTOC
                            job = Enums.Job.Save_Documents_To_PDF_File_Desc_Numbered_NoTOC
                        Case Enums.Job.Save_Document_To_PDF_Contact_Desc_NoTOC
                            job = Enums.Job.Save_Documents_To_PDF_Contact_Desc_NoTOC
                            ' Picture
                        Case Enums.Job.Save_Document_To_File_Desc__Advanced
                            ' The advanced file job has a picture-only plural form. A selection
                            ' that is not all pictures switches to __None instead.
                            If CurrentOUTreeExplorer.AreAllSelectedItemsPictures = True Then
                                job = Enums.Job.Save_Document_To_File_Desc__Advanced__Picture
                            Else
                                job = Enums.Job.Save_Document_To_File_Desc__None
                            End If
                        Case Enums.Job.Save_Documents_To_Clipboard_Action_Desc
                            job = Enums.Job.Save_Documents_To_Clipboard_Action_Desc
                        Case Enums.Job.Send_Document_To_Email_Desc_Advanced
                            job = Enums.Job.Send_Documents_To_Email_Desc_Advanced
                    End Select
                End If
                ' Keeps documentJob equal to job, so the comparison after the branches chooses the
                ' document path.
                documentJob = job
                If isRelatedProjectsTreeVisible Then
                    ' When the related projects tree is used, the id of its first selected item
                    ' stands for the whole selection. The complete list is type-checked again
                    ' further down.
                    documentId = relatedProjectsOUItems(0).Id
                Else
                    ' Outside the related projects tree, the id comes from the form's OUItem, and
                    ' the flag asks for OUItem's type to be checked later.
                    documentId = OUItem.Id
                    isOUItemDocument = True
                End If

            ElseIf Me.IsMediaExplorerSelected Then
                'Documents can be found in media (images) explorer

                Const nSelectedItemCount As Integer = 1
                ' More than one selected media item switches to the plural job. A single item
                ' keeps the job unchanged, through both the Else and the Case Else.
                If MediaExplorer.SelectedItemsCount > nSelectedItemCount Then
                    'Set multiple document job
                    Select Case documentJob
                        Case Enums.Job.Save_Document_To_Clipboard_Desc
                            job = Enums.Job.Save_Documents_To_Clipboard_Desc
                        Case Enums.Job.Save_Document_To_Email_Desc
                            job = Enums.Job.Save_Documents_To_Email_Desc
                        Case Enums.Job.Save_Document_To_File_Desc
                            job = Enums.Job.Save_Documents_To_File_Desc
                        Case Enums.Job.Save_Document_To_Email_With_Template_Desc
                            job = Enums.Job.Save_Documents_To_Email_With_Template_Desc
                        Case Enums.Job.Save_Document_To_Email_Desc_Garrazo
                            job = Enums.Job.Save_Documents_To_Email_Desc_Garrazo
                        Case Enums.Job.Save_Document_To_PDF_Clipboard_Desc_Numbered
                            job = Enums.Job.Save_Documents_To_PDF_Clipboard_Desc_Numbered
                        Case Enums.Job.Save_Document_To_PDF_Email_Desc_Numbered
                            job = Enums.Job.Save_Documents_To_PDF_Email_Desc_Numbered
                        Case Enums.Job.Save_Document_To_PDF_Clipboard_Desc
                            job = Enums.Job.Save_Documents_To_PDF_Clipboard_Desc
                        Case Enums.Job.Save_Document_To_PDF_Email_Desc
                            job = Enums.Job.Save_Documents_To_PDF_Email_Desc
                        Case Enums.Job.Save_Document_To_PDF_File_Desc
                            job = Enums.Job.Save_Documents_To_PDF_File_Desc
                        Case Enums.Job.Save_Document_To_PDF_File_Desc_Numbered
                            job = Enums.Job.Save_Documents_To_PDF_File_Desc_Numbered
                        Case Enums.Job.Save_Document_To_PDF_Clipboard_Desc_NoTOC
                            job = Enums.Job.Save_Documents_To_PDF_Clipboard_Desc_NoTOC
                        Case Enums.Job.Save_Document_To_PDF_Email_Desc_NoTOC
                            job = Enums.Job.Save_Documents_To_PDF_Email_Desc_NoTOC
                        Case Enums.Job.Save_Document_To_PDF_File_Desc_NoTOC
                            job = Enums.Job.Save_Documents_To_PDF_File_Desc_NoTOC
                        Case Enums.Job.Save_Document_To_PDF_File_Desc_Numbered_NoTOC
                            job = Enums.Job.Save_Documents_To_PDF_File_Desc_Numbered_NoTOC
                        Case Enums.Job.Save_Document_To_PDF_Contact_Desc_NoTOC
                            job = Enums.Job.Save_Documents_To_PDF_Contact_Desc_NoTOC
                        Case Enums.Job.Save_Document_To_File_Desc__Advanced
                            ' In the media explorer, the advanced file job always becomes the
                            ' picture variant, with no per-item check.
                            job = Enums.Job.Save_Document_To_File_Desc__Advanced__Picture
                        Case Enums.Job.Save_Document_To_PDF_Contact_Desc
                            job = Enums.Job.Save_Documents_To_PDF_Contact_Desc
                        Case Enums.Job.Send_Document_To_Email_Desc_Advanced
                            job = Enums.Job.Send_Documents_To_Email_Desc_Advanced
                        Case Else
                            job = documentJob
                    End Select
                Else
                    job = documentJob
                End If

                documentJob = job
                ' Only the id of SelectedItem is passed, even when several items are selected. The
                ' plural job is what carries the multi-item meaning.
                documentId = Me.MediaExplorer.SelectedItem.Id

            ElseIf IsHierarchyItemExplorerSelected And OUItem IsNot Nothing Then
                'Documents can be found in contact explorer (document list)

                'Establish document job
                job = documentJob

                ' ###--- ??? If not Daily Mail then Multiple Document selected ---### '

                ' Here we decide do we need multiple descision, or not
                ' Multiple descision - show the form with a list of all checked documents to save
                ' If not Daily Mail, e.g. Contact Explorer ==> do not use Multiple Descision
                Dim multipleDocumentDescision As Boolean = False

                ' The clipboard job counts differently. It adds documents and shortcuts with the
                ' False argument, so 1 document and 1 shortcut give 2 and a plural job. Every
                ' other job takes each count with True, and one count must exceed 1 on its own, so
                ' the same 1 and 1 stays singular.
                If documentJob = Enums.Job.Save_Document_To_Clipboard_Desc Then
                    ' If Documents and Shortcuts total more than 1
                    Dim nSelectedDocumentsCount As Int32 = Me.CurrentHierarchyItemExplorer.SelectedDocumentsCount(False)
                    Dim nSelectedShortCutsCount As Int32 = Me.CurrentHierarchyItemExplorer.SelectedDocumentShortCutsCount(False)
                    multipleDocumentDescision = (nSelectedDocumentsCount + nSelectedShortCutsCount) > 1
                    'Else For the rest Save documents
                Else
                    ' If Documents or Shortcuts total more than 1
                    multipleDocumentDescision = Me.CurrentHierarchyItemExplorer.SelectedDocumentsCount(True) > 1 OrElse Me.CurrentHierarchyItemExplorer.SelectedDocumentShortCutsCount(True) > 1
                End If

                If multipleDocumentDescision = True Then
                    'Set multiple document job
                    Select Case documentJob
                        Case Enums.Job.Save_Document_To_Clipboard_Desc
                            job = Enums.Job.Save_Documents_To_Clipboard_Desc
                        Case Enums.Job.Save_Document_To_Email_Desc
                            job = Enums.Job.Save_Documents_To_Email_Desc
                        Case Enums.Job.Save_Document_To_File_Desc
                            job = Enums.Job.Save_Documents_To_File_Desc
                        Case Enums.Job.Save_Document_To_Email_With_Template_Desc
                            job = Enums.Job.Save_Documents_To_Email_With_Template_Desc
                        Case Enums.Job.Save_Document_To_Email_Desc_Garrazo
                            job = Enums.Job.Save_Documents_To_Email_Desc_Garrazo
                        Case Enums.Job.Save_Document_To_PDF_Clipboard_Desc_Numbered
                            job = Enums.Job.Save_Documents_To_PDF_Clipboard_Desc_Numbered
                        Case Enums.Job.Save_Document_To_PDF_Email_Desc_Numbered
                            job = Enums.Job.Save_Documents_To_PDF_Email_Desc_Numbered
                        Case Enums.Job.Save_Document_To_PDF_Clipboard_Desc
                            job = Enums.Job.Save_Documents_To_PDF_Clipboard_Desc
                        Case Enums.Job.Save_Document_To_PDF_Email_Desc
                            job = Enums.Job.Save_Documents_To_PDF_Email_Desc
                        Case Enums.Job.Save_Document_To_PDF_File_Desc
                            job = Enums.Job.Save_Documents_To_PDF_File_Desc
                        Case Enums.Job.Save_Document_To_PDF_File_Desc_Numbered
                            job = Enums.Job.Save_Documents_To_PDF_File_Desc_Numbered
                        Case Enums.Job.Save_Document_To_PDF_Contact_Desc
                            job = Enums.Job.Save_Documents_To_PDF_Contact_Desc
                        Case Enums.Job.Save_Document_To_PDF_Clipboard_Desc_NoTOC
                            job = Enums.Job.Save_Documents_To_PDF_Clipboard_Desc_NoTOC
                        Case Enums.Job.Save_Document_To_PDF_Email_Desc_NoTOC
                            job = Enums.Job.Save_Documents_To_PDF_Email_Desc_NoTOC
                        Case Enums.Job.Save_Document_To_PDF_File_Desc_NoTOC
                            job = Enums.Job.Save_Documents_To_PDF_File_Desc_NoTOC
                        Case Enums.Job.Save_Document_To_PDF_File_Desc_Numbered_NoTOC
                            job = Enums.Job.Save_Documents_To_PDF_File_Desc_Numbered_NoTOC
                        Case Enums.Job.Save_Document_To_PDF_Contact_Desc_NoTOC
                            job = Enums.Job.Save_Documents_To_PDF_Contact_Desc_NoTOC
                            ' Picture
                        Case Enums.Job.Save_Document_To_File_Desc__Advanced
                            If CurrentOUTreeExplorer.AreAllSelectedItemsPictures = True Then
                                job = Enums.Job.Save_Document_To_File_Desc__Advanced__Picture
                            Else
                                job = Enums.Job.Save_Document_To_File_Desc__None
                            End If
                        Case Enums.Job.Save_Documents_To_Clipboard_Action_Desc
                            job = Enums.Job.Save_Documents_To_Clipboard_Action_Desc
                    End Select
                End If
                ' As in the OU branch, documentJob and job are kept equal so the document path is
                ' taken after the branches.
                documentJob = job
                documentId = OUItem.Id
                isOUItemDocument = True

            ElseIf (_ListSearchResults IsNot Nothing AndAlso _ListSearchResults.GridIsFocused) And OUItem IsNot Nothing Then
                'Document can be fount in the Search Results Explorer

                'Establish document job
                job = documentJob

                documentId = OUItem.Id
                isOUItemDocument = True

            ElseIf StartUpPage IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument.IsActive = True AndAlso
                StartUpPage.MostRecentlyUsedDocument.SelectedDocument IsNot Nothing Then
                'Document can be fount in the my recent documents list

                'Establish document job
                job = documentJob
                ' The recent documents list supplies a RecordId rather than an OUItem.
                ' isOUItemDocument therefore stays False, and no type check runs for this source.
                documentId = StartUpPage.MostRecentlyUsedDocument.SelectedDocument.RecordId

            End If

            ' Every branch above leaves job equal to documentJob, so this test holds whenever one
            ' of them ran. When none ran, job keeps its default value, and the FileAction path is
            ' taken unless documentJob also equals that default.
            If job = documentJob Then
                'Check document internal structure 
                Dim hasNonDocumentItem As Boolean = False
                If isRelatedProjectsTreeVisible Then
                    ' Every related projects item must be a document or a document shortcut. The
                    ' first item of another type, such as a folder, sets the flag and ends the
                    ' loop.
                    For Each oItem As OUItem In relatedProjectsOUItems
                        Select Case oItem.Type
                            Case Enums.NodeType.Document, Enums.NodeType.DocumentShortCut
                                ' OK
                            Case Else
                                hasNonDocumentItem = True
                                Exit For
                        End Select
                    Next
                ElseIf isOUItemDocument Then
                    ' A single OUItem is checked the same way. Nodes from the media explorer and
                    ' the recent list skip this check entirely.
                    Select Case OUItem.Type
                        Case Enums.NodeType.Document, Enums.NodeType.DocumentShortCut
                            ' OK
                        Case Else
                            hasNonDocumentItem = True
                    End Select
                End If
                If hasNonDocumentItem Then
                    ' A non-document item raises a debug exception and returns before
                    ' Document.LoadById runs, so no action is built or executed.
                    ThrowDebugException(New Exception("Debug exception: DEV say: GartaNiaExplorer - SaveDocument - attempt load document for not document OUItem!"))
                    Exit Sub
                End If

                'Document action
                actionToExecute = New ActionModel.DocumentAction(Nothing) With {.Document = Document.LoadById(My.MyApplication.Provider, documentId, True, False, False, False, False, False, False)}
            Else
                actionToExecute = New ActionModel.FileAction()
            End If
            ' Both action kinds receive the main OU tree, whichever explorer supplied the id.
            actionToExecute.Tree = Me.OUTree
            ' The explorer is chosen in its own order: media first, then any current OU tree
            ' explorer, then the recent list, search results and finally the hierarchy explorer.
            ' As a result, a non-null CurrentOUTreeExplorer is attached even when the id came from
            ' search results or the recent list.
            If Me.IsMediaExplorerSelected Then
                actionToExecute.Explorer = Me.MediaExplorer
            ElseIf Not CurrentOUTreeExplorer Is Nothing Then
                actionToExecute.Explorer = Me.CurrentOUTreeExplorer
            ElseIf StartUpPage IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument.IsActive = True Then
                actionToExecute.Explorer = StartUpPage.MostRecentlyUsedDocument
            ElseIf _ListSearchResults IsNot Nothing AndAlso _ListSearchResults.GridIsFocused Then
                actionToExecute.Explorer = _ListSearchResults
            ElseIf IsHierarchyItemExplorerSelected And OUItem IsNot Nothing Then
                actionToExecute.Explorer = Me.CurrentHierarchyItemExplorer
            End If

            ' Every action built here is marked as a document opener and carries the resolved id,
            ' the final job and the caller's tag.
            actionToExecute.OpenerType = ActionModel.Action.OpenerType.DocumentOpener
            actionToExecute.Id = documentId
            actionToExecute.Job = job
            actionToExecute.UserDefinedTag = userDefinedTag

            ' Action wraps the prepared action and performs the job when Execute is called.
            ' Nothing after this call uses a result.
            Dim actionExecutor = New ActionModel.Action(actionToExecute)
            actionExecutor.Execute()
        End Sub

        ''' <summary>
        ''' The toolbar button and the media share button both start the single-document clipboard
        ''' job. SaveDocument switches it to the plural job when needed.
        ''' </summary>
        Private Sub SendDocumentToClipboardButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        SendDocumentToClipboardButtonItem.Click, Media_ShareToWindowsClipboardButton.Click

            SaveDocument(Enums.Job.Save_Document_To_Clipboard_Desc)
        End Sub

        ''' <summary>
        ''' Both email buttons start the single-document email job. SaveDocument decides whether it
        ''' becomes plural.
        ''' </summary>
        Private Sub SendDocumentToEmailButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
            SendDocumentToEmailButtonItem.Click, Media_ShareToEmailButton.Click

            SaveDocument(Enums.Job.Save_Document_To_Email_Desc)
        End Sub

        ''' <summary>
        ''' The template buttons start the advanced email job.
        ''' </summary>
        Private Sub SendDocumentUsingTemplateButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        SendDocumentUsingTemplateButtonItem.Click, Media_ShareToEmailTemplateButton.Click

            ' When advanced Outlook features are disabled, the click does nothing, and
            ' SaveDocument is not called.
            If Fundamentals.Model.Email.Email.AdvancedOutlookFeaturesEnabled() = False Then
                Exit Sub
            End If

            SaveDocument(Enums.Job.Send_Document_To_Email_Desc_Advanced)
        End Sub

        ''' <summary>
        ''' Builds a text from the current selection and copies it to the Windows clipboard. The
        ''' source of the text depends on the selected ribbon tab: envelope details on the signing
        ''' tab, a document number on the external publish tab, and OU item numbers on every other
        ''' tab. Any exception thrown in the body ends the handler without a message.
        ''' </summary>
        Private Sub SendNumberToClipboardButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SendNumberToClipboardButtonItem.Click, Media_ShareNumberToClipboardButton.Click
            Try
                Dim forError_CtrlKeyIsPressed As Boolean = False
                Dim selectedOUItem As OUItem = Nothing

                Dim isDebugMode As Boolean = False
                ' Debug mode is on only when the debug-mode key appears among the application's
                ' command line arguments.
                If Not isDebugMode AndAlso My.Application.ExistsInCommandLineKey(My.MyApplication.CommandLineKeys.DebugMode, Common.MyApplication.CommandLines) Then
                    isDebugMode = True
                End If

                ' Stays empty unless one of the branches below finds something. An empty value
                ' leaves the clipboard untouched.
                Dim textForClipboard As String = String.Empty

                ' The selected ribbon tab alone decides which explorer the text is read from.
                Dim currentribbonTabEnumItem As RibbonTabEnumItem = GetRibbonTabEnumItemByMainRibbonSelectedTab()

                If currentribbonTabEnumItem = RibbonTabEnumItem.SigningTabItem Then
                    Try
                        ' The envelope is read only when the signing explorer exists, is visible
                        ' and is enabled. Otherwise the text stays empty.
                        If Me.SigningExplorerNew IsNot Nothing AndAlso Me.SigningExplorerNew.Visible = True AndAlso Me.SigningExplorerNew.Enabled = True Then
                            Dim selectedGridRow As DevComponents.DotNetBar.SuperGrid.GridRow = Nothing
                            Dim currentEnvelope As Fundamentals.Model.Signing.Envelope = Me.SigningExplorerNew.GetSelectedEnvelope(selectedGridRow)

                            If currentEnvelope IsNot Nothing Then
                                Dim sb As New Text.StringBuilder
                                ' Produces one line per field. Status and sub-status show both the
                                ' enum name and its integer value, in the form "Status : Name
                                ' (n)".
                                sb.AppendLine(String.Format("EnvelopeId : {0}", currentEnvelope.EnvelopeId.ToString))
                                sb.AppendLine(String.Format("InternalEnvelopeId : {0}", currentEnvelope.InternalEnvelopeId.ToString))
                                sb.AppendLine(String.Format("Status : {0} ({1})", currentEnvelope.Status.ToString, CInt(currentEnvelope.Status).ToString))
                                sb.AppendLine(String.Format("SubStatus : {0} ({1})", currentEnvelope.SubStatus.ToString, CInt(currentEnvelope.SubStatus).ToString))

                                sb.AppendLine(String.Format("CreatedByName : {0}", currentEnvelope.CreatedByName))
                                sb.AppendLine(String.Format("Created : {0}", currentEnvelope.Created))
                                textForClipboard = sb.ToString
                            End If
                        End If
                    Catch ex As Exception
                        ' An error while reading the envelope is logged through LogFromClient and
                        ' leaves the text empty, so nothing is copied.
                        LogException.LogFromClient(Common.MyApplication.Provider, ex, True)
                    End Try

                ElseIf currentribbonTabEnumItem = RibbonTabEnumItem.ExternalPublishTabItem Then
                    Dim selectedObjectDocumentId As Int32
                    ' A SelectedObjectDocumentId of 0 or less means no element is selected, and
                    ' nothing is copied.
                    If EPElementsExplorer IsNot Nothing AndAlso EPElementsExplorer.SelectedObjectDocumentId > 0 Then
                        selectedObjectDocumentId = EPElementsExplorer.SelectedObjectDocumentId
                        ' The document is loaded and converted to an OUItem only to read its
                        ' Number. A failed load or conversion leaves the handler early, without
                        ' touching the clipboard.
                        Dim currnetDocument As Document = Document.LoadById(Common.MyApplication.Provider, selectedObjectDocumentId, False, False, False, False, False, False, False)
                        If currnetDocument Is Nothing Then Exit Sub
                        Dim convertedOUItem As OUItem = OUItem.ConvertDocumentToOUItem(currnetDocument, 0)
                        If convertedOUItem Is Nothing Then Exit Sub
                        If Not String.IsNullOrEmpty(convertedOUItem.Number) Then
                            textForClipboard = convertedOUItem.Number
                        End If
                    End If

                Else
                    ' On every other tab, the text comes from the selected OU items, with three
                    ' cases: none selected, one selected, or several selected.
                    Dim ouItemCol As List(Of OUItem) = GetSelectedOUItems()

                    If ouItemCol Is Nothing OrElse ouItemCol.Count = 0 Then
                        ' With no selected OU item, the selected node is converted instead. The
                        ' conversion uses the OU tree explorer's resolution when that explorer
                        ' exists, and medium otherwise.
                        Dim node As Nodes.NodeBase = GetSelectedNodeForDebug()
                        If node Is Nothing Then Exit Sub
                        Dim resolution As Enums.ImageResolution = Enums.ImageResolution.medium
                        If Not OUTreeExplorer Is Nothing Then
                            resolution = OUTreeExplorer.Resolution
                        End If
                        selectedOUItem = OUItem.ConvertNodeToOUItem(node, resolution)
                    ElseIf ouItemCol IsNot Nothing AndAlso ouItemCol.Count = 1 Then
                        selectedOUItem = ouItemCol(0)
                    ElseIf ouItemCol IsNot Nothing AndAlso ouItemCol.Count > 1 Then
                        If forError_CtrlKeyIsPressed = False Then
                            ' Only folders and documents contribute numbers. Shortcuts, other node
                            ' types, null entries and empty numbers are skipped.
                            For Each ou As OUItem In ouItemCol
                                If ou IsNot Nothing Then
                                    Select Case ou.Type
                                        Case Enums.NodeType.Folder, Enums.NodeType.Document
                                            If Not String.IsNullOrEmpty(ou.Number) Then
                                                textForClipboard &= ", " & ou.Number
                                            End If
                                    End Select
                                End If
                            Next
                            ' Each number was appended with a leading ", ". For example, numbers
                            ' "A1" and "B2" build ", A1, B2", and trimming spaces and commas from
                            ' both ends gives "A1, B2".
                            If Not String.IsNullOrEmpty(textForClipboard) Then
                                If textForClipboard.StartsWith(",") Then
                                    textForClipboard = textForClipboard.Trim(" "c, ","c)
                                End If
                            End If
                        Else
                            If isDebugMode = True Then
                                Dim first As String = "WHERE DocumentId FileId IN ("
                                Dim separator As String = ", "
                                textForClipboard = first & String.Join(separator, ouItemCol.Select(Function(o) o.Id.ToString).ToArray) & ")"
                            End If
                        End If
                    End If

                    ' A single item's Number is used only when no text was produced above. This
                    ' covers both the one-item case and the converted-node case.
                    If selectedOUItem IsNot Nothing AndAlso String.IsNullOrEmpty(textForClipboard) Then
                        If forError_CtrlKeyIsPressed = False Then
                            textForClipboard = selectedOUItem.Number
                        Else
                            If isDebugMode = True Then
                                textForClipboard = OUItem.Debug_GetInfo(selectedOUItem)
                            End If
                        End If
                    End If
                End If
                ' Text is written only when it is non-empty. An empty result leaves whatever the
                ' clipboard already held.
                If Not String.IsNullOrEmpty(textForClipboard) Then
                    My.Computer.Clipboard.Clear()
                    My.Computer.Clipboard.SetText(textForClipboard)
                    If forError_CtrlKeyIsPressed Then
                        HotKeyDown_IsPressedInARow(Keys.None, 1)
                    End If
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Both the file button and the media save-to-PC button start the single-document file job.
        ''' </summary>
        Private Sub SendDocumentToFileButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        SendDocumentToFileButtonItem.Click, Media_ShareToPcButton.Click

            SaveDocument(Enums.Job.Save_Document_To_File_Desc)
        End Sub

        ''' <summary>
        ''' Starts the PDF clipboard job. SaveDocument switches it to the plural variant when
        ''' several documents are selected.
        ''' </summary>
        Private Sub SendDocumentToPDFClipboardButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
            SendDocumentToPDFClipboardButtonItem.Click

            SaveDocument(Enums.Job.Save_Document_To_PDF_Clipboard_Desc)
        End Sub

        ''' <summary>
        ''' Starts the PDF email job, with the same plural switching in SaveDocument.
        ''' </summary>
        Private Sub SendDocumentToPDFEmailButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
            SendDocumentToPDFEmailButtonItem.Click

            SaveDocument(Enums.Job.Save_Document_To_PDF_Email_Desc)
        End Sub

        ''' <summary>
        ''' Starts the PDF file job, with the same plural switching in SaveDocument.
        ''' </summary>
        Private Sub SendDocumentToPDFFileButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
            SendDocumentToPDFFileButtonItem.Click

            SaveDocument(Enums.Job.Save_Document_To_PDF_File_Desc)
        End Sub

        ''' <summary>
        ''' Starts the PDF contact job, which also has a plural form in every explorer branch of
        ''' SaveDocument.
        ''' </summary>
        Private Sub SendDocumentToPDFContactButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
            SendDocumentToPDFContactButtonItem.Click

            SaveDocument(Enums.Job.Save_Document_To_PDF_Contact_Desc)
        End Sub

#End Region

        ''' <summary>
        ''' Opens the settings window without asking for a particular setting to be located.
        ''' </summary>
        Private Sub SettingsButtonItem_Click() Handles AdministrationPanel.SettingsButtonItemClick
            'Fix:AO-11128 Setting opens twice
            OpenSettingExplorerForm(Setting.SettingEnum.NONE)
        End Sub

        ''' <summary>
        ''' Keeps at most one settings window open. If a window is found by type name, it is opened
        ''' again. Otherwise preferences are saved and a new window is created. A non-zero setting
        ''' id is then located in whichever window ends up open.
        ''' </summary>
        Friend Sub OpenSettingExplorerForm(needLocateSettingId As Setting.SettingEnum)
            'Fix:AO-11128 Setting opens twice
            Dim vForm As Form = Me.GetForm(GetType(SettingExplorer).Name)
            If vForm Is Nothing Then
                SavePrefernces()
                Me.SettingExplorer = New SettingExplorer()
                ' The closed handler is attached only when the window is created here, so a reused
                ' window is not given a second handler.
                AddHandler Me.SettingExplorer.FormClosed, AddressOf FormClosedHandler
                OpenForm(Me.SettingExplorer)
                If needLocateSettingId <> 0 Then
                    Me.SettingExplorer.LocateSetting(needLocateSettingId)
                End If
            Else
                OpenForm(vForm)
                If needLocateSettingId <> 0 Then
                    ' The found form is cast to SettingExplorer, because GetForm matched it by
                    ' that type's name.
                    DirectCast(vForm, SettingExplorer).LocateSetting(needLocateSettingId)
                End If
            End If

        End Sub

        Private Sub LabeEditButtonItem_Click() Handles AdministrationPanel.LabeEditButtonItemClick
            ' A new label editor opens on every click, with no check for one that is already open.
            Dim editForm As LabelEditForm = New LabelEditForm
            OpenForm(editForm)
        End Sub

        Private Sub UserPreferencesButtonItem_Click(sender As Object, e As EventArgs) Handles OptionsNewButtonItem.Click
            ' Uses the same reuse pattern as the settings window. An open preferences window is
            ' shown again, and a new one is created only after preferences are saved.
            Dim vForm As Form = GetForm(GetType(UserPreferences).Name)
            If vForm Is Nothing Then
                SavePrefernces()
                ' The window is opened on the OptionsNew page, and the constructor's second
                ' argument is False.
                UserPreferencesForm = New UserPreferences(UserPreferences.TypePreferences.OptionsNew, False)
                AddHandler UserPreferencesForm.FormClosed, AddressOf FormClosedHandler
                OpenForm(UserPreferencesForm)
            Else
                OpenForm(vForm)
            End If
        End Sub


        Private Sub NoiseListButtonItem_Click() Handles AdministrationPanel.NoiseListButtonItemClick
            ' A new noise list editor is created on each click, and its close is reported through
            ' FormClosedHandler.
            Dim noiseListEditor = New dtSearch.DtSearchNoiseListEditor
            AddHandler noiseListEditor.FormClosed, AddressOf FormClosedHandler
            OpenForm(noiseListEditor)
        End Sub

        Private Sub AboutButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutButtonItem.Click
            ' The preview is hidden before the modal About box opens, and the box is disposed once
            ' ShowDialog returns.
            HidePreviewForm()
            Dim aboutBoxForm As New AboutBox
            aboutBoxForm.ShowDialog()
            aboutBoxForm.Dispose()
        End Sub

        Private Sub LogButtonItem_Click() Handles AdministrationPanel.LogButtonItemClick
            HidePreviewForm()
            ' Log windows open modeless, so the main form stays usable. They are not disposed
            ' here.
            Dim logForm As New Logs.Log
            logForm.Show()
        End Sub

        Private Sub PermissionLogButtonItem_Click() Handles AdministrationPanel.PermissionLogButtonItemClick
            HidePreviewForm()
            Dim permissionLogForm As New Logs.PermissionLog
            permissionLogForm.Show()
        End Sub


        Private Sub ManageSynonymsButtonItem_Click() Handles AdministrationPanel.ManageSynonymsButtonItemClick
            ' A new synonym manager opens on each click, and its close is reported through
            ' FormClosedHandler.
            Dim synonymManager As New Synonym.SynonymManager
            AddHandler synonymManager.FormClosed, AddressOf FormClosedHandler
            OpenForm(synonymManager)
        End Sub


        Private Sub SearchLogButtonItem_Click() Handles AdministrationPanel.SearchLogButtonClick
            HidePreviewForm()
            Dim searchLogForm As New Logs.SearchLog
            searchLogForm.Show()
        End Sub

        Private Sub StateArchivingButtonItem_Click() Handles AdministrationPanel.StateArchivingButtonItemClick
            HidePreviewForm()
            ' The archiving manager is modal and is disposed as soon as it closes.
            Dim archivingForm As New Archiving.ArchivingManagerForm
            archivingForm.ShowDialog()
            archivingForm.Dispose()
        End Sub

        Private Sub DatabaseConnectionButtonItemClick_Click() Handles AdministrationPanel.DatabaseConnectionButtonItemClick
            HidePreviewForm()
            ' The connection manager is modal and is disposed as soon as it closes.
            Dim connectionManagerForm As New DatabaseConnection.DatabaseConnectionManagerForm
            connectionManagerForm.ShowDialog()
            connectionManagerForm.Dispose()
        End Sub

        Private Sub CurrencyManagerButtonItemClick_Click() Handles AdministrationPanel.CurrencyManagerButtonItemClick
            HidePreviewForm()
            ' The currency manager is modal and is disposed as soon as it closes.
            Dim currencyForm As New Currency.CurrencyManagerForm
            currencyForm.ShowDialog()
            currencyForm.Dispose()
        End Sub


        ''' <summary>
        ''' Returns the license for the key stored in settings. It returns Nothing when the key is
        ''' empty or when an error occurs. errorText is passed by reference to License.GetLicense.
        ''' </summary>
        Private Function GetLicense(ByRef errorText As String) As Fundamentals.Model.License.License
            Try
                ' Settings are loaded before GetValueNew reads the entered license key from them.
                Fundamentals.Model.Setting.Value.LoadNew(Common.MyApplication.Provider)
                ' The value is cast to StringValue. A setting of another type raises an exception,
                ' which the Catch below handles.
                Dim enterdLicenseKey As String = DirectCast(Fundamentals.Model.Setting.Value.GetValueNew(Common.MyApplication.Provider, Setting.SettingEnum.EnteredLicenseKey), Setting.StringValue).ValueString()
                Dim fortesting As License.License.TypeCorrectLicenseKey = License.License.TypeCorrectLicenseKey.SubType_NotPresenttype_NOTDEFINED
                ' An empty or missing key skips the lookup. The function then ends without a
                ' Return, so the caller receives Nothing.
                If Not String.IsNullOrEmpty(enterdLicenseKey) Then
                    Return Fundamentals.Model.License.License.GetLicense(Common.MyApplication.Provider, enterdLicenseKey, fortesting, errorText)
                End If
            Catch ex As Exception
                ' The full exception text is shown in a message box and Nothing is returned. This
                ' method itself does not set errorText on this path.
                MsgBox(ex.ToString)
                Return Nothing
            End Try
        End Function

#End Region

    End Class
End Namespace
