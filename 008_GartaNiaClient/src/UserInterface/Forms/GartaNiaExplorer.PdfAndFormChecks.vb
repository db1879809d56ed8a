' Decides which PDF ribbon buttons are shown and enabled for the current explorer selection, and
' which delete, properties and sharing actions apply to form folders, form data and multi-item
' selections. The single-selection and multi-selection PDF routines both use
' CheckOUItemToOptimizePdf for the Compress button and ComposePdf_IsOUTreeSelectedNodeAllow to
' limit Compose to certain tree nodes. CanDeleteOUItem is the per-item delete rule used by the
' form-folder check and, for folder folders, by the multi-selection check. The code reads shared
' form state throughout: the OUItem property, the selected OUTree node, PermissionCashe and the
' ribbon button items it sets.
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.SuperGrid
Imports GartaNia.Client.UserInterface
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports System.ComponentModel
Imports System.Threading
Imports GartaNia.Client.UI
Imports GartaNia.Client.Common
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.UI.GartaniaTreeView.DragDrop
Imports System.Deployment.Application
Imports GartaNia.Functions.Language
Imports System.Media
Imports GartaNia.Client.UserInterface.BaseClasses
Imports DevComponents.DotNetBar.Controls
Imports GartaNia.Client.Classes
Imports GartaNia.Client.Classes.DialogResultNew
Imports GartaNia.Client.Objects
Imports SettingValueFunctions
Imports GartaNia.Client.ClientObjects
Imports GartaNia.Client.Integration.Integrator

Namespace UserInterface.Forms

    Partial Public Class GartaNiaExplorer
        Inherits FormBase
        Implements IMessageFilter, IHiddableForm, IHotKeysDefinable


#Region "Properties"

