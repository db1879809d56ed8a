' Runs list searches for the explorer form and shows their results in the list search grid.
' ShowListSearchResults calls ExecuteListSearch, which builds search preferences from the filter
' control, combo boxes and culture, validates them, and runs PerformSearch on a Document hierarchy
' item. Its result then goes through ShowFoundHierarhyItemsInListSearchExplorer into
' FillListSearchExplorer. ExecuteQuickSearch is a separate path that builds quick-search
' preferences from a text and a node. The methods share form state such as SearchResults,
' SearchResultHierarhyItems, LastSearch, _ListSearchStatistics, ExistListSearchResult and
' _IsListSearchProcessed, and the paging handlers re-run SearchResults.ExecSearch for another
' page.
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports GartaNia.Client.App
Imports GartaNia.Client.Common
Imports GartaNia.Client.Forms
Imports GartaNia.Client.UserInterface.BaseClasses.ExplorerBase
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Client.UserInterface.Search
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Model.HierachyItems
Imports GartaNia.Fundamentals.Model.Preferences
Imports GartaNia.Fundamentals.Model.SearchFilter
Imports GartaNia.Fundamentals.Model.UsageLists
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common

Namespace UserInterface.Forms

Partial Public Class GartaNiaExplorer
    Inherits FormBase

    ''' <summary>
    ''' Returns the number of items found, which ExecuteListSearch also reports through
    ''' moreResultPresent. For example, a quick search in a search-results explorer that finds
    ''' exactly one FileFolder locates that folder and returns 1 right away, so the print button and
    ''' the list grid are left unchanged. Outside search tab mode the results are stored in
    ''' SearchResultHierarhyItems but not shown.
    ''' </summary>
    Private Function ShowListSearchResults(ByVal isQuickSearch As Boolean, ByRef moreResultPresent As Boolean, ByVal explorer As OUTreeExplorer, Optional ByVal isSearchtabMode As Boolean = True, Optional ByVal searchFor As String = "", Optional ByVal useProgressDialog As Boolean = True) As Integer
        'Use this subroutine for Quick Search, Advanced Search and (Search-) Property Dialogs
        Dim searchItems As Integer = 0
        TimeCounter.StartCount() 'Never reset it in this subroutine

        Dim foundHierarhyItems As New GartaNiaObjectList(Of HierarchyItem)()

        ' SearchResults is still Nothing before the first paged search, so it is cleared only when
        ' it exists.
        If (SearchResults IsNot Nothing) Then
            SearchResults.Clear()
        End If

        ExistListSearchResult = False

        ' With OpenSearchFormIfNothingFound set, an empty result makes ExecuteListSearch show its
        ' no-results or phonetic prompt instead of only setting ResultsPresent.
        Dim searchArgs As New SearchEventArgs()
        searchArgs.OpenSearchFormIfNothingFound = True
        searchArgs.ExplorerViewToUseInSearch = SearchResultViewId

        ' Passing True for saveSearchUserPreferences makes ExecuteListSearch take the result count
        ' from the combo box and save the preferences.
        foundHierarhyItems = ExecuteListSearch(SearchFilterFlowControl, isQuickSearch, moreResultPresent, searchArgs, explorer, True, isSearchtabMode, searchFor, useProgressDialog)
        SearchResultHierarhyItems = foundHierarhyItems

        ' ExecuteListSearch returns Nothing for an empty query, invalid text or a search
        ' exception, so the count then stays 0.
        If foundHierarhyItems IsNot Nothing Then
            searchItems = foundHierarhyItems.Count
            If isQuickSearch AndAlso explorer.IsSearchResults AndAlso foundHierarhyItems.Count = 1 AndAlso foundHierarhyItems(0).Type = NodeType.FileFolder Then
                'If there is 1 result in Quick Search, navigate/locate to item
                LocateOrShowPropertyFileSearchResultItem(foundHierarhyItems(0).Id, Nothing)
                Return 1
            End If
        End If

        If isSearchtabMode Then
            ' The loaded view may be Nothing; ShowFoundHierarhyItemsInListSearchExplorer handles
            ' that case when the detailed view is active.
            Dim searchResultViewExplorer As ExplorerView = ExplorerView.LoadById(MyApplication.Provider,
                                                                                 SearchResultViewId,
                                                                                 True)

            ShowFoundHierarhyItemsInListSearchExplorer(foundHierarhyItems, moreResultPresent, searchResultViewExplorer, isSearchtabMode)
        End If

        ' Printing is enabled only when at least one item was found by this call.
        PrintSearchResultsButtonItem.Enabled = searchItems > 0

        Return searchItems
    End Function

    ''' <summary>
    ''' Has three outcomes. With no items it empties the grid and reports a zero summary. In the
    ''' detailed view with no explorer view it falls back to the default detailed view and searches
    ''' again. Otherwise the grid replaces the tree in the document area and is filled.
    ''' </summary>
    Public Sub ShowFoundHierarhyItemsInListSearchExplorer(ByVal hierarhyItems As GartaNiaObjectList(Of HierarchyItem), ByVal moreResultPresent As Boolean, ByVal explorerView As ExplorerView, Optional ByVal isSearchtabMode As Boolean = True)

        If hierarhyItems Is Nothing OrElse hierarhyItems.Count = 0 Then
            ' Are there no search results?
            FillListSearchExplorer(Nothing)
            ' The failure handling runs only in search tab mode; the other resets run in every
            ' mode.
            If isSearchtabMode Then AfterSearchFailed()
            ExistListSearchResult = False
            SetSearchSummary(0, False, True)
            Exit Sub
        ElseIf DetailedSearchView AndAlso explorerView Is Nothing Then
            'The search result view does not exist anymore (this should normally not occur) then set default detailed search result view
            _SearchResultViewName = String.Empty 'Reset current search result view name
            ' The view name is cleared first so the default detailed view index can take over.
            ' RunSearch then starts a new search, and this call returns without filling the grid.
            SetSearchResultView(DETAILED_SEARCH_RESULT_VIEW_INDEX)
            RunSearch(False, isSearchtabMode, "", True)
            Exit Sub
        End If

        ExistListSearchResult = True
        ' The tree explorer is hidden before the result grid is docked to fill, so the grid is the
        ' only explorer showing.
        HideExplorerInDocumentArea(_ListSearchResults)

        If OUTreeExplorer IsNot Nothing AndAlso OUTreeExplorer.Visible Then OUTreeExplorer.Hide()
        ListSearchResults.Dock = DockStyle.Fill

        ' Load the selected explorer view
        ListSearchResults.ExplorerView = explorerView

        ' Only load explorerview data
        FillListSearchExplorer(Nothing)

        ' Launch the search
        FillListSearchExplorer(hierarhyItems)

        ' The summary gets the item count and the more-results flag so it can show that the list
        ' is truncated.
        SetSearchSummary(hierarhyItems.Count, moreResultPresent, True)

    End Sub

    ''' <summary>
    ''' Passing Nothing only clears the selection and shows the grid, which loads the current
    ''' explorer view layout before any data. The selection handler is removed and events are
    ''' disabled so ClearSelection and the load raise no SearchListGridSelectionChanged. The handler
    ''' is added again at the end, so the number of subscriptions stays the same after each call.
    ''' </summary>
    Private Sub FillListSearchExplorer(ByVal foundHierarhyItems As GartaNiaObjectList(Of HierarchyItem))
        ListSearchResults.CanGenerateEvent = False

        'Also unlinked the selection changed event because this event is raised with a clear selection
        RemoveHandler ListSearchResults.GridSelectionChanged, AddressOf SearchListGridSelectionChanged

        ListSearchResults.ClearSelection()

        'Actually show the search result
        If foundHierarhyItems IsNot Nothing Then
            ' The items are loaded first and the grid is refreshed after, so the refresh works on
            ' the new list.
            ListSearchResults.LoadOUItemListFromSearchResults(foundHierarhyItems, False)
            ListSearchResults.RefreshGridAfterSearch(True, True, Nothing)
        End If

        ListSearchResults.Show()
        AddHandler ListSearchResults.GridSelectionChanged, AddressOf SearchListGridSelectionChanged
        ListSearchResults.CanGenerateEvent = True
    End Sub

    ''' <summary>
    ''' Runs a quick search with an empty filter, using preferences built from the text and the node
    ''' id and type. It returns Nothing when the text is not a valid expression. An exception never
    ''' leaves this method; in that case the empty list created at the start is returned.
    ''' </summary>
    Private Function ExecuteQuickSearch(ByVal searchFor As String, ByVal nodeId As Integer, ByVal nodeType As NodeType, ByRef moreResultPresent As Boolean) As GartaNiaObjectList(Of HierarchyItem)

        TimeCounter.StartCount()

        Dim foundHierarhyItems As New GartaNiaObjectList(Of HierarchyItem)()

        Dim filter As Fundamentals.Model.SearchFilter.SearchFilter = Fundamentals.Model.SearchFilter.SearchFilter.Create(MyApplication.Provider, New GartaNiaObjectList(Of SearchFilterItem)())
        Dim currentPreference As SearchUserPreferences = SearchFilterFlowControl.FillQuickSearchPreferences(searchFor, False, True, True, True, True, nodeId, nodeType)

        currentPreference.UseDetailedSearch = DetailedSearchView
        currentPreference.ProfileDocumentId = 0

        ' The advanced search text, title and description are cleared on the preference object
        ' before Search.Create reads it.
        currentPreference.TextAdvancedSearch = Nothing
        currentPreference.TitleAdvancedSearch = Nothing
        currentPreference.DescriptionAdvancedSearch = Nothing

        ' With a tree explorer view, its id and the application culture formats go into the
        ' preferences. Without one, both the form's SearchResultViewId and the preference view id
        ' are set to 0.
        If OUTreeExplorer IsNot Nothing AndAlso OUTreeExplorer.ExplorerView IsNot Nothing Then
            currentPreference.ExplorerViewId = OUTreeExplorer.ExplorerView.ExplorerViewId
            currentPreference.DateFormat = My.Application.Culture.DateTimeFormat.ShortDatePattern
            currentPreference.TimeFormat = My.Application.Culture.DateTimeFormat.LongTimePattern
            currentPreference.Culture = My.Application.Culture.Name
        Else
            SearchResultViewId = 0
            currentPreference.ExplorerViewId = 0
        End If

        ' The flag is set before validation, so it stays True even when invalid text makes the
        ' method return Nothing.
        _IsListSearchProcessed = True

        Dim currentSearch As Fundamentals.Model.Search = Fundamentals.Model.Search.Create(My.MyApplication.Provider,
                                             currentPreference,
                                             filter,
                                             GartaNiaDate.GetLocalOffsetHoursSummer(),
                                             GartaNiaDate.GetLocalOffsetHoursWinter())

        ' Validation happens after Search.Create but before the wait cursor and progress dialog.
        ' An invalid text therefore returns at once with PageCount set to 0.
        If Not Fundamentals.Model.Search.IsValidExpression(searchFor, "") Then
            currentSearch.PageCount = 0
            MsgBox(Label.GetLabel("@General_ParameterFreeTextInvalid"))
            Return Nothing
        End If

        Cursor = Cursors.WaitCursor

        ' Quick search always shows the progress dialog, unlike ExecuteListSearch, which lets the
        ' caller choose.
        Dim searchProcess As New RunningProcess(Label.GetLabel("@Search_Searching"), Nothing, True)
        searchProcess.StartProgress(False)

        ' The inner catch logs the error and rethrows only when the exception text contains
        ' "severe", checked in lower case. The outer catch then logs it again and shows the
        ' server-busy message. The cursor and progress dialog are reset on every path, including
        ' the Finally block.
        Try
            Try

                Dim objToSearch As HierarchyItem = New Fundamentals.Model.HierachyItems.Organization.Document(My.MyApplication.Provider)

                foundHierarhyItems = objToSearch.PerformSearch(currentSearch, My.Application.Culture.Name)

                ' LastSearch and the statistics object are replaced only after PerformSearch
                ' succeeds.
                LastSearch = currentSearch
                _ListSearchStatistics = objToSearch

                moreResultPresent = currentSearch.MoreResultsPresent

                Cursor = Cursors.Default

                searchProcess.EndIfProgressRunning()

            Catch ex As Exception
                Log.LogException.LogFromClient(MyApplication.Provider, ex.ToString, True)
                Cursor = Cursors.Default
                searchProcess.EndIfProgressRunning()
                If ex.ToString.ToLower.Contains("severe") Then
                    Throw ex
                End If
            End Try
        Catch ex As Exception
            Log.LogException.LogFromClient(MyApplication.Provider, ex.ToString, True)
            Cursor = Cursors.Default
            searchProcess.EndIfProgressRunning()
            If ex.ToString.ToLower.Contains("severe") Then
                MsgBox(Label.GetLabel("@General_ServerBusy"), vbInformation)
            End If
        Finally
            Cursor = Cursors.Default
            searchProcess.EndIfProgressRunning()
        End Try

        Return foundHierarhyItems

    End Function

    ''' <summary>
    ''' Builds and runs a list search from the filter control. It returns the found items, or
    ''' Nothing for an empty test query, invalid title or text, or an exception thrown by
    ''' PerformSearch. When the result is empty and e.OpenSearchFormIfNothingFound is set, it can
    ''' offer a phonetic retry, which calls this method again.
    ''' </summary>
    Private Function ExecuteListSearch(ByVal searchFilterControl As SearchFilterFlowControl,
                                       ByVal isQuickSearch As Boolean,
                                       ByRef moreResultPresent As Boolean,
                                       ByVal e As SearchEventArgs,
                                       ByVal explorer As OUTreeExplorer,
                                       ByVal saveSearchUserPreferences As Boolean,
                                       Optional ByVal isSearchtabMode As Boolean = True,
                                       Optional ByVal searchFor As String = "",
                                       Optional ByVal useProgressDialog As Boolean = True) As GartaNiaObjectList(Of HierarchyItem)

        TimeCounter.StartCount()
        Dim foundHierarhyItems As New GartaNiaObjectList(Of HierarchyItem)()

        ' Sorting comes from the sort combo box, but a positive explorer view id in the search
        ' args later replaces it with list sorting.
        SearchFilterFlowControl.Sorting = SelectSortingBySelectedIndex(SortComboBox.SelectedIndex)

        'Don't change the number of search results in case of a profile document search. Topic 10485
        If Not saveSearchUserPreferences Then
            searchFilterControl.NumberOfSearchResults = 0
        Else
            SearchFilterFlowControl.NumberOfSearchResults = SelectSearchRusultNumberByIndex(SearchResultNumberComboBox.SelectedIndex)
        End If

        Dim filter As Fundamentals.Model.SearchFilter.SearchFilter

        Dim currentPreference As SearchUserPreferences = searchFilterControl.FillSearchPreferences(filter, isQuickSearch, True)
        currentPreference.UseDetailedSearch = DetailedSearchView
        currentPreference.ProfileDocumentId = 0

        ' For example, ShowListSearchResults passes SearchResultViewId. If that id is 5, the
        ' search uses view 5 with list sorting; if it is 0, the sorting from the combo box is
        ' kept.
        currentPreference.ExplorerViewId = e.ExplorerViewToUseInSearch

        If e.ExplorerViewToUseInSearch > 0 Then
            currentPreference.Sorting = SearchSorting.SearchSortingList
        End If

        currentPreference.DateFormat = My.Application.Culture.DateTimeFormat.ShortDatePattern
        currentPreference.TimeFormat = My.Application.Culture.DateTimeFormat.LongTimePattern
        currentPreference.Culture = My.Application.Culture.Name

        ' A view id of 0 is replaced by the tree's view id only when the explorer is the OU tree.
        ' When the explorer is the result list, its view is reloaded by the args id instead, and
        ' any other explorer changes nothing here.
        If explorer IsNot Nothing AndAlso explorer Is OUTreeExplorer Then
            If OUTreeExplorer.ExplorerView IsNot Nothing Then
                If e.ExplorerViewToUseInSearch = 0 Then
                    currentPreference.ExplorerViewId = OUTreeExplorer.ExplorerView.ExplorerViewId
                    currentPreference.DateFormat = My.Application.Culture.DateTimeFormat.ShortDatePattern
                    currentPreference.TimeFormat = My.Application.Culture.DateTimeFormat.LongTimePattern
                    currentPreference.Culture = My.Application.Culture.Name
                End If
            End If
        ElseIf explorer IsNot Nothing AndAlso explorer Is _ListSearchResults Then
            _ListSearchResults.ExplorerView = ExplorerView.LoadById(MyApplication.Provider, e.ExplorerViewToUseInSearch, True)
        End If

        ' The criteria type is specific only when exactly one item kind is selected. For example,
        ' Files and Documents checked gives a count of 2 and type All; only Documents gives
        ' Documents; none checked also gives All.
        Dim searchSearchFiles As Boolean = currentPreference.SearchFiles
        Dim searchSearchDocuments As Boolean = currentPreference.SearchDocuments
        Dim searchSearchFileFolders As Boolean = currentPreference.SearchFileFolders
        Dim searchSearchListFolders As Boolean = currentPreference.SearchOuFolders

        ' Determine the nodeType
        Dim searchCriteriaNumber = 0
        If searchSearchFiles Then searchCriteriaNumber += 1
        If searchSearchDocuments Then searchCriteriaNumber += 1
        If searchSearchFileFolders Then searchCriteriaNumber += 1
        If searchSearchListFolders Then searchCriteriaNumber += 1

        If searchCriteriaNumber = 0 OrElse searchCriteriaNumber > 1 Then
            currentPreference.SearchCriteriaType = SearchCriteriaType.All
        Else
            If searchSearchFiles Then
                currentPreference.SearchCriteriaType = SearchCriteriaType.Files
            ElseIf searchSearchDocuments Then
                currentPreference.SearchCriteriaType = SearchCriteriaType.Documents
            ElseIf searchSearchFileFolders Then
                currentPreference.SearchCriteriaType = SearchCriteriaType.FileFolders
            ElseIf searchSearchListFolders Then
                currentPreference.SearchCriteriaType = SearchCriteriaType.OrganisationUnitFolders
            End If
        End If

        ' The preferences are saved and the search tab is remembered only for searches that save
        ' user preferences.
        If saveSearchUserPreferences Then
            currentPreference.SaveWithoutValuesAndSettings()
        End If

        If saveSearchUserPreferences Then MyApplication.ApplicationUserPreferences.SearchSelectedTab = currentPreference.SearchCriteriaType

        ' Only a non-empty title or free text is recorded in the most-recently-used lists.
        If Not String.IsNullOrEmpty(searchFilterControl.SearchTitle) Then MostRecentlyUsedBaseItem.LogUsage(MyApplication.Provider, MostRecentlyUsedId.SearchOptionsTitle, searchFilterControl.SearchTitle)
        If Not String.IsNullOrEmpty(searchFilterControl.SearchText) Then MostRecentlyUsedBaseItem.LogUsage(MyApplication.Provider, MostRecentlyUsedId.SearchFreeTextInTextFields, searchFilterControl.SearchText)

        ' The preference is stored before validation, so a rejected search still replaces
        ' LastSearchPreference.
        searchFilterControl.LastSearchPreference = currentPreference

        _IsListSearchProcessed = True

        Dim currentSearch As Fundamentals.Model.Search = Fundamentals.Model.Search.Create(My.MyApplication.Provider,
                                             currentPreference,
                                             filter,
                                             GartaNiaDate.GetLocalOffsetHoursSummer(),
                                             GartaNiaDate.GetLocalOffsetHoursWinter())

        ' Outside search tab mode the filter items are discarded and searchFor becomes the search
        ' text. The item kind flags are copied from the main explorer's search criteria preference
        ' when one exists.
        If Not isSearchtabMode Then
            ' Make sure that informal ExecuteListSearch will find ALL items type.
            ' Search on the meta data tab should fill all informations and set all metadata key activities.
            If currentSearch.SearchFilter IsNot Nothing AndAlso currentSearch.SearchFilter.SearchFilterItems IsNot Nothing Then currentSearch.SearchFilter.SearchFilterItems.Clear()
            currentSearch.SearchText = searchFor

            If My.Application.GartaNiaExplorer.SearchFilterFlowControl.SearchCriteria.SearchPreference IsNot Nothing Then
                currentSearch.SearchFiles = My.Application.GartaNiaExplorer.SearchFilterFlowControl.SearchCriteria.SearchPreference.SearchFiles
                currentSearch.SearchFileFolders = My.Application.GartaNiaExplorer.SearchFilterFlowControl.SearchCriteria.SearchPreference.SearchFileFolders
                currentSearch.SearchOuFolders = My.Application.GartaNiaExplorer.SearchFilterFlowControl.SearchCriteria.SearchPreference.SearchOuFolders
                currentSearch.SearchDocuments = My.Application.GartaNiaExplorer.SearchFilterFlowControl.SearchCriteria.SearchPreference.SearchDocuments
            End If
        End If

        ' An empty test query returns Nothing with no message, and the cursor and progress dialog
        ' are never changed.
        Dim searchQueryInfo As String = currentSearch.GetTestSearchQuery()
        If String.IsNullOrEmpty(searchQueryInfo) Then
            Return Nothing
        ElseIf Not Fundamentals.Model.Search.IsValidExpression(currentPreference.SearchText, "") OrElse Not Fundamentals.Model.Search.IsValidExpression(currentPreference.SearchTitle, "") Then
            currentSearch.PageCount = 0
            MsgBox(Label.GetLabel("@General_ParameterFreeTextInvalid"))
            Return Nothing
        End If

        Cursor = Cursors.WaitCursor

        ' useProgressDialog decides both whether the dialog is started and whether it is ended on
        ' each path.
        Dim searchProcess As New RunningProcess(Label.GetLabel("@Search_Searching"), Nothing, useProgressDialog)
        If useProgressDialog Then
            searchProcess.StartProgress(False)
        End If

        Try
            ' The inner try covers only PerformSearch. Its catch shows a message and returns
            ' Nothing, and the Finally block still runs after that Return.
            Try

                Dim objToSearch As HierarchyItem = New Fundamentals.Model.HierachyItems.Organization.Document(My.MyApplication.Provider)

                foundHierarhyItems = objToSearch.PerformSearch(currentSearch, My.Application.Culture.Name)

                LastSearch = currentSearch
                _ListSearchStatistics = objToSearch

                moreResultPresent = currentSearch.MoreResultsPresent

                Cursor = Cursors.Default

                If useProgressDialog Then
                    searchProcess.EndIfProgressRunning()
                End If

            Catch ex As Exception
                Log.LogException.LogFromClient(MyApplication.Provider, ex.ToString, True)
                Cursor = Cursors.Default
                If useProgressDialog Then
                    searchProcess.EndIfProgressRunning()
                End If

                ' A server exception whose message contains "invalid search query" opens a message
                ' box with the "advancedsearch" help topic. Any other server exception opens the
                ' exception dialog, and a server exception without an inner ServerException shows
                ' nothing. Non-server exceptions show their message, resolved as a label when it
                ' is one.
                If TypeOf ex Is Providers.WebService.Provider.ExceptionOnServer Then
                    If CType(ex, Providers.WebService.Provider.ExceptionOnServer).ServerException IsNot Nothing Then
                        If CType(ex, Providers.WebService.Provider.ExceptionOnServer).ServerException.Message.ToLower.Contains("invalid search query") Then
                            MyApplication.MsgBox(CType(ex, Providers.WebService.Provider.ExceptionOnServer).ServerException.Message, MsgBoxStyle.MsgBoxHelp, Nothing, Nothing, "advancedsearch")
                        Else
                            Dim showExceptionForm As New ExceptionMessage(ex)
                            showExceptionForm.ShowDialog()
                        End If
                    End If
                Else
                    MsgBox(Label.GetLabelIfIsLabel(ex.Message), vbInformation, "GartaNia")
                End If
                Return Nothing
            End Try
            ' This no-results handling is inside the outer try, so exceptions from its dialogs or
            ' from the retry are caught below.
            If foundHierarhyItems Is Nothing OrElse foundHierarhyItems.Count = 0 Then

                ' Are there no search results?
                If e.OpenSearchFormIfNothingFound Then
                    ' A phonetic retry is offered only when phonetic search is off and a field
                    ' that supports fuzziness is filled in.
                    If Not searchFilterControl.SearchOptionsFilterControl.PhoneticCheckBox.Checked AndAlso currentSearch.IsSupportedFuzzinessFieldFilledIn() Then

                        ' The counter is paused while the modal question waits for the user.
                        TimeCounter.StopCount()
                        Dim result As MsgBoxResult = MsgBox(Label.GetLabel("@Search_FoundNoItems_SearchPhonetic"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, Nothing, GetSearchForm())
                        ' On Yes the checkbox is checked before the recursive call, so that call's
                        ' no-results branch goes to the plain message instead of asking again.
                        ' This stops the retry after one round. The tab-mode call relies on the
                        ' defaults, so it always uses a progress dialog.
                        If result = MsgBoxResult.Yes Then
                            currentPreference.Phonetic = True
                            searchFilterControl.SearchOptionsFilterControl.PhoneticCheckBox.Checked = True
                            searchFilterControl.SearchPhonetic = True
                            ' redo search but with clone instance - phonetic checkbox is checked and will be used in SearchOptionsFilterControl.FillSearchPreferences()
                            TimeCounter.Clear()
                            If Not isSearchtabMode Then
                                foundHierarhyItems = ExecuteListSearch(searchFilterControl, isQuickSearch, moreResultPresent, e, explorer, saveSearchUserPreferences, False, searchFor)
                            Else
                                foundHierarhyItems = ExecuteListSearch(searchFilterControl, isQuickSearch, moreResultPresent, e, explorer, saveSearchUserPreferences)
                            End If
                            ' reset checkbox value.
                            searchFilterControl.SearchOptionsFilterControl.PhoneticCheckBox.Checked = False
                        Else
                            ' On No the counter resumes and the free-text box gets focus and is
                            ' expanded.
                            TimeCounter.StartCount()
                            searchFilterControl.FocusAndExpandFreeTextLabeledTextBox(True, True)
                        End If
                    Else

                        TimeCounter.StopCount()
                        ' The plain no-results message is owned by the open search form when there
                        ' is one. The parent file control is flagged so it knows the message has
                        ' already been shown.
                        MsgBox(Label.GetLabel("@Search_FoundNoItems") & " " & Label.GetLabel("@General_RefineSearch"), vbInformation, Nothing, GetSearchForm())
                        If ParentFileControl IsNot Nothing Then ParentFileControl.NoResultsMessageAlreadyShown = True
                        TimeCounter.StartCount()
                    End If
                Else
                    ' ResultsPresent is set to False only when no search form is requested; after
                    ' the no-results prompts it is left unchanged.
                    e.ResultsPresent = False
                End If
            Else
                e.ResultsPresent = True
            End If
        Catch ex As Exception
            ' Whatever foundHierarhyItems holds when the exception occurs is still returned after
            ' logging.
            Log.LogException.LogFromClient(MyApplication.Provider, ex.ToString, True)
            Cursor = Cursors.Default
            If useProgressDialog Then
                searchProcess.EndIfProgressRunning()
            End If

            If ex.ToString.ToLower.Contains("severe") Then
                MsgBox(Label.GetLabel("@General_ServerBusy"), vbInformation)
            End If
        Finally
            Cursor = Cursors.Default
            If useProgressDialog Then
                searchProcess.EndIfProgressRunning()
            End If
        End Try

        Return foundHierarhyItems
    End Function

    ''' <summary>
    ''' Returns the first open SearchForm among the application's open forms, or Nothing. The
    ''' no-results message boxes use it as their owner.
    ''' </summary>
    Public Shared Function GetSearchForm() As Form
        For Each F As Form In MyApplication.GartaNiaOpenForms
            If TypeOf F Is SearchForm Then
                Return F
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Selections coming from the tree explorer on the organisation tab are ignored. For a
    ''' non-template item, the recycle bin tab is shown for deleted items and the organisation tab
    ''' is checked otherwise; the item is then stored and the ribbon is updated. Template folders
    ''' and empty selections only update the ribbon with no item.
    ''' </summary>
    Private Sub SearchListGridSelectionChanged(ByVal sender As Object, ByVal item As OUItem, ByVal node As Node)
        If sender IsNot Nothing AndAlso TypeOf sender Is OUTreeExplorer AndAlso CType(sender, OUTreeExplorer).ExplorerType = ExplorerTypeEnum.OrganisationTab Then Return

        If item IsNot Nothing Then

            If item.Type <> NodeType.TemplateFolder Then

                ' Used to prevent PropertyBagList to be updated
                IsJournalPanelActive = True

                IsSearchListActive = True
                If MediaTabItem IsNot Nothing Then MediaTabItem.Visible = False

                If item.Deleted Then
                    RecycleBinRibbonTabItem.Visible = True
                Else
                    OrganisationTab.Checked = True
                End If

                OUItem = item

                CheckRibbonButtons(sender, OUItem, Nothing, False)
                IsJournalPanelActive = False

            Else

                CheckRibbonButtons(sender, Nothing, Nothing, False)

            End If

        Else
            CheckRibbonButtons(sender, Nothing, Nothing, False)
        End If

    End Sub

#Region "Searching"

    ''' <summary>
    ''' Requires SearchResults to be set. The target page is derived from the current page: for
    ''' example, on page 3 Previous gives 2 and Next gives 4. Last uses the page combo item count,
    ''' because each combo entry is one page.
    ''' </summary>
    Private Sub PageButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FirstPageButton.Click, PreviousPageButton.Click, NextPageButton.Click, LastPageButton.Click
        SetSearchControlsBeforeSearch()

        Dim pageNumberToSearch As Integer
        If sender Is FirstPageButton Then
            pageNumberToSearch = 1
        ElseIf sender Is PreviousPageButton Then
            pageNumberToSearch = SearchResults.Search.CurrentPage - 1
        ElseIf sender Is NextPageButton Then
            pageNumberToSearch = SearchResults.Search.CurrentPage + 1
        ElseIf sender Is LastPageButton Then
            pageNumberToSearch = PageComboBox.Items.Count
        End If
        CheckSearchButtons()

        SearchResults.ExecSearch(pageNumberToSearch, 0, False)
    End Sub

    Private Sub PageComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PageComboBox.Click
        If Not AreEventsAllowed Then Exit Sub

        If SearchResults Is Nothing Then Exit Sub

        If Not AreEventsAllowed Then Exit Sub

        SetSearchControlsBeforeSearch()

        CheckSearchButtons()

        ' Combo index 0 is page 1, so the index is shifted by one.
        SearchResults.ExecSearch(PageComboBox.SelectedIndex + 1, 0, False)
    End Sub

    ''' <summary>
    ''' The page size is stored on the filter control even when events are blocked or there are no
    ''' results, so the next search uses it. Changing the page size changes which items each page
    ''' holds, so an existing search restarts at page 1.
    ''' </summary>
    Private Sub ItemsComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ItemsComboBox.Click
        If SearchFilterFlowControl IsNot Nothing Then
            SearchFilterFlowControl.ItemsPerPage = CInt(ItemsComboBox.SelectedItem.ToString())
        End If

        If Not AreEventsAllowed Then Exit Sub

        If SearchResults Is Nothing Then Exit Sub

        If Not AreEventsAllowed Then Exit Sub

        SearchResults.SearchPreferences.ItemsPerPage = CInt(ItemsComboBox.SelectedItem.ToString())

        SetSearchControlsBeforeSearch()

        CheckSearchButtons()

        SearchResults.ExecSearch(1, 0, False)
    End Sub


#End Region

End Class

End Namespace
