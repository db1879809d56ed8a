' Handles key presses on the explorer form in a fixed order. First it looks up the hot key actions
' configured for the pressed key data and dispatches each one, giving the media ribbon panel the
' first chance when the media tab is shown and checked. Next come fixed key combinations: document
' copy, debug and performance windows, send mail, cut/copy/paste, the Start button and address
' book delete. Any step can end processing by exiting, usually after setting e.Handled. Steps that
' neither exit nor handle the key let the user-defined menu hot keys and the key tip refresh run
' last. A shared helper decides whether object cut, copy and paste are allowed.
#Region "Option"

Option Strict On
Option Explicit On

#End Region

#Region "Imports"

Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.SuperGrid
Imports DevComponents.AdvTree

Imports GartaNia.Fundamentals
Imports GartaNia.Client.UserInterface.Common
Imports GartaNia.Client.UserInterface.ExplorerControls
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Client.UserInterface.Common.SearchControls
Imports GartaNia.Client.Common.Constants
Imports GartaNia.Client.UserInterface.Common.Filters
Imports GartaNia.Client.UserInterface.Description
Imports GartaNia.Client.Service
Imports GartaNia.Client.UserInterface.Common.Enums
Imports GartaNia.Client.UserInterface.Common.Comparers
Imports GartaNia.Client.UserInterface.Projects
Imports GartaNia.Client.UserInterface.StartUp
Imports GartaNia.Client.UserInterface.Contact
Imports GartaNia.Client.UserInterface.ApplicationClipboard


Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Organisations

Imports DN = GartaNia.Fundamentals.Model.Organisations.DN

Imports GartaNia.Fundamentals.Model.HotKeys
Imports GartaNia.Fundamentals.Model.CopyCutMove
Imports DevComponents.DotNetBar.Controls
Imports GartaNia.Fundamentals.Model.CopyCutPaste
Imports GartaNia.Fundamentals.Model.Dms
Imports GartaNia.Fundamentals.Model.Nuntio
Imports GartaNia.Functions.CopyCutPasteMoveOperations

Imports ActionExtension = GartaNia.Client.ActionModel.Action
Imports GartaNia.Fundamentals.Model.Security
Imports GartaNia.Client.UserInterface.Forms.Dialogs
Imports GartaNia.Client.UserInterface.Description.DocumentActions
Imports GartaNia.Client.UserInterface.Forms.DefaultTabs
Imports GartaNia.Client.Pivot
Imports GartaNia.Client.UserInterface.DebugInformation
Imports GartaNia.Client.UserInterface.Command
Imports GartaNia.Client.UserInterface.MediaManagement
Imports GartaNia.Client.UserInterface.JobManagement
Imports GartaNia.Client.Folder
Imports GartaNia.Client.UserInterface.Forms.Filters
Imports GartaNia.Client.ActionModel.OrganizationActions
Imports Nuntio = GartaNia.Client.UserInterface.Forms.Nuntio
Imports GartaNia.Client.UserInterface.Forms.AvailableUsers
Imports GartaNia.Client.UserInterface.LabelManagement
Imports GartaNia.Fundamentals.Model.LabelManagement

#End Region

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer

    Inherits BaseClasses.FormBase

#Region "HotKeys"

