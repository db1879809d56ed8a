' Keeps the Media ribbon tab of the explorer form in step with the form's main ribbon buttons and
' handles the Media tab's own events and buttons. UpdateRibbonButtons_Media copies captions,
' tooltips, descriptions, help paths and key tips from the main buttons onto their Media
' counterparts. CheckRibbonButtons_Media copies Enabled and Visible state in the same way. It then
' works out three buttons itself from the OU tree selection and the Media explorer selection,
' using CanCreateMediaFolder, CanCreateMediaDocument and CanShowSelectedDocuments, and finally
' lays out the Media panel again. The tab event handlers enable shortcuts, place the path selector
' and stop the slide show as the tab is checked, shown or hidden.
Imports GartaNia.Client.Common
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Fundamentals.Enums

Namespace UserInterface.Forms
    Partial Public Class GartaNiaExplorer
        Inherits FormBase
        Implements IMessageFilter
        Implements IHiddableForm
        Implements IHotKeysDefinable

#Region " Media Methods "

        ''' <summary>
        ''' Mirrors the labels and help data of the main ribbon buttons onto the Media tab buttons,
        ''' so both sets describe the same commands; Enabled state is not copied here but in
        ''' CheckRibbonButtons_Media.
        ''' </summary>
        Private Sub UpdateRibbonButtons_Media()

            Media_CheckViewButton()

            ' Check-out and check-in copy their Text, Tooltip and Visible as well, so these two
            ' Media buttons appear and disappear with their main counterparts.
            Media_CheckOutButton.Text = CheckOutButtonItem.Text
            Media_CheckOutButton.Tooltip = CheckOutButtonItem.Tooltip
            Media_CheckOutButton.ButtonDescription = CheckOutButtonItem.ButtonDescription
            Media_CheckOutButton.HelpPath = CheckOutButtonItem.HelpPath
            Media_CheckOutButton.KeyTips = CheckOutButtonItem.KeyTips
            Media_CheckOutButton.Visible = CheckOutButtonItem.Visible

            Media_CheckInButton.Text = CheckInButtonItem.Text
            Media_CheckInButton.Tooltip = CheckInButtonItem.Tooltip
            Media_CheckInButton.ButtonDescription = CheckInButtonItem.ButtonDescription
            Media_CheckInButton.HelpPath = CheckInButtonItem.HelpPath
            Media_CheckInButton.KeyTips = CheckInButtonItem.KeyTips
            Media_CheckInButton.Visible = CheckInButtonItem.Visible

            ' Show, Properties, Delete and Refresh keep their own Text and Tooltip; only
            ' description, help path and key tips come from the main buttons.
            Media_ShowButton.ButtonDescription = ShowVersionButtonItem.ButtonDescription
            Media_ShowButton.HelpPath = ShowVersionButtonItem.HelpPath
            Media_ShowButton.KeyTips = ShowVersionButtonItem.KeyTips

            Media_PropertiesButton.ButtonDescription = PropertiesButtonItem.ButtonDescription
            Media_PropertiesButton.HelpPath = PropertiesButtonItem.HelpPath
            Media_PropertiesButton.KeyTips = PropertiesButtonItem.KeyTips

            Media_DeleteButton.ButtonDescription = DeleteButtonItem.ButtonDescription
            Media_DeleteButton.HelpPath = DeleteButtonItem.HelpPath
            Media_DeleteButton.KeyTips = DeleteButtonItem.KeyTips

            Media_RefreshButton.ButtonDescription = RefreshButtonItem.ButtonDescription
            Media_RefreshButton.HelpPath = RefreshButtonItem.HelpPath
            Media_RefreshButton.KeyTips = RefreshButtonItem.KeyTips

            ' The versions, upload and publish-draft buttons take over the main buttons' Text and
            ' Tooltip too, so any caption change on the main ribbon shows up here.
            Media_VersionsButton.Text = VersionsButtonItem.Text
            Media_VersionsButton.Tooltip = VersionsButtonItem.Tooltip
            Media_VersionsButton.ButtonDescription = VersionsButtonItem.ButtonDescription
            Media_VersionsButton.HelpPath = VersionsButtonItem.HelpPath
            Media_VersionsButton.KeyTips = VersionsButtonItem.KeyTips

            Media_VersionsFormButton.Text = VersionsFormButtonItem.Text
            Media_VersionsFormButton.Tooltip = VersionsFormButtonItem.Tooltip
            Media_VersionsFormButton.ButtonDescription = VersionsFormButtonItem.ButtonDescription
            Media_VersionsFormButton.HelpPath = VersionsFormButtonItem.HelpPath
            Media_VersionsFormButton.KeyTips = VersionsFormButtonItem.KeyTips

            Media_UploadNewVersionButton.Text = UploadNewVersionButtonItem.Text
            Media_UploadNewVersionButton.Tooltip = UploadNewVersionButtonItem.Tooltip
            Media_UploadNewVersionButton.ButtonDescription = UploadNewVersionButtonItem.ButtonDescription
            Media_UploadNewVersionButton.HelpPath = UploadNewVersionButtonItem.HelpPath
            Media_UploadNewVersionButton.KeyTips = UploadNewVersionButtonItem.KeyTips

            Media_ChangeToPublishDraftButton.Text = ChangeToPublishDraftRibbonButton.Text
            Media_ChangeToPublishDraftButton.Tooltip = ChangeToPublishDraftRibbonButton.Tooltip
            Media_ChangeToPublishDraftButton.ButtonDescription = ChangeToPublishDraftRibbonButton.ButtonDescription
            Media_ChangeToPublishDraftButton.HelpPath = ChangeToPublishDraftRibbonButton.HelpPath
            Media_ChangeToPublishDraftButton.KeyTips = ChangeToPublishDraftRibbonButton.KeyTips

            ' From here on, the share and publish sub-buttons get only description and help path,
            ' with no key tips or captions copied.
            Media_ShareButton.ButtonDescription = ShareButtonItem.ButtonDescription
            Media_ShareButton.HelpPath = ShareButtonItem.HelpPath
            Media_ShareButton.KeyTips = ShareButtonItem.KeyTips

            Media_ShareShortcutToPcButton.ButtonDescription = SaveToFileButtonItem.ButtonDescription
            Media_ShareShortcutToPcButton.HelpPath = SaveToFileButtonItem.HelpPath

            Media_ShareShortcutToEmailButton.ButtonDescription = SendByEmailButtonItem.ButtonDescription
            Media_ShareShortcutToEmailButton.HelpPath = SendByEmailButtonItem.HelpPath

            Media_ShareShortcutToClipboardButton.ButtonDescription = CopyToClipBoardButtonItem.ButtonDescription
            Media_ShareShortcutToClipboardButton.HelpPath = CopyToClipBoardButtonItem.HelpPath

            Media_ShareUrlToClipboardButton.ButtonDescription = SaveToURLButtonItem.ButtonDescription
            Media_ShareUrlToClipboardButton.HelpPath = SaveToURLButtonItem.HelpPath

            Media_ShareNumberToClipboardButton.ButtonDescription = SendNumberToClipboardButtonItem.ButtonDescription
            Media_ShareNumberToClipboardButton.HelpPath = SendNumberToClipboardButtonItem.HelpPath

            Media_ShareToPcButton.ButtonDescription = SendDocumentToFileButtonItem.ButtonDescription
            Media_ShareToPcButton.HelpPath = SendDocumentToFileButtonItem.HelpPath

            Media_ShareToEmailButton.ButtonDescription = SendDocumentToEmailButtonItem.ButtonDescription
            Media_ShareToEmailButton.HelpPath = SendDocumentToEmailButtonItem.HelpPath

            Media_ShareToEmailTemplateButton.ButtonDescription = SendDocumentUsingTemplateButtonItem.ButtonDescription
            Media_ShareToEmailTemplateButton.HelpPath = SendDocumentUsingTemplateButtonItem.HelpPath

            Media_ShareToWindowsClipboardButton.ButtonDescription = SendDocumentToClipboardButtonItem.ButtonDescription
            Media_ShareToWindowsClipboardButton.HelpPath = SendDocumentToClipboardButtonItem.HelpPath

            Media_ShareToContactButton.ButtonDescription = SendDocumentToContactButtonItem.ButtonDescription
            Media_ShareToContactButton.HelpPath = SendDocumentToContactButtonItem.HelpPath

            Media_ShareToPrinterButton.ButtonDescription = PrintButtonItem.ButtonDescription
            Media_ShareToPrinterButton.HelpPath = PrintButtonItem.HelpPath

            Media_ExternalPublishButton.ButtonDescription = ExternalPublishButtonItem.ButtonDescription
            Media_ExternalPublishButton.HelpPath = ExternalPublishButtonItem.HelpPath

            Media_ExternalPublishToButton.ButtonDescription = ExternalPublishDocumentButtonItem.ButtonDescription
            Media_ExternalPublishToButton.HelpPath = ExternalPublishDocumentButtonItem.HelpPath

            Media_ExternalRepublishButton.ButtonDescription = ExternalRepublishDocumentButtonItem.ButtonDescription
            Media_ExternalRepublishButton.HelpPath = ExternalRepublishDocumentButtonItem.HelpPath

            Media_ExternalUnpublishButton.ButtonDescription = ExternalUnpublishDocumentButtonItem.ButtonDescription
            Media_ExternalUnpublishButton.HelpPath = ExternalUnpublishDocumentButtonItem.HelpPath

            Media_SendToOneDriveButton.ButtonDescription = SendToOneDriveButtonItem.ButtonDescription
            Media_SendToOneDriveButton.HelpPath = SendToOneDriveButtonItem.HelpPath

            ' The view button gets its description and help path cleared rather than copied from a
            ' main button.
            Media_ViewButton.ButtonDescription = Nothing
            Media_ViewButton.HelpPath = ""

        End Sub

        ''' <summary>
        ''' By selecting (as walking) through the OU Tree, the Media explorer can need updates located on the ribbon CREATE tab. 
        ''' Items to be updated:
        ''' - permission based CreateFolder state
        ''' - permission based Import state
        ''' - potentially 'CanShowSelectedDocuments' is changing based on only selected folders or no selection or file item selected.
        ''' </summary>
        Private Sub CheckRibbonButtons_Media()

            ' Each Media button takes its Enabled state from the matching main ribbon button, and
            ' most share items take Visible too, so the Media tab offers only what the main ribbon
            ' offers for the current selection.
            Media_CheckOutButton.Enabled = CheckOutButtonItem.Enabled
            Media_CheckOutButton.Visible = CheckOutButtonItem.Visible
            Media_CheckInButton.Enabled = CheckInButtonItem.Enabled
            Media_CheckInButton.Visible = CheckInButtonItem.Visible
            ' This value is replaced further down by CanShowSelectedDocuments, because that
            ' assignment runs later in the method.
            Media_ShowButton.Enabled = ShowVersionButtonItem.Enabled
            Media_PropertiesButton.Enabled = PropertiesButtonItem.Enabled
            Media_DeleteButton.Enabled = DeleteButtonItem.Enabled

            Media_VersionsButton.Enabled = VersionsButtonItem.Enabled
            Media_VersionsFormButton.Enabled = VersionsFormButtonItem.Enabled
            Media_UploadNewVersionButton.Enabled = UploadNewVersionButtonItem.Enabled
            Media_ChangeToPublishDraftButton.Enabled = ChangeToPublishDraftRibbonButton.Enabled

            Media_ShareButton.Enabled = ShareButtonItem.Enabled

            Media_ShareShortcutToPcButton.Enabled = SaveToFileButtonItem.Enabled
            Media_ShareShortcutToPcButton.Visible = SaveToFileButtonItem.Visible
            Media_ShareShortcutToEmailButton.Enabled = SendByEmailButtonItem.Enabled
            Media_ShareShortcutToEmailButton.Visible = SendByEmailButtonItem.Visible
            Media_ShareShortcutToClipboardButton.Enabled = CopyToClipBoardButtonItem.Enabled
            Media_ShareShortcutToClipboardButton.Visible = CopyToClipBoardButtonItem.Visible
            Media_ShareUrlToClipboardButton.Enabled = SaveToURLButtonItem.Enabled
            Media_ShareUrlToClipboardButton.Visible = SaveToURLButtonItem.Visible
            Media_ShareNumberToClipboardButton.Enabled = SendNumberToClipboardButtonItem.Enabled
            Media_ShareNumberToClipboardButton.Visible = SendNumberToClipboardButtonItem.Visible
            Media_ShareToPcButton.Enabled = SendDocumentToFileButtonItem.Enabled
            Media_ShareToPcButton.Visible = SendDocumentToFileButtonItem.Visible
            Media_ShareToEmailButton.Enabled = SendDocumentToEmailButtonItem.Enabled
            Media_ShareToEmailButton.Visible = SendDocumentToEmailButtonItem.Visible
            Media_ShareToEmailTemplateButton.Enabled = SendDocumentUsingTemplateButtonItem.Enabled
            Media_ShareToEmailTemplateButton.Visible = SendDocumentUsingTemplateButtonItem.Visible
            Media_ShareToWindowsClipboardButton.Enabled = SendDocumentToClipboardButtonItem.Enabled
            Media_ShareToWindowsClipboardButton.Visible = SendDocumentToClipboardButtonItem.Visible
            Media_ShareToContactButton.Enabled = SendDocumentToContactButtonItem.Enabled
            Media_ShareToContactButton.Visible = SendDocumentToContactButtonItem.Visible
            Media_ShareToPrinterButton.Enabled = PrintButtonItem.Enabled
            Media_ShareToPrinterButton.Visible = PrintButtonItem.Visible
            Media_ExternalPublishButton.Enabled = ExternalPublishButtonItem.Enabled
            Media_ExternalPublishButton.Visible = ExternalPublishButtonItem.Visible
            Media_ExternalPublishToButton.Enabled = ExternalPublishDocumentButtonItem.Enabled
            Media_ExternalPublishToButton.Visible = ExternalPublishDocumentButtonItem.Visible
            Media_ExternalRepublishButton.Enabled = ExternalRepublishDocumentButtonItem.Enabled
            Media_ExternalRepublishButton.Visible = ExternalRepublishDocumentButtonItem.Visible
            Media_ExternalUnpublishButton.Enabled = ExternalUnpublishDocumentButtonItem.Enabled
            Media_ExternalUnpublishButton.Visible = ExternalUnpublishDocumentButtonItem.Visible
            Media_SendToOneDriveButton.Enabled = SendToOneDriveButtonItem.Enabled
            Media_SendToOneDriveButton.Visible = SendToOneDriveButtonItem.Visible
            ' The portal link buttons get Enabled and Visible here but no labels from
            ' UpdateRibbonButtons_Media.
            Media_SharePortalLinkToClipboardButton.Enabled = PortalLinkToCBButton.Enabled
            Media_SharePortalLinkToClipboardButton.Visible = PortalLinkToCBButton.Visible
            Media_SharePortalLinkToContactButton.Enabled = PortalLinkToContactButton.Enabled
            Media_SharePortalLinkToContactButton.Visible = PortalLinkToContactButton.Visible
            Media_SharePortalLocateLinkToContactButton.Enabled = PortalLocatorToContactButtonItem.Enabled
            Media_SharePortalLocateLinkToContactButton.Visible = PortalLocatorToContactButtonItem.Visible
            Media_SharePortalLocateLinkToClipboardButton.Enabled = PortalLocatorToWCButtonItem.Enabled
            Media_SharePortalLocateLinkToClipboardButton.Visible = PortalLocatorToWCButtonItem.Visible

            ' These three are worked out from the tree and explorer selection rather than copied.
            ' Because the show button is set again here, its final state follows
            ' CanShowSelectedDocuments and not ShowVersionButtonItem.
            Media_CreateFolderButton.Enabled = CanCreateMediaFolder()
            Media_ImportButton.Enabled = CanCreateMediaDocument()
            Media_ShowButton.Enabled = CanShowSelectedDocuments()

            ' Runs after all Visible changes so the panel is laid out for the buttons that are now
            ' shown.
            RecalcRibbonPanel(MediaRibbonPanel, Nothing, False, False, True)

        End Sub

        ''' <summary>
        ''' Uses the function name as its result variable, which starts at False, so any failed
        ''' check (no tree, no selection, a node that is not a FileFolder, a locked parent file)
        ''' leaves it False.
        ''' </summary>
        Private Function CanCreateMediaFolder() As Boolean
            CanCreateMediaFolder = False

            If OUTree IsNot Nothing Then
                If OUTree.SelectedNodeBase IsNot Nothing Then
                    If TypeOf (OUTree.SelectedNodeBase) Is Fundamentals.Model.Nodes.FileFolder Then
                        Dim lfilefolder As Fundamentals.Model.Nodes.FileFolder = OUTree.SelectedNodeBase
                        If Not lfilefolder.ParentFileIsLocked Then
                            ' Needs all of these: a media or search-root folder, CreateFolder
                            ' permission on the folder's Id, and a PACReferenceId of 0. For
                            ' example, an unlocked MediaFolder with permission and PACReferenceId
                            ' 0 gives True; the same folder with PACReferenceId 5 gives False.
                            CanCreateMediaFolder = ((lfilefolder.FolderType = Fundamentals.Model.FileFolder.FolderTypes.MediaFolder OrElse _
                               lfilefolder.FolderType = Fundamentals.Model.FileFolder.FolderTypes.SearchRootFolder) AndAlso _
                               CommonFunctions.FileFolderPermission(lfilefolder.Id).HasPermission([Function].CreateFolder) AndAlso lfilefolder.PACReferenceId = 0)
                        End If

                    End If
                End If
            End If

        End Function

        ''' <summary>
        ''' Starts False and can become True only when the selected tree node is a FileFolder of
        ''' type DraftFolder; every other folder type keeps False.
        ''' </summary>
        Private Function CanCreateMediaDocument() As Boolean
            CanCreateMediaDocument = False

            If OUTree IsNot Nothing Then
                If OUTree.SelectedNodeBase IsNot Nothing Then
                    If TypeOf (OUTree.SelectedNodeBase) Is Fundamentals.Model.Nodes.FileFolder Then
                        Dim lfilefolder As Fundamentals.Model.Nodes.FileFolder = OUTree.SelectedNodeBase
                        Dim fileFolderId As Integer = lfilefolder.Id
                        ' Base rule for creating a document: the parent file is not locked, the
                        ' folder grants Document_Create, and PACReferenceId is 0.
                        Dim cnPerm As Boolean = Not lfilefolder.ParentFileIsLocked AndAlso CommonFunctions.FileFolderPermission(fileFolderId).HasPermission([Function].Document_Create) AndAlso lfilefolder.PACReferenceId = 0
                        ' Admins are excluded here, so for an admin the result stays False even
                        ' when cnPerm is True.
                        Dim cnPermForDraftAndPublish As Boolean = Not MyApplication.Provider.IsAdmin And cnPerm
                        If lfilefolder.FolderType = Fundamentals.Model.FileFolder.FolderTypes.DraftFolder Then
                            If cnPerm Then
                                ' A draft folder also needs DocumentAction's publish-or-draft
                                ' check on the same folder permission. For example, an unlocked
                                ' draft folder with Document_Create, PACReferenceId 0 and a
                                ' non-admin user gives True only if that check also passes.
                                CanCreateMediaDocument = cnPermForDraftAndPublish AndAlso GartaNia.Client.ActionModel.DocumentAction.HasNewDocumentPermissionForPublishOrDraft(CommonFunctions.FileFolderPermission(fileFolderId))
                            End If
                        End If
                    End If
                End If
            End If
        End Function

        ''' <summary>
        ''' Decides whether the Show button can act on the current Media explorer selection. It
        ''' needs at least the explorer and its selection list, and no selected folders.
        ''' </summary>
        Private Function CanShowSelectedDocuments() As Boolean
            Dim cn As Boolean = False
            ' Now decide whether we can show the selected items in the media explorer 
            If MediaExplorer IsNot Nothing AndAlso MediaExplorer.SelectedItems IsNot Nothing AndAlso MediaExplorer.SelectedFoldersCount = 0 Then

                Dim cnTemplateReference As Boolean
                ' A single template reference anywhere in the selection blocks showing.
                cnTemplateReference = MediaExplorer.SelectedItems.Where(Function(o) o.IsTemplateReference).Count > 0

                ' Check if folder is selected
                Dim cnContainDocument As Boolean
                ' Looks at every item whose NodeType is not Document, not only folders, so any
                ' other node type in the selection also blocks showing.
                cnContainDocument = MediaExplorer.SelectedItems.Where(Function(o) o.NodeType <> Fundamentals.Enums.NodeType.Document).Count > 0

                If Not cnContainDocument AndAlso Not cnTemplateReference Then
                    ' Check if a bunch of links is selected                    
                    Dim lcnPermission As Boolean = Not MyApplication.Provider.IsAdmin
                    ' Stops at the first linked document or the first item at version 0.0. For
                    ' example, items at 1.0, 2.3 and 0.0 end the loop on the third item with
                    ' False.
                    For Each lItem As OUItem In MediaExplorer.SelectedItems
                        If lItem.IsLinkedDocument Then
                            lcnPermission = False
                            Exit For
                        Else
                            ' Dont show preview versions.
                            If lItem.MajorVersion = 0 AndAlso lItem.MinorVersion = 0 Then
                                lcnPermission = False
                                Exit For
                            End If
                        End If
                    Next

                    If lcnPermission Then
                        ' The permission cache is asked only after all local checks pass, and it
                        ' checks DocumentShow over the whole selection list at once.
                        lcnPermission = PermissionCashe.HasPermissionByOuItemList(MediaExplorer.SelectedItems_GartaNiaList, [Function].DocumentShow)

                    End If

                    ' cn stays False whenever an earlier check failed, because only this line sets
                    ' it.
                    cn = lcnPermission
                End If
            End If

            Return cn

        End Function

        ''' <summary>
        ''' Raises a code-sourced click instead of setting Checked, so the tab is selected through
        ''' the click path. It does nothing when the tab is already checked.
        ''' </summary>
        Public Sub CheckMediaTabItem()
            If Not MediaTabItem.Checked Then
                MediaTabItem.RaiseClick(DevComponents.DotNetBar.eEventSource.Code)
            End If
        End Sub

        ''' <summary>
        ''' When the tab becomes checked, turns on the shortcuts of every ribbon bar in the Media
        ''' panel. The feature ad is closed on every change, checked or not.
        ''' </summary>
        Private Sub MediaTabItem_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MediaTabItem.CheckedChanged

            If MediaTabItem.Checked Then
                RibbonPanel_SetAllChildRibbonBarsShortcutsEnabled(MediaRibbonPanel)
            End If
            MyApplication.CloseFeatureAd()
        End Sub

        ''' <summary>
        ''' When the tab appears, places the path selector and view bar, selects the tab, lays out
        ''' the panel and repaints the ribbon. When it is hidden, any running Media slide show is
        ''' stopped.
        ''' </summary>
        Private Sub MediaTabItem_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MediaTabItem.VisibleChanged
            If MediaTabItem.Visible Then
                PlacePathSelectorAndViewBar()
                ' If the tab was not already checked, this raises CheckedChanged, which turns on
                ' the panel's shortcuts.
                MediaTabItem.Checked = True
                RecalcRibbonPanel(MediaRibbonPanel, Nothing, True, False, True)
                MainRibbon.Refresh()
            Else
                StopMediaSlideShow()
            End If
        End Sub

        ''' <summary>
        ''' Passes the tree's selected node Tag as the parent with the CreateNewFolder job. The
        ''' button is enabled only while CanCreateMediaFolder finds a FileFolder selected in the
        ''' tree.
        ''' </summary>
        Private Sub Media_CreateFolderButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Media_CreateFolderButton.Click
            CreateNewOrganizationItem(OUTree.SelectedNode.Tag, Job.CreateNewFolder, CurrentExplorer, 0, GartaNia.Client.ActionModel.Action.OpenerType.None)
        End Sub

        ''' <summary>
        ''' Same call as folder creation but with the ImportFiles job. It is enabled through
        ''' CanCreateMediaDocument, which allows only draft folders.
        ''' </summary>
        Private Sub Media_ImportButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Media_ImportButton.Click
            CreateNewOrganizationItem(OUTree.SelectedNode.Tag, Job.ImportFiles, CurrentExplorer, 0, GartaNia.Client.ActionModel.Action.OpenerType.None)
        End Sub

        ''' <summary>
        ''' Reloads the grid for the selected tree node with the All favourites filter, then brings
        ''' the explorer's selected item up to date.
        ''' </summary>
        Private Sub Media_RefreshButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Media_RefreshButton.Click
            If OUTree.SelectedNode IsNot Nothing AndAlso MediaExplorer IsNot Nothing Then
                ' Preview auto-show is turned off before the reload and is not turned back on in
                ' this handler.
                MediaExplorer.AutoShowPreview = False
                RefreshOUGrid(OUTree.SelectedNode, False, True, FavouritesListFilter.All)
                MediaExplorer.UpdateSelectedItem()
            End If
        End Sub

#End Region


    End Class
End Namespace
