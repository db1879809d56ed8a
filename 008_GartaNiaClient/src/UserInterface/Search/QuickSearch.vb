' Lets the user choose what to search (files, documents or address-book contacts) and how (number,
' identity, or free text, title or name), then runs that search and hands the results to the main
' explorer window. A click on the search button or Enter in the text box goes through
' PerformSearch, which picks one PerformSearchBy method from the checked buttons and the search
' behaviour setting; those methods call the file, document and contact search routines or the
' explorer's own quick-search helpers. The form and the explorer share state: the explorer's
' SearchResultHierarhyItems list is cleared before each search and read after it, and the parent
' file control, when present, receives results in place of the search tab. The search methods set
' LocalDialogResult and ReturnResultType, and FormClosed copies LocalDialogResult into
' DialogResult. The chosen target and parameter are saved after each search and restored in the
' constructor.
Imports GartaNia.Client.Common
Imports GartaNia.Fundamentals.Model.FolderView
Imports GartaNia.Client.UserInterface.ExplorerControls
Imports GartaNia.Client.UI.Part
Imports GartaNia.Client.UI.Part.OUArea
Imports GartaNia.Fundamentals.Model.Preferences
Imports GartaNia.Client.Lib
Imports GartaNia.Fundamentals.Enums.Search
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Client.UserInterface.FilterControl.SearchFilterControl
Imports GartaNia.Fundamentals.Model.SearchFilter
Imports GartaNia.Fundamentals.Model.Preferences.ApplicationUserPreferences
Imports GartaNia.Fundamentals.Enums.Dialogs
Imports GartaNia.Fundamentals.Model.Constants
Imports GartaNia.Client.UserInterface.FilterControl
Imports FileType = GartaNia.Fundamentals.Model.Definitions.File.Type
Imports GartaNia.Fundamentals.Model.HierachyItems
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization

Namespace UserInterface.Search
Public Class QuickSearch
    Inherits GartaNia.Client.UserInterface.BaseClasses.GartaNiaBaseForm

#Region "Proprieties"

    ''' <summary>
    ''' Kind of item the last search looked for. The search paths set it so the code that opened the
    ''' dialog can tell what was searched once it closes.
    ''' </summary>
    Public Enum ResultType
        Document
        File
        Contact
        OU
    End Enum

    ''' <summary>
    ''' Until a search path assigns it, this holds the first enum member, Document, because that is
    ''' the default of the underlying integer.
    ''' </summary>
    Public Property ReturnResultType As ResultType
    ''' <summary>
    ''' Starts as Cancel, so closing the form with Escape or the window button reports Cancel. Only
    ''' the search methods change it to OK, and the FormClosed handler copies it into the form's
    ''' DialogResult.
    ''' </summary>
    Private Property LocalDialogResult As DialogResult = DialogResult.Cancel

    Private _IsProjectSelected As Boolean = True
    ''' <summary>
    ''' Paired with IsAbSearchSelected: setting either one to True sets the other to False. The
    ''' setters do not loop, because assigning False skips the If in the other setter. Both backing
    ''' fields start True until one of them is set.
    ''' </summary>
    Private Property IsProjectSelected As Boolean
        Get
            Return _IsProjectSelected
        End Get
        Set(ByVal value As Boolean)
            _IsProjectSelected = value
            If value Then
                IsAbSearchSelected = False
            End If
        End Set
    End Property

    Private _IsAbSearchSelected As Boolean = True
    Private Property IsAbSearchSelected As Boolean
        Get
            Return _IsAbSearchSelected
        End Get
        Set(ByVal value As Boolean)
            _IsAbSearchSelected = value
            If value Then
                IsProjectSelected = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Optional host control set by the code that opens the form. When it is set, file and document
    ''' results go to its RunQuickSearchFor rather than to the search tab, and the click handler
    ''' raises its CallFromCTRLFSearch flag while the search runs.
    ''' </summary>
    Public ParentFileControl As ParentFileControl

#End Region

#Region "Constructor"

    ''' <summary>
    ''' InitializeComponent has to run first because every later step touches controls.
    ''' ApplyUserPreferences checks buttons, which raises CheckedChanged, so the parameter labels
    ''' and the free-text label are refreshed as the saved choice is restored.
    ''' </summary>
    Public Sub New()
        Me.InitializeComponent()

        ' The address-book target is only hidden here. ApplyUserPreferences repeats the permission
        ' check so that a saved address-book choice is not restored for a user without the
        ' permission.
        If Not CommonFunctions.GeneralPermission.HasPermission(Enums.[Function].AdvancedAddressBook) Then
            Me.AddressBookSearchButton.Visible = False
        End If
        Me.SetLabels()
        Me.ApplyUserPreferences()

        ' Focus goes to the text box so the user can start typing as soon as the form opens.
        Me.ActiveControl = Me.SearchTextBox
    End Sub

#End Region

