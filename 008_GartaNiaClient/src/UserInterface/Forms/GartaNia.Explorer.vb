' Handles keyboard shortcuts on the main explorer form: adding the current selection to
' favourites, editing the web space of one selected file, opening an item's log, opening the
' performance evaluation form, and copying text selected in a document preview. Each handler first
' works out which pane or ribbon tab is in use from visibility, focus and selection. It then
' builds an action object, choosing its Job by whether one or several items are selected, and
' fills it through the GetActionBaseFrom helpers. The action goes to ActionBase_Execute, and
' DialogResult.Cancel means the key did nothing. ProcessCmdKey intercepts Shift+F10, Delete and F1
' before the base form handles them, and the OUTree KeyDown handler takes over Ctrl+A.
Imports DevComponents.DotNetBar.Metro.ColorTables
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports GartaNia.Client.ActionModel.Action
Imports GartaNia.Client.ActionModel
Imports GartaNia.Client.Common
Imports GartaNia.Client.CommonFunctions
Imports GartaNia.Client.ShellIntegration
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.UserInterface.Alert
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Contact
Imports GartaNia.Client.UserInterface.DocumentPreview
Imports GartaNia.Client.UserInterface.Favourite
Imports GartaNia.Client.UserInterface.Forms
Imports GartaNia.Client.UserInterface.Forms.Log
Imports GartaNia.Client.UserInterface.Forms.PerfomanceTest
Imports GartaNia.Client.UserInterface.Note
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Client.UserInterface.Search
Imports GartaNia.Client.UserInterface.StartUp
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Commands
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.UserCatalogue

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits FormBase
    Implements IMessageFilter, IHiddableForm, IHotKeysDefinable

#Region "Hot Keys"

