' Runs searches from the explorer form and shows their results. A saved criteria is applied by
' ExecuteSearchBySearchCriteria: it clears the old grid rows, fills the filter panel, clicks the
' search button, selects a result view and shows detailed or list results. The two RunOUSearch
' handlers receive quick-search and full-search results from ParentFileControl. If the result is a
' single file, they open that file. Otherwise they load the items into the shared OUTreeExplorer
' field, which is created once and then reused, and set the "more results" status message.
' DisableViewBarByCondition greys out the view bar while results are shown, and
' GoBackToOUButton_Click turns it back on.
#If Not SILVERLIGHT Then

Imports System.ComponentModel
Imports System.Web
Imports System.Messaging

Imports DevComponents.DotNetBar
Imports AdvTree = DevComponents.AdvTree.AdvTree
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar.SuperGrid
Imports DevComponents.DotNetBar.SuperGrid.Style

Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UI.GartaniaTreeView

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits BaseClasses.FormBase
    Implements System.Windows.Forms.IMessageFilter, IHiddableForm, IHotKeysDefinable

#Region "Variables"

#Region "Query Search"
    ''' <summary>
    ''' Statistics of the last non-empty quick search, set by the quick-search overload of
    ''' RunOUSearch.
    ''' </summary>
    Dim _ListSearchStatistics As Fundamentals.Model.HierachyItems.HierarchyItem
    ''' <summary>
    ''' Read by both RunOUSearch overloads: when False, the refine-search message is still stored in
    ''' SearchMoreResultsInfoMessage but is not pushed to the explorer's status bar.
    ''' </summary>
    Dim _IsListSearchProcessed As Boolean
    ''' <summary>
    ''' Stores the message to be shown to the user in case the search count is higher than what is displayed in the grid.
    ''' </summary>
    ''' <remarks></remarks>
    Private SearchMoreResultsInfoMessage As String

