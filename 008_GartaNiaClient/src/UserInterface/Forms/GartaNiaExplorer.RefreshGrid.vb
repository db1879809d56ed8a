' Rebuilds the explorer's main grid when a tree node is selected, and reports what is selected in
' whichever explorer pane is showing. RefreshOUGrid is the central path. It updates the crumb-bar
' host through InitParentFileControlFields, then hands media folders to the media explorer and the
' first root node to the startup page. For any other node it builds the column-view menu, creates
' or reuses the OUTreeExplorer field, refreshes the copy hosted in the document area, and restores
' the scroll position. The selection getters and Current* properties probe the shared explorer
' fields in a fixed priority order and use the first visible match.
Imports GartaNia.Client.UserInterface.Collection
Imports GartaNia.Client.UserInterface.Forms
Imports GartaNia.Client.UserInterface.OU
Imports System.ComponentModel
Imports DevComponents.Editors
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Contact
Imports GartaNia.Client.UserInterface.Stamp
Imports GartaNia.Client.UserInterface.Task
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Client.UserInterface.Selection
Imports GartaNia.Client.Common
Imports System.IO
Imports System.Text

Namespace UserInterface.Forms


    Partial Public Class GartaNiaExplorer
        Inherits FormBase


#Region "RefreshGrid"

        ''' <summary>
        ''' Copies the tree's selection state onto ParentFileControl and does nothing when there is
        ''' no such control. The startup flag is a reference comparison against the tree's first
        ''' root node, so the tree must hold at least one node.
        ''' </summary>
        Public Sub InitParentFileControlFields()
            If ParentFileControl IsNot Nothing Then
                ParentFileControl.ShowCrumbBar()
                ParentFileControl.IsStartupPage = Me.OUTree.SelectedNode Is Me.OUTree.Nodes(0)
                If Me.OUTree.SelectedNode IsNot Nothing Then
                    ParentFileControl.SelectedNode = Me.OUTree.SelectedNode
                End If
                ' RootNode is always set to the first root node, even when no node is selected and
                ' SelectedNode was left unchanged.
                ParentFileControl.RootNode = Me.OUTree.Nodes(0)
            End If
        End Sub

        ''' <summary>
        ''' Chooses which view fills the main area for oNode. forceReloadFromServer only matters
        ''' when an explorer is being reused, because a new explorer always loads. favListFilter
        ''' reaches the grid only when an explorer already sits in the document area.
        ''' </summary>
        Private Sub RefreshOUGrid(ByVal oNode As DevComponents.AdvTree.Node, ByVal currentProvider As Fundamentals.Model.Provider, Optional ByVal forceReloadFromServer As Boolean = True, Optional ByVal favListFilter As Fundamentals.Enums.FavouritesListFilter = FavouritesListFilter.Private)
            ' Returns before touching any control while the form is closing.
            If IsBeingClosed Then
                Return
            End If

            InitParentFileControlFields()

            ' Set to True only when a media folder was handed to the media explorer; every other
            ' branch below is then skipped.
            Dim isFileFolderVersionBased As Boolean = False


            ' Search-result views never go to the media explorer. CType assumes the node's Tag is
            ' a NodeBase whenever it is not Nothing.
            If Not OUTree.NodeIsSearchResult AndAlso oNode IsNot Nothing AndAlso oNode.Tag IsNot Nothing AndAlso (CType(oNode.Tag, Fundamentals.Model.Nodes.NodeBase)).NodeType = Fundamentals.Enums.NodeType.FileFolder Then
                Dim fileFolderNode As Fundamentals.Model.Nodes.FileFolder = oNode.Tag
                If fileFolderNode.FolderType = Fundamentals.Model.FileFolder.FolderTypes.MediaFolder Then
                    ' Passes along the folder's candidate child document so the media explorer can
                    ' preselect it.
                    RefreshMediaExplorerGrid(oNode, fileFolderNode, fileFolderNode.ChildDocumentIdAsCandidateToSelection)
                    isFileFolderVersionBased = True
                End If
            End If
            If Not isFileFolderVersionBased Then


                FillCollection()
                ' The first root node stands for the startup page, which is filled with
                ' NumberOfMRU recent entries instead of a grid.
                If Me.OUTree.SelectedNode Is Me.OUTree.Nodes(0) Then
                    RefreshStartUpPage(NumberOfMRU)
                    If Me.ViewBar.Visible Then
                        Me.ViewBar.Visible = True
                    End If
                Else
                    If oNode IsNot Nothing Then

                        '--begin-- load Columnn view to explorers
                        Dim tagNodeBase As Fundamentals.Model.Nodes.NodeBase = oNode.Tag
                        ' Stays 0 when custom views are disabled, so no saved view is loaded and
                        ' the button keeps its plain label.
                        Dim nodeColumnViewId As Integer
                        If EnableCustomViews Then
                            nodeColumnViewId = CType(oNode.Tag, Fundamentals.Model.Nodes.NodeBase).ColumnView
                        End If

                        Dim selectedExplorerView As Fundamentals.Model.Explorers.ExplorerView = Nothing
                        ' Only positive ids load a saved view, and red button text marks an active
                        ' personal view. Example: ColumnView 5 loads view 5, and the button reads
                        ' "label (view name)" in red. If the load returns Nothing, the label and
                        ' the default colour (Color.Empty) are restored.
                        If nodeColumnViewId > 0 Then

                            selectedExplorerView = Fundamentals.Model.Explorers.ExplorerView.LoadById(currentProvider, nodeColumnViewId, True)
                            If selectedExplorerView IsNot Nothing Then
                                Dim columns = selectedExplorerView.Columns
                                CustomExplorerViewButton.Text = String.Format("{0} ({1})", Label.GetLabel("@General_PersonalColumnView"), selectedExplorerView.DisplayName)
                                CustomExplorerViewButton.ForeColor = Color.Red
                            Else
                                CustomExplorerViewButton.Text = Label.GetLabel("@General_PersonalColumnView")
                                CustomExplorerViewButton.ForeColor = Color.Empty
                            End If
                        Else
                            CustomExplorerViewButton.Text = Label.GetLabel("@General_PersonalColumnView")
                            CustomExplorerViewButton.ForeColor = Color.Empty
                        End If
                        Dim CurrentExplorerViewMenusItems As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Explorers.ExplorerView) = Nothing

                        Dim actNodeType As NodeType = CType(oNode.Tag, Fundamentals.Model.Nodes.NodeBase).NodeType



                        ' Uses And, not AndAlso, so GetCustomExplorerViewButtonState is called
                        ' whatever the node type is. The menu is rebuilt only for Ou, Folder,
                        ' File, FileLight and FileFolder nodes.
                        If GetCustomExplorerViewButtonState() And (actNodeType = NodeType.Ou _
                                                                    Or actNodeType = NodeType.Folder _
                                                                    Or actNodeType = NodeType.File _
                                                                    Or actNodeType = NodeType.FileLight Or actNodeType = NodeType.FileFolder) Then

                            ' FileLight is mapped to File so light files share the File view list
                            ' and the File user relation below.
                            Dim NodeTypeByExplorerView As NodeType = CType(oNode.Tag, Fundamentals.Model.Nodes.NodeBase).NodeType
                            If NodeTypeByExplorerView = NodeType.FileLight Then
                                NodeTypeByExplorerView = NodeType.File
                            End If

                            ' Views are sorted by DisplayName before the default entry is inserted
                            ' at index 0, so the default always stays first in the menu.
                            CurrentExplorerViewMenusItems = Model.Explorers.ExplorerView.LoadByNodeType(My.MyApplication.Provider, Model.Explorers.ExplorerView.ExplorerViewType.Gui, NodeTypeByExplorerView, True, False)
                            CurrentExplorerViewMenusItems.Sort("DisplayName", System.ComponentModel.ListSortDirection.Ascending)

                            ' Cleared before rebuilding so menu items from earlier refreshes do
                            ' not pile up.
                            CustomExplorerViewButton.SubItems.Clear()

                            If CurrentExplorerViewMenusItems IsNot Nothing Then
                                ' Synthetic "default" entry with id 0. It is not loaded from
                                ' storage and stands for "no personal view".
                                Dim columnViewTmp As Fundamentals.Model.Explorers.ExplorerView = Model.Explorers.ExplorerView.Create(currentProvider)
                                columnViewTmp.ExplorerViewId = 0
                                Dim currentRelation As Fundamentals.Model.Explorers.ExplorerViewUserRelation = Nothing

                                If oNode.Tag IsNot Nothing AndAlso TypeOf oNode.Tag Is Fundamentals.Model.Nodes.NodeBase Then
                                    Dim tagNode As Fundamentals.Model.Nodes.NodeBase = TryCast(oNode.Tag, Fundamentals.Model.Nodes.NodeBase)
                                    If tagNode IsNot Nothing Then
                                        ' Looks up the current user's saved view choice for this
                                        ' node id and the mapped node type.
                                        currentRelation = tagNode.GetRelationForUserAndNode(currentProvider, currentProvider.CurrentUser.UserId, tagNode.Id, CInt(NodeTypeByExplorerView))
                                    End If

                                End If

                                columnViewTmp.DisplayName = Label.GetLabel("@General_default")

                                ' The default label shows the node's own view name when the user
                                ' has no relation, or a relation that points to id 0, while a node
                                ' view was loaded. Example: node view "Finance" with no user
                                ' relation gives "Default (Finance)".
                                If (currentRelation Is Nothing AndAlso selectedExplorerView IsNot Nothing) Or
                                    (currentRelation IsNot Nothing AndAlso currentRelation.ExplorerViewId = 0 AndAlso selectedExplorerView IsNot Nothing) Then

                                    columnViewTmp.DisplayName = String.Format("{0} ({1})", Label.GetLabel("@General_default"), selectedExplorerView.DisplayName)


                                End If
                                CurrentExplorerViewMenusItems.Insert(0, columnViewTmp)


                                ' Each view becomes a menu button with the view object in Tag, so
                                ' ExplorerViewItem_Click can read which view was picked.
                                For Each aActualColumnView As Fundamentals.Model.Explorers.ExplorerView In CurrentExplorerViewMenusItems


                                    Dim ItemColumnView As New DevComponents.DotNetBar.ButtonItem
                                    ItemColumnView.Tag = aActualColumnView
                                    ItemColumnView.Text = aActualColumnView.DisplayName

                                    AddHandler ItemColumnView.Click, AddressOf ExplorerViewItem_Click
                                    ' Marks the current choice as checked and disabled so it
                                    ' cannot be picked again. If the user's relation id equals the
                                    ' node's view id, the matching entry is marked. Otherwise the
                                    ' default entry with id 0 is marked. Example: relation 7 and
                                    ' node view 5 mark the default; relation 5 and node view 5
                                    ' mark view 5.
                                    If currentRelation IsNot Nothing AndAlso currentRelation.ExplorerViewId = nodeColumnViewId Then

                                        If currentRelation.ExplorerViewId = aActualColumnView.ExplorerViewId Then
                                            ItemColumnView.Enabled = False
                                            ItemColumnView.Checked = True
                                        End If

                                    Else
                                        If aActualColumnView.ExplorerViewId = 0 Then
                                            ItemColumnView.Enabled = False
                                            ItemColumnView.Checked = True
                                        End If

                                    End If

                                    CustomExplorerViewButton.SubItems.Add(ItemColumnView)
                                Next
                            End If

                        End If

                        '--end-- load Columnn view to explorers
                        Dim reloadGrid As Boolean = True


                        ' A new explorer is created when none exists or it holds no node, and
                        ' reloadGrid then stays True. A reused explorer reloads only when forced
                        ' or when the Tag object differs by reference. Example:
                        ' forceReloadFromServer False and the same node object give reloadGrid
                        ' False.
                        If OUTreeExplorer Is Nothing OrElse OUTreeExplorer.Node Is Nothing Then
                            CreateOuTreeExplorer(oNode, selectedExplorerView)

                        Else
                            reloadGrid = forceReloadFromServer Or OUTreeExplorer.Node IsNot oNode.Tag
                            OUTreeExplorer.OUTreeNode = oNode
                            Me.OUTreeExplorer.AllowDrop = True
                            OUTreeExplorer.ExplorerView = selectedExplorerView
                            OUTreeExplorer.Node = oNode.Tag
                            ParentFileControl.UnckeckShowAllDocumentsButtons()

                        End If

                        ' Captured before the refresh so the same scroll position can be restored
                        ' afterwards, in the check near the end.
                        Dim oldOuTreeExplorerFirstRowIndex As Integer = OUTreeExplorer.OUTreeExplorerDataGridView.FirstDisplayedScrollingRowIndex


                        OUTreeExplorer.Dock = DockStyle.Fill

                        ' Looks for an OUTreeExplorer hosted in the document area under
                        ' "DOCUMENT_EXPLORER". If one is found, that instance is refreshed and
                        ' shown. If none is found, the field's explorer is added first.
                        Dim tempOUTreeExplorer = FindOnDocumentArea(Function(ctrl As Control)
                                                                        Return TypeOf ctrl Is OU.OUTreeExplorer
                                                                    End Function, "DOCUMENT_EXPLORER")


                        If tempOUTreeExplorer IsNot Nothing Then
                            Dim desiredOUTreeExplorer As Client.UserInterface.OU.OUTreeExplorer = DirectCast(tempOUTreeExplorer, Client.UserInterface.OU.OUTreeExplorer)

                            With desiredOUTreeExplorer
                                ' Records whether events should come back on after the refresh: a
                                ' hidden explorer always gets them back, and a visible one keeps
                                ' its earlier setting. Events are off while the node is swapped so
                                ' selection handlers do not fire on half-loaded rows.
                                Dim couldGenerateEvent = If(tempOUTreeExplorer.Visible, .CanGenerateEvent, True)
                                ' Cancels an in-progress name edit so it is not applied to the
                                ' rows of the new node.
                                If desiredOUTreeExplorer.NameCellEditor IsNot Nothing AndAlso desiredOUTreeExplorer.Visible Then
                                    desiredOUTreeExplorer.NameCellEditor.CancelEditing()
                                End If
                                .CanGenerateEvent = False

                                .Node = oNode.Tag
                                ' Search results and daily-mail nodes keep their current rows.
                                ' Agenda item folder explorers always reload, even when reloadGrid
                                ' is False.
                                If Not OUTree.NodeIsSearchResult AndAlso .Node IsNot Nothing AndAlso Not .Node.IsDailyMailNode Then
                                    .RefreshGrid(True, reloadGrid OrElse .IsAgendaItemFolderExplorer, favListFilter, False)
                                End If

                                HideExplorerInDocumentArea(tempOUTreeExplorer)
                                .Show()
                                If couldGenerateEvent Then
                                    .CanGenerateEvent = True
                                End If

                                ' The media explorer stops raising events because the OU grid is
                                ' now the active view.
                                If Me.MediaExplorer IsNot Nothing Then Me.MediaExplorer.CanGenerateEvent = False

                                ' Calls the selection handler directly because events were off
                                ' during the refresh, so the panels that depend on the selection
                                ' match the grid's current selection.
                                .OUTreeExplorerDataGridView_SelectionChanged(Nothing, Nothing)
                                ' When the selected tree node was expanded and its tree children
                                ' no longer match the grid items, the tree node's children are
                                ' refreshed through the watcher so the tree and the grid agree.
                                If OUTree.IsSelectedNodeWasExpanded AndAlso .Node IsNot Nothing AndAlso Not .Node.IsDailyMailNode AndAlso Not .Node.IsDnoObjectWithoutParentRootNode AndAlso Not CompareTreeAndExporerItems() Then
                                    Dim oui = TryCast(OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase)
                                    If oui IsNot Nothing AndAlso CInt(oui.NodeType) <> 206 Then
                                        Watchers.GartaniaTreeNodeWatcher.Instance.RefreshChildren(oui.Id, oui.NodeType, OUTree, True, Nothing, False, 0, Nothing, -1L, True)
                                    End If

                                End If

                            End With
                        Else

                            ' First hosting of the explorer: it is added, shown with events off,
                            ' fully reloaded with the Private filter whatever favListFilter says,
                            ' and left with nothing selected before events are turned back on.
                            AddExplorerToDocumentArea(OUTreeExplorer)
                            HideExplorerInDocumentArea(OUTreeExplorer)
                            OUTreeExplorer.CanGenerateEvent = False
                            OUTreeExplorer.Show()
                            OUTreeExplorer.RefreshGrid(False, True, FavouritesListFilter.Private, False)
                            OUTreeExplorer.ClearSelection()
                            OUTreeExplorer.CanGenerateEvent = True
                        End If

                        ' Restores the old scroll position only when it was past the top, still
                        ' exists in the new row set and is off-screen. Example: old index 40 with
                        ' 100 new rows and row 40 hidden scrolls to 40. With only 30 rows, or an
                        ' old index of 0 or -1, nothing changes.
                        If oldOuTreeExplorerFirstRowIndex > 0 Then
                            If oldOuTreeExplorerFirstRowIndex < OUTreeExplorer.RowsCount Then
                                If Not OUTreeExplorer.OUTreeExplorerDataGridView.Rows(oldOuTreeExplorerFirstRowIndex).Displayed Then
                                    OUTreeExplorer.OUTreeExplorerDataGridView.FirstDisplayedScrollingRowIndex = oldOuTreeExplorerFirstRowIndex
                                End If
                            End If
                        End If

                        If ViewBarIsShown Then
                            Me.ViewBar.Visible = True
                        Else
                            Me.ViewBar.Visible = False
                        End If
                        ' Runs after the grid is filled, so the selection is set against the new
                        ' rows.
                        SetSelection()
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Builds a new explorer of the ou type for the node's model (Nothing when Tag is not a
        ''' NodeBase), bound to the tree node, the tree and the given column view. It also wires
        ''' drag-drop, grid selection changes and mouse-down redirection. RefreshOUGrid calls it
        ''' only when no usable explorer exists, so each new instance gets its handlers once.
        ''' </summary>
        Private Sub CreateOuTreeExplorer(ByVal oNode As DevComponents.AdvTree.Node, ByVal columnView As Fundamentals.Model.Explorers.ExplorerView)
            Dim oudt As Fundamentals.Model.Nodes.NodeBase = Nothing
            If oNode IsNot Nothing AndAlso oNode.Tag IsNot Nothing Then
                oudt = TryCast(oNode.Tag, Fundamentals.Model.Nodes.NodeBase)
            End If
            OUTreeExplorer = New OUTreeExplorer(BaseClasses.ExplorerBase.ExplorerTypeEnum.ou, oudt, oNode, OUTree, False, columnView, True)
            Me.OUTreeExplorer.AllowDrop = True
            AddHandler Me.OUTreeExplorer.DragDrop, AddressOf Controls_DragDrop
            AddHandler Me.OUTreeExplorer.DragEnter, AddressOf Controls_DragEnter
            AddHandler OUTreeExplorer.GridSelectionChanged, AddressOf OUTreeExplorertGridSelectionChanged
            SubscribeAllControlsToRedirectMouseDown(OUTreeExplorer)
        End Sub