#Region "Start Menu Items"

    ''' <summary>
    ''' Add to Favourites
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function HotKeyDown_AddFafouriteExecute() As DialogResult
        ' The selected main ribbon tab decides which pane's selection is read. A tab with no
        ' matching Case, or a Case whose conditions all fail, reaches End Function and returns
        ' DialogResult's zero value, not Cancel.
        Dim ribbonTabItemEnum As RibbonTabEnumItem = Me.GetRibbonTabEnumItemByMainRibbonSelectedTab()
        Select Case ribbonTabItemEnum
            Case RibbonTabEnumItem.StartUpTabItem, RibbonTabEnumItem.MediaTabItem 'Begin F5023

                ' Selection taken from the OU view; it is only used when the tree itself is not
                ' the focused control.
                Dim objOUItems As List(Of OUItem) = GetSelectedOUItems()

                ' A visible, focused tree with a selected node counts as exactly one item and
                ' skips the per-item checks below; its type is checked later in
                ' HotKeyDown_OUItemExecute and by the final CheckType.
                Dim ouTreeIsFocused As Boolean = Me.OUTree IsNot Nothing AndAlso Me.OUTree.Visible AndAlso Me.OUTree.Focused AndAlso Me.OUTree.SelectedNode IsNot Nothing

                'Get selected Items Count
                Dim count As Integer = 0
                If ouTreeIsFocused Then
                    count = 1
                ElseIf objOUItems IsNot Nothing AndAlso objOUItems.Count > 0 Then
                    ' One disqualifying item cancels the whole key. For example, with three items
                    ' selected where the second has a Journal parent, Cancel is returned and none
                    ' of the three is added.
                    For Each item As OUItem In objOUItems

                        'Begin F4254
                        'Don't show favourite add action if the selected item parent type is journal
                        If item.ParentType = NodeType.Journal Then
                            Return DialogResult.Cancel
                        End If

                        ' The Then branch is empty; only the Else counts, cancelling when the
                        ' item's type is not in FavouriteContentAction.AllowedNodeTypes.
                        If FavouriteContentAction.AllowedNodeTypes.Contains(item.Type) Then
                        Else
                            Return DialogResult.Cancel
                        End If
                        ''End F4254

                        ''Begin F4293
                        If item.FolderType = Fundamentals.Model.FileFolder.FolderTypes.SharedSaveBox Then
                            Return DialogResult.Cancel
                        End If
                        ''End F4293
                    Next
                    ' Reached only when every item passed the checks, so the count equals the
                    ' selection size.
                    count = objOUItems.Count
                End If

                ' Zero means no focused tree node and an empty or null selection, so there is
                ' nothing to add.
                If count < 1 Then
                    Return DialogResult.Cancel
                Else
                    Dim objAction As New FavouriteContentAction()
                    ' Two or more items select the multi add Job and exactly one selects the
                    ' single content add. HotKeyDown_OUItemExecute fills the remaining fields from
                    ' whichever pane it finds active.
                    If count > 1 Then
                        objAction.Job = Job.SERVER_FEVOUIRITE_ADD_MULTI
                    ElseIf count = 1 Then
                        objAction.Job = Job.SERVER_FEVOUIRITE_ADD_CONTENT
                    End If

                    'Call the relevant code (HotKeyDown_OUItemExecute)
                    Return Me.HotKeyDown_OUItemExecute(objAction)
                End If
            'End F5023

            Case RibbonTabEnumItem.OUTabItem

                ' Applies only when the active OU explorer is of the journal type and has a
                ' non-empty selection; otherwise the contact-group grid is tried next.
                If Me.IsOUExplorerSelectedAndFocused AndAlso Me.CurrentOUTreeExplorer.ExplorerType = ExplorerBase.ExplorerTypeEnum.ExplorerTypeJournal AndAlso
                  Me.CurrentOUTreeExplorer.SelectedItems IsNot Nothing AndAlso Me.CurrentOUTreeExplorer.SelectedItems.Count > 0 Then
                    'Begin F5023
                    Dim count As Integer = 0
                    If Me.CurrentOUTreeExplorer.SelectedItems IsNot Nothing Then

                        ' The same per-item rules as on the start-up tab: no Journal parent, an
                        ' allowed node type, and no shared save box folder.
                        For Each item As OUItem In Me.CurrentOUTreeExplorer.SelectedItems

                            'Begin F4254
                            'Don't show favourite add action if the selected item parent type is journal
                            If item.ParentType = NodeType.Journal Then
                                Return DialogResult.Cancel
                            End If

                            If FavouriteContentAction.AllowedNodeTypes.Contains(item.Type) Then
                            Else
                                Return DialogResult.Cancel
                            End If
                            ''End F4254

                            ''Begin F4293
                            If item.FolderType = Fundamentals.Model.FileFolder.FolderTypes.SharedSaveBox Then
                                Return DialogResult.Cancel
                            End If
                            ''End F4293
                        Next
                        count = Me.CurrentOUTreeExplorer.SelectedItems.Count
                    End If

                    Dim objOUAction As New FavouriteContentAction()
                    If count > 1 Then
                        objOUAction.Job = Job.SERVER_FEVOUIRITE_ADD_MULTI
                    ElseIf count = 1 Then
                        objOUAction.Job = Job.SERVER_FEVOUIRITE_ADD_CONTENT
                    End If

                    ' Several items are filled from the list; a single item is filled through
                    ' GetActionBaseFromOUItem.
                    If count > 1 Then
                        GetActionBaseFromListOUItems(objOUAction, Me.CurrentOUTreeExplorer.SelectedItems)
                    Else
                        GetActionBaseFromOUItem(objOUAction)
                    End If

                    ' The type written by the fill step must pass CheckType.
                    ' HotKeyDown_OUItemExecute then picks its source pane again by its own order
                    ' of checks before executing.
                    If objOUAction Is Nothing OrElse Not FavouriteContentAction.CheckType(objOUAction.Type) Then
                        Return DialogResult.Cancel
                    Else
                        Return HotKeyDown_OUItemExecute(objOUAction)
                    End If
                    'End F5023

                ElseIf Me.ContactGroupExplorer IsNot Nothing AndAlso Me.ContactGroupExplorer.Visible AndAlso Me.ContactGroupExplorer.ItemsGridView.Focused Then

                    ' Contacts selected in the focused contact-group grid.
                    Dim objContacts As ContactItemList = Nothing
                    If Me.ContactGroupExplorer IsNot Nothing Then
                        objContacts = Me.ContactGroupExplorer.GetSelected(True)
                    End If

                    ' An empty or null contact selection cancels.
                    If objContacts Is Nothing OrElse objContacts.Count = 0 Then
                        Return DialogResult.Cancel
                    Else

                        ' Contact favourites go straight to ActionBase_Execute, because
                        ' HotKeyDown_OUItemExecute has no branch for the contact grid.
                        Dim objAction As ActionBase = New FavouriteContentAction()
                        If objContacts.Count > 1 Then
                            objAction.Job = Job.SERVER_FEVOUIRITE_ADD_MULTI
                        ElseIf objContacts.Count = 1 Then
                            objAction.Job = Job.SERVER_FEVOUIRITE_ADD_CONTENT
                        End If
                        GetActionBaseFromContactGroupExplorer(objAction)

                        If objAction Is Nothing OrElse Not FavouriteContentAction.CheckType(objAction.Type) Then
                            Return DialogResult.Cancel
                        Else
                            Return ActionBase_Execute(objAction)
                        End If
                    End If
                End If

            ' Saved searches selected in the current grid of AllSearches. An empty selection falls
            ' out of the Select with no explicit return.
            Case RibbonTabEnumItem.SearchTabItem
                If Not Me.AllSearches Is Nothing AndAlso Not Me.AllSearches.CurrentGrid Is Nothing Then
                    Dim listSelectedSearches As GartaNiaObjectList(Of SearchCriteria) = Me.AllSearches.GetSelectedSearchList(Me.AllSearches.CurrentGrid)
                    If Not listSelectedSearches Is Nothing AndAlso listSelectedSearches.Count > 0 Then
                        Dim objAction As ActionBase = New FavouriteContentAction()
                        If listSelectedSearches.Count > 1 Then
                            objAction.Job = Job.SERVER_FEVOUIRITE_ADD_MULTI
                        ElseIf listSelectedSearches.Count = 1 Then
                            objAction.Job = Job.SERVER_FEVOUIRITE_ADD_CONTENT
                        End If
                        GetActionBaseFromSavedSearch(objAction)
                        Return ActionBase_Execute(objAction)
                    End If
                End If


            ' For the agenda, single versus multi is decided by MultipleSelectionExists rather
            ' than by a count.
            Case RibbonTabEnumItem.AgendaTabItem
                If Not Me.AgendaExplorer Is Nothing AndAlso Not Me.AgendaExplorer.SelectedAgendaItem Is Nothing Then

                    Dim objAction As New FavouriteContentAction()
                    If Me.AgendaExplorer.MultipleSelectionExists Then
                        objAction.Job = Job.SERVER_FEVOUIRITE_ADD_MULTI
                    Else
                        objAction.Job = Job.SERVER_FEVOUIRITE_ADD_CONTENT
                    End If
                    'Call the relevant code (FillActionBaseForAgendaItem)
                    FillActionBaseForAgendaItem(DirectCast(objAction, ActionBase))

                    Return ActionBase_Execute(objAction)
                End If

        End Select

    End Function
