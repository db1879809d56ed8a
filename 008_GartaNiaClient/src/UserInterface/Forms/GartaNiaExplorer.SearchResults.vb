' Runs document searches from the explorer form and shows the results either in the detailed
' results view or in the list grid. A shortcut XML document can start a search: its document type
' ids, its field/value pair or its embedded search filter are merged into the user's saved
' document-type search preference. That preference is then saved, the preference cache is cleared,
' the preference is loaded into the filter control, and the search button is clicked.
' ExecuteSearch and UpdateListSearch pick the detailed or the list path from the shared
' DetailedSearchView flag, which is set together with SearchResultViewId (-2 for detailed, -1 for
' list). When exactly one item is found in a file search and the one-item setting asks for it, the
' properties window opens for that item.
Imports GartaNia.Client.SettingsWrapper.Client

Imports GartaNia.Client.UserInterface.Search

Imports GartaNia.Client.Interfaces

Imports GartaNia.Client.UserInterface.Attributes

Imports GartaNia.Fundamentals

Imports GartaNia.Fundamentals.Enums

Imports GartaNia.Fundamentals.Model

Imports GartaNia.Fundamentals.Model.MetaForms

Imports GartaNia.Fundamentals.Model.Preferences

Imports GartaNia.Fundamentals.Model.UsageLists

Imports GartaNia.Client.ClientInterfaces

Imports GartaNia.Client.UserInterface.BaseClasses

Imports GartaNia.Client.UserInterface.Controls

Imports GartaNia.Client.UserInterface.OU

Imports GartaNia.Functions

Imports System.Xml

