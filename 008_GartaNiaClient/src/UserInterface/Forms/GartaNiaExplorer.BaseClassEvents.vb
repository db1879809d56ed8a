' Keeps the explorer's visible views in step with document changes and refresh requests, and finds
' items in the organisation grid. UpdateAfterCheckIn passes one document through agenda, file,
' template and search branches. In each branch it refreshes only the view that is currently shown
' or focused, then re-selects the document in the start-up recently-used list.
' RefreshGartaniaExplorerGrid and the refresh button pick one grid by a fixed priority, then also
' refresh favourites and media when visible, and finally re-evaluate the ribbon. Every decision
' reads shared form state such as OUTree, OrganizationButtonItem.Checked, CurrentOUTreeExplorer,
' _ListSearchResults and StartUpPage. LocateGridItem switches to the organisation tab and selects
' a node, first opening an email group or attachment list when the node path shows it sits below
' another document.
Imports CommonEnums
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.SuperGrid
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.UserInterface
Imports GartaNia.Client.UserInterface.Agenda
Imports GartaNia.Client.UserInterface.Favourite
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Client.UserInterface.OU.OUTree
Imports GartaNia.Client.UserInterface.Search
Imports GartaNia.Client.UserInterface.StartUp
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes

Namespace UserInterface.Forms
    Partial Public Class GartaNiaExplorer
    Inherits BaseClasses.FormBase
    Implements IMessageFilter, IHiddableForm, IHotKeysDefinable

#Region "Properties"
#Region "Models"

#End Region

#End Region