#End Region

        ''' <summary>
        ''' Collects the selected documents from the first source that applies, in this order: media
        ''' explorer, OU explorer, startup recent list, focused search grid, hierarchy explorer,
        ''' favourites, mail list tab, contact-group projects, visible search results. Only Document
        ''' and DocumentLight items are kept, and an empty list is returned when no source applies.
        ''' </summary>
        Public Function GetSelectedDocuments() As Fundamentals.Model.GartaNiaObjectList(Of OUItem)
            Dim selectedDocuments As New Fundamentals.Model.GartaNiaObjectList(Of OUItem)

            If Me.MediaExplorer IsNot Nothing AndAlso Me.MediaExplorer.Visible Then
                For Each item As OUItem In Me.MediaExplorer.SelectedItems
                    If item.Type = NodeType.Document OrElse item.Type = NodeType.DocumentLight Then
                        selectedDocuments.Add(item)
                    End If
                Next
            ElseIf OUTreeExplorer IsNot Nothing AndAlso OUTreeExplorer.Visible Then
                For Each item As OUItem In OUTreeExplorer.SelectedItems
                    If item.Type = NodeType.Document OrElse item.Type = NodeType.DocumentLight Then
                        selectedDocuments.Add(item)
                    End If
                Next
            ElseIf StartUpPage IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument.IsActive Then
                ' The recent-documents list adds the form's current OUItem once when any row is
                ' selected, with no type check.
                If StartUpPage.MostRecentlyUsedDocument.SelectedRowsCount > 0 Then
                    selectedDocuments.Add(Me.OUItem)
                End If

            ElseIf Me._ListSearchResults IsNot Nothing AndAlso Me._ListSearchResults.GridIsFocused And Me.OUItem IsNot Nothing Then
                If Me.OUItem.Type = Fundamentals.Enums.NodeType.Document OrElse Me.OUItem.Type = Fundamentals.Enums.NodeType.DocumentLight Then
                    selectedDocuments.Add(Me.OUItem)
                End If
            ElseIf Me.IsHierarchyItemExplorerSelected AndAlso Me.OUItem IsNot Nothing Then
                If Me.OUItem.Type = Fundamentals.Enums.NodeType.Document OrElse Me.OUItem.Type = Fundamentals.Enums.NodeType.DocumentLight Then
                    selectedDocuments.Add(Me.OUItem)
                End If

            ElseIf FavouriteTabsHolder IsNot Nothing AndAlso FavouriteTabsHolder.Visible Then
                Dim oUItems As List(Of OUItem) = FavouriteTabsHolder.OUItemSelection
                If oUItems IsNot Nothing AndAlso oUItems.Count > 0 Then
                    For Each item As OUItem In oUItems
                        If item.Type = Fundamentals.Enums.NodeType.Document OrElse item.Type = Fundamentals.Enums.NodeType.DocumentLight Then
                            selectedDocuments.Add(item)
                        End If
                    Next
                End If

            ElseIf SelectedMainRibbonTab = RibbonTabEnumItem.MailListTabItem AndAlso MailListDocumentExplorer IsNot Nothing AndAlso MailListDocumentExplorer.Visible Then
                For Each item As OUItem In MailListDocumentExplorer.SelectedItems
                    If item.Type = NodeType.Document OrElse item.Type = NodeType.DocumentLight Then
                        selectedDocuments.Add(item)
                    End If
                Next
            ElseIf Me.ContactGroupExplorer IsNot Nothing AndAlso Me.ContactGroupExplorer.RelatedProjectsTreeExplorer IsNot Nothing AndAlso Me.ContactGroupExplorer.RelatedProjectsTreeExplorer.Visible Then
                For Each grdDataRow As DataGridViewRow In Me.ContactGroupExplorer.RelatedProjectsTreeExplorer.OUTreeExplorerDataGridView.SelectedRows


                    ' Grid rows are mapped to items by their position in the binding source, so
                    ' the grid order must match the binding source order.
                    Dim item As OUItem = CType(Me.ContactGroupExplorer.RelatedProjectsTreeExplorer.OUItemListBindingSource(grdDataRow.Index), OUItem)

                    If item.Type = NodeType.Document OrElse item.Type = NodeType.DocumentLight Then
                        selectedDocuments.Add(item)
                    End If
                Next


            ElseIf Me._ListSearchResults IsNot Nothing AndAlso Me._ListSearchResults.Visible Then

                ' In this branch NodeType.Document and NodeType.DocumentLight items are taken.
                For Each grdDataRow As DataGridViewRow In Me._ListSearchResults.OUTreeExplorerDataGridView.SelectedRows

                    Dim item As OUItem = Me._ListSearchResults.GetOuItemByRowIndex(grdDataRow.Index)
                    If item.Type = NodeType.Document OrElse item.Type = NodeType.DocumentLight Then
                        selectedDocuments.Add(item)
                    End If
                Next
            End If

            Return selectedDocuments
        End Function


        ''' <summary>
        ''' When the tree has focus, only its selected node counts, and it is added only if it is a
        ''' File. Otherwise the explorer selection is converted only when every item is a File or
        ''' FileLight. Example: three files and one document give an empty list.
        ''' </summary>
        Public Function GetSelectedFiles() As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Nodes.File)
            Dim selectedFiles As New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Nodes.File)

            If OUTree IsNot Nothing AndAlso OUTree.Visible AndAlso OUTree.Focused _
                   AndAlso OUTree.SelectedNode IsNot Nothing Then
                If OUTree.SelectedNodeBase IsNot Nothing AndAlso TypeOf OUTree.SelectedNodeBase Is Fundamentals.Model.Nodes.File Then
                    selectedFiles.Add(CType(OUTree.SelectedNodeBase, Fundamentals.Model.Nodes.File))
                End If

            Else

                Dim selectedOUItems As List(Of OUItem) = Me.GetSelectedOUItems
                If selectedOUItems IsNot Nothing AndAlso selectedOUItems.Count > 0 Then
                    If selectedOUItems.Where(Function(o) o.Type = NodeType.File OrElse o.Type = NodeType.FileLight).Count = selectedOUItems.Count Then
                        For Each selectedItem As OUItem In selectedOUItems
                            selectedFiles.Add(selectedItem.GetFileNode)
                        Next
                    End If
                End If

            End If


            Return selectedFiles
        End Function


        ''' <summary>
        ''' Checks if all selected OUItems are of the same type
        ''' </summary>
        ''' <param name="isShortCutTheSame">It is also evaluated if the items have the same shortcut ( default = false)</param>
        ''' <returns>True if the items are of the same type</returns>
        Function IsSelectionHomogeneous(ByVal SelectedOUItems As List(Of OUItem), Optional ByVal isShortCutTheSame As Boolean = False) As Boolean
            ' Nothing, an empty list or a single item always count as homogeneous. Every later
            ' item is compared with the first item's type. Example: File, File, Folder returns
            ' False at the third item.
            If SelectedOUItems Is Nothing OrElse SelectedOUItems.Count <= 1 Then Return True
            Dim first As Boolean = True
            Dim templateType As NodeType
            For Each item As OUItem In SelectedOUItems
                If first Then
                    templateType = item.Type
                Else
                    If isShortCutTheSame Then
                        ' Shortcut mode counts a type and its shortcut type as equal, following
                        ' IsNodeTypeOrItsShortCutEqual.
                        If Not Enums.Convert.IsNodeTypeOrItsShortCutEqual(templateType, item.Type) Then Return False
                    ElseIf templateType <> item.Type Then
                        Return False
                    End If
                End If
                first = False
            Next
            Return True
        End Function