#Region "PDF Properties"

        ''' <summary>
        ''' Works out the PDF buttons for several selected rows. Each flag starts at a neutral value
        ''' and is folded over the rows. ShowAsPdf, Combine and Compose act as "all rows allow it".
        ''' CopyAsPdf acts as "any row allows it". Once an AND-style flag turns False it stays
        ''' False, because it is only reassigned while it is still True. The two ByRef flags pass
        ''' the outcome back to the caller.
        ''' </summary>
        Private Sub ManagePDFitemsForMultipleDocumentsSelection(ByRef CombineDocuments_Allowed As Boolean, ByRef ComposeDocuments_Allowed As Boolean)

            ' Uses the visible list: the OU tree explorer first, then the search results. If
            ' neither is visible, the method returns before changing any button or either ByRef
            ' flag.
            Dim currentOuListView As OUTreeExplorer = Nothing

            If (Not CurrentOUTreeExplorer Is Nothing) AndAlso CurrentOUTreeExplorer.Visible Then
                currentOuListView = CurrentOUTreeExplorer
            ElseIf (Not _ListSearchResults Is Nothing) AndAlso _ListSearchResults.Visible Then
                currentOuListView = _ListSearchResults
            Else
                Return
            End If

            Dim ShowAsPdf_Allowed As Boolean = True
            Dim CopyAsPdf_Allowed As Boolean = False
            Dim currentOuItem As OUItem
            CombineDocuments_Allowed = True
            ComposeDocuments_Allowed = True
            ' Compress is shown only if every selected row passes CheckOUItemToOptimizePdf; the
            ' check stops running after the first failure.
            Dim optimizePdfIsVisible = True ' will be visible if at least ony one docymesnt can be converted to pdf else not visible

            For Each row As DataGridViewRow In currentOuListView.OUTreeExplorerDataGridView.SelectedRows
                ' Relies on grid row indexes lining up with positions in the binding source, so a
                ' selected row maps to the OUItem bound at the same index.
                currentOuItem = CType(currentOuListView.OUItemListBindingSource(row.Index), OUItem)
                If optimizePdfIsVisible Then optimizePdfIsVisible = CheckOUItemToOptimizePdf(currentOuItem)
                Dim currentOuItemHasCheckInPermission As Boolean = True
                Dim isInWorkVersion As Boolean = False
                ' Version 0.0 counts as a work version and never has check-in rights. Version 0.x
                ' with x > 0 needs either CheckIn or PACCheckin permission. Any major version
                ' above 0 keeps the assumed check-in right.
                If currentOuItem.MajorVersion = 0 Then
                    If currentOuItem.MinorVersion = 0 Then
                        currentOuItemHasCheckInPermission = False
                        isInWorkVersion = True
                    ElseIf (currentOuItem.MinorVersion > 0) AndAlso (Not PermissionCashe.HasPermission(currentOuItem.Id, TableId.tDocument, [Function].CheckIn)) AndAlso (Not PermissionCashe.HasPermission(currentOuItem.Id, TableId.tDocument, [Function].PACCheckin)) Then
                        currentOuItemHasCheckInPermission = False
                    End If
                End If

                ' Example: with two rows, one at 0.0 and one at 1.0 that CanConvertToPdf, this
                ' value is False and then True. ShowAsPdf ends False and CopyAsPdf ends True.
                Dim currentConvertingDocumentToPDFIsEnabled = currentOuItemHasCheckInPermission AndAlso currentOuItem.CanConvertToPdf()
                'all in workversion, means, conversion to pdf has no effect for all selected files
                If ShowAsPdf_Allowed Then
                    ShowAsPdf_Allowed = currentConvertingDocumentToPDFIsEnabled
                End If
                'at least one in workversion, and at least one in version > 0 results to - convert to pdf enabled
                If Not CopyAsPdf_Allowed Then
                    CopyAsPdf_Allowed = currentConvertingDocumentToPDFIsEnabled
                End If
                'check all selected files for share pdf
                If CombineDocuments_Allowed AndAlso Not (Document2PDFConvertor.PdfConvertor.SupportedFormats.Contains(currentOuItem.Extension.ToLower()) Or currentOuItem.Extension.ToLower().Contains("pdf")) Then
                    CombineDocuments_Allowed = False
                End If

                If ComposeDocuments_Allowed Then
                    Dim currentComposeDocumentsIsEnabled As Boolean = GartaNia.Functions.Document.IsPdfComposerAvailableForDocument(currentOuItem.
                        Extension.ToLower())
                    ' A work-version row skips the permission test and relies only on composer
                    ' support for its extension. A released row without check-in rights blocks
                    ' Compose outright.
                    If (Not isInWorkVersion) AndAlso (Not currentOuItemHasCheckInPermission) Then
                        ComposeDocuments_Allowed = False
                    Else
                        ComposeDocuments_Allowed = currentComposeDocumentsIsEnabled
                    End If
                    ' Compose is narrowed again by the selected tree node on every row where it is
                    ' still allowed.
                    ComposePdf_IsOUTreeSelectedNodeAllow(ComposeDocuments_Allowed)
                End If

                'compose -> must not be inside an agenda folder 
                If currentOuItem.AgendaItemId > 0 Then
                    ComposeDocuments_Allowed = False
                    CombineDocuments_Allowed = False
                End If
            Next
            SharePdfButtonItem.Visible = True
            ShowAsPdfButtonItem.Visible = ShowAsPdf_Allowed
            ' Convert to PDF is always hidden when more than one row is selected.
            ConvertToPdfButtonItem.Visible = False ' does not work for multiple selected items
            CopyAsPdfButtonItem.Visible = CopyAsPdf_Allowed
            ComposePdfButtonItem.Visible = ComposeDocuments_Allowed
            CombinePdfButtonItem.Visible = CombineDocuments_Allowed

            ' Compress is enabled only when the Adobe API optimize setting is configured, and only
            ' when it will be visible; otherwise its Enabled state is left as it was.
            If optimizePdfIsVisible Then
                CompressPdfButtonItem.Enabled = Setting.Values.
                    IsAdobeAPISettConfiguredToOptimizePDF()
            End If
            CompressPdfButtonItem.Visible = optimizePdfIsVisible
            'Disable contact and circulation portal button (not implemented jet)
            PortalPDFLinkToCBButton.Visible = False
            PortalPDFLinkToContactButton.Visible = False
            PdfUAButtonItem.Visible = False

        End Sub

        ''' <summary>
        ''' Returns True only for a document or file-folder document with a "pdf" extension that is
        ''' not locked, not checked out, whose user holds CheckOut permission, and whose licence
        ''' includes the OptimizePDF module. Each check returns False as soon as it fails, so a
        ''' Nothing item or an empty extension never reaches the later checks.
        ''' </summary>
        Private Function CheckOUItemToOptimizePdf(currentOuItem As OUItem) As Boolean
            If (currentOuItem Is Nothing) Then Return False
            If (currentOuItem.Type <> NodeType.tDocument) AndAlso (currentOuItem.Type <> NodeType.tFileFolderDocument) Then Return False

            If String.IsNullOrEmpty(currentOuItem.Extension()) OrElse (Not currentOuItem.Extension().ToLower().Contains("pdf")) Then
                Return False
            End If

            If currentOuItem.Locked Then Return False

            If currentOuItem.CheckedOutToId > 0 Then Return False

            If Not PermissionCashe.HasPermission(currentOuItem.Id, TableId.tDocument, [Function].CheckOut) Then Return False

            If Not My.Application.License.HasModule(Global.GartaNia.Fundamentals.Model.License.LicenseType.OptimizePDF) Then Return False
            Return True
        End Function

        ''' <summary>
        ''' Sets the PDF buttons for one selected item. Compose is overwritten by the extension
        ''' test. Combine is only narrowed from the value the caller passes in, so a False coming in
        ''' stays False. The outcome for both is passed back through the ByRef flags.
        ''' </summary>
        Private Sub ManagePDFitemsForSingleDocumentSelection(extension As String, ByRef ComposeDocuments_Allowed As Boolean, ByRef CombineDocuments_Allowed As Boolean)

            Dim PdfUA_Allowed = GartaNia.Functions.Document.IsPdfUAAvailableForDocument(extension.ToLower)

            ' The extension is lowered before each library lookup, so "DOCX" and "docx" give the
            ' same result.
            ComposeDocuments_Allowed = GartaNia.Functions.Document.IsPdfComposerAvailableForDocument(extension.ToLower)
            ComposePdf_IsOUTreeSelectedNodeAllow(ComposeDocuments_Allowed)
            ComposePdfButtonItem.Visible = ComposeDocuments_Allowed

            ' Uses the form's current OUItem rather than the extension parameter, so the caller
            ' must have set OUItem to the selected item first.
            Dim optimizePdfIsVisible = CheckOUItemToOptimizePdf(OUItem)


            If optimizePdfIsVisible Then
                CompressPdfButtonItem.Enabled = Setting.Values.
                    IsAdobeAPISettConfiguredToOptimizePDF()
            End If
            CompressPdfButtonItem.Visible = optimizePdfIsVisible


            ' Uses the same supported-format-or-pdf rule as the multi-selection path, applied to
            ' OUItem's extension.
            If CombineDocuments_Allowed AndAlso Not (Document2PDFConvertor.PdfConvertor.SupportedFormats.Contains(OUItem.Extension.ToLower()) Or OUItem.Extension.ToLower().Contains("pdf")) Then
                CombineDocuments_Allowed = False
            End If
            CombinePdfButtonItem.Visible = CombineDocuments_Allowed

            Dim permission As ClientObjects.Permission

            ' Permission is loaded only for items that are not unjournalized daily-mail documents.
            ' The OrElse checks below skip it for those items, so it is never read when it was not
            ' loaded.
            If Not OUItem.IsNotJournalizedDailyMailDocument Then
                permission = CommonFunctions.DocumentPermission(OUItem.Id)
            End If

            Dim CheckInAllowed As Boolean = True

            ' Convert to PDF needs all of the following: the item is not a template reference; it
            ' has check-in and check-out rights unless it is a daily-mail item; it is not open in
            ' this application; it is not native and not a document registration; it has no PAC
            ' reference; and neither it nor its parent file is locked.
            Dim ConvertToPdf_Allowed = (Not OUItem.IsTemplateReference) AndAlso (CheckInAllowed) AndAlso (OUItem.IsNotJournalizedDailyMailDocument OrElse permission.HasPermission([Function].CheckIn)) AndAlso ((OUItem.IsNotJournalizedDailyMailDocument OrElse permission.HasPermission([Function].CheckOut)) AndAlso (Not MyApplication.OpenedDocuments.ContainsKey(OUItem.Id)) AndAlso (Not OUItem.IsNativeDocument) AndAlso (Not Document.IsDocumentRegistration(OUItem.DocumentType)) AndAlso (OUItem.PACReferenceId = 0)) AndAlso (Not OUItem.LockedOrParentFileLocked)
            ' The extension group picks the button set. The three Office Open XML groups show
            ' share, show, copy and the portal links. Other convertible non-PDF formats hide the
            ' portal links. Anything else, including PDFs, hides every conversion button.
            If DocumentExtension.IsExtensionInGroup(extension.ToLower, DocumentExtension.ExtensionGroup.OfficeOpenXml) Then
                ' Office 2007, 2010
                SharePdfButtonItem.Visible = True
                ShowAsPdfButtonItem.Visible = True
                ' Agenda items never get Convert to PDF, even when every other condition allows
                ' it.
                ConvertToPdfButtonItem.Visible = ConvertToPdf_Allowed And Not OUItem.AgendaItemId > 0
                CopyAsPdfButtonItem.Visible = True

                PortalPDFLinkToCBButton.Visible = True
                PortalPDFLinkToContactButton.Visible = True
            ElseIf DocumentExtension.IsExtensionInGroup(extension.ToLower, DocumentExtension.ExtensionGroup.Excel2007) Then
                ' Excel 2007, 2010
                SharePdfButtonItem.Visible = True
                ShowAsPdfButtonItem.Visible = True
                ConvertToPdfButtonItem.Visible = ConvertToPdf_Allowed And Not OUItem.AgendaItemId > 0
                CopyAsPdfButtonItem.Visible = True
                PortalPDFLinkToCBButton.Visible = True
                PortalPDFLinkToContactButton.Visible = True
            ElseIf DocumentExtension.IsExtensionInGroup(extension.ToLower, DocumentExtension.ExtensionGroup.Powerpoint2007) Then
                ' Powerpoint 2007, 2010
                SharePdfButtonItem.Visible = True
                ShowAsPdfButtonItem.Visible = True
                ConvertToPdfButtonItem.Visible = ConvertToPdf_Allowed And Not OUItem.AgendaItemId > 0
                CopyAsPdfButtonItem.Visible = True
                PortalPDFLinkToCBButton.Visible = True
                PortalPDFLinkToContactButton.Visible = True
            ElseIf (Document2PDFConvertor.PdfConvertor.SupportedFormats.Contains(extension.ToLower)) And (Not extension.ToLower.Contains("pdf")) Then
                ' all other convertable formats
                SharePdfButtonItem.Visible = True
                ShowAsPdfButtonItem.Visible = True
                ConvertToPdfButtonItem.Visible = ConvertToPdf_Allowed And Not OUItem.AgendaItemId > 0
                CopyAsPdfButtonItem.Visible = True
                PortalPDFLinkToCBButton.Visible = False
                PortalPDFLinkToContactButton.Visible = False
            Else
                'rooms
                SharePdfButtonItem.Visible = False
                ShowAsPdfButtonItem.Visible = False
                ConvertToPdfButtonItem.Visible = False
                CopyAsPdfButtonItem.Visible = False
                PortalPDFLinkToCBButton.Visible = False
                PortalPDFLinkToContactButton.Visible = False
            End If

            If PdfUA_Allowed Then
                PdfUAButtonItem.Visible = True
            Else
                PdfUAButtonItem.Visible = False
            End If

            ' The PDF menu stays enabled while at least one of these five sub-buttons is visible.
            ' Show, Copy and Convert do not count toward this.
            PdfButtonItem.Enabled = ComposePdfButtonItem.Visible OrElse
            CombinePdfButtonItem.Visible OrElse CompressPdfButtonItem.Visible OrElse
            SharePdfButtonItem.Visible OrElse PdfUAButtonItem.Visible

        End Sub

        ' the currently selected OuItem minumum reference level
        Private Sub ComposePdf_IsOUTreeSelectedNodeAllow(ByRef composeDocuments_Allowed As Boolean)
            If composeDocuments_Allowed = False Then Return

            Dim isOvertreeSelectedNode As Boolean = False

            If OUTree.SelectedNode IsNot Nothing AndAlso OUTree.SelectedNode.Tag IsNot Nothing Then

                If TypeOf OUTree.SelectedNode.Tag Is Nodes.FileFolder Then
                    If TypeOf OUTree.SelectedNode.Tag Is Nodes.FileFolder Then
                        isOvertreeSelectedNode = True
                    End If
                ElseIf TypeOf OUTree.SelectedNode.Tag Is Nodes.File Then
                    isOvertreeSelectedNode = True
                ElseIf TypeOf OUTree.SelectedNode.Tag Is Nodes.VirtualNode Then
                    'the compose-feature is not activated when creating a new filefolder inside an agenda temlpate
                    Dim node = TryCast(OUTree.SelectedNode.Tag, Nodes.VirtualNode)

                    If node IsNot Nothing AndAlso node.Parent = 57 Then
                        isOvertreeSelectedNode = True
                    End If
                End If
            End If

            composeDocuments_Allowed = isOvertreeSelectedNode

        End Sub

