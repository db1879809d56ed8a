' Sets the explorer ribbon's buttons and tabs for the item the user has selected, and turns
' start-page entries into OUItem objects that those checks can read. The Check routines handle
' organizational units, organizational folders, file folders, files, letter-merge sources and
' documents in the discarding recycle bin. Each one reads a permission for the item, asks
' DependencyCache whether the item is in use, and writes to the ribbon controls that all of them
' share. A routine writes only some of those controls, so any button it leaves alone keeps
' whatever state an earlier call gave it. The RefreshPermisionForm overloads reload an already
' open permissions form when the selection changes.
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.UsageLists

Namespace UserInterface.Forms

    Partial Public Class GartaNiaExplorer
        Inherits FormBase
        Implements IMessageFilter, IHiddableForm, IHotKeysDefinable

        ''' <summary>
        ''' Counts the visible buttons in the ItemContainer that holds DeletePermanentlyButtonItem.
        ''' If that button has no parent, or its parent is not an ItemContainer, nothing is changed.
        ''' </summary>
        Public Sub CorrectRibbonWidth()
            Try
                If DeletePermanentlyButtonItem.Parent IsNot Nothing Then
                    If TypeOf DeletePermanentlyButtonItem.Parent Is DevComponents.DotNetBar.ItemContainer Then
                        Dim iContainer As DevComponents.DotNetBar.ItemContainer = CType(DeletePermanentlyButtonItem.Parent, DevComponents.DotNetBar.ItemContainer)
                        Dim cont As Integer = 0
                        ' The loop variable is typed ButtonItem, so every subitem is cast. A
                        ' subitem of any other type throws, and control goes to the Catch block.
                        For Each item As DevComponents.DotNetBar.ButtonItem In iContainer.SubItems
                            If item.Visible Then cont = cont + 1
                        Next
                        ' Only a count of exactly four sets the width to 370. With three or five
                        ' visible buttons the bar keeps whatever width it already had.
                        If cont = 4 Then RecycleBinRibbonBar.Width = 370
                    End If
                End If

            Catch ex As Exception
                ' After any exception the bar is updated and repainted, not resized, and the
                ' exception is not passed on.
                RecycleBinRibbonBar.Update()
                RecycleBinRibbonBar.Refresh()
            End Try
        End Sub

        ''' <summary>
        ''' Shared, so it can be called without an explorer instance. It reads the global setting
        ''' and casts its value to DropDownValueNew, and that cast throws if the stored value is of
        ''' another type. It returns True only when the user-setting value equals 10017 exactly.
        ''' </summary>
        Public Shared Function AddWebLocatorWithClientShortcutInEmail() As Boolean
            Return CType(GartaNia.Fundamentals.Model.Settings.AllSettings(Setting.SettingEnum.ADD_WEB_LOCATOR_WITH_CLIENT_SHORTCUT_IN_EMAIL).Value, Setting.DropDownValueNew).Value(Setting.TypeSetting.UserSetting) = 10017
        End Function

#Region "Permissions"

        ''' <summary>
        ''' Takes the NodeBase from the node's Tag and works out whether the start page's
        ''' recent-documents or recent-files list is active. It then passes both to the full
        ''' overload. The Tag must hold a NodeBase, or the cast fails.
        ''' </summary>
        Public Sub RefreshPermisionForm(ByVal node As DevComponents.AdvTree.Node)
            If node Is Nothing Then Exit Sub
            Dim nodeBase = CType(node.Tag, Fundamentals.Model.Nodes.NodeBase)

            If node Is Nothing Then Exit Sub
            Dim active As Boolean
            ' Either list being active sets the flag. Each check first tests StartUpPage, so a
            ' missing start page leaves the flag False.
            If StartUpPage IsNot Nothing AndAlso CType(StartUpPage.MostRecentlyUsedDocument, MostRecentlyUsed).IsActive Then active = True
            If StartUpPage IsNot Nothing AndAlso CType(StartUpPage.MostRecentlyUsedFile, MostRecentlyUsed).IsActive Then active = True
            RefreshPermisionForm(nodeBase.Id, nodeBase.NodeType, nodeBase.Name, nodeBase.Parent, nodeBase, active)
        End Sub

        ''' <summary>
        ''' Returns at once for ribbon views, when the start page is active, or for node types that
        ''' organizational permissions do not cover. It only refreshes a permissions form that
        ''' GetPermissionsForm returns; when that is Nothing, nothing happens.
        ''' </summary>
        Public Sub RefreshPermisionForm(ByVal objectId As Integer, ByVal objectNodeType As NodeType, ByVal objectName As String, ByVal objectParentId As Integer, ByVal objectNodeBase As Fundamentals.Model.Nodes.NodeBase, ByVal isStartUpPageActive As Boolean)
            If objectNodeType = NodeType.RibbonViews OrElse isStartUpPageActive OrElse Not Permission.OrganizationalPermission.IsNodeTypeSupportedByOrganizationalPermission(objectNodeType) Then Exit Sub
            Dim permissionForm = Common.MyApplication.ExplorerManager.GetPermissionsForm()
            If permissionForm IsNot Nothing Then
                ' If the form is already showing this object, the method returns without a reload.
                ' Selecting the same object again therefore leaves the form as it is.
                If permissionForm.IsObjectAlreadyUsed(objectId, objectNodeType) Then Exit Sub
                ' Reload comes first; then Activate, a Normal window state and Show bring back a
                ' form that was minimized or behind other windows.
                permissionForm.Reload(objectId, objectNodeType, objectName, True, objectParentId, objectNodeBase)
                permissionForm.Activate()
                permissionForm.WindowState = System.Windows.Forms.FormWindowState.Normal
                permissionForm.Show()
            End If
        End Sub

#End Region

#Region "Convert StartUp page to OUItem"

        ''' <summary>
        ''' Builds a Document-type OUItem from a row of the start page's recent-documents grid. It
        ''' returns Nothing if there is no start page, no grid, or no document at the chosen row.
        ''' </summary>
        Public Function ConvertStartUpDocumentToOUItem(Optional row As Integer = -1) As OUItem
            If StartUpPage Is Nothing OrElse StartUpPage.MostRecentlyUsedDocument Is Nothing Then Return Nothing
            Dim selectedRowIndex As Integer
            ' The default of -1 means the grid's selected row; any other value is used as the row
            ' index. For example, row 3 looks up GetDocumentByRowIndex(3), and no argument looks
            ' up SelectedRowIndex.
            If row = -1 Then selectedRowIndex = StartUpPage.MostRecentlyUsedDocument.SelectedRowIndex Else selectedRowIndex = row
            Dim mostRecentlyUsedDocument As MostRecentlyUsedDocument = StartUpPage.MostRecentlyUsedDocument.GetDocumentByRowIndex(selectedRowIndex)
            If mostRecentlyUsedDocument Is Nothing Then Return Nothing
            ' Values are copied one field at a time, so any OUItem property not assigned below
            ' keeps its default. The code that reads the result sees only what this method copies.
            Dim ouItem As New OUItem
            ouItem.Type = NodeType.Document
            ouItem.Id = mostRecentlyUsedDocument.RecordId
            ouItem.ParentId = mostRecentlyUsedDocument.ParentId
            ouItem.ParentType = mostRecentlyUsedDocument.ParentType
            ouItem.FileId = mostRecentlyUsedDocument.FileId
            ouItem.Number = mostRecentlyUsedDocument.Number
            ouItem.CheckedOutTo = mostRecentlyUsedDocument.CheckedOutTo
            ' Some source and target names differ: CheckedOutToUserId goes to CheckedOutToId here,
            ' and CreatedBy goes to CreatedById further down.
            ouItem.CheckedOutToId = mostRecentlyUsedDocument.CheckedOutToUserId
            ouItem.MinorVersion = mostRecentlyUsedDocument.MinorVersion
            ouItem.MajorVersion = mostRecentlyUsedDocument.MajorVersion
            ouItem.IsOffline = mostRecentlyUsedDocument.IsOffline
            ouItem.Title = mostRecentlyUsedDocument.Title
            ouItem.ItemName = mostRecentlyUsedDocument.DisplayName
            ouItem.Description = mostRecentlyUsedDocument.Description
            ouItem.TypeName = mostRecentlyUsedDocument.TypeName
            ouItem.Link = mostRecentlyUsedDocument.Link
            ouItem.LinkType = mostRecentlyUsedDocument.LinkType
            ouItem.OfflineState = mostRecentlyUsedDocument.OfflineState
            ouItem.ReadOnlyExtension = mostRecentlyUsedDocument.ReadOnlyExtension
            ouItem.Extension = mostRecentlyUsedDocument.Extension
            ouItem.TypeId = mostRecentlyUsedDocument.TypeId
            ouItem.FileSize = mostRecentlyUsedDocument.FileSize
            ouItem.HasAttachment = mostRecentlyUsedDocument.HasAttachment
            ouItem.HasAttachments = mostRecentlyUsedDocument.HasAttachments
            ouItem.LastEdited_LocalTime = mostRecentlyUsedDocument.LastEdited_LocalTime
            ouItem.Created_LocalTime = mostRecentlyUsedDocument.Created_LocalTime
            ouItem.DocumentType = mostRecentlyUsedDocument.DocumentType
            ouItem.CreatedById = mostRecentlyUsedDocument.CreatedBy
            ouItem.StatusId = mostRecentlyUsedDocument.StatusId
            ouItem.IsLetterMergeSourceShortcut = mostRecentlyUsedDocument.IsLetterMergeSourceShortcut
            ouItem.IsUsedAsLetterMergeSource = mostRecentlyUsedDocument.IsUsedAsLetterMergeSource
            ouItem.Summary = mostRecentlyUsedDocument.Summary
            ouItem.FileStatusId = mostRecentlyUsedDocument.FileStatusId
            ouItem.PACReferenceId = mostRecentlyUsedDocument.PACReferenceId
            ouItem.Locked = mostRecentlyUsedDocument.Locked
            ouItem.ParentFileIsLocked = mostRecentlyUsedDocument.ParentFileIsLocked
            ouItem.SigningRoleTypeId = mostRecentlyUsedDocument.SigningRoleTypeId
            ouItem.SkipRequestSigningForm = mostRecentlyUsedDocument.SkipRequestSigningForm
            ouItem.SkipSigningMarkerEditor = mostRecentlyUsedDocument.SkipSigningMarkerEditor
            ouItem.CertifiedBySigning = mostRecentlyUsedDocument.CertifiedBySigning
            ouItem.IsInProcessSigning = mostRecentlyUsedDocument.IsInProcessSigning
            ouItem.EnvelopesSubStatusesBitSum = mostRecentlyUsedDocument.EnvelopesSubStatusesBitSum
            ouItem.IsInFavourites = mostRecentlyUsedDocument.IsInFavourites
            ouItem.CheckOutDate = mostRecentlyUsedDocument.CheckOutDate
            ouItem.CheckOutDate_LocalTime = mostRecentlyUsedDocument.CheckOutDate_LocalTime
            ouItem.Image = mostRecentlyUsedDocument.Image
            ouItem.UseAsSource = mostRecentlyUsedDocument.UseAsSource
            ouItem.IsPublishedOnExternalSite = mostRecentlyUsedDocument.IsPublishedOnExternalSite
            ouItem.AgendaItemId = mostRecentlyUsedDocument.AgendaItemId
            ' AgendaItemId is always copied, but the agenda object, FamilyAgendaItemId and
            ' ResponsibleUserName are filled only when the id is positive and AgendaItem(False)
            ' returns something. Otherwise they keep their defaults.
            If mostRecentlyUsedDocument.AgendaItemId > 0 AndAlso mostRecentlyUsedDocument.AgendaItem(False) IsNot Nothing Then
                ouItem.AgendaItem = mostRecentlyUsedDocument.AgendaItem(False)
                ouItem.FamilyAgendaItemId = mostRecentlyUsedDocument.AgendaItem(False).FamilyAgendaItemId
                ouItem.ResponsibleUserName = mostRecentlyUsedDocument.AgendaItem(False).ResponsibleUserName
            End If
            ouItem.DateTaken = mostRecentlyUsedDocument.DateTaken

            'OneDrive-----------------------------------------------------------------
            ouItem.OneDriveId = mostRecentlyUsedDocument.OneDriveId
            ouItem.ETag = mostRecentlyUsedDocument.ETag
            Return ouItem
        End Function

        ''' <summary>
        ''' Builds a File-type OUItem from the start page's recent-files list. The default of -1
        ''' uses SelectedFile instead of a row index, and any other value is passed to
        ''' GetFileByRowIndex.
        ''' </summary>
        Public Function ConvertStartUpFileToOUItem(Optional row As Integer = -1) As OUItem
            If StartUpPage Is Nothing OrElse StartUpPage.MostRecentlyUsedFile Is Nothing Then Return Nothing
            Dim mostRecentlyUsedFile As MostRecentlyUsedFile
            If row = -1 Then
                mostRecentlyUsedFile = StartUpPage.MostRecentlyUsedFile.SelectedFile
            Else
                mostRecentlyUsedFile = StartUpPage.MostRecentlyUsedFile.GetFileByRowIndex(row)
            End If
            If mostRecentlyUsedFile Is Nothing Then Return Nothing

            Dim ouItem As New OUItem
            ouItem.Type = NodeType.File
            ouItem.Id = mostRecentlyUsedFile.RecordId
            ouItem.ParentId = mostRecentlyUsedFile.ParentId
            ouItem.ParentType = mostRecentlyUsedFile.ParentType
            ouItem.Number = mostRecentlyUsedFile.Number
            ouItem.ItemName = mostRecentlyUsedFile.DisplayName
            ouItem.Title = mostRecentlyUsedFile.Title
            ouItem.DisplayNamePattern = mostRecentlyUsedFile.DisplayNamePattern
            ouItem.Description = mostRecentlyUsedFile.Description
            ouItem.TypeName = mostRecentlyUsedFile.TypeName
            ouItem.TypeId = mostRecentlyUsedFile.TypeId
            ' Status fills both StatusId and FileStatusId. FileId goes to FileFileId, not to
            ' FileId as in the document conversion.
            ouItem.StatusId = mostRecentlyUsedFile.Status
            ouItem.IsOffline = mostRecentlyUsedFile.IsOffline
            ouItem.OfflineState = mostRecentlyUsedFile.OfflineState
            ' A recent-file entry always becomes a non-shortcut item, so CheckFileOUItem applies
            ' its file rules to it, not its shortcut rules.
            ouItem.IsShortCut = False
            ouItem.FileStatusId = mostRecentlyUsedFile.Status
            ouItem.FileFileId = mostRecentlyUsedFile.FileId
            ouItem.CreatedById = mostRecentlyUsedFile.CreatedBy
            ouItem.Summary = mostRecentlyUsedFile.Summary
            ouItem.HasShortcut = mostRecentlyUsedFile.HasShortcut
            ouItem.HasWebPage = mostRecentlyUsedFile.HasWebPage
            ouItem.PACReferenceId = mostRecentlyUsedFile.PACReferenceId
            ouItem.HasAgendaFolder = mostRecentlyUsedFile.HasAgendaFolder
            ouItem.Locked = mostRecentlyUsedFile.Locked
            ouItem.SynchronizeSource = mostRecentlyUsedFile.SynchronizeSource
            ouItem.IsInFavourites = mostRecentlyUsedFile.IsInFavourites
            Return ouItem
        End Function

