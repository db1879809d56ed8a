' Drives the explorer's search tab. It localizes the search ribbon and builds the sort and
' result-count combos, and it switches the document area between the search filter, the detailed
' results and the list results. It also reloads changed rows in a results explorer in place.
' DetailedSearchView, the list-all button's checked state and IsFirstSearchTabClick together
' decide what ShowSearchFilter shows. SearchTabItem_CheckedChanged runs the one-time preference
' setup before showing anything, so the view mode is known first. EditSearchCriteria loads a saved
' criteria into the filter control and turns off search-on-type-change while it selects the result
' view.
Imports GartaNia.Client.UserInterface.CustomAttributes
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Forms
Imports GartaNia.Client.UserInterface.Workflow
Imports GartaNia.Client.UserInterface.Document
Imports GartaNia.Client.UserInterface.Organisation
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Client.UserInterface.Controls
Imports GartaNia.Client.UserInterface.Expressions
Imports DevComponents.DotNetBar.Rendering
Imports DevComponents.DotNetBar
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports DevComponents.AdvTree
Imports DevComponents.Tree
Imports DevComponents.DotNetBar.SuperGrid
Imports DevComponents.Editors
Imports GartaNia.Client.Label
Imports DevComponents.DotNetBar.Metro
Imports GartaNia.Client.UserInterface.ControlManagement
Imports GartaNia.Fundamentals
Imports GartaNia.Client.WebService
Imports GartaNia.Client.UserInterface.Search
Imports System.Security.Cryptography
Imports GartaNia.Client.Common
Imports GartaNia.Client.UserInterface.Mail
Imports OpenPOP.POP3
Imports OpenPOP.MIMEParser
Imports DocumentFormat.OpenXml.Office2010.Excel
Imports GartaNia.Client.Caching
Imports DevComponents.DotNetBar.TabStrip
Imports DevComponents.DotNetBar.Ribbon
Imports DevComponents.Rendering
Imports GartaNia.Client.UserInterface.Location
Imports GartaNia.Client.UserInterface.CaseManagement
Imports DevComponents.DotNetBar.Super
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Client.UserInterface.GartaNiaShellIntegration
Imports GartaNia.Client.UserInterface.ContextFilters.ContextFilterControls
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Preferences
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common
Imports GartaNia.Functions

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits FormBase
    Implements System.Windows.Forms.IMessageFilter, IHiddableForm, IHotKeysDefinable

