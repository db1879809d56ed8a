' These routines set the organization ribbon's buttons when several explorer items are selected,
' and each one starts from the same reset. CheckMultipleSelection_DisableScript disables or hides
' nearly every selection-dependent button and leaves Refresh and Versions enabled. The caller then
' re-enables a button only when every item in the selection passes its checks.
' CheckMultipleSelection_Documents handles documents: it sets the recycle-bin buttons or the
' Delete button, and for a homogeneous selection it also sets the version, share, OneDrive, PDF,
' publish, signing and versions buttons. CheckMultipleSelection_DeletedDocuments sets only the
' recycle-bin buttons, and CheckMultipleSelection handles projects, folders and notes. Permissions
' come from PermissionCashe, GeneralPermission and FileStatus checks.
Imports System.Drawing
Imports System.Net.Mail
Imports System.Windows.Forms

Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.SuperGrid
Imports DevComponents.Tree

Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Client.CommonControls
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Permission
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.HotKeys
Imports GartaNia.Client.CommonFunctions
Imports GartaNia.Client.Common

Namespace UserInterface.Forms

    Partial Public Class GartaNiaExplorer
        Inherits FormBase
        Implements IMessageFilter
        Implements IHiddableForm
        Implements IHotKeysDefinable

#Region " Local Declarations "

#End Region

