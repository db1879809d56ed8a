' Recomputes which ribbon buttons of the explorer form are visible and enabled, and how they are
' labelled, each time the selection changes. The caller passes the raising control as sender, plus
' the selected list item and the selected tree node, either of which may be Nothing. When no item
' is passed, it is taken from the start-up page's most-recently-used lists or from the visible
' search results. A single selection and a multiple selection then go through separate button
' checks, which join at the multipleSelectionProcessDone label. After that come the tree-node
' checks, a permission-based override of the signing button, and finally layout, label and
' media-tab updates; the two GoTo labels decide which of these blocks run.
Imports DevComponents.UI.Theming
Imports GartaNia.Client.UserInterface

Imports DevComponents.AdvTree
Imports DevComponents.Editors
Imports DevComponents.Primitives
Imports GartaNia.Client.ClientObjects
Imports System.Xml
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.SuperGrid
Imports LanguageFile.Language
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.SortableCollections
Imports GartaNia.Fundamentals.Model.ExtendedCollections
Imports GartaNia.Commons.Xml
Imports GartaNia.Commons
Imports GartaNia.Client.Common
Imports GartaNia.Client.CoreClasses
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Client.CommonFunctions
Imports GartaNia.WebService.Client
Imports GartaNia.WebService.Client.OrderedData
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.StartUp
Imports GartaNia.Client.AppContext
Imports GartaNia.Client.UserInterface.OU
Imports DailyMailEnums
Imports GartaNia.Cache
Imports System.Linq.Expressions
Imports SigningEnums

Namespace UserInterface.Forms

Partial Public Class GartaNiaExplorer
    Inherits FormBase

#Region "Properties"

#End Region


#Region "Methods"

#Region "Ribbon buttons check"

