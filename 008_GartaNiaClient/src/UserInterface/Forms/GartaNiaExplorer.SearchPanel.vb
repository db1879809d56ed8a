' Handles the search side of the explorer form. It runs searches, fills the ribbon's search combo
' boxes from saved preferences, maps combo selections back to sort and result-count values, times
' each search and shows the timing, and opens the search panel for a tree node. A search click
' goes through RefreshSearchPreferences and LoadComboValues to set the combos. RunSearch prepares
' the results view and hands off to ExecuteSearch, and SetSearchSummary then stops the timer and
' builds the messages that ShowSearchStatistics displays. The AreEventsAllowed flag is switched
' off while combos are loaded and on again afterwards.
Option Strict On
Imports GartaNia.Client.Pages
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Search

Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Preferences
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Extensions
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.ClientInterfaces
Imports DevComponents.Editors

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits FormBase

    Implements IMessageFilter, IHiddableForm, IHotKeysDefinable

    Friend WithEvents MainRibbon As DevComponents.DotNetBar.RibbonControl
    Friend WithEvents SearchTabItem As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents ItemsComboBox As DevComponents.DotNetBar.ComboBoxItem
    Friend WithEvents SortComboBox As DevComponents.DotNetBar.ComboBoxItem
    Friend WithEvents ComboItem6 As DevComponents.Editors.ComboItem
    Friend WithEvents SearchListAllButtonItem As GartaNiaRibbonButton
    Friend WithEvents SearchResultNumberComboBox As DevComponents.DotNetBar.ComboBoxItem
    Friend WithEvents RefreshButtonItem As GartaNiaRibbonButton
    Friend WithEvents FolderFileButtonItem As GartaNiaRibbonButton
    Friend WithEvents NewEmailFolderButtonItem As GartaNiaRibbonButton
    Friend WithEvents NewDocumentButton As GartaNiaRibbonButton