#End Region

        ''' <summary>
        ''' Finds the file that holds the current OUItem through its parent, then reports that
        ''' file's Locked flag. A file-folder parent is the file id itself. A folder-folder parent
        ''' and a shortcut's parent document are loaded to read their FileId. Any other parent type,
        ''' or a load that returns Nothing, leaves fileId at 0, and the result is unlocked.
        ''' </summary>
        Private Function CheckParentFileIsLocked() As Boolean
            Dim locked As Boolean = False
            Dim fileId As Integer = 0
            If OUItem.ParentType = NodeType.tFileFolder Then
                fileId = OUItem.ParentId
            ElseIf OUItem.ParentType = NodeType.tFolderFolder Then
                ' Filefolder or FolderFolder Document
                Dim ff As GartaNia.Fundamentals.Model.FileFolder = Fundamentals.Model.FileFolder.LoadById(MyApplication.Provider, OUItem.ParentId, False)
                If Not ff Is Nothing Then
                    fileId = ff.FileId
                End If
            ElseIf OUItem.ParentType = NodeType.tDocument Then
                ' ShortCut
                Dim doc As Document = Document.LoadById(MyApplication.Provider, OUItem.ParentId, False, False, False, False, False, False, False)
                If Not doc Is Nothing Then
                    fileId = doc.FileId
                End If
            End If

            If fileId > 0 Then
                Dim parentFile As File = File.LoadById(MyApplication.Provider, fileId, False, False, True, True, False, False)
                If Not parentFile Is Nothing Then
                    locked = parentFile.Locked
                End If
            End If
            Return locked
        End Function