#End Region

#Region "Web Space Menu Items"

    ''' <summary>
    ''' Edit Web Space
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' Begin F4197
    Private Function HotKeyDown_EditWebSpaceExecute() As DialogResult
        ' Web space editing is only offered from the start-up tab, and only to a user with portal
        ' access.
        If Not GetRibbonTabEnumItemByMainRibbonSelectedTab() = RibbonTabEnumItem.StartUpTabItem Then
            Return DialogResult.Cancel

        ElseIf Not MyApplication.Provider.CurrentUser.AccessPortal Then
            Return DialogResult.Cancel

        Else

            ' Exactly one file must be selected; a null list, zero files or several files cancel.
            Dim objSelectedFiles As GartaNiaObjectList(Of Fundamentals.Model.Nodes.File) = GetSelectedFiles()
            If objSelectedFiles Is Nothing OrElse Not objSelectedFiles.Count = 1 Then
                Return DialogResult.Cancel
            End If
            Dim objFile As Fundamentals.Model.Nodes.File = objSelectedFiles(0)

            ' Per-file permission check for changing the portal share of this file.
            If FilePermission(objFile.Id).HasPermission([Function].PORTAL_CHANGE_SHARE_FILE) Then
                Dim objAction As New FileAction()
                objAction.Job = Job.CLIENT_EDIT_WEBSPACE
                objAction.Id = objFile.Id
                objAction.Type = objFile.NodeType
                objAction.ParentId = objFile.Parent
                objAction.ParentType = objFile.ParentNodeType
                objAction.Name = objFile.Name
                objAction.Tree = Me.OUTree
                objAction.Explorer = Me.CurrentExplorer

                ' A focused tree with a selected node marks the action as opened from the Ribbon;
                ' any other case marks it as opened from the Panel.
                If Me.OUTree IsNot Nothing AndAlso Me.OUTree.Visible AndAlso Me.OUTree.Focused AndAlso Me.OUTree.SelectedNode IsNot Nothing Then
                    objAction.OpenerType = OpenerType.Ribbon
                Else
                    objAction.OpenerType = OpenerType.Panel
                End If

                Return ActionBase_Execute(objAction)
            Else
                Return DialogResult.Cancel
            End If
        End If

    End Function
    'End F4197