#Region " Search Definitions "


    ''' <summary>
    ''' Holds the result-count text built by SetSearchSummary and later shown by
    ''' ShowSearchStatistics. It is empty when the last search returned no results.
    ''' </summary>
    Dim SearchResultsMessage As String

    ''' <summary>
    ''' Holds the list-view results explorer. SearchButtonItem_Click reuses it in list view, and
    ''' SetSearchSummary writes the "more results present" state and refine message onto it.
    ''' </summary>
    Public _ListSearchResults As OU.OUTreeExplorer

    ''' <summary>
    ''' Runs the search based on current search preferences
    ''' </summary>
    Public Sub RunSearch(Optional ByVal isQuickSearch As Boolean = False, Optional ByVal isSearchtabMode As Boolean = True, Optional ByVal searchFor As String = "", Optional ByVal useProgressDialog As Boolean = True)

        ' The timer starts before any UI setup. SetSearchSummary later stops it, so the measured
        ' time covers the whole run, not only the server calls.
        TimeCounter.StartCount()
        If isSearchtabMode Then
            EnableAllSearchesButton(True)
        End If
        Dim searchPref As SearchUserPreferences

        ' A results control is created only when none exists, and only in detailed view. It uses
        ' the last search preference when there is one and a freshly created default otherwise.
        If SearchResults Is Nothing Then
            searchPref = SearchUserPreferences.Create(CType(My.MyApplication.Provider, Fundamentals.Model.Provider))
            If LastSearchPreference IsNot Nothing Then
                searchPref = LastSearchPreference
            End If
            If DetailedSearchView Then
                SearchResults = New SearchResults(searchPref)
            End If
        End If

        If isSearchtabMode AndAlso DetailedSearchView Then
            ' If the results control is already hosted in the document area it is just brought
            ' forward. Otherwise it is added first, so it is never added twice.
            If FindOnDocumentArea(Function(ctrl As Control) TypeOf ctrl Is SearchResults, "SearchResults") IsNot Nothing Then
                HideExplorerInDocumentArea(SearchResults)
            Else
                AddSearchToDocumentArea(SearchResults)
                HideExplorerInDocumentArea(SearchResults)
            End If
        End If

        ' The creation and refresh buttons stay disabled while the search runs. CheckSearchButtons
        ' at the end of this method re-evaluates the search buttons.
        FolderFileButtonItem.Enabled = False
        NewEmailFolderButtonItem.Enabled = False
        SetEnabledControlsWithChildren(NewDocumentButton, False, False, True, True)
        RefreshButtonItem.Enabled = False

        If isSearchtabMode Then
            SearchTabItem.Checked = True
            MainRibbon.Refresh()
        End If

        ExecuteSearch(False, isQuickSearch, isSearchtabMode, searchFor, useProgressDialog)

        ' Combo change events are re-enabled here whatever state the earlier steps left the flag
        ' in.
        AreEventsAllowed = True

        CheckSearchButtons()

    End Sub

    ''' <summary>
    ''' Stops the timer and gives the UI its share of the time, which is total minus web/network,
    ''' search engine and SQL time. For example, with total 5000, web 1200, engine 800 and SQL 1000,
    ''' UITime is 2000, and the message reports 5000 / 1000 = 5 seconds. The counter is cleared at
    ''' the end, so each summary covers one search only.
    ''' </summary>
    Private Sub SetSearchSummary(ByVal resultCount As Integer, ByVal moreResultsPresent As Boolean, Optional ByVal enableSearchAgainButton As Boolean = True)

        TimeCounter.StopCount()

        ' _IsListSearchProcessed chooses where the UI time goes: the detailed SearchResults
        ' control, or the list-search statistics object.
        If SearchResults IsNot Nothing AndAlso Not _IsListSearchProcessed Then
            SearchResults.UITime = CLng(TimeCounter.Time - SearchResults.WebServerNetworkTime - SearchResults.SearchEngineTime - SearchResults.SQLServerTime)
        ElseIf _ListSearchStatistics IsNot Nothing AndAlso _IsListSearchProcessed Then
            _ListSearchStatistics.UITime = CLng(TimeCounter.Time - _ListSearchStatistics.WebServerNetworkTime - _ListSearchStatistics.SearchEngineTime - _ListSearchStatistics.SQLServerTime)
        End If

        If resultCount > 0 Then
            SearchResultsMessage = Label.GetLabel("@Search_ResultCount") & " " & resultCount.ToString() & " " & String.Format(Label.GetLabel("@General_InXSeconds"), TimeCounter.Time / 1000)
        Else
            SearchResultsMessage = String.Empty
        End If

        SearchMoreResultsInfoMessage = String.Empty
        ' The refine hint is shown only when the server reports more results and at least one
        ' result was returned. In list view it also goes to the explorer's status bar. With no
        ' list explorer and no extra results, the message stays empty from the reset above.
        If moreResultsPresent AndAlso resultCount > 0 Then
            SearchMoreResultsInfoMessage = Label.GetLabel("@General_RefineSearch", resultCount.ToString())
            If _ListSearchStatistics IsNot Nothing AndAlso _IsListSearchProcessed AndAlso _ListSearchResults IsNot Nothing Then
                _ListSearchResults.AddCustomStatusBarMessage(Images.GetBitmap(Fundamentals.Enums.Images.Search_Advanced_24, ImageResolution._24x24), SearchMoreResultsInfoMessage)
                _ListSearchResults.MoreSearchResultsPresent = True
                _ListSearchResults.SearchMoreResultsInfoMessage = SearchMoreResultsInfoMessage
            End If
        ElseIf _ListSearchResults IsNot Nothing Then
            SearchMoreResultsInfoMessage = String.Empty
            _ListSearchResults.MoreSearchResultsPresent = False
            _ListSearchResults.SearchMoreResultsInfoMessage = ""
        End If

        ' reset Time counter static members for the next search 
        TimeCounter.Clear()
    End Sub

    ''' <summary>
    ''' Reads the timing figures from the same source SetSearchSummary wrote to, chosen by
    ''' _IsListSearchProcessed. If neither source exists, it shows a message and disposes the unused
    ''' form without opening it.
    ''' </summary>
    Private Sub ShowSearchStatistics(sender As Object, e As EventArgs) Handles SearchStatisticsButtonItem.Click

        Dim measureInfoForm As New SearchMeasureInfoForm

        If SearchResults IsNot Nothing AndAlso Not _IsListSearchProcessed Then
            measureInfoForm.SearchEngineTime = SearchResults.SearchEngineTime
            measureInfoForm.SQLServerTime = SearchResults.SQLServerTime
            measureInfoForm.WebServerNetworkTime = SearchResults.WebServerNetworkTime
            measureInfoForm.UITime = SearchResults.UITime
        ElseIf _ListSearchStatistics IsNot Nothing AndAlso _IsListSearchProcessed Then
            measureInfoForm.SearchEngineTime = _ListSearchStatistics.SearchEngineTime
            measureInfoForm.SQLServerTime = _ListSearchStatistics.SQLServerTime
            measureInfoForm.WebServerNetworkTime = _ListSearchStatistics.WebServerNetworkTime
            measureInfoForm.UITime = _ListSearchStatistics.UITime
        Else
            MsgBox(Label.GetLabel("@General_SearchStatisticsIsEmpty"), MsgBoxStyle.OkOnly, Nothing, Nothing)
            measureInfoForm.Dispose()
            Exit Sub
        End If

        'Close the preview report explicitly
        CommonFunctions.HidePreviewForm()

        ' These are the messages last built by SetSearchSummary. Either can be empty after a
        ' search with no results or no refine hint.
        measureInfoForm.SearchResults = Me.SearchResultsMessage
        measureInfoForm.RefineResults = Me.SearchMoreResultsInfoMessage
        measureInfoForm.ShowDialog()
        ' ShowDialog does not dispose the form when it closes, so it is disposed explicitly.
        measureInfoForm.Dispose()

    End Sub

