' Sets which explorer ribbon buttons are enabled and visible when a single document item is
' selected. CheckDocumentOUItem is the entry point. It sends letter-merge sources, items in the
' discarding recycle bin, deleted items and linked documents to their own routines. For ordinary
' documents it works through the button groups in turn: delete, check-in/out, versions, signing,
' PDF and share, upload, external publish and OneDrive. These checks combine the item's flags with
' a document Permission that is fetched once. The buttons are form-level state, so any button a
' branch does not assign keeps its state from the previous selection.
Option Explicit On

Imports DevComponents.DotNetBar
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.HotKeys
Imports GartaNia.Client.ActionModel

Namespace UserInterface.Forms
    Partial Public Class GartaNiaExplorer
        Inherits BaseClasses.FormBase

#Region "Private members"

#End Region

#Region "Properties"

#End Region

#Region "Subs - check"

        ''' <summary>
        ''' Configures the ribbon for an item in the recycle bin. Restore and permanent delete are
        ''' granted by the "All" permission, or by the "Own" permission when the current user is the
        ''' one who deleted the item.
        ''' </summary>
        Private Sub CheckDeletedDocument(ByVal ouItem As OU.OUItem)
            ShowDocumentRelatedSharedButtonItems(False) 'don't show any relatedbuttons
            TakeOfflineButtonItem.Enabled = False
            SynchronizeGroupButtonItem.Enabled = False
            NewMediaFolderButtonItem.Enabled = False
            NewAgendaFolderButtonItem.Enabled = False
            If MediaTabItem IsNot Nothing Then MediaTabItem.Visible = False
            RecycleBinRibbonTabItem.Visible = True
            RestoreButtonItem.Enabled = (CommonFunctions.GeneralPermission.HasPermission([Function].ExplorerRestoreAll) OrElse (ouItem.DeletedById = My.MyApplication.Provider.UserId AndAlso CommonFunctions.GeneralPermission.HasPermission([Function].ExplorerRestoreOwn)))
            ' Items that belong to an agenda can only be restored in place. Restoring as new is
            ' offered only for other items, and only when plain restore is allowed.
            If ouItem.AgendaItemId > 0 Then
                RestoreNewButtonItem.Enabled = False
            Else
                RestoreNewButtonItem.Enabled = RestoreButtonItem.Enabled
            End If
            DeletePermanentlyButtonItem.Enabled = (CommonFunctions.GeneralPermission.HasPermission([Function].ExplorerDeletePermanentlyAll) OrElse (ouItem.DeletedById = My.MyApplication.Provider.UserId AndAlso CommonFunctions.GeneralPermission.HasPermission([Function].ExplorerDeletePermanentlyOwn)))
            ' Emptying the bin is not offered while search results are shown. Either the "All" or
            ' the "Own" delete-permanently permission is enough.
            EmptyRecycleBinButtonItem.Enabled = (Not ListSearchResults.Visible AndAlso (CommonFunctions.GeneralPermission.HasPermission([Function].ExplorerDeletePermanentlyAll) OrElse CommonFunctions.GeneralPermission.HasPermission([Function].ExplorerDeletePermanentlyOwn)))
            RequestSigningButtonItem.Enabled = False
            SetRecycleBinButtonsNames(ouItem)
        End Sub

        ''' <summary>
        ''' A linked document gets a reduced button set. Delete follows the normal delete-permission
        ''' check, sharing is enabled and PDF is disabled. Versions, signing, offline, recycle-bin
        ''' and portal buttons are all switched off or hidden.
        ''' </summary>
        Private Sub CheckLinkedDocument(ByVal ouItem As OU.OUItem)
            ' No document permission is passed here, unlike the call for ordinary documents, which
            ' passes the fetched permission.
            ShowVersionButtonItemSetParameters(ouItem, Nothing)

            DeleteButtonItem.Enabled = CommonFunctions.CheckDocumentDeletePermissions(ouItem)
            VersionsButtonItem.Enabled = False
            RequestSigningButtonItem.Enabled = False
            SetEnabledControlsWithChildren(ShareButtonItem, True, False, True, True)
            SetEnabledControlsWithChildren(PdfButtonItem, False, False, True, True)
            TakeOfflineButtonItem.Enabled = False
            SynchronizeGroupButtonItem.Enabled = False
            NewMediaFolderButtonItem.Enabled = False
            NewAgendaFolderButtonItem.Enabled = False
            If MediaTabItem IsNot Nothing Then MediaTabItem.Visible = False
            RecycleBinRibbonTabItem.Visible = False
            RestoreButtonItem.Enabled = False
            RestoreNewButtonItem.Enabled = False
            DeletePermanentlyButtonItem.Enabled = False
            EmptyRecycleBinButtonItem.Enabled = False
            RequestSigningButtonItem.Enabled = False
            SaveToURLButtonItem.Visible = False
            PortalLinkToCBButton.Visible = False
            PortalLinkToContactButton.Visible = False

            ShowDocumentRelatedSharedButtonItems(False)

        End Sub

        ''' <summary>
        ''' Dispatches on the item's state: letter-merge source, discarding recycle bin, deleted,
        ''' linked, or ordinary. Refresh and properties are set first for every route.
        ''' </summary>
        Private Sub CheckDocumentOUItem(ByVal ouItem As OU.OUItem)
            RefreshButtonItem.Enabled = True
            ' Properties are always viewable for a not-journalized daily-mail document. Any other
            ' item needs CanViewPropertiesOfItem to allow it.
            Dim canViewProperties = If(ouItem.IsNotJournalizedDailyMailDocument, True, CanViewPropertiesOfItem(ouItem, Nothing))
            SetPropertiesButtonEnabled(PropertiesButtonItem, canViewProperties)

            ' Letter-merge sources that are not spreadsheets return early. This skips everything
            ' below, including the user-defined menu refresh and the digital-mail button.
            If ouItem.IsLetterMergeSource AndAlso Not ouItem.DocumentType = Fundamentals.Enums.DocumentType.Spreadsheet Then
                CheckLetterMergeSource(ouItem)
                Exit Sub
            End If

            ' The discarding recycle bin is tested before Deleted, so an item with both flags
            ' takes the discarding-bin route.
            If ouItem.InDiscardingRecycleBin Then
                CheckDocumentInDiscardingRecycleBin(ouItem)
            ElseIf ouItem.Deleted Then
                CheckDeletedDocument(ouItem)
            Else
                If ouItem.IsLinkedDocument Then
                    CheckLinkedDocument(ouItem)

                    ' After CheckLinkedDocument has set Delete from permissions, delete is
                    ' switched off again for links that sit under a task line or an inbox file.
                    Select Case ouItem.ParentType
                        Case NodeType.Taskline, NodeType.InboxFile
                            DeleteButtonItem.Enabled = False
                    End Select
                Else
                    ' The permission stays Nothing for not-journalized daily-mail documents. Every
                    ' later HasPermission call below is guarded, either by
                    ' IsNotJournalizedDailyMailDocument OrElse, or by an IsNot Nothing check.
                    Dim documentPermission As GartaNia.Client.ClientObjects.Permission = Nothing
                    If Not ouItem.IsNotJournalizedDailyMailDocument Then
                        documentPermission = CommonFunctions.DocumentPermission(ouItem.Id)
                    End If

                    RecycleBinRibbonTabItem.Visible = False

                    ' Only documents outside an agenda get Save to file switched on. For agenda
                    ' documents the button keeps whatever state it already had.
                    If ouItem.AgendaItemId = 0 Then
                        SaveToFileButtonItem.Enabled = True
                    End If


                    '*********************** START CheckIn and Checkout
                    If ouItem.ParentType = NodeType.InboxFile AndAlso ouItem.ParentId = FileSystemSpecialFile.GartaNiaMailSpecialFile Then

                        'not possible to delete a document from umailed journal that is root
                        DeleteButtonItem.Enabled = False

                    ElseIf ouItem.ParentType = NodeType.Taskline Then

                        ' The delete rules are tried in order and the first match wins. For
                        ' example, a letter-merge source under a task line is handled by the
                        ' task-line rule.
                        DeleteButtonItem.Enabled = False
                    ElseIf ouItem.IsLetterMergeSource OrElse ouItem.IsUsedAsLetterMergeSource OrElse ouItem.IsLetterMergeSourceShortcut Then

                        ' Anything that is, uses, or points to a letter-merge source cannot be
                        ' deleted from here.
                        DeleteButtonItem.Enabled = False
                    ElseIf ouItem.IsNotJournalizedDailyMailDocument Then
                        ' Daily-mail documents that are not journalized are always deletable, with
                        ' no permission lookup.
                        DeleteButtonItem.Enabled = True
                    ElseIf Not ouItem.IsShortCut Then
                        ' A normal document needs delete permission, and neither it nor its parent
                        ' file may be locked.
                        DeleteButtonItem.Enabled = CommonFunctions.CheckDocumentDeletePermissions(ouItem) AndAlso Not ouItem.LockedOrParentFileLocked
                    Else
                        ' shortcutdocument, checking from shortcut was not used
                        DeleteButtonItem.Enabled = CommonFunctions.CheckDocumentDeletePermissions(ouItem) AndAlso Fundamentals.Model.FileStatus.Object_CanManageFile(Common.MyApplication.Provider, ouItem.ParentType, ouItem.ParentId, True, Nothing)

                        ' A shortcut placed under a subordinate or the all-files folder must also
                        ' pass the document-level manage check on its parent.
                        If ouItem.ParentType = NodeType.Subordinate OrElse ouItem.ParentType = NodeType.FolderForAllFiles Then 'if document is linked
                            DeleteButtonItem.Enabled = DeleteButtonItem.Enabled AndAlso Fundamentals.Model.FileStatus.Object_CanManageDocument(Common.MyApplication.Provider, ouItem.ParentType, ouItem.ParentId, ouItem.ToNodeBase, True)
                        End If
                        ' The parent file lock check is applied last, so it can switch delete off
                        ' after the manage checks have passed.
                        DeleteButtonItem.Enabled = DeleteButtonItem.Enabled AndAlso Not CheckParentFileIsLocked()
                    End If

                    ' DELETE - just above this line

                    Dim allowCheckinout As Boolean = True
                    '*************** CHECKOUT
                    CheckOutButtonItem.Enabled = (Not Common.MyApplication.Provider.IsAdmin AndAlso Not ouItem.IsTemplateReference AndAlso allowCheckinout AndAlso (ouItem.IsNotJournalizedDailyMailDocument OrElse documentPermission.HasPermission([Function].Document_CheckOut)) AndAlso
                                               Not ouItem.ReadOnlyExtension AndAlso
                                               Not Common.MyApplication.OpenedDocuments.ContainsKey(ouItem.Id) AndAlso
                                               Not ouItem.IsNativeDocument AndAlso
                                               Not Document.IsDocumentRegistration(ouItem.DocumentType) AndAlso
                                               ouItem.PACReferenceId = 0) AndAlso
                                               Not ouItem.LockedOrParentFileLocked

                    ' The default is the check-out button shown and check-in off. The block below
                    ' changes this only when the document is already checked out.
                    CheckInButtonItem.Enabled = False
                    SwitchCheckOutButtonToCheckinButton(False)

                    '*************** CHECKIN
                    Dim currentUserId As Integer = My.MyApplication.Provider.UserId

                    ' This block runs only for a non-native document that is checked out to a real
                    ' user id.
                    If ouItem.CheckedOutTo IsNot Nothing AndAlso ouItem.CheckedOutToUserId > 0 AndAlso
                        Not ouItem.IsNativeDocument Then

                        If ouItem.CheckedOutToUserId = currentUserId Then 'it's the same user
                            ' The user who holds the document may check it in under the same
                            ' permission, opened-document, PAC and lock rules as check-out.
                            CheckInButtonItem.Enabled = (ouItem.IsNotJournalizedDailyMailDocument OrElse documentPermission.HasPermission([Function].Document_CheckOut)) AndAlso
                                                        Not Common.MyApplication.OpenedDocuments.ContainsKey(ouItem.Id) AndAlso
                                                        ouItem.PACReferenceId = 0 AndAlso
                                                        Not ouItem.LockedOrParentFileLocked

                            ' Exactly one of the two buttons is shown. Check-in replaces check-out
                            ' only when check-in is actually enabled.
                            If CheckInButtonItem.Enabled Then
                                SwitchCheckOutButtonToCheckinButton(True)
                            Else
                                SwitchCheckOutButtonToCheckinButton(False)
                            End If
                            ' Check-out is recomputed for the holder. This version does not test
                            ' admin, template reference, native document or registration, so it
                            ' can differ from the first evaluation.
                            CheckOutButtonItem.Enabled = allowCheckinout AndAlso Not ouItem.ReadOnlyExtension AndAlso (ouItem.IsNotJournalizedDailyMailDocument OrElse documentPermission.HasPermission([Function].Document_CheckOut)) AndAlso Not Common.MyApplication.OpenedDocuments.ContainsKey(ouItem.Id) AndAlso ouItem.PACReferenceId = 0 _
                                                          AndAlso Not ouItem.LockedOrParentFileLocked

                        Else 'another user
                            ' A document checked out by someone else shows only the check-out
                            ' button, and both actions are disabled.
                            CheckInButtonItem.Enabled = False
                            SwitchCheckOutButtonToCheckinButton(False)
                            CheckOutButtonItem.Enabled = False
                        End If
                    End If
                    ' Agenda documents whose agenda item belongs to a committee can never be
                    ' checked out, whatever the rules above decided.
                    If CheckOutButtonItem.Enabled Then
                        If ouItem.AgendaItemId > 0 AndAlso ouItem.AgendaItem IsNot Nothing AndAlso
                            ouItem.AgendaItem.CommitteeId > 0 Then

                            CheckOutButtonItem.Enabled = False
                        End If
                    End If
                    '****** END CheckIn and Checkout

                    '*********************** START VERSIONS
                    VersionsButtonItem.Enabled = Not ouItem.IsTemplateReference AndAlso (ouItem.IsNotJournalizedDailyMailDocument OrElse documentPermission.HasPermission([Function].DocumentVersions)) AndAlso (((ouItem.MajorVersion <> 0) Or (ouItem.MinorVersion <> 0)))
                    VersionsButtonItem.Enabled = VersionsButtonItem.Enabled And ouItem.NeedShowVersionsForPACFile

                    '****** END VERSIONS

                    '*********************** START SIGNING
                    Dim signingEnabled As Boolean = True
                    ' Each step can only turn signing off. The first step resets the flag from the
                    ' extension check, so the initial True has no effect.
                    signingEnabled = Document.IsSigningSupportedDocumentExtension(ouItem.Extension)
                    ' Only a published major version with no minor part can be signed. For
                    ' example, 2.0 qualifies, but 2.1 and 0.0 do not.
                    signingEnabled = signingEnabled AndAlso ouItem.MajorVersion > 0 AndAlso ouItem.MinorVersion = 0
                    signingEnabled = signingEnabled AndAlso Not ouItem.AgendaItemId > 0
                    ' This tests CheckedOutToId, while the check-in block uses CheckedOutToUserId.
                    ' A zero id means not checked out.
                    signingEnabled = signingEnabled AndAlso ouItem.CheckedOutToId = 0 'it is not checked out
                    signingEnabled = signingEnabled AndAlso Not ouItem.IsInProcessSigning
                    signingEnabled = signingEnabled AndAlso (ouItem.IsNotJournalizedDailyMailDocument OrElse documentPermission.HasPermission([Function].DocumentDocumentSigningRequest))
                    signingEnabled = signingEnabled AndAlso (ouItem.IsNotJournalizedDailyMailDocument OrElse documentPermission.HasPermission([Function].DocumentVersions))
                    signingEnabled = signingEnabled AndAlso Not Common.MyApplication.OpenedDocuments.ContainsKey(ouItem.Id)
                    signingEnabled = signingEnabled AndAlso ouItem.PACReferenceId = 0
                    ' Only the document's own lock counts here. A lock on the parent file does not
                    ' disable signing, unlike check-in/out.
                    signingEnabled = signingEnabled AndAlso Not ouItem.Locked

                    Dim allowedSigningTypes As GartaNiaObjectList(Of SigningEnums.SigningType) = SigningHelperFunctions.SignigFunctions.GetAllowedSigningTypes()
                    ' Visibility depends only on whether any signing type is allowed. Enabled is
                    ' set separately from signingEnabled, so the button can be visible but
                    ' disabled.
                    If allowedSigningTypes.Count = 0 Then
                        RequestSigningButtonItem.Visible = False

                    Else 'Check if any signing type needs to be enbled
                        RequestSigningButtonItem.Visible = True
                    End If
                    RequestSigningButtonItem.Enabled = signingEnabled


                    ' Text, image and sub-items are reconfigured only when signing is enabled. A
                    ' disabled button keeps the look set by an earlier selection.
                    If signingEnabled Then
                        ' An XML document turns the button into a plain "send form" button with no
                        ' sub-items, as long as sending forms is enabled. All three signing
                        ' sub-buttons are then hidden.
                        If ouItem.Extension.ToLower = ".xml" AndAlso SigningHelperFunctions.SignigFunctions.IsSendSigningFormEnabled() Then
                            RequestSigningButtonItem.Text = Label.GetLabel("@DocExplorerCheckRibbon_SendForm")
                            RequestSigningButtonItem.ButtonDescription = Label.GetLabel("@General_CreateAndSendForm")
                            CType(RequestSigningButtonItem, ButtonItem).Image = My.Resources.SendForm_32x32
                            RequestSigningButtonItem.Stretch = True
                            CType(RequestSigningButtonItem, ButtonItem).SplitButton = False
                            RequestSigningButtonItem.ShowSubItems = False
                            RequestSigningButtonItem.Visible = True
                            RequestSigningButtonItem.Enabled = True

                            SignelectronicallyButtonItem.Visible = False
                            SignwithBankIDButtonItem.Visible = False
                            SignwithNemIDButtonItem.Visible = False

                        Else
                            SignwithNemIDButtonItem.Visible = False
                            SignwithBankIDButtonItem.Visible = False
                            SignelectronicallyButtonItem.Visible = False

                            ' Sub-buttons appear only when more than one signing type is allowed.
                            ' With exactly one type, none are shown and the button becomes a plain
                            ' button.
                            If allowedSigningTypes.Count > 1 Then
                                For Each sType In allowedSigningTypes
                                    Select Case sType
                                        Case SigningEnums.SigningType.NemId
                                            SignwithNemIDButtonItem.Visible = True
                                        Case SigningEnums.SigningType.BankId
                                            SignwithBankIDButtonItem.Visible = True
                                        Case SigningEnums.SigningType.Electronic
                                            SignelectronicallyButtonItem.Visible = True
                                    End Select
                                Next
                            End If
                            RequestSigningButtonItem.Text = Label.GetLabel("@Document_PrepareForSigning")
                            RequestSigningButtonItem.ButtonDescription = Label.GetLabel("@Document_PrepareForSigning")
                            CType(RequestSigningButtonItem, ButtonItem).Image = My.Resources.manager_edit_32x32
                            RequestSigningButtonItem.Stretch = True
                            ' The button is made a split button with a drop-down only when at
                            ' least one sign-with sub-button ended up visible.
                            If SignelectronicallyButtonItem.Visible OrElse SignwithBankIDButtonItem.Visible OrElse SignwithNemIDButtonItem.Visible Then
                                CType(RequestSigningButtonItem, ButtonItem).SplitButton = True
                                RequestSigningButtonItem.ShowSubItems = True
                            Else
                                CType(RequestSigningButtonItem, ButtonItem).SplitButton = False
                                RequestSigningButtonItem.ShowSubItems = False
                            End If
                        End If
                    End If

                    ' The version button is configured only on the organisation tab. On the media
                    ' tab, the view permissions are evaluated and the show button's hot key is
                    ' rewritten instead.
                    If OrganisationTab.Checked Then
                        ShowVersionButtonItemSetParameters(ouItem, documentPermission)
                    ElseIf MediaTabItem.Checked Then
                        Dim canView As Boolean = False, hasViewPermission As Boolean = False
                        ' HasViewPermissions fills canView and hasViewPermission through its ByRef
                        ' arguments.
                        HasViewPermissions(ouItem, documentPermission, canView, hasViewPermission)

                        HotKeysManager.RewritePseudoHotKeysForGartaNiaRibbonButton(Media_ShowButton,
                                                                                  HotKey.HotKeyAction.OpenInShowArea)
                    End If

                    '****** END SIGNING

                    ViewLogButtonItem.Enabled = (ouItem.IsNotJournalizedDailyMailDocument OrElse documentPermission.HasPermission([Function].DocumentHistoryLog) OrElse CommonFunctions.GeneralPermission.HasPermission([Function].ExplorerViewLogAll))

                    ' The shortcut-manage result is based on the selected OU tree node, not on
                    ' ouItem. It is used later for the shortcut button.
                    Dim canshortcutmanage = ShortcutManageCheckPermissionForOUTreeSelectedNode()

                    ' Ordinary documents have offline and synchronize switched off. Template
                    ' references, native documents and agenda documents keep their current state.
                    If Not ouItem.IsTemplateReference AndAlso
                        Not ouItem.IsNativeDocument AndAlso ouItem.AgendaItemId <= 0 Then
                        TakeOfflineButtonItem.Enabled = False
                        SynchronizeGroupButtonItem.Enabled = False
                    End If

                    ' Agenda documents may combine only when they also belong to a file. For
                    ' example, AgendaItemId 5 with FileId 0 is refused, while FileId 12 is
                    ' allowed.
                    Dim canCombine As Boolean = Not ouItem.IsTemplateReference AndAlso (ouItem.AgendaItemId = 0 OrElse ouItem.FileId > 0) AndAlso
                                                (ouItem.IsNotJournalizedDailyMailDocument OrElse (documentPermission IsNot Nothing AndAlso documentPermission.HasPermission([Function].DocumentExport)))

                    Dim showShare As Boolean = canCombine
                    showShare = showShare AndAlso (ouItem.AgendaItemId = 0 OrElse ouItem.FileId > 0)
                    showShare = showShare AndAlso (Not ouItem.IsNativeDocument AndAlso ouItem.PACReferenceId = 0)
                    showShare = showShare AndAlso Not Document.IsDocumentRegistration(ouItem.DocumentType)

                    ' Converting to PDF also needs an extension that Document.ConvertToPdfAllowed
                    ' accepts, no native document and no PAC reference.
                    Dim showConvertToPDF As Boolean = True And canCombine
                    showConvertToPDF = showConvertToPDF AndAlso Document.ConvertToPdfAllowed(ouItem.Extension)
                    showConvertToPDF = showConvertToPDF AndAlso Not ouItem.IsNativeDocument
                    showConvertToPDF = showConvertToPDF AndAlso ouItem.PACReferenceId = 0


                    Dim createPDF As Boolean = False
                    ' Combining to PDF starts as allowed, but an agenda document is refused before
                    ' the single-selection helper is called.
                    Dim combineToPDF As Boolean = True  'if we are not in case then pdf button is opened
                    combineToPDF = combineToPDF AndAlso Not ouItem.AgendaItemId > 0
                    ManagePDFitemsForSingleDocumentSelection(ouItem.Extension, createPDF, combineToPDF)

                    ' The create and combine flags, as they stand after the helper call, are kept
                    ' only when canCombine is true.
                    createPDF = If(createPDF = False, False, canCombine)
                    combineToPDF = If(combineToPDF = False, False, canCombine)

                    ' The PDF menu is enabled if conversion is allowed or if either create or
                    ' combine is still true. With canCombine False, all three are False and PDF is
                    ' disabled.
                    showConvertToPDF = showConvertToPDF OrElse Not (createPDF = False AndAlso combineToPDF = False)

                    SetEnabledControlsWithChildren(PdfButtonItem, showConvertToPDF, False, True, True)
                    ShowDocumentRelatedSharedButtonItems(showShare)

                    ' Upload rights need a non-admin user and either the daily-mail exemption or
                    ' the UploadDocument permission. A missing permission counts as no right.
                    Dim hasUploadDocumentPermission = Not Common.MyApplication.Provider.IsAdmin AndAlso
                                                        (ouItem.IsNotJournalizedDailyMailDocument OrElse
                                                        (documentPermission IsNot Nothing AndAlso
                                                        documentPermission.HasPermission([Function].UploadDocument)))

                    DocumentShortCutButton.Enabled = canshortcutmanage AndAlso ouItem.PACReferenceId = 0
                    DocumentFromTemplateButton.Enabled = hasUploadDocumentPermission

                    Dim hasPermissionForPublishOrDraft As Boolean
                    If ouItem.IsNotJournalizedDailyMailDocument Then
                        hasPermissionForPublishOrDraft = True
                    Else
                        ' For ordinary documents the permission is fetched again here, to judge
                        ' whether new documents may be published or drafted.
                        hasPermissionForPublishOrDraft = DocumentAction.HasNewDocumentPermissionForPublishOrDraft(CommonFunctions.DocumentPermission(ouItem.Id))
                    End If
                    ' Upload and linked-document creation need both the upload right and the
                    ' publish-or-draft right.
                    UploadDocumentButton.Enabled = If(Not hasUploadDocumentPermission, False, hasPermissionForPublishOrDraft)
                    LinkedDocumentButtonItem.Enabled = If(Not hasUploadDocumentPermission, False, hasPermissionForPublishOrDraft)
                    Dim canCompose = ouItem.PACReferenceId = 0 AndAlso Not Common.MyApplication.Provider.IsAdmin AndAlso Not ouItem.AgendaItemId > 0

                    ComposePdfButtonItem.Enabled = canCompose

                    ' Creating a letter-merge document is also refused when the provider reports
                    ' LoggedUserUsed.
                    CreateLetterMergeDocumentButton.Enabled = (hasUploadDocumentPermission AndAlso hasPermissionForPublishOrDraft AndAlso
                                                            Not Common.MyApplication.Provider.LoggedUserUsed)

                    ' Document registration does not depend on the upload right. It needs only the
                    ' form-level allowance and the publish-or-draft right.
                    DocumentRegistrationButtonItem.Enabled = If(Not AllowCreatingDocumentRegistrations, False, hasPermissionForPublishOrDraft)


                    SetEnabledControlsWithChildren(ShareButtonItem, ouItem.PACReferenceId = 0, False, True, True)
                    ' External publish is evaluated only when its button is visible. AndAlso binds
                    ' tighter than OrElse, so the permission test reads as: daily-mail exemption,
                    ' or (permission present and granted).
                    If ExternalPublishButtonItem.Visible Then
                        ExternalPublishButtonItem.Enabled = Not ouItem.IsTemplateReference AndAlso Not _
                                  ouItem.IsNativeDocument AndAlso ouItem.AgendaItemId = 0 AndAlso ouItem.PACReferenceId = 0 AndAlso
                                   (ouItem.IsNotJournalizedDailyMailDocument OrElse documentPermission IsNot Nothing AndAlso
                                   documentPermission.HasPermission([Function].ExplorerTakeDelayedPublicDocument)) AndAlso
                                    ouItem.MajorVersion > 0
                    End If

                    ' With no tree node selected, or with the search list or journal panel active,
                    ' folder creation is re-enabled and the media tab is hidden.
                    If OUTree.SelectedNode Is Nothing OrElse IsSearchListActive OrElse IsJournalPanelActive Then
                        FolderFileButtonItem.Enabled = True
                        NewEmailFolderButtonItem.Enabled = True
                        If MediaTabItem IsNot Nothing Then MediaTabItem.Visible = False
                    End If

                    ' OneDrive needs a published major version, a plain non-native, non-template,
                    ' non-linked, non-letter-merge document, no existing OneDrive id, and both
                    ' permissions. Examples: version 0.3 fails, and a document already sent
                    ' (non-empty OneDriveId) fails.
                    Dim canSendToOneDrive As Boolean = True
                    canSendToOneDrive = canSendToOneDrive AndAlso ouItem.MajorVersion > 0
                    canSendToOneDrive = canSendToOneDrive AndAlso Not ouItem.IsNativeDocument
                    canSendToOneDrive = canSendToOneDrive AndAlso Not ouItem.IsTemplateReference
                    canSendToOneDrive = canSendToOneDrive AndAlso Not ouItem.IsLinkedDocument
                    canSendToOneDrive = canSendToOneDrive AndAlso Not ouItem.DocumentType = Fundamentals.Enums.DocumentType.Template
                    canSendToOneDrive = canSendToOneDrive AndAlso Not ouItem.IsLetterMergeDocument
                    canSendToOneDrive = canSendToOneDrive AndAlso String.IsNullOrEmpty(ouItem.OneDriveId)
                    ' There is no daily-mail exemption here. A Nothing permission, as for
                    ' not-journalized daily-mail documents, always leaves OneDrive disabled.
                    canSendToOneDrive = canSendToOneDrive AndAlso documentPermission IsNot Nothing AndAlso documentPermission.HasPermission([Function].DocumentVersions)
                    canSendToOneDrive = canSendToOneDrive AndAlso documentPermission IsNot Nothing AndAlso documentPermission.HasPermission([Function].ApplicationOtherPublishOneDrive)

                    SendToOneDriveButtonItem.Enabled = canSendToOneDrive
                End If
            End If

            ' This is reached by every route except the letter-merge early exit, including the
            ' deleted and linked branches.
            If OrganizationRibbonPanel.Visible Then
                RefreshUserDefinedMenuOrgRibbonBar(ouItem)
            End If
            Dim hasDigitalPostLicense = My.Application.License.HasModule(GartaNia.Fundamentals.Model.License.LicenseType.DigitalPost)
            ' Digital post needs the module licence, a live item (not deleted, not in the
            ' discarding bin), no agenda item, a supported extension and a published major
            ' version.
            SendToDigitalMailButtonItem.Enabled = hasDigitalPostLicense AndAlso
                                                    Not ouItem.Deleted AndAlso
                                                    Not ouItem.InDiscardingRecycleBin AndAlso
                                                    ouItem.AgendaItemId = 0 AndAlso
                                                    Functions.Document.IsSupportedByDigitalPostDistribution(ouItem.Extension) AndAlso
                                                    ouItem.MajorVersion > 0
            ' Visibility follows Enabled, so a document that cannot be sent hides the button
            ' instead of showing it greyed out.
            SendToDigitalMailButtonItem.Visible = SendToDigitalMailButtonItem.Enabled
        End Sub


        ''' <summary>
        ''' Shows exactly one of check-in and check-out in the same ribbon slot. The panel is then
        ''' refreshed so the swapped button is repainted at once.
        ''' </summary>
        Private Sub SwitchCheckOutButtonToCheckinButton(ByVal IsCheckinAllowed As Boolean)
            CheckInButtonItem.Visible = IsCheckinAllowed
            CheckOutButtonItem.Visible = Not IsCheckinAllowed
            OrganizationRibbonPanel.Refresh()
        End Sub

#End Region

    End Class


End Namespace