#End Region

    ''' <summary>
    ''' CheckSearchButtons treats Nothing here, while the filter panel exists, as "no results" and
    ''' disables the page navigator.
    ''' </summary>
    Public SearchResults As Search.SearchResults
    ''' <summary>
    ''' Source of the selection read by GetSelected_SearchCriterias; when it is Nothing that method
    ''' returns Nothing.
    ''' </summary>
    Public AllSearches As Search.ListAllSearchesControl
    Private LastSearchPreference As Fundamentals.Model.Preferences.SearchUserPreferences
    ''' <summary>
    ''' Set to this form at the end of ExecuteSearchBySearchCriteria.
    ''' </summary>
    Private ActiveForm As Form

    Friend WithEvents MediaExplorer As UserInterface.MediaExplorer
    Friend WithEvents OUTree As UI.GartaniaTreeView.OU
    Friend WithEvents OrganisationTab As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents JournalDeleteButtonItem As GartaNiaRibbonButton
    Friend WithEvents ABDeleteButtonItem As GartaNiaRibbonButton
    Friend WithEvents SearchButtonItem As GartaNiaRibbonButton
    ''' <summary>
    ''' Holds one entry per result page; CheckSearchButtons compares its SelectedIndex with the
    ''' first and last entry to decide which navigation buttons stay enabled.
    ''' </summary>
    Friend WithEvents PageComboBox As DevComponents.DotNetBar.ComboBoxItem
    Friend WithEvents PageNavigatorSearchResultItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents FirstPageButton As GartaNiaRibbonButton
    Friend WithEvents PreviousPageButton As GartaNiaRibbonButton
    Friend WithEvents NextPageButton As GartaNiaRibbonButton
    Friend WithEvents LastPageButton As GartaNiaRibbonButton
    Friend WithEvents ViewBar As DevComponents.DotNetBar.Bar
    ''' <summary>
    ''' Raises ExecuteQuickSearch and ExecuteSearch, which are handled by the two RunOUSearch
    ''' overloads.
    ''' </summary>
    Friend WithEvents ParentFileControl As UserInterface.ExplorerControls.ParentFileControl
    Friend WithEvents DeleteButtonItem As GartaNiaRibbonButton
    Friend WithEvents FavouriteTabsHolder As UserInterface.Favourite.FavouriteTabsHolder
    ''' <summary>
    ''' Created lazily by RunOUSearch and reused by later searches; its BackToOUButtonClicked event
    ''' is handled by GoBackToOUButton_Click.
    ''' </summary>
    Friend WithEvents OUTreeExplorer As UserInterface.OU.OUTreeExplorer

#End Region

#Region "Search"
    ''' <summary>
    ''' Loads the criteria by id and hands it to the object overload, which does nothing if the load
    ''' yields Nothing.
    ''' </summary>
    Public Sub ExecuteSearchBySearchCriteria(ByVal searchCriteriaId As Integer, ByVal loadFiltersFromLastPreference As Boolean)
        Dim criteria As Fundamentals.Model.SearchCriteria = Fundamentals.Model.SearchCriteria.LoadById(My.MyApplication.Provider, searchCriteriaId)
        ExecuteSearchBySearchCriteria(criteria, loadFiltersFromLastPreference)
    End Sub

    ''' <summary>
    ''' Setting the binding source's DataSource to Nothing and then copying that Nothing to the grid
    ''' removes the previous rows; if the results control or either part has not been created yet,
    ''' nothing happens.
    ''' </summary>
    Public Sub CleanSearchResults()
        If ListSearchResults IsNot Nothing AndAlso _
            ListSearchResults.OUItemListBindingSource IsNot Nothing AndAlso _
            ListSearchResults.OUTreeExplorerDataGridView IsNot Nothing Then

            'Clean Old grid rows
            ListSearchResults.OUItemListBindingSource.DataSource = Nothing
            ListSearchResults.OUTreeExplorerDataGridView.DataSource = ListSearchResults.OUItemListBindingSource.DataSource
        End If
    End Sub

    Public Sub ExecuteSearchBySearchCriteria(ByVal criteria As Fundamentals.Model.SearchCriteria, ByVal loadFiltersFromLastPreference As Boolean)
        Dim resultCount As Integer
        Dim moreResultsPresent As Boolean
        ' A criteria without a SearchPreference is ignored, because the view id used below comes
        ' from that preference.
        If criteria IsNot Nothing AndAlso criteria.SearchPreference IsNot Nothing Then
            ' Old rows are cleared before the new search so stale results do not stay visible
            ' while it runs.
            CleanSearchResults()
            ' A criteria whose own type is None takes its type from the preference; a preference
            ' type of None is never copied.
            If criteria.SearchCriteriaType = Fundamentals.Enums.SearchCriteriaType.None AndAlso criteria.SearchPreference IsNot Nothing AndAlso criteria.SearchPreference.SearchCriteriaType <> Fundamentals.Enums.SearchCriteriaType.None Then
                criteria.SearchCriteriaType = criteria.SearchPreference.SearchCriteriaType
            End If
            EnableAllSearchesButton(True)
            ' The panel must hold the criteria and its filters before the simulated click, because
            ' the click runs the search with whatever the panel contains.
            FillSearchControlWithCriteria(criteria, loadFiltersFromLastPreference)
            SearchFilterFlowControl.SearchCriteria = criteria
            SearchButtonItem.RaiseClick()
            ' Handlers that check AreEventsAllowed are suppressed while the view item is selected
            ' in code, and enabled again right after.
            AreEventsAllowed = False
            SelectSearchResultViewItem(criteria.SearchPreference.ExplorerViewId)
            AreEventsAllowed = True
            SearchResultViewId = criteria.SearchPreference.ExplorerViewId
            If SearchFilterFlowControl IsNot Nothing Then
                SearchFilterFlowControl.SearchResultViewId = SearchResultViewId
                ' Loaded only to show the view's display name; if no view exists for the id, the
                ' previous name stays.
                Dim resultView As Fundamentals.Model.Explorers.ExplorerView = Fundamentals.Model.Explorers.ExplorerView.LoadById(Common.MyApplication.Provider, SearchResultViewId, True)
                If resultView IsNot Nothing Then
                    SearchFilterFlowControl.SearchResultViewName = resultView.DisplayName
                End If
            End If
            ' An id of -2 routes to the detailed results; -1 and every other id use the same list
            ' call and also make the form visible.
            If SearchResultViewId = -2 Then
                resultCount = ShowDetailedSearchResults(False)
            ElseIf SearchResultViewId = -1 Then
                resultCount = ShowListSearchResults(False, moreResultsPresent, ListSearchResults, True, "", True)
                Me.Visible = True
            Else
                resultCount = ShowListSearchResults(False, moreResultsPresent, ListSearchResults, True, "", True)
                Me.Visible = True
            End If
            ' Only a single hit from a file search, with the one-item behaviour set to this value,
            ' opens the properties window instead of leaving the list.
            If SearchFilterFlowControl IsNot Nothing AndAlso resultCount = 1 AndAlso SearchFilterFlowControl.SearchInFiles AndAlso GetSearchResultBehaviourForOneItem() = 10278 Then
                ShowPropertiesWindowForOneItem()
            End If
            Me.BringToFront()
            ActiveForm = Me
        End If
    End Sub

    Public Sub RemoveSearchCriteria(ByVal criteria As Fundamentals.Model.SearchCriteria)
        If SearchFilterFlowControl IsNot Nothing AndAlso SearchFilterFlowControl.SearchCriteria IsNot Nothing AndAlso SearchFilterFlowControl.SearchCriteria.SearchCriteriaId = criteria.SearchCriteriaId Then
            SearchFilterFlowControl.SearchCriteria = Nothing
        End If
    End Sub

    Private Sub SearchFilterControl_NeedSaveSearchCriteria(ByVal SearchCriteria As Fundamentals.Model.SearchCriteria) Handles _SearchFilterFlowControl.NeedSaveSearchCriteria
        SearchFilterFlowControl.SaveSearchCriteria(SearchFilterFlowControl.SearchCriteria.Name, SearchFilterFlowControl.SearchCriteria.SearchCriteriaType, False)
    End Sub

    Public Function GetSelected_SearchCriterias() As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.SearchCriteria)
        Dim selectedCriterias As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.SearchCriteria)
        If AllSearches Is Nothing OrElse AllSearches.CurrentGrid Is Nothing Then
            selectedCriterias = Nothing
        Else
            selectedCriterias = AllSearches.GetSelectedSearchList(AllSearches.CurrentGrid)
        End If
        Return selectedCriterias
    End Function

    ''' <summary>
    ''' Fills the caller's actionBase from the first selected saved search. With two selected, only
    ''' the first is used. Because the parameter is ByRef, an empty or missing selection sets the
    ''' caller's variable to Nothing.
    ''' </summary>
    Private Sub GetActionBaseFromSavedSearch(ByRef actionBase As ActionModel.ActionBase)
        Dim selectedCriterias As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.SearchCriteria) = GetSelected_SearchCriterias()
        If selectedCriterias Is Nothing OrElse selectedCriterias.Count = 0 Then
            actionBase = Nothing
            Return
        End If
        Dim selectedCriteria As Fundamentals.Model.SearchCriteria = selectedCriterias(0)
        actionBase.Tree = Nothing
        actionBase.Explorer = AllSearches
        actionBase.OpenerType = ActionModel.Action.OpenerType.Explorer
        actionBase.Id = selectedCriteria.SearchCriteriaId
        actionBase.Type = Fundamentals.Enums.NodeType.SearchCriteria
        actionBase.Name = selectedCriteria.Name
        ' A ParentId of -1 and a ParentType of None mark the action as having no parent node.
        actionBase.ParentId = -1
        actionBase.ParentType = Fundamentals.Enums.NodeType.None
        selectedCriteria = Nothing
    End Sub

    ''' <summary>
    ''' Delete buttons are always disabled here. Paging buttons follow the page combo: with three
    ''' pages, index 0 disables First and Previous, and index 2 disables Next and Last. A single
    ''' page disables all four. If the filter panel itself is Nothing, paging is enabled.
    ''' </summary>
    Public Sub CheckSearchButtons()
        ABDeleteButtonItem.Enabled = False
        DeleteButtonItem.Enabled = False
        JournalDeleteButtonItem.Enabled = False
        If SearchFilterFlowControl IsNot Nothing AndAlso SearchResults Is Nothing Then
            PageComboBox.Enabled = False
            SetEnabledControlsWithChildren(PageNavigatorSearchResultItemContainer, False, True, True, True)
            Return
        End If
        PageComboBox.Enabled = True
        SetEnabledControlsWithChildren(PageNavigatorSearchResultItemContainer, True, True, True, True)
        If PageComboBox.SelectedIndex = 0 Then
            FirstPageButton.Enabled = False
            PreviousPageButton.Enabled = False
        End If
        If PageComboBox.SelectedIndex = PageComboBox.Items.Count - 1 Then
            LastPageButton.Enabled = False
            NextPageButton.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Handles quick-search results. Empty or missing results skip all display work, but the
    ''' feature ad at the end still runs.
    ''' </summary>
    Public Sub RunOUSearch(ByVal e As Search.QuickSearchEventArgs) Handles ParentFileControl.ExecuteQuickSearch
        If e.SearchResults IsNot Nothing AndAlso e.SearchResults.Count > 0 Then
            _ListSearchStatistics = e.Statistics
            ' A single file hit opens that file directly and sets the SearchForm flags, so the
            ' grid is never shown for it.
            If e.SearchResults.Count = 1 AndAlso e.SearchResults(0).Type = Fundamentals.Enums.NodeType.File Then
                Search.SearchForm.SearchResultsIsEmpty = False
                Search.SearchForm.SearchResultsIsForOneFile = True
                LocateOrShowPropertyFileSearchResultItem(e.SearchResults(0).Id, Nothing)
            Else
                ' When the selected node is a saved search folder (positive id, SearchFolder
                ' type), an explorer already in the document area under the
                ' ADVANCED_SEARCH_RESULTS key is reused; otherwise the OUTreeExplorer field is
                ' used. Outside such a folder, the field is used as it stands and so must already
                ' exist.
                If OUTree.SelectedNodeBase IsNot Nothing AndAlso OUTree.SelectedNodeBase.NodeType = Fundamentals.Enums.NodeType.FileFolder AndAlso OUTree.SelectedNodeBase.Id > 0 AndAlso CType(OUTree.SelectedNodeBase, Fundamentals.Model.Nodes.FileFolder).FolderType = Fundamentals.Model.FileFolder.FolderTypes.SearchFolder Then
                    Dim foundControl As Control = FindOnDocumentArea(Function(control As Control) TypeOf control Is UserInterface.OU.OUTreeExplorer, "ADVANCED_SEARCH_RESULTS")
                    If foundControl IsNot Nothing Then
                        Dim existingExplorer As UserInterface.OU.OUTreeExplorer = CType(foundControl, UserInterface.OU.OUTreeExplorer)
                        ' CanGenerateEvent is held False around Show so that showing the explorer
                        ' raises none of its own events; the same pattern repeats below.
                        existingExplorer.CanGenerateEvent = False
                        HideExplorerInDocumentArea(foundControl)
                        existingExplorer.Show()
                        existingExplorer.CanGenerateEvent = True
                        If Me.MediaExplorer IsNot Nothing Then
                            Me.MediaExplorer.CanGenerateEvent = False
                        End If
                    Else
                        If OUTreeExplorer Is Nothing Then
                            ' Built once with the currently selected tree node and wired to the
                            ' form's drag handlers; later searches reuse this instance.
                            OUTreeExplorer = New UserInterface.OU.OUTreeExplorer(ExplorerBase.ExplorerTypeEnum.SearchResults, CType(OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase), OUTree.SelectedNode, OUTree, False, Nothing, False)
                            OUTreeExplorer.AllowDrop = True
                            AddHandler OUTreeExplorer.DragDrop, AddressOf Controls_DragDrop
                            AddHandler OUTreeExplorer.DragEnter, AddressOf Controls_DragEnter
                            OUTreeExplorer.Dock = DockStyle.Fill
                        End If
                        AddExplorerToDocumentArea(OUTreeExplorer)
                        HideExplorerInDocumentArea(OUTreeExplorer)
                        OUTreeExplorer.CanGenerateEvent = False
                        OUTreeExplorer.Show()
                        OUTreeExplorer.ClearSelection()
                        OUTreeExplorer.CanGenerateEvent = True
                    End If
                End If
                OUTree.NodeIsSearchResult = True
                ' The view is reloaded only when the requested view differs from the current one,
                ' which avoids an extra load when they already match.
                If e.ExplorerViewToUseInSearch <> OUTreeExplorer.ExplorerViewId Then
                    OUTreeExplorer.ExplorerView = Fundamentals.Model.Explorers.ExplorerView.LoadById(Common.MyApplication.Provider, e.ExplorerViewToUseInSearch, True)
                End If
                ' The Finally block resets PreventDocumentPreview even if loading throws, so
                ' previews are not left disabled.
                Try
                    OUTreeExplorer.PreventDocumentPreview = True
                    OUTreeExplorer.HideAgendaColumns()
                    OUTreeExplorer.LoadOUItemListFromSearchResults(e.SearchResults, True)
                Finally
                    OUTreeExplorer.PreventDocumentPreview = False
                End Try
                OUTreeExplorer.RefreshGridAfterSearch(True, False, Nothing)
                ParentFileControl.OUTreeExplorer = OUTreeExplorer
                ' On the startup page or the daily mail node, the explorer is placed in the
                ' document area unless an OUTreeExplorer is already there. Favourites are hidden,
                ' and the explorer is rooted at the first tree node.
                If ParentFileControl.IsStartupPage OrElse IsDailyMailNodeSelected() Then
                    Dim currentExplorer As Control = GetExplorerFromDocumentArea()
                    If currentExplorer Is Nothing OrElse currentExplorer IsNot Nothing AndAlso Not TypeOf currentExplorer Is UserInterface.OU.OUTreeExplorer Then
                        AddExplorerToDocumentArea(OUTreeExplorer)
                    End If
                    FavouriteTabsHolder.Visible = False
                    OUTreeExplorer.ParentNodeType = Fundamentals.Enums.NodeType.Organisation
                    OUTreeExplorer.Node = CType(OUTree.Nodes(0).Tag, Fundamentals.Model.Nodes.NodeBase)
                    OUTreeExplorer.Visible = True
                    OUTreeExplorer.CanGenerateEvent = False
                    OUTreeExplorer.Show()
                    OUTreeExplorer.ClearSelection()
                    OUTreeExplorer.CanGenerateEvent = True
                    OUTreeExplorer.Focus()
                    OUTreeExplorer.Margin = New Padding(OUTreeExplorer.Margin.Left, 5, OUTreeExplorer.Margin.Right, OUTreeExplorer.Margin.Bottom)
                    ' The ratio recalculation is skipped while Dock changes; the explicit resize
                    ' call after it then lays out the preview once.
                    Try
                        OUTreeExplorer.SkipRecalculateRatio = True
                        OUTreeExplorer.Dock = DockStyle.Fill
                    Finally
                        OUTreeExplorer.SkipRecalculateRatio = False
                    End Try
                    OUTreeExplorer.OUTreeExplorerPreview_Resize(Nothing, Nothing)
                End If
                ' The refine message carries the returned count, so 500 returned items pass "500"
                ' to the label.
                If e.MoreResultsPresent Then
                    SearchMoreResultsInfoMessage = Label.GetLabel("@General_RefineSearch", New String() {e.SearchResults.Count.ToString()})
                    If OUTreeExplorer IsNot Nothing AndAlso _IsListSearchProcessed AndAlso OUTreeExplorer IsNot Nothing Then
                        OUTreeExplorer.AddCustomStatusBarMessage(Images.GetBitmap(Fundamentals.Enums.Images.Information, Fundamentals.Enums.ImageResolution.Small), SearchMoreResultsInfoMessage)
                        OUTreeExplorer.MoreSearchResultsPresent = True
                        OUTreeExplorer.SearchMoreResultsInfoMessage = SearchMoreResultsInfoMessage
                    End If
                Else
                    SearchMoreResultsInfoMessage = String.Empty
                    OUTreeExplorer.MoreSearchResultsPresent = False
                    OUTreeExplorer.SearchMoreResultsInfoMessage = ""
                End If
                DisableViewBarByCondition()
            End If
        End If
        ' Runs for every quick-search event, including empty ones.
        Common.MyApplication.ShowFeatureAd(Fundamentals.Model.Feature.FeatureEnum.AdvancedSearch, ParentFileControl.ExternalAdvSearchButtonItem, Me)
    End Sub

    ''' <summary>
    ''' Handles full searches. The SearchForm flags start as "empty, not one file" and change only
    ''' on the single-file path. Missing event args are replaced with new args that use the current
    ''' SearchResultViewId.
    ''' </summary>
    Public Sub RunOUSearch(ByVal searchFilterControl As Search.SearchFilterFlowControlBase, ByVal e As Search.SearchEventArgs, ByVal saveSearchUserPreferences As Boolean) Handles ParentFileControl.ExecuteSearch
        Search.SearchForm.SearchResultsIsEmpty = True
        Search.SearchForm.SearchResultsIsForOneFile = False
        If e Is Nothing Then
            e = New Search.SearchEventArgs()
            e.ExplorerViewToUseInSearch = SearchResultViewId
        End If
        Dim moreResultsPresent As Boolean
        ' The panel is cast to SearchFilterFlowControl, so another subtype of the base class
        ' throws InvalidCastException here.
        Dim searchResultItems As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.HierachyItems.HierarchyItem) = ExecuteListSearch(CType(searchFilterControl, Search.SearchFilterFlowControl), False, moreResultsPresent, e, OUTreeExplorer, saveSearchUserPreferences, True, "", True)
        If searchResultItems IsNot Nothing AndAlso searchResultItems.Count > 0 Then
            ' The single-file shortcut applies only when the file's AutomaticDiscardingState is
            ' None; any other state puts the file in the grid like a multi-item result.
            If searchResultItems.Count = 1 AndAlso searchResultItems(0).Type = Fundamentals.Enums.NodeType.File AndAlso CType(searchResultItems(0), Fundamentals.Model.HierachyItems.Organization.File).AutomaticDiscardingState = Fundamentals.Enums.DiscardingState.None Then
                Search.SearchForm.SearchResultsIsEmpty = False
                Search.SearchForm.SearchResultsIsForOneFile = True
                LocateOrShowPropertyFileSearchResultItem(searchResultItems(0).Id, Nothing)
                Return
            End If
            If OUTree.SelectedNodeBase IsNot Nothing AndAlso OUTree.SelectedNodeBase.NodeType = Fundamentals.Enums.NodeType.FileFolder AndAlso OUTree.SelectedNodeBase.Id > 0 AndAlso CType(OUTree.SelectedNodeBase, Fundamentals.Model.Nodes.FileFolder).FolderType = Fundamentals.Model.FileFolder.FolderTypes.SearchFolder Then
                Dim foundControl As Control = FindOnDocumentArea(Function(control As Control) TypeOf control Is UserInterface.OU.OUTreeExplorer, "ADVANCED_SEARCH_RESULTS")
                If foundControl IsNot Nothing Then
                    Dim existingExplorer As UserInterface.OU.OUTreeExplorer = CType(foundControl, UserInterface.OU.OUTreeExplorer)
                    existingExplorer.CanGenerateEvent = False
                    HideExplorerInDocumentArea(foundControl)
                    existingExplorer.Show()
                    existingExplorer.CanGenerateEvent = True
                    If Me.MediaExplorer IsNot Nothing Then
                        Me.MediaExplorer.CanGenerateEvent = False
                    End If
                Else
                    If OUTreeExplorer Is Nothing Then
                        OUTreeExplorer = New UserInterface.OU.OUTreeExplorer(ExplorerBase.ExplorerTypeEnum.SearchResults, CType(OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase), OUTree.SelectedNode, OUTree, False, Nothing, False)
                        OUTreeExplorer.AllowDrop = True
                        AddHandler OUTreeExplorer.DragDrop, AddressOf Controls_DragDrop
                        AddHandler OUTreeExplorer.DragEnter, AddressOf Controls_DragEnter
                        OUTreeExplorer.Dock = DockStyle.Fill
                    End If
                    AddExplorerToDocumentArea(OUTreeExplorer)
                    HideExplorerInDocumentArea(OUTreeExplorer)
                    OUTreeExplorer.CanGenerateEvent = False
                    OUTreeExplorer.Show()
                    OUTreeExplorer.ClearSelection()
                    OUTreeExplorer.CanGenerateEvent = True
                End If
            End If
            OUTree.NodeIsSearchResult = True
            If e.ExplorerViewToUseInSearch <> OUTreeExplorer.ExplorerViewId Then
                OUTreeExplorer.ExplorerView = Fundamentals.Model.Explorers.ExplorerView.LoadById(Common.MyApplication.Provider, e.ExplorerViewToUseInSearch, True)
            End If
            ' Unlike the quick-search path, this one calls HideShowAllDocuments, loads without
            ' preview suppression, and refreshes the grid with the panel's LastSearchPreference.
            ParentFileControl.HideShowAllDocuments()
            OUTreeExplorer.LoadOUItemListFromSearchResults(searchResultItems, False)
            OUTreeExplorer.RefreshGridAfterSearch(True, True, CType(searchFilterControl, Search.SearchFilterFlowControl).LastSearchPreference)
            ParentFileControl.OUTreeExplorer = OUTreeExplorer
            ' Only the startup page triggers placement here; the daily mail check of the
            ' quick-search path is absent.
            If ParentFileControl.IsStartupPage Then
                Dim currentExplorer As Control = GetExplorerFromDocumentArea()
                If currentExplorer Is Nothing OrElse currentExplorer IsNot Nothing AndAlso Not TypeOf currentExplorer Is UserInterface.OU.OUTreeExplorer Then
                    AddExplorerToDocumentArea(OUTreeExplorer)
                End If
                FavouriteTabsHolder.Visible = False
                OUTreeExplorer.ParentNodeType = Fundamentals.Enums.NodeType.Organisation
                OUTreeExplorer.Node = CType(OUTree.Nodes(0).Tag, Fundamentals.Model.Nodes.NodeBase)
                OUTreeExplorer.Visible = True
                OUTreeExplorer.CanGenerateEvent = False
                OUTreeExplorer.Show()
                OUTreeExplorer.ClearSelection()
                OUTreeExplorer.CanGenerateEvent = True
                OUTreeExplorer.Focus()
                OUTreeExplorer.Margin = New Padding(OUTreeExplorer.Margin.Left, 5, OUTreeExplorer.Margin.Right, OUTreeExplorer.Margin.Bottom)
                OUTreeExplorer.Dock = DockStyle.Fill
            End If
            ' The flag is filled by ExecuteListSearch; the count shown is the number of items
            ' returned.
            If moreResultsPresent Then
                SearchMoreResultsInfoMessage = Label.GetLabel("@General_RefineSearch", New String() {searchResultItems.Count.ToString()})
                If OUTreeExplorer IsNot Nothing AndAlso _IsListSearchProcessed AndAlso OUTreeExplorer IsNot Nothing Then
                    OUTreeExplorer.AddCustomStatusBarMessage(Images.GetBitmap(Fundamentals.Enums.Images.Information, Fundamentals.Enums.ImageResolution.Small), SearchMoreResultsInfoMessage)
                    OUTreeExplorer.MoreSearchResultsPresent = True
                    OUTreeExplorer.SearchMoreResultsInfoMessage = SearchMoreResultsInfoMessage
                End If
            Else
                SearchMoreResultsInfoMessage = String.Empty
                OUTreeExplorer.MoreSearchResultsPresent = False
                OUTreeExplorer.SearchMoreResultsInfoMessage = ""
            End If
            DisableViewBarByCondition()
        End If
    End Sub

    ''' <summary>
    ''' Disables every view bar item except the custom view combo and its label, matched by Name, so
    ''' the result view can still be changed.
    ''' </summary>
    Public Sub DisableViewBarByCondition()
        For Each item As BaseItem In ViewBar.Items
            If item.Name <> ParentFileControl.SearchResultsCustomViewComboItem.Name AndAlso item.Name <> ParentFileControl.SearchResultsCustomViewComboItemLabel.Name Then
                item.Enabled = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reverses DisableViewBarByCondition, using the same name test, so the combo and its label are
    ''' left untouched.
    ''' </summary>
    Public Sub EnableViewBarByCondition()
        For Each item As BaseItem In ViewBar.Items
            If item.Name <> ParentFileControl.SearchResultsCustomViewComboItem.Name AndAlso item.Name <> ParentFileControl.SearchResultsCustomViewComboItemLabel.Name Then
                item.Enabled = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Leaves search mode: it re-enables the view bar, clears the tree's search flag, refreshes the
    ''' grid for the selected node with all favourites, and shows the organisation tab.
    ''' </summary>
    Private Sub GoBackToOUButton_Click() Handles OUTreeExplorer.BackToOUButtonClicked
        If OUTree IsNot Nothing Then
            EnableViewBarByCondition()
            OUTree.NodeIsSearchResult = False
            RefreshOUGrid(OUTree.SelectedNode, False, True, Fundamentals.Enums.FavouritesListFilter.All)
            ShowParentFileControl(OrganisationTab, Fundamentals.Enums.SourceOfCallTheMethod.Ribbon)
        End If
    End Sub

#End Region

End Class

End Namespace

#End If