#End Region

    Private Sub SearchButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SearchButtonItem.Click
        ' A Static local keeps its value between calls on this form instance, so the result-view
        ' combo is filled on the first click only.
        Static FirstSearchCriteriaLoad As Boolean

        ' When the first search comes from the panel, the filter control is hidden while the view
        ' switches. It is shown again, and the flag cleared, at the end of this handler, so this
        ' happens once.
        If FirstSearchRunFromPanel Then
            SearchFilterFlowControl.Visible = False
        End If
        RemovePathSelectorAndViewBar()
        CheckGlobalMenu()
        ' Preferences are reloaded into the combos only when neither view holds results. Existing
        ' results keep the combo settings they were produced with.
        If Not ExistDetailSearchResult AndAlso Not ExistListSearchResult Then
            RefreshSearchPreferences()
        End If

        If Not FirstSearchCriteriaLoad Then
            FillSearchResultViewComboBox()
            FirstSearchCriteriaLoad = True
        End If

        ' There are three paths: list all saved searches, show the detailed results view, or show
        ' the list results view. Each path falls back to the search filter when it has nothing to
        ' show.
        If SearchListAllButtonItem.Checked Then
            ShowAllSearches()
        Else

            If DetailedSearchView Then
                ' ComboItem6 is removed in detailed view, so sort index 9 (Custom)
                ' exists only in list view.
                If SortComboBox.Items.Contains(ComboItem6) Then
                    SortComboBox.Items.Remove(ComboItem6)
                End If
                ' With no results control yet, the filter is shown so the user can define a search
                ' first.
                If SearchResults Is Nothing Then
                    ShowSearchFilter(False)
                Else
                    HideExplorerInDocumentArea(SearchResults)
                    SearchResults.Show()
                End If
            Else
                ' The list explorer is reused only when it has loaded items. Otherwise the filter
                ' is shown instead.
                If ExistListSearchResult AndAlso _ListSearchResults IsNot Nothing AndAlso _ListSearchResults.AllItems IsNot Nothing Then

                    HideExplorerInDocumentArea(_ListSearchResults)
                    _ListSearchResults.ClearSelection()
                    _ListSearchResults.Show()
                Else
                    ShowSearchFilter(False)
                End If
            End If
        End If

        SearchTabItem.Checked = True
        ' Shown above while an organisation tab was still selected; it stays in cell (0,0), hidden.
        LayoutControlForViewBarAndCrumbBar.Hide()
        ' When the search tab is active, the selected saved search in the hosted results control
        ' refreshes its labels.
        If SearchButtonItem.Checked Then
            Dim tempobject As Control = FindOnDocumentArea(Function(ctrl As Control) TypeOf ctrl Is SearchResults, "SearchResults")
            If tempobject IsNot Nothing AndAlso CType(tempobject, SearchResults).SelectedSearchItem IsNot Nothing Then
                CType(tempobject, SearchResults).SelectedSearchItem.SetLabels(True)
            End If
        End If
        CheckSearchButtons()

        If FirstSearchRunFromPanel Then
            SearchFilterFlowControl.Visible = True
            FirstSearchRunFromPanel = False
        End If
    End Sub

    ''' <summary>
    ''' Events are switched off while selections are set, so the SelectedIndex and SelectedItem
    ''' changes below don't trigger the combo handlers. They are switched back on at the end.
    ''' </summary>
    Private Sub LoadComboValues(ByVal SearchPreferences As SearchUserPreferences)
        AreEventsAllowed = False
        ItemsComboBox.Enabled = True
        PageComboBox.Enabled = True
        SortComboBox.Enabled = True
        SearchResultNumberComboBox.Enabled = True

        ItemsComboBox.Items.Clear()
        ' The items-per-page choices are rebuilt from the SearchItemsPerPage enum's integer
        ' values. The preference is then matched by parsing each entry back to an integer.
        For Each item As SearchItemsPerPage In [Enum].GetValues(GetType(SearchItemsPerPage))
            ItemsComboBox.Items.Add(CInt(item).ToString())
        Next

        For Each tempobject As Object In ItemsComboBox.Items
            If CInt(tempobject.ToString()) = SearchPreferences.ItemsPerPage Then
                ItemsComboBox.SelectedItem = tempobject
                Exit For
            End If
        Next

        ' If no entry matches the preference, the third entry is chosen. The Try absorbs the
        ' exception raised when the list has fewer than three entries.
        Try
            If ItemsComboBox.SelectedItem Is Nothing Then
                ItemsComboBox.SelectedIndex = 2
            End If
        Catch ex As Exception