Namespace UserInterface.Forms

    Partial Public Class GartaNiaExplorer
        Inherits FormBase
        Implements IMessageFilter
        Implements IHiddableForm
        Implements IHotKeysDefinable


        ''' <summary>
        ''' Handles two shortcut layouts. If the root has a SearchFilter child, the filter items
        ''' come from the XML, the results show as a list and the search is not phonetic. Otherwise
        ''' the first items element supplies one field name, one value, a display mode and a fuzzy
        ''' flag. Both layouts take document type ids from the first DocType element.
        ''' </summary>
        Public Sub ExecuteSearchByDNO()

            ' With no shortcut document loaded there is nothing to search, so the method returns
            ' without showing anything.
            If XmlDocumentFromShortcut Is Nothing Then Exit Sub

            Try

                Dim searchIDList As XmlNode

                ' Only the first DocType element is read. The inner text of each child is
                ' converted implicitly to an integer, so non-numeric text throws and ends in the
                ' outer Catch, which reports a corrupted shortcut.
                searchIDList = XmlDocumentFromShortcut.GetElementsByTagName("DocType").Item(0)

                Dim docTypeIds As New List(Of Integer)
                If searchIDList IsNot Nothing AndAlso searchIDList.ChildNodes IsNot Nothing Then

                    For Each n As XmlNode In searchIDList.ChildNodes

                        docTypeIds.Add(n.InnerText)

                    Next

                End If

                Dim displayMode As ResultDisplayMode = ResultDisplayMode.Undefined
                Dim fuzzySearch As Boolean = False
                ' Bringing the window forward is best effort; any failure is swallowed so the
                ' search still runs.
                Try
                    SetForegroundWindow(Handle.ToInt32())

                    If Me.WindowState = FormWindowState.Minimized Then RestoreForm()

                    Activate()

                Catch ex As Exception

                End Try

                ' Whether this node is present decides which shortcut layout is used for the rest
                ' of the method.
                Dim searchFilterNode As XmlNode =
                    XmlDocumentFromShortcut.DocumentElement.SelectSingleNode("SearchFilter")

                Dim setSearchFilterId As Boolean = False
                Dim fieldName As String
                Dim fieldValue As String

                If searchFilterNode IsNot Nothing Then
                    setSearchFilterId = True
                    displayMode = ResultDisplayMode.List
                    fuzzySearch = False
                Else
                    setSearchFilterId = False
                    ' In this layout all four attributes must be present on the first items
                    ' element; a missing one raises an exception that the outer Catch reports.
                    ' DisplayMode holds the integer value of a ResultDisplayMode, and Fuzzy must
                    ' be text that CBool accepts, such as "True".
                    Dim itemsNode As XmlNode = XmlDocumentFromShortcut.GetElementsByTagName("items").Item(0)

                    fieldName = itemsNode.Attributes("FieldName").Value
                    fieldValue = itemsNode.Attributes("FieldValue").Value
                    displayMode = CInt(itemsNode.Attributes("DisplayMode").Value)
                    fuzzySearch = CBool(itemsNode.Attributes("Fuzzy").Value)
                End If


                ' The first saved preference with document-type criteria is reused, so the user's
                ' existing filter layout is kept; a new preference is created only when none is
                ' found.
                Dim allSearchPreferences = SearchUserPreferences.LoadByUserId(My.MyApplication.Provider, My.MyApplication.Provider.CurrentUser.UserId)

                Dim searchPreference As SearchUserPreferences

                If allSearchPreferences IsNot Nothing AndAlso allSearchPreferences.Count > 0 Then

                    searchPreference =
                        allSearchPreferences.Where(Function(n) n.SearchCriteriaType = SearchCriteriaType.DocumentType) _
                            .FirstOrDefault()
                End If

                If searchPreference Is Nothing Then
                    searchPreference = SearchUserPreferences.Create(My.MyApplication.Provider)
                End If

                'Make sure everything is deleted wich we create as default
                searchPreference.Clear(False)

                searchPreference.SearchDocuments = True

                searchPreference.SearchCriteriaType = SearchCriteriaType.DocumentType

                ' Maps the requested mode to a view. List gives the grid with view id -1, Summary
                ' gives the detailed view with id -2, and Undefined follows the preference's
                ' UseDetailedSearch. For example, UseDetailedSearch = False under Undefined yields
                ' the list view with id -1.
                Select Case displayMode

                    Case ResultDisplayMode.List

                        DetailedSearchView = False
                        SearchResultViewId = -1
                    Case ResultDisplayMode.Summary

                        DetailedSearchView = True
                        SearchResultViewId = -2
                    Case ResultDisplayMode.Undefined


                        If searchPreference IsNot Nothing Then
                            DetailedSearchView = searchPreference.UseDetailedSearch
                        Else
                            DetailedSearchView = True
                        End If

                        If DetailedSearchView Then
                            SearchResultViewId = -2
                        Else
                            SearchResultViewId = -1
                        End If
                End Select


                SetSearchRibbon()
                ' The shortcut's fuzzy flag becomes phonetic matching; in the SearchFilter layout
                ' it is always False.
                searchPreference.Phonetic = fuzzySearch

                Dim sfDocumentType As SearchFilter.SearchFilterDocumentType
                Dim sfMetaForms As SearchFilter.SearchFilterMetaForms
                Dim sfOuOptions As SearchFilter.SearchFilterOUOptions
                Dim sfTextFreeText As SearchFilter.SearchFilterTextFreeText

                ' Existing filter items are cleared but stay in the dictionary, so their positions
                ' are kept. The loop remembers the document-type, meta-form and OU-options filters
                ' it meets so that they are reused below. If a type occurs more than once, the
                ' last one wins.
                If searchPreference.SearchFilters Is Nothing Then
                    searchPreference.SearchFilters = New GartaNiaDictionary(Of SearchFilter.SearchFilterItem, Boolean)
                Else

                    For Each id As SearchFilter.SearchFilterItem In searchPreference.SearchFilters.Keys
                        id.Clear()
                        If TypeOf id Is SearchFilter.SearchFilterDocumentType Then
                            sfDocumentType = DirectCast(id, SearchFilter.SearchFilterDocumentType)
                        ElseIf TypeOf id Is SearchFilter.SearchFilterMetaForms Then
                            sfMetaForms = DirectCast(id, SearchFilter.SearchFilterMetaForms)

                        ElseIf TypeOf id Is SearchFilter.SearchFilterOUOptions Then
                            sfOuOptions = DirectCast(id, SearchFilter.SearchFilterOUOptions)
                        End If
                    Next

                End If
                Dim documentTypeList As New GartaNiaObjectList(Of Fundamentals.Model.DocumentType)()

                ' Ids that load no document type are skipped, and the document-type filter is
                ' changed only if at least one type loaded. A new filter is placed after the
                ' existing ones: with three filters present it gets position 4.
                If docTypeIds IsNot Nothing Then
                    For Each dtId As Integer In docTypeIds
                        Dim dt As Fundamentals.Model.DocumentType = Fundamentals.Model.DocumentType.LoadById(My.MyApplication.Provider, dtId)
                        If dt IsNot Nothing Then
                            documentTypeList.Add(dt)
                        End If
                    Next

                    If documentTypeList.Count > 0 Then
                        If sfDocumentType Is Nothing Then
                            sfDocumentType = SearchFilter.SearchFilterDocumentType.Create(My.MyApplication.Provider)
                            sfDocumentType.DocumentTypeList = documentTypeList
                            sfDocumentType.FilterPosition = searchPreference.SearchFilters.Count + 1
                            searchPreference.SearchFilters.Add(sfDocumentType, True)
                        Else
                            sfDocumentType.DocumentTypeList = documentTypeList
                        End If
                    End If
                End If

                ' An OU-options filter is added when none exists yet, in both layouts.
                If sfOuOptions Is Nothing Then
                    sfOuOptions = SearchFilter.SearchFilterOUOptions.Create(My.MyApplication.Provider)
                    sfOuOptions.FilterPosition = searchPreference.SearchFilters.Count + 1
                    searchPreference.SearchFilters.Add(sfOuOptions, True)
                End If

                ' Field/value layout: every field returned for the name gets the shortcut value in
                ' the meta-form filter, which is created at the next free position if missing.
                If Not setSearchFilterId Then


                    If sfMetaForms Is Nothing Then
                        sfMetaForms = SearchFilter.SearchFilterMetaForms.Create(My.MyApplication.Provider)
                        sfMetaForms.FilterPosition = searchPreference.SearchFilters.Count + 1
                        searchPreference.SearchFilters.Add(sfMetaForms, True)
                    End If

                    Dim fieldToAdd As GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field) = Fundamentals.Model.MetaForms.Field.LoadByNameList(My.MyApplication.Provider, fieldName, Nothing)

                    If fieldToAdd IsNot Nothing AndAlso fieldToAdd.Count > 0 Then


                        If sfMetaForms.FieldDictionary Is Nothing Then
                            sfMetaForms.FieldDictionary = New Fundamentals.Model.GartaNiaDictionary(Of Fundamentals.Model.MetaForms.Field, Object)()
                        End If

                        For Each f As Fundamentals.Model.MetaForms.Field In fieldToAdd
                            Dim dicContainsField As Boolean = False
                            ' Keys are compared by FieldId, so a freshly loaded field that matches
                            ' an existing key updates that key's value instead of adding a second
                            ' entry for the same field.
                            For Each fie As Fundamentals.Model.MetaForms.Field In sfMetaForms.FieldDictionary.Keys
                                If fie.FieldId = f.FieldId Then
                                    dicContainsField = True
                                    sfMetaForms.FieldDictionary(fie) = fieldValue
                                    Exit For
                                End If

                            Next

                            If Not dicContainsField Then
                                sfMetaForms.FieldDictionary.Add(f, fieldValue)
                            End If

                        Next


                    End If

                Else

                    ' Filter layout: the keys are walked from the end so that removing an entry
                    ' does not shift indices still to be visited. Removable meta-form and
                    ' free-text filters are dropped. A non-removable free-text filter is kept and
                    ' remembered so its text can be replaced.
                    For j As Integer = searchPreference.SearchFilters.Keys.Count - 1 To 0 Step -1

                        If TypeOf searchPreference.SearchFilters.Keys(j) Is SearchFilter.SearchFilterMetaForms Then
                            If searchPreference.SearchFilters.Keys(j).Removable Then
                                searchPreference.SearchFilters.Remove(searchPreference.SearchFilters.Keys(j))
                            End If
                        ElseIf TypeOf searchPreference.SearchFilters.Keys(j) Is SearchFilter.SearchFilterTextFreeText Then
                            If searchPreference.SearchFilters.Keys(j).Removable Then
                                searchPreference.SearchFilters.Remove(searchPreference.SearchFilters.Keys(j))
                            Else
                                sfTextFreeText = DirectCast(searchPreference.SearchFilters.Keys(j), SearchFilter.SearchFilterTextFreeText)
                            End If

                        End If
                    Next

                    ' The field names of the surviving filters are taken before the merge. They
                    ' decide whether an incoming meta-form item updates an existing filter or is
                    ' appended as a new one.
                    Dim newSfList As List(Of String) = SearchFilter.SearchFilter.GetFilterFields(searchPreference.SearchFilters)
                    Dim newSf As SearchFilter.SearchFilter = SearchFilter.SearchFilter.FromXml(Common.MyApplication.Provider, XmlDocumentFromShortcut.DocumentElement)

                    If newSf IsNot Nothing Then

                        ' Appended items are numbered after the last used position: if that is 5,
                        ' the first appended item gets 6 and the next gets 7.
                        Dim count As Integer = SearchFilter.SearchFilter.GetLastFilterPosition(searchPreference.SearchFilters)


                        For Each s In newSf.SearchFilterItems

                            If TypeOf s Is SearchFilter.SearchFilterMetaForms Then

                                Dim fieldName1 As String = DirectCast(s, SearchFilter.SearchFilterMetaForms).FieldName

                                If Not newSfList.Contains(fieldName1) Then
                                    count = count + 1
                                    s.FilterPosition = count
                                    searchPreference.SearchFilters.Add(s, True)
                                Else
                                    Dim sf As SearchFilter.SearchFilterMetaForms = SearchFilter.SearchFilter.GetFilterMetaForms(searchPreference.SearchFilters, fieldName1)
                                    If sf IsNot Nothing Then
                                        sf.FieldDictionary = DirectCast(s, SearchFilter.SearchFilterMetaForms).FieldDictionary
                                    End If
                                End If

                            ElseIf TypeOf s Is SearchFilter.SearchFilterTextFreeText Then

                                ' A kept free-text filter only receives the new text; otherwise
                                ' the incoming item is appended. Each free-text item also
                                ' overwrites the preference's SearchText, so the last one in the
                                ' XML wins.
                                If sfTextFreeText IsNot Nothing Then
                                    sfTextFreeText.Text = DirectCast(s, SearchFilter.SearchFilterTextFreeText).Text
                                Else
                                    count = count + 1
                                    s.FilterPosition = count
                                    searchPreference.SearchFilters.Add(s, True)
                                End If
                                searchPreference.SearchText = DirectCast(s, SearchFilter.SearchFilterTextFreeText).Text

                            End If
                        Next

                    End If


                End If
                ' The merged preference is persisted and the preference cache is emptied before
                ' the filter control is initialised from it.
                searchPreference.Save()

                PreferencesCache.ClearCache(UserPreferencesEnum.All)
                Dim criteria As SearchCriteria = SearchCriteria.Create(My.MyApplication.Provider)

                criteria.SearchCriteriaId = -2
                criteria.SearchCriteriaType = SearchCriteriaType.DocumentType
                criteria.SearchPreference = searchPreference

                ' Order matters here: the criteria type is set, the filter control is reset, the
                ' criteria template is loaded into it, and only then is the search button clicked
                ' in code.
                SearchFilterFlowControl.SearchCriteriaType(True) = criteria.SearchCriteriaType

                SearchFilterFlowControl.FilterControl_Initialize("", Nothing)

                SearchFilterFlowControl.InitializeSearchControlWithSearchTemplate(criteria, Nothing)

                SearchButtonItem.Checked = True
                SearchButtonItem.RaiseClick()

                ' After the click the results are shown in the view chosen above. The list path
                ' also makes the form visible and forces a grid refresh over all favourites.
                If DetailedSearchView Then

                    ShowDetailedSearchResults(False)

                Else
                    Dim moreResultsPresent As Boolean
                    ShowListSearchResults(False, moreResultsPresent, ListSearchResults, True, "", True)
                    Visible = True
                    _ListSearchResults.RefreshGrid(True, False, FavouritesListFilter.All, False)
                End If

                BringToFront()
                ActiveForm = Me

            Catch ex As Exception

                ' Any failure while reading the shortcut or building the search shows one generic
                ' message; the Finally block leaves the form visible either way.
                MsgBox(Label.GetLabel("@General_ShortcutCorruptedOrElse"), MsgBoxStyle.OkOnly, Nothing, Nothing)
            Finally
                Visible = True
            End Try


        End Sub

        ''' <summary>
        ''' Opens the properties of the first result. In the detailed view it goes through
        ''' SearchResults; in the list view it selects row 0, focuses the grid and runs the
        ''' properties button action. Errors only produce a message.
        ''' </summary>
        Public Sub ShowPropertiesWindowForOneItem()

            Try
                If DetailedSearchView Then
                    SearchResults.ShowFirstItemDetailes()
                    SearchResults.ShowFirstItemPropertiesDialog()

                Else

                    _ListSearchResults.SetSelectedRowIndex(0)
                    _ListSearchResults.FocusGrid()
                    My.Application.GartaNiaExplorer.PropertiesButtonPerformAction(False)
                End If

            Catch ex As Exception

                MessageBox.Show(Label.GetLabel("@ShowErrorPropertyWindow"))

            End Try

        End Sub



        ''' <summary>
        ''' Returns the number of items found. In search-tab mode the Search tab is checked and the
        ''' view follows DetailedSearchView; the detailed path ignores searchFor and
        ''' useProgressDialog and leaves moreResultsPresent as passed. Outside tab mode the list
        ''' path always runs with the given text and progress flag.
        ''' </summary>
        Public Function ExecuteSearch(ByRef moreResultsPresent As Boolean, Optional ByVal isQuickSearch As Boolean = False, Optional ByVal isSearchtabMode As Boolean = True, Optional ByVal searchFor As String = "", Optional ByVal useProgressDialog As Boolean = True) As Integer

            Dim result As Integer

            If isSearchtabMode Then
                SearchTabItem.Checked = True
                If DetailedSearchView Then
                    result = ShowDetailedSearchResults(isQuickSearch)
                Else
                    result = ShowListSearchResults(isQuickSearch, moreResultsPresent, ListSearchResults, True, "", True)
                End If
            Else
                result = ShowListSearchResults(isQuickSearch, moreResultsPresent, ListSearchResults, isSearchtabMode, searchFor, useProgressDialog)
            End If


            If SearchFilterFlowControl IsNot Nothing Then
                Dim behaviour As GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew = GetSearchResultBehaviourForOneItem()

                ' A result of 1 opens the properties window only when the search includes files
                ' and the one-item behaviour setting is ShowProperties.
                If result = 1 AndAlso
                    SearchFilterFlowControl.SearchInFiles AndAlso
                    behaviour = GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew.ShowProperties Then

                    ShowPropertiesWindowForOneItem()

                End If
            End If

            BringToFront()
            ActiveForm = Me

            Return result

        End Function

        ''' <summary>
        ''' Called when a detailed search finds nothing, before the no-items message is shown.
        ''' </summary>
        Private Sub AfterSearchFailed()
            ShowSearchFilter(False)

        End Sub

        ''' <summary>
        ''' Copies the sorting, the result-count limit and, for the detailed view, the page size
        ''' from the ribbon combos into the filter control. It then builds the preference, validates
        ''' it and runs the search in the SearchResults control. Returns TotalFound, or 0 when the
        ''' free text or title is not a valid expression.
        ''' </summary>
        Private Function ShowDetailedSearchResults(ByVal isQuickSearch As Boolean) As Integer

            ' The timer is started only if it is not already running, so a count started by a
            ' caller keeps its start time.
            If Not TimeCounter.IsRunning Then
                TimeCounter.StartCount()
            End If

            SearchFilterFlowControl.Sorting = SelectSortingBySelectedIndex(SortComboBox.SelectedIndex)
            SearchFilterFlowControl.NumberOfSearchResults = SelectSearchRusultNumberByIndex(SearchResultNumberComboBox.SelectedIndex)

            If DetailedSearchView Then
                ' The page size is parsed from the selected combo item's text, so that item must
                ' be numeric text.
                SearchFilterFlowControl.ItemsPerPage = CInt(ItemsComboBox.SelectedItem.ToString())
            End If

            Dim searchFilter As Fundamentals.Model.SearchFilter.SearchFilter
            Dim searchPref As SearchUserPreferences = SearchFilterFlowControl.FillSearchPreferences(searchFilter, isQuickSearch, True)

            ' An invalid free text or title hides any earlier results and stops before searching,
            ' returning 0.
            If Not Fundamentals.Model.Search.IsValidExpression(searchPref.SearchText, "") OrElse Not Fundamentals.Model.Search.IsValidExpression(searchPref.SearchTitle, "") Then
                If SearchResults IsNot Nothing Then
                    SearchResults.Hide()
                End If
                MsgBox(Label.GetLabel("@General_ParameterFreeTextInvalid"), MsgBoxStyle.OkOnly, Nothing, Nothing)
                Return 0
            End If

            searchPref.ExplorerViewId = ExplorerViewTypeEnum.All

            ' Marks the list results as not current, since this search fills the detailed view.
            _IsListSearchProcessed = False

            ' The SearchResults control is created once, from the first preference, and reused
            ' afterwards.
            If SearchResults Is Nothing Then
                SearchResults = New SearchResults(searchPref)
                SearchResults.Dock = DockStyle.Fill
            End If


            ' An existing results control already in the document area is reused. Otherwise the
            ' cached control is added, so only one results view is placed there.
            Dim oldSearchResults As Control = FindOnDocumentArea(Function(control) TypeOf control Is SearchResults, "SearchResults")


            Dim total As Integer = 0

            Dim activeSearchResults As SearchResults

            If oldSearchResults IsNot Nothing Then

                activeSearchResults = CType(oldSearchResults, SearchResults)

            Else
                activeSearchResults = SearchResults
                AddSearchToDocumentArea(SearchResults)
            End If

            ' Non-empty title and text phrases are logged to their recently used lists before the
            ' search runs.
            If Not String.IsNullOrEmpty(SearchFilterFlowControl.SearchTitle) Then
                MostRecentlyUsedBaseItem.LogUsage(Common.MyApplication.Provider, MostRecentlyUsedId.SearchPhraseTitle, SearchFilterFlowControl.SearchTitle)
            End If

            If Not String.IsNullOrEmpty(SearchFilterFlowControl.SearchText) Then
                MostRecentlyUsedBaseItem.LogUsage(Common.MyApplication.Provider, MostRecentlyUsedId.SearchPhrase, SearchFilterFlowControl.SearchText)
            End If

            With activeSearchResults

                .SearchPreferences = searchPref
                .SearchFilter = searchFilter
                .Dock = DockStyle.Fill

                SearchResults.Clear()
                ExistListSearchResult = False
                total = SearchResults.ExecSearch(1, 0, isQuickSearch)

                ' No hits: the results view is hidden and the user is told to refine the search.
                ' One hit in a quick search leaves the document area as it is, which lets
                ' ExecuteSearch open the properties window instead. Any other count shows the
                ' results view.
                If total = 0 Then

                    HideExplorerInDocumentArea(activeSearchResults)


                    AfterSearchFailed()


                    MsgBox(Label.GetLabel("@Search_FoundNoItems") & " " & Label.GetLabel("@General_RefineSearch"), MsgBoxStyle.Information, Label.GetLabel("@General_GartaNia"), Nothing)

                ElseIf total = 1 AndAlso isQuickSearch Then

                    'Do nothing

                Else


                    HideExplorerInDocumentArea(activeSearchResults)
                    .Show()

                End If

                ' The summary shows the found total and whether more results exist than were
                ' returned.
                SetSearchSummary(.TotalFound, .Search.MoreResultsPresent, True)

            End With

            PrintSearchResultsButtonItem.Enabled = False


            Return SearchResults.TotalFound
        End Function

        ''' <summary>
        ''' Reruns the list search in search-tab mode with the progress dialog and brings the form
        ''' forward. Unlike the detailed path, it restarts the timer unconditionally, and the result
        ''' count is discarded.
        ''' </summary>
        Public Sub UpdateListSearch()
            TimeCounter.StartCount()
            Dim moreResultsPresent As Boolean

            ShowListSearchResults(False, moreResultsPresent, _ListSearchResults, True, "", True)
            Visible = True
            BringToFront()
            ActiveForm = Me
        End Sub


    End Class

End Namespace