#Region "Base class overridable events"


    ''' <summary>
    ''' Called after a document is checked in. The agenda part runs first and on its own, whatever
    ''' the file branches below decide. The start-up page selection at the end runs for every
    ''' non-null document, including ones with a FileId that is neither positive nor -1.
    ''' </summary>
    Public Overrides Sub UpdateAfterCheckIn(ByVal document As GartaNia.Fundamentals.Model.Document)
        If document Is Nothing Then Exit Sub
        ' A decision document is pushed to the agenda explorer and to both decision forms when
        ' they are open. Any other document reaches the agenda explorer only when it is linked to
        ' an agenda item (AgendaItemId above zero).
        If document.Type = Fundamentals.Enums.DocumentType.AGENDA_DECISION Then
            If IsAgendaExplorerActive Then
                AgendaExplorer.UpdateAfterCheckIn(document)
            End If

            Dim MeetingModeForm As AgendaMeetingModeForm = Common.MyApplication.ExplorerManager.GetAgendaMeetingModeForm()
            If MeetingModeForm IsNot Nothing Then
                MeetingModeForm.UpdateAfterDecisionCheckIn(document)
            End If

            Dim AllDecisionForm As AgendaReadAllDecisionsForm = Common.MyApplication.ExplorerManager.GetAgendaReadAllDecisionsForm()
            If AllDecisionForm IsNot Nothing Then
                AllDecisionForm.UpdateAfterDecisionCheckIn(document)
            End If
        Else
            If document.AgendaItemId > 0 AndAlso IsAgendaExplorerActive Then
                AgendaExplorer.UpdateAfterCheckIn(document)
            End If
        End If

        ' A positive FileId means the document belongs to a file and drives the grid refreshes
        ' below. -1 is handled as a template. Zero and other negative values skip both branches.
        Dim tempId As Integer = document.FileId
        If tempId > 0 Then
            ' This is an exclusive chain, so only the first matching view is refreshed: a focused
            ' journal grid, then a visible recently-used list, then a visible favourites tab that
            ' is not the template table, then the list search results. If none of these applies,
            ' the current tree level is refreshed.
            If JournalTreeExplorer IsNot Nothing AndAlso
               JournalTreeExplorer.HierarchyItemDataGridView.Focused Then
                ' Update Journal Grid
                RefreshJournalTreeGrid(JournalTree.SelectedNode)
            Else
                If StartUpPage IsNot Nothing AndAlso
                   StartUpPage.MostRecentlyUsedDocument IsNot Nothing AndAlso
                   StartUpPage.MostRecentlyUsedDocument.Visible Then
                    StartUpPage.MostRecentlyUsedDocument.RefreshList()
                Else
                    If FavouriteTabsHolder IsNot Nothing AndAlso
                       FavouriteTabsHolder.Visible AndAlso FavouriteTabsHolder.SelectedTabTableId <> TableId.TemplateTable Then
                        FavouriteTabsHolder.RefreshSelectedTab(FavouriteTabsHolder.FavouriteTabControl.SelectedTab, True)
                    Else
                        If _ListSearchResults IsNot Nothing Then
                            ' A visible list is updated in place. A hidden one is only told
                            ' through its item-changed event, using a key built from the
                            ' document's id and its parent.
                            If _ListSearchResults.Visible Then
                                ListSearchResults_UpdateItem(_ListSearchResults)
                            Else
                                Dim key = New OUItemList.OUItemUniqueKey With {
                                        .Id = document.Id,
                                        .Type = NodeType.Document,
                                        .ParentId = document.ParentId,
                                        .ParentType = document.ParentType,
                                        .IsShortCut = False
                                }
                                Me._ListSearchResults.RaiseItemChanged(Me._ListSearchResults, key)
                            End If
                        Else
                            ' No list search results exist, so the watcher refreshes the
                            ' document's level in the organisation tree instead.
                            Watchers.GartaniaTreeNodeWatcher.Instance.RefreshCurrentLevel(document.Id, NodeType.Document, Common.MyApplication.ExplorerManager.OUTree, NodeKind.Normal)
                        End If
                    End If

                End If
            End If
            ' This runs independently of the chain above. It applies only on the organisation tab
            ' with a real tree node selected; search-result nodes are handled further down.
            If OrganizationButtonItem.Checked Then
                If OUTree.SelectedNode IsNot Nothing AndAlso
                      Not OUTree.NodeIsSearchResult Then
                    If document.ParentType = NodeType.FileFolder Then
                        ' The parent folder is loaded only to learn whether it is a media folder.
                        ' A media folder with a visible media explorer gets a per-item refresh
                        ' instead of a grid refresh.
                        Dim ff = Fundamentals.Model.FileFolder.LoadById(My.MyApplication.Provider, document.ParentId, False)
                        If ff IsNot Nothing AndAlso ff.FolderType = Fundamentals.Model.FileFolder.FolderTypes.Media AndAlso MediaExplorer IsNot Nothing AndAlso MediaExplorer.Visible Then
                            ' Both counters stay -1 when there is no latest version. Otherwise,
                            ' version 3.2 gives counter 3 and previewCounter 2, and these are
                            ' passed to MediaExplorer.RefreshItem.
                            Dim counter As Integer = -1
                            Dim previewCounter As Integer = -1
                            If document.LatestVersion IsNot Nothing Then
                                counter = document.LatestVersion.MajorVersion
                                previewCounter = document.LatestVersion.MinorVersion
                            End If
                            MediaExplorer.RefreshItem(document.Id, counter, previewCounter)
                            LocateMediaItem(document.Id, NodeType.Document, False)
                        Else
                            ' The daily mail grid is reloaded before the document is located.
                            ' Passing a Nothing path list makes LocateGridItem take its plain
                            ' branch.
                            If OUTree.IsDailyMailNodeSelected Then
                                ' Need to refresh daily mail.
                                RefreshDailyMailGrid()
                                Dim pathList As GartaNiaObjectList(Of PathElement) = Nothing
                                LocateGridItem(document.Id, NodeType.Document, pathList, False, Nothing)
                            ElseIf Common.MyApplication.ExplorerManager.OUTreeExplorer IsNot Nothing Then
                                Common.MyApplication.ExplorerManager.OUTreeExplorer.RefreshItem(document.Id, NodeType.Document, False)
                            End If
                        End If
                    Else
                        If OUTree.IsDailyMailNodeSelected Then
                            RefreshDailyMailGrid()
                            Dim pathList As GartaNiaObjectList(Of PathElement) = Nothing
                            LocateGridItem(document.Id, NodeType.Document, pathList, False, Nothing)
                        Else
                            If Common.MyApplication.ExplorerManager.OUTreeExplorer IsNot Nothing Then
                                ' A deleted document is removed from the grid rather than
                                ' refreshed, so no stale row remains.
                                If document.Deleted Then
                                    ' The document has now been deleted, so we can remove it from the grid...
                                    If Common.MyApplication.ExplorerManager.OUTreeExplorer IsNot Nothing Then
                                        Common.MyApplication.ExplorerManager.OUTreeExplorer.RemoveItem(document.Id, NodeType.Document)
                                    End If
                                Else
                                    Common.MyApplication.ExplorerManager.OUTreeExplorer.RefreshItem(document.Id, NodeType.Document, False, False, 0, True)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' When the selected tree node is a search result, the explorer updates the matching
            ' search row. The row is identified by id, type and parent; this key does not set
            ' IsShortCut.
            If OrganizationButtonItem.Checked AndAlso OUTree.SelectedNode IsNot Nothing AndAlso OUTree.NodeIsSearchResult Then
                If Common.MyApplication.ExplorerManager.OUTreeExplorer IsNot Nothing Then
                    Dim key = New OUItemList.OUItemUniqueKey With {
                                .Id = document.Id,
                                .Type = NodeType.Document,
                                .ParentId = document.ParentId,
                                .ParentType = document.ParentType
                            }

                    ' Finally, we must also refresh any OUTreeExplorer that may be visible.
                    Common.MyApplication.ExplorerManager.OUTreeExplorer.SearchResults_UpdateItem(key)
                End If
            End If

            If SearchButtonItem.Checked Then
                ' In the detailed view only the labels of the selected search item are redrawn. In
                ' the other view the explorer named LIST_SEARCH_RESULTS refreshes its selected
                ' item, which may be a different item from the checked-in document.
                If SearchResultViewComboBox.SelectedIndex = DETAILED_SEARCH_RESULT_VIEW_INDEX Then
                    Dim searchResult As Control = FindOnDocumentArea(Function(control As Control) TypeOf (control) Is Search.SearchResults, "SearchResults")
                    If searchResult IsNot Nothing Then
                        Dim listItem = DirectCast(searchResult, Search.SearchResults).SelectedSearchItem
                        If listItem IsNot Nothing Then
                            listItem.SetLabels(True)
                        End If
                    End If
                Else
                    Dim listSearchResult As Control = FindOnDocumentArea(Function(control As Control) TypeOf (control) Is OU.OUTreeExplorer, "LIST_SEARCH_RESULTS")

                    If listSearchResult IsNot Nothing Then
                        Dim item = DirectCast(listSearchResult, OU.OUTreeExplorer).SelectedItem
                        If item IsNot Nothing Then
                            DirectCast(listSearchResult, OU.OUTreeExplorer).RefreshItem(item.Id, item.Type, False)
                        End If
                    End If
                End If
            End If
        Else
            ' Only the first open TemplateExplorerForm is handled. If its tree has no selection,
            ' the loop ends after the tree level refresh and before the grid refresh.
            If tempId = -1 Then
                ' Must be template
                Dim form As Form
                For Each form In My.Application.OpenForms
                    If TypeOf (form) Is TemplateExplorerForm Then
                        Watchers.GartaniaTreeNodeWatcher.Instance.RefreshCurrentLevel(document.Id, NodeType.Document, Common.MyApplication.ExplorerManager.OUTree, NodeKind.Normal)
                        ' Update Template grid.
                        If DirectCast(form, TemplateExplorerForm).TemplateTree.SelectedNode Is Nothing Then Exit For
                        DirectCast(form, TemplateExplorerForm).RefreshTemplateGrid(DirectCast(form, TemplateExplorerForm).TemplateTree.SelectedNode)
                        DirectCast(form, TemplateExplorerForm).CheckRibbonButtons(Nothing, Nothing)
                        Exit For
                    End If
                Next
            End If
        End If

        ' TypeOf is also False when StartUpPage is Nothing, which guards the member access. The
        ' document is selected in the recently-used list only when the start-up page has focus or
        ' that list is active, and the ribbon is then evaluated against that selection.
        If TypeOf (StartUpPage) Is StartUpPage Then
            If StartUpPage.MostRecentlyUsedDocument IsNot Nothing AndAlso (Me.ActiveControl Is StartUpPage OrElse StartUpPage.MostRecentlyUsedDocument.IsActive) Then
                StartUpPage.MostRecentlyUsedDocument.SelectItem(document.Id, NodeType.Document)
                CheckRibbonButtons(StartUpPage.MostRecentlyUsedDocument, StartUpPage.MostRecentlyUsedDocument.SelectedOuItem, Nothing, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creation only re-evaluates the ribbon state; no grid is refreshed here.
    ''' </summary>
    Public Sub UpdateAfterCreate(ByVal document As GartaNia.Fundamentals.Model.Document)
        CheckRibbon()
    End Sub

    ''' <summary>
    ''' Refreshes the first view that applies, in this order: daily mail, list search results,
    ''' journal, recently-used documents, recently-used files, organisation grid. GridExplorer
    ''' records which explorer the ribbon should be checked against. The journal and organisation
    ''' branches leave it Nothing. Nothing at all happens when OUTree is Nothing.
    ''' </summary>
    Public Sub RefreshGartaniaExplorerGrid()

        Dim GridExplorer As Object = Nothing

        If OUTree IsNot Nothing Then
            ' We know where we are, so check the right grid to refresh...
            If OUTree.IsDailyMailNodeSelected AndAlso OrganizationButtonItem IsNot Nothing AndAlso OrganizationButtonItem.Checked AndAlso DailyMailExplorer IsNot Nothing Then
                ' Daily Mail node selected.
                ' Refresh Daily Mail node to ensure that it is fully loaded.
                Dim DailyMailNode As Nodes.NodeBase = Nodes.OU.CreateDailyMailRoot(Common.MyApplication.Provider, True, -3)
                ' A freshly built daily mail root replaces the tree node before the grid reload,
                ' so the node is fully loaded first.
                OUTree.UpdateNode(DailyMailNode.Id, DailyMailNode.NodeType, DailyMailNode)
                GridExplorer = DailyMailExplorer
                RefreshDailyMailGrid()

            ElseIf IsListSearchResultSelected() Then
                ' List Search Result selected
                _ListSearchResults.RefreshGrid(True, True, FavouritesListFilter.All, False)
                GridExplorer = _ListSearchResults

            ElseIf JournalTree IsNot Nothing AndAlso JournalButtonItem IsNot Nothing AndAlso JournalButtonItem.Checked AndAlso JournalTree.SelectedNode IsNot Nothing Then
                ' Journal tab.
                RefreshJournalTreeGrid(JournalTree.SelectedNode)

            ElseIf StartUpPage IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument.IsActive Then
                ' Start up page and documents active
                StartUpPage.RefreshMRUDocuments(True)
                GridExplorer = StartUpPage

            ElseIf StartUpPage IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedFile IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedFile.IsActive Then
                ' Start up page and files active
                StartUpPage.RefreshMRUFiles(True)
                GridExplorer = StartUpPage

            ElseIf CurrentOUTreeExplorer IsNot Nothing AndAlso CurrentOUTreeExplorer.Visible Then
                ' Organisation tab
                RefreshOUGrid(OUTree.SelectedNode, True, True, FavouritesListFilter.All)
            End If

            ' Favourites and media are refreshed on top of whichever grid was chosen above. A
            ' visible media explorer also takes over GridExplorer.
            If FavouriteTabsHolder IsNot Nothing AndAlso
               FavouriteTabsHolder.Visible Then
                FavouriteTabsHolder.RefreshSelectedTab()
            End If


            If MediaExplorer IsNot Nothing AndAlso MediaExplorer.Visible Then
                MediaExplorer.RefreshList()
                GridExplorer = MediaExplorer
            End If

            ' When the tree has focus, the ribbon is evaluated against the selected tree node.
            ' Otherwise it is evaluated against the current grid item (OUItem).
            If OrganizationButtonItem.Checked Then
                If OUTree.Focused Then
                    CheckRibbonButtons(GridExplorer, Nothing, OUTree.SelectedNode, False)
                Else
                    CheckRibbonButtons(GridExplorer, OUItem, Nothing, False)
                End If
            End If


        End If
    End Sub


    ''' <summary>
    ''' Builds a send-to-digital-mail action for the current grid item and loads its document by
    ''' OUItem.Id, so OUItem must be set. The item is refreshed in the current explorer only when
    ''' the action returns OK.
    ''' </summary>
    Private Sub SendToDigitalMailButtonItem_Click(sender As Object, e As EventArgs) Handles SendToDigitalMailButtonItem.Click
        Dim documentAction As New Client.ActionModel.DocumentAction(Nothing)
        With documentAction
            .Job = Fundamentals.Enums.Job.SendToDigitalMail
            .Id = OUItem.Id
            .Document = Fundamentals.Model.Document.LoadById(My.MyApplication.Provider, .Id, False, False, False, False, False, False, False)
            .OpenerType = Client.ActionModel.Action.OpenerType.Explorer
            .Explorer = CurrentExplorer
        End With

        If New Client.ActionModel.Action(documentAction).Execute() = DialogResult.OK Then
            If CurrentExplorer IsNot Nothing Then
                CurrentExplorer.RefreshItem(OUItem.Id, Fundamentals.Enums.NodeType.Document, False)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Chooses one refresh target by the same kind of priority as RefreshGartaniaExplorerGrid. It
    ''' records parentNode and sourceTree so the tree children can be reloaded afterwards when that
    ''' tree has focus.
    ''' </summary>
    Private Sub RefreshButtonItem_Click(sender As System.Object, e As EventArgs) Handles RefreshButtonItem.Click
        Dim parentNode As Nodes.NodeBase = Nothing
        Dim sourceTree As GartaniaTreeView = Nothing

        ' The attachments folder and the email group are virtual nodes that show a grid. The flag
        ' forces a grid refresh and also suppresses the tree child refresh further down.
        Dim activeVirtualNode As Boolean = False
        If OUTree.SelectedNode IsNot Nothing AndAlso Not (OUTree.NodeIsSearchResult) AndAlso OrganizationButtonItem.Checked AndAlso Not (CurrentOUTreeExplorer Is Nothing) Then
            ' AttachmentExplorerFolderNode and Email Group Node are virtual but produce a grid view.  
            ' If they are active then the RefreshGrid function of OUTreeExplorer should be called not the UpdateNode which only concerns the tree view.

            If TypeOf (OUTree.SelectedNode.Tag) Is Nodes.VirtualNode Then
                If DirectCast(OUTree.SelectedNode.Tag, Nodes.VirtualNode).VirtualNodeType = VirtualNodeType.AttachmentsExplorerFolderNode Then
                    activeVirtualNode = True
                ElseIf DirectCast(OUTree.SelectedNode.Tag, Nodes.VirtualNode).VirtualNodeType = VirtualNodeType.EmailGroupNode Then
                    activeVirtualNode = True
                End If
            End If

            ' For ordinary nodes the grid is reloaded only while it has focus; otherwise only the
            ' tree refresh below can apply.
            If CurrentOUTreeExplorer.GridIsFocused OrElse activeVirtualNode Then
                RefreshOUGrid(OUTree.SelectedNode, False, True, FavouritesListFilter.All)
            End If
            If OUTree.SelectedNode IsNot Nothing Then
                parentNode = DirectCast(OUTree.SelectedNode.Tag, Nodes.NodeBase)
            End If
            sourceTree = OUTree

        ElseIf OUTree.SelectedNode IsNot Nothing AndAlso OUTree.NodeIsSearchResult Then
            If CurrentOUTreeExplorer IsNot Nothing Then
                CurrentOUTreeExplorer.RefreshSelectedItems()
            End If

        ElseIf OUTree.IsDailyMailNodeSelected AndAlso OrganizationButtonItem.Checked AndAlso DailyMailExplorer IsNot Nothing Then
            ' Daily Mail node selected.
            ' Refresh Daily Mail node to ensure that it is fully loaded.
            Dim DailyMailNode As Nodes.NodeBase = Nodes.OU.CreateDailyMailRoot(Common.MyApplication.Provider, True, -3)
            OUTree.UpdateNode(DailyMailNode.Id, DailyMailNode.NodeType, DailyMailNode)

            RefreshDailyMailGrid()
            ' sourceTree is set but parentNode stays Nothing, so the child refresh below is
            ' skipped for daily mail.
            sourceTree = OUTree

        ElseIf IsListSearchResultSelected() Then
            ' List Search Result selected
            _ListSearchResults.RefreshGrid(True, True, FavouritesListFilter.All, False)

        ElseIf JournalTree IsNot Nothing AndAlso JournalButtonItem.Checked AndAlso JournalTree.SelectedNode IsNot Nothing Then
            ' Journal tab.
            RefreshJournalTreeGrid(JournalTree.SelectedNode)
            If JournalTree.SelectedNode IsNot Nothing Then
                parentNode = DirectCast(JournalTree.SelectedNode.Tag, Nodes.NodeBase)
            End If
            sourceTree = JournalTree


        ElseIf StartUpPage IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument.IsActive Then
            ' Start up page and documents active
            StartUpPage.RefreshMRUDocuments(True)

        ElseIf StartUpPage IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedFile IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedFile.IsActive Then
            ' Start up page and files active
            StartUpPage.RefreshMRUFiles(True)


        End If

        If FavouriteTabsHolder IsNot Nothing AndAlso
               FavouriteTabsHolder.Visible Then
            FavouriteTabsHolder.RefreshSelectedTab()
        End If


        If MediaExplorer IsNot Nothing AndAlso MediaExplorer.Visible Then
            MediaExplorer.RefreshList()
        End If

        ' Children are reloaded only when a parent node and a source tree were recorded and that
        ' tree currently has focus. Children are reloaded before the parent node itself is
        ' updated.
        If Not (activeVirtualNode) Then
            If parentNode IsNot Nothing AndAlso sourceTree IsNot Nothing AndAlso sourceTree.Focused Then
                Watchers.GartaniaTreeNodeWatcher.Instance.RefreshChildren(parentNode.Id, parentNode.NodeType, sourceTree, True, NodeKind.Normal, True, 0, NodeType.None, -1L, True)
                Watchers.GartaniaTreeNodeWatcher.Instance.UpdateNode(sourceTree, parentNode, True)

            End If
        End If

        If OrganizationButtonItem.Checked Then
            If OUTree.Focused Then
                CheckRibbonButtons(Nothing, Nothing, OUTree.SelectedNode, False)
            Else
                CheckRibbonButtons(Nothing, OUItem, Nothing, False)
            End If
        End If

    End Sub