#Region " Organization Methods "

        ''' <summary>
        ''' Depending on selection permission changes all buttons.
        ''' </summary>
        ''' <param name="ouItemList"></param>
        ''' <remarks></remarks>
        Private Sub CheckMultipleSelection_Documents(ouItemList As GartaNiaObjectList(Of OUItem))

            ' The reset comes first, so an early exit below still clears the button states left by
            ' the previous selection.
            CheckMultipleSelection_DisableScript()

            ' With no explorer or an empty selection, the method stops here, and only the reset's
            ' Refresh and Versions buttons stay enabled.
            If CurrentExplorer Is Nothing OrElse ouItemList Is Nothing OrElse ouItemList.Count = 0 Then Exit Sub

            Dim notStandAloneNotes As Boolean = ouItemList.Where(Function(o As OUItem) o.Type = NodeType.Note).Count() > 0
            Dim containsTemplateReference As Boolean = ouItemList.Where(Function(o As OUItem) o.IsTemplateReference).Count() > 0
            Dim containsLink As Boolean = ouItemList.Where(AddressOf IsOUItemLink).Count() > 0
            Dim containsNativeDocument As Boolean = ouItemList.Any(
                Function(o As OUItem) o.IsNativeDocument
            )
            Dim containsDocumentOnInboxOrOutbox AS Boolean = ouItemList.Any(
                Function(o As OUItem) (o.ParentType = NodeType.InboxOutboxFolder)
            )
            ' This is True only when no item has a nonzero PACReferenceId, and it later gates the
            ' share, PDF, document-related and publish buttons. Example: three items with
            ' PACReferenceId 0, 0 and 7 give a count of 1, so the value is False and all those
            ' buttons stay disabled.
            Dim containsAgendaItemDocument As Boolean = ouItemList.Where(
                Function(o As OUItem) o.PACReferenceId <> 0
            ).Count() = 0

            SendNumberToClipboardButtonItem.Visible = True

            ' Homogeneity is taken from GetSelectedOUItems with the True flag, not from
            ' ouItemList. It decides both whether Delete can be enabled and whether the whole
            ' document-button block further down runs.
            Dim check As Boolean = IsSelectionHomogeneous(GetSelectedOUItems, True)
            Dim canCheckOut As Boolean = False

            ' For deleted items the recycle-bin tab is shown. The three flags are ANDed over
            ' CurrentOUTreeExplorer.SelectedItems, so a single failing item disables the button
            ' for the whole selection.
            If OUItem.Deleted Then

                RecycleBinRibbonTabItem.Visible = True

                Dim canRestore As Boolean = True
                Dim canResetToNew As Boolean = True
                Dim canDeletePermanently As Boolean = True

                If CurrentOUTreeExplorer IsNot Nothing Then

                    For Each selectedItem As OUItem In CurrentOUTreeExplorer.SelectedItems
                        ' AndAlso binds tighter than OrElse, so an item passes with the global
                        ' restore permission, or when the user deleted it and also holds
                        ' manage-own. Example: items deleted by users 5 and 9, and user 5 has only
                        ' RecycleBinManageOwn; item one passes, item two fails, and Restore is
                        ' disabled.
                        canRestore = canRestore AndAlso ( _
                        GeneralPermission.HasPermission(Fundamentals.Enums.Function.RecycleBinRestorePermanently) OrElse _
                        selectedItem.DeletedById = My.MyApplication.Provider.UserId AndAlso GeneralPermission.HasPermission(Fundamentals.Enums.Function.RecycleBinManageOwn))

                        ' An item linked to an agenda item (AgendaItemId > 0) blocks reset-to-new
                        ' whatever permissions the user holds.
                        canResetToNew = canResetToNew AndAlso If(selectedItem.AgendaItemId > 0, False, ( _
                        GeneralPermission.HasPermission(Fundamentals.Enums.Function.RecycleBinRestorePermanently) OrElse _
                        selectedItem.DeletedById = My.MyApplication.Provider.UserId AndAlso GeneralPermission.HasPermission(Fundamentals.Enums.Function.RecycleBinManageOwn)))

                        ' This uses the same global-or-own pattern as restore, but with the
                        ' delete-permanently permission pair.
                        canDeletePermanently = canDeletePermanently AndAlso ( _
                        GeneralPermission.HasPermission(Fundamentals.Enums.Function.RecycleBinManager_DeletePermanently) OrElse _
                        selectedItem.DeletedById = My.MyApplication.Provider.UserId AndAlso GeneralPermission.HasPermission(Fundamentals.Enums.Function.RecycleBinManageDeletePermanentlyOwn))
                    Next

                End If
                RestoreButtonItem.Enabled = canRestore
                RestoreNewButtonItem.Enabled = canResetToNew
                DeletePermanentlyButtonItem.Enabled = canDeletePermanently

                ' Emptying the recycle bin depends only on the user's permissions, not on which
                ' items are selected.
                EmptyRecycleBinButtonItem.Enabled = GeneralPermission.HasPermission(Fundamentals.Enums.Function.RecycleBinManager_DeletePermanently) OrElse
                GeneralPermission.HasPermission(Fundamentals.Enums.Function.RecycleBinManageDeletePermanentlyOwn)
            Else
                ' Delete starts from homogeneity, and each item below can only lower it.
                canCheckOut = check
                ' Define conditions that can prevent document deletion.

                If canCheckOut Then

                    ' The cache is keyed by parent type and id, so each parent's file-management
                    ' check runs once per call. Example: ten documents in one project cause a
                    ' single Object_CanManageFile call, and a cached False ends the loop just as a
                    ' fresh one does.
                    Dim parentPermissions As New Dictionary(Of Tuple(Of NodeType, Integer), Boolean)

                    For Each item As OUItem In ouItemList
                        'Disallow "DELETE" operation on Journal document image.
                        canCheckOut = canCheckOut AndAlso item.IsLetterMergeSource = False AndAlso item.IsLetterMergeSourceShortcut = False AndAlso item.IsUsedAsLetterMergeSource = False AndAlso If((item.ParentType = NodeType.Journal AndAlso item.ParentId = 48) OrElse item.ParentType = NodeType.FavouriteFolder, False, True)
                        ' The per-item permission check runs only while canCheckOut is still True,
                        ' because AndAlso short-circuits.
                        canCheckOut = canCheckOut AndAlso CheckDocumentDeletePermissions(item)

                        If Not canCheckOut Then 
                            'Break for loop in case of canCheckOut is "False"
                            Exit For
                        Else
                            Dim parentKey As Tuple(Of NodeType, Integer) =
                                Tuple.Create(item.ParentType, item.ParentId)

                            Dim parentAllowsSigning As Boolean
                            If parentPermissions.ContainsKey(parentKey) Then
                                parentAllowsSigning = parentPermissions(parentKey)
                                If Not parentAllowsSigning Then
                                    canCheckOut = False
                                    Exit For
                                End If
                            Else
                                ' Project and Agenda parents also need Object_CanManageDocument
                                ' for this item. The combined result is cached before it is
                                ' tested, so later siblings reuse it.
                                parentAllowsSigning = Fundamentals.Model.FileStatus.Object_CanManageFile(MyApplication.Provider, item.ParentType, item.ParentId, True, Nothing)
                                If item.ParentType = NodeType.Project OrElse item.ParentType = NodeType.Agenda Then
                                    parentAllowsSigning = parentAllowsSigning AndAlso Fundamentals.Model.FileStatus.Object_CanManageDocument(MyApplication.Provider, item.ParentType, item.ParentId, item.ToNodeBase, True)
                                End If
                                parentPermissions.Add(parentKey, parentAllowsSigning)

                                If Not parentAllowsSigning Then
                                    canCheckOut = False
                                    Exit For
                                End If
                            End If
                        End If
                        If Not canCheckOut Then
                            Exit For
                        End If
                    Next
                End If

                ' Enabled only when every item passed. In the deleted branch Delete keeps the
                ' disabled state from the reset.
                DeleteButtonItem.Enabled = canCheckOut
            End If

            ' This block runs only for homogeneous selections; otherwise the buttons below keep
            ' their reset state.
            If check Then

                ' Show Version and Properties Button to be all expanded Ouitem are document.
                If (containsLink = False AndAlso containsTemplateReference = False) Then

                    ' We check the permission only to save the performance.
                    ' Otherwise the processing of big selection takes a long time.
                    Dim hasPermission As Boolean = True

                    ' Check the IsLinkedDocument (GartaNia document link) - should be applied for the same elements as document version. (Versions cannot be displayed)
                    For Each listItem In ouItemList
                        ' A linked document or an item at version 0.0 stops version viewing. The
                        ' loop exits on the first such item, which also skips the more costly
                        ' permission query.
                        If listItem.IsLinkedDocument Then
                            hasPermission = False
                            Exit For
                        End If

                        If listItem.MajorVersion = 0 AndAlso listItem.MinorVersion = 0 Then
                            hasPermission = False
                            Exit For
                        End If
                    Next

                    If hasPermission Then
                        ' The permission query runs once for the whole list, and only after the
                        ' cheap per-item checks have passed.
                        hasPermission = PermissionCashe.HasPermissionByOuItemList(ouItemList, Fundamentals.Enums.Function.DocumentListVersionsViewAll)
                    End If

                    If hasPermission Then

                        ' Expansion is turned off so a click on ShowVersionButtonItem acts
                        ' directly instead of opening sub-items.
                        ShowVersionButtonItem.Enabled = True
                        ShowVersionButtonItem.AutoExpand = False
                        ShowVersionButtonItem.ShowSubItems = False
                        ShowVersionButtonItem.AutoExpandOnClick = False

                        ' Temporary mimic the toolbar selection based on the main Ribbon Tab
                        Dim ribbonTab As RibbonTabEnumItem = GetRibbonTabEnumItemByMainRibbonSelectedTab()
                        ' The pseudo hot keys are rewritten on the button for the current tab so
                        ' they match its newly enabled state: ShowVersionButtonItem when the tab
                        ' value is 0, Media_ShowButton on the media tab.
                        If CType(ribbonTab, Int64) = 0 Then
                            HotKeysManager.RewritePseudoHotKeysForGartaNiaRibbonButton(ShowVersionButtonItem, HotKey.HotKeyAction.None)
                        ElseIf ribbonTab = RibbonTabEnumItem.MediaTabItem Then
                            HotKeysManager.RewritePseudoHotKeysForGartaNiaRibbonButton(Media_ShowButton, HotKey.HotKeyAction.None)
                        End If
                    End If
                End If

                ' The share button and its children depend only on the absence of PAC-referenced
                ' items.
                SetEnabledControlsWithChildren(ShareButtonItem, containsAgendaItemDocument, False, True, False)

                ' This common flag feeds both the document-related buttons and the PDF buttons.
                Dim enableOUDocSharedButtonItems As Boolean = (
                    Not containsTemplateReference AndAlso
                    PermissionCashe.HasPermissionByOuItemList(ouItemList, Fundamentals.Enums.Function.DocumentFeatureSharing))

                Dim enableDocRelatedButtonItems As Boolean
                ' When the tree explorer is visible, a selected link or document registration also
                ' disables the document-related buttons.
                If (CurrentOUTreeExplorer IsNot Nothing AndAlso CurrentOUTreeExplorer.Visible) Then
                    enableDocRelatedButtonItems = (enableOUDocSharedButtonItems AndAlso Not CurrentOUTreeExplorer.IsLinkSelected AndAlso Not CurrentOUTreeExplorer.IsDocumentRegistrationSelected)
                Else
                    enableDocRelatedButtonItems = enableOUDocSharedButtonItems
                End If

                Dim enableSendToOneDriveButtonItem As Boolean = True

                For Each listItem In ouItemList
                    ' Every item must be versioned, not native, not a template reference, not
                    ' linked, not OneNote and not a letter merge, and must not already have a
                    ' OneDriveId. Two list-level permissions are also required. Example: one item
                    ' with a OneDriveId makes the flag False, and the later iterations
                    ' short-circuit.
                    enableSendToOneDriveButtonItem = (
                        enableSendToOneDriveButtonItem AndAlso
                        listItem.MajorVersion > 0 AndAlso
                        Not listItem.IsNativeDocument AndAlso
                        Not listItem.IsTemplateReference AndAlso
                        Not listItem.IsLinkedDocument AndAlso
                        Not listItem.DocumentType = Fundamentals.Enums.DocumentType.OneNote AndAlso
                        Not listItem.IsLetterMergeDocument AndAlso
                        String.IsNullOrEmpty(listItem.OneDriveId) AndAlso
                        PermissionCashe.HasPermissionByOuItemList(ouItemList, Fundamentals.Enums.Function.DocumentListVersionsViewAll) AndAlso
                        PermissionCashe.HasPermissionByOuItemList(ouItemList, Fundamentals.Enums.Function.CloudServicesDocumentSendToOneDrive)
                        )
                Next

                SendToOneDriveButtonItem.Enabled = enableSendToOneDriveButtonItem

                Dim pdfRelatedButtonItemsEnabled As Boolean
                ' The PDF source is the visible tree explorer first, then the visible search
                ' results list; if neither is visible, the flag is False.
                If (CurrentOUTreeExplorer IsNot Nothing AndAlso CurrentOUTreeExplorer.Visible) Then
                    pdfRelatedButtonItemsEnabled = enableOUDocSharedButtonItems AndAlso CurrentOUTreeExplorer.ConvertToPdfAllowed() ' If Context OUTreeExplorer is visible use it selection as source
                ElseIf _ListSearchResults IsNot Nothing AndAlso _ListSearchResults.Visible Then
                    pdfRelatedButtonItemsEnabled = enableOUDocSharedButtonItems AndAlso _ListSearchResults.ConvertToPdfAllowed()
                Else
                    pdfRelatedButtonItemsEnabled = False
                End If

                ' If(a, b, False) equals a AndAlso b, so any PAC-referenced item disables both
                ' groups.
                pdfRelatedButtonItemsEnabled = If(pdfRelatedButtonItemsEnabled, containsAgendaItemDocument, False)
                enableDocRelatedButtonItems = If(enableDocRelatedButtonItems, containsAgendaItemDocument, False)

                Dim convertToPdf As Boolean = True
                Dim canManagePdfFile As Boolean = True
                ' Both flags start as True, are passed to
                ' ManagePDFitemsForMultipleDocumentsSelection, and are then narrowed by
                ' enableOUDocSharedButtonItems.
                ManagePDFitemsForMultipleDocumentsSelection(convertToPdf, canManagePdfFile)

                canManagePdfFile = If(canManagePdfFile, enableOUDocSharedButtonItems, False)
                convertToPdf = If(convertToPdf, enableOUDocSharedButtonItems, False)

                ' Any link in the selection disables PDF. Otherwise a single allowing source is
                ' enough. Example: False, True and False give True.
                pdfRelatedButtonItemsEnabled = If(containsLink, False, (pdfRelatedButtonItemsEnabled OrElse convertToPdf OrElse canManagePdfFile))

                SetEnabledControlsWithChildren(PdfButtonItem, pdfRelatedButtonItemsEnabled, False, True, True)
                ShowDocumentRelatedSharedButtonItems(enableDocRelatedButtonItems)

                ' Publishing is evaluated only while its button is visible; a hidden button keeps
                ' the disabled state from the reset.
                If ExternalPublishButtonItem.Visible Then
                    Dim canPublish As Boolean = Not containsTemplateReference
                    If canPublish Then
                        For Each listItem In ouItemList
                            canPublish = canPublish AndAlso listItem.MajorVersion > 0 AndAlso Not listItem.IsLinkedDocument
                        Next
                    End If
                    If canPublish Then
                        canPublish = PermissionCashe.HasPermissionByOuItemList(ouItemList, Fundamentals.Enums.Function.ExternalPublication)
                    End If
                    ExternalPublishButtonItem.Enabled = If(canPublish, containsAgendaItemDocument, False)
                End If

                ' Request signing needs every item to have a supported extension and a whole
                ' published version (such as 2.0, not 2.1). It also needs no agenda link, no
                ' checkout, no PAC reference and no lock, plus both permissions, and no signing
                ' may already be in progress.
                Dim allowRequestSigning As Boolean = True
                For Each listItem In ouItemList
                    ' The lower-casing makes ".XML" block signing too. The loop ends at the first
                    ' XML item with signing disabled.
                    If listItem.Extension.ToLower() = ".xml" Then
                        allowRequestSigning = False
                        Exit For
                    End If

                    allowRequestSigning = (
                        allowRequestSigning AndAlso
                        Fundamentals.Model.Document.IsSigningSupportedDocumentExtension(listItem.Extension) _
                        AndAlso
                        listItem.MajorVersion > 0 AndAlso
                        listItem.MinorVersion = 0 AndAlso
                        Not listItem.AgendaItemId > 0 AndAlso
                        listItem.CheckedOutToId = 0 AndAlso
                        listItem.PACReferenceId = 0 AndAlso
                        Not listItem.LockedOrParentFileLocked AndAlso
                        PermissionCashe.HasPermissionByOuItemList(ouItemList, Fundamentals.Enums.Function.SigningRequestSigning) AndAlso
                        PermissionCashe.HasPermissionByOuItemList(ouItemList, Fundamentals.Enums.Function.DocumentListVersionsViewAll) AndAlso
                        Not listItem.IsInProcessSigning
                    )
                Next

                'Disable "Request Signing" Button during Signing process
                RequestSigningButtonItem.Enabled = allowRequestSigning

                ' If any check throws, the exception is logged and VersionsButtonItem keeps the
                ' Enabled value set by the reset.
                Try

                    Dim showVersionsForPacFile As Boolean = True

                    For Each listItem In ouItemList
                        ' Each item must not be a template reference. It must either not be a
                        ' journalized daily-mail document or come with list-level version
                        ' permission, and its version must be something other than 0.0.
                        showVersionsForPacFile = showVersionsForPacFile AndAlso
                                        Not listItem.IsTemplateReference AndAlso
                                        (listItem.IsNotJournalizedDailyMailDocument OrElse
                                         PermissionCashe.HasPermissionByOuItemList(ouItemList, Fundamentals.Enums.Function.DocumentListVersionsViewAll)) AndAlso
                                        (listItem.MajorVersion <> 0 Or listItem.MinorVersion <> 0)

                        ' NeedShowVersionsForPACFile must also hold for each item, or the Versions
                        ' button is disabled.
                        showVersionsForPacFile = showVersionsForPacFile AndAlso listItem.NeedShowVersionsForPACFile

                    Next

                    VersionsButtonItem.Enabled = showVersionsForPacFile

                Catch ex As Exception
                    LogException.LogFromClient(MyApplication.Provider, ex.ToString, True)
                End Try
                
            End If
            
        End Sub

        ''' <summary>
        ''' This runs the same recycle-bin rules as the deleted branch of
        ''' CheckMultipleSelection_Documents, but unconditionally. Items are read from
        ''' CurrentOUTreeExplorer.SelectedItems. Without a tree explorer the loop is skipped and all
        ''' three flags keep their initial True.
        ''' </summary>
        Private Sub CheckMultipleSelection_DeletedDocuments(ouItemList As GartaNiaObjectList(Of OUItem))
            CheckMultipleSelection_DisableScript()

            RecycleBinRibbonTabItem.Visible = True

            Dim canRestoreCalculated As Boolean = True
            Dim canResetToNewCalculated As Boolean = True
            Dim canDeletePermanentlyCalculated As Boolean = True

            If CurrentOUTreeExplorer IsNot Nothing Then

                For Each selectedItem As OUItem In CurrentOUTreeExplorer.SelectedItems
                    ' An item passes with the global restore permission, or when the current user
                    ' deleted it and holds manage-own.
                    canRestoreCalculated = canRestoreCalculated AndAlso (
                        GeneralPermission.HasPermission(Fundamentals.Enums.Function.RecycleBinRestorePermanently) OrElse
                            selectedItem.DeletedById = My.MyApplication.Provider.UserId AndAlso GeneralPermission.HasPermission(Fundamentals.Enums.Function.RecycleBinManageOwn))

                    ' As in the documents branch, any agenda-linked item blocks reset-to-new.
                    canResetToNewCalculated = canResetToNewCalculated AndAlso
                        (If(selectedItem.AgendaItemId > 0, False, (
                        GeneralPermission.HasPermission(Fundamentals.Enums.Function.RecycleBinRestorePermanently) OrElse
                            selectedItem.DeletedById = My.MyApplication.Provider.UserId AndAlso GeneralPermission.HasPermission(Fundamentals.Enums.Function.RecycleBinManageOwn))))

                    canDeletePermanentlyCalculated = canDeletePermanentlyCalculated AndAlso (
                        GeneralPermission.HasPermission(Fundamentals.Enums.Function.RecycleBinManager_DeletePermanently) OrElse
                            selectedItem.DeletedById = My.MyApplication.Provider.UserId AndAlso GeneralPermission.HasPermission(Fundamentals.Enums.Function.RecycleBinManageDeletePermanentlyOwn))

                Next
            End If

            RestoreButtonItem.Enabled = canRestoreCalculated
            RestoreNewButtonItem.Enabled = canResetToNewCalculated
            DeletePermanentlyButtonItem.Enabled = canDeletePermanentlyCalculated
            ' This depends only on permissions, like the same assignment in the documents method.
            EmptyRecycleBinButtonItem.Enabled = GeneralPermission.HasPermission(Fundamentals.Enums.Function.RecycleBinManager_DeletePermanently) OrElse
                                                GeneralPermission.HasPermission(Fundamentals.Enums.Function.RecycleBinManageDeletePermanentlyOwn)
        End Sub

        ''' <summary>
        ''' This handles selections of organization items such as projects, inbox/outbox folders,
        ''' notes and note folders. It sets the clipboard, share and delete buttons, and it may
        ''' disable Versions.
        ''' </summary>
        Private Sub CheckMultipleSelection(ouItemList As GartaNiaObjectList(Of OUItem))

            CheckMultipleSelection_DisableScript()

            If CurrentOUTreeExplorer IsNot Nothing Then

                ' Homogeneity is checked here with the False flag, unlike the documents method,
                ' which passes True.
                Dim typeIsHomogeneous As Boolean = IsSelectionHomogeneous(GetSelectedOUItems, False)

                Dim deleteAllowed As Boolean = typeIsHomogeneous
                If ouItemList Is Nothing OrElse ouItemList.Count = 0 Then deleteAllowed = False

                Dim notStandAloneNotes As Boolean = False
                Dim notOuDocument As Boolean = True
                Dim notStandAloneProjectBaseFolderNotes As Boolean = False

                If ouItemList IsNot Nothing Then
                    For Each listItem As OUItem In ouItemList
                        If listItem IsNot Nothing Then
                            ' Projects and inbox/outbox folders leave both flags unchanged. Notes
                            ' and note folders set notStandAloneProjectBaseFolderNotes, and any
                            ' other type clears notOuDocument. Example: a project plus a note
                            ' leaves notOuDocument True and sets the note flag.
                            Select Case listItem.Type
                                Case NodeType.Project
                                Case NodeType.InboxOutboxFolder
                                Case Else
                                    If (listItem.Type = NodeType.Note Or listItem.Type = NodeType.NoteFolder) Then
                                        notStandAloneProjectBaseFolderNotes = True
                                    Else
                                        notOuDocument = False
                                    End If
                            End Select

                            ' Any item that is neither an inbox/outbox folder nor a note sets
                            ' notStandAloneNotes, and that flag later disables Versions. A project
                            ' or a note folder is enough to set it.
                            If Not (listItem.Type = NodeType.InboxOutboxFolder Or listItem.Type = NodeType.Note) Then
                                notStandAloneNotes = True
                            End If
                        End If
                    Next
                End If


                ' The clipboard button is shown only when no item fell into the other-type case
                ' and the selection is homogeneous.
                SendNumberToClipboardButtonItem.Visible = If(notOuDocument = False,
                                                        False,
                                                        typeIsHomogeneous)

                SetEnabledControlsWithChildren(ShareButtonItem, typeIsHomogeneous, False, True, True)

                If deleteAllowed Then
                    For Each item As OUItem In ouItemList

                        Dim canManageDocument As Boolean = True

                        ' Once any note or note folder is present, every item (not only the notes)
                        ' uses the lock, shortcut and parent-file check. Otherwise the item uses
                        ' CanDeleteOUItem with its cached permission.
                        If notStandAloneProjectBaseFolderNotes Then
                            canManageDocument = (item.LockedOrParentFileLocked = False AndAlso
                                    CheckShortCutManagePermissions(item) AndAlso
                                    Fundamentals.Model.FileStatus.Object_CanManageFile(MyApplication.Provider, item.ParentType, item.ParentId, True, Nothing))
                        Else
                            canManageDocument = CanDeleteOUItem(item, PermissionCashe.GetPermission(item))
                        End If

                        ' The first item that cannot be managed disables Delete for the whole
                        ' selection.
                        If Not canManageDocument Then
                            deleteAllowed = False
                            Exit For
                        End If
                    Next
                End If

                Me.DeleteButtonItem.Enabled = deleteAllowed

                ' Versions keeps the reset's enabled state only when the list is non-empty and
                ' contains nothing but inbox/outbox folders and notes.
                If notStandAloneNotes OrElse ouItemList Is Nothing OrElse ouItemList.Count = 0 Then
                    Me.VersionsButtonItem.Enabled = False
                End If

            End If
        End Sub

        ''' <summary>
        ''' Every multiple-selection handler calls this first to set the baseline: creation and
        ''' action bars disabled, share and PDF groups disabled, Refresh and Versions enabled. The
        ''' callers enable buttons from this state, and CheckMultipleSelection may later disable
        ''' Versions again.
        ''' </summary>
        Private Sub CheckMultipleSelection_DisableScript()

            ' The creation bar and the sub-buttons of its new-item entries are disabled together,
            ' so nothing can be created while several items are selected.
            SetEnabledControlsWithChildren(OrganizationCreateBar, False, True, True, True)
            ShowSubButtonsOfOrganizationNewItems(False)

            SetEnabledControlsWithChildren(OrganizationActionRibbonBar, False, True, True, True)

            ' Refresh is re-enabled after its bar was disabled, so it always stays available.
            RefreshButtonItem.Enabled = True

            ShowDocumentRelatedSharedButtonItems(False)

            PropertiesButtonItem.Enabled = False

            ' Versions starts enabled, and each caller lowers it when its own conditions fail.
            VersionsButtonItem.Enabled = True
            VersionsFormButtonItem.Enabled = False
            UploadNewVersionButtonItem.Enabled = False

            CheckOutButtonItem.Enabled = False
            CheckInButtonItem.Enabled = False

            SetEnabledControlsWithChildren(ShareButtonItem, False, False, True, True)

            SetEnabledControlsWithChildren(PdfButtonItem, False, False, True, True)

            TakeOfflineButtonItem.Enabled = False
            SynchronizeGroupButtonItem.Enabled = False

            SetEnabledControlsWithChildren(ShareButtonItem, False, False, True, True)

            ShowVersionButtonItem.Enabled = False
            ' Temporary mimic the toolbar selection based on the main Ribbon Tab
            Dim ribbonTab As RibbonTabEnumItem = GetRibbonTabEnumItemByMainRibbonSelectedTab()
            ' The pseudo hot keys are rewritten for the current tab so they follow the
            ' just-disabled ShowVersionButtonItem.
            If CType(ribbonTab, Int64) = 0 Then
                HotKeysManager.RewritePseudoHotKeysForGartaNiaRibbonButton(ShowVersionButtonItem, HotKey.HotKeyAction.None)
            ElseIf ribbonTab = RibbonTabEnumItem.MediaTabItem Then
                HotKeysManager.RewritePseudoHotKeysForGartaNiaRibbonButton(Media_ShowButton, HotKey.HotKeyAction.None)
            End If

            ' Save-to-URL is hidden rather than disabled, and no handler in these routines shows
            ' it again.
            SaveToURLButtonItem.Visible = False

            ' turn off additional buttons
            ExternalPublishButtonItem.Enabled = False
            RequestSigningButtonItem.Enabled = False
            ' Delete stays disabled until a caller's per-item checks pass.
            DeleteButtonItem.Enabled = False

        End Sub

#End Region
    End Class

End Namespace