#Region "Methods for Getting selected CreationElements out of the Explorers"

        ''' <summary>
        ''' Probes the contact-group explorer, then the favourites tabs, then the OU explorer, and
        ''' returns Nothing when none of them is visible. Both contact explorers are asked with
        ''' True.
        ''' </summary>
        Public Function GetSelectedContacts(ByVal onlyUniqueItems As Boolean) As ContactItemList
            If ContactGroupExplorer IsNot Nothing AndAlso ContactGroupExplorer.Visible Then
                Return ContactGroupExplorer.GetSelected(True)
            ElseIf FavouriteTabsHolder IsNot Nothing AndAlso FavouriteTabsHolder.Visible Then
                Return FavouriteTabsHolder.GetSelected(True)
            ElseIf OUTreeExplorer IsNot Nothing AndAlso OUTreeExplorer.Visible Then
                Return OUTreeExplorer.GetSelectedContacts()
            End If
        End Function

        ''' <summary>
        ''' Prefers the visible contact-group explorer over the one inside the favourites tabs, and
        ''' returns Nothing when neither is visible.
        ''' </summary>
        Friend ReadOnly Property CurrentContactGroupExplorer() As ContactGroupExplorer
            Get
                If ContactGroupExplorer IsNot Nothing AndAlso ContactGroupExplorer.Visible Then
                    Return ContactGroupExplorer
                ElseIf FavouriteTabsHolder IsNot Nothing AndAlso FavouriteTabsHolder.Visible Then
                    Return FavouriteTabsHolder.ContactGroupExplorer
                End If
            End Get
        End Property

        ''' <summary>
        ''' The favourites task list wins when the favourites tabs are visible. Otherwise the main
        ''' TaskList is returned whether or not it is visible.
        ''' </summary>
        Friend ReadOnly Property CurrentTaskList() As TaskExplorer
            Get
                If FavouriteTabsHolder IsNot Nothing AndAlso FavouriteTabsHolder.Visible Then
                    Return FavouriteTabsHolder.TaskList
                ElseIf TaskList IsNot Nothing Then
                    Return TaskList
                End If
            End Get
        End Property

        Friend ReadOnly Property CurrentNotificationFolderExplorer() As NotificationFolderExplorer
            Get
                ' Returns Nothing when no notification explorer exists.
                If NotificationExplorer IsNot Nothing Then
                    Return NotificationExplorer.NotificationFolderExplorer
                End If
            End Get
        End Property

        Friend ReadOnly Property CurrentOUTreeExplorer() As OUTreeExplorer
            Get
                ' A document explorer in the multi-document host wins only when it belongs to the
                ' selected property handler and its grid has focus. Otherwise the visible
                ' explorers are probed in the order below, and Nothing is returned when none
                ' matches.
                If MyApplication.DocumentMultipleBaseHostWithoutCreateNew IsNot Nothing AndAlso MyApplication.DocumentMultipleBaseHostWithoutCreateNew.Visible Then
                    Dim lastSelectedPropertyHandler = MyApplication.DocumentMultipleBaseHostWithoutCreateNew.FindDocumentExplorerOfSelectedPropertyHandler
                    If lastSelectedPropertyHandler IsNot Nothing Then
                        Dim lastSelectedOUTreeExplorer = TryCast(lastSelectedPropertyHandler, OUTreeExplorer)

                        If lastSelectedOUTreeExplorer IsNot Nothing AndAlso lastSelectedOUTreeExplorer.GridIsFocused Then
                            Return lastSelectedOUTreeExplorer
                        End If
                    End If
                End If
                If OUTreeExplorer IsNot Nothing AndAlso OUTreeExplorer.Visible Then
                    Return OUTreeExplorer
                ElseIf Me._ListSearchResults IsNot Nothing AndAlso Me._ListSearchResults.Visible Then
                    Return _ListSearchResults
                ElseIf FavouriteTabsHolder IsNot Nothing AndAlso FavouriteTabsHolder.Visible Then
                    Return FavouriteTabsHolder.OUTreeExplorer
                ElseIf ContactGroupExplorer IsNot Nothing AndAlso ContactGroupExplorer.Visible AndAlso ContactGroupExplorer.RelatedProjectsTreeExplorer IsNot Nothing Then
                    Return ContactGroupExplorer.RelatedProjectsTreeExplorer

                End If
            End Get
        End Property

        Friend ReadOnly Property CurrentHierarchyItemExplorer() As HierarchyItemExplorer
            Get
                ' The journal explorer wins over the favourites hierarchy explorer, and Nothing is
                ' returned when neither is visible.
                If JournalTreeExplorer IsNot Nothing AndAlso JournalTreeExplorer.Visible Then
                    Return JournalTreeExplorer
                ElseIf FavouriteTabsHolder IsNot Nothing AndAlso FavouriteTabsHolder.Visible Then
                    Return FavouriteTabsHolder.HierarchyItemExplorer
                End If
            End Get
        End Property

#End Region

    End Class

End Namespace