#End Region

    ''' <summary>
    ''' This method should be called for each OU Item in different hot keys(Favorite , DeadLine , ...)
    ''' </summary>
    ''' <param name="favouriteAction"></param>
    ''' <remarks></remarks>
    Private Function HotKeyDown_OUItemExecute(favouriteAction As FavouriteContentAction) As DialogResult
        ' The source is the first matching condition in this order: media explorer, OU explorer
        ' with the tree unfocused, journal explorer, MRU documents, MRU files, hierarchy explorer,
        ' search results, focused tree, favourite tabs. Several panes can be visible at once, so
        ' the order decides. For example, a visible media explorer with a selection wins even when
        ' the tree has focus.
        If Not Me.MediaExplorer Is Nothing AndAlso Me.MediaExplorer.Visible AndAlso Me.MediaExplorer.SelectedItemsCount > 0 Then
            GetActionBaseFromMediaItem(favouriteAction)
        ElseIf Not Me.OUTreeExplorer Is Nothing AndAlso Me.OUTreeExplorer.Visible AndAlso Not Me.OUTree Is Nothing AndAlso Not Me.OUTree.Focused AndAlso Me.OUTreeExplorer.SelectedItems.Count > 0 Then
            GetActionBaseFromListOUItems(favouriteAction, Me.OUTreeExplorer.SelectedItems)
        ElseIf Me.IsOUExplorerSelectedAndFocused AndAlso Me.CurrentOUTreeExplorer.ExplorerType = ExplorerBase.ExplorerTypeEnum.ExplorerTypeJournal AndAlso
                Not Me.CurrentOUTreeExplorer.SelectedItems Is Nothing AndAlso Me.CurrentOUTreeExplorer.SelectedItems.Count > 0 Then
            If Me.CurrentOUTreeExplorer.SelectedItems.Count > 1 Then
                GetActionBaseFromListOUItems(favouriteAction, Me.CurrentOUTreeExplorer.SelectedItems)
            Else
                GetActionBaseFromOUItem(favouriteAction)
            End If
        ElseIf Not Me.StartUpPage Is Nothing AndAlso Me.StartUpPage.MostRecentlyUsedDocument.IsActive AndAlso Me.StartUpPage.MostRecentlyUsedDocument.SelectedRowsCount = 1 Then
            GetActionBaseFromMruDocument(favouriteAction)
        ElseIf Not Me.StartUpPage Is Nothing AndAlso Me.StartUpPage.MostRecentlyUsedFile.IsActive AndAlso Me.StartUpPage.MostRecentlyUsedFile.SelectedRowsCount = 1 Then
            GetActionBaseFromMruFile(favouriteAction)
        ElseIf IsHierarchyItemExplorerSelected AndAlso Me.CurrentHierarchyItemExplorer.SelectedHierarchyItem IsNot Nothing Then
            ' Only the calendar, journal and journal starter locate types can be added from the
            ' hierarchy explorer; any other type cancels.
            Select Case Me.CurrentHierarchyItemExplorer.TypeLocateEn
                Case HierarchyItemExplorer.TypeLocate.CalendarTypeLocate,
                    HierarchyItemExplorer.TypeLocate.JournalTypeLocate,
                    HierarchyItemExplorer.TypeLocate.JournalStarterTypeLocate
                    GetActionBaseFromJournalItem(favouriteAction)
                Case Else
                    Return DialogResult.Cancel
            End Select
        ElseIf IsSearchListActive AndAlso Not Me._ListSearchResults Is Nothing AndAlso Me._ListSearchResults.GridIsFocused And Not Me.OUItem Is Nothing Then
            GetActionBaseFromListSearchResults(favouriteAction)
        ElseIf Not Me.OUTree Is Nothing AndAlso Me.OUTree.Visible AndAlso Me.OUTree.Focused AndAlso Me.OUTree.SelectedNode IsNot Nothing Then
            GetActionBaseFromTreeNode(favouriteAction)
            ' The tree node's type is checked here because the start-up tab skipped its per-item
            ' checks when the tree was focused.
            If Not favouriteAction Is Nothing AndAlso FavouriteContentAction.AllowedNodeTypes.Contains(favouriteAction.Type) Then
            Else
                Return DialogResult.Cancel
            End If
        ElseIf Not Me.FavouriteTabsHolder Is Nothing AndAlso Me.FavouriteTabsHolder.Visible Then
            ' When the favourite tabs are visible, the current OU item is reused as the source.
            GetActionBaseFromOUItem(favouriteAction)
        Else
            Return DialogResult.Cancel
        End If

        ' A final gate shared by every branch above: the type filled into the action must pass
        ' CheckType.
        If Not FavouriteContentAction.CheckType(favouriteAction.Type) Then
            Return DialogResult.Cancel
        End If

        Return ActionBase_Execute(favouriteAction)

    End Function

    ''' <summary>
    ''' Runs before the focused control handles the key, so returning True stops the key from
    ''' reaching that control.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        Dim e As KeyEventArgs = New KeyEventArgs(keyData)
        ' Shift+F10 is consumed only when ShowContextMenuForShiftF10 reports that it showed a
        ' menu. Key tips are removed so they don't stay drawn over the menu.
        If keyData = (Keys.F10 Or Keys.Shift) AndAlso Me.ShowContextMenuForShiftF10() Then
            Me.RemoveKeyTips()
            Return True
        End If

        ' Delete in the media explorer goes to the delete button's click handler only when the
        ' name cell editor is not visible, so Delete inside a rename still edits the text. The
        ' button must also be enabled, matching the ribbon's state.
        If e.KeyCode = Keys.Delete Then
            If Not Me.MediaExplorer Is Nothing AndAlso Me.MediaExplorer.SelectedItemsCount >= 1 AndAlso Me.MediaExplorer.Visible AndAlso
               (Me.MediaExplorer.NameCellEditor Is Nothing OrElse Not Me.MediaExplorer.NameCellEditor.Visible) Then
                If Not Me.Media_DeleteButton Is Nothing AndAlso Me.Media_DeleteButton.Enabled Then
                    DeleteButtonItem_Click(Me.Media_DeleteButton, Nothing)
                    e.Handled = True
                    Return True
                End If
            ElseIf Me.IsAlertExplorerActive Then
                Me.AlertExplorer.DeleteSelectedAlert()
            End If
        ElseIf keyData = System.Windows.Forms.Keys.F1 Then
            If (Me.MainRibbon.SelectedRibbonTabItem.Id = Me.DigitalPostRibbonTabItem.Id) Then
                If Me.DigitalPostHelpButtonItem IsNot Nothing AndAlso Me.DigitalPostHelpButtonItem.Visible AndAlso Me.DigitalPostHelpButtonItem.Enabled Then
                    Me.DigitalPostHelpButtonItemShowHelp()
                End If
            End If
        End If

        ' Every key not consumed above goes through the base form's normal processing.
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ''' <summary>
    ''' TP Bug 1827: Allow filling selection of rows via Ctrl+A
    ''' </summary>
    Private Sub OUTree_KeyDown(sender As Object, e As KeyEventArgs) Handles OUTree.KeyDown
        ' Ctrl+A in the tree reselects the journal items of the OU explorer instead of letting the
        ' control apply its own selection.
        If e.Control AndAlso e.KeyCode = Keys.A Then
            Dim explorer As Control = Me.GetExplorerFromDocumentArea()
            If Not explorer Is Nothing AndAlso TypeOf explorer Is OUTreeExplorer Then
                Dim selected As List(Of OUItem) = Me.OUTreeExplorer.SelectedItems
                ' With nothing selected the key is swallowed, so the existing state is not
                ' cleared.
                If selected Is Nothing OrElse selected.Count = 0 Then
                    'don't let it clear selection
                    e.Handled = True
                    Exit Sub
                End If

                ' The refill runs only if the current selection already holds at least one Journal
                ' item; otherwise the key is swallowed and the selection stays as it is.
                Dim containsJournalOrDeferredTypeItem As Boolean = False
                For Each item As OUItem In selected
                    If item.Type = NodeType.Journal Then
                        containsJournalOrDeferredTypeItem = True
                        e.Handled = True
                        Exit For
                    End If
                Next

                If Not containsJournalOrDeferredTypeItem Then
                    'don't let it clear selection
                    e.Handled = True
                    Exit Sub
                Else
                    'this is broken in the control (TP Bug 1870) so we clear and refill it
                    Me.OUTreeExplorer.ClearSelection()
                    For Each item As OUItem In Me.OUTreeExplorer.OUItemList
                        If item.Type = NodeType.Journal Then
                            Me.OUTreeExplorer.SelectItem(item.Id, item.Type)
                        End If
                    Next
                    Me.OUTreeExplorer.FocusGrid()
                End If
            End If
        Else
            ' Any other key goes to the notes handler, which may create a note from the currently
            ' selected item.
            NotesKeyHandler.CreateNoteFromCurrenlySelectedItem(sender, e, Nothing)
        End If
    End Sub

#End Region

    ''Document View Log Of Selected Item
    Private Sub HotKeyDown_ViewLogOfItem()
        ' The selection can be an OUItem or a NodeBase. A NodeBase is converted to an OUItem for
        ' the type and permission checks, using the OU explorer's image resolution, or 16px when
        ' there is no explorer.
        Dim selectedItems As Object = MyApplication.ExplorerManager.GetSelectedItem(Nothing)

        If selectedItems IsNot Nothing Then

            Dim selectedOUItem As OUItem = Nothing
            If TypeOf selectedItems Is OUItem Then
                selectedOUItem = TryCast(selectedItems, OUItem)
            ElseIf TypeOf selectedItems Is NodeBase Then
                Dim tempNode As NodeBase = TryCast(selectedItems, NodeBase)
                Dim imgResolution As ImageResolution = ImageResolution.size16px
                If Me.OUTreeExplorer IsNot Nothing Then
                    imgResolution = Me.OUTreeExplorer.Resolution
                End If
                selectedOUItem = OUItem.ConvertNodeToOUItem(tempNode, imgResolution)
            End If

            ' Viewing the log needs a node type that supports the log view, plus either the
            ' general view-log permission or a per-item grant from CanViewLogOfItem.
            If selectedOUItem IsNot Nothing AndAlso Convert.IsNodeTypeSupportLogView(selectedOUItem.Type) Then
                Dim haveViewlogPermision = False
                If GeneralPermission.HasPermission([Function].HAVE_VIEW_LOG_PERMISSION) Then
                    haveViewlogPermision = True
                End If

                If Not haveViewlogPermision AndAlso selectedOUItem IsNot Nothing Then
                    haveViewlogPermision = CanViewLogOfItem(selectedOUItem)
                End If
                If haveViewlogPermision Then
                    Dim objLogForm As Logs.Log = Nothing
                    ' The form is built from the original object: a signable document opens a log
                    ' with an initial action type set, any other node opens that node's log, and
                    ' an OUItem opens its own log.
                    If TypeOf selectedItems Is NodeBase Then
                        If DirectCast(selectedItems, NodeBase).NodeType = NodeType.SignableDocument Then
                            objLogForm = New Logs.Log
                            objLogForm.InitialActionType = 110 'Action.All
                        Else
                            objLogForm = New Logs.Log(DirectCast(selectedItems, NodeBase))
                        End If
                    End If
                    If TypeOf selectedItems Is OUItem Then
                        objLogForm = New Logs.Log(DirectCast(selectedItems, OUItem))
                    End If

                    If objLogForm IsNot Nothing Then
                        objLogForm.Show()
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub HotKeyDown_ShowPerformanceEvaluationForm(e As KeyEventArgs)
        Dim res As Boolean = False
        'For checking another hotkey(Ctrl + shift + U) this condition must be changed.
        If e.Control AndAlso e.Shift AndAlso Not e.Alt AndAlso e.KeyCode = Keys.T Then
            ' Ctrl+Shift+T (without Alt) opens the form only with the performance permission.
            res = GeneralPermission.HasPermission([Function].Have_Show_Performance_Permission)
        End If

        ' Ctrl+Shift+Alt+U skips the permission check and depends only on
        ' HotKeyDown_IsPressedInARow with a count of 3.
        If e.Control AndAlso e.Shift AndAlso e.Alt AndAlso e.KeyCode = Keys.U Then
            res = HotKeyDown_IsPressedInARow(e.KeyData, 3)
        End If

        ' The key is marked handled only when the form is actually opened.
        If res Then
            Dim obj As New PerfomanceTest.PerformanceEvaluation()
            OpenForm(obj)
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when preview text was copied and the key consumed; the caller can then
    ''' stop further handling.
    ''' </summary>
    Private Function HotKeyDown_DocumentPreview_CopyHandler(sender As Object, e As KeyEventArgs) As Boolean
        Dim docPrev As DocumentPreview.DocumentPreview = Nothing
        Try

            'finds focus on which form then check whether it is the one which has to be searched for(cf) whether it is being handled or not
            Dim cc As Control = Nothing
            Dim docPrevSelected As Boolean = False
            Dim docPrevMruSelected As Boolean = False

            ' The OU explorer's visible preview takes priority. The MRU preview is used only when
            ' the MRU document grid is visible but not active, has rows, and its preview is
            ' visible.
            If (Me.OUTreeExplorer IsNot Nothing AndAlso Me.OUTreeExplorer.Visible AndAlso _
                Me.OUTreeExplorer.GetDocumentPreview() IsNot Nothing AndAlso _
                Me.OUTreeExplorer.GetDocumentPreview().Visible) Then
                cc = Me.OUTreeExplorer
                docPrev = Me.OUTreeExplorer.GetDocumentPreview()
                docPrevSelected = True
            ElseIf (Me.StartUpPage IsNot Nothing AndAlso _
                    Me.StartUpPage.MostRecentlyUsedDocument.GridVisible AndAlso _
                    Not Me.StartUpPage.MostRecentlyUsedDocument.IsActive AndAlso _
                    Me.StartUpPage.MostRecentlyUsedDocument.RowsCount > 0 AndAlso _
                    Me.StartUpPage.DocumentPreview IsNot Nothing AndAlso _
                    Me.StartUpPage.DocumentPreview.Visible) Then
                docPrevMruSelected = True
                docPrev = Me.StartUpPage.DocumentPreview
            End If

            ' Nothing is copied when no preview qualified or its selected text is null or empty.
            If (((docPrevMruSelected) Or (docPrevSelected And Not cc Is Nothing)) AndAlso _
                        docPrev IsNot Nothing AndAlso _
                        Not String.IsNullOrEmpty(docPrev.SelectedText)) Then
                ' Walks the ActiveControl chain of nested containers down to the innermost focused
                ' control.
                Dim cc2 As Control = Nothing
                If docPrevSelected Then
                    cc2 = cc
                    Dim ccContext As ContainerControl = TryCast(cc2, ContainerControl)
                    While ccContext IsNot Nothing
                        cc2 = ccContext.ActiveControl
                        ccContext = TryCast(cc2, ContainerControl)
                    End While
                End If
                ' For the OU explorer preview, the innermost focused control must be named
                ' "AxAcroPDF1"; the MRU preview skips this focus check.
                If docPrevMruSelected OrElse _
                         (docPrevSelected AndAlso Not cc2 Is Nothing AndAlso cc2.Name = "AxAcroPDF1") Then

                    docPrev.CopySelectedText()
                    e.Handled = True
                    Return True
                End If
            End If
        Catch ex As Exception
            ' Any exception returns False, so the key goes on to normal processing instead of
            ' failing the key handler.
            Return False
        End Try
        Return False
    End Function

End Class
End Namespace