#End Region

#Region "Refresh RibbonBar after activating OUTreeExplorerForm"

        ''' <summary>
        ''' Ribbon state for an organizational unit. Properties follows CanViewPropertiesOfItem with
        ''' the unit's permission.
        ''' </summary>
        Private Sub CheckOUOUItem(ouItem As OUItem)
            Dim permission As ClientObjects.Permission = CommonFunctions.OuPermission(ouItem.Id)
            Dim propertiesButtonEnabled As Boolean = CanViewPropertiesOfItem(ouItem, permission)
            SetPropertiesButtonEnabled(Me.PropertiesButtonItem, propertiesButtonEnabled)

            ' Delete needs EDIT_ORGANIZATON_UNIT and DependencyCache reporting the unit as not in
            ' use. Because And does not short-circuit, the dependency lookup runs even when the
            ' permission is missing.
            If permission.HasPermission(Enums.Function.EDIT_ORGANIZATON_UNIT) = True And Not Functions.DependencyCache.InUse(My.MyApplication.Provider, NodeType.OrgUnit, Common.MyApplication.DependenceList, ouItem.Id, "") Then
                DeleteButtonItem.Enabled = True
            Else
                DeleteButtonItem.Enabled = False
            End If

            ' Share is switched on, while offline, synchronize, media folder, agenda folder and
            ' signing are switched off whatever the permission.
            SetEnabledControlsWithChildren(ShareButtonItem, True, False, False, True)
            TakeOfflineButtonItem.Enabled = False
            SynchronizeGroupButtonItem.Enabled = False

            NewMediaFolderButtonItem.Enabled = False
            NewAgendaFolderButtonItem.Enabled = False

            ' MediaTabItem can be Nothing, so it is checked before use; the recycle bin tab is
            ' always hidden here.
            If MediaTabItem IsNot Nothing Then MediaTabItem.Visible = False
            RecycleBinRibbonTabItem.Visible = False

            RequestSigningButtonItem.Enabled = False
            ' Either the unit's own OU log permission or the general system log permission is
            ' enough to enable View Log.
            ViewLogButtonItem.Enabled = (permission.HasPermission(Enums.Function.VIEW_OUS_LOG) OrElse CommonFunctions.GeneralPermission.HasPermission(Enums.Function.GENERAL_SYSTEM_LOG))

        End Sub

        ''' <summary>
        ''' Follows CheckOUOUItem, but uses the folder permission, EDIT_ORGANIZATION_SUBFOLDERS and
        ''' the OrgFolder dependency key, and also enables Refresh. View Log is still based on
        ''' VIEW_OUS_LOG.
        ''' </summary>
        Private Sub CheckOUFolderOUItem(ouItem As OUItem)
            Dim permission = CommonFunctions.OuFolderPermission(ouItem.Id)

            RefreshButtonItem.Enabled = True

            Dim propertiesButtonEnabled As Boolean = CanViewPropertiesOfItem(ouItem, permission)
            SetPropertiesButtonEnabled(Me.PropertiesButtonItem, propertiesButtonEnabled)

            If permission.HasPermission(Enums.Function.EDIT_ORGANIZATION_SUBFOLDERS) = True And Not Functions.DependencyCache.InUse(My.MyApplication.Provider, NodeType.OrgFolder, Common.MyApplication.DependenceList, ouItem.Id, "") Then
                DeleteButtonItem.Enabled = True
            Else
                DeleteButtonItem.Enabled = False
            End If

            SetEnabledControlsWithChildren(ShareButtonItem, True, False, False, True)
            TakeOfflineButtonItem.Enabled = False
            SynchronizeGroupButtonItem.Enabled = False

            NewMediaFolderButtonItem.Enabled = False
            NewAgendaFolderButtonItem.Enabled = False

            If MediaTabItem IsNot Nothing Then MediaTabItem.Visible = False
            RecycleBinRibbonTabItem.Visible = False

            RequestSigningButtonItem.Enabled = False
            ViewLogButtonItem.Enabled = (permission.HasPermission(Enums.Function.VIEW_OUS_LOG) OrElse CommonFunctions.GeneralPermission.HasPermission(Enums.Function.GENERAL_SYSTEM_LOG))
        End Sub

        ''' <summary>
        ''' Ribbon state for a file folder. Folders in the discarding recycle bin get a fixed,
        ''' mostly disabled state and return before any permission is fetched.
        ''' </summary>
        Private Sub CheckFileFolderOUItem(ouItem As OUItem)
            If ouItem.InDiscardingRecycleBin Then
                RefreshButtonItem.Enabled = True
                SetPropertiesButtonEnabled(Me.PropertiesButtonItem, False)
                DeleteButtonItem.Enabled = False
                SetEnabledControlsWithChildren(ShareButtonItem, False, False, False, True)
                SetEnabledControlsWithChildren(PdfButtonItem, False, False, True, True)
                TakeOfflineButtonItem.Enabled = False
                SynchronizeGroupButtonItem.Enabled = False

                NewMediaFolderButtonItem.Enabled = False
                NewAgendaFolderButtonItem.Enabled = False
                FolderFileButtonItem.Enabled = False
                NewEmailFolderButtonItem.Enabled = False
                RecycleBinRibbonTabItem.Visible = False

                RequestSigningButtonItem.Enabled = False
                ViewLogButtonItem.Enabled = False
                Exit Sub
            End If


            ' This permission is used only for the media folder and View Log buttons; the
            ' Properties check is passed Nothing in its place.
            Dim permission As ClientObjects.Permission = CommonFunctions.FileFolderPermission(ouItem.Id)

            RefreshButtonItem.Enabled = True

            ' enable or disable button [Properties] according to permission
            Dim propertiesButtonEnabled As Boolean = CanViewPropertiesOfItem(ouItem, Nothing)
            SetPropertiesButtonEnabled(Me.PropertiesButtonItem, propertiesButtonEnabled)

            'enagle delete folder if folder is not used in relation or if folder is not locked
            If (Functions.DependencyCache.InUse(My.MyApplication.Provider, NodeType.FileFolder, Common.MyApplication.DependenceList, ouItem.Id, "")) OrElse ouItem.LockedOrParentFileLocked Then
                DeleteButtonItem.Enabled = False
            Else
                DeleteButtonItem.Enabled = True
            End If

            ' Items in the discarding recycle bin have already returned above, so here only a
            ' RecycleBin folder type turns Share off.
            If ouItem.FolderType = Fundamentals.Model.FileFolder.FolderTypes.RecycleBin OrElse ouItem.InDiscardingRecycleBin Then
                SetEnabledControlsWithChildren(ShareButtonItem, False, False, False, True)
            Else
                SetEnabledControlsWithChildren(ShareButtonItem, True, False, False, True)
            End If
            SetEnabledControlsWithChildren(PdfButtonItem, False, False, True, True)
            ' Compose PDF is allowed only when the folder has no PAC reference (PACReferenceId =
            ' 0) and the user is not an admin. The PDF group button follows it, so PACReferenceId
            ' 5 disables both. ShowOnlyComposePDF runs only when it is enabled.
            Dim composePdfButtonEnabled As Boolean = ouItem.PACReferenceId = 0 AndAlso Not Common.MyApplication.Provider.IsAdmin
            ComposePdfButtonItem.Enabled = composePdfButtonEnabled
            PdfButtonItem.Enabled = ComposePdfButtonItem.Enabled
            If ComposePdfButtonItem.Enabled = True Then ShowOnlyComposePDF()
            TakeOfflineButtonItem.Enabled = False
            SynchronizeGroupButtonItem.Enabled = False
            NewMediaFolderButtonItem.Enabled = permission.HasPermission(Enums.Function.ADD_SUBFOLDER_TO_FILEFOLDER)
            NewAgendaFolderButtonItem.Enabled = False

            ' enable or disable button [Folder/File]  according to permission
            If Not ouItem.FolderType = Fundamentals.Model.FileFolder.FolderTypes.Normal Then
                FolderFileButtonItem.Enabled = False
            End If

            If Not ouItem.FolderType = Fundamentals.Model.FileFolder.FolderTypes.Normal AndAlso Not ouItem.FolderType = Fundamentals.Model.FileFolder.FolderTypes.MailArchive Then
                NewEmailFolderButtonItem.Enabled = False
            End If

            RecycleBinRibbonTabItem.Visible = False

            RequestSigningButtonItem.Enabled = False
            ViewLogButtonItem.Enabled = (permission.HasPermission(Enums.Function.VIEW_FILE_FOLDERS_LOG) OrElse CommonFunctions.GeneralPermission.HasPermission(Enums.Function.GENERAL_SYSTEM_LOG))
        End Sub

        ''' <summary>
        ''' Ribbon state for a file, or a shortcut to a file. The user-defined menu is refreshed
        ''' first, before the buttons are set.
        ''' </summary>
        Private Sub CheckFileOUItem(ouItem As OUItem)

            Dim permission As ClientObjects.Permission = CommonFunctions.FilePermission(ouItem.Id)

            RefreshUserDefinedMenuOrgRibbonBar(ouItem)

            ' The folder buttons are updated only for File items while a tree explorer is current;
            ' otherwise they keep their earlier state. An agenda folder also needs the agenda
            ' module license and the file not to have one already.
            If ouItem.Type = NodeType.File AndAlso CurrentOUTreeExplorer IsNot Nothing Then
                If permission.HasPermission(Enums.Function.ADD_SUBFOLDER_TO_FILEFOLDER) Then
                    NewMediaFolderButtonItem.Enabled = True
                Else
                    NewMediaFolderButtonItem.Enabled = False
                End If

                If Not ouItem.HasAgendaFolder AndAlso My.Application.License.HasModule(License.LicenseType.AgendaModule) AndAlso permission.HasPermission(Enums.Function.ADD_SUBFOLDER_TO_FILEFOLDER) Then
                    NewAgendaFolderButtonItem.Enabled = True
                Else
                    NewAgendaFolderButtonItem.Enabled = False
                End If
            End If

            RecycleBinRibbonTabItem.Visible = False

            If MediaTabItem IsNot Nothing Then
                MediaTabItem.Visible = False
            End If

            ' enable or disable button [Properties] according to permission
            If ouItem.Discarded Then
                ' A discarded file allows only Refresh among these buttons; Properties, View Log
                ' and Share are switched off.
                SetPropertiesButtonEnabled(Me.PropertiesButtonItem, False)
                ViewLogButtonItem.Enabled = False
                SetEnabledControlsWithChildren(ShareButtonItem, False, False, False, True)
                RefreshButtonItem.Enabled = True
            Else
                Dim propertiesButtonEnabled As Boolean = CanViewPropertiesOfItem(ouItem, permission)
                SetPropertiesButtonEnabled(Me.PropertiesButtonItem, propertiesButtonEnabled)
                ViewLogButtonItem.Enabled = (permission.HasPermission(Enums.Function.VIEW_FILES_LOG) OrElse CommonFunctions.GeneralPermission.HasPermission(Enums.Function.GENERAL_SYSTEM_LOG))
                ' For a general archive, Share is left as an earlier call set it.
                If Not ouItem.IsGeneralArchive Then
                    SetEnabledControlsWithChildren(ShareButtonItem, True, False, False, True)
                End If
            End If

            ' enable or disable button [DeleteButton] according to permission
            If Not ouItem.IsShortCut Then ' es un file
                ' For a real file, Delete is off for a general archive or a locked file. Otherwise
                ' it needs EDIT_FILES, no dependency in use, and a file that is not discarded.
                If ouItem.IsGeneralArchive OrElse ouItem.Locked Then ' si es archivo general
                    DeleteButtonItem.Enabled = False ' delete button disable
                ElseIf permission.HasPermission(Enums.Function.EDIT_FILES) AndAlso
                    Not Functions.DependencyCache.InUse(My.MyApplication.Provider, NodeType.File, Common.MyApplication.DependenceList, ouItem.Id, "") Then ' si es un file
                    If ouItem.Discarded = True Then
                        DeleteButtonItem.Enabled = False
                    Else
                        DeleteButtonItem.Enabled = Not ouItem.Locked
                    End If
                Else
                    DeleteButtonItem.Enabled = False
                End If
            Else 'es un shortcut
                ' For a shortcut, Delete needs the shortcut-manage permission, permission to
                ' manage the parent through FileStatus, and neither the shortcut nor its parent
                ' file locked. AndAlso stops at the first condition that fails.
                TakeOfflineButtonItem.Enabled = False
                SynchronizeGroupButtonItem.Enabled = False
                Dim permissionOUShortCutManage As Boolean = CommonFunctions.CheckShortCutManagePermissions(ouItem)
                DeleteButtonItem.Enabled = permissionOUShortCutManage AndAlso Fundamentals.Model.FileStatus.Object_CanManageFile(Common.MyApplication.Provider, ouItem.ParentType, ouItem.ParentId, True, Nothing) AndAlso Not ouItem.Locked AndAlso Not CheckParentFileIsLocked()
            End If

            ' enable or disable buttons [PDF] and [PDFOptions] according to permission
            SetEnabledControlsWithChildren(PdfButtonItem, False, False, True, True)


            ' Same rule as for file folders, with the extra condition that the item is not in the
            ' discarding recycle bin.
            Dim composePdfButtonEnabled As Boolean = ouItem.PACReferenceId = 0 AndAlso Not Common.MyApplication.Provider.IsAdmin AndAlso Not ouItem.InDiscardingRecycleBin
            ComposePdfButtonItem.Enabled = composePdfButtonEnabled
            PdfButtonItem.Enabled = ComposePdfButtonItem.Enabled
            If ComposePdfButtonItem.Enabled = True Then ShowOnlyComposePDF()

            RequestSigningButtonItem.Enabled = False
        End Sub

        ''' <summary>
        ''' Ribbon state for a letter-merge source document. Document share items are hidden, the
        ''' organization actions and PDF groups are disabled, and the version buttons follow the
        ''' document permission.
        ''' </summary>
        Private Sub CheckLetterMergeSource(ouItem As OUItem)
            ShowDocumentRelatedSharedButtonItems(False)
            SetEnabledControlsWithChildren(OrganizationActionItemContainer, False, True, True, True)
            SetEnabledControlsWithChildren(PdfButtonItem, False, True, True, True)
            RefreshButtonItem.Enabled = True
            Dim permission = CommonFunctions.DocumentPermission(ouItem.Id)
            ShowVersionButtonItemSetParameters(ouItem, permission)


            ' enable or disable button [View Log] according to permission
            ViewLogButtonItem.Enabled = (permission.HasPermission(Enums.Function.VIEW_DOCUMENTS_LOG) OrElse CommonFunctions.GeneralPermission.HasPermission(Enums.Function.GENERAL_SYSTEM_LOG))
            RequestSigningButtonItem.Enabled = False

            If Not ouItem.IsNotJournalizedDailyMailDocument Then permission = CommonFunctions.DocumentPermission(ouItem.Id)
            ' Check Out needs all of these to hold. A document that is not a journalized
            ' daily-mail document also needs EDIT_OWNS. For example, a document whose Id is
            ' already a key in OpenedDocuments cannot be checked out again.
            CheckOutButtonItem.Enabled = Not Common.MyApplication.Provider.IsAdmin AndAlso
                    Not ouItem.IsTemplateReference AndAlso
                    (ouItem.IsNotJournalizedDailyMailDocument OrElse permission.HasPermission(Enums.Function.EDIT_OWNS)) AndAlso
                    Not ouItem.ReadOnlyExtension AndAlso
                    Not Common.MyApplication.OpenedDocuments.ContainsKey(ouItem.Id) AndAlso
                    Not ouItem.IsNativeDocument AndAlso
                    Not Document.IsDocumentRegistration(ouItem.DocumentType) AndAlso
                    ouItem.PACReferenceId = 0 AndAlso Not ouItem.LockedOrParentFileLocked
        End Sub

        ''' <summary>
        ''' Sets the Enabled property directly, without SetPropertiesButtonEnabled, and turns off
        ''' Delete, signing and Share. All other ribbon controls keep their earlier state.
        ''' </summary>
        Private Sub CheckDocumentInDiscardingRecycleBin(ouItem As OUItem)
            PropertiesButtonItem.Enabled = False

            DeleteButtonItem.Enabled = False

            RequestSigningButtonItem.Enabled = False
            SetEnabledControlsWithChildren(ShareButtonItem, False, False, False, True)


        End Sub

#End Region

    End Class
End Namespace