#Region "Methods"

    Private Sub QuickSearch_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Every way of closing passes through here, so the result the caller sees is whatever the
        ' last search stored in LocalDialogResult.
        Me.DialogResult = Me.LocalDialogResult
    End Sub

    Private Sub QuickSearch_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Me.RaisePaintEvent(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Reads the searchBehaviour setting on every call, so a changed setting takes effect without
    ''' reopening the form. PerformSearch treats FreeTextSearch as free text and any other value as
    ''' a title or name search.
    ''' </summary>
    Public Function GetQuickSearchNamingBehavior() As SettingDropDownItemNew
        Return Fundamentals.Model.Settings.GetValue(Fundamentals.Model.Setting.SettingEnum.searchBehaviour)
    End Function

    ''' <summary>
    ''' The free-text label set here is provisional; SetFreeTextName replaces it to match the search
    ''' behaviour setting and the target that is checked.
    ''' </summary>
    Private Sub SetLabels()
        Me.Text = Label.GetLabel("@Search_QuickSearch")
        Me.SearchForLabel.Text = Label.GetLabel("@general_searchfor") & ":"
        Me.FileSearchButton.Text = Label.GetLabel("@general_file")
        Me.DocumentSearchButton.Text = Label.GetLabel("@general_document")
        Me.AddressBookSearchButton.Text = Label.GetLabel("@addressbook")
        Me.FreeTextRadioButton.Text = Label.GetLabel("@search_text")
        Me.SetFreeTextName()
    End Sub

    ''' <summary>
    ''' With FreeTextSearch the third option reads as text. With CustomNaming it reads as title for
    ''' files and documents and as name for the address book. For any other setting value the
    ''' current text is left as it is. SearchButtons_CheckedChanged calls this whenever the target
    ''' changes.
    ''' </summary>
    Public Sub SetFreeTextName()
        Dim searchBehavior As SettingDropDownItemNew = Me.GetQuickSearchNamingBehavior()
        If searchBehavior = SettingDropDownItemNew.FreeTextSearch Then
            Me.FreeTextRadioButton.Text = Label.GetLabel("@search_text")
        End If
        If searchBehavior = SettingDropDownItemNew.CustomNaming Then
            Me.FreeTextRadioButton.Text = Label.GetLabel("@general_title")
            If Me.AddressBookSearchButton.Checked Then
                Me.FreeTextRadioButton.Text = Label.GetLabel("@general_name")
            End If
        End If
    End Sub

    Private Sub ShowErrorMessage(ByVal prompt As String, ByVal title As String)
        ' Processes pending window messages before the modal message box blocks the UI thread, so
        ' the screen is up to date behind the box.
        System.Windows.Forms.Application.DoEvents()
        MsgBox(prompt, MsgBoxStyle.Information, title)
    End Sub

    ''' <summary>
    ''' Shows a multi-item file result in the explorer's search tab. It opens the tab, rebuilds the
    ''' tab's filters around searchFor from the last used preference, loads the explorer view by id
    ''' and displays the items already found. No new search is run here. The layout suspended at the
    ''' start is resumed in Finally on every exit, including the early Exit Sub.
    ''' </summary>
    Private Sub SearchByTitleIntern(ByVal searchFor As String,
                                    ByVal InitialExplorerViewId As Integer,
                                    ByVal searchQuery As Fundamentals.Model.Search,
                                    ByVal hierarhyItems As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.HierachyItems.HierarchyItem))


        Try
            My.Application.GartaNiaExplorer.SuspendSearchPanelLayout()

            ' The start menu is collapsed before the search tab is opened by simulating a click on
            ' its ribbon button.
            If My.Application.GartaNiaExplorer.StartButton.Expanded Then
                My.Application.GartaNiaExplorer.StartButton.Expanded = False
            End If
            My.Application.GartaNiaExplorer.SearchButtonItem.RaiseClick()

            ' The filter control exists only once the search tab has been built. Exclamation style
            ' gives a box with a single OK button, so the form closes after the warning and
            ' nothing is shown.
            If My.Application.GartaNiaExplorer.SearchFilterFlowControl Is Nothing Then
                If MsgBox(Label.GetLabel("@General_ActivateSearchTab"), MsgBoxStyle.Exclamation, "GartaNia") = MsgBoxResult.Ok Then
                    Me.Close()
                    Exit Sub
                End If
            Else
                ' The dialog closes before the explorer is rearranged, so it does not stay on top
                ' of the results.
                Me.Close()

                My.Application.GartaNiaExplorer.SearchFilterFlowControl.SelectFileTabItem()
                My.Application.GartaNiaExplorer.SearchFilterFlowControl.ClearFilters()

                Dim quickSearchCriteria As SearchCriteria
                quickSearchCriteria = SearchCriteria.Create(My.MyApplication.Provider)

                quickSearchCriteria.SearchPreference = My.Application.GartaNiaExplorer.SearchFilterFlowControl.LastSearchPreference

                ' When there is no last preference or it has no filters, the criteria go to the
                ' search control with only the blank values from SearchCriteria.Create.
                If quickSearchCriteria.SearchPreference IsNot Nothing AndAlso quickSearchCriteria.SearchPreference.SearchFilters IsNot Nothing Then
                    Dim freeTextSearchFilterFound As Boolean = False

                    ' Keeps the set of filters from the last search but empties it. The free-text
                    ' filter takes the new term, the OU options filter is left exactly as it was,
                    ' and every other filter is cleared. Example: {FreeText, OUOptions, DateRange}
                    ' with "smith" becomes FreeText = "smith", OUOptions unchanged, DateRange
                    ' cleared.
                    For Each searchFilterItem In quickSearchCriteria.SearchPreference.SearchFilters.Keys
                        If TypeOf searchFilterItem Is SearchFilterTextFreeText Then
                            freeTextSearchFilterFound = True
                            CType(searchFilterItem, SearchFilterTextFreeText).Text = searchFor
                        ElseIf TypeOf searchFilterItem Is SearchFilterOUOptions Then
                            Continue For

                        Else
                            searchFilterItem.Clear()
                        End If
                    Next
                    ' If no free-text filter existed, a removable one is appended at the end. Its
                    ' position is the current filter count, so with three filters it gets position
                    ' 3.
                    If Not freeTextSearchFilterFound Then
                        Dim freeTextFilter As SearchFilterTextFreeText
                        freeTextFilter = SearchFilterTextFreeText.Create(My.MyApplication.Provider)
                        freeTextFilter.Text = searchFor
                        freeTextFilter.Removable = True
                        freeTextFilter.FilterPosition = quickSearchCriteria.SearchPreference.SearchFilters.Count
                        quickSearchCriteria.SearchPreference.SearchFilters.Add(freeTextFilter, True)
                    End If
                    ' The term is carried only in SearchText, with title and description blanked.
                    ' The scope is files only: no documents, no folders, and no phonetic matching.
                    ' The search starts at node 0 of type Organization.
                    quickSearchCriteria.SearchCriteriaId = -1
                    quickSearchCriteria.SearchPreference.StartInNodeId = 0
                    quickSearchCriteria.SearchPreference.StartInNodeType = CommonEnums.NodeType.Organization
                    quickSearchCriteria.SearchPreference.SearchText = searchFor
                    quickSearchCriteria.SearchPreference.SearchTitle = ""
                    quickSearchCriteria.SearchPreference.SearchDescription = ""
                    quickSearchCriteria.SearchPreference.SearchFiles = True
                    quickSearchCriteria.SearchPreference.SearchDocuments = False
                    quickSearchCriteria.SearchPreference.SearchFileFolders = False
                    quickSearchCriteria.SearchPreference.SearchOuFolders = False
                    quickSearchCriteria.SearchPreference.Phonetic = False
                    quickSearchCriteria.SearchCriteriaType = CommonEnums.SearchCriteriaType.FileSearch
                    quickSearchCriteria.SearchPreference.SearchCriteriaType = CommonEnums.SearchCriteriaType.FileSearch
                End If

                My.Application.GartaNiaExplorer.SearchFilterFlowControl.InitializeSearchControlWithSearchTemplate(quickSearchCriteria, Nothing)

                Dim explorerView As Fundamentals.Model.Explorers.ExplorerView
                ' The view id comes from the caller, which picked it from the user's last selected
                ' explorer view or from the first stored search preference.
                explorerView = Fundamentals.Model.Explorers.ExplorerView.LoadById(MyApplication.Provider, InitialExplorerViewId, True)
                My.Application.GartaNiaExplorer.SearchButtonItem.Checked = True

                ' Passes the items already found and the query's MoreResultsPresent flag, so the
                ' list shows this result set without searching again.
                My.Application.GartaNiaExplorer.ShowFoundHierarhyItemsInListSearchExplorer(hierarhyItems, searchQuery.MoreResultsPresent, explorerView, True)
            End If

        Finally
            My.Application.GartaNiaExplorer.ResumeSearchPanelLayout()
        End Try
    End Sub

    ''' <summary>
    ''' Select Case True takes the first checked button in each group. If no button in a group is
    ''' checked, that stored preference keeps its old value.
    ''' </summary>
    Private Sub SavePreferences()
        Select Case True
            Case Me.FileSearchButton.Checked
                MyApplication.ApplicationUserPreferences.QuickSearchSelectedItem = QuickSearchItem.FileSearch
            Case Me.DocumentSearchButton.Checked
                MyApplication.ApplicationUserPreferences.QuickSearchSelectedItem = QuickSearchItem.DocumentSearch
            Case Me.AddressBookSearchButton.Checked
                MyApplication.ApplicationUserPreferences.QuickSearchSelectedItem = QuickSearchItem.AddressbookSearch
        End Select

        Select Case True
            Case Me.NumberRadioButton.Checked
                MyApplication.ApplicationUserPreferences.QuickSearchSelectedParameter = QuickSearchItemParameter.NumberSearch
            Case Me.IdentityRadioButton.Checked
                MyApplication.ApplicationUserPreferences.QuickSearchSelectedParameter = QuickSearchItemParameter.IdentitySearch
            Case Me.FreeTextRadioButton.Checked
                MyApplication.ApplicationUserPreferences.QuickSearchSelectedParameter = QuickSearchItemParameter.FreeTextSearch
        End Select

        ' A failed save is logged, and a failure while logging is swallowed, so saving preferences
        ' never turns a completed search into an error.
        Try
            MyApplication.ApplicationUserPreferences.Save()
        Catch ex As Exception
            Try
                Fundamentals.Model.Log.LogException.LogFromClient(MyApplication.Provider, ex.ToString(), True)
            Catch innerEx As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Restores the saved target first and then the saved parameter. Each checked button raises
    ''' CheckedChanged, which relabels the number and identity options for that target.
    ''' </summary>
    Private Sub ApplyUserPreferences()
        Select Case MyApplication.ApplicationUserPreferences.QuickSearchSelectedItem
            Case QuickSearchItem.FileSearch
                Me.FileSearchButton.Checked = True
            Case QuickSearchItem.DocumentSearch
                Me.DocumentSearchButton.Checked = True
            Case QuickSearchItem.AddressbookSearch
                If CommonFunctions.GeneralPermission.HasPermission(Enums.[Function].AdvancedAddressBook) Then
                    Me.AddressBookSearchButton.Checked = True
                End If
        End Select

        ' Fallback when the saved target is the address book but the user lacks the permission, so
        ' its button stayed unchecked. Example: the saved choice is AddressbookSearch without
        ' AdvancedAddressBook, so the form opens on File + Number and the saved parameter is
        ' ignored.
        If MyApplication.ApplicationUserPreferences.QuickSearchSelectedItem = QuickSearchItem.AddressbookSearch _
        AndAlso Not Me.AddressBookSearchButton.Checked Then

            Me.FileSearchButton.Checked = True
            Me.NumberRadioButton.Checked = True
        Else
            Select Case MyApplication.ApplicationUserPreferences.QuickSearchSelectedParameter
                Case QuickSearchItemParameter.NumberSearch
                    Me.NumberRadioButton.Checked = True
                Case QuickSearchItemParameter.IdentitySearch
                    Me.IdentityRadioButton.Checked = True
                Case QuickSearchItemParameter.FreeTextSearch
                    Me.FreeTextRadioButton.Checked = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Makes the three target buttons act as one exclusive group. It acts only when the sender is
    ''' the button that just became checked. The buttons it unchecks raise CheckedChanged themselves
    ''' but match no case, because they are no longer checked.
    ''' </summary>
    Private Sub DefineSearchParameterOptions(ByVal selectedSearchItemButton As Object)

        Select Case True
            Case selectedSearchItemButton Is Me.FileSearchButton AndAlso Me.FileSearchButton.Checked
                Me.DocumentSearchButton.Checked = False
                Me.AddressBookSearchButton.Checked = False
                ' Files and documents both offer number and identity search; only the number label
                ' differs.
                Me.NumberRadioButton.Text = Label.GetLabel("@file_number")
                Me.IdentityRadioButton.Text = Label.GetLabel("@general_identify")
                Me.IdentityRadioButton.Visible = True
            Case selectedSearchItemButton Is Me.DocumentSearchButton AndAlso Me.DocumentSearchButton.Checked
                Me.FileSearchButton.Checked = False
                Me.AddressBookSearchButton.Checked = False
                Me.NumberRadioButton.Text = Label.GetLabel("@document_number")
                Me.IdentityRadioButton.Text = Label.GetLabel("@general_identify")
                Me.IdentityRadioButton.Visible = True
            Case selectedSearchItemButton Is Me.AddressBookSearchButton AndAlso Me.AddressBookSearchButton.Checked
                Me.FileSearchButton.Checked = False
                Me.DocumentSearchButton.Checked = False
                ' The address book has no identity search. If identity was selected it moves to
                ' number, so a hidden option is not left selected.
                Me.IdentityRadioButton.Visible = False
                If Me.IdentityRadioButton.Checked Then
                    Me.NumberRadioButton.Checked = True
                End If
                Me.NumberRadioButton.Text = Label.GetLabel("@general_account")
        End Select
    End Sub

    ''' <summary>
    ''' Dispatches on the checked target and parameter. File or document with number or identity
    ''' goes to one path. File or document with free text goes to the free-text or title path,
    ''' depending on the setting. Address book with number goes to the account path, and address
    ''' book with free text goes to the free-text or name path. A combination that matches no case,
    ''' such as address book with identity, does nothing. The click handler calls this with
    ''' isSearchtabMode False.
    ''' </summary>
    Private Sub PerformSearch(Optional ByVal isSearchtabMode As Boolean = True)
        Dim searchBehavior = Me.GetQuickSearchNamingBehavior()
        Try
            Select Case True
                Case (Me.FileSearchButton.Checked OrElse Me.DocumentSearchButton.Checked) AndAlso
                    (Me.NumberRadioButton.Checked OrElse Me.IdentityRadioButton.Checked)

                    Me.PerformSearchByNumberOrIdentityForCaseAndDocument(isSearchtabMode)
                Case (Me.FileSearchButton.Checked OrElse Me.DocumentSearchButton.Checked) AndAlso
                    Me.FreeTextRadioButton.Checked
                    If searchBehavior = SettingDropDownItemNew.FreeTextSearch Then
                        Me.PerformSearchByFreeTextForCaseAndDocument(isSearchtabMode)
                    Else
                        Me.PerformSearchByTitleForCaseAndDocument(isSearchtabMode)
                    End If
                Case Me.AddressBookSearchButton.Checked AndAlso Me.NumberRadioButton.Checked
                    Me.PerformSearchByAccountForAddressBook()
                Case Me.AddressBookSearchButton.Checked AndAlso Me.FreeTextRadioButton.Checked

                    If searchBehavior = SettingDropDownItemNew.FreeTextSearch Then

                        Me.PerformSearchByFreeTextForAddressBook()
                    Else
                        Me.PerformSearchByNameForAddressBook()
                    End If
            End Select
        Catch ex As Exception
            ' Progress may have been started by the failed search, so it is stopped before any
            ' dialog appears.
            ContextMenuBuilder.EndProgress()
            Dim serverError = TryCast(ex, GartaNia.Fundamentals.Model.Providers.WebService.Provider.ExceptionOnServer)
            ' The message is lowercased before the match. A server message such as "Invalid Search
            ' Query near ..." therefore matches, and the user gets the message with the
            ' advanced-search help topic instead of the generic exception form.
            If serverError IsNot Nothing AndAlso serverError.ServerException IsNot Nothing AndAlso serverError.ServerException.Message.ToLower.Contains("invalid search query") Then
                MyApplication.MsgBox(serverError.ServerException.Message, MsgBoxStyle.MsgBoxHelp, Nothing, Nothing, "advancedsearch")
            Else
                Dim exceptionForm = New Client.Forms.ExceptionMessage(ex)
                exceptionForm.ShowDialog()
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Switches the explorer to the organisation tab only if that tab is not already checked. It
    ''' refreshes the tab, hides the current explorer in the document area and updates the window.
    ''' Callers use it before handing results to the parent control.
    ''' </summary>
    Public Sub ShowSearchResultsView()
        If My.Application.GartaNiaExplorer.OrganisationTab.Checked = False Then
            My.Application.GartaNiaExplorer.OrganisationTab.Checked = True
            My.Application.GartaNiaExplorer.OrganisationTab.Refresh()
            My.Application.GartaNiaExplorer.HideExplorerInDocumentArea(My.Application.GartaNiaExplorer.CurrentExplorer)
            My.Application.GartaNiaExplorer.Update()
        End If
    End Sub

    ''' <summary>
    ''' File search. With searchByName the term goes into SearchTitle and SearchText is blank;
    ''' without it the term goes into SearchText. The result count decides the outcome: one hit
    ''' locates the item, several are listed, and none offers a phonetic retry. Progress started
    ''' here is always stopped in Finally, even after the validation failure exits.
    ''' </summary>
    Private Sub SearchProjectByTitle(ByVal searchFor As String, Optional ByVal isSearchtabMode As Boolean = True, Optional ByVal searchByName As Boolean = False)
        Dim folderLocated As Boolean = False

        ContextMenuBuilder.StartProgress()
        ContextMenuBuilder.SetProgressText(Label.GetLabel("@Search_Searching"))

        Try
            Me.ReturnResultType = ResultType.File
            Dim dtSearchValidationResult As Fundamentals.Model.DtSearch.DtSearchQueryValidationRuleResult
            ' The term is checked against the query validation rule before any search. An invalid
            ' query shows the rule's message and leaves the form open.
            dtSearchValidationResult = Fundamentals.Model.DtSearch.DtSearchQueryValidationRule.Validate(MyApplication.Provider, searchFor)
            If Not dtSearchValidationResult.Validated Then
                MsgBox(dtSearchValidationResult.ErrorMessage)
                Exit Sub
            End If

            ' The explorer view id stays 0 unless at least one stored search preference exists.
            ' Then it takes LastSelectedExplorerViewId when that is 0 or more, and otherwise the
            ' first preference's view. Example: last id -1 and first preference view 7 gives 7.
            ' The cache is cleared first so the list is read fresh.
            Dim explorerViewIdTemp As Integer = 0
            Dim searchPreferences As GartaNiaObjectList(Of SearchUserPreferences)
            Functions.PreferencesCache.ClearCache(UserPreferencesEnum.SearchPreferences)
            searchPreferences = Functions.PreferencesCache.GetSearchPreferences

            If searchPreferences IsNot Nothing AndAlso searchPreferences.Count > 0 Then

                If MyApplication.ApplicationUserPreferences.LastSelectedExplorerViewId >= 0 Then
                    explorerViewIdTemp = MyApplication.ApplicationUserPreferences.LastSelectedExplorerViewId
                Else
                    explorerViewIdTemp = searchPreferences(0).ExplorerViewId
                End If
            End If

            Dim searchPreference As SearchUserPreferences
            searchPreference = SearchUserPreferences.Create(MyApplication.Provider)
            With searchPreference
                .UserId = MyApplication.Provider.UserId
                .SearchFiles = True
                .SearchText = If(searchByName, "", searchFor)
                .SearchTitle = If(searchByName, searchFor, "")
                .ExplorerViewId = explorerViewIdTemp
                ' Relevance sorting is requested only when a real view id above 0 was found.
                If explorerViewIdTemp > 0 Then
                    .Sorting = CommonEnums.SearchSorting.Relevance
                End If
                .DateFormat = My.Application.Culture.DateTimeFormat.ShortDatePattern
                .TimeFormat = My.Application.Culture.DateTimeFormat.LongTimePattern
                .SearchCriteriaType = CommonEnums.SearchCriteriaType.FileSearch
            End With

            Dim searchQuery As Fundamentals.Model.Search
            searchQuery = Fundamentals.Model.Search.Create(MyApplication.Provider, searchPreference, 0, 0)

            Dim oUDocument As HierarchyItem = New Fundamentals.Model.HierachyItems.Organization.Document(My.MyApplication.Provider)
            Dim hierarhyItems As New GartaNiaObjectList(Of HierarchyItem)

            ' A view id of 0 or less falls back to LastSelectedExplorerViewId, which can itself be
            ' negative.
            If searchQuery.SearchPreferences.ExplorerViewId <= 0 Then
                searchQuery.SearchPreferences.ExplorerViewId = MyApplication.ApplicationUserPreferences.LastSelectedExplorerViewId
            End If
            ' The search runs through a new organisation Document item. The application culture
            ' name goes with the query.
            hierarhyItems = oUDocument.PerformSearch(searchQuery, My.Application.Culture.Name)
            If Not hierarhyItems Is Nothing Then
                ' With a single hit the form closes first, and the explorer then locates that item
                ' or shows its properties.
                If hierarhyItems.Count = 1 Then
                    Me.Close()
                    My.Application.GartaNiaExplorer.LocateOrShowPropertyFileSearchResultItem(hierarhyItems(0).Id, Nothing)

                ElseIf hierarhyItems.Count > 1 Then

                    ' With a host control, results go to its RunQuickSearchFor after switching to
                    ' the organisation view. Without one, they are shown in the search tab. The
                    ' form closes in both cases.
                    If Not Me.ParentFileControl Is Nothing Then
                        If hierarhyItems.Count > 0 Then
                            Me.ShowSearchResultsView()
                        End If
                        Me.ParentFileControl.RunQuickSearchFor(searchFor, True, False, True, hierarhyItems, searchByName)
                    Else
                        SearchByTitleIntern(searchFor, explorerViewIdTemp, searchQuery, hierarhyItems)
                    End If


                    Me.Close()
                Else

                    ' With no hits, the user is offered a phonetic search. Answering No leaves the
                    ' form open so the term can be edited.
                    If MsgBox(Label.GetLabel("@Search_FoundNoItems_SearchPhonetic"), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then

                        folderLocated = False

                        ' In search tab mode the form is hidden and the search tab is opened on
                        ' its file tab before the retry, so the retried search shows there.
                        If isSearchtabMode Then
                            My.Application.GartaNiaExplorer.SuspendSearchPanelLayout()
                            Me.Hide()

                            My.Application.GartaNiaExplorer.SearchButtonItem.RaiseClick()

                            My.Application.GartaNiaExplorer.SearchFilterFlowControl.SelectFileTabItem()

                        End If

                        ' The phonetic flag is saved on the preference, which then becomes the
                        ' filter control's last preference, and the control is refilled from it.
                        ' The query is rebuilt from that same preference, so the panel and the
                        ' retried search agree.
                        searchPreference.Phonetic = True
                        searchPreference.Save()
                        My.Application.GartaNiaExplorer.SearchFilterFlowControl.LastSearchPreference = searchPreference
                        My.Application.GartaNiaExplorer.SearchFilterFlowControl.FilterControl_FillLastPreference(True)
                        searchQuery = Fundamentals.Model.Search.Create(MyApplication.Provider, searchPreference, 0, 0)
                        hierarhyItems = oUDocument.PerformSearch(searchQuery, My.Application.Culture.Name)

                        ' Result of the phonetic retry: one hit is located; several go to the
                        ' search tab in tab mode, and otherwise to the host control or the search
                        ' tab. With none, an empty list is shown and the user is told to refine
                        ' the search.
                        If hierarhyItems.Count = 1 Then
                            My.Application.GartaNiaExplorer.LocateOrShowPropertyFileSearchResultItem(hierarhyItems(0).Id, Nothing)
                        ElseIf hierarhyItems.Count > 1 Then
                            If isSearchtabMode Then
                                SearchByTitleIntern(searchFor, explorerViewIdTemp, searchQuery, hierarhyItems)
                            Else
                                If Not Me.ParentFileControl Is Nothing Then
                                    If hierarhyItems.Count > 0 Then
                                        Me.ShowSearchResultsView()
                                    End If
                                    Me.ParentFileControl.RunQuickSearchFor(searchFor, True, False, True, hierarhyItems, False)
                                Else
                                    SearchByTitleIntern(searchFor, explorerViewIdTemp, searchQuery, hierarhyItems)
                                End If

                            End If

                        Else
                            My.Application.GartaNiaExplorer.ShowFoundHierarhyItemsInListSearchExplorer(Nothing, searchQuery.MoreResultsPresent, Nothing, isSearchtabMode)
                            MsgBox(Label.GetLabel("@Search_FoundNoItems") & " " & Label.GetLabel("@General_RefineSearch"), MsgBoxStyle.Information, "Gartania")
                        End If

                        ' After an empty phonetic result, the favourite tabs holder is shown
                        ' again.
                        If hierarhyItems.Count = 0 Then
                            MyApplication.ExplorerManager.FavouriteTabsHolder.Visible = True
                        End If

                        Me.Close()
                    End If
                End If
            End If
        Catch ex As Exception


            ' Server errors whose message contains "invalid search query" get the help-topic box;
            ' other server errors that carry a ServerException get the exception form. Any other
            ' exception shows its message through GetLabelIfIsLabel. A server error with no
            ' ServerException shows nothing.
            If TypeOf ex Is Fundamentals.Model.Providers.WebService.Provider.ExceptionOnServer Then

                If CType(ex, Fundamentals.Model.Providers.WebService.Provider.ExceptionOnServer).ServerException IsNot Nothing Then
                    If CType(ex, Fundamentals.Model.Providers.WebService.Provider.ExceptionOnServer).ServerException.Message.ToLower.Contains("invalid search query") Then
                        MyApplication.MsgBox(CType(ex, Fundamentals.Model.Providers.WebService.Provider.ExceptionOnServer).ServerException.Message, MsgBoxStyle.MsgBoxHelp, Nothing, Nothing, "advancedsearch")
                    Else
                        Dim exceptionForm = New Client.Forms.ExceptionMessage(ex)
                        exceptionForm.ShowDialog()
                    End If
                End If
            Else
                MsgBox(Label.GetLabelIfIsLabel(ex.Message), MsgBoxStyle.Information, "GartaNia")
            End If

        Finally
            ContextMenuBuilder.EndProgress()

            If folderLocated Then
                My.Application.GartaNiaExplorer.ResumeSearchPanelLayout()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Document search. It returns True when the explorer's shared SearchResultHierarhyItems list
    ''' is not empty; the items themselves stay on the explorer. In search tab mode it also loads
    ''' the document tab with a filter template; otherwise it resets the filter control's criteria
    ''' to a fresh documents-only preference. The query that actually runs is built separately.
    ''' </summary>
    Private Function SearchDocumentByTitle(ByVal searchFor As String, Optional ByVal isSearchtabMode As Boolean = True, Optional ByVal searchByName As Boolean = False) As Boolean
        Try
            Me.ReturnResultType = ResultType.Document
            Dim dtSearchValidationResult As Fundamentals.Model.DtSearch.DtSearchQueryValidationRuleResult
            dtSearchValidationResult = Fundamentals.Model.DtSearch.DtSearchQueryValidationRule.Validate(MyApplication.Provider, searchFor)
            If Not dtSearchValidationResult.Validated Then
                MsgBox(dtSearchValidationResult.ErrorMessage)
                Return False
            End If

            Dim explorerViewIdTemp As Integer = 0
            Dim searchPreferences As GartaNiaObjectList(Of SearchUserPreferences)
            Functions.PreferencesCache.ClearCache(UserPreferencesEnum.SearchPreferences)
            searchPreferences = Functions.PreferencesCache.GetSearchPreferences
            If searchPreferences IsNot Nothing AndAlso searchPreferences.Count > 0 Then
                If MyApplication.ApplicationUserPreferences.LastSelectedExplorerViewId >= 0 Then
                    explorerViewIdTemp = MyApplication.ApplicationUserPreferences.LastSelectedExplorerViewId
                Else
                    explorerViewIdTemp = searchPreferences(0).ExplorerViewId
                End If
            End If

            ' The search tab is opened before layout is suspended, so the filter control exists
            ' for the checks below. The outer Finally resumes layout in this mode.
            If isSearchtabMode Then
                My.Application.GartaNiaExplorer.SearchButtonItem.RaiseClick()
                My.Application.GartaNiaExplorer.SuspendSearchPanelLayout()
            End If

            If (My.Application.GartaNiaExplorer.SearchFilterFlowControl Is Nothing) Then
                MsgBox(Label.GetLabel("@General_ActivateSearchTab"), MsgBoxStyle.Exclamation, "GartaNia")
                ' Exit Try skips to the outer Finally and then to the final Return.
                Exit Try
            End If
            If isSearchtabMode Then
                My.Application.GartaNiaExplorer.SearchFilterFlowControl.SelectDocumentTabItem()
                My.Application.GartaNiaExplorer.SearchFilterFlowControl.ClearFilters()
            End If

            Dim documentSearchCriteria As SearchCriteria
            documentSearchCriteria = SearchCriteria.Create(My.MyApplication.Provider)
            documentSearchCriteria.SearchPreference = My.Application.GartaNiaExplorer.SearchFilterFlowControl.LastSearchPreference

            If documentSearchCriteria.SearchPreference IsNot Nothing AndAlso documentSearchCriteria.SearchPreference.SearchFilters IsNot Nothing Then
                Dim freeTextSearchFilterFound As Boolean = False
                Dim ouOptionsFound As Boolean = False

                ' Same filter rewrite as for files, with one addition: a missing OU options filter
                ' is appended as well. Example: last filters {DateRange} become DateRange cleared,
                ' free text added at position 1, and OU options added at position 2.
                For Each searchFilterItem In documentSearchCriteria.SearchPreference.SearchFilters.Keys
                    If TypeOf searchFilterItem Is SearchFilterTextFreeText Then
                        freeTextSearchFilterFound = True
                        CType(searchFilterItem, SearchFilterTextFreeText).Text = searchFor
                    ElseIf TypeOf searchFilterItem Is SearchFilterOUOptions Then
                        ouOptionsFound = True
                        Continue For

                    Else
                        searchFilterItem.Clear()
                    End If
                Next
                If Not freeTextSearchFilterFound Then
                    Dim freeTextFilter As SearchFilterTextFreeText
                    freeTextFilter = SearchFilterTextFreeText.Create(My.MyApplication.Provider)
                    freeTextFilter.Text = searchFor
                    freeTextFilter.Removable = True
                    freeTextFilter.FilterPosition = documentSearchCriteria.SearchPreference.SearchFilters.Count
                    documentSearchCriteria.SearchPreference.SearchFilters.Add(freeTextFilter, True)
                End If
                If Not ouOptionsFound Then
                    Dim searchFilterOU As SearchFilterOUOptions = SearchFilterOUOptions.Create(MyApplication.Provider)
                    searchFilterOU.Removable = True
                    searchFilterOU.FilterPosition = documentSearchCriteria.SearchPreference.SearchFilters.Count
                    documentSearchCriteria.SearchPreference.SearchFilters.Add(searchFilterOU, True)
                End If
                documentSearchCriteria.SearchCriteriaId = -1
                documentSearchCriteria.SearchPreference.StartInNodeId = 0
                documentSearchCriteria.SearchPreference.StartInNodeType = CommonEnums.NodeType.Organization
                ' searchByName decides whether the term goes into the title field or the text
                ' field, as for file search. Drafts are included in document searches.
                documentSearchCriteria.SearchPreference.SearchText = If(searchByName, "", searchFor)
                documentSearchCriteria.SearchPreference.SearchTitle = If(searchByName, searchFor, "")
                documentSearchCriteria.SearchPreference.SearchDescription = ""
                documentSearchCriteria.SearchPreference.SearchFiles = False
                documentSearchCriteria.SearchPreference.SearchDocuments = True
                documentSearchCriteria.SearchPreference.SearchDrafts = True
                documentSearchCriteria.SearchPreference.SearchFileFolders = False
                documentSearchCriteria.SearchPreference.SearchOuFolders = False
                documentSearchCriteria.SearchPreference.Phonetic = False
                documentSearchCriteria.SearchPreference.ExplorerViewId = explorerViewIdTemp
                If explorerViewIdTemp > 0 Then
                    documentSearchCriteria.SearchPreference.Sorting = CommonEnums.SearchSorting.Relevance
                End If
                documentSearchCriteria.SearchPreference.DateFormat = My.Application.Culture.DateTimeFormat.ShortDatePattern
                documentSearchCriteria.SearchPreference.TimeFormat = My.Application.Culture.DateTimeFormat.LongTimePattern
                documentSearchCriteria.SearchCriteriaType = CommonEnums.SearchCriteriaType.DocumentSearch
                documentSearchCriteria.SearchPreference.SearchCriteriaType = CommonEnums.SearchCriteriaType.DocumentSearch
            End If

            If isSearchtabMode Then
                My.Application.GartaNiaExplorer.SearchFilterFlowControl.InitializeSearchControlWithSearchTemplate(documentSearchCriteria, Nothing)
                My.Application.GartaNiaExplorer.SearchButtonItem.Checked = True
                My.Application.GartaNiaExplorer.ResumeSearchPanelLayout()
            Else
                ' Outside search tab mode, the filter control gets a new document-only preference
                ' in place of the template.
                My.Application.GartaNiaExplorer.SearchFilterFlowControl.SearchCriteria.SearchPreference = SearchUserPreferences.Create(My.MyApplication.Provider)
                My.Application.GartaNiaExplorer.SearchFilterFlowControl.SearchCriteria.SearchPreference.SearchFiles = False
                My.Application.GartaNiaExplorer.SearchFilterFlowControl.SearchCriteria.SearchPreference.SearchDocuments = True
                My.Application.GartaNiaExplorer.SearchFilterFlowControl.SearchDrafts = True
                My.Application.GartaNiaExplorer.SearchFilterFlowControl.SearchCriteria.SearchPreference.SearchFileFolders = False
                My.Application.GartaNiaExplorer.SearchFilterFlowControl.SearchCriteria.SearchPreference.SearchOuFolders = False
            End If


            ' Built apart from the tab's criteria; this preference alone feeds the query below.
            Dim searchPreference As SearchUserPreferences
            searchPreference = SearchUserPreferences.Create(MyApplication.Provider)
            With searchPreference
                .UserId = MyApplication.Provider.UserId
                .SearchFiles = False
                .SearchDocuments = True
                .SearchText = If(searchByName, "", searchFor)
                .SearchTitle = If(searchByName, searchFor, "")
                .ExplorerViewId = explorerViewIdTemp
                If explorerViewIdTemp > 0 Then
                    .Sorting = CommonEnums.SearchSorting.Relevance
                End If
                .DateFormat = My.Application.Culture.DateTimeFormat.ShortDatePattern
                .TimeFormat = My.Application.Culture.DateTimeFormat.LongTimePattern
                .SearchCriteriaType = CommonEnums.SearchCriteriaType.FileSearch
            End With

            Dim searchQuery As Fundamentals.Model.Search
            searchQuery = Fundamentals.Model.Search.Create(MyApplication.Provider, searchPreference, 0, 0)
            Dim oUDocument As HierarchyItem
            oUDocument = New Fundamentals.Model.HierachyItems.Organization.Document(My.MyApplication.Provider)

            ' This progress indicator is stopped by the inner Finally once the search and its
            ' follow-up are done.
            ContextMenuBuilder.StartProgress()
            ContextMenuBuilder.SetProgressText(Label.GetLabel("@Search_Searching"))

            If searchQuery.SearchPreferences.ExplorerViewId <= 0 Then
                searchQuery.SearchPreferences.ExplorerViewId = MyApplication.ApplicationUserPreferences.LastSelectedExplorerViewId
            End If
            ' Results are stored on the explorer, where SearchButton_Click reads them later to
            ' decide whether to show the OU tree.
            My.Application.GartaNiaExplorer.SearchResultHierarhyItems = oUDocument.PerformSearch(searchQuery, My.Application.Culture.Name)
            Try
                ' Only outside search tab mode and with a host control: found items switch to the
                ' organisation view, and no items offers a phonetic retry. If the retry is
                ' declined, the host is told that the no-results message was already shown. In
                ' every branch the host then receives the current result list.
                If Not isSearchtabMode Then
                    If Not My.Application.GartaNiaExplorer.SearchResultHierarhyItems Is Nothing AndAlso
                    Not Me.ParentFileControl Is Nothing Then
                        If My.Application.GartaNiaExplorer.SearchResultHierarhyItems.Count > 0 Then
                            Me.ShowSearchResultsView()
                        ElseIf MsgBox(Label.GetLabel("@Search_FoundNoItems_SearchPhonetic"), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                            ' The phonetic flag is set on the query and on its preference, and the
                            ' preference is saved before the search runs again with the same query
                            ' object.
                            searchQuery.Phonetic = True
                            searchQuery.SearchPreferences.Phonetic = True
                            searchQuery.SearchPreferences.Save()
                            My.Application.GartaNiaExplorer.SearchResultHierarhyItems = oUDocument.PerformSearch(searchQuery, My.Application.Culture.Name)

                            If Not My.Application.GartaNiaExplorer.SearchResultHierarhyItems Is Nothing AndAlso My.Application.GartaNiaExplorer.SearchResultHierarhyItems.Count > 0 Then
                                Me.ShowSearchResultsView()
                            End If

                        Else
                            Me.ParentFileControl.NoResultsMessageAlreadyShown = True
                        End If

                        Me.ParentFileControl.RunQuickSearchFor(searchFor, True, True, False, My.Application.GartaNiaExplorer.SearchResultHierarhyItems, searchByName)
                    End If
                End If
            Finally
                ContextMenuBuilder.EndProgress()
            End Try
        Finally
            If isSearchtabMode Then
                My.Application.GartaNiaExplorer.ResumeSearchPanelLayout()
            End If
        End Try

        ' The outcome is judged from the list stored on the explorer, not from a local variable.
        Return My.Application.GartaNiaExplorer.SearchResultHierarhyItems.Count > 0
    End Function

    ''' <summary>
    ''' Loads a contact by exact account. With no contact found it returns False, and the no-results
    ''' message appears only when no general address-book search is already running. A permission
    ''' refusal for the contact's type shows a message and returns generalAbSearchIsPerformed.
    ''' Otherwise the explorer locates the contact. After an exception is shown, the method falls
    ''' through and returns True.
    ''' </summary>
    Private Function SearchContactsByAccount(ByVal searchFor As String, ByVal generalAbSearchIsPerformed As Boolean) As Boolean
        Me.ReturnResultType = ResultType.Contact

        If My.Application.GartaNiaExplorer Is Nothing Then
            Return False
        End If

        Try
            Dim contact As Fundamentals.Model.AddressBook.Contact
            contact = Fundamentals.Model.AddressBook.Contact.LoadByAccount(My.MyApplication.Provider, searchFor)
            If contact Is Nothing Then
                Label.GetLabel("@General_ContactWithAccountCouldNotBeFound", searchFor)
                If Not generalAbSearchIsPerformed Then
                    MsgBox(Label.GetLabel("@Search_FoundNoItems") & " " & Label.GetLabel("@General_RefineSearch"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Label.GetLabel("@Search_QuickSearchResult"))
                End If
                Return False
            End If

            If Fundamentals.Model.AddressBook.Contact.ArePermissionsAllowed() Then
                ' Permissions depend on the contact's type, so they are refreshed for that type
                ' before the LoadContact check.
                My.Application.GartaNiaExplorer.UpdateABPermission(contact.ContactTypeId)
                If Not My.Application.GartaNiaExplorer.ABPermission.HasPermission(Enums.[Function].LoadContact) Then
                    Dim prompt = Label.GetLabel("@General_NoPermissionsToViewContactX", contact.DisplayName)
                    ShowErrorMessage(prompt, Label.GetLabel("@Contact_ConflictWithContact"))
                    Return generalAbSearchIsPerformed
                End If
            End If

            My.Application.GartaNiaExplorer.AB_LocateContact(contact)

        Catch ex As Exception
            Dim exceptionForm As New Client.Forms.ExceptionMessage(ex, Client.Forms.ExceptionMessageDialogImage.Warning)
            exceptionForm.ShowDialog()
        End Try

        Return True

    End Function

    ''' <summary>
    ''' The form is hidden and pending messages are processed before the address-book search, so the
    ''' form is off screen while progress shows. Any error while hiding is ignored.
    ''' </summary>
    Private Sub SearchContactsByFreeText(ByVal searchFor As String)


        Me.ReturnResultType = ResultType.Contact

        Try
            Me.Visible = False
            System.Windows.Forms.Application.DoEvents()
        Catch
        End Try


        If Not My.Application.GartaNiaExplorer Is Nothing Then

            App.RunningProcess.ShowProgress(Label.GetLabel("@search_searching"), False, My.Application.GartaNiaExplorer)

            Try
                ' The explorer runs the search with this form as context. On True the form closes;
                ' on False it is shown again so the user can change the term. Progress is hidden
                ' in every case.
                If My.Application.GartaNiaExplorer.AB_ExecuteQuickSearch(searchFor, Me) Then
                    Me.Close()
                Else
                    Me.Visible = True
                End If
            Finally
                App.RunningProcess.HideProgress()
            End Try
        End If

    End Sub

#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' Handles all three target buttons. The parameter labels are set first, because
    ''' SetFreeTextName reads which target is checked.
    ''' </summary>
    Private Sub SearchButtons_CheckedChanged(sender As Object, e As EventArgs) Handles FileSearchButton.CheckedChanged, DocumentSearchButton.CheckedChanged, AddressBookSearchButton.CheckedChanged
        DefineSearchParameterOptions(sender)
        SetFreeTextName()
    End Sub

    ''' <summary>
    ''' Number or identity search for files and documents is delegated to the explorer's
    ''' ParseQuickSearchData. ReturnResultType is set before the empty-text check. If the text is
    ''' empty the method returns without setting OK; otherwise LocalDialogResult becomes OK whether
    ''' or not anything was found.
    ''' </summary>
    Private Sub PerformSearchByNumberOrIdentityForCaseAndDocument(Optional ByVal isSearchtabMode As Boolean = True)
        Dim isDocumentSearch As Boolean = Me.DocumentSearchButton.Checked
        Dim isFileSearch As Boolean = Me.FileSearchButton.Checked

        Dim isIdentity As Boolean = IdentityRadioButton.Checked

        ' Trimmed before use, so "  123 " searches for "123", and text made only of spaces counts
        ' as empty.
        Dim searchFor As String = Me.SearchTextBox.Text.Trim

        Select Case True
            Case isFileSearch : Me.ReturnResultType = ResultType.File
            Case isDocumentSearch : Me.ReturnResultType = ResultType.Document
        End Select

        If String.IsNullOrEmpty(Me.SearchTextBox.Text.Trim()) Then
            MsgBox(Label.GetLabel("@Search_EnterSearchText"), MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        If Not My.Application.GartaNiaExplorer.ParseQuickSearchData(isDocumentSearch, isFileSearch, isIdentity, searchFor, False, isSearchtabMode) Then

            ' On failure the explorer is brought to the front before the message, so the message
            ' appears over the explorer window.
            If (Not My.Application.GartaNiaExplorer Is Nothing) Then
                My.Application.GartaNiaExplorer.Activate()
                My.Application.GartaNiaExplorer.BringToFront()
            End If
            MsgBox(Label.GetLabel("@Search_FoundNoItems") & " " & Label.GetLabel("@General_RefineSearch"), MsgBoxStyle.Information, Label.GetLabel("@Search_QuickSearchResult"))
        Else
            Me.Close()
        End If

        Me.LocalDialogResult = System.Windows.Forms.DialogResult.OK

    End Sub

    ''' <summary>
    ''' Title search for files and documents: the term goes into the title field (searchByName
    ''' True). FixSearchForString may rewrite the term and reports this through changed; the text
    ''' box then shows the term that was really searched. File search closes the form itself, and
    ''' document search closes it here only when something was found.
    ''' </summary>
    Sub PerformSearchByTitleForCaseAndDocument(Optional ByVal isSearchtabMode As Boolean = True)
        Dim documentSearchChecked = Me.DocumentSearchButton.Checked
        Dim fileSearchChecked = Me.FileSearchButton.Checked
        Dim searchFor As String = Me.SearchTextBox.Text.Trim()

        If String.IsNullOrEmpty(searchFor) Then
            MsgBox(Label.GetLabel("@Search_EnterSearchText"), MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        Dim changed As Boolean
        Dim searchStringTemp As String = searchFor
        searchStringTemp = Gartania.StringHelperFunctions.String.FixSearchForString(searchStringTemp, changed)
        If changed Then
            Me.SearchTextBox.Text = searchStringTemp
        End If

        If fileSearchChecked Then

            Me.SearchProjectByTitle(searchStringTemp, isSearchtabMode, True)

        ElseIf documentSearchChecked Then
            If Me.SearchDocumentByTitle(searchStringTemp, isSearchtabMode, True) Then
                Me.Close()
            End If
        End If
        Me.LocalDialogResult = System.Windows.Forms.DialogResult.OK

    End Sub

    ''' <summary>
    ''' Same flow as the title search, but searchByName keeps its default False, so the term goes
    ''' into the free-text field.
    ''' </summary>
    Private Sub PerformSearchByFreeTextForCaseAndDocument(Optional ByVal isSearchtabMode As Boolean = True)
        Dim documentSearchChecked As Boolean
        Dim fileSearchChecked As Boolean
        documentSearchChecked = Me.DocumentSearchButton.Checked
        fileSearchChecked = Me.FileSearchButton.Checked
        Dim searchFor As String = Me.SearchTextBox.Text.Trim()

        If String.IsNullOrEmpty(searchFor) Then
            MsgBox(Label.GetLabel("@Search_EnterSearchText"), MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        Dim changed As Boolean
        Dim searchStringTemp As String = searchFor
        searchStringTemp = Gartania.StringHelperFunctions.String.FixSearchForString(searchStringTemp, changed)
        If changed Then
            Me.SearchTextBox.Text = searchStringTemp
        End If

        If fileSearchChecked Then

            Me.SearchProjectByTitle(searchStringTemp, isSearchtabMode)

        ElseIf documentSearchChecked Then
            If Me.SearchDocumentByTitle(searchStringTemp, isSearchtabMode) Then
                Me.Close()
            End If
        End If
        Me.LocalDialogResult = System.Windows.Forms.DialogResult.OK

    End Sub

    ''' <summary>
    ''' Closes and reports OK only when SearchContactsByAccount returns True. A failed lookup leaves
    ''' the form open with LocalDialogResult unchanged.
    ''' </summary>
    Private Sub PerformSearchByAccountForAddressBook()
        Me.ReturnResultType = ResultType.Contact

        Dim searchByItemString = Me.SearchTextBox.Text.Trim()

        If String.IsNullOrEmpty(searchByItemString) Then
            MsgBox(Label.GetLabel("@Search_EnterSearchText"), MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        If Not My.Application.GartaNiaExplorer Is Nothing Then

            If Me.SearchContactsByAccount(searchByItemString, False) Then
                Me.Close()
                Me.LocalDialogResult = System.Windows.Forms.DialogResult.OK
            End If

        End If


    End Sub

    ''' <summary>
    ''' The term is normalised like the other text searches. LocalDialogResult is set to OK after
    ''' SearchContactsByFreeText, which itself closes or reshows the form.
    ''' </summary>
    Private Sub PerformSearchByFreeTextForAddressBook()
        Dim searchFor As String
        searchFor = Me.SearchTextBox.Text.Trim()
        If String.IsNullOrEmpty(searchFor) Then
            MsgBox(Label.GetLabel("@Search_EnterSearchText"), MsgBoxStyle.Exclamation)
            Exit Sub
        End If


        Dim changed As Boolean
        Dim searchStringTemp As String = searchFor
        searchStringTemp = Gartania.StringHelperFunctions.String.FixSearchForString(searchStringTemp, changed)
        If changed Then
            Me.SearchTextBox.Text = searchStringTemp
        End If
        Me.SearchContactsByFreeText(searchStringTemp)
        Me.LocalDialogResult = System.Windows.Forms.DialogResult.OK

    End Sub

    ''' <summary>
    ''' Switches the explorer to the address-book ribbon tab before running its custom search, then
    ''' reports OK and closes whatever the search finds.
    ''' </summary>
    Public Sub PerformSearchByNameForAddressBook()
        Dim searchFor = Me.SearchTextBox.Text.Trim()
        If String.IsNullOrEmpty(searchFor) Then
            MsgBox(Label.GetLabel("@Search_EnterSearchText"), MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        Dim changed As Boolean
        Dim searchStringTemp As String = searchFor
        searchStringTemp = Gartania.StringHelperFunctions.String.FixSearchForString(searchStringTemp, changed)
        If changed Then
            Me.SearchTextBox.Text = searchStringTemp
        End If

        My.Application.GartaNiaExplorer.AddressBookRibbonTabItem.Checked = True

        My.Application.GartaNiaExplorer.ExecuteABSearchCustom(searchStringTemp)

        Me.LocalDialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()


    End Sub

    ''' <summary>
    ''' Runs the dispatcher in non-tab mode. While it runs, the host control's CallFromCTRLFSearch
    ''' flag is raised, and Finally clears it again. Old results and the OU tree's search-result
    ''' flag are reset first, so the check after the search sees only new items.
    ''' </summary>
    Private Sub SearchButton_Click(sender As Object, e As EventArgs) Handles SearchButton.Click

        Try
            If Not Me.ParentFileControl Is Nothing Then
                Me.ParentFileControl.CallFromCTRLFSearch = True
            End If

            MyApplication.ExplorerManager.OUTree.NodeIsSearchResult = False

            If Not My.Application.GartaNiaExplorer.SearchResultHierarhyItems Is Nothing Then
                My.Application.GartaNiaExplorer.SearchResultHierarhyItems.Clear()
            End If

            If Not MyApplication.ExplorerManager Is Nothing AndAlso
            Not MyApplication.ExplorerManager.OUTreeExplorer Is Nothing Then

                MyApplication.ExplorerManager.OUTreeExplorer.SearchResultsTemplateComboResetOnDefault(True)
            End If

            Me.PerformSearch(False)

            ' If the search left items on the explorer and the OU tree explorer is hidden, it is
            ' shown so the results are visible.
            If Not My.Application.GartaNiaExplorer.SearchResultHierarhyItems Is Nothing AndAlso My.Application.GartaNiaExplorer.SearchResultHierarhyItems.Count > 0 _
                AndAlso Not MyApplication.ExplorerManager.OUTreeExplorer Is Nothing AndAlso (Not MyApplication.ExplorerManager.OUTreeExplorer.Visible) Then
                MyApplication.ExplorerManager.OUTreeExplorer.Show()
            End If

            ' Runs after the search so the choice the user just used is the one restored next
            ' time.
            Me.SavePreferences()
        Finally
            If Not Me.ParentFileControl Is Nothing Then
                Me.ParentFileControl.CallFromCTRLFSearch = False
            End If
        End Try


    End Sub

    Private Sub SearchTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles SearchTextBox.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter goes through the same click handler, including the preference save.
            Me.SearchButton.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' A click on a target button that is not checked checks it; one that is already checked stays
    ''' checked, so a target cannot be switched off by clicking it. Senders that are not ButtonX
    ''' only get the focus step. Focus goes back to the text box after each click.
    ''' </summary>
    Private Sub FileSearchButton_MouseClick(sender As Object, e As MouseEventArgs) Handles FileSearchButton.MouseClick,
                                                                             DocumentSearchButton.MouseClick,
                                                                             AddressBookSearchButton.MouseClick,
                                                                             NumberRadioButton.MouseClick,
                                                                             IdentityRadioButton.MouseClick,
                                                                             FreeTextRadioButton.MouseClick

        If TypeOf sender Is DevComponents.DotNetBar.ButtonX Then
            Dim selectedSearchItem As DevComponents.DotNetBar.ButtonX
            selectedSearchItem = DirectCast(sender, DevComponents.DotNetBar.ButtonX)
            If Not selectedSearchItem.Checked Then
                selectedSearchItem.Checked = True
            End If
        End If

        Me.ActiveControl = Me.SearchTextBox
    End Sub

    ''' <summary>
    ''' Custom drawing for the three target buttons: a background fill, a 16 by 16 image with the
    ''' text centred as one group, and a one-pixel border. Checked buttons get their own border and
    ''' fill colours. Each of the three buttons needs an Image for DrawImage.
    ''' </summary>
    Private Sub FileSearchButton_Paint(sender As Object, e As PaintEventArgs) Handles FileSearchButton.Paint, DocumentSearchButton.Paint, AddressBookSearchButton.Paint
        Dim btn As DevComponents.DotNetBar.ButtonX = DirectCast(sender, DevComponents.DotNetBar.ButtonX)


        Dim borderColor As Color = Color.LightGray
        Dim fillColor As Color = Color.White
        If btn.Checked Then
            borderColor = ColorTranslator.FromHtml("#1883D7")
            fillColor = ColorTranslator.FromHtml("#CDE6F7")
        End If
        Dim flags As TextFormatFlags = TextFormatFlags.SingleLine
        MyBase.OnPaint(e)
        Using fillBrush As New SolidBrush(fillColor)
            e.Graphics.FillRectangle(fillBrush, 0, 0, Me.Width, Me.Height)
        End Using

        Dim imgWidth = 16
        Dim imgHeight = 16

        Dim txtSize = TextRenderer.MeasureText(btn.Text, btn.Font)
        ' The image and text are centred as a block (image width plus text width) and the text
        ' starts right after the image. Example: button 120 wide, text 40 wide gives a block of
        ' 56, so the image x is ceil(60 - 28) = 32 and the text x is 32 + 16 = 48.
        Dim textX = Math.Ceiling(btn.Width / 2 - ((imgWidth + txtSize.Width) / 2) + imgWidth)
        ' Vertical centring: with height 30 and text height 15, the text y is ceil(15 - 7.5) = 8
        ' and the image y is ceil(15 - 8) = 7.
        Dim textY = Math.Ceiling(btn.Height / 2 - (txtSize.Height / 2))

        Dim imgX = Math.Ceiling(btn.Width / 2 - ((imgWidth + TextRenderer.MeasureText(btn.Text, btn.Font).Width) / 2))
        Dim imgY = Math.Ceiling(btn.Height / 2 - 8)

        TextRenderer.DrawText(e.Graphics, btn.Text, Me.Font, New Point(textX, textY), btn.ForeColor, flags)
        e.Graphics.DrawImage(btn.Image, CInt(imgX), CInt(imgY), imgWidth, imgHeight)

        ControlPaint.DrawBorder(e.Graphics, btn.ClientRectangle, borderColor, 1, ButtonBorderStyle.Solid, borderColor, 1, ButtonBorderStyle.Solid, borderColor, 1, ButtonBorderStyle.Solid, borderColor, 1, ButtonBorderStyle.Solid)
    End Sub


    ''' <summary>
    ''' Escape closes the form without searching; it reports Cancel unless an earlier search already
    ''' set OK.
    ''' </summary>
    Private Sub QuickSearch_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape OrElse (e.KeyCode = Keys.Alt AndAlso e.KeyCode = Keys.F4) Then
            Me.Close()
        End If
    End Sub
#End Region
End Class
End Namespace