#End Region

#Region "GartaniaExplorer shared from different patterns"

    ''' <summary>
    ''' Shows the organisation tab and selects a node in the OUTreeExplorer grid. nodeList is the
    ''' node's path, ending with the target. The result is True when any grid row ends up selected,
    ''' which is not a proof that the target itself was found.
    ''' </summary>
    Public Function LocateGridItem(ByVal id As Integer, ByVal type As NodeType, ByVal nodeList As GartaNiaObjectList(Of NodeBase), Optional preserveExistingSelection As Boolean = False, Optional ByVal needSetFirstDisplayedScrollingRowIndex As Integer = -1) As Boolean
        ' Without an organisation explorer nothing can be located, and the function returns False.
        If OUTreeExplorer Is Nothing Then Return False

        If SearchResults IsNot Nothing Then
            SearchResults.Hide()
        End If

        ' SD-1682
        If OUTreeExplorer.IsEmailFolderExplorer AndAlso type = NodeType.Document AndAlso nodeList IsNot Nothing Then
            Dim tempNode = nodeList.Where(Function(obj) obj.Id = id).FirstOrDefault
            If tempNode IsNot Nothing Then
                Dim parent = nodeList.Where(Function(obj) obj.Id = tempNode.ParentId).FirstOrDefault
                While parent IsNot Nothing AndAlso parent.NodeType <> NodeType.FileFolder
                    parent = nodeList.Where(Function(obj) obj.Id = parent.ParentId).FirstOrDefault
                End While
                If parent IsNot Nothing Then
                    OUTreeExplorer.ExpandEmailGroup(parent.Id, id)
                End If
            End If
        End If

        ActivateOrgTab()

        MainRibbon.Refresh()

        ' When the second-to-last path entry is a document, the target sits under another document
        ' (an email attachment). That parent row must be opened first. With three entries the
        ' parent is at index 1.
        If nodeList IsNot Nothing AndAlso nodeList.Count > 2 AndAlso nodeList(nodeList.Count - 2).NodeType = NodeType.Document Then
            ' This has been an attempt to locate a document, so we need to do it in a 'special' way to find the email attachment instead of the email.
            Dim found As Boolean = False
            ' Rows are matched by index between the binding source and the grid, on both type and
            ' the Id column value, so the two must stay in the same order.
            For i As Integer = 0 To OUTreeExplorer.OUItemListBindingSource.Count - 1
                If CType(OUTreeExplorer.OUItemListBindingSource(i), OUItem).Type = nodeList(nodeList.Count - 2).NodeType AndAlso CInt(OUTreeExplorer.OUTreeExplorerDataGridView.Rows(i).Cells("IdDataGridViewTextBoxColumn").Value) = nodeList(nodeList.Count - 2).Id Then
                    found = True
                    If Not preserveExistingSelection Then
                        Try
                            ' -1 scrolls the found row to the top; any other value is used as the
                            ' top row index. A failure while setting the scroll position is
                            ' ignored.
                            If needSetFirstDisplayedScrollingRowIndex = -1 Then
                                OUTreeExplorer.OUTreeExplorerDataGridView.FirstDisplayedScrollingRowIndex = OUTreeExplorer.OUTreeExplorerDataGridView.Rows(i).Index
                            Else
                                OUTreeExplorer.OUTreeExplorerDataGridView.FirstDisplayedScrollingRowIndex = needSetFirstDisplayedScrollingRowIndex
                            End If
                        Catch ex As Exception

                        End Try
                        OUTreeExplorer.ClearSelection()
                        ' The current cell is placed on the first visible cell from column 1 to
                        ' column 4, and column 0 is never used. If none of these is visible, the
                        ' current cell is left unset.
                        Dim firstVisibleColumn As Integer = 1
                        While Not OUTreeExplorer.OUTreeExplorerDataGridView.Rows(i).Cells(firstVisibleColumn).Visible AndAlso firstVisibleColumn < 4
                            firstVisibleColumn += 1
                        End While
                        If OUTreeExplorer.OUTreeExplorerDataGridView.Rows(i).Cells(firstVisibleColumn).Visible Then
                            OUTreeExplorer.OUTreeExplorerDataGridView.CurrentCell = OUTreeExplorer.OUTreeExplorerDataGridView.Rows(i).Cells(firstVisibleColumn)
                        End If
                        ' The parent's attachments are expanded before the target is located, so
                        ' the attachment row exists in the grid.
                        OUTreeExplorer.ExploreAttachments(nodeList(nodeList.Count - 2), True, False)

                    End If
                    OUTreeExplorer.LocateGridItem(id, type, preserveExistingSelection, needSetFirstDisplayedScrollingRowIndex)

                    Exit For
                End If
            Next
            ' If the parent row was not in the grid, the parent is located first, its attachments
            ' are expanded, and then the target is located.
            If Not found Then
                OUTreeExplorer.LocateGridItem(nodeList(nodeList.Count - 2).Id, nodeList(nodeList.Count - 2).NodeType, preserveExistingSelection, needSetFirstDisplayedScrollingRowIndex)
                OUTreeExplorer.ExploreAttachments(nodeList(nodeList.Count - 2), True, False)
                OUTreeExplorer.LocateGridItem(id, type, preserveExistingSelection, needSetFirstDisplayedScrollingRowIndex)
            End If

        Else

            OUTreeExplorer.LocateGridItem(id, type, preserveExistingSelection, needSetFirstDisplayedScrollingRowIndex)
        End If
        ' Only the selected-row count is checked here, so any selection left over from
        ' preserveExistingSelection also counts as success.
        Return OUTreeExplorer.SelectedRowsCount > 0
    End Function


#End Region


End Class
End Namespace