#End Region

        ''' <summary>
        ''' Administrators always get False. For other users, the user-level value of the
        ''' AllowCreatingDocumentRegistrations drop-down decides: Never gives False, and every other
        ''' option gives True.
        ''' </summary>
        Private Function AllowCreatingDocumentRegistrations() As Boolean
            If MyApplication.Provider.IsAdmin Then
                Return False
            End If

            Dim MyAllowDR As Setting.SettingDropDownItemNew
            Dim CastResult As Setting.DropDownValueNew = CType(GartaNia.Fundamentals.Model.Settings.AllSettings(Setting.SettingEnum.Document_AllowCreatingDocumentRegistrations).Value, Setting.DropDownValueNew)
            Dim Result As Boolean
            MyAllowDR = CastResult.Value(Setting.TypeSetting.User)

            Select Case MyAllowDR
                Case Setting.SettingDropDownItemNew.Never
                    Result = False
                Case Else
                    Result = True
            End Select

            Return Result
        End Function

        'Always for formfolder or pacfolder
        Private Sub CheckFormFolderOUItem(ouItem As OUItem)
            RefreshWorkFlowForms()

            Dim canView = CanViewPropertiesOfItem(ouItem, CommonFunctions.FormFolderPermission(ouItem.Id))

            SetPropertiesButtonEnabled(PropertiesButtonItem, canView)

            DeleteButtonItem.Enabled = CanDeleteOUItem(ouItem) AndAlso (Not ouItem.LockedOrParentFileLocked)
            TakeOfflineButtonItem.Enabled = False
            SynchronizeGroupButtonItem.Enabled = False
            RecycleBinRibbonTabItem.Visible = False
            RequestSigningButtonItem.Enabled = False
            'ShareButtonItem = sharning enabled / disabled
            SetEnabledControlsWithChildren(ShareButtonItem, False, False, True, True)

        End Sub

        ''' <summary>
        ''' Form data takes its permission from the parent form folder, because ParentId is used for
        ''' the lookup. Delete depends only on the DeleteEmptyForm right, not on CanDeleteOUItem.
        ''' </summary>
        Private Sub CheckFormDataOUItem(ouItem As OUItem)
            Dim accessFormfolder As ClientObjects.Permission = CommonFunctions.FormFolderPermission(ouItem.ParentId)
            Dim canView = CanViewPropertiesOfItem(ouItem, accessFormfolder)
            SetPropertiesButtonEnabled(PropertiesButtonItem, canView)
            'User can delete only empty form when he has THAT priveliege
            DeleteButtonItem.Enabled = accessFormfolder.HasPermission([Function].DeleteEmptyForm)
            TakeOfflineButtonItem.Enabled = False
            SynchronizeGroupButtonItem.Enabled = False
            RecycleBinRibbonTabItem.Visible = False
            RequestSigningButtonItem.Enabled = False
        End Sub

        ''' <summary>
        ''' An item that is locked, or whose parent file is locked, can never be deleted. Beyond
        ''' that, each node type has its own rule. Types not listed here default to deletable. The
        ''' permission parameter is not read by the rules below.
        ''' </summary>
        Public Function CanDeleteOUItem(ouItem As OUItem, Optional permission As ClientObjects.Permission = Nothing) As Boolean
            Dim canDelete As Boolean = False

            If ouItem.LockedOrParentFileLocked Then Return False

            Select Case ouItem.Type
                Case NodeType.tFileFolder
                    ' users can pass in a permisssion
                    If PermissionCashe.HasPermission(ouItem.Id, TableId.tFileFolder, [Function].DeleteFileFolder) _
                        AndAlso Not GartaNia.Functions.DependencyCache.InUse(MyApplication.Provider, NodeType.tFileFolder, MyApplication.DependenceList, ouItem.Id) Then
                        canDelete = True
                    End If

                Case NodeType.tFolderFolder, NodeType.tNativeDoc
                    ' Native documents are checked against the dependency cache under the
                    ' tFolderFolder node type.
                    If Not GartaNia.Functions.DependencyCache.InUse(MyApplication.Provider, NodeType.tFolderFolder, MyApplication.DependenceList, ouItem.Id) _
                        AndAlso Not ouItem.LockedOrParentFileLocked Then
                        canDelete = True
                    End If

                Case NodeType.tDocument, NodeType.tFileFolderDocument
                    ' The user has the privilage to remove a document from the lock list (cbFirmenarchiv and Filefolder and Documents   2)
                    If (ouItem.ParentType = NodeType.tSubject) AndAlso (ouItem.ParentId = 48) Then
                        DeleteButtonItem.Enabled = False
                    Else
                        If ouItem.Deleted Then
                            Return False
                        End If

                        ' A shortcut can be deleted without any document permission. Other
                        ' documents go through CommonFunctions.CheckDocumentDeletePermissions.
                        If ouItem.IsShortCut Then

                            canDelete = True
                        Else
                            canDelete = CommonFunctions.CheckDocumentDeletePermissions(ouItem)
                        End If
                    End If
                Case NodeType.tForm
                    'The user must not have any opend forms
                    If Not GartaNia.Functions.DependencyCache.InUse(My.MyApplication.Provider, NodeType.tForm, MyApplication.DependenceList, ouItem.Id, "") _
                        AndAlso CommonFunctions.FormFolderPermission(ouItem.Id).HasPermission([Function].FormFolder_Delete) Then
                        canDelete = True
                    End If
                Case NodeType.tFree
                    If Not GartaNia.Functions.DependencyCache.InUse(MyApplication.Provider, NodeType.tFree, MyApplication.DependenceList, ouItem.Id) Then
                        canDelete = True
                    End If
                Case NodeType.tPublicFolder
                    If Not GartaNia.Functions.DependencyCache.InUse(MyApplication.Provider, NodeType.tPublicFolder, MyApplication.DependenceList, ouItem.Id) Then
                        canDelete = True
                    End If
                Case NodeType.tLink
                    canDelete = False
                Case NodeType.tGartaNiaLiveLink
                    canDelete = False
                Case NodeType.AgendaTemplateFile
                    canDelete = True
                ' Returns True right away, so the final return is skipped.
                Case NodeType.VirtualHtmlFile
                    'special case, this is only for the GartaNiaGroup node
                    Return True

                Case NodeType.AgendaTemplate
                    canDelete = True
                Case Else
                    canDelete = True
            End Select
            Return canDelete
        End Function

        'recalculate enable states of control, always when an item is selected or deselected
        Private Sub CheckMultipleSelection(ouItem As OUItem)
            CheckMultipleSelection_DisableScript()

            ' With no current explorer, only the initial call above has any effect.
            If CurrentExplorer Is Nothing Then Return
            Dim filteredOUItems As GartaNiaObjectList(Of OUItem) = GetSelectedOUItems_GartaNiaList()

            ' Every type-based permission below, except for links, also requires that the
            ' selection is homogeneous. A mixed selection disables Delete in those branches.
            Dim typeIsHomogeneous = IsSelectionHomogeneous(GetSelectedOUItems(), False)
            '----------------
            ' Delete
            '----------------
            If ouItem.Type = NodeType.AgendaTemplate Then
                DeleteButtonItem.Enabled = typeIsHomogeneous AndAlso PermissionCashe.HasPermission(filteredOUItems, [Function].DeleteEmptyForm)
            ElseIf ouItem.Type = NodeType.tFileFolder Then

                'Deletion of file is not allowed when it is contained in the locked list
                Dim deleteAllowed As Boolean = True
                ' One general-archive file folder in the selection is enough to disable Delete for
                ' the whole selection.
                For Each item In filteredOUItems
                    If item.IsGeneralArchive Then
                        deleteAllowed = False
                        Exit For
                    End If
                Next

                DeleteButtonItem.Enabled = deleteAllowed AndAlso typeIsHomogeneous AndAlso PermissionCashe.HasPermission(filteredOUItems, [Function].DeleteFileFolder)

            ElseIf ouItem.Type = NodeType.tFolderFolder Then
                If typeIsHomogeneous Then
                    'For a FolderFolder or NativeDoc Folder:
                    '    Assume the allow delete is true
                    '    For all selected items Do
                    '        If deleting is not allowed for one selected item Then
                    '            Set allowDelete = No Exit ForNext
                    Dim deleteAllowed As Boolean = True
                    ' Applies CanDeleteOUItem to each selected item and stops at the first one
                    ' that cannot be deleted. Example: if the second of three items is locked, the
                    ' loop stops there and Delete is disabled.
                    For Each currentOUItem As OUItem In filteredOUItems
                        If (Not CanDeleteOUItem(currentOUItem, PermissionCashe.GetPermission(currentOUItem))) Then
                            deleteAllowed = False
                            Exit For
                        End If
                    Next
                    DeleteButtonItem.Enabled = deleteAllowed
                End If
            ElseIf ouItem.Type = NodeType.tLink OrElse ouItem.Type = NodeType.tGartaNiaLiveLink OrElse ouItem.Type = NodeType.VirtualHtmlFile Then
                ' Links, live links and virtual HTML files are never deletable in a multiple
                ' selection.
                DeleteButtonItem.Enabled = False
            ElseIf ouItem.Type = NodeType.tPublicFolder Then
                DeleteButtonItem.Enabled = typeIsHomogeneous AndAlso PermissionCashe.HasPermission(filteredOUItems, [Function].DeletePublicFolder)
            ElseIf ouItem.Type = NodeType.tFree Then
                DeleteButtonItem.Enabled = typeIsHomogeneous AndAlso PermissionCashe.HasPermission(filteredOUItems, [Function].DeleteFree)
            End If
        End Sub
    End Class
End Namespace