''' <summary>
''' sender decides which explorer's suppression flag and selection state apply. OUitem and node may
''' be Nothing and are filled from other sources where possible. realSelectionChange only controls
''' whether the permission form is refreshed at the end.
''' </summary>
Friend Sub CheckRibbonButtons(sender As Object, OUitem As OUItem, node As Node, Optional realSelectionChange As Boolean = False)

        ' Id, parentId, type, title and itemNodeBase are filled from the list item on the
        ' single-item path. The node branch fills them only while Id is still 0, so a list
        ' selection wins over the tree node. At the end they are passed to RefreshPermisionForm.
        Dim Id As Integer
        Dim parentId As Integer
        Dim type As NodeType
        Dim title As String
        Dim itemNodeBase As NodeBase
        ' Set when an active most-recently-used list supplied the selection. It is passed to the
        ' permission form refresh.
        Dim mostRecentlyUsedSelectionActive As Boolean

        ' Starts as the current tree explorer and is replaced when sender is an OUTreeExplorer.
        Dim ouTreeExplorer As OUTreeExplorer = CurrentOUTreeExplorer

        Try
            Dim m As MediaExplorer = MediaExplorer
            Dim de As DailyMailExplorer = DailyMailExplorer
            ' Only gates the permission form refresh at the end; the button updates run either
            ' way.
            Dim supressSelectionChange As Boolean = False
            Dim ep_startUpPage As StartUpPage = StartUpPage
            Dim currentEplorer As BaseClasses.ExplorerBase = CurrentExplorer
            ' Stays Undefined unless sender is an active MostRecentlyUsed list. DocumentTracking
            ' and UserMenu force the explorer buttons off at the disable check.
            Dim selectedMostRecentlyUsedId As MostRecentlyUsedId = MostRecentlyUsedId.Undefined

            ' Called from a thread that does not own the ribbon controls, the method stops before
            ' any control is changed, because Windows Forms controls must only be changed on their
            ' own thread.
            If UserMenuOrgItemContainer.InvokeRequired Then
                Exit Sub
            End If

            ' These are reset on every call before the other early exits. Later branches may hide or
            ' disable them again.
            VersionsFormButtonItem.Enabled = True
            PortalLinkButtonItem.Visible = True

            ' The TypeOf checks do not exclude each other. A sender that matches several types
            ' passes through each matching branch, and the ExplorerBase branch runs last, so its
            ' suppression value wins.
            If sender IsNot Nothing Then
                If TypeOf sender Is OUTreeExplorer Then
                    ouTreeExplorer = CType(sender, OUTreeExplorer)
                    supressSelectionChange = ouTreeExplorer.SuppressSelectionChange
                End If

                If TypeOf sender Is MediaExplorer Then
                    supressSelectionChange = CType(sender, MediaExplorer).SuppressSelectionChange
                End If

                If TypeOf sender Is DailyMailExplorer Then
                    supressSelectionChange = CType(sender, DailyMailExplorer).SuppressSelectionChange
                End If

                If TypeOf sender Is StartUpPage Then
                    ep_startUpPage = CType(sender, StartUpPage)
                End If

                If TypeOf sender Is ExplorerBase Then
                    currentEplorer = CType(sender, ExplorerBase)
                    supressSelectionChange = currentEplorer.SuppressSelectionChange
                End If
            End If

            ' The preview update sits before the suspension checks, so the preview follows a
            ' selected document even while ribbon checks are suspended or ignored.
            If OUitem IsNot Nothing Then
                If OUitem.Type = NodeType.Document OrElse OUitem.Type = NodeType.MyInboxDocument Then
                    CommonFunctions.UpdatePreviewForm(OUitem.Id)
                End If
            End If

            ' Either flag ends the call here, after the two buttons above have been reset and the
            ' preview updated, and before any other button is touched.
            If RibbonButtonChecksSuspended = True Then
                Exit Sub
            End If

            If IgnoreCheckRibbonButtons = True Then
                Exit Sub
            End If

            ' Snapshots taken before any change. The label text is compared at the end to decide
            ' on a relayout, and the version view is handed to the layout recalculation together
            ' with its later value.
            Dim currText As String = RequestSigningButtonItem.Text
            Dim showVersionButtonItemViewCurrent As ShowVersionButtonItemView = ShowVersionButtonItemViewGetCurrent()

            ' Runs after the snapshots and before every selection-based branch, so its settings
            ' form the starting state that the branches below adjust.
            SetButtonsBeforeCheckRibbon()

            ' The user-defined menu bar follows the first selected item, or no item when the list
            ' is Nothing or empty.
            Dim theSelectedOUItems As List(Of OUItem) = GetSelectedOUItems()

            If theSelectedOUItems IsNot Nothing AndAlso theSelectedOUItems.Count > 0 Then
                RefreshUserDefinedMenuOrgRibbonBar(theSelectedOUItems(0))
            Else
                RefreshUserDefinedMenuOrgRibbonBar(CType(Nothing, NodeBase))
            End If

            ' Fallback sources when no item was passed, in this order: most-recently-used
            ' documents, then most-recently-used files, then visible search results. Each later
            ' source overwrites an earlier one, so search results win when several have selected
            ' rows. An active list with no selected rows still marks the most-recently-used
            ' selection as active.
            If OUitem Is Nothing Then
                If ep_startUpPage IsNot Nothing Then
                    If ep_startUpPage.MostRecentlyUsedDocument.IsActive = True Then
                        mostRecentlyUsedSelectionActive = True

                        If ep_startUpPage.MostRecentlyUsedDocument.SelectedRowsCount > 0 Then
                            OUitem = ConvertStartUpDocumentToOUItem(-1)
                        End If
                    End If

                    If ep_startUpPage.MostRecentlyUsedFile.IsActive = True Then
                        mostRecentlyUsedSelectionActive = True

                        If ep_startUpPage.MostRecentlyUsedFile.SelectedRowsCount > 0 Then
                            OUitem = ConvertStartUpFileToOUItem(-1)
                        End If
                    End If
                End If

                If _ListSearchResults IsNot Nothing AndAlso _ListSearchResults.Visible Then
                    If _ListSearchResults.SelectedRowsCount > 0 Then
                        OUitem = _ListSearchResults.SelectedItem
                    End If
                End If
            End If

            ' Comes from the current explorer unless that explorer is a most-recently-used list.
            ' For a most-recently-used sender it is True only when the list is active and has at
            ' least one selected row.
            Dim cmpcIDExplorerSelectionExist As Boolean = False

            If currentEplorer IsNot Nothing AndAlso Not TypeOf currentEplorer Is MostRecentlyUsed Then
                cmpcIDExplorerSelectionExist = currentEplorer.ExplorerSelectionExist
            Else
                If sender IsNot Nothing AndAlso TypeOf sender Is MostRecentlyUsed Then
                    Dim mostRecentUsed As MostRecentlyUsed = TryCast(sender, MostRecentlyUsed)

                    If mostRecentUsed IsNot Nothing Then
                        If mostRecentUsed.IsActive Then
                            mostRecentlyUsedSelectionActive = True

                            selectedMostRecentlyUsedId = CType(sender, MostRecentlyUsed).MostRecentlyUsedId

                            If mostRecentUsed.SelectedRowsCount > 0 Then
                                cmpcIDExplorerSelectionExist = True
                            End If
                        End If
                    End If
                End If
            End If

            Dim _slectedDocumentShortCutsCount = 0

            ' True only when exactly one item is selected and it counts as one document shortcut.
            ' This lets such a shortcut take the single-item path even without an explorer
            ' selection.
            Dim selectedDocumentShortcutToExactVersionExist = False

            If ouTreeExplorer IsNot Nothing Then
                _slectedDocumentShortCutsCount = ouTreeExplorer.SelectedDocumentShortCutsCount(True)
                If ouTreeExplorer.SelectedItems.Count = 1 AndAlso _slectedDocumentShortCutsCount = 1 Then
                    selectedDocumentShortcutToExactVersionExist = True
                End If
            End If

            ' Explorer buttons are switched off when there is no explorer selection, when there is
            ' no start-up page and no single exact-version shortcut, or when the active list is
            ' document tracking or the user menu. For example, a DocumentTracking list with
            ' selected rows sets the selection flag to True but is still disabled by the third
            ' condition.
            If cmpcIDExplorerSelectionExist = False OrElse
               (ep_startUpPage Is Nothing AndAlso Not selectedDocumentShortcutToExactVersionExist) OrElse
               (selectedMostRecentlyUsedId = MostRecentlyUsedId.DocumentTracking Or selectedMostRecentlyUsedId = MostRecentlyUsedId.UserMenu) Then
                DisableExplorerRibbonButtons(False)
            End If

            ' Hides the signing button when neither form sending nor any signing type is allowed.
            ' Later branches can show it again for XML forms or for the create-and-send form.
            If Not SigningHelperFunctions.SignigFunctions.IsSendSigningFormEnabled AndAlso SigningHelperFunctions.SignigFunctions.GetAllowedSigningTypes.Count = 0 Then
                RequestSigningButtonItem.Visible = False
            End If
            ' Receives the sendok result of the single-item path and stays False on every other
            ' path. A False value lets the form-sending override further down run for that item.
            Dim metaDataFileForTopCompcIDIsCheckedOut As Boolean = False
            If OUitem IsNot Nothing Then
                ' Single-item path: an explorer selection without multiple selection, or one
                ' exact-version shortcut. It ends with a jump past the multiple-selection block.
                If (cmpcIDExplorerSelectionExist AndAlso Not ExporerMultipleSelectionExist) Or selectedDocumentShortcutToExactVersionExist Then
                    Me.OUItem = OUitem
                    ' The tag is cleared on each single-item check, so the sign-request job set by
                    ' the override below remains only when that override runs in this call.
                    RequestSigningButtonItem.Tag = Nothing

                    If OUitem IsNot Nothing Then
                        ' Stays True for documents and files and becomes False for every other
                        ' type, so the copy-number button is shown only for those. A file still
                        ' has its explorer buttons disabled first.
                        Dim displayOnlyLockSeparatorActions As Boolean = True

                        If OUitem.Type <> NodeType.Document AndAlso
                                    OUitem.Type <> NodeType.MyInboxDocument Then
                            ' Non-document types start from disabled explorer buttons and hidden
                            ' document sharing buttons. The type-specific check below can switch
                            ' individual buttons back on.
                            DisableExplorerRibbonButtons(True)
                            ShowDocumentRelatedSharedButtonItems(False)
                            If Not (OUitem.Type = NodeType.File OrElse OUitem.Type = NodeType.MyInboxFile) Then displayOnlyLockSeparatorActions = False
                        End If

                        SendNumberToClipboardButtonItem.Visible = displayOnlyLockSeparatorActions

                        Id = OUitem.Id
                        parentId = OUitem.ParentId
                        type = OUitem.Type
                        title = OUitem.Title
                        itemNodeBase = OUitem.ToNodeBase

                        ' Each node type has its own check. Case, management case, workflow step
                        ' and goal turn every button off. Types with no case here keep only the
                        ' generic handling around this block.
                        Select Case OUitem.Type
                            Case NodeType.OrganizationalUnit
                                CheckOUOUItem(OUitem)
                            Case NodeType.OrganizationalUnitFolder
                                CheckOUFolderOUItem(OUitem)
                            Case NodeType.FileFolder
                                CheckFileFolderOUItem(OUitem)
                            Case NodeType.File, NodeType.MyInboxFile
                                CheckFileOUItem(OUitem)
                            Case NodeType.Document, NodeType.MyInboxDocument
                                CheckDocumentOUItem(OUitem)
                            Case NodeType.FormFolder
                                CheckFormFolderOUItem(OUitem)
                            Case NodeType.FormTransaction
                                CheckFormDataOUItem(OUitem)
                            Case NodeType.ArchiveFolder
                                CheckArchiveFolderOUItem(OUitem)
                            Case NodeType.FavoriteFolder
                                CheckFavouriteFolderOUItem(OUitem)
                            Case NodeType.Case, NodeType.ManagementCase, NodeType.WorkflowStep, NodeType.Goal
                                DisableAllButtons()
                            Case NodeType.EmailGroup, NodeType.EmailConversation
                                CheckEmailGroupAndEmailConversationButtons()
                        End Select

                        ' AndAlso binds tighter than OrElse, so the letter-merge template
                        ' condition disables the button even when it is hidden. Otherwise a
                        ' visible button is disabled for non-documents, for versions below 1 such
                        ' as a 0.3 draft, and for linked documents.
                        If ExternalPublishButtonItem.Visible AndAlso
                                ((OUitem.Type <> NodeType.Document AndAlso
                                    OUitem.Type <> NodeType.MyInboxDocument) OrElse
                                (OUitem.MajorVersion < 1 OrElse OUitem.IsLinkedDocument)) OrElse
                                (OUitem.IsLetterMergeSource AndAlso OUitem.DocumentType = Fundamentals.Enums.DocumentType.TextMergeTemplate) Then

                            ExternalPublishButtonItem.Enabled = False
                        End If

                        ' Sending for signature needs all of these: a supported extension; a
                        ' published version with minor 0 (2.0 passes, 2.1 and 0.5 fail); no agenda
                        ' item; not checked out; no lock on the item or its parent file; no PAC
                        ' reference; not daily mail; not already in signing.
                        Dim sendok As Boolean = True
                        sendok = sendok AndAlso Fundamentals.Model.Document.IsSigningSupportedDocumentExtension(OUitem.Extension)
                        sendok = sendok AndAlso OUitem.MajorVersion > 0 AndAlso OUitem.MinorVersion = 0
                        sendok = sendok AndAlso Not OUitem.AgendaItemId > 0
                        sendok = sendok AndAlso OUitem.CheckedOutToId = 0 AndAlso Not OUitem.LockedOrParentFileLocked AndAlso OUitem.PACReferenceId = 0 AndAlso Not OUitem.IsDailyMail AndAlso Not OUitem.IsInProcessSigning

                        metaDataFileForTopCompcIDIsCheckedOut = sendok

                        Dim SigningTypes As GartaNiaObjectList(Of SigningType) = SigningHelperFunctions.SignigFunctions.GetAllowedSigningTypes()
                        ' With no signing types allowed, the button is hidden unless the item is
                        ' XML and form sending is enabled. The extension is lowercased, so ".XML"
                        ' also counts as XML.
                        If SigningTypes.Count = 0 AndAlso (OUitem.Extension.ToLower() <> ".xml" OrElse Not SigningHelperFunctions.SignigFunctions.IsSendSigningFormEnabled()) Then
                            RequestSigningButtonItem.Visible = False

                        Else
                            ' When the item fails the send checks, the button stays visible but
                            ' disabled.
                            If Not sendok Then
                                RequestSigningButtonItem.Enabled = False
                            Else
                                ' An XML item turns the button into a plain send-form button and
                                ' hides every signing sub-item.
                                If OUitem.Extension.ToLower = ".xml" Then
                                    If SigningHelperFunctions.SignigFunctions.IsSendSigningFormEnabled() Then
                                        RequestSigningButtonItem.Text = Label.GetLabel("@DocExplorerCheckRibbon_SendForm")
                                        RequestSigningButtonItem.ButtonDescription = Label.GetLabel("@General_CreateAndSendForm")
                                        RequestSigningButtonItem.Image = My.Resources.SendForm_32x32
                                        RequestSigningButtonItem.Stretch = True
                                        RequestSigningButtonItem.SplitButton = False
                                        RequestSigningButtonItem.ShowSubItems = False
                                        RequestSigningButtonItem.Visible = True
                                        RequestSigningButtonItem.Enabled = True
                                        SignelectronicallyButtonItem.Visible = False
                                        SignwithBankIDButtonItem.Visible = False
                                        SignwithNemIDButtonItem.Visible = False
                                        CreateAndSendFormButtonItem.Visible = False
                                        SendFormButtonItem.Visible = False
                                    Else
                                        RequestSigningButtonItem.Enabled = False
                                    End If
                                Else
                                    ' Other documents get the prepare-for-signing button. The
                                    ' sub-items are hidden first and shown only when more than one
                                    ' signing type is allowed. With exactly one type the button
                                    ' stays a plain button; with NemID and BankID allowed, both
                                    ' sub-items appear and it becomes a split button.
                                    RequestSigningButtonItem.Text = Label.GetLabel("@Document_PrepareForSigning")
                                    RequestSigningButtonItem.ButtonDescription = Label.GetLabel("@Document_PrepareForSigning")
                                    RequestSigningButtonItem.Image = My.Resources.manager_edit_32x32
                                    RequestSigningButtonItem.Stretch = True

                                    SignwithNemIDButtonItem.Visible = False
                                    SignwithBankIDButtonItem.Visible = False
                                    SignelectronicallyButtonItem.Visible = False
                                    CreateAndSendFormButtonItem.Visible = False
                                    SendFormButtonItem.Visible = False

                                    If SigningTypes.Count > 1 Then
                                        For Each allowedSigningType As SigningType In SigningTypes
                                            Select Case allowedSigningType
                                                Case SigningType.NemID
                                                    SignwithNemIDButtonItem.Visible = True
                                                Case SigningType.BankID
                                                    SignwithBankIDButtonItem.Visible = True
                                                Case SigningType.Personal
                                                    SignelectronicallyButtonItem.Visible = True
                                            End Select
                                        Next
                                    End If

                                    If SignelectronicallyButtonItem.Visible OrElse SignwithBankIDButtonItem.Visible OrElse SignwithNemIDButtonItem.Visible Then
                                        RequestSigningButtonItem.SplitButton = True
                                        RequestSigningButtonItem.ShowSubItems = True
                                    Else
                                        RequestSigningButtonItem.SplitButton = False
                                        RequestSigningButtonItem.ShowSubItems = False
                                    End If
                                End If
                            End If
                        End If

                        ' Portal links are hidden for units, unit folders, files, file folders,
                        ' linked documents and agenda items. Portal locators are hidden only for
                        ' units, unit folders and agenda items, so files and file folders keep
                        ' their locators but lose their links.
                        If OUitem.Type = NodeType.OrganizationalUnit OrElse
                                OUitem.Type = NodeType.OrganizationalUnitFolder OrElse
                                OUitem.Type = NodeType.File OrElse
                                OUitem.Type = NodeType.FileFolder OrElse
                                OUitem.IsLinkedDocument OrElse
                                OUitem.AgendaItemId > 0 Then
                            PortalLinkToCBButton.Visible = False
                            PortalLinkToContactButton.Visible = False
                        Else
                            PortalLinkToCBButton.Visible = True
                            PortalLinkToContactButton.Visible = True
                        End If

                        If OUitem.Type = NodeType.OrganizationalUnit OrElse
                                OUitem.Type = NodeType.OrganizationalUnitFolder OrElse
                                OUitem.AgendaItemId > 0 Then
                            PortalLocatorToWCButtonItem.Visible = False
                            PortalLocatorToContactButtonItem.Visible = False
                        Else
                            PortalLocatorToWCButtonItem.Visible = True
                            PortalLocatorToContactButtonItem.Visible = True
                        End If
                        ' Runs after both link and locator visibility are set, so it sees their
                        ' final values.
                        AssertPortLinkButtonVisibility()


                    End If

                    ' Skips the multiple-selection block, including when the single-item path had
                    ' no item to process.
                    GoTo multipleSelectionProcessDone
                End If
            End If

            ' Multiple-selection path. The per-item buttons (copy number, portal links and
            ' locators, digital mail) are hidden before the selection is checked as a whole.
            If OUitem IsNot Nothing Then
                If ExporerMultipleSelectionExist Then
                    SendNumberToClipboardButtonItem.Visible = False
                    PortalLinkToCBButton.Visible = False
                    PortalLinkToContactButton.Visible = False
                    PortalLocatorToWCButtonItem.Visible = False
                    PortalLocatorToContactButtonItem.Visible = False
                    AssertPortLinkButtonVisibility()
                    SendToDigitalMailButtonItem.Visible = False
                    Me.OUItem = OUitem

                    ' Several selected form folders in the tree are checked as one group, with
                    ' publishing and signing disabled.
                    If OUitem.Type = NodeType.FormFolder AndAlso ouTreeExplorer IsNot Nothing AndAlso ouTreeExplorer.SelectedItems.Count > 1 Then
                        CheckMultipleSelection(ouTreeExplorer.SelectedItems_GartaNiaList)

                        If ExternalPublishButtonItem.Visible Then
                            ExternalPublishButtonItem.Enabled = False
                        End If

                        RequestSigningButtonItem.Enabled = False
                    Else
                        ' A deleted document sends every selected document to the deleted-document
                        ' variant.
                        If OUitem.Deleted AndAlso OUitem.Type = NodeType.Document Then
                            CheckMultipleSelection_DeletedDocuments(GetSelectedDocuments())
                        Else
                            If ouTreeExplorer IsNot Nothing Then
                                ' A selection made only of units, only of unit folders, only of
                                ' files or only of file folders is checked as a group: publishing
                                ' and signing are disabled and the share button is enabled through
                                ' its children.
                                If ExporerMultipleSelectionContainsOnlyOUs OrElse
                                            ExporerMultipleSelectionContainsOnlyOUFolders OrElse
                                            ExporerMultipleSelectionContainsOnlyFiles OrElse
                                            ExporerMultipleSelectionContainsOnlyFileFolders Then
                                    CheckMultipleSelection(ouTreeExplorer.SelectedItems_GartaNiaList)

                                    If ExternalPublishButtonItem.Visible Then
                                        ExternalPublishButtonItem.Enabled = False
                                    End If
                                    SetEnabledControlsWithChildren(ShareButtonItem, True, False, False, False)

                                    RequestSigningButtonItem.Enabled = False

                                    GoTo multipleSelectionProcessDone
                                End If
                            End If

                            ' A selection made only of documents uses the document variant. Mixed
                            ' selections fall through to the check of the single passed item.
                            If ExporerMultipleSelectionContainsOnlyDocuments Then
                                CheckMultipleSelection_Documents(GetSelectedDocuments())
                                GoTo multipleSelectionProcessDone
                            End If

                            CheckMultipleSelection(OUitem)
                        End If
                    End If
                End If

            End If
' Both item paths join here. A missing node is taken from the tree when the organisation tab has
' tree or explorer focus, when the recycle bin tab is checked, or when the sender is the media
' explorer.
multipleSelectionProcessDone:
            If node Is Nothing Then
                If OrganizationButtonItem.Checked = True And ((OUTree IsNot Nothing AndAlso OUTree.Focused) Or (ouTreeExplorer IsNot Nothing AndAlso ouTreeExplorer.Focused)) Then
                    node = OUTree.SelectedNode
                ElseIf RecycleBinRibbonTabItem.Checked = True Then
                    node = OUTree.SelectedNode
                    ' With search results shown in the recycle bin, a separate node tagged with an
                    ' archive folder node is used, so the archive folder checks apply below.
                    If ListSearchResults.Visible Then node = New Node() With {.Tag = ArchiveFolderNode.Create(MyApplication.Provider)}
                ElseIf sender IsNot Nothing AndAlso TypeOf sender Is MediaExplorer Then
                    node = OUTree.SelectedNode
                End If
            End If

            Dim hasDocumentSendpermission As Boolean = False

            ' Node checks run only when the node carries a NodeBase tag; any other node, or no
            ' node, resets the node state instead.
            If node IsNot Nothing AndAlso node.Tag IsNot Nothing AndAlso TypeOf node.Tag Is NodeBase Then
                Dim tagNodeBase As NodeBase = CType(node.Tag, NodeBase)

                ' An Id of 0 means the item paths set nothing, so the node's values are passed to
                ' the permission form refresh.
                If Id = 0 Then
                    Id = tagNodeBase.Id
                    parentId = tagNodeBase.Parent
                    type = tagNodeBase.NodeType
                    title = tagNodeBase.Name
                    itemNodeBase = tagNodeBase
                End If

                ' The node change is reported before the type-specific node check runs.
                OnOUTreeNodeChanged(tagNodeBase)

                Select Case tagNodeBase.NodeType
                    Case NodeType.ArchiveFolder
                        CheckArchiveFolderNode(node, tagNodeBase)
                    Case NodeType.ArchiveItem, NodeType.MyInbox
                        CheckVirtualNode(node, tagNodeBase)
                    Case NodeType.OrganizationalUnit
                        CheckOUNode(node, tagNodeBase)
                    Case NodeType.OrganizationalUnitFolder
                        CheckOUFolderNode(node, tagNodeBase)
                    Case NodeType.FileFolder
                        Dim fileFolderFolderType As GartaNia.Fundamentals.Model.FileFolder.FolderTypes

                        CheckFileFolderNode(node, tagNodeBase, fileFolderFolderType)

                    Case NodeType.File, NodeType.MyInboxFile
                        CheckFileNode(node, tagNodeBase)
                    Case NodeType.FormFolder
                        CheckFormFolderNode(node, tagNodeBase)
                    ' Favourite, email, source and project nodes hide the media and recycle bin
                    ' tabs and switch to the organisation tab. Email folders also disable the log
                    ' view.
                    Case NodeType.FavoriteFolder
                        CheckFavouriteNode(node, tagNodeBase)

                        If MediaTabItem IsNot Nothing Then
                            MediaTabItem.Visible = False
                        End If

                        MediaTabItem.Visible = False
                        RecycleBinRibbonTabItem.Visible = False

                        ActivateOrgTab()
                    Case NodeType.EmailFolder
                        If MediaTabItem IsNot Nothing Then
                            MediaTabItem.Visible = False
                        End If

                        RecycleBinRibbonTabItem.Visible = False
                        ViewLogButtonItem.Enabled = False
                        OrganisationTab.Checked = True
                    Case NodeType.Source, NodeType.Project
                        If MediaTabItem IsNot Nothing Then
                            MediaTabItem.Visible = False
                        End If

                        RecycleBinRibbonTabItem.Visible = False
                        OrganisationTab.Checked = True
                End Select
            Else
                ResetNode()
            End If

            ' Runs after the node checks whatever the node type, so the create ribbon reflects the
            ' state they left behind.
            CheckCreateRibbon()

            If OUitem IsNot Nothing Then
                Fundamentals.Model.Document.IsSigningSupportedDocumentExtension(OUitem.Extension)
            End If

            'Determine permission
            Dim currperm As ClientObjects.Permission
            ' The send permission is read from the permission cache only when the tree's selected
            ' node is a file or file folder. For any other node currperm stays Nothing,
            ' hasDocumentSendpermission stays False and the button is left as is.
            If OUTree.SelectedNode IsNot Nothing Then

                Dim n As NodeBase = OUTree.SelectedNode.Tag

                If n.NodeType = NodeType.File OrElse n.NodeType = NodeType.FileFolder Then
                    Dim oi As Integer = n.Id
                    Dim nt As NodeType = n.NodeType
                    currperm = PermissionCashe.GetPermissionHashTable(oi, Fundamentals.Enums.Convert.NodeTypeToTableId(nt, True))
                End If

                If currperm IsNot Nothing Then
                    hasDocumentSendpermission = currperm.HasPermission([Function].DocumentSendBySignRequest)
                    If Not hasDocumentSendpermission Then
                        RequestSigningButtonItem.Enabled = False
                    End If
                End If

            End If

            ' Form-sending override, taken when the tree has focus, or when a single item fails
            ' the send checks and there is no multiple selection. It needs form sending enabled
            ' and the send permission. Example: the tree has focus on a file folder, the user
            ' holds the permission and the template button is enabled, so the button becomes
            ' create-and-send form with the sign-request job as its tag.
            If OUTree.Focused OrElse (OUitem IsNot Nothing AndAlso Not metaDataFileForTopCompcIDIsCheckedOut AndAlso Not ExporerMultipleSelectionExist) Then
                If SigningHelperFunctions.SignigFunctions.IsSendSigningFormEnabled Then
                    If hasDocumentSendpermission Then
                        If DocumentFromTemplateButton.Enabled Then
                            RequestSigningButtonItem.Text = Label.GetLabel("@GartaNiaExplorer_CreateAndSendForm")
                            RequestSigningButtonItem.ButtonDescription = Label.GetLabel("@General_CreateAndSendForm")
                            RequestSigningButtonItem.Image = My.Resources.CreateSendNewForm_32x32
                            RequestSigningButtonItem.Stretch = True
                            RequestSigningButtonItem.SplitButton = True
                            RequestSigningButtonItem.ShowSubItems = False
                            RequestSigningButtonItem.Visible = True
                            RequestSigningButtonItem.Enabled = True
                            RequestSigningButtonItem.Tag = Job.Document_SignRequest
                            SignelectronicallyButtonItem.Visible = False
                            SignwithBankIDButtonItem.Visible = False
                            SignwithNemIDButtonItem.Visible = False
                            CreateAndSendFormButtonItem.Visible = False
                            SendFormButtonItem.Visible = False
                        Else
                            RequestSigningButtonItem.Enabled = False
                        End If

                        ' Jumps past the tree-focus disable below, so the button set here stays as
                        ' it is.
                        GoTo requestSigningCheckDone
                    End If
                End If
            End If

            ' When the tree has focus and the override above did not apply, signing is disabled.
            If OUTree.Focused Then
                RequestSigningButtonItem.Enabled = False
            End If

requestSigningCheckDone:
            ' Compared with the earlier snapshot so the ribbon bar layout is recalculated for the
            ' change between the two version views.
            Dim showVersionButtonItemViewNext As ShowVersionButtonItemView = ShowVersionButtonItemViewGetCurrent()

            OrganizationEditRibbonBarRecalcLayout(showVersionButtonItemViewCurrent, showVersionButtonItemViewNext)

            ' Only the version button of the checked tab is refreshed.
            If OrganisationTab.Checked Then
                ShowVersionButtonItem.Refresh()
            ElseIf MediaTabItem.Checked Then
                Media_VersionsButton.Refresh()
            End If

            ' The permission form is refreshed only for a real selection change that the sender
            ' did not suppress.
            If realSelectionChange AndAlso Not supressSelectionChange Then RefreshPermisionForm(Id, type, title, parentId, itemNodeBase, mostRecentlyUsedSelectionActive)

            ' A changed signing label, for example from prepare-for-signing to send-form, changes
            ' the button width, so spacing and the main bar are redone.
            If currText <> RequestSigningButtonItem.Text Then
                OrganizationBarItemsSpacing()
                OrganizationMainActionsBar.Refresh()
            End If

            ' In the recycle bin, restore needs a list selection; tree focus or an empty selection
            ' disables both restore buttons.
            If RecycleBinRibbonTabItem.Checked Then
                If OUTree.Focused OrElse theSelectedOUItems.Count = 0 Then
                    RestoreButtonItem.Enabled = False
                    RestoreNewButtonItem.Enabled = False
                End If
            End If

            ' In the recycle bin the delete button reads as add-to-queue and is enabled only when
            ' the first selected node is a document. Outside it the button gets the plain delete
            ' label, and its enabled state is left unchanged.
            If RecycleBinRibbonTabItem.Checked Then
                DeletePermanentlyButtonItem.Enabled = GetSelectedNodes(CurrentExplorer).Count > 0 AndAlso GetSelectedNodes(CurrentExplorer)(0).NodeType = NodeType.Document
                DeletePermanentlyButtonItem.Text = Label.GetLabel("@Document_AddToQueue")
            Else
                DeletePermanentlyButtonItem.Text = Label.GetLabel("@General_Delete")
            End If

            ' The email button label depends on whether web locators are added with client
            ' shortcuts.
            If AddWebLocatorWithClientShortcutInEmail() Then
                SendByEmailButtonItem.Text = Label.GetLabel("@general_shortcutstoemail")
                SendByEmailButtonItem.Tooltip = Label.GetLabel("@general_shortcutstoemail")
            Else
                SendByEmailButtonItem.Text = Label.GetLabel("@DNExplorer_ShortcutToEmail")
                SendByEmailButtonItem.Tooltip = Label.GetLabel("@DNExplorer_ShortcutToEmail")
            End If

            ' The media checks and the width correction run last, so they see the final button
            ' state.
            CheckRibbonButtons_Media()

            CorrectRibbonWidth()

        Catch ex As Exception

            ' The exception is rethrown unchanged with its original stack trace; nothing is reset
            ' first, so buttons changed before the failure keep their new state.
            Throw
        End Try

    End Sub

#End Region

#End Region


End Class

End Namespace
