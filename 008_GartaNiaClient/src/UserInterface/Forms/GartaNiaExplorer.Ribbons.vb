' Sets the visibility and enabled state of the explorer ribbon's "create" buttons for whichever
' tree node is selected: an OU, an OU folder, a form folder, a file folder or a file. Each check
' reads the node's per-id permission set (OuPermission, FileFolderPermission, FilePermission and
' so on) and node flags such as locked parent file, general archive and a non-zero PAC reference
' id, then writes the buttons directly. An address book reset puts that ribbon back to a mostly
' disabled baseline. An EnabledChanged handler keeps each dropdown parent button enabled exactly
' when at least one of its sub items is enabled, using the SmEnabledChanged field as a re-entry
' guard.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Helpers
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes

Imports GartaNia.Client.My.Resources
Imports GartaNia.Client.Forms.Base
Imports GartaNia.Client.Common
Imports GartaNia.Client.BackgroundTasks
Imports GartaNia.Client.ActionModel
Imports GartaNia.Client.DialogModels
Imports GartaNia.Client.UserInterface.Forms
Imports GartaNia.Client.GartaNiaNodeTags

Imports FolderTypes = GartaNia.Fundamentals.Model.FileFolder.FolderTypes
Imports DevComponents.DotNetBar
Imports GartaNia.Client.UserInterface.BaseClasses

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits FormBase
    Implements System.Windows.Forms.IMessageFilter
    Implements IHiddableForm
    Implements IHotKeysDefinable

#Region " Functions "

#Region " Ribbon "

    ''' <summary>
    ''' Works out the create buttons for an OU node. A root OU (Parent = 0) can only get a child OU;
    ''' folder, file and shortcut creation are hidden and disabled there.
    ''' </summary>
    Private Sub CheckCreateRibbonForSelectedOu(ByVal nodeOu As GartaNia.Fundamentals.Model.Nodes.OU)
        ' A Parent id of 0 marks the top of the OU tree.
        Dim isOuRoot As Boolean = nodeOu.Parent = 0
        Dim ouId As Integer = nodeOu.Id

        Dim ouCreateOu As GartaNiaRibbonButton = OUCreateButtonItem
        ouCreateOu.Visible = True
        ouCreateOu.Enabled = OuPermission(ouId).HasPermission([Function].OU_Create)

        Dim ouCreateOuFolder As GartaNiaRibbonButton = FolderOUCreateButton
        ' Visible and Enabled both test isOuRoot, so on a root OU these buttons are hidden and
        ' cannot stay enabled from an earlier selection.
        ouCreateOuFolder.Visible = Not isOuRoot
        ouCreateOuFolder.Enabled = Not isOuRoot AndAlso OuPermission(ouId).HasPermission([Function].OUFolder_Create)

        Dim fileCreateFile As GartaNiaRibbonButton = FileCreateButtonItem
        fileCreateFile.Visible = Not isOuRoot
        fileCreateFile.Enabled = Not isOuRoot AndAlso OuPermission(ouId).HasPermission([Function].File_CreateInOU)

        Dim linkFileCreate As GartaNiaRibbonButton = FileShortCutCreateButton
        linkFileCreate.Visible = Not isOuRoot
        linkFileCreate.Enabled = Not isOuRoot AndAlso OuPermission(ouId).HasPermission([Function].OU_File_Create_From_Existing)

        ' NewItemsButton is only switched on here, following OU creation. When creation is not
        ' permitted its previous state is left unchanged.
        If OUCreateButtonItem.Enabled Then
            NewItemsButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' An OU folder shows all three create buttons. Each one is enabled by its own function in the
    ''' folder's permission set, and there is no root exception as there is for OUs.
    ''' </summary>
    Private Sub CheckCreateRibbonForSelectedOuFolder(ByVal nodeOuFolder As GartaNia.Fundamentals.Model.Nodes.OUFolder)
        Dim ouFolderId As Integer = nodeOuFolder.Id

        Dim ouFolderCreateOuFolder As GartaNiaRibbonButton = FolderOUCreateButton
        ouFolderCreateOuFolder.Visible = True
        ouFolderCreateOuFolder.Enabled = OuFolderPermission(ouFolderId).HasPermission([Function].OUFolder_Create)

        Dim ouFolderCreateFile As GartaNiaRibbonButton = FileCreateButtonItem
        ouFolderCreateFile.Visible = True
        ' File creation in an OU folder checks the same File_CreateInOU function that an OU uses.
        ouFolderCreateFile.Enabled = OuFolderPermission(ouFolderId).HasPermission([Function].File_CreateInOU)

        Dim linkFileCreate As GartaNiaRibbonButton = FileShortCutCreateButton
        linkFileCreate.Visible = True
        linkFileCreate.Enabled = OuFolderPermission(ouFolderId).HasPermission([Function].OU_File_Create_From_Existing)
    End Sub

    ''' <summary>
    ''' A form folder allows new sub form folders and workflow forms. The document sub items of
    ''' NewDocumentButton are hidden.
    ''' </summary>
    Private Sub CheckCreateRibbonForSelectedFormFolder(ByVal nodeFormFolder As FormFolder)
        Dim formFolderId As Integer = nodeFormFolder.Id

        ' A locked parent file blocks new form folders whatever the permission says.
        NewFormFolderButtonItem.Enabled = (Not nodeFormFolder.ParentFileIsLocked) AndAlso FormFolderPermission(formFolderId).HasPermission([Function].OU_File_FormFolder_Create)
        Dim AllowSigning As Boolean = FormFolderPermission(formFolderId).HasPermission([Function].OU_Allow_Formfolder_Sign)
        ' The workflow form button and its children follow the form-folder signing permission, not
        ' the create permission.
        SetEnabledControlsWithChildren(NewWorkflowFormButtonItem, AllowSigning, True, True, True)
        ShowSubItemsOfNewDocument(False)
        NewWorkflowFormButtonItem.Visible = True
        NewFormFolderButtonItem.Visible = True

    End Sub

    ''' <summary>
    ''' Builds the create ribbon for a folder inside a file. Visibility depends on the folder type,
    ''' and enabled state on lock, general-archive, PAC reference and permission checks. Only the
    ''' plain Folder type shows the document sub items and offers file and shortcut creation.
    ''' </summary>
    Private Sub CheckCreateRibbonForSelectedFileFolder(ByVal nodeFileFolder As Nodes.FileFolder)
        Dim fileFolderId As Integer = nodeFileFolder.Id

        ' Only the plain Folder type shows the individual new-document sub items. Media, Email and
        ' Agenda folders hide them.
        If nodeFileFolder.FolderType = FolderTypes.Folder Then
            ShowSubItemsOfNewDocument(True)
        Else
            ShowSubItemsOfNewDocument(False)
        End If

        ' Folder turns on every create button and hides the type-specific ones. Each other type
        ' only turns on its own buttons and leaves the rest as they were.
        Select Case nodeFileFolder.FolderType
            Case FolderTypes.Folder
                FileCreateButtonItem.Visible = True
                FileShortCutCreateButton.Visible = True

                FolderFileButtonItem.Visible = True
                NewMediaFolderButtonItem.Visible = True
                NewFormFolderButtonItem.Visible = True
                NewEmailFolderButtonItem.Visible = True
                NewAgendaFolderButtonItem.Visible = True

                ' Email upload, agenda items and workflow forms make no sense in a plain folder,
                ' so they are hidden even if a previous selection showed them.
                UploadEmailButton.Visible = False
                CreateAgendaItemButton.Visible = False
                NewWorkflowFormButtonItem.Visible = False

            ' Media, Email and Agenda only set buttons visible. They never hide anything, so a
            ' Folder-only button left visible by an earlier selection stays visible here.
            Case FolderTypes.Media
                NewMediaFolderButtonItem.Visible = True

            Case FolderTypes.Email
                NewEmailFolderButtonItem.Visible = True
                UploadEmailButton.Visible = True

            Case FolderTypes.Agenda
                CreateAgendaItemButton.Visible = True
        End Select

        ' A shortcut is allowed only outside the general archive, with the create-from-existing
        ' permission, and when the folder has no PAC reference (id 0).
        Dim FileFolderAllowShortCut As Boolean = (Not nodeFileFolder.IsParentFileGeneralArchive AndAlso FileFolderPermission(fileFolderId).HasPermission([Function].OU_File_Create_From_Existing) AndAlso nodeFileFolder.PACReferenceId = 0)
        ' Shortcut creation is enabled only in plain folders of an unlocked file, even when
        ' FileFolderAllowShortCut is true.
        FileShortCutCreateButton.Enabled = (Not nodeFileFolder.ParentFileIsLocked) AndAlso FileFolderAllowShortCut AndAlso nodeFileFolder.FolderType = FolderTypes.Folder

        ' Creating a file here needs the move-from-other-folder permission rather than a create
        ' permission. It also needs an unlocked, non-archive parent, the plain Folder type and no
        ' PAC reference.
        FileCreateButtonItem.Enabled = (Not nodeFileFolder.ParentFileIsLocked) AndAlso (Not nodeFileFolder.IsParentFileGeneralArchive) AndAlso nodeFileFolder.FolderType = FolderTypes.Folder _
                AndAlso FileFolderPermission(fileFolderId).HasPermission([Function].OU_File_File_Move_From_OtherFolder) AndAlso nodeFileFolder.PACReferenceId = 0

        ' A new agenda folder is never offered from inside a file folder; the file-level check
        ' handles agenda folders.
        NewAgendaFolderButtonItem.Enabled = False

        ' Agenda folders cannot hold subfolders of any kind.
        If nodeFileFolder.FolderType = FolderTypes.Agenda Then
            FolderFileButtonItem.Enabled = False
            NewEmailFolderButtonItem.Enabled = False
            NewMediaFolderButtonItem.Enabled = False
            NewFormFolderButtonItem.Enabled = False

        ElseIf Not nodeFileFolder.ParentFileIsLocked Then
            ' Reached only when the parent file is unlocked. In a locked, non-agenda folder these
            ' four buttons keep whatever state they had before. Email subfolders are allowed under
            ' Folder or Email, media subfolders under Media or Folder, and form folders only under
            ' Folder.
            FolderFileButtonItem.Enabled = (nodeFileFolder.FolderType = FolderTypes.Folder) AndAlso FileFolderPermission(fileFolderId).HasPermission([Function].OU_File_Folder_Create) AndAlso nodeFileFolder.PACReferenceId = 0
            NewEmailFolderButtonItem.Enabled = ((nodeFileFolder.FolderType = FolderTypes.Folder) OrElse (nodeFileFolder.FolderType = FolderTypes.Email)) AndAlso FileFolderPermission(fileFolderId).HasPermission([Function].OU_File_Folder_Create) AndAlso nodeFileFolder.PACReferenceId = 0
            NewMediaFolderButtonItem.Enabled = ((nodeFileFolder.FolderType = FolderTypes.Media) OrElse (nodeFileFolder.FolderType = FolderTypes.Folder)) AndAlso FileFolderPermission(fileFolderId).HasPermission([Function].OU_File_Folder_Create) AndAlso nodeFileFolder.PACReferenceId = 0
            NewFormFolderButtonItem.Enabled = (nodeFileFolder.FolderType = FolderTypes.Folder) AndAlso FileFolderPermission(fileFolderId).HasPermission([Function].OU_File_FormFolder_Create) AndAlso nodeFileFolder.PACReferenceId = 0
        End If

        ' Document creation needs an unlocked parent file, the document-create permission and no
        ' PAC reference.
        Dim canAddNewDocumentOrShortcut As Boolean = (Not nodeFileFolder.ParentFileIsLocked) AndAlso FileFolderPermission(fileFolderId).HasPermission([Function].OU_File_Document_Create) AndAlso nodeFileFolder.PACReferenceId = 0
        ' Administrators never get document creation here. With documentShortcutEnabled false,
        ' each branch below disables NewDocumentButton even when the user holds the permission.
        Dim documentShortcutEnabled As Boolean = Not (MyApplication.Provider).IsAdmin And canAddNewDocumentOrShortcut

        ' The four branches handle the folder types in turn. Each is entered only if documents or
        ' shortcuts are possible at all; otherwise the final Else disables the new-document
        ' button.
        If (nodeFileFolder.FolderType = FolderTypes.Folder AndAlso (canAddNewDocumentOrShortcut Or FileFolderAllowShortCut)) Then
            ' Full document creation needs the publish-or-draft check as well. Example: a
            ' non-admin user with document-create but no publish/draft permission in an unlocked
            ' plain folder falls to the Else branch. There NewDocumentButton and
            ' DocumentFromTemplateButton are enabled, and upload, letter merge, linked document
            ' and registration are disabled.
            If documentShortcutEnabled AndAlso DocumentAction.HasNewDocumentPermissionForPublishOrDraft(FileFolderPermission(fileFolderId)) Then
                SetEnabledControlsWithChildren(NewDocumentButton, True, True, True, True)
                If AllowCreatingDocumentRegistrations() Then
                    SetEnabledControlsWithChildren(DocumentRegistrationButtonItem, True, False, True, True)
                Else
                    SetEnabledControlsWithChildren(DocumentRegistrationButtonItem, False, False, True, True)
                End If
            Else
                ' In this fallback only plain new documents and template documents can still be
                ' enabled.
                SetEnabledControlsWithChildren(NewDocumentButton, documentShortcutEnabled, False, True, True)
                SetEnabledControlsWithChildren(DocumentFromTemplateButton, documentShortcutEnabled, False, True, True)
                SetEnabledControlsWithChildren(UploadDocumentButton, False, False, True, True)
                SetEnabledControlsWithChildren(CreateLetterMergeDocumentButton, False, False, True, True)
                SetEnabledControlsWithChildren(LinkedDocumentButtonItem, False, False, True, True)
                SetEnabledControlsWithChildren(DocumentRegistrationButtonItem, False, False, True, True)
            End If
            SetEnabledControlsWithChildren(DocumentShortCutButton, FileFolderAllowShortCut AndAlso Not nodeFileFolder.ParentFileIsLocked, False, True, True)
            SetEnabledControlsWithChildren(UploadEmailButton, False, False, True, True)
            SetEnabledControlsWithChildren(CreateAgendaItemButton, False, False, True, True)

        ElseIf nodeFileFolder.FolderType = FolderTypes.Media AndAlso (canAddNewDocumentOrShortcut Or FileFolderAllowShortCut) Then
            ' Media folders allow new documents only; template, upload, merge, linked and
            ' registration buttons are always disabled.
            If documentShortcutEnabled AndAlso DocumentAction.HasNewDocumentPermissionForPublishOrDraft(FileFolderPermission(fileFolderId)) Then
                SetEnabledControlsWithChildren(NewDocumentButton, True, True, True, True)
            Else
                SetEnabledControlsWithChildren(NewDocumentButton, documentShortcutEnabled, False, True, True)
            End If
            SetEnabledControlsWithChildren(DocumentFromTemplateButton, False, False, True, True)
            SetEnabledControlsWithChildren(UploadDocumentButton, False, False, True, True)
            SetEnabledControlsWithChildren(CreateLetterMergeDocumentButton, False, False, True, True)
            SetEnabledControlsWithChildren(DocumentShortCutButton, FileFolderAllowShortCut, False, True, True)
            SetEnabledControlsWithChildren(LinkedDocumentButtonItem, False, False, True, True)
            SetEnabledControlsWithChildren(DocumentRegistrationButtonItem, False, False, True, True)
            SetEnabledControlsWithChildren(UploadEmailButton, False, False, True, True)
            SetEnabledControlsWithChildren(CreateAgendaItemButton, False, False, True, True)
            ' Whatever FileFolderAllowShortCut gave the call above, this line leaves the shortcut
            ' button disabled in media folders.
            DocumentShortCutButton.Enabled = False

        ElseIf nodeFileFolder.FolderType = FolderTypes.Email AndAlso (canAddNewDocumentOrShortcut Or FileFolderAllowShortCut) Then
            ' Email folders add email upload to new documents, under the same publish-or-draft
            ' check.
            If documentShortcutEnabled AndAlso DocumentAction.HasNewDocumentPermissionForPublishOrDraft(FileFolderPermission(fileFolderId)) Then
                SetEnabledControlsWithChildren(NewDocumentButton, True, True, True, True)
                SetEnabledControlsWithChildren(UploadEmailButton, True, True, True, True)
            Else
                SetEnabledControlsWithChildren(NewDocumentButton, documentShortcutEnabled, False, True, True)
                SetEnabledControlsWithChildren(UploadEmailButton, False, False, True, True)
            End If
            SetEnabledControlsWithChildren(DocumentFromTemplateButton, False, False, True, True)
            SetEnabledControlsWithChildren(UploadDocumentButton, False, False, True, True)
            SetEnabledControlsWithChildren(CreateLetterMergeDocumentButton, False, False, True, True)
            SetEnabledControlsWithChildren(DocumentShortCutButton, FileFolderAllowShortCut, False, True, True)
            SetEnabledControlsWithChildren(LinkedDocumentButtonItem, False, False, True, True)
            SetEnabledControlsWithChildren(DocumentRegistrationButtonItem, False, False, True, True)
            SetEnabledControlsWithChildren(CreateAgendaItemButton, False, False, True, True)
            DocumentShortCutButton.Enabled = False

        ElseIf nodeFileFolder.FolderType = FolderTypes.Agenda AndAlso (canAddNewDocumentOrShortcut Or FileFolderAllowShortCut) Then
            ' Agenda folders add agenda item creation to new documents, under the same
            ' publish-or-draft check. Shortcuts are always disabled here.
            If documentShortcutEnabled AndAlso DocumentAction.HasNewDocumentPermissionForPublishOrDraft(FileFolderPermission(fileFolderId)) Then
                SetEnabledControlsWithChildren(NewDocumentButton, True, True, True, True)
                SetEnabledControlsWithChildren(CreateAgendaItemButton, True, True, True, True)
            Else
                SetEnabledControlsWithChildren(CreateAgendaItemButton, False, False, True, True)
                SetEnabledControlsWithChildren(NewDocumentButton, documentShortcutEnabled, False, True, True)
            End If
            SetEnabledControlsWithChildren(UploadEmailButton, False, False, True, True)
            SetEnabledControlsWithChildren(DocumentFromTemplateButton, False, False, True, True)
            SetEnabledControlsWithChildren(UploadDocumentButton, False, False, True, True)
            SetEnabledControlsWithChildren(CreateLetterMergeDocumentButton, False, False, True, True)
            SetEnabledControlsWithChildren(DocumentShortCutButton, False, False, True, True)
            SetEnabledControlsWithChildren(LinkedDocumentButtonItem, False, False, True, True)
            SetEnabledControlsWithChildren(DocumentRegistrationButtonItem, False, False, True, True)
            DocumentShortCutButton.Enabled = False
        Else
            ' Reached when the folder allows neither documents nor shortcuts.
            IsNewDocumentButtonEnabled = False
        End If
    End Sub

    ''' <summary>
    ''' Shows or hides every sub item of NewDocumentButton together.
    ''' </summary>
    Private Sub ShowSubItemsOfNewDocument(ByVal visible As Boolean)
        ' DirectCast throws InvalidCastException if NewDocumentButton is not a DevComponents
        ' ButtonItem.
        For Each item As BaseItem In DirectCast(NewDocumentButton, ButtonItem).SubItems
            item.Visible = visible
        Next
    End Sub

    ''' <summary>
    ''' Builds the create ribbon for a file node. It shows all folder and file create buttons, then
    ''' enables them from the file's permission set, lock state and PAC reference.
    ''' </summary>
    Private Sub CheckCreateRibbonForSelectedFile(ByVal nodeFile As GartaNia.Fundamentals.Model.File)
        ' While automatic discarding is under definition the ribbon is not touched at all, so
        ' buttons keep the state left by the previous selection.
        If nodeFile.AutomaticDiscardingState = DiscardingState.UnderDefinition Then
            Exit Sub
        End If

        FileCreateButtonItem.Visible = True
        FileShortCutCreateButton.Visible = True

        FolderFileButtonItem.Visible = True
        NewMediaFolderButtonItem.Visible = True
        NewFormFolderButtonItem.Visible = True
        NewEmailFolderButtonItem.Visible = True
        NewAgendaFolderButtonItem.Visible = True

        Dim fileId As Integer = nodeFile.Id
        ' Any non-zero PAC reference id marks the file as a PAC file, which blocks creation below.
        Dim isPacFile As Boolean = nodeFile.PACReferenceId <> 0
        ' Shortcuts need a non-archive, non-PAC file and the create-from-existing permission.
        Dim allowShortCut As Boolean = (Not nodeFile.IsGeneralArchive) AndAlso (FilePermission(fileId).HasPermission([Function].OU_File_Create_From_Existing)) AndAlso Not isPacFile

        FileShortCutCreateButton.Enabled = allowShortCut AndAlso Not nodeFile.Locked
        ' As for file folders, creating a file inside a file checks the move-from-other-folder
        ' permission.
        FileCreateButtonItem.Enabled = (Not nodeFile.Locked) AndAlso (Not nodeFile.IsGeneralArchive) AndAlso FilePermission(fileId).HasPermission([Function].OU_File_File_Move_From_OtherFolder) AndAlso Not isPacFile

        ' Locked or PAC files stop here. The folder buttons below keep their previous enabled
        ' state, and only the new-document button is disabled.
        If nodeFile.Locked OrElse isPacFile Then
            IsNewDocumentButtonEnabled = False
            Exit Sub
        End If

        ' Media and email subfolders share the ordinary folder-create permission. Form folders
        ' have their own.
        FolderFileButtonItem.Enabled = FilePermission(fileId).HasPermission([Function].OU_File_Folder_Create)
        NewMediaFolderButtonItem.Enabled = FilePermission(fileId).HasPermission([Function].OU_File_Folder_Create)
        NewFormFolderButtonItem.Enabled = FilePermission(fileId).HasPermission([Function].OU_File_FormFolder_Create)
        NewEmailFolderButtonItem.Enabled = FilePermission(fileId).HasPermission([Function].OU_File_Folder_Create)

        ' An agenda folder needs the Agenda license module and the folder-create permission, and
        ' the file may not already have one, so a file holds at most one agenda folder.
        NewAgendaFolderButtonItem.Enabled = My.Application.License.HasModule(License.LicenseType.Agenda) AndAlso Not nodeFile.HasAgendaFolder AndAlso FilePermission(fileId).HasPermission([Function].OU_File_Folder_Create)

        Dim canAddNewDocumentOrShortcut As Boolean = (Not nodeFile.Locked) AndAlso FilePermission(fileId).HasPermission([Function].OU_File_Document_Create) AndAlso Not isPacFile
        ' Unlike the folder case, the general archive also blocks document creation here, along
        ' with admins, locks and a missing document-create permission.
        Dim documentShortcutEnabled As Boolean = (Not nodeFile.Locked) AndAlso Not ((MyApplication.Provider).IsAdmin) AndAlso Not nodeFile.IsGeneralArchive AndAlso canAddNewDocumentOrShortcut

        ' Three outcomes: full document creation, shortcut-only, or nothing.
        If documentShortcutEnabled Then

            ' With the publish-or-draft permission the whole new-document menu is enabled, and
            ' registration follows AllowCreatingDocumentRegistrations. Without it only plain and
            ' template documents stay enabled.
            If DocumentAction.HasNewDocumentPermissionForPublishOrDraft(FilePermission(fileId)) AndAlso Not isPacFile Then
                SetEnabledControlsWithChildren(NewDocumentButton, True, True, True, True)
                If AllowCreatingDocumentRegistrations() Then
                    SetEnabledControlsWithChildren(DocumentRegistrationButtonItem, True, False, True, True)
                Else
                    SetEnabledControlsWithChildren(DocumentRegistrationButtonItem, False, False, True, True)
                End If
            Else
                ' Here the button is enabled directly because documentShortcutEnabled is already
                ' known to be true.
                SetEnabledControlsWithChildren(NewDocumentButton, True, False, True, True)
                SetEnabledControlsWithChildren(DocumentFromTemplateButton, True, False, True, True)
                SetEnabledControlsWithChildren(CreateLetterMergeDocumentButton, False, False, True, True)
                SetEnabledControlsWithChildren(UploadDocumentButton, False, False, True, True)
                SetEnabledControlsWithChildren(LinkedDocumentButtonItem, False, False, True, True)
                SetEnabledControlsWithChildren(DocumentRegistrationButtonItem, False, False, True, True)
            End If

            ' The shortcut sub item follows allowShortCut separately, so a file can offer
            ' documents but not shortcuts (for example in the general archive, where allowShortCut
            ' is false).
            SetEnabledControlsWithChildren(DocumentShortCutButton, allowShortCut, False, True, True)

            ' Files show the document sub items, then hide the email, agenda-item and workflow
            ' buttons. Those buttons belong to typed folders and may still be visible from an
            ' earlier selection.
            ShowSubItemsOfNewDocument(True)

            UploadEmailButton.Visible = False
            CreateAgendaItemButton.Visible = False
            NewWorkflowFormButtonItem.Visible = False

            SetEnabledControlsWithChildren(UploadEmailButton, False, False, True, True)
            SetEnabledControlsWithChildren(CreateAgendaItemButton, False, False, True, True)
            SetEnabledControlsWithChildren(NewWorkflowFormButtonItem, False, False, True, True)

        ElseIf allowShortCut AndAlso Not nodeFile.Locked Then
            ' Shortcut-only path: for example an admin on an unlocked, non-archive file with
            ' create-from-existing permission gets only the shortcut button.
            DocumentShortCutButton.Enabled = True
            IsNewDocumentButtonEnabled = True
        Else
            ' Neither documents nor shortcuts are allowed.
            IsNewDocumentButtonEnabled = False
        End If
    End Sub

    ''' <summary>
    ''' Puts the address book ribbon into its baseline state: advanced search hidden, the create,
    ''' action and send bars shown, and almost every command disabled until a selection enables it.
    ''' </summary>
    Private Sub ResetAddressBookRibbon()
        ABAdvancedSearchRibbonBar.Visible = False
        ABCreatePersonButtonItem.Enabled = False
        ABCreateCompanyButtonItem.Enabled = False
        ABCreatePersonToCompanyButtonItem.Enabled = False
        ABCreateGroupButtonItem.Enabled = False
        ABCreateWebUserButtonItem.Enabled = False
        ABDeleteUserButtonItem.Enabled = False
        ABCreateAttachCompanyButtonItem.Enabled = False
        ABCreateDetachButtonItem.Enabled = False
        AB_NewLetterMailingListButtonItem.Enabled = False

        ' The company-from-CVR button is hidden entirely when the license lacks its add-on module.
        ' With the module it stays visible but disabled.
        If MyApplication.License.HasModule(License.LicenseType.XRead_ESIB_Addon) Then
            ABCreateCompanyFromCVRButtonItem.Enabled = False
        Else
            ABCreateCompanyFromCVRButtonItem.Visible = False
            ABCreateCompanyFromCVRButtonItem.Enabled = False
        End If

        ABPropertiesButtonItem.Enabled = False
        ABDeleteButtonItem.Enabled = False
        ABAttachGroupButtonItem.Enabled = False
        ABDetachGroupButtonItem.Enabled = False
        ABEnableDisableContactButtonItem.Enabled = False
        ABHideUserButtonItem.Enabled = False
        ABSetPropertiesForMLContactsButtonItem.Enabled = False
        ABUserOpenVCardButtonItem.Enabled = False
        ' Managing responsible persons depends only on the general permission, not on a selection,
        ' so it is set here rather than disabled.
        ABUserManageResponsibleRibbonButton.Enabled = GeneralPermission.HasPermission([Function].OU_AddressBook_ManageResponsible)
        ABMoveButtonItem.Enabled = False
        OpenVCardButtonItem.Enabled = False
        CompanyMergeButtonItem.Enabled = False
        ABPrimaryPersonButtonItem.Enabled = False
        AttachPersonButtonItem.Enabled = False
        ABShowRelatedProjectsButtonItem.Enabled = False
        ABShowRelatedDocumentsButtonItem.Enabled = False
        ABContactViewsButtonItem.Enabled = False
        ABCompanyViewsButtonItem.Enabled = False
        ABAddUserToGroupButtonItem.Enabled = False
        ABSendButtonItem.Enabled = False
        SetEnabledControlsWithChildren(AB_SendShortcutButtonItem, False, False, True, True)

        'Make the create, action and send ribbon bars of the address book visible
        ABCreateRibbonBar.Visible = True
        ' Making these bars visible here means a reset also undoes any earlier hiding of them.
        ABActionRibbonBar.Visible = True
        ABSendRibbonBar.Visible = True

        ABAddressBookPermissionsButtonItem.Enabled = False

    End Sub

    ''' <summary>
    ''' Keeps a dropdown parent in step with its children: when a listed sub item's Enabled changes,
    ''' its parent ButtonItem is enabled if any sibling is enabled and disabled if none is.
    ''' </summary>
    Private Sub ButtonItem_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _
        SendByEmailButtonItem.EnabledChanged, CopyToClipBoardButtonItem.EnabledChanged, _
        SaveToFileButtonItem.EnabledChanged, FolderFileButtonItem.EnabledChanged, FileCreateButtonItem.EnabledChanged, _
        NewMediaFolderButtonItem.EnabledChanged, NewFormFolderButtonItem.EnabledChanged, NewEmailFolderButtonItem.EnabledChanged, NewAgendaFolderButtonItem.EnabledChanged, _
        UploadDocumentButton.EnabledChanged, UploadEmailButton.EnabledChanged, _
        SendDocumentToEmailButtonItem.EnabledChanged, SendDocumentToFileButtonItem.EnabledChanged, SendDocumentToClipboardButtonItem.EnabledChanged, SendDocumentToContactButtonItem.EnabledChanged, _
        SendDocumentToPDFEmailButtonItem.EnabledChanged, SendDocumentToPDFFileButtonItem.EnabledChanged, SendDocumentToPDFClipboardButtonItem.EnabledChanged, SendDocumentToPDFContactButtonItem.EnabledChanged, _
        SendDocumentUsingTemplateButtonItem.EnabledChanged, SendToDigitalMailButtonItem.EnabledChanged, _
        FileShortCutCreateButton.EnabledChanged, DocumentShortCutButton.EnabledChanged, DocumentFromTemplateButton.EnabledChanged, DocumentRegistrationButtonItem.EnabledChanged, LinkedDocumentButtonItem.EnabledChanged, SendToOneDriveButtonItem.EnabledChanged

        ' Only DevComponents ButtonItem senders are handled; other senders are ignored.
        If Not sender Is Nothing AndAlso TypeOf sender Is ButtonItem Then

            ' SmEnabledChanged acts as a semaphore. Setting tItem.Enabled below can raise
            ' EnabledChanged again, for example when the parent is itself one of the handled
            ' buttons. Such nested calls find the state not Unknown and return at once instead of
            ' recursing.
            If SmEnabledChanged = SemaforeEnabledChanged.Unknown Then
                Try
                    SmEnabledChanged = SemaforeEnabledChanged.SetParentByChildren
                    Dim item As ButtonItem = TryCast(sender, ButtonItem)
                    If item Is Nothing Then
                        Exit Sub
                    End If

                    ' Items not inside a ButtonItem dropdown have no parent to update.
                    If item.Parent Is Nothing OrElse Not TypeOf item.Parent Is ButtonItem Then
                        Exit Sub
                    End If

                    Dim tItem As ButtonItem = TryCast(item.Parent, ButtonItem)
                    If tItem Is Nothing Then
                        Exit Sub
                    End If

                    ' Scans the parent's sub items for the first enabled one. Example: if
                    ' UploadDocumentButton becomes disabled while DocumentFromTemplateButton is
                    ' enabled, the parent stays enabled. If every sub item is disabled, the parent
                    ' becomes disabled, and a parent with no sub items also ends disabled.
                    Dim enabledItem = False
                    For Each tchildItem As BaseItem In tItem.SubItems
                        If tchildItem.Enabled Then
                            enabledItem = True
                            Exit For
                        End If
                    Next

                    ' Written unconditionally, so the parent also gets re-enabled when one child
                    ' becomes enabled again.
                    tItem.Enabled = enabledItem

                Finally
                    ' The Finally block releases the guard even on the early Exit Sub paths and on
                    ' exceptions, so later changes are still handled.
                    SmEnabledChanged = SemaforeEnabledChanged.Unknown
                End Try
            End If

        End If
    End Sub
#End Region

#End Region

End Class
End Namespace