#If DEBUG Then
            Debug.WriteLine(ex.Message)
#End If
        End Try

        ' Index positions 0 to 9 must stay in the same order as SelectSortingBySelectedIndex.
        ' Custom selects index 9 only when ComboItem6 is present, which is in list view; otherwise
        ' the selection is left as it was. Sorting None, set by RefreshSearchPreferences for
        ' defaults, falls to Case Else and selects index 0.
        Select Case SearchPreferences.Sorting
            Case SearchSorting.Relevance_Descending
                SortComboBox.SelectedIndex = 0
            Case SearchSorting.Text_Ascending
                SortComboBox.SelectedIndex = 1
            Case SearchSorting.Text_Descending
                SortComboBox.SelectedIndex = 2
            Case SearchSorting.LastEditedBy_Asc
                SortComboBox.SelectedIndex = 3
            Case SearchSorting.LastEditedBy_Desc
                SortComboBox.SelectedIndex = 4
            Case SearchSorting.ModificationDate_Ascending
                SortComboBox.SelectedIndex = 5
            Case SearchSorting.ModificationDate_Descending
                SortComboBox.SelectedIndex = 6
            Case SearchSorting.Size_Asc
                SortComboBox.SelectedIndex = 7
            Case SearchSorting.Size_Desc
                SortComboBox.SelectedIndex = 8
            Case SearchSorting.Custom
                If SortComboBox.Items.Contains(ComboItem6) Then
                    SortComboBox.SelectedIndex = 9
                End If
            Case Else
                SortComboBox.SelectedIndex = 0
        End Select
        Dim resultNumber As Integer
        resultNumber = SearchPreferences.NumberOfSearchResults
        ' The result-count combo item for "All" is matched through the value -1. If no item's
        ' Value matches, the selection stays unchanged.
        If SearchPreferences.NumberOfSearchResults = SearchResultNumber.All Then
            resultNumber = -1
        End If

        For Each resultItem As ComboItem In SearchResultNumberComboBox.Items
            If CInt(resultItem.Value) = resultNumber Then
                SearchResultNumberComboBox.SelectedItem = resultItem
                Exit For
            End If
        Next

        ' The page list is emptied here and not refilled in this method.
        PageComboBox.Items.Clear()

        AreEventsAllowed = True
    End Sub

    Private Sub RefreshSearchPreferences()
        ' When saved preferences exist, the filter control's last preference is copied into
        ' LastSearchPreference, which RunSearch and SelectSearchRusultNumberByIndex also read.
        ' Otherwise defaults of no sorting (shown as index 0) and twenty items per page are
        ' loaded.
        If SearchFilterFlowControl.SearchPreferencesList IsNot Nothing AndAlso SearchFilterFlowControl.SearchPreferencesList.Count > 0 Then
            LastSearchPreference = SearchFilterFlowControl.LastSearchPreference
            LoadComboValues(Me.LastSearchPreference)
        Else
            Dim searchPref As SearchUserPreferences
            searchPref = SearchUserPreferences.Create(CType(My.MyApplication.Provider, Fundamentals.Model.Provider))
            searchPref.Sorting = SearchSorting.None
            searchPref.ItemsPerPage = SearchItemsPerPage.TwentyItems
            LoadComboValues(searchPref)
        End If
    End Sub
    ''' <summary>
    ''' Reverses the index mapping in LoadComboValues. Any index outside 0 to 9, such as -1 for no
    ''' selection, reaches End Function and returns the enum's zero value.
    ''' </summary>
    Public Function SelectSortingBySelectedIndex(index As Integer) As SearchSorting

        Select Case index
            Case 0
                Return SearchSorting.Relevance_Descending
            Case 1
                Return SearchSorting.Text_Ascending
            Case 2
                Return SearchSorting.Text_Descending
            Case 3
                Return SearchSorting.LastEditedBy_Asc
            Case 4
                Return SearchSorting.LastEditedBy_Desc
            Case 5
                Return SearchSorting.ModificationDate_Ascending
            Case 6
                Return SearchSorting.ModificationDate_Descending
            Case 7
                Return SearchSorting.Size_Asc
            Case 8
                Return SearchSorting.Size_Desc
            Case 9
                Return SearchSorting.Custom
        End Select

    End Function

    ''' <summary>
    ''' A negative index means nothing is selected, so the last preference's count is used. The
    ''' setting's maximum is used when there is no last preference or it means All (or -1). For
    ''' example, a last preference of 200 returns 200. Otherwise the selected item's Value is cast
    ''' to the enum.
    ''' </summary>
    Public Function SelectSearchRusultNumberByIndex(index As Integer) As SearchResultNumber
        If index < 0 Then
            If LastSearchPreference IsNot Nothing Then
                Dim NumberOfSearchResults As Integer = LastSearchPreference.NumberOfSearchResults
                If LastSearchPreference.NumberOfSearchResults = SearchResultNumber.All OrElse NumberOfSearchResults = -1 Then
                    Return SettingSearchResultMaximumNumber
                Else
                    Return LastSearchPreference.NumberOfSearchResults
                End If
            Else
                Return SettingSearchResultMaximumNumber
            End If
        Else
            Return CType(CType(SearchResultNumberComboBox.Items(index), ComboItem).Value, SearchResultNumber)
        End If

    End Function


    ''' <summary>
    ''' Only the four creation jobs forward to the search panel. Any other job does nothing.
    ''' </summary>
    Public Sub ActivateSearchPanel(ByVal node As NodeBase, ByVal job As Job, ByVal openInSearchTab As Boolean)
        Select Case job
            Case Fundamentals.Enums.Job.CreateNote, Fundamentals.Enums.Job.CreateFolder, Fundamentals.Enums.Job.CreateJournal, Fundamentals.Enums.Job.CreateFile
                ActivateSearchPanel(node, openInSearchTab)
        End Select
    End Sub

    Public Sub ActivateSearchPanel(ByVal node As NodeBase, ByVal openInSearchTab As Boolean)

        ' The search tab opens in place when openInSearchTab is set or the selected tree node is
        ' the all-assigned-to-me virtual node. The filter panel is hidden while its filters are
        ' rebuilt, and the Finally block shows it again even if a step throws.
        If (OUTree IsNot Nothing AndAlso OUTree.SelectedNodeBase IsNot Nothing AndAlso TypeOf OUTree.SelectedNodeBase Is VirtualNode AndAlso CType(OUTree.SelectedNodeBase, VirtualNode).VirtualNodeType = Fundamentals.Enums.VirtualNodeType.AllAssignedToMeVirtualNode) OrElse openInSearchTab Then
            SearchFilterFlowControl.FilterFlowLayoutPanel.Visible = False
            SearchFilterFlowControl.FilterFlowLayoutPanel.Update()
            Try
                SearchButtonItem.Checked = True
                ' Raising the click runs SearchButtonItem_Click, so the tab switch and combo
                ' reload finish before the filters below are set.
                SearchButtonItem.RaiseClick()
                SearchFilterFlowControl.SetSearchCriteriaTypeForQuickSearch(node.NodeType)
                SearchFilterFlowControl.ClearFilters()
                ' A new dictionary discards earlier start nodes. The same node then becomes the
                ' start point for all five filter criteria types.
                SearchFilterFlowControl.StartNodeDict = New GartaNiaDictionary(Of SearchCriteriaType, SearchFilterFlowControlBase.StartNode)

                SearchFilterFlowControl.StartNodeDict.Add(SearchCriteriaType.ContactFilterCriteria, New SearchFilterFlowControlBase.StartNode(node.Id, node.NodeType))
                SearchFilterFlowControl.StartNodeDict.Add(SearchCriteriaType.ProjectFilterCriteria, New SearchFilterFlowControlBase.StartNode(node.Id, node.NodeType))
                SearchFilterFlowControl.StartNodeDict.Add(SearchCriteriaType.PublicationFilterCriteria, New SearchFilterFlowControlBase.StartNode(node.Id, node.NodeType))
                SearchFilterFlowControl.StartNodeDict.Add(SearchCriteriaType.JournalFilterCriteria, New SearchFilterFlowControlBase.StartNode(node.Id, node.NodeType))
                SearchFilterFlowControl.StartNodeDict.Add(SearchCriteriaType.RequestFilterCriteria, New SearchFilterFlowControlBase.StartNode(node.Id, node.NodeType))

                SearchFilterFlowControl.SetSearchLocation(node.Id, node.NodeType, Nothing)
            Finally
                SearchFilterFlowControl.FilterFlowLayoutPanel.Visible = True
                SearchFilterFlowControl.FilterFlowLayoutPanel.Update()

            End Try
            Exit Sub
        End If

        ' Otherwise a separate search form opens with RunOUSearch as its callback. tabId is 0 when
        ' there is no tree explorer, else the explorer's view id.
        Dim tabId As Integer = 0
        If OUTreeExplorer IsNot Nothing Then
            tabId = OUTreeExplorer.ExplorerViewId
        End If
        SearchForm.OpenSearchForm(0, AddressOf RunOUSearch, node.Id, node.NodeType, True, True, True, Nothing, "", False, tabId, False, DevComponents.DotNetBar.eTabStripAlignment.Top, True, False, True, True, False, SearchCriteriaType.None, False)


    End Sub

#Region "Panel Filter"
#End Region
End Class
End Namespace
