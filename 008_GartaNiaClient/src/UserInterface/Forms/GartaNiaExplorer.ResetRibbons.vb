' Sets which ribbon tabs and buttons of the explorer form are visible, checked or enabled, based
' on the tree node or item selected and on the current user's permissions. The reset helpers
' (ResetRibbon, DisableAllButtons, the first steps of CheckCreateRibbon) switch groups of items
' off. The Check* methods for each node or item type then show the recycle bin, media or
' organisation tab and set the log, delete and properties buttons from permissions fetched through
' CommonFunctions. CanViewPropertiesOfItem and CanViewLogOfItem map an item's type to the matching
' permission lookup. All methods write to the same ribbon controls, so whichever runs last decides
' a control's final state.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint
Imports System.IO
Imports Microsoft.Win32
Imports System.ServiceProcess
Imports System.Collections.Generic
Imports GartaNia.Client.ClientObjects
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Forms.Reports
Imports GartaNia.Client.UserInterface.Forms.Dialogs
Imports DevComponents.DotNetBar
Imports GartaNia.Client.UserInterface.Forms.Editors
Imports FunctionsEnum = GartaNia.Fundamentals.Enums.Function
Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits FormBase
    Implements IMessageFilter, IHiddableForm, IHotKeysDefinable


#Region "Reset rubbons stuff"
    <Obsolete("Delete it in 2.7 version. This method is obsolete. Please use instead this method RibbonPanel_SetAllChildRibbonBarsShortcutsEnabled. Here set ShortcutsEnabled for child ribbonbars", False)> _
    Private Sub ResetAllRibbons(ByVal excludeRibbonPanel As RibbonPanel)

        ' Runs nothing when excludeRibbonPanel is Nothing. Otherwise it calls
        ' SetEnabledControlsWithChildren with False, True, True for every listed panel except the
        ' one passed in. The comparison parses as (x Is panel) = False, meaning "x is not this
        ' panel".
        If Not excludeRibbonPanel Is Nothing AndAlso excludeRibbonPanel Is OrganizationRibbonPanel = False Then
            SetEnabledControlsWithChildren(OrganizationRibbonPanel, False, True, True)
        End If

        If Not excludeRibbonPanel Is Nothing AndAlso excludeRibbonPanel Is AddressRibbonPanel = False Then
            SetEnabledControlsWithChildren(AddressRibbonPanel, False, True, True)
        End If

        If Not excludeRibbonPanel Is Nothing AndAlso excludeRibbonPanel Is SearchRibbonPanel = False Then
            SetEnabledControlsWithChildren(SearchRibbonPanel, False, True, True)
        End If

        If Not excludeRibbonPanel Is Nothing AndAlso excludeRibbonPanel Is TaxonomiRibbonPanel = False Then
            SetEnabledControlsWithChildren(TaxonomiRibbonPanel, False, True, True)
        End If

        If Not excludeRibbonPanel Is Nothing AndAlso excludeRibbonPanel Is EPRibbonPanel = False Then
            SetEnabledControlsWithChildren(EPRibbonPanel, False, True, True)
        End If

        If Not excludeRibbonPanel Is Nothing AndAlso excludeRibbonPanel Is MailListRibbonPanel = False Then
            SetEnabledControlsWithChildren(MailListRibbonPanel, False, True, True)
        End If


        If Not excludeRibbonPanel Is Nothing AndAlso excludeRibbonPanel Is TaskRibbonPanel = False Then
            SetEnabledControlsWithChildren(TaskRibbonPanel, False, True, True)
        End If

        If Not excludeRibbonPanel Is Nothing AndAlso excludeRibbonPanel Is MediaRibbonPanel = False Then
            SetEnabledControlsWithChildren(MediaRibbonPanel, False, True, True)
        End If

        If Not excludeRibbonPanel Is Nothing AndAlso excludeRibbonPanel Is RecycleBinRibbonPanel = False Then
            SetEnabledControlsWithChildren(RecycleBinRibbonPanel, False, True, True)
        End If
    End Sub

    ''' <summary>
    ''' Starts from a blank state: the create bar and its sub-buttons, document sharing buttons,
    ''' properties, delete, offline, restore and signing items are all switched off. Only the
    ''' recycle bin empty button is recomputed from permissions.
    ''' </summary>
    Private Sub ResetRibbon(ByVal node As DevComponents.AdvTree.Node)
        'This method is called when
        'a) newly tree selection is empty - CmdCreate Ribbon, Document shortcut buttons, 
        'file shortcut buttons, email shortcut buttons (excluded the Journal folder), form shortcut button, property button, delete button

        SetEnabledControlsWithChildren(OrganizationCreateBar, False, True, True, True)
        ShowSubButtonsOfOrganizationNewItems(False)
        ShowDocumentRelatedSharedButtonItems(False)
        PropertiesButtonItem.Enabled = False
        DeleteButtonItem.Enabled = False
        TakeOfflineButtonItem.Enabled = False
        SynchronizeGroupButtonItem.Enabled = False
        RestoreButtonItem.Enabled = False
        RestoreNewButtonItem.Enabled = False
        DeletePermanentlyButtonItem.Enabled = False
        ' Enabled when the user holds either the general or the personal empty-recycle-bin
        ' permission. Neither depends on the selected node.
        EmptyRecycleBinButtonItem.Enabled = CommonFunctions.GeneralPermission.HasPermission(FunctionsEnum.EmptyRecycleBin) OrElse CommonFunctions.GeneralPermission.HasPermission(FunctionsEnum.EmptyPersoanalRecyclebin)

        ' node.Tag must be a NodeBase; any other non-null tag makes the CType throw
        ' InvalidCastException. Node types not listed in the Select leave the current tab
        ' unchanged.
        If node IsNot Nothing AndAlso node.Tag IsNot Nothing Then
            Dim selectedNodeType As Global.GartaNia.Fundamentals.Enums.NodeType = CType(node.Tag, Global.GartaNia.Fundamentals.Model.Nodes.NodeBase).NodeType
            Select Case selectedNodeType

                Case Fundamentals.Enums.NodeType.FileFolder 'remained in Organization tab
                    ActivateOrgTab()
                Case Fundamentals.Enums.NodeType.Organizer, Fundamentals.Enums.NodeType.OU, Fundamentals.Enums.NodeType.OUFolder, Fundamentals.Enums.NodeType.File, _
                Fundamentals.Enums.NodeType.FileFolder, Fundamentals.Enums.NodeType.FormFolder, Fundamentals.Enums.NodeType.MailBox, _
                    Fundamentals.Enums.NodeType.Favorite 'redirect to Organizaion tab
                    ActivateOrgTab()
            End Select
        End If

        If ExternalPublishButtonItem.Visible = True Then
            ExternalPublishButtonItem.Enabled = False
        End If
        RequestSigningButtonItem.Enabled = False

    End Sub


    ''' <summary>
    ''' Moves the ribbon to the recycle bin tab by showing and checking it and unchecking the
    ''' organisation tab. The item argument is not read.
    ''' </summary>
    Private Sub CheckArchiveFolderOUItem(ByVal ouItem As OU.OUItem)
        RecycleBinRibbonTabItem.Visible = True
        RecycleBinRibbonTabItem.Checked = True
        OrganisationTab.Checked = False
    End Sub

    ''' <summary>
    ''' Prepares the ribbon for an item in a favourites folder: offline, sync, folder creation,
    ''' signing and log are switched off, and the media and recycle bin tabs are hidden.
    ''' </summary>
    Private Sub CheckFavouriteFolderOUItem(ByVal ouItem As OU.OUItem)
        TakeOfflineButtonItem.Enabled = False
        SynchronizeGroupButtonItem.Enabled = False
        NewMediaFolderButtonItem.Enabled = False
        NewAgendaFolderButtonItem.Enabled = False
        If MediaTabItem IsNot Nothing Then
            MediaTabItem.Visible = False
        End If
        RecycleBinRibbonTabItem.Visible = False
        RequestSigningButtonItem.Enabled = False
        ViewLogButtonItem.Enabled = False
        DeleteButtonItem.Enabled = True
        ' For a Favorite item CanViewPropertiesOfItem returns True without a permission lookup.
        ' Other types go through their per-type permission.
        Dim canViewProperties As Boolean = CanViewPropertiesOfItem(ouItem)
        SetPropertiesButtonEnabled(PropertiesButtonItem, canViewProperties)
        ' This final assignment overrides the True set above, so delete ends up enabled only when
        ' the item's creator id equals the logged-in user's id.
        DeleteButtonItem.Enabled = ouItem.CreatedById = Common.MyApplication.Provider.UserId
    End Sub


    ''' <summary>
    ''' MediaTabItem is dereferenced here without the null check used by the other methods, so it
    ''' must already exist when this is called.
    ''' </summary>
    Private Sub DisableAllButtons()
        TakeOfflineButtonItem.Enabled = False
        SynchronizeGroupButtonItem.Enabled = False
        NewMediaFolderButtonItem.Enabled = False
        NewAgendaFolderButtonItem.Enabled = False
        MediaTabItem.Visible = False
        RecycleBinRibbonTabItem.Visible = False
        RequestSigningButtonItem.Enabled = False
        ViewLogButtonItem.Enabled = False
        ShowDocumentRelatedSharedButtonItems(False)
        DeleteButtonItem.Enabled = False
        PropertiesButtonItem.Enabled = False
    End Sub

    ''' <summary>
    ''' A single flag drives every document sharing button. Two of them also need an extra
    ''' condition. For example, show=True while several items are selected in the explorer leaves
    ''' the digital-mail button hidden. The OneDrive button appears only when the license includes
    ''' the cloud module.
    ''' </summary>
    Private Sub ShowDocumentRelatedSharedButtonItems(ByVal show As Boolean)
        SendDocumentToFileButtonItem.Visible = show
        SendDocumentToContactButtonItem.Visible = show
        SendDocumentUsingTemplateButtonItem.Visible = show
        SendDocumentToClipboardButtonItem.Visible = show
        SendDocumentToEmailButtonItem.Visible = show
        PrintButtonItem.Visible = show
        ExternalPublishButtonItem.Visible = show
        SendToDigitalMailButtonItem.Visible = show AndAlso Not ExporerMultipleSelectionExist
        SendToOneDriveButtonItem.Visible = show AndAlso My.Application.License.HasModule(Fundamentals.Model.License.LicenseType.CloudEnabledGartaNia)
    End Sub

    ''' <summary>
    ''' Switches off version, properties, delete, share and signing for e-mail groups and
    ''' conversations.
    ''' </summary>
    Private Sub CheckEmailGroupAndEmailConversationButtons()
        VersionsButtonItem.Enabled = False
        ShowVersionButtonItem.Enabled = False
        ' Clears the pseudo hotkey only on the button that belongs to the active tab. With no
        ' defined tab it clears ShowVersionButtonItem, and on the media tab it clears
        ' Media_ShowButton. Any other tab keeps its hotkeys.
        Select Case GetRibbonTabEnumItemByMainRibbonSelectedTab()
            Case RibbonTabEnumItem.NotDefined
                HotKeysManager.RewritePseudoHotKeysForGartaNiaRibbonButton(ShowVersionButtonItem, Fundamentals.Model.HotKeys.HotKey.HotKeyAction.None)
            Case RibbonTabEnumItem.MediaTabItem
                HotKeysManager.RewritePseudoHotKeysForGartaNiaRibbonButton(Media_ShowButton, Fundamentals.Model.HotKeys.HotKey.HotKeyAction.None)
        End Select
        PropertiesButtonItem.Enabled = False
        DeleteButtonItem.Enabled = False
        SetEnabledControlsWithChildren(ShareButtonItem, False, False, False, True)
        RequestSigningButtonItem.Enabled = False
    End Sub

    ''' <summary>
    ''' A caller that already holds the item's permission can pass it in to skip the lookup. It is
    ''' then used as given, so it must be the permission for this item's type, or for the parent
    ''' form folder in the case of a workflow form. Types not handled below return False, and ouItem
    ''' must not be Nothing.
    ''' </summary>
    Function CanViewPropertiesOfItem(ByVal ouItem As OU.OUItem, Optional ByVal permission As Permission = Nothing) As Boolean
        Dim canViewProperties As Boolean = False
        Select Case ouItem.Type
            Case Fundamentals.Enums.NodeType.OU
                If permission Is Nothing Then
                    permission = CommonFunctions.OuPermission(ouItem.Id)
                End If
                canViewProperties = permission.HasPermission(FunctionsEnum.ShowPropertiesOUAdministrationMode)
            Case Fundamentals.Enums.NodeType.OUFolder
                If permission Is Nothing Then
                    permission = CommonFunctions.OuFolderPermission(ouItem.Id)
                End If
                canViewProperties = permission.HasPermission(FunctionsEnum.ShowPropertiesOUFolderAdministrationMode)
            Case Fundamentals.Enums.NodeType.Document, Fundamentals.Enums.NodeType.Email
                ' A deleted document or e-mail never shows properties, and no permission is
                ' fetched for it.
                If ouItem.Deleted = True Then
                    canViewProperties = False
                Else
                    If permission Is Nothing Then
                        permission = CommonFunctions.DocumentPermission(ouItem.Id)
                    End If
                    canViewProperties = permission.HasPermission(FunctionsEnum.ShowPropertiesDocumentAdministrationMode)
                End If
            Case Fundamentals.Enums.NodeType.File, Fundamentals.Enums.NodeType.MailConversation
                If permission Is Nothing Then
                    permission = CommonFunctions.FilePermission(ouItem.Id)
                End If
                If permission.HasPermission(FunctionsEnum.ShowPropertiesShowPreviewFileAdministrationMode) Then
                    canViewProperties = True
                Else
                    canViewProperties = False
                End If

            Case Fundamentals.Enums.NodeType.FileFolder
                If permission Is Nothing Then
                    permission = CommonFunctions.FileFolderPermission(ouItem.Id)
                End If
                canViewProperties = permission.HasPermission(FunctionsEnum.ShowPropertiesFileFolderAdministrationMode)
            Case Fundamentals.Enums.NodeType.FormFolder
                If permission Is Nothing Then
                    permission = CommonFunctions.FormFolderPermission(ouItem.Id)
                End If
                canViewProperties = permission.HasPermission(FunctionsEnum.ShowPropertiesWorkflowFormFolderAdministrationMode)
            Case Fundamentals.Enums.NodeType.WorkflowForm
                If permission Is Nothing Then
                    ' A workflow form has no permission of its own here, so the permission of its
                    ' parent form folder, looked up by ParentId, decides.
                    permission = CommonFunctions.FormFolderPermission(ouItem.ParentId)
                End If
                canViewProperties = permission.HasPermission(FunctionsEnum.ShowPropertiesOfWorkflowFormAdministrationMode)
            Case Fundamentals.Enums.NodeType.Favorite
                canViewProperties = True
        End Select

        Return canViewProperties
    End Function

    ''' <summary>
    ''' Returns False for a null item. Returns True at once when the user may see the change log of
    ''' every item. Otherwise it checks the item's own log permission.
    ''' </summary>
    Function CanViewLogOfItem(ByVal ouItem As OU.OUItem) As Boolean
        If ouItem Is Nothing Then
            Return False
        End If
        If CommonFunctions.GeneralPermission.HasPermission(FunctionsEnum.ShowLogChangesofAllItems) Then
            Return True
        End If

        Dim permission As Permission = Nothing

        Select Case ouItem.Type
            Case Fundamentals.Enums.NodeType.OU
                permission = CommonFunctions.OuPermission(ouItem.Id)
            Case Fundamentals.Enums.NodeType.OUFolder
                permission = CommonFunctions.OuFolderPermission(ouItem.Id)
            ' A deleted document or e-mail leaves permission as Nothing. So does any type not
            ' listed. Both cases make the final expression False.
            Case Fundamentals.Enums.NodeType.Document, Fundamentals.Enums.NodeType.Email
                If ouItem.Deleted = False Then
                    permission = CommonFunctions.DocumentPermission(ouItem.Id)
                End If
            Case Fundamentals.Enums.NodeType.File, Fundamentals.Enums.NodeType.MailConversation
                permission = CommonFunctions.FilePermission(ouItem.Id)
            Case Fundamentals.Enums.NodeType.FileFolder
                permission = CommonFunctions.FileFolderPermission(ouItem.Id)
            Case Fundamentals.Enums.NodeType.FormFolder
                permission = CommonFunctions.FormFolderPermission(ouItem.Id)
            Case Fundamentals.Enums.NodeType.WorkflowForm
                permission = CommonFunctions.FormFolderPermission(ouItem.ParentId)
        End Select

        Return permission IsNot Nothing AndAlso permission.HasPermission(FunctionsEnum.UserCanViewLogChangesofItem)
    End Function

    ''' <summary>
    ''' Same tab switch as CheckArchiveFolderOUItem, plus the media tab is hidden. The node
    ''' arguments are not read.
    ''' </summary>
    Private Sub CheckArchiveFolderNode(ByVal node As DevComponents.AdvTree.Node, ByVal nodeBase As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
        RecycleBinRibbonTabItem.Visible = True
        RecycleBinRibbonTabItem.Checked = True
        OrganisationTab.Checked = False
        If MediaTabItem IsNot Nothing Then
            MediaTabItem.Visible = False
        End If
    End Sub

    Private Sub CheckVirtualNode(ByVal node As DevComponents.AdvTree.Node, ByVal nodeBase As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
        SetEnabledControlsWithChildren(OrganizationCreateBar, False, True, True, True)

        MediaTabItem.Visible = False
        ' AndAlso/OrElse short-circuit. An OrganizerItem node skips the cast, but any other node
        ' must be a VirtualNode or CType throws. Recycle bin and organizer nodes show and select
        ' the recycle bin tab; every other virtual node hides it and returns to the organisation
        ' tab.
        If nodeBase IsNot Nothing AndAlso (nodeBase.NodeType = Fundamentals.Enums.NodeType.OrganizerItem OrElse CType(nodeBase, Fundamentals.Model.Nodes.VirtualNode).VirtualNodeType = Fundamentals.Enums.VirtualNodeType.RecycleBin) Then
            RecycleBinRibbonTabItem.Visible = True
            RecycleBinRibbonTabItem.Checked = True
            OrganisationTab.Checked = False
        Else
            RecycleBinRibbonTabItem.Visible = False
            ActivateOrgTab()
        End If

    End Sub

    ''' <summary>
    ''' False when no tree explorer is current, so a missing explorer never blocks deletion.
    ''' </summary>
    Private ReadOnly Property IsSelectionBlockDelete() As Boolean
        Get
            If (CurrentOUTreeExplorer IsNot Nothing) AndAlso CurrentOUTreeExplorer.IsSelectionBlockDelete Then
                Return True
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Acts only when the organisation tab is not already checked. In that case it switches to that
    ''' tab and hides the recycle bin and media tabs.
    ''' </summary>
    Private Sub CheckOUNode(ByVal node As DevComponents.AdvTree.Node, ByVal nodeBase As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
        If OrganisationTab.Checked = False Then
            ActivateOrgTab()
            RecycleBinRibbonTabItem.Visible = False
            If MediaTabItem IsNot Nothing Then
                MediaTabItem.Visible = False
            End If
        End If

    End Sub

    Private Sub CheckOUFolderNode(ByVal node As DevComponents.AdvTree.Node, ByVal nodeBase As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
        ' nodeBase must be an OUFolder or the cast throws. The folder's permission is fetched even
        ' when the tree lacks focus.
        Dim ouFolder As Fundamentals.Model.Nodes.OUFolder = CType(nodeBase, Fundamentals.Model.Nodes.OUFolder)
        Dim permission As Permission = CommonFunctions.OuFolderPermission(ouFolder.Id)
        ' Buttons are changed only while the OU tree has keyboard focus. Otherwise the log button
        ' keeps the state set earlier. The log is allowed by the item's own permission or by the
        ' global log permission.
        If OUTree.Focused Then
            NewMediaFolderButtonItem.Enabled = False
            NewAgendaFolderButtonItem.Enabled = False
            If MediaTabItem IsNot Nothing Then
                MediaTabItem.Visible = False
            End If
            ViewLogButtonItem.Enabled = permission.HasPermission(FunctionsEnum.UserCanViewLogChangesofItem) OrElse CommonFunctions.GeneralPermission.HasPermission(FunctionsEnum.ShowLogChangesofAllItems)
        End If
        If OrganisationTab.Checked = False Then
            ActivateOrgTab()
            If MediaTabItem IsNot Nothing Then
                MediaTabItem.Visible = False
            End If
            RecycleBinRibbonTabItem.Visible = False
        End If
        ' Hides the media tab whatever the focus or tab state is.
        If MediaTabItem IsNot Nothing Then
            MediaTabItem.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' folderType is ByRef and is assigned only when nodeBase is a FileFolder. Otherwise the
    ''' caller's value is kept and still decides the media branch below. In that case fileFolderId
    ''' stays 0, and the permission lookup is made for id 0.
    ''' </summary>
    Private Sub CheckFileFolderNode(ByVal node As DevComponents.AdvTree.Node, ByVal nodeBase As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase, ByRef folderType As Global.GartaNia.Fundamentals.Model.FileFolder.FolderTypes)
        Dim onlineFile As Boolean
        Dim canMove As Boolean
        Dim offline As Boolean


        Dim fileFolderId As Integer
        Dim fileId As Integer

        If TypeOf nodeBase Is Global.GartaNia.Fundamentals.Model.Nodes.FileFolder Then
            Dim fileFolder As Global.GartaNia.Fundamentals.Model.Nodes.FileFolder = CType(nodeBase, Fundamentals.Model.Nodes.FileFolder)
            fileId = fileFolder.FileID

            fileFolderId = fileFolder.Id
            folderType = fileFolder.FolderType
            If fileFolder.ParentFileIsLocked = False Then
                canMove = CommonFunctions.FileFolderPermission(fileFolderId).HasPermission(FunctionsEnum.UserCanMoveItem)
            Else
                canMove = False
            End If
            onlineFile = Not fileFolder.ParentFileIsLocked
            offline = fileFolder.OfflineState
        End If
        Dim permission As Permission = CommonFunctions.FileFolderPermission(fileFolderId)
        RecycleBinRibbonTabItem.Visible = False
        If folderType = Fundamentals.Model.FileFolder.FolderTypes.MediaFolder Then
            ' Both slideshow buttons are enabled only when a media explorer exists and reports the
            ' action as available.
            Media_FullScreenSlideShowButton.Enabled = MediaExplorer IsNot Nothing AndAlso MediaExplorer.IsFullScreenSlideShowAvailable()
            Media_StartSlideShowButton.Enabled = MediaExplorer IsNot Nothing AndAlso MediaExplorer.IsStartStopSlideShowAvailable
            ' Shows the media tab only if it is hidden and the start page is absent or its
            ' recently-used document view is not active. The ribbon is repainted so the new tab
            ' appears. MediaTabItem is read here without a null check.
            If (StartUpPage Is Nothing OrElse StartUpPage.MostRecentlyUsedDocument.IsActive = False) AndAlso MediaTabItem.Visible = False Then

                MediaTabItem.Visible = True
                MainRibbon.Refresh()
            End If
        Else
            If MediaTabItem IsNot Nothing Then
                MediaTabItem.Visible = False
            End If
            ' A non-media folder returns the ribbon to the organisation tab with the media tab
            ' hidden.
            ActivateOrgTab()
        End If
        If OUTree.Focused Then
            ViewLogButtonItem.Enabled = permission.HasPermission(FunctionsEnum.UserCanViewLogChangesofItem) OrElse CommonFunctions.GeneralPermission.HasPermission(FunctionsEnum.ShowLogChangesofAllItems)
        End If
        SetEnabledControlsWithChildren(NewWorkflowFormButtonItem, False, False, True, True)
    End Sub

    Private Sub CheckFileNode(ByVal node As DevComponents.AdvTree.Node, ByVal nodeBase As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
        ' Reads node.Tag rather than the nodeBase argument. The tag must be a File, or the cast
        ' throws.
        Dim file As Fundamentals.Model.Nodes.File = CType(node.Tag, Fundamentals.Model.Nodes.File)
        Dim permission As Permission = CommonFunctions.FilePermission(file.Id)
        If OUTree.Focused Then
            ' A file removed by automatic discarding never offers the log, even to users with the
            ' log permissions.
            If file.AutomaticDiscardingState = Fundamentals.Enums.DiscardingState.Removed Then
                ViewLogButtonItem.Enabled = False
            Else
                ViewLogButtonItem.Enabled = permission.HasPermission(FunctionsEnum.UserCanViewLogChangesofItem) OrElse CommonFunctions.GeneralPermission.HasPermission(FunctionsEnum.ShowLogChangesofAllItems)
            End If
        End If
        ActivateOrgTab()
        RecycleBinRibbonTabItem.Visible = False
        MediaTabItem.Visible = False
    End Sub

    ''' <summary>
    ''' Refreshes the workflow forms first, then switches off creation of file, e-mail, media and
    ''' agenda folders and the offline and sync buttons, which do not apply to a form folder.
    ''' node.Tag must be a FormFolder.
    ''' </summary>
    Private Sub CheckFormFolderNode(ByVal node As DevComponents.AdvTree.Node, ByVal nodeBase As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
        RefreshWorkFlowForms()
        Dim fileId As Integer = CType(node.Tag, Fundamentals.Model.Nodes.FormFolder).Id

        Dim permission As Permission = CommonFunctions.FormFolderPermission(fileId)
        FolderFileButtonItem.Enabled = False
        NewEmailFolderButtonItem.Enabled = False
        NewMediaFolderButtonItem.Enabled = False
        NewAgendaFolderButtonItem.Enabled = False
        RecycleBinRibbonTabItem.Visible = False
        TakeOfflineButtonItem.Enabled = False
        SynchronizeGroupButtonItem.Enabled = False
        If OrganisationTab.Checked = False Then
            ActivateOrgTab()
        End If
        If MediaTabItem IsNot Nothing Then
            MediaTabItem.Visible = False
        End If
    End Sub

    Private Sub CheckFavouriteNode(ByVal node As DevComponents.AdvTree.Node, ByVal nodeBase As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)

    End Sub

    ''' <summary>
    ''' Hides and unchecks the recycle bin tab and hides the media tab. The layout panel is then
    ''' repainted so the tab changes show at once.
    ''' </summary>
    Private Sub ResetNode()
        RecycleBinRibbonTabItem.Visible = False
        RecycleBinRibbonTabItem.Checked = False
        If MediaTabItem IsNot Nothing Then
            MediaTabItem.Visible = False
        End If
        TopTableLayoutPanel.Refresh()
    End Sub

    Private Sub CheckCreateRibbon()
        'Implement buttons: new Document/file/folderEmail/email/addressbook(Contact/Address list)) in Create ribbon panel within Organization ribbonTab
        SetEnabledControlsWithChildren(OrganizationCreateBar, False, True, True, True)
        ShowSubButtonsOfOrganizationNewItems(False)
        ' Type-specific re-enabling happens only for a selected tree node while neither the search
        ' list nor the journal panel is active. Otherwise every create button stays off from the
        ' reset above. A MailConversation node is cast to File, so it must be a File-derived node
        ' or the cast throws.
        If OUTree.SelectedNode IsNot Nothing AndAlso IsSearchListActive = False AndAlso Me.IsJournalPanelActive = False Then
            Dim selectedNodeBase As Fundamentals.Model.Nodes.NodeBase = TryCast(OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase)
            If selectedNodeBase IsNot Nothing Then
                If selectedNodeBase.NodeType = Fundamentals.Enums.NodeType.File Then
                    CheckCreateRibbonForSelectedFile(CType(selectedNodeBase, Fundamentals.Model.Nodes.File))
                ElseIf selectedNodeBase.NodeType = Fundamentals.Enums.NodeType.MailConversation Then
                    CheckCreateRibbonForSelectedFile(CType(selectedNodeBase, Fundamentals.Model.Nodes.File))
                ElseIf selectedNodeBase.NodeType = Fundamentals.Enums.NodeType.FileFolder Then
                    CheckCreateRibbonForSelectedFileFolder(CType(selectedNodeBase, Fundamentals.Model.Nodes.FileFolder))
                ElseIf selectedNodeBase.NodeType = Fundamentals.Enums.NodeType.FormFolder Then
                    CheckCreateRibbonForSelectedFormFolder(CType(selectedNodeBase, Fundamentals.Model.Nodes.FormFolder))
                ElseIf selectedNodeBase.NodeType = Fundamentals.Enums.NodeType.OU Then
                    CheckCreateRibbonForSelectedOu(CType(selectedNodeBase, Fundamentals.Model.Nodes.OU))
                ElseIf selectedNodeBase.NodeType = Fundamentals.Enums.NodeType.OUFolder Then
                    CheckCreateRibbonForSelectedOuFolder(CType(selectedNodeBase, Fundamentals.Model.Nodes.OUFolder))
                End If
            End If
        End If
        ' In VB, And binds tighter than Or. So the expression reads: shortcut, template or upload
        ' enabled, or any of the e-mail upload, agenda or workflow form buttons both enabled and
        ' visible. Or/And do not short-circuit, so every term is evaluated. For example, if only
        ' UploadEmailButton is enabled but hidden, NewDocumentButton stays disabled;
        ' IsNewDocumentButtonEnabled must also be True.
        NewDocumentButton.Enabled = IsNewDocumentButtonEnabled AndAlso (DocumentShortCutButton.Enabled Or DocumentFromTemplateButton.Enabled Or UploadDocumentButton.Enabled Or UploadEmailButton.Enabled And UploadEmailButton.Visible Or CreateAgendaItemButton.Enabled And CreateAgendaItemButton.Visible Or NewWorkflowFormButtonItem.Enabled And NewWorkflowFormButtonItem.Visible)
    End Sub

    ''' <summary>
    ''' Hide all buttons in Create ribbon panel within Organization ribbonTab
    ''' </summary>
    ''' <param name="visible"></param>
    ''' <remarks></remarks>
    Private Sub ShowSubButtonsOfOrganizationNewItems(ByVal visible As Boolean)
        ' Applies the flag to every sub-item of NewItemsButton, so passing True shows them all and
        ' False hides them all.
        For Each button As DevComponents.DotNetBar.BaseItem In NewItemsButton.SubItems
            button.Visible = visible
        Next
    End Sub

#End Region

#Region "Restore Quick Access Toolbar"
    ''' <summary>
    ''' Hides every sub-item of the PDF button, then shows the compose item. If that item is among
    ''' the sub-items, setting it after the loop keeps it visible.
    ''' </summary>
    Private Sub ShowOnlyComposePDF()
        For Each button As DevComponents.DotNetBar.BaseItem In PdfButtonItem.SubItems
            button.Visible = False
        Next
        ComposePdfButtonItem.Visible = True
    End Sub

#End Region


End Class
End Namespace
