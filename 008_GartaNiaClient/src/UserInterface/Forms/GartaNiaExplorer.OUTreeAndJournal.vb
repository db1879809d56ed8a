' Links the organization tree and the journal tree in the explorer to the grids, ribbon buttons
' and actions that depend on their selection. Selecting an organization node drives the main
' refresh, which covers the grids, ribbon state, feature ads, back/forward stacks and the shared
' archiving location, while smaller handlers cover delete, locate, path, selection-change and Tab
' events. On the journal side, JournalButtonItem_Click and ReInitJournalTree make sure a journal
' tree sits in JournalPanel. Journal node selection then goes through RefreshJournalTreeGrid,
' which creates or reuses the one JournalTreeExplorer. CheckJournalRibbonButtons sets the create,
' edit, delete and move buttons and stores the grid item in JournalListItem, which the edit and
' delete handlers later read when the grid has focus.
Imports DevComponents.DotNetBar
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.CommonFunctions
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Client.ActionModel
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.UserInterface.Forms

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits FormBase

#Region "OUData"
    ''' <summary>
    ''' Runs after every organization tree selection; e may be Nothing, so each use of e or e.Node
    ''' is guarded. The grid, ribbon and feature-ad work runs only while RespondToSelect is True.
    ''' The view-panel check, stack cleanup, permission form, gallery and archiving location run
    ''' regardless of that flag.
    ''' </summary>
    Private Sub OU_AfterNodeSelect(ByVal sender As Object, ByVal e As DevComponents.AdvTree.AdvTreeNodeEventArgs) Handles OUTree.AfterNodeSelect
        If Not OUTree Is Nothing Then OUTree.Refresh()
        InitParentFileControlFields()

        ParentFileControl.RemoveNecassaryControlsAndGoBack(False, False, False, False)

        ParentFileControl.UpdateCaseFolderItemLabels()
        ' hide the default sorting button
        DefaultSortingButton.Visible = False

        ' BEGIN: !!! BY default respontd to user's TreeSelection
        If Me.RespondToSelect = True Then
            ' The parent file control is hidden unless the selected node lies below a file;
            ' ShowParentFileControl further down decides whether it appears again.
            If Me.OUTree.IsSelectedNodeBelowFile = False Then Me.ParentFileControl.Visible = False
            ClearCollection()

            RefreshButtonItem.Enabled = True

            ' The current file is cleared only when the selection is neither a file node nor a
            ' file folder node, so moving within a file keeps it.
            If Me.OUTree.IsFileNodeSelected = False AndAlso Me.OUTree.IsFileFolderNodeSelected = False Then
                SetCurrentFile(Nothing)
            End If

            ' There are three cases. A search-result node in a visible explorer always hides the
            ' back-to-OU button, and only daily-mail nodes also refresh the mail grid. Otherwise,
            ' when the organization button is checked, daily-mail nodes refresh the mail grid and
            ' other nodes refresh the OU grid. When neither holds, no grid is refreshed here.
            If Not Me.OUTreeExplorer Is Nothing AndAlso Me.OUTreeExplorer.Visible AndAlso CType((Me.OUTree), Client.UI.GartaniaTreeView.GartaniaTreeView).NodeIsSearchResult Then
                If Me.OUTree.IsDailyMailNodeSelected Then
                    Me.OUTreeExplorer.HideBackToOUButton()
                    RefreshDailyMailGrid()
                Else
                    Me.OUTreeExplorer.HideBackToOUButton()
                End If
            ElseIf OrganizationButtonItem.Checked Then
                If Me.OUTree.IsDailyMailNodeSelected = True Then
                    RefreshDailyMailGrid()
                Else
                    If Not e Is Nothing Then
                        If Not Me.OUTreeExplorer Is Nothing Then
                            ' Paging restarts at page 1 for each newly selected node, so the page
                            ' reached on the previous node is not reused.
                            Me.OUTreeExplorer.PageNumber = 1
                        End If
                        RefreshOUGrid(e.Node, False, True, FavouritesListFilter.All)
                    End If
                End If
            End If

            ' Any selection forces organization view by raising the button's click from code, but
            ' only after the checked state has already been used above to choose the grid refresh.
            If Not Me.OrganizationButtonItem.Checked Then Me.OrganizationButtonItem.RaiseClick(eEventSource.Code)

            ' When the current explorer is a picture or media explorer, its
            ' SelectFirstItemIfFilmStrip result decides whether the ribbon check below is skipped.
            ' If ExplorerManager is Nothing or the explorer is of another type, the flag stays
            ' False and the ribbon is checked against the tree node.
            Dim bFileSelectInImageBox As Boolean = False
            If Not GartaNia.Client.Common.MyApplication.ExplorerManager Is Nothing AndAlso TypeOf (GartaNia.Client.Common.MyApplication.ExplorerManager.CurrentExplorer) Is Client.UserInterface.PictureExplorer Then
                bFileSelectInImageBox = CType(GartaNia.Client.Common.MyApplication.ExplorerManager.CurrentExplorer, PictureExplorer).SelectFirstItemIfFilmStrip
            ElseIf Not GartaNia.Client.Common.MyApplication.ExplorerManager Is Nothing AndAlso TypeOf (GartaNia.Client.Common.MyApplication.ExplorerManager.CurrentExplorer) Is Client.UserInterface.MediaExplorer Then
                bFileSelectInImageBox = CType(GartaNia.Client.Common.MyApplication.ExplorerManager.CurrentExplorer, MediaExplorer).SelectFirstItemIfFilmStrip
            End If
            If Not bFileSelectInImageBox AndAlso Not e Is Nothing Then
                CheckRibbonButtons(Nothing, Nothing, e.Node, False)
            End If

            ShowParentFileControl(OrganisationTab, SourceOfCallTheMethod.TreeNodeSelect)
            CheckCustomExplorerViewButton_ViewBarRefresh()
            If Me.ParentFileControl.Visible Then
                ' These ads appear only while the parent file control is visible. The quick-search
                ' ad also needs at least one quick-search button and a non-Nothing first button to
                ' anchor to.
                GartaNia.Client.Common.MyApplication.ShowFeatureAd(Fundamentals.Model.Feature.FeatureEnum.AdvancedShortcutSearch, Me.ParentFileControl.ExternalAdvSearchButtonItem, Me)
                Dim firstQuickSearchButton As DevComponents.DotNetBar.ButtonItem = Me.ParentFileControl.FirstQuickSearchButton
                If Me.ParentFileControl.HasQuickSearchButtons AndAlso Not firstQuickSearchButton Is Nothing Then
                    GartaNia.Client.Common.MyApplication.ShowFeatureAd(Fundamentals.Model.Feature.FeatureEnum.SearchShortcutsCreateQuickSearchButton, firstQuickSearchButton, Me)
                End If
            End If

            If Not Me.OUTreeExplorer Is Nothing Then
                If Me.OUTreeExplorer.EmailGroupingControlIsVisible Then Me.OUTreeExplorer.ShowEmailGroupingControlFeatureAd()
            End If

            If Not Me.OUTreeExplorer Is Nothing Then
                GartaNia.Client.Common.MyApplication.ShowFeatureAd(Fundamentals.Model.Feature.FeatureEnum.PreviewPanel, Me.OUTreeExplorer.PreviewButtonItem, Me)
            End If

        End If
        ' END: !!! BY default respontd to user's TreeSelection

        CheckViewPanelButtons()

        If Not e Is Nothing Then
            ' The newly selected node is removed from both the back and forward stacks. This is
            ' skipped while the navigation control is rearranging nodes, and for nodes whose Tag
            ' is not a NodeBase.
            If Not e.Node Is Nothing AndAlso Not e.Node.Tag Is Nothing AndAlso TypeOf e.Node.Tag Is Nodes.NodeBase AndAlso Not BackForwardNavigationControl.InRearrangeNodes Then
                'remove from ForwardStack and BackStack -> from NodeChange event
                Dim oNode As DevComponents.AdvTree.Node = e.Node
                If Not oNode Is Nothing Then
                    BackForwardNavigationControl.RemoveNodeFromStack(BackForwardNavigationControl.BackStack, oNode)
                    BackForwardNavigationControl.RemoveNodeFromStack(BackForwardNavigationControl.ForwardStack, oNode)
                End If
            End If
            Me.RefreshPermisionForm(e.Node)
        End If

        Me.BuildGallery()

        ' With the archiving setting on, each selection loads the shared information from the
        ' offline storage path, writes the node's file id into it and saves it straight away.
        If Not e Is Nothing AndAlso Fundamentals.Model.Setting.Values.GetSettingUseSelectedFileAsLocationForArchiving AndAlso Not e.Node Is Nothing AndAlso TypeOf (e.Node.Tag) Is Nodes.NodeBase Then
            Dim oNode As Nodes.NodeBase = e.Node.Tag
            Dim oSharedInfo As Functions.SharedInformation.SharedGartaniaInformation = Functions.SharedInformation.SharedGartaniaInformation.Initialize(Fundamentals.Model.Providers.Offline.OfflineStorage.GartaniaSharedInformationPath)
            oSharedInfo.SelectedFileId = oNode.GetFileId
            oSharedInfo.Save()
        End If

        Me.CheckFavFiewFilterVisibility()
    End Sub

    ''' <summary>
    ''' need to delete image folder
    ''' </summary>
    ''' <param name="imageFolder"></param>
    Private Sub OUTree_NeedDeleteFileFolder(ByVal imageFolder As Fundamentals.Model.Nodes.FileFolder) Handles OUTree.NeedDeleteImageFolder

        ' The parent of the tree's current selection, not of imageFolder, is captured before the
        ' delete runs, and it is reselected only when the action returns OK.
        Dim newSelNode As DevComponents.AdvTree.Node

        ' The action carries the folder's own and parent ids and types, plus the tree and explorer
        ' it was opened from.
        Dim oAction As ActionBase = New FileFolderAction
        oAction.Job = Fundamentals.Enums.Job.NodeDelete_FileFolder
        oAction.OpenerType = Action.OpenerType.Tree
        oAction.Explorer = Me.OUTreeExplorer
        oAction.Tree = Me.OUTree
        oAction.Id = imageFolder.Id
        oAction.Type = imageFolder.NodeType
        oAction.Name = imageFolder.Name
        oAction.ParentId = imageFolder.Parent
        oAction.ParentType = imageFolder.ParentNodeType
        newSelNode = Me.OUTree.SelectedNode.Parent

        If New Action(oAction).Execute = DialogResult.OK Then Me.OUTree.SelectedNode = newSelNode
    End Sub

    Private Sub OUTree_LocatePerformed() Handles OUTree.LocatePerformed
        ' After a locate, the view switches to organization mode unless it is already checked.
        If Not Me.OrganizationButtonItem.Checked Then Me.OrganizationButtonItem.RaiseClick(eEventSource.Code)
    End Sub

    Private Sub OUTree_PathChanged() Handles OUTree.PathChanged
        ' The top panel is made visible before the selected node is scrolled into view, and it is
        ' repainted last.
        Me.TopTableLayoutPanel.Visible = True
        If Not Me.OUTree.SelectedNode Is Nothing Then Me.OUTree.SelectedNode.EnsureVisible()

        Me.TopTableLayoutPanel.Refresh()
    End Sub

    ''' <summary>
    ''' Clears media playback, previews, the slide show and preview threads, and resets the
    ''' favourites filter to its view-all button. The ribbon is reset here only when nothing is
    ''' selected; otherwise the selection handler checks it.
    ''' </summary>
    Private Sub OUTree_NodeSelectionChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles OUTree.SelectionChanged
        RemoveFlyingControl()
        If Not Me.MediaExplorer Is Nothing Then
            Me.MediaExplorer.CleanMediaPlayer()
            Me.MediaExplorer.ClearPreview()
        End If
        StopMediaSlideShow()
        If Me.OUTree.SelectedNode Is Nothing Then
            CheckRibbonButtons(Nothing, Nothing, Nothing, False)
        End If
        Me.ClearAllPreviewThreads()
        Me.FavButtonsUncheckAll()
        If Not Me.FavViewAllButtonItem Is Nothing Then Me.FavViewAllButtonItem.Checked = True
        ' Passes the new selection, which may be Nothing, on to the parent file control.
        If Not Me.ParentFileControl Is Nothing Then Me.ParentFileControl.SelectedNode = Me.OUTree.SelectedNode
    End Sub

    Private Sub OUTree_TabKeyPressed() Handles OUTree.TabKeyPressed
        ' Tab moves focus from the tree into the current explorer's grid; with no explorer,
        ' nothing happens.
        If Not Me.CurrentExplorer Is Nothing Then
            Me.CurrentExplorer.FocusGrid()
        End If
    End Sub
    Private Sub ContactTypeTree_TabKeyPressed(ByVal shiftPressed As Boolean) Handles ContactTree.TabKeyPressed
        If Not Me.ContactGroupExplorer Is Nothing Then
            ' Shift+Tab goes to the related-projects grid when it is visible and otherwise to the
            ' address-book grid, while a plain Tab always goes to the address-book grid.
            If shiftPressed Then
                If Me.ContactGroupExplorer.RelatedProjectsTreeExplorer.Visible Then
                    Me.ContactGroupExplorer.RelatedProjectsTreeExplorer.FocusGrid()
                Else
                    Me.ContactGroupExplorer.FocusABGridAndSelect()
                End If
            Else
                Me.ContactGroupExplorer.FocusABGridAndSelect()
            End If
        End If
    End Sub

#End Region

#Region "JournalData"

    ''' <summary>
    ''' Rebuilds the journal tree only when it has no nodes. It disposes the old control, creates
    ''' one with loadRoot and no path selector, adds it to JournalPanel and selects the first node
    ''' if any exist. A tree that already has nodes is left as it is.
    ''' </summary>
    Public Sub ReInitJournalTree(Optional ByVal loadRoot As Boolean = False)
        If Me.JournalTree.Nodes Is Nothing OrElse Me.JournalTree.Nodes.Count = 0 Then
            Me.JournalTree.Dispose()
            Me.JournalTree = Nothing
            Me.JournalTree = New Client.UI.GartaniaTreeView.JournalTree(loadRoot, Nothing)

            Me.JournalPanel.Controls.Add(Me.JournalTree)
            If Not Me.JournalTree.Nodes Is Nothing AndAlso Me.JournalTree.Nodes.Count > 0 Then Me.JournalTree.SelectedNode = Me.JournalTree.Nodes(0)
        End If
    End Sub

    ''' <summary>
    ''' A Nothing node is replaced by a new node tagged with JournalItemNode.Create from the
    ''' provider, so the rest of the method always has a NodeBase tag to read an Id from.
    ''' </summary>
    Public Sub RefreshJournalTreeGrid(ByVal oNode As DevComponents.AdvTree.Node)

        If oNode Is Nothing Then
            oNode = New DevComponents.AdvTree.Node()
            oNode.Tag = Fundamentals.Model.Nodes.JournalItemNode.Create(My.MyApplication.Provider)
        End If

        ' The first call creates the explorer and loads HierarchyItems by the node's Id. Later
        ' calls reuse the same explorer and only swap its node, item node and items.
        If Me.JournalTreeExplorer Is Nothing Then
            Me.HierarchyItems = Fundamentals.Model.HierachyItems.HierarchyItem.LoadByItemId(My.MyApplication.Provider, CType(oNode.Tag, Nodes.NodeBase).Id)
            Me.JournalTreeExplorer = New HierarchyItemExplorer(Me.HierarchyItems, CType(oNode.Tag, Nodes.NodeBase), oNode, JournalTree, HierarchyItemExplorer.TypeLocate.OU_OnJournalPanel)
            Me.JournalTreeExplorer.Name = "TAXONOMY_EXPLORER"
            ' The handler is attached only when the explorer is created, so each grid selection
            ' change calls CheckJournalRibbonButtons once.
            AddHandler Me.JournalTreeExplorer.GridSelectionChanged, AddressOf CheckJournalRibbonButtons
            Me.JournalTreeExplorer.Dock = DockStyle.Fill

            Me.AddExplorerToDocumentArea(Me.JournalTreeExplorer)
        Else

            ' CanGenerateEvent is False while the item node, node and items are replaced, and is
            ' set back to True only after all three are set.
            Me.JournalTreeExplorer.CanGenerateEvent = False

            Me.JournalTreeExplorer.ItemNode = oNode
            Me.JournalTreeExplorer.Node = CType(oNode.Tag, Nodes.NodeBase)
            Me.JournalTreeExplorer.HierarchyItems = Fundamentals.Model.HierachyItems.HierarchyItem.LoadByItemId(My.MyApplication.Provider, CType(oNode.Tag, Nodes.NodeBase).Id)
            Me.JournalTreeExplorer.CanGenerateEvent = True
        End If
        Me.HideExplorerInDocumentArea(Me.JournalTreeExplorer)

        ' The search results list is hidden so that only the journal explorer shows in the
        ' document area.
        If Not Me._ListSearchResults Is Nothing Then Me._ListSearchResults.Hide()

        ' Show and RefreshGrid also run with CanGenerateEvent False, which is restored to True
        ' after the reload.
        Me.JournalTreeExplorer.CanGenerateEvent = False
        Me.JournalTreeExplorer.Show()
        Me.JournalTreeExplorer.RefreshGrid()
        Me.JournalTreeExplorer.CanGenerateEvent = True
    End Sub

    Private Sub JournalTree_AfterNodeSelect(ByVal sender As Object, ByVal e As DevComponents.AdvTree.AdvTreeNodeEventArgs) Handles JournalTree.AfterNodeSelect
        ' Works only while IsNodeSelectWorks is set. A node whose DataKeyString starts with
        ' "$DUMMY$" skips both the grid refresh and the button check. A Nothing e.Node takes the
        ' Else branch and is refreshed as a newly created JournalItemNode.
        If My.Application.IsNodeSelectWorks Then

            Dim bShowJournalListOnly As Boolean = False


            If Not e.Node Is Nothing AndAlso Not String.IsNullOrEmpty(e.Node.DataKeyString) AndAlso e.Node.DataKeyString.StartsWith("$DUMMY$") Then
                bShowJournalListOnly = True
            Else
                Me.RefreshJournalTreeGrid(e.Node)
            End If

            Me.JournalRibbonTabItem.Checked = True

            Me.MainRibbon.Refresh()
            If Not bShowJournalListOnly Then Me.CheckJournalRibbonButtons(Nothing, e.Node)
        End If
    End Sub

    ''' <summary>
    ''' Handles the GotFocus event of the JournalTreeExplorer control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
    Private Sub JournalTreeExplorer_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles JournalTreeExplorer.GotFocus
        JournalRibbonTabItem.Checked = True
    End Sub

    ''' <summary>
    ''' Double-clicking a grid item drills down in the tree. It expands the selected node, selects
    ''' the first child whose NodeBase Id equals the item's Id, and expands that child. Nothing
    ''' changes if no tree node is selected or no child matches.
    ''' </summary>
    Private Sub JournalExplorer_GridDoubleClick(ByVal Item As Fundamentals.Model.HierachyItems.HierarchyItem) Handles JournalTreeExplorer.GridDoubleClick
        ' get new selected node
        If Not Me.JournalTree.SelectedNode Is Nothing Then
            Me.JournalTree.SelectedNode.Expand()
            For Each currentNode As DevComponents.AdvTree.Node In Me.JournalTree.SelectedNode.Nodes
                If CType(currentNode.Tag, Nodes.NodeBase).Id = Item.Id Then
                    Me.JournalTree.SelectedNode = currentNode
                    currentNode.Expand()
                    Exit For
                End If
            Next
        End If
    End Sub

    Private Sub JournalButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles JournalButtonItem.Click

        ' A journal tree is created with the path selector only if JournalPanel does not already
        ' hold the current one.
        If Not Me.JournalPanel.Controls.Contains(Me.JournalTree) Then

            Me.JournalTree = New Client.UI.GartaniaTreeView.JournalTree(False, Me.ExplorerTreeViewPathSelector)
            Me.JournalPanel.Controls.Add(Me.JournalTree)

        End If

        ' Reselecting is allowed unless an existing explorer reports CanReselectItem as False;
        ' with no explorer yet, it is always allowed.
        Dim bReselectAllowed As Boolean = True
        If Not JournalTreeExplorer Is Nothing Then
            bReselectAllowed = JournalTreeExplorer.CanReselectItem
        End If

        If bReselectAllowed Then

            ' If a node is selected or the tree is empty, the grid is refreshed directly; with an
            ' empty tree it gets Nothing, so it shows a new JournalItemNode. Otherwise the first
            ' node is selected instead of refreshing here.
            If Not Me.JournalTree.SelectedNode Is Nothing OrElse Me.JournalTree.Nodes.Count <= 0 Then
                RefreshJournalTreeGrid(Me.JournalTree.SelectedNode)
            Else
                Me.JournalTree.SelectedNode = Me.JournalTree.Nodes(0)
            End If

            ' For an empty tree the ribbon is reset and rechecked with no item or node, which
            ' leaves the create button enabled only by permission.
            If Me.JournalTree.Nodes.Count = 0 Then
                ResetJournalRibbonBar()
                CheckJournalRibbonButtons(Nothing, Nothing)
            End If

            Me.JournalRibbonTabItem.Checked = True
            Me.MainRibbon.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Each of these reports whether one navigation button is checked, read straight from its
    ''' Checked state.
    ''' </summary>
    Public Function IsTaxonomyExplorerSelected() As Boolean
        Return JournalButtonItem.Checked
    End Function

    Public Function IsTaskExplorerSelected() As Boolean
        Return TaskButtonItem.Checked
    End Function

    Public Function IsSearchPanelSelected() As Boolean
        Return SearchButtonItem.Checked
    End Function

    Public Function IsAddressBookPanelSelected() As Boolean
        Return AddressBookButtonItem.Checked
    End Function

    ''' <summary>
    ''' An item whose Type is not JournalTree is handled as an organization item. It is converted to
    ''' OUItem, checked through CheckRibbonButtons with IsJournalPanelActive set to True, and the
    ''' method returns before any journal button is touched.
    ''' </summary>
    Private Overloads Sub CheckJournalRibbonButtons(ByVal Item As Fundamentals.Model.HierachyItems.HierarchyItem, ByVal node As DevComponents.AdvTree.Node)
        If Not Item Is Nothing AndAlso Item.Type <> NodeType.JournalTree Then
            Me.IsJournalPanelActive = True

            Me.ActivateOrgTab()

            Me.OUItem = Client.UserInterface.OU.OUItem.ConvertHierarchyItemToOUItem(CType(Item, Fundamentals.Model.HierachyItems.Organization.OrganizationItem), ImageResolution.Large, BaseClasses.ExplorerBase.ExplorerTypeEnum.OU, Nothing)
            CheckRibbonButtons(Nothing, Me.OUItem, Nothing, False)
            Me.IsJournalPanelActive = False
            Exit Sub
        End If

        Me.JournalCreateButtonItem.Enabled = GeneralPermission.HasPermission([Function].JournalItem_Create)

        If Not Item Is Nothing Then
            Dim bInUse As Boolean = False


            If TypeOf Item Is Fundamentals.Model.HierachyItems.Taxonomy.Item Then
                ' Delete needs both the permission and the item not being in use in
                ' DependencyCache under TaxonomyItem. Move needs ParentId > 0; for example,
                ' ParentId 0 leaves move disabled.
                bInUse = GartaNia.Functions.DependencyCache.InUse(My.MyApplication.Provider, NodeType.TaxonomyItem, GartaNia.Client.Common.MyApplication.DependenceList, Item.Id, "")
                Me.JournalRibbonTabItem.Checked = True
            ElseIf TypeOf Item Is Fundamentals.Model.HierachyItems.Organization.OrganizationItem Then
                Me.ActivateOrgTab()

                Me.OUItem = Client.UserInterface.OU.OUItem.ConvertHierarchyItemToOUItem(CType(Item, Fundamentals.Model.HierachyItems.Organization.OrganizationItem), ImageResolution.Large, BaseClasses.ExplorerBase.ExplorerTypeEnum.OU, Nothing)
                CheckRibbonButtons(Nothing, Me.OUItem, Nothing, False)
            End If

            ' JournalListItem keeps the item so that the edit and delete handlers can act on it
            ' while the grid has focus.
            Me.JournalListItem = Item

            If Not bInUse Then
                Me.JournalDeleteButtonItem.Enabled = GeneralPermission.HasPermission([Function].JournalItem_Delete)
            Else
                Me.JournalDeleteButtonItem.Enabled = False
            End If

            Me.JournalEditButtonItem.Enabled = GeneralPermission.HasPermission([Function].JournalItem_Edit)

            Me.JournalMoveButtonItem.Enabled = CBool(Item.ParentId > 0)

            Me.JournalRefreshButtonItem.Enabled = True
        Else
            Me.JournalDeleteButtonItem.Enabled = False
            Me.JournalEditButtonItem.Enabled = False
            Me.JournalMoveButtonItem.Enabled = False
        End If

        ' Without a node, the tree's selection is used. For a non-virtual node while the tree has
        ' focus, delete, edit, refresh and move are recomputed from the node, overriding the item
        ' results above.
        If node Is Nothing Then node = JournalTree.SelectedNode

        If Not node Is Nothing Then
            Select Case CType(node.Tag, Nodes.NodeBase).NodeType
                Case NodeType.JournalTree
                    Me.JournalCreateButtonItem.Enabled = GeneralPermission.HasPermission([Function].JournalItem_Create)

                Case NodeType.JournalMailTree
                    Me.JournalCreateButtonItem.Enabled = GeneralPermission.HasPermission([Function].JournalItem_Create)
            End Select

            If Not TypeOf (node.Tag) Is Nodes.VirtualNode AndAlso JournalTree.Focused Then
                Dim bInUse As Boolean = GartaNia.Functions.DependencyCache.InUse(My.MyApplication.Provider, NodeType.TaxonomyItem, GartaNia.Client.Common.MyApplication.DependenceList, CType(node.Tag, Nodes.NodeBase).Id, "")
                ' Delete from the tree also needs Parent > 0, so a top-level node can never be
                ' deleted, whatever its dependencies.
                If Not bInUse AndAlso CType(node.Tag, Nodes.NodeBase).Parent > 0 Then
                    Me.JournalDeleteButtonItem.Enabled = GeneralPermission.HasPermission([Function].JournalItem_Delete)
                Else
                    Me.JournalDeleteButtonItem.Enabled = False
                End If

                ' deletable holds the edit permission and sets the edit button through
                ' SetPropertiesButtonEnabled.
                Dim deletable As Boolean = GeneralPermission.HasPermission([Function].JournalItem_Edit)

                SetPropertiesButtonEnabled(JournalEditButtonItem, deletable)
                Me.JournalRefreshButtonItem.Enabled = True
                Me.JournalMoveButtonItem.Enabled = CBool(CType(node.Tag, Nodes.NodeBase).Parent > 0)
            End If
        Else
            ' With no node at all, create is enabled only when the tree is empty and the
            ' permission is granted. For example, a tree with 3 nodes and none selected leaves
            ' create disabled.
            Me.JournalCreateButtonItem.Enabled = GeneralPermission.HasPermission([Function].JournalItem_Create) And (JournalTree.Nodes.Count = 0)
            Me.TopTableLayoutPanel.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' When the selected ribbon tab maps to enum value 0, the whole ribbon is reset; on any other
    ''' tab only the journal delete and edit buttons are disabled.
    ''' </summary>
    Private Sub ResetJournalRibbonBar()
        ' reset only if items are visible in the
        Dim iRet As RibbonTabEnumItem = GetRibbonTabEnumItemByMainRibbonSelectedTab()
        If iRet = 0 Then
            ' Taxonomy items will reset
            ResetRibbon(Nothing)
        Else
            Me.JournalDeleteButtonItem.Enabled = False
            Me.JournalEditButtonItem.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The target comes from whichever control has focus. With the grid focused and an item stored,
    ''' the grid item's fields are used; with the tree focused and a node selected, the node's
    ''' fields are used. If neither holds, the action runs with only Tree and Explorer set.
    ''' </summary>
    Private Sub JournalEditButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles JournalEditButtonItem.Click
        Dim oAction As New TaxonomyAction
        oAction.Tree = Me.JournalTree
        oAction.Explorer = Me.JournalTreeExplorer
        If Not Me.JournalTreeExplorer Is Nothing AndAlso Me.JournalTreeExplorer.HierarchyItemDataGridView.Focused AndAlso Not Me.JournalListItem Is Nothing Then
            oAction.Id = Me.JournalListItem.Id
            oAction.Name = Me.JournalListItem.DisplayName
            oAction.Type = Me.JournalListItem.Type
            oAction.Job = Job.JournalItemEdit
            oAction.OpenerType = Action.OpenerType.Grid
            oAction.ParentId = Me.JournalListItem.ParentId
            oAction.ParentType = Me.JournalListItem.ParentType
        ElseIf Me.JournalTree.Focused AndAlso Not Me.JournalTree.SelectedNode Is Nothing Then
            Dim node = CType(Me.JournalTree.SelectedNode.Tag, Nodes.NodeBase)
            oAction.Id = node.Id
            oAction.Name = node.Name
            oAction.Type = node.NodeType
            oAction.Job = Job.JournalItemEdit
            oAction.OpenerType = Action.OpenerType.Tree
            oAction.ParentId = node.Parent
            oAction.ParentType = node.ParentNodeType
        End If
        Dim oRet As DialogResult
        oRet = New Action(oAction).Execute()
    End Sub

    ''' <summary>
    ''' Chooses the target the same way as edit, by focus. After an OK result, the parent captured
    ''' beforehand is selected, but only if the tree still has focus.
    ''' </summary>
    Private Sub JournalDeleteButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles JournalDeleteButtonItem.Click
        Dim selectedNodePostDelete As DevComponents.AdvTree.Node

        Dim oAction As New TaxonomyAction
        oAction.Tree = Me.JournalTree
        oAction.Explorer = Me.JournalTreeExplorer

        ' The parent is read before the action because the deleted node leaves the tree. It
        ' stays Nothing when no node is selected.
        If Not Me.JournalTree.SelectedNode Is Nothing Then selectedNodePostDelete = Me.JournalTree.SelectedNode.Parent

        ' The grid branch reads JournalListItem, which CheckJournalRibbonButtons last set from a
        ' grid selection.
        If Not Me.JournalTreeExplorer Is Nothing AndAlso Me.JournalTreeExplorer.HierarchyItemDataGridView.Focused AndAlso Not Me.JournalListItem Is Nothing Then
            oAction.Id = Me.JournalListItem.Id
            oAction.Name = Me.JournalListItem.DisplayName
            oAction.Type = Me.JournalListItem.Type
            oAction.ParentId = Me.JournalListItem.ParentId
            oAction.Job = Job.JournalItemDelete
            oAction.OpenerType = Action.OpenerType.Grid
        ElseIf Me.JournalTree.Focused AndAlso Not Me.JournalTree.SelectedNode Is Nothing Then
            Dim node = CType(Me.JournalTree.SelectedNode.Tag, Nodes.NodeBase)
            oAction.Id = node.Id
            oAction.Name = node.Name
            oAction.Type = node.NodeType
            oAction.ParentId = node.Parent
            oAction.Job = Job.JournalItemDelete
            oAction.OpenerType = Action.OpenerType.Tree
        End If
        Dim oRet As DialogResult
        oRet = New Action(oAction).Execute
        If oRet = DialogResult.OK AndAlso Me.JournalTree.Focused Then
            Me.JournalTree.SelectedNode = selectedNodePostDelete
        End If


    End Sub

#End Region


End Class
End Namespace