#Region "Search Variables"
    ''' <summary>
    ''' Sets every search ribbon caption from GetLabel, then rebuilds both combos. Call it again
    ''' after a label change so captions and combo items match.
    ''' </summary>
    Private Sub SearchControlLabelRender()
        SearchButtonItem.Text = GetLabel("@General_Search")
        SearchViewRibbonBar.Text = GetLabel("@General_View")
        SearchListViewButtonItem.Text = GetLabel("@Search_ListResult")
        SearchDetailedViewButtonItem.Text = GetLabel("@General_DetailedResult")
        SearchNavigationRibbonBar.Text = GetLabel("@Search_Navigation")
        SearchSettingsRibbonBar.Text = GetLabel("@General_Settings")

        SelectPageLabelItem.Text = GetLabel("@General_GoToPage")
        FirstPageButton.Text = GetLabel("@General_FirstPage")
        PreviousPageButton.Text = GetLabel("@General_PreviousPage")
        NextPageButton.Text = GetLabel("@General_NextPage")
        LastPageButton.Text = GetLabel("@General_LastPage")

        ItemsPerPageLabel.Text = GetLabel("@Search_ItemsPerPage")
        SortByLabel.Text = GetLabel("@General_SortItems")
        SearchResultNumberLabel.Text = GetLabel("@Search_NumberOfSearchResults")

        ExtractedTextComboItem.Text = GetLabel("@general_extractedtext")
        ImagePreviewComboItem.Text = GetLabel("@general_imagepreview")
        OSHandlerComboItem.Text = GetLabel("@General_OSHandler")

        PrintSearchResultsRibbonBar.Text = GetLabel("@General_Print")
        PrintSearchResultsButtonItem.Text = GetLabel("@Search_PrintToMSExcel")
        PrintSearchResultsButtonItem.Tooltip = PrintSearchResultsButtonItem.Text

        SearchRibbonBar.Text = GetLabel("@General_Search")
        SearchListAllButtonItem.Text = GetLabel("@Search_ListAllMySearches")

        ' Creates new ComboItem objects on every call instead of renaming the old ones. The old
        ' items are dropped when the sort combo is cleared below.
        ComboItem1 = New ComboItem(GetLabel("@Search_Relevance"))
        ComboItem2 = New ComboItem(GetLabel("@Search_TitleAsc"))
        ComboItem3 = New ComboItem(GetLabel("@Search_LastEditedByAsc"))
        ComboItem4 = New ComboItem(GetLabel("@Search_LastEditedDesc"))
        ComboItem5 = New ComboItem(GetLabel("@Search_SizeDesc"))
        ComboItem6 = New ComboItem(GetLabel("@Search_Custom"))
        ComboItem7 = New ComboItem(GetLabel("@Search_TitleDesc"))
        ComboItem8 = New ComboItem(GetLabel("@Search_LastEditedByDesc"))
        ComboItem9 = New ComboItem(GetLabel("@Search_LastEdtiedAsc"))
        ComboItem10 = New ComboItem(GetLabel("@Search_SizeAsc"))

        SortComboBox.Items.Clear()
        ' The order in the array is the order the user sees, with each ascending entry next to its
        ' descending one: relevance, title, last edited by, last edited, size.
        SortComboBox.Items.AddRange(New Object() {ComboItem1, ComboItem2, ComboItem7, ComboItem3, ComboItem8, ComboItem9, ComboItem4, ComboItem10, ComboItem5})
        FillSearchResultCombobox()
    End Sub


    ''' <summary>
    ''' The first entry has value -1 and shows the count taken from the system setting; the other
    ''' entries carry SearchResultNumber values. For example, if the system setting is
    ''' ReturnedResults1000, the first entry's text is built from "1000".
    ''' </summary>
    Private Sub FillSearchResultCombobox()
        Dim resultNumber As Integer = GetSearchResultNumber(SettingSearchResultMaximumNumber)
        SearchResultNumberComboBox.Items.Clear()
        SearchResultNumberComboBox.Items.AddRange(New Object() {New ComboItem With {.Text = GetLabel("@general_usesystemsettings", {resultNumber.ToString}), .Value = -1},
                                                       New ComboItem With {.Text = GetLabel("@Search_ReturnedResults200"), .Value = SearchResultNumber.ReturnedResults200},
                                                       New ComboItem With {.Text = GetLabel("@Search_ReturnedResults500"), .Value = SearchResultNumber.ReturnedResults500},
                                                       New ComboItem With {.Text = GetLabel("@Search_ReturnedResults1000"), .Value = SearchResultNumber.ReturnedResults1000},
                                                        New ComboItem With {.Text = GetLabel("@Search_ReturnedResults2000"), .Value = SearchResultNumber.ReturnedResults2000},
                                                        New ComboItem With {.Text = GetLabel("@Search_ReturnedResults3000"), .Value = SearchResultNumber.ReturnedResults3000}})
    End Sub
    ''' <summary>
    ''' Hides the detailed results form if one exists. It then moves the ribbon from the search tab
    ''' back to the organisation tab and checks that tab.
    ''' </summary>
    Public Sub HideSearch()
        If SearchResults IsNot Nothing Then SearchResults.Hide()
        SearchTabItem.Checked = False
        MainRibbon.SelectedRibbonTabItem = OrganisationTab
        OrganisationTab.Checked = True
    End Sub

    Public Property SearchResultViewId As Integer
        Get
            Return _SearchResultViewId
        End Get
        Set(ByVal value As Integer)
            ' Stores the value without any check. ShowSearchFilter copies it to the filter control
            ' on each call, and FirstSearchTabClickActions sets it from the matching user
            ' preference.
            _SearchResultViewId = value
        End Set
    End Property


    Public ReadOnly Property SearchResultViewName As String
        Get
            Return _SearchResultViewName
        End Get
    End Property

    ''' <summary>
    ''' This property will Last Search Result
    ''' </summary>
    Public Property LastSearch As Fundamentals.Model.Search
        Get
            Return _LastSearch
        End Get
        Set(ByVal value As Fundamentals.Model.Search)
            _LastSearch = value
        End Set
    End Property

    ''' <summary>
    ''' This property will be set to True if the Execution of SearchOnCriteriaTypeChange Event will be supressed
    ''' </summary>
    Public Property SupressSearchOnSearchCriteriaTypeChange As Boolean
        Get
            Return _SupressSearchOnSearchCriteriaTypeChange
        End Get
        Set(ByVal value As Boolean)
            _SupressSearchOnSearchCriteriaTypeChange = value
        End Set
    End Property


    Public ReadOnly Property SettingSearchResultMaximumNumber As SearchResultNumber
        Get
            ' An enum compared with Nothing tests for its zero value. If the system setting
            ' resolves to the member whose value is zero, the cache never holds it and the setting
            ' is read again on each access.
            If _SettingSearchResultMaximumNumber = Nothing Then
                ' Takes the System-level entry of the maximal-number-of-search-results setting,
                ' after casting its value to DropDownValueNew.
                Dim settingNew As Global.GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew = CType(GartaNia.Fundamentals.Model.Settings.AllSettings(Global.GartaNia.Fundamentals.Model.Setting.SettingEnum.Setting_MaximalNumberOfSearchResults).Value, Global.GartaNia.Fundamentals.Model.Setting.DropDownValueNew).Value(Global.GartaNia.Fundamentals.Model.Setting.TypeSetting.System)
                _SettingSearchResultMaximumNumber = settingNew
            End If
            Return _SettingSearchResultMaximumNumber
        End Get
    End Property

    ''' <summary>
    ''' Turns the enum into a row count. Any value not listed, including -1 from the "use system
    ''' settings" entry, falls back to 200; for example, ReturnedResults2000 gives 2000.
    ''' </summary>
    Private Function GetSearchResultNumber(SearchResultNumberEnum As SearchResultNumber) As Integer
        Dim SearchResultNumberInteger As Integer = 200
        Select Case SearchResultNumberEnum
            Case Enums.SearchResultNumber.ReturnedResults200
                SearchResultNumberInteger = 200
            Case Enums.SearchResultNumber.ReturnedResults500
                SearchResultNumberInteger = 500
            Case Enums.SearchResultNumber.ReturnedResults1000
                SearchResultNumberInteger = 1000
            Case Enums.SearchResultNumber.ReturnedResults2000
                SearchResultNumberInteger = 2000
            Case Enums.SearchResultNumber.ReturnedResults3000
                SearchResultNumberInteger = 3000
        End Select
        Return SearchResultNumberInteger
    End Function

    Private Sub SearchFilter_KeyDown(sender As Object, e As KeyEventArgs) Handles _SearchFilterFlowControl.KeyDown
        ' Compares KeyData for equality, so only a plain Enter starts the search; Enter held with
        ' Shift or Ctrl does not. The key is marked handled so the filter control does not process
        ' it again.
        If e.KeyData = Keys.Enter Then
            RunSearch(False, True, "", True)
            e.Handled = True
        ElseIf e.Control AndAlso e.KeyCode = Keys.F Then
            Dim applies As Boolean = True
            ' When focus is in the start page's document preview, Ctrl+F is left unhandled so the
            ' preview keeps it. Otherwise it opens the quick search.
            If StartUpPage IsNot Nothing AndAlso StartUpPage.FocusIsInDocumentPreview Then applies = False
            If applies Then
                QuickSearchButtonItem_Click(Nothing, Nothing)
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' With False, it prepares and shows the filter control. With True, it shows the existing
    ''' results for the current mode (detailed or list) and falls back to the filter when there are
    ''' none. Each fallback is a single recursive call with False, so it goes no deeper.
    ''' </summary>
    Private Sub ShowSearchFilter(ByVal checkIfResultsArePresent As Boolean)
        If SearchFilterFlowControl IsNot Nothing Then
            SearchFilterFlowControl.SearchResultViewId = SearchResultViewId
            SearchFilterFlowControl.SearchResultViewName = SearchResultViewName
            If checkIfResultsArePresent = False Then
                SearchFilterFlowControl.ParentColorScheme = ColorScheme
                ' Uses the tag of the first OU tree node as the selected node, which needs the
                ' tree to have at least one node whose tag is a NodeBase.
                SearchFilterFlowControl.SelectedNodeBase = CType(OUTree.Nodes(0).Tag, NodeBase)

                ' While the list-all-searches button is checked, the filter only receives its
                ' settings and the document area is left unchanged. The same guard applies in both
                ' result branches below.
                If SearchListAllButtonItem.Checked = False Then
                    HideExplorerInDocumentArea(SearchFilterFlowControl)
                    SearchFilterFlowControl.Visible = True
                    SearchFilterFlowControl.FocusAndExpandFreeTextLabeledTextBox(True, True)
                End If


            Else
                ' Example: DetailedSearchView is True and no detailed results form exists yet, so
                ' the filter is shown instead.
                If DetailedSearchView Then
                    If SearchResults Is Nothing Then
                        ShowSearchFilter(False)
                    Else
                        If SearchListAllButtonItem.Checked = False Then
                            HideExplorerInDocumentArea(SearchResults)
                            SearchResults.Show()
                        End If
                    End If
                Else
                    If ExistListSearchResult AndAlso _ListSearchResults IsNot Nothing Then
                        If SearchListAllButtonItem.Checked = False Then
                            HideExplorerInDocumentArea(_ListSearchResults)
                            ' Clears any old row selection before the list results become visible
                            ' again.
                            _ListSearchResults.ClearSelection()
                            _ListSearchResults.Show()
                        End If
                    Else
                        ShowSearchFilter(False)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' The order matters. The first-click setup sets DetailedSearchView and the result view id, and
    ''' ShowSearchFilter(True) uses both to choose what to show.
    ''' </summary>
    Private Sub SearchTabItem_CheckedChanged()
        If SearchButtonItem.Visible = False Then SearchButtonItem.Visible = True


        FirstSearchTabClickActions()
        ' Replaces the style flag set during the first-click setup with the command-line check. It
        ' runs on every tab activation, not only the first.
        SearchFilterFlowControl.StyleCommandExist = My.Application.ExistsInCommandLineKey(My.MyApplication.CommandLineKeys.Style, CommandLines)
        SearchButtonItem.RaiseClick()

        HideMediaTabItemAndRecycleBinRibbon()
        ShowSearchFilter(True)
        If SearchFilterFlowControl IsNot Nothing Then
            ' Calls the filter's visibility handler directly because showing may not change
            ' Visible, so its refresh would not run.
            SearchFilterFlowControl.SearchFilterControl_VisibleChanged(Nothing, Nothing)
            SearchFilterFlowControl.Focus()
        End If

        'show advertisement if label filter is shown
        ShowAdvTimer.Enabled = True

    End Sub

    ''' <summary>
    ''' A one-shot tick: the timer is disabled whether or not the ad was shown. The context filter
    ''' ad appears only when the form and the location context filter are both visible, and it is
    ''' anchored on the filter button.
    ''' </summary>
    Private Sub ShowAdvTimer_Tick(sender As Object, e As EventArgs) Handles ShowAdvTimer.Tick
        If Me.Visible AndAlso SearchFilterFlowControl.LocationContextFilterControl.Visible Then
            MyApplication.ShowFeatureAd(Fundamentals.Model.Feature.FeatureEnum.ContextFilter, SearchFilterFlowControl.LocationContextFilterControl.ContextFilterControl.FilterButton, MyApplication.ExplorerManager.GetGartaniaExplorerForm())
        End If
        ShowAdvTimer.Enabled = False
    End Sub

    ''' <summary>
    ''' Guarded by IsFirstSearchTabClick, which is cleared at the end, so this runs only once per
    ''' form. It looks up the preference whose criteria type matches the user's selected search tab.
    ''' The filter control's preference list is searched first and PreferencesCache second, and the
    ''' first match wins.
    ''' </summary>
    Private Sub FirstSearchTabClickActions()
        If IsFirstSearchTabClick Then
            SearchFilterFlowControl.ParentColorScheme = ColorScheme
            SearchFilterFlowControl.StyleCommandExist = StyleCommandExist
            SearchFilterFlowControl.UpdateColorScheme()
            Dim currentPreference As SearchUserPreferences = Nothing
            If SearchFilterFlowControl.SearchPreferencesList IsNot Nothing AndAlso
            SearchFilterFlowControl.SearchPreferencesList.Where(Function(n) n.SearchCriteriaType = MyApplication.ApplicationUserPreferences.SearchSelectedTab).Count > 0 Then
                currentPreference = SearchFilterFlowControl.SearchPreferencesList.Where(Function(n) n.SearchCriteriaType = MyApplication.ApplicationUserPreferences.SearchSelectedTab).FirstOrDefault
            Else
                Dim preferences = PreferencesCache.GetSearchPreferences
                If preferences IsNot Nothing AndAlso preferences.Where(Function(n) n.SearchCriteriaType = MyApplication.ApplicationUserPreferences.SearchSelectedTab).Count > 0 Then
                    currentPreference = preferences.Where(Function(n) n.SearchCriteriaType = MyApplication.ApplicationUserPreferences.SearchSelectedTab).FirstOrDefault
                End If
            End If
            ' When no preference matches, the detailed view becomes the default and
            ' SearchResultViewId keeps its current value.
            If currentPreference IsNot Nothing Then
                DetailedSearchView = currentPreference.UseDetailedSearch
                SearchResultViewId = currentPreference.ExplorerViewId
            Else
                DetailedSearchView = True
            End If
            ' Syncs the ribbon with the DetailedSearchView value just chosen.
            SetSearchRibbon()
            IsFirstSearchTabClick = False
        End If
    End Sub

    ''' <summary>
    ''' Reloads only the selected item by its id and type, then puts the new copy back at the same
    ''' position. This relies on the selected row index being the item's index in AllItems. If
    ''' nothing is selected, no reload happens, but the selection is still reset and the handler is
    ''' called with Nothing.
    ''' </summary>
    Public Sub ListSearchResults_UpdateItem(ByVal explorer As OUTreeExplorer)
        If explorer IsNot Nothing AndAlso explorer.AllItems IsNot Nothing AndAlso explorer.AllItems.Count <> 0 Then
            ' Stops the explorer from raising events while rows are removed, inserted and cleared.
            ' Events are turned back on before the selection is restored, so SetSelectedRowIndex
            ' can raise them again.
            explorer.CanGenerateEvent = False
            Dim oldStartIndex As Integer = explorer.GetSelectedRowIndex
            Dim ItemToUpdate As OUItem = explorer.SelectedItem
            Dim newHierarchyItem As HierachyItems.HierarchyItem = Nothing
            If ItemToUpdate IsNot Nothing Then
                newHierarchyItem = Fundamentals.Model.HierachyItems.Organization.OrganizationItem.LoadById(My.MyApplication.Provider, ItemToUpdate.Id, ItemToUpdate.Type, GartaNiaDate.GetLocalOffsetHoursSummer, GartaNiaDate.GetLocalOffsetHoursWinter, explorer.ExplorerViewId, My.Application.Culture.DateTimeFormat.ShortDatePattern, My.Application.Culture.DateTimeFormat.LongTimePattern, My.Application.Culture.Name, False)
            End If
            ' If the reload returns Nothing, the old row stays in place unchanged.
            If Not newHierarchyItem Is Nothing Then
                explorer.AllItems.RemoveAt(oldStartIndex)
                explorer.ExplorerItems.RefreshItem(newHierarchyItem)

                Dim customColumns As GartaNiaObjectList(Of Fundamentals.Model.Explorers.ExplorerColumnDescriptor) = Nothing
                ' Custom columns are loaded only for a real view id (above zero), and a node-type
                ' sorting column is put first. With no view the item gets Nothing, so it shows the
                ' default columns.
                If explorer.ExplorerViewId > 0 Then
                    customColumns = Fundamentals.Model.Explorers.ExplorerColumnDescriptor.LoadByExplorerViewId(MyApplication.Provider, explorer.ExplorerViewId)
                    If customColumns IsNot Nothing Then customColumns.Insert(0, Fundamentals.Model.Explorers.ExplorerColumnDescriptor.CreateNodeTypeSortingColumn(MyApplication.Provider, Fundamentals.Enums.SortMode.Ascending))
                End If
                newHierarchyItem.CustomColumns = customColumns
                ItemToUpdate = OUItem.ConvertItemToOUItem(CType(newHierarchyItem, HierachyItems.HierarchyItem), explorer.Resolution, ExplorerBase.ExplorerTypeEnum.Organisation, Nothing)

                explorer.AllItems.Insert(oldStartIndex, ItemToUpdate)
            End If

            explorer.ClearSelection()
            explorer.CanGenerateEvent = True
            explorer.SetSelectedRowIndex(oldStartIndex)

            ' Always notifies with the list results explorer, whichever explorer was passed in.
            SearchListGridSelectionChanged(_ListSearchResults, ItemToUpdate, Nothing)
        End If
    End Sub


    ''' <summary>
    ''' Batch version of the single-item update. It loads every item in idList of the given type and
    ''' replaces each row whose id matches a loaded item. Rows with no match stay as they are.
    ''' </summary>
    Public Sub UpdateItemList(ByVal explorer As OUTreeExplorer, ByVal idList As String, type As NodeType)
        If explorer IsNot Nothing AndAlso explorer.AllItems IsNot Nothing AndAlso explorer.AllItems.Count <> 0 Then
            Dim newOrganizationItems As GartaNiaObjectList(Of Fundamentals.Model.HierachyItems.Organization.OrganizationItem) = Fundamentals.Model.HierachyItems.Organization.OrganizationItem.LoadByIdList(My.MyApplication.Provider, idList, type, explorer.ExplorerViewId, GartaNiaDate.GetLocalOffsetHoursSummer, GartaNiaDate.GetLocalOffsetHoursWinter, My.Application.Culture.DateTimeFormat.ShortDatePattern, My.Application.Culture.DateTimeFormat.LongTimePattern, My.Application.Culture.Name)
            explorer.CanGenerateEvent = False

            Dim customColumns As GartaNiaObjectList(Of Fundamentals.Model.Explorers.ExplorerColumnDescriptor) = Nothing


            If explorer.ExplorerViewId > 0 Then
                customColumns = Fundamentals.Model.Explorers.ExplorerColumnDescriptor.LoadByExplorerViewId(MyApplication.Provider, explorer.ExplorerViewId)
                If customColumns IsNot Nothing Then customColumns.Insert(0, Fundamentals.Model.Explorers.ExplorerColumnDescriptor.CreateNodeTypeSortingColumn(MyApplication.Provider, Fundamentals.Enums.SortMode.Ascending))
            End If


            ' The selected indices stay valid because every replacement goes back at the same
            ' index. RemoveAt followed by Insert also keeps the count fixed, so the loop bound
            ' stays correct.
            Dim oldSelectedIndexList As List(Of Integer) = explorer.GetSelectedRowIndexlist()
            Dim newOuItem As OUItem = Nothing
            For i As Integer = 0 To explorer.AllItems.Count - 1
                Dim iditem As Integer = explorer.AllItems.Item(i).Id
                ' Example: row ids [5, 8, 9] and loaded items [8, 9] replace rows 1 and 2.
                ' newOuItem ends as the new row for id 9.
                Dim orgItem As Fundamentals.Model.HierachyItems.Organization.OrganizationItem = newOrganizationItems.FirstOrDefault(Function(n) n.Id = iditem)
                If orgItem IsNot Nothing Then
                    explorer.AllItems.RemoveAt(i)
                    orgItem.CustomColumns = customColumns
                    newOuItem = OUItem.ConvertItemToOUItem(orgItem, explorer.Resolution, ExplorerBase.ExplorerTypeEnum.Organisation, Nothing)
                    explorer.AllItems.Insert(i, newOuItem)
                End If
            Next

            ' Unlike the single-item update, the selection is restored while events are still off,
            ' and the handler is then called once by hand.
            explorer.ClearSelection()
            explorer.SetSelectedRowIndexList(oldSelectedIndexList)

            explorer.CanGenerateEvent = True
            ' Passes the last replaced row, or Nothing when no id matched, not the selected row.
            SearchListGridSelectionChanged(explorer, newOuItem, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Hides the filter panel and suspends its layout while it is rebuilt, so the steps below are
    ''' not drawn one by one. Both are undone at the end.
    ''' </summary>
    Private Sub FillSearchControlWithCriteria(criteria As SearchCriteria, ByVal loadFiltersFromLastPreference As Boolean)
        SearchFilterFlowControl.FilterFlowLayoutPanel.SuspendLayout()
        SearchFilterFlowControl.FilterFlowLayoutPanel.Visible = False

        ' Loads the combo values from the saved preference before the filters are rebuilt.
        LoadComboValues(criteria.SearchPreference)

        EnableAllSearchesButton(True)
        If criteria.SearchPreference.SearchFilters IsNot Nothing Then
            For Each Key As SearchFilter.SearchFilterItem In criteria.SearchPreference.SearchFilters.Keys
                ' Marks every filter stored in the preference as removable before the filters are
                ' rebuilt from it.
                Key.Removable = True
            Next
        End If
        DetailedSearchView = criteria.SearchPreference.UseDetailedSearch
        SetSearchRibbon()

        ' The criteria type has to be set first, with the flag that says whether the last
        ' preference's filters are loaded. RemoveAllFilters then runs before the template is
        ' applied, so the template's filters are not wiped.
        SearchFilterFlowControl.SearchCriteriaType(loadFiltersFromLastPreference) = criteria.SearchPreference.SearchCriteriaType
        SearchFilterFlowControl.FilterControl_Initialize("", Nothing)
        SearchFilterFlowControl.RemoveAllFilters()

        SearchFilterFlowControl.LastSearchPreference = criteria.SearchPreference
        SearchFilterFlowControl.InitializeSearchControlWithSearchTemplate(criteria, Nothing)
        SearchFilterFlowControl.FilterFlowLayoutPanel.ResumeLayout(True)
        SearchFilterFlowControl.FilterFlowLayoutPanel.Visible = True

    End Sub

#Region "ListAll and MyLastSearches "

    Public Sub EditSearchCriteria(criteria As SearchCriteria)
        ' Does nothing when the criteria or its preference is Nothing.
        If criteria IsNot Nothing AndAlso criteria.SearchPreference IsNot Nothing Then
            If SearchTabItem.Checked = False Then SearchTabItem.Checked = True
            EnableAllSearchesButton(True)
            ' Passes True so the filters come from the last preference while the control is
            ' filled.
            FillSearchControlWithCriteria(criteria, True)

            SearchFilterFlowControl.SearchCriteria = criteria

            ' Both guards are on only while the result view is selected, so picking the saved view
            ' neither raises explorer events nor starts a search through a criteria type change.
            AreEventsAllowed = False
            MyApplication.ExplorerManager.SupressSearchOnSearchCriteriaTypeChange(True)

            SelectSearchResultViewItem(criteria.SearchPreference.ExplorerViewId)
            AreEventsAllowed = True

            MyApplication.ExplorerManager.SupressSearchOnSearchCriteriaTypeChange(False)
            ' Passes False so the filter is shown for editing, even when results already exist.
            ShowSearchFilter(False)
            CheckSearchButtons()
        End If
    End Sub



#End Region

#End Region

End Class
End Namespace