#Region "Enums"

    ''' <summary>
    ''' Defines what Explorer Type should be refreshed after RestoreDocument action.
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum ExplorerTypeForRefreshAfterRestoreDoc
        ''' <summary>
        ''' No refresh is needed; this is the starting value before any restored document is
        ''' checked.
        ''' </summary>
        None = 0
        ''' <summary>
        ''' The restore branch refreshes the OU tree explorer grid and scrolls it to the first item
        ''' when this value is set.
        ''' </summary>
        OUTreeExplorerType = 1
        ''' <summary>
        ''' The restore branch reloads the media explorer list when this value is set.
        ''' </summary>
        MediaExplorerType = 2
    End Enum

#End Region

    ''' <summary>
    ''' Resolves the concrete action and executes it.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GartaNiaExplorer_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        ' While an inline name editor is open, no hot key runs, so typing in the editor is never
        ' turned into commands.
        If IsNameEditorShown() Then Exit Sub

        ' One key combination can be bound to several actions. Each action in the list is tried in
        ' order until one exits the handler.
        Dim listHotKeyActions As List(Of HotKeyEditedItemKey) = HotKey.GetListActionsByKeyEventArgsNew(CInt(e.KeyData))

        If listHotKeyActions IsNot Nothing AndAlso listHotKeyActions.Count > 0 Then
            For Each hk As HotKeyEditedItemKey In listHotKeyActions
                ' When the media tab is active, the media panel gets each action first. If it
                ' handles the key, the general cases below are skipped.
                If Me.MediaTabItem IsNot Nothing AndAlso MediaTabItem.Visible AndAlso Me.MediaTabItem.Checked AndAlso hk.Action <> HotKey.HotKeyAction.None Then
                    MediaRibbonPanel_KeyDown(sender, e, hk) ' Check and Try to execute Hotkeys for MediaRibbonPanel:'
                    If e.Handled Then
                        Exit Sub
                    End If
                End If

                ' Cases that neither exit nor set Handled let the loop go on to the next bound
                ' action and then to the fixed key checks further down.
                Select Case hk.Action
                    Case HotKey.HotKeyAction.ShowThePortalPage
                        ' While a modal form is open, this case does nothing and processing
                        ' continues with the next action.
                        If Not My.MyApplication.ExistsOpenModalForm() Then
                            ShowFrontPage()
                            ' Suppressing the key press stops the control from sounding the system
                            ' beep for the unhandled key.
                            e.SuppressKeyPress = True 'Added in order not to sound after esc keypress
                            e.Handled = True
                            Exit Sub
                        End If
                    Case HotKey.HotKeyAction.AddNewExplorerWindow
                        If Not My.MyApplication.ExistsOpenModalForm() Then
                            My.Application.CreateNewInstanceOfGartaNiaExplorer(Nothing, Nothing)
                            e.Handled = True
                            Exit Sub
                        End If
                    Case HotKey.HotKeyAction.ShowClipBoard
                        SelectClipboardNode()
                        e.Handled = True
                    ' Search is refused while focus is inside a document preview, in either the
                    ' current explorer or the start-up page, so the preview keeps the keystroke.
                    Case HotKey.HotKeyAction.Search
                        Dim canSearch As Boolean = True
                        If My.MyApplication.ExplorerManager.CurrentExplorer IsNot Nothing AndAlso My.MyApplication.ExplorerManager.CurrentExplorer.FocusIsInDocumentPreview Then
                            canSearch = False
                        ElseIf Me.StartUpPage IsNot Nothing AndAlso Me.StartUpPage.FocusIsInDocumentPreview Then
                            canSearch = False
                        End If
                        If canSearch Then
                            QuickSearchButtonItem_Click(Nothing, Nothing)
                            e.Handled = True
                        End If
                        ' The handler exits even when search was refused, so no later check sees
                        ' this key.
                        Exit Sub

                    Case HotKey.HotKeyAction.RestoreDocument
                        ' restoredDocs counts successful restores for the notice. docRestored
                        ' records whether any restored item was added to the OU list, which gates
                        ' the refresh afterwards.
                        Dim restoredDocs As Integer = 0
                        Dim docRestored As Boolean = False
                        Dim explType As ExplorerTypeForRefreshAfterRestoreDoc = ExplorerTypeForRefreshAfterRestoreDoc.None
                        Dim refreshView As Boolean = False

                        Dim deletedDoc As GartaNia.Client.ActionModel.MixedObjectsAction.DocumentDeleteManager.DeletedDocument
                        ' The loop drains the delete manager: CutFirst removes one entry per pass
                        ' until Count reaches zero. Entries that fail to restore are still removed
                        ' and are not retried.
                        While GartaNia.Client.ActionModel.MixedObjectsAction.DocumentDeleteManager.Count > 0
                            deletedDoc = GartaNia.Client.ActionModel.MixedObjectsAction.DocumentDeleteManager.CutFirst
                            If deletedDoc IsNot Nothing AndAlso Document.RestoreDocument(GartaNia.Client.Common.MyApplication.Provider, deletedDoc.DocumentId, deletedDoc.ParentId, CType(deletedDoc.ParentTypeId, NodeType)) Then
                                restoredDocs += 1
                                ' Once refreshView becomes True it stays True, so the helper is
                                ' only asked until the first restored document needs a refresh.
                                ' explType is passed with it and nothing else here assigns it, so
                                ' the later refresh choice depends on what the helper leaves
                                ' there.
                                If refreshView = False Then refreshView = RestoreDocument_IsCurrentExplorerShouldBeRefreshed(deletedDoc, explType)
                                ' A document restored under any parent other than a mail folder is
                                ' added to the OU list, but only when a view refresh is wanted.
                                If deletedDoc.ParentTypeId <> CInt(NodeType.MailFolders) And refreshView = True Then
                                    AddItemToOUList(deletedDoc.DocumentId, NodeType.MailFolders)
                                    docRestored = True
                                ElseIf deletedDoc.ParentTypeId = CInt(NodeType.MailFolders) Then
                                    ' Deleted Documet Restored into Document. Just File Should be refreshed.
                                    Dim doc As Nodes.Document = Nodes.Document.Create(Document.LoadById(GartaNia.Client.Common.MyApplication.Provider, deletedDoc.ParentId, False, False, False, False, False, False, False))
                                    My.MyApplication.ExplorerManager.OUTreeExplorer.RefreshItem(doc.Id, doc.NodeType, False)
                                    My.MyApplication.ExplorerManager.OUTreeExplorer.ExploreAttachments(doc, True, True)
                                    My.MyApplication.ExplorerManager.OUTreeExplorer.Focus()
                                End If
                            End If
                        End While

                        ' For example, with three queued deletions of which two restore, the
                        ' notice label receives "2". With none restored, the no-document label is
                        ' shown instead.
                        If restoredDocs > 0 Then
                            GartaNia.Client.ActionModel.MixedObjectsAction.ShowNotifyAboutRestoreEx(Label.GetLabel("@General_XDocumentsRestored", restoredDocs.ToString()), My.Resources.document_ok_32x32)
                            ' The list refresh runs only if at least one restored document took
                            ' the add-to-OU-list path.
                            If docRestored = True AndAlso refreshView = True Then
                                ' The explorer to refresh is chosen by explType. The agenda list
                                ' is scrolled to its top whenever an agenda explorer exists.
                                If Me.OUTreeExplorer IsNot Nothing AndAlso explType = ExplorerTypeForRefreshAfterRestoreDoc.OUTreeExplorerType Then
                                    OUTreeExplorer.RefreshGrid(True, False, FavouritesListFilter.Favorites, False)
                                    OUTreeExplorer.EnsureItemVisibility(0)
                                End If
                                If MediaExplorer IsNot Nothing And explType = ExplorerTypeForRefreshAfterRestoreDoc.MediaExplorerType Then
                                    MediaExplorer.RefreshList()
                                End If
                                If Me.AgendaExplorer IsNot Nothing Then
                                    AgendaExplorer.AgendaItemsExplorer.EnsureItemVisibility(0)
                                End If
                            End If
                        Else
                            GartaNia.Client.ActionModel.MixedObjectsAction.ShowNotifyAboutRestoreEx(Label.GetLabel("@NoDocForRestore"), My.Resources.document_ok_32x32)
                        End If

                        e.Handled = True
                        Exit Sub

                    ' Advanced search is raised only if the visible contact group explorer also
                    ' has focus. Otherwise search-in is used, unless the start-up page's recently
                    ' used list is active. The case does not exit, so later checks still run.
                    Case HotKey.HotKeyAction.ContactSearch
                        If Not My.MyApplication.ExplorerManager.ContactGroupExplorer Is Nothing AndAlso My.MyApplication.ExplorerManager.ContactGroupExplorer.Visible Then
                            If My.MyApplication.ExplorerManager.ContactGroupExplorer.Focused Then ABAdvancedSearchButtonItem.RaiseClick(eEventSource.Code)
                        ElseIf StartUpPage Is Nothing OrElse Not StartUpPage.MostRecentlyUsedFile.IsActive Then
                            SearchInButtonItem_Click(Nothing, Nothing)
                        End If

                    Case HotKey.HotKeyAction.AddFolder
                        Dim node As Nodes.NodeBase = GetSelectedNode()

                        ' Contact groups, mail folders and project basket folders, or no selection
                        ' at all, end the handler without marking the key handled.
                        If node Is Nothing OrElse (Not node Is Nothing AndAlso _
                                    (node.NodeType = NodeType.ContactGroup OrElse _
                                    node.NodeType = NodeType.MailFolders OrElse _
                                    (node.NodeType = NodeType.FileFolder AndAlso CType(node, Nodes.FileFolder).FolderType = Fundamentals.Model.FileFolder.FolderTypes.ProjectBasket))) Then
                            Exit Sub
                        End If

                        ActivateSearchPanel(node, True)

                    Case HotKey.HotKeyAction.ShowDocumentProperty
                        ' In mail list mode the properties dialog covers all documents. Otherwise
                        ' properties open only when the OU tree is focused and has a selected
                        ' node.
                        If MailListButtonItem.Checked Then
                            'Click by hot key All document properties dialog
                            MailListShowDocumentProperties()
                            e.Handled = True
                            Exit Sub
                        Else
                            If Not OUTree Is Nothing AndAlso OUTree.Visible AndAlso OUTree.Focused Then
                                If Not OUTree.SelectedNode Is Nothing Then
                                    PropertiesButtonPerformAction(False)
                                End If
                            End If
                        End If

                    Case HotKey.HotKeyAction.DeleteObject
                        ' The concrete control is required to be checked: if it has focus then is should be executed the hot key action
                        If Not OUTree Is Nothing AndAlso OUTree.Visible AndAlso OUTree.Focused Then
                            If Not OUTree.SelectedNode Is Nothing Then
                                DeleteButtonPerformAction()
                                e.Handled = True
                                Exit Sub
                            End If
                        End If
                    Case HotKey.HotKeyAction.ShowCurrentDocument
                        ' In mail list mode the active version is shown. Otherwise the
                        ' specific-version helper runs with this action, and the key is marked
                        ' handled either way.
                        If MailListButtonItem.Checked Then
                            MailListShowDocumentActiveVersion()
                            e.Handled = True
                            Exit Sub
                        End If
                        HotKeyDown_Document_Model_ShowSpecificVersion(sender, e, hk.Action)
                        e.Handled = True
                        Exit Sub

                    Case HotKey.HotKeyAction.AddSelectedItemToFavouriteFolder

                        HotKeyDown_AddFafouriteExecute()
                        e.Handled = True
                        Exit Sub

                    Case HotKey.HotKeyAction.CollapseFolders
                        'Collapse respective folders’
                        CollapseFolders()
                        e.Handled = True
                        Exit Sub

                    Case HotKey.HotKeyAction.Send2Template

                        ' Sources are tried in this order: focused tree with a selection, the
                        ' explorer grid with selected items while the tree is unfocused, exactly
                        ' one selected row in the start-up page's recently used list, and finally
                        ' the ribbon button if it is enabled.
                        If Not OUTree Is Nothing AndAlso OUTree.Visible AndAlso OUTree.Focused AndAlso Not OUTree.SelectedNode Is Nothing Then
                            MailUsingTemplate(Nothing, Nothing)
                        ElseIf Not OUTreeExplorer Is Nothing AndAlso OUTreeExplorer.Visible AndAlso Not OUTree Is Nothing AndAlso Not OUTree.Focused AndAlso OUTreeExplorer.SelectedItems.Count > 0 Then
                            MailUsingTemplate(Nothing, Nothing)
                        ElseIf Not StartUpPage Is Nothing AndAlso StartUpPage.MostRecentlyUsedFile.IsActive AndAlso StartUpPage.MostRecentlyUsedFile.SelectedRowsCount = 1 Then
                            MailUsingTemplate(Nothing, Nothing)
                        ElseIf SendDocumentUsingTemplateButtonItem.Enabled Then
                            SendDocumentUsingTemplateButtonItem.RaiseClick()
                        End If
                        e.Handled = True
                        Exit Sub

                    Case HotKey.HotKeyAction.Send2ClipBoardAsLink
                        SendDocumentToClipboardButtonItem_Click(Nothing, e)
                        e.Handled = True
                        Exit Sub

                    Case HotKey.HotKeyAction.EditWebSpace
                        HotKeyDown_EditWebSpaceExecute()
                        e.Handled = True
                        Exit Sub

                    Case HotKey.HotKeyAction.OpenFavouriteSharedContent
                        ' The favourite action runs only when the selected tree node is the root
                        ' workspace folder. The handler exits in every case, even when nothing
                        ' ran.
                        If My.MyApplication.ExplorerManager.OUTree.SelectedNodeBase.NodeType = NodeType.WSFolder AndAlso My.MyApplication.ExplorerManager.OUTree.SelectedNodeBase.Id = CInt(ROOTWSFOLDER.Workspace) Then
                            Dim action As New ActionModel.FavouriteContentAction
                            action.Explorer = OUTreeExplorer
                            action.Job = Job.ADD_FOLDER_FAVOURITE
                            ActionBase_Execute(action)

                            e.Handled = True
                        End If
                        Exit Sub
                    Case HotKey.HotKeyAction.ExternalPublishSitePublishDocument
                        ExternalPublishDocument(hk)
                        e.Handled = True
                        Exit Sub
                    Case HotKey.HotKeyAction.ExternalPublishSiteRePublishDocument
                        ExternalRepublishDocument(hk)
                        e.Handled = True
                        Exit Sub
                    Case HotKey.HotKeyAction.ExternalPublishSiteUnPublishDocument
                        ExternalUnpublishDocument(hk)
                        e.Handled = True
                        Exit Sub
                    Case HotKey.HotKeyAction.SaveLocal
                        SaveToFileButtonItem_Click(Nothing, Nothing)
                        e.Handled = True
                        Exit Sub
                    Case HotKey.HotKeyAction.SendByEMail
                        SendByEmailButtonItem_Click(Nothing, Nothing)
                        e.Handled = True
                        Exit Sub

                    Case HotKey.HotKeyAction.Coo_SearchInMailList_ApplyBuiltFilters
                        ' Outside the organisation or media tab this case falls through. Inside
                        ' it, the five quick-filter jobs are passed to SendShortCut together.
                        If IsSelectedOrganisationOrMediaTab() Then
                            SendShortCut(Job.QUICK_APPLY_ACTIVITIES_FILTER, Job.QUICK_APPLY_PROJECT_ACTIVITIES_FILTER, Job.QUICK_APPLY_MAIL_FILTER, Job.QUICK_APPLY_LAB_FILTER, Job.QUICK_APPLY_TASK_FILTER)

                            e.Handled = True
                            Exit Sub
                        End If

                    Case HotKey.HotKeyAction.CopyToClipBoard
                        CopyToClipBoardButtonItem_Click(Nothing, Nothing)
                        e.Handled = True
                        Exit Sub

                    Case HotKey.HotKeyAction.SaveToWebSpace
                        SaveToURLButtonItem_Click(Nothing, Nothing)
                        e.Handled = True
                        Exit Sub

                    Case HotKey.HotKeyAction.ShowJobLog
                        ' This exits without setting Handled, so the key press still goes on to
                        ' the control.
                        HotKeyDown_ViewLogOfItem()
                        Exit Sub

                    Case HotKey.HotKeyAction.SendNumberToClipboardButton
                        SendNumberToClipboardButtonItem_Click(Nothing, e)
                        e.Handled = True
                        Exit Sub

                    Case HotKey.HotKeyAction.ShowSpecificVersion

                        HotKeyDown_Document_Model_ShowSpecificVersion(sender, e, hk.Action)
                        e.Handled = True
                        Exit Sub

                End Select

            Next
        End If

        ' Ctrl+D without Shift copies the selected documents. The job depends on the count: one
        ' gives COPY_DOCUMENT, more than one gives COPY_SEVERAL_DOCUMENTS.
        If e.Control AndAlso e.KeyCode = Keys.D AndAlso Not e.Shift Then
            Dim count As Integer = GetSelectedDocuments.Count
            If count > 0 Then
                Dim action As ActionModel.ActionBase = New ActionModel.ClipboardAction
                If count = 1 Then
                    action.Job = Job.COPY_DOCUMENT
                ElseIf count > 1 Then
                    action.Job = Job.COPY_SEVERAL_DOCUMENTS
                End If

                ' The action is filled from the selected OU item. An action whose Id is not
                ' positive is not executed and processing continues.
                GetActionBaseFromOUItem(action)

                If action IsNot Nothing AndAlso action.Id > 0 Then
                    Dim act As New ActionModel.Action(action)
                    act.Execute()

                    e.Handled = True
                    Exit Sub

                End If
            End If

        End If

        If e.Alt AndAlso e.Shift AndAlso e.KeyCode = Keys.D Then

            Dim isDebugFormOpened As Boolean = False
            ' Only one debug form is allowed: the open forms are scanned and a new one is shown
            ' only if none exists.
            For Each form As Form In My.Application.OpenForms
                If TypeOf form Is DebugForm Then
                    isDebugFormOpened = True
                    Exit For
                End If

            Next
            If Not isDebugFormOpened Then
                ShowDebugForm()
            End If
        End If

        '#7023
        If e.Control AndAlso e.Shift AndAlso e.KeyCode = Keys.I Then
            Dim debugModeEnabled As Boolean = False


            ' Debug mode comes from the web service provider or, failing that, from the presence
            ' of a named debug file.
            If Not debugModeEnabled Then debugModeEnabled = Fundamentals.Model.Providers.WebService.Provider.DebugMode

            If Not debugModeEnabled Then
                If Fundamentals.Model.General.Debug_CheckExistsDebugFile("DEBUG_1143320.txt") Then
                    debugModeEnabled = True
                End If
            End If

            If debugModeEnabled Then

                Dim strName As String = String.Empty

                If GartaNia.Client.Common.MyApplication.Provider.CurrentUser IsNot Nothing Then
                    strName = GartaNia.Client.Common.MyApplication.Provider.CurrentUser.Account.ToLower()
                End If

                ' The account is lowercased and then uppercased before comparing, so the match
                ' ignores case. Only that account also gets the test label on the actions bar.
                If Not String.IsNullOrEmpty(strName) AndAlso strName.ToUpper() = "QATESTER" Then
                    OrganizationMainActionsBar.Text = Label.GetLabel("@gia_testlabel")
                End If
                Dim tarrDebugDataInfoView As New DebugInfoViewer
                OpenForm(tarrDebugDataInfoView)
                e.Handled = True
                Exit Sub
            End If

        End If

        ' Ctrl+Shift+T without Alt, or Ctrl+Shift+Alt+U, opens the performance evaluation form
        ' through the helper, which receives the event args.
        If (e.Control AndAlso e.Shift AndAlso Not e.Alt AndAlso e.KeyCode = Keys.T) Or (e.Control AndAlso e.Shift AndAlso e.Alt AndAlso e.KeyCode = Keys.U) Then
            HotKeyDown_ShowPerformanceEvaluationForm(e)
        End If


        If e.Control AndAlso e.Shift AndAlso e.KeyCode = Keys.P Then
            Dim strName As String = String.Empty

            ' The same case-insensitive account check limits the modal performance test dialog to
            ' one account.
            If GartaNia.Client.Common.MyApplication.Provider.CurrentUser IsNot Nothing Then strName = GartaNia.Client.Common.MyApplication.Provider.CurrentUser.Account.ToLower()

            'allow this option only for a specific account
            If Not String.IsNullOrEmpty(strName) AndAlso strName.ToUpper() = "QATESTER" Then
                Dim tarrPerfomanceTest As New PerfomanceTest.PerformanceEvaluation
                tarrPerfomanceTest.ShowDialog()
            End If
        End If

        ' Shift and Alt are not excluded, and Handled is not set, so later checks still see this
        ' key.
        If e.Control AndAlso e.KeyCode = Keys.M Then
            ShowSendMailForm()
        End If

        ' A Windows clipboard file list or image is pasted from the Windows clipboard only while
        ' the application's own cut/copy/paste list is empty. Otherwise the standard paste below
        ' handles the key.
        If (e.Control AndAlso Not e.Shift AndAlso Not e.Alt AndAlso e.KeyCode = Keys.V) OrElse _
            (Not e.Control AndAlso e.Shift AndAlso Not e.Alt AndAlso e.KeyCode = Keys.Insert) Then
            '5.0.5.2 add shift+insert
            'Hotekys ctra+v and shift + insert 'Paste or paste as a pdf'.
            'This causes a problem with 'seach in listsearch'.
            If Clipboard.ContainsFileDropList OrElse Clipboard.ContainsImage Then

                If CopyCutPasteCache.CopyCutPasteList.Count = 0 Then
                    PerformCCPaction(Job.PASTE_FROM_WINDOWS_CLIPBOARD)
                    ' This exits without setting Handled.
                    Exit Sub
                End If
            End If
        End If

        If e.Control AndAlso Not e.Shift AndAlso Not e.Alt AndAlso e.KeyCode = Keys.X Then
            ' While the quick search box has focus, the key is left unhandled so the text box
            ' performs its own cut.
            If ParentFileControl.QuickSearchTextBoxIsFocused Then
                e.Handled = False
                Exit Sub
            Else
                If HotKeyDown_CanCutCopyOrPasteObject() Then
                    PerformCCPaction(Job.ADD_TO_CLIPBOARD_AND_CUT)
                    e.Handled = True
                    Exit Sub
                End If
            End If
        End If

        If (e.Control AndAlso Not e.Shift AndAlso Not e.Alt AndAlso e.KeyCode = Keys.C) OrElse _
            (e.Control AndAlso Not e.Shift AndAlso Not e.Alt AndAlso e.KeyCode = Keys.Insert) Then
            '5.0.5.2 add ctrl+insert
            'Hotekys ctra+c and ctrl + insert 'Copy object'.
            'This causes a problem with 'seach in listsearch'.
            If ParentFileControl.QuickSearchTextBoxIsFocused Then
                e.Handled = False
                Exit Sub
            Else
                ' The document preview copy handler gets the first chance. After that, focus
                ' inside a preview leaves the key unhandled so the preview copies its own
                ' selection.
                If HotKeyDown_DocumentPreview_CopyHandler(sender, e) Then Exit Sub
                If My.MyApplication.ExplorerManager.CurrentExplorer IsNot Nothing AndAlso My.MyApplication.ExplorerManager.CurrentExplorer.FocusIsInDocumentPreview Then
                    e.Handled = False
                    Exit Sub
                ElseIf HotKeyDown_CanCutCopyOrPasteObject() Then
                    PerformCCPaction(Job.ADD_TO_CLIPBOARD)
                    e.Handled = True
                    Exit Sub
                End If
            End If
        End If

        If (e.Control AndAlso Not e.Shift AndAlso Not e.Alt AndAlso e.KeyCode = Keys.V) OrElse _
            (Not e.Control AndAlso e.Shift AndAlso Not e.Alt AndAlso e.KeyCode = Keys.Insert) Then
            '5.0.5.2 add shift+insert
            'Hotekys ctra+v and shift + insert 'Paste object'.
            If HotKeyDown_CanCutCopyOrPasteObject() Then
                ' Standard paste is reached only when the Windows clipboard branch above did not
                ' exit.
                PerformCCPaction(Job.STD_PASTE_DOCUMENT)
                e.Handled = True
                Exit Sub
            End If
        End If

        ' Ctrl+Shift+V is checked separately because the plain paste checks require Shift to be up
        ' for V.
        If e.Control AndAlso e.Shift AndAlso Not e.Alt AndAlso e.KeyCode = Keys.V _
           AndAlso HotKeyDown_CanCutCopyOrPasteObject() Then
            'Hotekys crtl+shift+v 'Paste special’.
            PerformCCPaction(Job.PASTE_SPECIFIC_DOCUMENT)
            e.Handled = True
            Exit Sub
        End If


        If e.Control AndAlso e.Shift AndAlso e.Alt AndAlso e.KeyCode = Keys.R Then
            CommonFunctions.HotKeyDown_GetDebugInfo(Me, MainRibbon, e)
        End If


        ' Alt+F toggles the Start button menu between open and closed.
        If e.KeyCode = Keys.F AndAlso e.Alt Then
            'Expand Start button.
            StartButton.Expanded = Not StartButton.Expanded
        End If

        ' Delete runs the address book delete only on the address book tab and only while its
        ' button is visible and enabled.
        If Keys.Delete = e.KeyCode AndAlso Me.ABDeleteButtonItem.Visible AndAlso Me.ABDeleteButtonItem.Enabled AndAlso IsABTabActive() Then
            Me.ABDeleteButtonItem.RaiseClick()
            e.Handled = True
        End If
        ' User-defined menu hot keys are checked on every key press that reaches this point, even
        ' if an earlier step already handled it.
        ParentFileControlUserDefinedMenuHotKeyDown(sender, e)
        If Not e.Handled Then
            'check if focus is in List search result Not setting any key tips
            If IsListSearchResultSelected() Then
                RemoveKeyTips()
            Else
                SetKeyTips()
            End If
        End If
    End Sub

    ' RUB 1691 hot key for user defined menu
    Private Sub ParentFileControlUserDefinedMenuHotKeyDown(sender As Object, e As KeyEventArgs)
        Try
            ' A null event or a key value of zero stops the check before any lookup.
            If e Is Nothing OrElse e.KeyValue = 0 Then Exit Sub
            ' A lookup runs only when the parent file control shows its user-defined menu, the
            ' menu has items, and the hot key dictionary has an entry for the exact key data,
            ' modifiers included.
            If ParentFileControl.Visible AndAlso ParentFileControl.UserDefinedOrgButtonItem.Visible AndAlso
                ParentFileControl.ParentFileUserDefinedMenu IsNot Nothing AndAlso
                ParentFileControl.ParentFileUserDefinedMenu.ListItems IsNot Nothing AndAlso
                ParentFileControl.ParentFileUserDefinedMenu.ListItems.Count > 0 AndAlso
                ParentFileControl.UserDefinedMenuItemHotKeysDict IsNot Nothing AndAlso
                ParentFileControl.UserDefinedMenuItemHotKeysDict.ContainsKey(e.KeyData) Then
                Dim userDefinedMenuItemId As Integer = ParentFileControl.UserDefinedMenuItemHotKeysDict.Item(e.KeyData)
                ' The dictionary maps key data to a menu item id. Ids of zero or below are
                ' ignored.
                If userDefinedMenuItemId > 0 Then
                    Dim menuItem As Fundamentals.Model.Menu.UserDefinedMenuItem = ParentFileControl.GetUserDefinedMenuItemByMenuItemId(userDefinedMenuItemId)

                    If menuItem IsNot Nothing Then

                        ' A missing action means no task is defined for the menu item, and nothing
                        ' runs.
                        Dim action As ActionModel.ActionBase = GetActionBaseForUserDefinedMenuAction(menuItem)
                        If action IsNot Nothing Then
                            'Do not execute the action  if task is not defined i.e. UserDefinedMenuItem has not hot key defined
                            Dim extAct As New ActionExtension(action)
                            extAct.Execute()
                        End If


                    End If
                End If


            End If
        Catch ex As Exception
            ' Any exception is logged under this fixed method name and swallowed, so a failing
            ' menu action never breaks key handling on the form.
            Dim methodName As String = "134910"
            Fundamentals.Model.Log.LogException.MultipleLog(GartaNia.Client.Common.MyApplication.Provider, methodName, ex.ToString(), Fundamentals.Model.Log.ExceptionType.Error, False, 3)

        End Try
    End Sub

    ''' <summary>
    ''' RUB-1421 - Check if its possible to Cut,Copy or Paste objects.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function HotKeyDown_CanCutCopyOrPasteObject() As Boolean
        'RUB-1560 no Cut Copy Paste hotkey work for objects in Media Tabe
        Dim result As Boolean = False

        ' Allowed at once when the organisation or media tab is selected.
        result = IsSelectedOrganisationOrMediaTab()
        If result Then Return result

        ' Otherwise the result is allowed only when a hierarchy item explorer is selected, has a
        ' selected item, and is located in the communication lab. Every other case returns False.
        If IsHierarchyItemExplorerSelected AndAlso CurrentHierarchyItemExplorer.SelectedHierarchyItem IsNot Nothing Then
            If CurrentHierarchyItemExplorer.TypeLocateEn = HierarchyItemExplorer.TypeLocate.CommunicationLab Then result = True
        End If
        Return result
    End Function

#End Region


End Class
End Namespace
