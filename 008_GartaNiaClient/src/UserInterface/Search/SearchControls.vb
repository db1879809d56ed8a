' The search panels of the main window (the filter panel of the search tab, the address book
' search form, the list of saved searches) and their event arguments, written from their callers
' in this part, only the members they use.

Namespace UserInterface.Search

    ''' <summary>
    ''' Runs a search with the settings of a filter panel; saveSearchUserPreferences stores the
    ''' settings as the user's last search.
    ''' </summary>
    Public Delegate Sub ExecuteSearchHandler(searchFilterControl As SearchFilterFlowControlBase, e As SearchEventArgs, saveSearchUserPreferences As Boolean)

    ''' <summary>
    ''' How a search is to be run and shown.
    ''' </summary>
    Public Class SearchEventArgs
        Inherits EventArgs

        ''' <summary>The result view to list the hits in (0: the view of the explorer).</summary>
        Public Property ExplorerViewToUseInSearch As Integer
        ''' <summary>True: a search without hits opens the search form again.</summary>
        Public Property OpenSearchFormIfNothingFound As Boolean
        ''' <summary>Set by the search: True when it found something.</summary>
        Public Property ResultsPresent As Boolean
    End Class

    ''' <summary>
    ''' The hits of a quick search, handed on to be listed.
    ''' </summary>
    Public Class QuickSearchEventArgs
        Inherits EventArgs

        Public Sub New(searchFor As String, searchResults As Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.HierachyItems.HierarchyItem))
            Me.SearchFor = searchFor
            Me.SearchResults = searchResults
        End Sub

        Public ReadOnly Property SearchFor As String
        Public ReadOnly Property SearchResults As Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.HierachyItems.HierarchyItem)
        ''' <summary>The statistics row of the search (counts per type), when the search gave one.</summary>
        Public Property Statistics As Global.GartaNia.Fundamentals.Model.HierachyItems.HierarchyItem
        ''' <summary>The result view to list the hits in (0: the view of the explorer).</summary>
        Public Property ExplorerViewToUseInSearch As Integer
        ''' <summary>True when the search stopped at its limit and found more.</summary>
        Public Property MoreResultsPresent As Boolean
    End Class

    ''' <summary>
    ''' Base of the filter panels: where a search starts and the last address book search.
    ''' </summary>
    Public Class SearchFilterFlowControlBase
        Inherits System.Windows.Forms.UserControl

        ''' <summary>
        ''' The node a search starts in.
        ''' </summary>
        Public Class StartNode
            Public Sub New(id As Integer, nodeType As Global.GartaNia.Fundamentals.Enums.NodeType)
                Me.Id = id
                Me.NodeType = nodeType
            End Sub

            Public ReadOnly Property Id As Integer
            Public ReadOnly Property NodeType As Global.GartaNia.Fundamentals.Enums.NodeType
        End Class

        Public Property LastABSearchPreference As Global.GartaNia.Fundamentals.Model.Preferences.AddressBookSearchUserPreferences

        Protected Shared ReadOnly Property Provider As Global.GartaNia.Fundamentals.Model.Provider
            Get
                Return Global.GartaNia.Client.Common.MyApplication.Provider
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The search options of the filter panel: phonetic and synonym search, what to search in
    ''' (cases, documents, case folders, unit folders) and drafts.
    ''' </summary>
    Public Class SearchOptionsFilterControl
        Inherits System.Windows.Forms.FlowLayoutPanel

        Public ReadOnly PhoneticCheckBox As New System.Windows.Forms.CheckBox() With {.AutoSize = True, .Text = Global.GartaNia.Fundamentals.Label.GetLabel("@Search_Phonetic")}
        Public ReadOnly SynonymsCheckBox As New System.Windows.Forms.CheckBox() With {.AutoSize = True, .Text = Global.GartaNia.Fundamentals.Label.GetLabel("@Search_Synonyms")}
        Public ReadOnly FilesCheckBox As New System.Windows.Forms.CheckBox() With {.AutoSize = True, .Checked = True, .Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_Files")}
        Public ReadOnly DocumentsCheckBox As New System.Windows.Forms.CheckBox() With {.AutoSize = True, .Checked = True, .Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_Documents")}
        Public ReadOnly FileFoldersCheckBox As New System.Windows.Forms.CheckBox() With {.AutoSize = True, .Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_FileFolders")}
        Public ReadOnly OuFoldersCheckBox As New System.Windows.Forms.CheckBox() With {.AutoSize = True, .Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_OUFolders")}
        Public ReadOnly DraftsCheckBox As New System.Windows.Forms.CheckBox() With {.AutoSize = True, .Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_Drafts")}

        Public Sub New()
            AutoSize = True
            Controls.AddRange(New System.Windows.Forms.Control() {FilesCheckBox, DocumentsCheckBox, FileFoldersCheckBox, OuFoldersCheckBox, DraftsCheckBox, PhoneticCheckBox, SynonymsCheckBox})
        End Sub
    End Class

    ''' <summary>
    ''' The button that opens the context filter of the search location.
    ''' </summary>
    Public Class ContextFilterControl
        Inherits System.Windows.Forms.UserControl

        Public ReadOnly FilterButton As New System.Windows.Forms.Button() With {.Text = "...", .Width = 26, .Dock = System.Windows.Forms.DockStyle.Fill}

        Public Sub New()
            Size = New Size(26, 24)
            Controls.Add(FilterButton)
        End Sub
    End Class

    ''' <summary>
    ''' Shows where the search starts (the name of the start node) beside its context filter.
    ''' </summary>
    Public Class LocationContextFilterControl
        Inherits System.Windows.Forms.UserControl

        Private ReadOnly _LocationLabel As New System.Windows.Forms.Label() With {.AutoSize = False, .Dock = System.Windows.Forms.DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft}
        Public ReadOnly ContextFilterControl As New ContextFilterControl() With {.Dock = System.Windows.Forms.DockStyle.Right}

        Public Sub New()
            Size = New Size(300, 26)
            Controls.Add(_LocationLabel)
            Controls.Add(ContextFilterControl)
            Visible = False
        End Sub

        Public Property LocationText As String
            Get
                Return _LocationLabel.Text
            End Get
            Set(value As String)
                _LocationLabel.Text = value
                Visible = Not String.IsNullOrEmpty(value)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The filter panel of the search tab: the free text and the title to search for, the search
    ''' options, the start location and the filters of the current search (each shown in
    ''' FilterFlowLayoutPanel). It builds the user's search preferences from its settings, and
    ''' loads a saved search (a search template) into them.
    ''' </summary>
    Public Class SearchFilterFlowControl
        Inherits SearchFilterFlowControlBase

        ''' <summary>Raised when the settings of the loaded saved search are to be stored again.</summary>
        Public Event NeedSaveSearchCriteria(searchCriteria As Global.GartaNia.Fundamentals.Model.SearchCriteria)

        Public ReadOnly FilterFlowLayoutPanel As New System.Windows.Forms.FlowLayoutPanel() With {.Dock = System.Windows.Forms.DockStyle.Fill, .FlowDirection = System.Windows.Forms.FlowDirection.TopDown, .WrapContents = False, .AutoScroll = True}
        Public ReadOnly SearchOptionsFilterControl As New SearchOptionsFilterControl() With {.Dock = System.Windows.Forms.DockStyle.Top}
        Public ReadOnly LocationContextFilterControl As New LocationContextFilterControl() With {.Dock = System.Windows.Forms.DockStyle.Top}

        Private ReadOnly _TopPanel As New System.Windows.Forms.TableLayoutPanel() With {.Dock = System.Windows.Forms.DockStyle.Top, .ColumnCount = 2, .RowCount = 2, .AutoSize = True}
        Private ReadOnly _SearchTextBox As New System.Windows.Forms.TextBox() With {.Dock = System.Windows.Forms.DockStyle.Fill}
        Private ReadOnly _SearchTitleTextBox As New System.Windows.Forms.TextBox() With {.Dock = System.Windows.Forms.DockStyle.Fill}
        Private ReadOnly _SaveButton As New System.Windows.Forms.Button() With {.Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_Save"), .Dock = System.Windows.Forms.DockStyle.Bottom}
        Private _Filters As New Global.GartaNia.Fundamentals.Model.GartaNiaDictionary(Of Global.GartaNia.Fundamentals.Model.SearchFilter.SearchFilterItem, Boolean)
        Private _SearchCriteriaType As Global.GartaNia.Fundamentals.Enums.SearchCriteriaType
        Private _StartInNodeId As Integer
        Private _StartInNodeType As Global.GartaNia.Fundamentals.Enums.NodeType

        Public Sub New()
            _TopPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize))
            _TopPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100))
            _TopPanel.Controls.Add(New System.Windows.Forms.Label() With {.AutoSize = True, .Text = Global.GartaNia.Fundamentals.Label.GetLabel("@Search_FreeText")}, 0, 0)
            _TopPanel.Controls.Add(_SearchTextBox, 1, 0)
            _TopPanel.Controls.Add(New System.Windows.Forms.Label() With {.AutoSize = True, .Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_Title")}, 0, 1)
            _TopPanel.Controls.Add(_SearchTitleTextBox, 1, 1)
            Controls.Add(FilterFlowLayoutPanel)
            Controls.Add(LocationContextFilterControl)
            Controls.Add(SearchOptionsFilterControl)
            Controls.Add(_TopPanel)
            Controls.Add(_SaveButton)
            _SaveButton.Visible = False
            AddHandler _SaveButton.Click, Sub(sender As Object, e As EventArgs) RaiseEvent NeedSaveSearchCriteria(SearchCriteria)
            AddHandler VisibleChanged, AddressOf SearchFilterControl_VisibleChanged
            ' Keys typed in the text boxes reach the panel's KeyDown (Enter runs the search).
            AddHandler _SearchTextBox.KeyDown, Sub(sender As Object, e As System.Windows.Forms.KeyEventArgs) OnKeyDown(e)
            AddHandler _SearchTitleTextBox.KeyDown, Sub(sender As Object, e As System.Windows.Forms.KeyEventArgs) OnKeyDown(e)
        End Sub

#Region "Designer settings"
        Public Property CanResize As Boolean
        Public Property DisableSearchFilterSearchLocation As Boolean
        Public Property HideTabs As Boolean
        Public Property InDesign As Boolean
        Public Property LocateIfOne As Boolean
        Public Property ParentColorScheme As DevComponents.DotNetBar.Rendering.eOffice2007ColorScheme
        Public Property StyleCommandExist As Boolean
        Public Property SuppressLoadingPreferences As Boolean
#End Region

#Region "Search settings"
        Public Property ItemsPerPage As Global.GartaNia.Fundamentals.Enums.SearchItemsPerPage
        Public Property NumberOfSearchResults As Global.GartaNia.Fundamentals.Enums.SearchResultNumber
        Public Property Sorting As Global.GartaNia.Fundamentals.Enums.SearchSorting
        Public Property SearchResultViewId As Integer
        Public Property SearchResultViewName As String
        Public Property SelectedNodeBase As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase
        Public Property StartNodeDict As Global.GartaNia.Fundamentals.Model.GartaNiaDictionary(Of Global.GartaNia.Fundamentals.Enums.SearchCriteriaType, StartNode)
        Public Property LastSearchPreference As Global.GartaNia.Fundamentals.Model.Preferences.SearchUserPreferences
        Public Property SearchPreferencesList As Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.Preferences.SearchUserPreferences)

        ''' <summary>The saved search loaded into the panel (Nothing: a new search).</summary>
        Public Property SearchCriteria As Global.GartaNia.Fundamentals.Model.SearchCriteria
            Get
                Return _SearchCriteria
            End Get
            Set(value As Global.GartaNia.Fundamentals.Model.SearchCriteria)
                _SearchCriteria = value
                _SaveButton.Visible = value IsNot Nothing AndAlso value.SearchCriteriaId > 0
            End Set
        End Property
        Private _SearchCriteria As Global.GartaNia.Fundamentals.Model.SearchCriteria

        Public Property SearchText As String
            Get
                Return _SearchTextBox.Text
            End Get
            Set(value As String)
                _SearchTextBox.Text = If(value, String.Empty)
            End Set
        End Property

        Public Property SearchTitle As String
            Get
                Return _SearchTitleTextBox.Text
            End Get
            Set(value As String)
                _SearchTitleTextBox.Text = If(value, String.Empty)
            End Set
        End Property

        Public Property SearchPhonetic As Boolean
            Get
                Return SearchOptionsFilterControl.PhoneticCheckBox.Checked
            End Get
            Set(value As Boolean)
                SearchOptionsFilterControl.PhoneticCheckBox.Checked = value
            End Set
        End Property

        Public Property SearchSynonyms As Boolean
            Get
                Return SearchOptionsFilterControl.SynonymsCheckBox.Checked
            End Get
            Set(value As Boolean)
                SearchOptionsFilterControl.SynonymsCheckBox.Checked = value
            End Set
        End Property

        Public Property SearchDrafts As Boolean
            Get
                Return SearchOptionsFilterControl.DraftsCheckBox.Checked
            End Get
            Set(value As Boolean)
                SearchOptionsFilterControl.DraftsCheckBox.Checked = value
            End Set
        End Property

        ''' <summary>True when the search looks for cases.</summary>
        Public ReadOnly Property SearchInFiles As Boolean
            Get
                Return SearchOptionsFilterControl.FilesCheckBox.Checked
            End Get
        End Property

        ''' <summary>
        ''' The kind of saved search the panel works on. Setting it with
        ''' loadFiltersFromLastPreference takes the user's last preferences of that kind (when there
        ''' are any) as the last search.
        ''' </summary>
        Public Property SearchCriteriaType(loadFiltersFromLastPreference As Boolean) As Global.GartaNia.Fundamentals.Enums.SearchCriteriaType
            Get
                Return _SearchCriteriaType
            End Get
            Set(value As Global.GartaNia.Fundamentals.Enums.SearchCriteriaType)
                _SearchCriteriaType = value
                If loadFiltersFromLastPreference AndAlso SearchPreferencesList IsNot Nothing Then
                    Dim last As Global.GartaNia.Fundamentals.Model.Preferences.SearchUserPreferences =
                        SearchPreferencesList.FirstOrDefault(Function(p) p.SearchCriteriaType = value)
                    If last IsNot Nothing Then LastSearchPreference = last
                End If
            End Set
        End Property
#End Region

#Region "Filters"
        ''' <summary>Clears the texts, the options back to cases and documents, and the filters.</summary>
        Public Sub ClearFilters()
            SearchText = String.Empty
            SearchTitle = String.Empty
            SearchOptionsFilterControl.FilesCheckBox.Checked = True
            SearchOptionsFilterControl.DocumentsCheckBox.Checked = True
            SearchOptionsFilterControl.FileFoldersCheckBox.Checked = False
            SearchOptionsFilterControl.OuFoldersCheckBox.Checked = False
            RemoveAllFilters()
        End Sub

        Public Sub RemoveAllFilters()
            _Filters = New Global.GartaNia.Fundamentals.Model.GartaNiaDictionary(Of Global.GartaNia.Fundamentals.Model.SearchFilter.SearchFilterItem, Boolean)
            ShowFilters()
        End Sub

        ''' <summary>Resets the panel for a new search with the given text.</summary>
        Public Sub FilterControl_Initialize(searchFor As String, searchFilter As Global.GartaNia.Fundamentals.Model.SearchFilter.SearchFilter)
            SearchText = searchFor
            SearchTitle = String.Empty
            RemoveAllFilters()
        End Sub

        ''' <summary>The filter of the current settings: the filters shown in the panel.</summary>
        Public Function GetSearchFilter(onlyEnabled As Boolean) As Global.GartaNia.Fundamentals.Model.SearchFilter.SearchFilter
            Dim items As New Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.SearchFilter.SearchFilterItem)
            For Each item As Global.GartaNia.Fundamentals.Model.SearchFilter.SearchFilterItem In _Filters.Keys
                If onlyEnabled AndAlso Not item.Enabled Then Continue For
                items.Add(item)
            Next
            Return Global.GartaNia.Fundamentals.Model.SearchFilter.SearchFilter.Create(Provider, items)
        End Function

        Private Sub ShowFilters()
            FilterFlowLayoutPanel.SuspendLayout()
            FilterFlowLayoutPanel.Controls.Clear()
            For Each item As Global.GartaNia.Fundamentals.Model.SearchFilter.SearchFilterItem In _Filters.Keys
                ' Each part of the filter as its caption and values ("Modified 11/1/2026 - 12/30/9998").
                Dim caption As String = String.Join(", ", If(item.ToUserFriendlyFilter, New List(Of Global.GartaNia.Fundamentals.Model.FilterItem)).Select(
                    Function(f) (f.FieldCaption & " " & f.FirstValue & If(String.IsNullOrEmpty(f.SecondValue), "", " - " & f.SecondValue)).Trim()))
                Dim check As New System.Windows.Forms.CheckBox() With {.AutoSize = True, .Checked = item.Enabled, .Text = caption, .Tag = item}
                AddHandler check.CheckedChanged, Sub(sender As Object, e As EventArgs) CType(CType(sender, System.Windows.Forms.CheckBox).Tag, Global.GartaNia.Fundamentals.Model.SearchFilter.SearchFilterItem).Enabled = CType(sender, System.Windows.Forms.CheckBox).Checked
                FilterFlowLayoutPanel.Controls.Add(check)
            Next
            FilterFlowLayoutPanel.ResumeLayout(True)
        End Sub
#End Region

#Region "Location and kind"
        ''' <summary>Searches from the given node on (id 0: everywhere).</summary>
        Public Sub SetSearchLocation(nodeId As Integer, nodeType As Global.GartaNia.Fundamentals.Enums.NodeType, locationName As String)
            _StartInNodeId = nodeId
            _StartInNodeType = nodeType
            If DisableSearchFilterSearchLocation Then Return
            If nodeId <= 0 Then
                LocationContextFilterControl.LocationText = String.Empty
            ElseIf Not String.IsNullOrEmpty(locationName) Then
                LocationContextFilterControl.LocationText = locationName
            ElseIf SelectedNodeBase IsNot Nothing AndAlso SelectedNodeBase.Id = nodeId Then
                LocationContextFilterControl.LocationText = SelectedNodeBase.Name
            Else
                LocationContextFilterControl.LocationText = nodeType.ToString() & " " & nodeId.ToString()
            End If
        End Sub

        ''' <summary>
        ''' A quick search in a case looks for documents, one in a unit for cases and documents.
        ''' </summary>
        Public Sub SetSearchCriteriaTypeForQuickSearch(nodeType As Global.GartaNia.Fundamentals.Enums.NodeType)
            If nodeType = Global.GartaNia.Fundamentals.Enums.NodeType.File Then
                SelectDocumentTabItem()
            Else
                SearchOptionsFilterControl.FilesCheckBox.Checked = True
                SearchOptionsFilterControl.DocumentsCheckBox.Checked = True
            End If
        End Sub

        ''' <summary>Searches for cases only.</summary>
        Public Sub SelectFileTabItem()
            SearchOptionsFilterControl.FilesCheckBox.Checked = True
            SearchOptionsFilterControl.DocumentsCheckBox.Checked = False
            SearchOptionsFilterControl.FileFoldersCheckBox.Checked = False
            SearchOptionsFilterControl.OuFoldersCheckBox.Checked = False
        End Sub

        ''' <summary>Searches for documents only.</summary>
        Public Sub SelectDocumentTabItem()
            SearchOptionsFilterControl.FilesCheckBox.Checked = False
            SearchOptionsFilterControl.DocumentsCheckBox.Checked = True
            SearchOptionsFilterControl.FileFoldersCheckBox.Checked = False
            SearchOptionsFilterControl.OuFoldersCheckBox.Checked = False
        End Sub
#End Region

#Region "Preferences"
        ''' <summary>
        ''' The user's search preferences from the panel's settings; filter receives the filter of
        ''' the panel.
        ''' </summary>
        Public Function FillSearchPreferences(ByRef filter As Global.GartaNia.Fundamentals.Model.SearchFilter.SearchFilter, isQuickSearch As Boolean, withFilters As Boolean) As Global.GartaNia.Fundamentals.Model.Preferences.SearchUserPreferences
            Dim preference As Global.GartaNia.Fundamentals.Model.Preferences.SearchUserPreferences = Global.GartaNia.Fundamentals.Model.Preferences.SearchUserPreferences.Create(Provider)
            preference.SearchText = SearchText
            preference.SearchTitle = SearchTitle
            preference.Phonetic = SearchPhonetic
            preference.SearchSynonyms = SearchSynonyms
            preference.SearchDrafts = SearchDrafts
            preference.SearchFiles = SearchOptionsFilterControl.FilesCheckBox.Checked
            preference.SearchDocuments = SearchOptionsFilterControl.DocumentsCheckBox.Checked
            preference.SearchFileFolders = SearchOptionsFilterControl.FileFoldersCheckBox.Checked
            preference.SearchOuFolders = SearchOptionsFilterControl.OuFoldersCheckBox.Checked
            preference.Sorting = Sorting
            preference.NumberOfSearchResults = NumberOfSearchResults
            preference.ItemsPerPage = ItemsPerPage
            preference.SearchResultViewId = SearchResultViewId
            preference.SearchCriteriaType = _SearchCriteriaType
            ApplyStartNode(preference)
            If withFilters AndAlso Not isQuickSearch Then
                For Each item As Global.GartaNia.Fundamentals.Model.SearchFilter.SearchFilterItem In _Filters.Keys
                    preference.SearchFilters.Add(item, _Filters(item))
                Next
            End If
            filter = GetSearchFilter(isQuickSearch)
            Return preference
        End Function

        ''' <summary>
        ''' The preferences of a quick search for searchFor, in what the flags name, from the given
        ''' node on; no filters.
        ''' </summary>
        Public Function FillQuickSearchPreferences(searchFor As String, phonetic As Boolean, searchFiles As Boolean, searchDocuments As Boolean,
                                                   searchFileFolders As Boolean, searchOuFolders As Boolean,
                                                   nodeId As Integer, nodeType As Global.GartaNia.Fundamentals.Enums.NodeType) As Global.GartaNia.Fundamentals.Model.Preferences.SearchUserPreferences
            Dim preference As Global.GartaNia.Fundamentals.Model.Preferences.SearchUserPreferences = Global.GartaNia.Fundamentals.Model.Preferences.SearchUserPreferences.Create(Provider)
            preference.SearchText = searchFor
            preference.Phonetic = phonetic
            preference.SearchFiles = searchFiles
            preference.SearchDocuments = searchDocuments
            preference.SearchFileFolders = searchFileFolders
            preference.SearchOuFolders = searchOuFolders
            preference.Sorting = Sorting
            preference.NumberOfSearchResults = NumberOfSearchResults
            preference.ItemsPerPage = ItemsPerPage
            preference.StartInNodeId = nodeId
            preference.StartInNodeType = nodeType
            Return preference
        End Function

        Private Sub ApplyStartNode(preference As Global.GartaNia.Fundamentals.Model.Preferences.SearchUserPreferences)
            Dim start As StartNode = Nothing
            If StartNodeDict IsNot Nothing AndAlso StartNodeDict.ContainsKey(_SearchCriteriaType) Then
                start = StartNodeDict(_SearchCriteriaType)
            End If
            If start IsNot Nothing Then
                preference.StartInNodeId = start.Id
                preference.StartInNodeType = start.NodeType
            Else
                preference.StartInNodeId = _StartInNodeId
                preference.StartInNodeType = _StartInNodeType
            End If
        End Sub

        ''' <summary>Shows the settings of LastSearchPreference (with its filters when withFilters).</summary>
        Public Sub FilterControl_FillLastPreference(withFilters As Boolean)
            Dim preference As Global.GartaNia.Fundamentals.Model.Preferences.SearchUserPreferences = LastSearchPreference
            If preference Is Nothing Then Return
            SearchText = preference.SearchText
            SearchTitle = preference.SearchTitle
            SearchPhonetic = preference.Phonetic
            SearchSynonyms = preference.SearchSynonyms
            SearchDrafts = preference.SearchDrafts
            SearchOptionsFilterControl.FilesCheckBox.Checked = preference.SearchFiles
            SearchOptionsFilterControl.DocumentsCheckBox.Checked = preference.SearchDocuments
            SearchOptionsFilterControl.FileFoldersCheckBox.Checked = preference.SearchFileFolders
            SearchOptionsFilterControl.OuFoldersCheckBox.Checked = preference.SearchOuFolders
            Sorting = preference.Sorting
            NumberOfSearchResults = preference.NumberOfSearchResults
            _StartInNodeId = preference.StartInNodeId
            _StartInNodeType = preference.StartInNodeType
            If withFilters AndAlso preference.SearchFilters IsNot Nothing Then
                _Filters = New Global.GartaNia.Fundamentals.Model.GartaNiaDictionary(Of Global.GartaNia.Fundamentals.Model.SearchFilter.SearchFilterItem, Boolean)
                For Each item As Global.GartaNia.Fundamentals.Model.SearchFilter.SearchFilterItem In preference.SearchFilters.Keys
                    _Filters.Add(item, preference.SearchFilters(item))
                Next
                ShowFilters()
            End If
        End Sub

        ''' <summary>Loads a saved search into the panel: its preferences and filters.</summary>
        Public Sub InitializeSearchControlWithSearchTemplate(criteria As Global.GartaNia.Fundamentals.Model.SearchCriteria, searchFilter As Global.GartaNia.Fundamentals.Model.SearchFilter.SearchFilter)
            SearchCriteria = criteria
            If criteria Is Nothing Then Return
            If criteria.SearchPreference IsNot Nothing Then
                LastSearchPreference = criteria.SearchPreference
                FilterControl_FillLastPreference(True)
            End If
        End Sub

        ''' <summary>
        ''' Stores the panel's settings as the saved search name of the given kind (asNew: as a new
        ''' saved search, else into the loaded one).
        ''' </summary>
        Public Function SaveSearchCriteria(name As String, criteriaType As Global.GartaNia.Fundamentals.Enums.SearchCriteriaType, asNew As Boolean) As Integer
            Dim criteria As Global.GartaNia.Fundamentals.Model.SearchCriteria = SearchCriteria
            If criteria Is Nothing OrElse asNew Then
                criteria = Global.GartaNia.Fundamentals.Model.SearchCriteria.Create(Provider, criteriaType)
            End If
            Dim filter As Global.GartaNia.Fundamentals.Model.SearchFilter.SearchFilter = Nothing
            criteria.Name = name
            criteria.SearchCriteriaType = criteriaType
            criteria.SearchPreference = FillSearchPreferences(filter, False, True)
            Dim id As Integer = criteria.Save()
            SearchCriteria = criteria
            Return id
        End Function

        ''' <summary>
        ''' On showing: loads the user's search preferences once (unless suppressed) and shows the
        ''' last one.
        ''' </summary>
        Public Sub SearchFilterControl_VisibleChanged(sender As Object, e As EventArgs)
            If Not Visible OrElse SuppressLoadingPreferences OrElse Provider Is Nothing Then Return
            If SearchPreferencesList Is Nothing Then
                SearchPreferencesList = Global.GartaNia.Fundamentals.Model.Preferences.SearchUserPreferences.LoadByUserId(Provider, Provider.UserId)
            End If
            If LastSearchPreference Is Nothing AndAlso SearchPreferencesList IsNot Nothing AndAlso SearchPreferencesList.Count > 0 Then
                LastSearchPreference = SearchPreferencesList(0)
                FilterControl_FillLastPreference(False)
            End If
        End Sub
#End Region

#Region "Look"
        Public Sub UpdateColorScheme()
            Dim back As Color = If(StyleCommandExist, SystemColors.Control, Color.White)
            _TopPanel.BackColor = back
            SearchOptionsFilterControl.BackColor = back
            FilterFlowLayoutPanel.BackColor = back
        End Sub

        ''' <summary>Puts the cursor into the free text (selectAll: with the text selected).</summary>
        Public Sub FocusAndExpandFreeTextLabeledTextBox(expand As Boolean, selectAll As Boolean)
            If expand Then _TopPanel.Visible = True
            _SearchTextBox.Focus()
            If selectAll Then _SearchTextBox.SelectAll()
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' The fields of an address book search: name, free text, address, persons and/or companies,
    ''' the contact list (-1: all lists) and the Search button.
    ''' </summary>
    Public Class AddressBookSearchFilterFlowControl
        Inherits SearchFilterFlowControlBase

        Public ReadOnly SearchButton As New System.Windows.Forms.Button() With {.Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_Search"), .Dock = System.Windows.Forms.DockStyle.Bottom}
        Private ReadOnly _Fields As New System.Windows.Forms.TableLayoutPanel() With {.Dock = System.Windows.Forms.DockStyle.Fill, .ColumnCount = 2, .AutoScroll = True}
        Private ReadOnly _NameTextBox As New System.Windows.Forms.TextBox() With {.Dock = System.Windows.Forms.DockStyle.Fill}
        Private ReadOnly _FreeTextTextBox As New System.Windows.Forms.TextBox() With {.Dock = System.Windows.Forms.DockStyle.Fill}
        Private ReadOnly _StreetTextBox As New System.Windows.Forms.TextBox() With {.Dock = System.Windows.Forms.DockStyle.Fill}
        Private ReadOnly _ZipCodeTextBox As New System.Windows.Forms.TextBox() With {.Dock = System.Windows.Forms.DockStyle.Fill}
        Private ReadOnly _CityTextBox As New System.Windows.Forms.TextBox() With {.Dock = System.Windows.Forms.DockStyle.Fill}
        Private ReadOnly _CountryTextBox As New System.Windows.Forms.TextBox() With {.Dock = System.Windows.Forms.DockStyle.Fill}
        Private ReadOnly _PersonsCheckBox As New System.Windows.Forms.CheckBox() With {.AutoSize = True, .Checked = True, .Text = Global.GartaNia.Fundamentals.Label.GetLabel("@AddressBook_Persons")}
        Private ReadOnly _CompaniesCheckBox As New System.Windows.Forms.CheckBox() With {.AutoSize = True, .Checked = True, .Text = Global.GartaNia.Fundamentals.Label.GetLabel("@AddressBook_Companies")}
        Private ReadOnly _PhoneticCheckBox As New System.Windows.Forms.CheckBox() With {.AutoSize = True, .Text = Global.GartaNia.Fundamentals.Label.GetLabel("@Search_Phonetic")}
        Private _ContactListId As Integer = -1
        Private _ContactListName As String = String.Empty

        Public Sub New()
            AddField("@AddressBook_Name", _NameTextBox)
            AddField("@Search_FreeText", _FreeTextTextBox)
            AddField("@AddressBook_Street", _StreetTextBox)
            AddField("@AddressBook_ZipCode", _ZipCodeTextBox)
            AddField("@AddressBook_City", _CityTextBox)
            AddField("@AddressBook_Country", _CountryTextBox)
            _Fields.Controls.Add(_PersonsCheckBox)
            _Fields.Controls.Add(_CompaniesCheckBox)
            _Fields.Controls.Add(_PhoneticCheckBox)
            Controls.Add(_Fields)
            Controls.Add(SearchButton)
        End Sub

        Private Sub AddField(labelAlias As String, box As System.Windows.Forms.TextBox)
            _Fields.Controls.Add(New System.Windows.Forms.Label() With {.AutoSize = True, .Text = Global.GartaNia.Fundamentals.Label.GetLabel(labelAlias)})
            _Fields.Controls.Add(box)
        End Sub

        ''' <summary>Shows the settings of an address book search.</summary>
        Public Sub LoadPreference(preference As Global.GartaNia.Fundamentals.Model.Preferences.AddressBookSearchUserPreferences)
            If preference Is Nothing Then Return
            _NameTextBox.Text = preference.Name
            _FreeTextTextBox.Text = preference.FreeText
            _StreetTextBox.Text = preference.Street
            _ZipCodeTextBox.Text = preference.ZipCode
            _CityTextBox.Text = preference.CityName
            _CountryTextBox.Text = preference.Country
            _PersonsCheckBox.Checked = preference.SearchPersons
            _CompaniesCheckBox.Checked = preference.SearchCompanies
            _PhoneticCheckBox.Checked = preference.Phonetic
            _ContactListId = preference.ContactListId
            _ContactListName = preference.ContactListName
            LastABSearchPreference = preference
        End Sub

        ''' <summary>
        ''' The address book search of the fields; filter receives the search filter (empty: the
        ''' address book search has no filter items).
        ''' </summary>
        Public Function FillABSearchPreferences(ByRef filter As Global.GartaNia.Fundamentals.Model.SearchFilter.SearchFilter, withFilters As Boolean, isQuickSearch As Boolean) As Global.GartaNia.Fundamentals.Model.Preferences.AddressBookSearchUserPreferences
            Dim preference As Global.GartaNia.Fundamentals.Model.Preferences.AddressBookSearchUserPreferences = If(LastABSearchPreference, Global.GartaNia.Fundamentals.Model.Preferences.AddressBookSearchUserPreferences.Create(Provider))
            preference.Name = _NameTextBox.Text.Trim()
            preference.FreeText = _FreeTextTextBox.Text.Trim()
            preference.Street = _StreetTextBox.Text.Trim()
            preference.ZipCode = _ZipCodeTextBox.Text.Trim()
            preference.CityName = _CityTextBox.Text.Trim()
            preference.Country = _CountryTextBox.Text.Trim()
            preference.SearchPersons = _PersonsCheckBox.Checked
            preference.SearchCompanies = _CompaniesCheckBox.Checked
            preference.Phonetic = _PhoneticCheckBox.Checked
            preference.ContactListId = _ContactListId
            preference.ContactListName = _ContactListName
            If filter Is Nothing Then
                filter = Global.GartaNia.Fundamentals.Model.SearchFilter.SearchFilter.Create(Provider, New Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.SearchFilter.SearchFilterItem))
            End If
            Return preference
        End Function
    End Class

    ''' <summary>
    ''' The address book search window: the search fields and the Search button, which runs the
    ''' search through the handler the window was opened with. One window at a time.
    ''' </summary>
    Public Class AddressBookSearchForm
        Inherits System.Windows.Forms.Form

        Private Shared _Current As AddressBookSearchForm
        Private ReadOnly _ExecuteSearch As ExecuteSearchHandler

        Public ReadOnly AddressBookSearchFilterControl As New AddressBookSearchFilterFlowControl() With {.Dock = System.Windows.Forms.DockStyle.Fill}

        Private Sub New(executeSearch As ExecuteSearchHandler)
            _ExecuteSearch = executeSearch
            Text = Global.GartaNia.Fundamentals.Label.GetLabel("@AddressBook_Search")
            Size = New Size(420, 400)
            StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            ShowInTaskbar = False
            Controls.Add(AddressBookSearchFilterControl)
            AcceptButton = AddressBookSearchFilterControl.SearchButton
            AddHandler AddressBookSearchFilterControl.SearchButton.Click, AddressOf SearchButton_Click
        End Sub

        ''' <summary>
        ''' Opens the search window (the open one when there is one) with the saved search
        ''' searchCriteriaId loaded (0: the last address book search), or searchFor as the name.
        ''' A saved search runs at once unless onlyLoadCriteria. runHidden runs the search without
        ''' showing the window.
        ''' </summary>
        Public Shared Function OpenSearchForm(executeSearch As ExecuteSearchHandler, searchCriteriaId As Integer, onlyLoadCriteria As Boolean,
                                              runHidden As Boolean, searchFor As String, owner As System.Windows.Forms.IWin32Window) As AddressBookSearchForm
            If _Current Is Nothing OrElse _Current.IsDisposed Then
                _Current = New AddressBookSearchForm(executeSearch)
            End If
            Dim form As AddressBookSearchForm = _Current
            Dim provider As Global.GartaNia.Fundamentals.Model.Provider = Global.GartaNia.Client.Common.MyApplication.Provider
            If searchCriteriaId > 0 AndAlso provider IsNot Nothing Then
                Dim criteria As Global.GartaNia.Fundamentals.Model.SearchCriteria = Global.GartaNia.Fundamentals.Model.SearchCriteria.LoadById(provider, searchCriteriaId)
                If criteria IsNot Nothing Then form.AddressBookSearchFilterControl.LoadPreference(criteria.AddressBookSearchPreference)
            End If
            If Not String.IsNullOrEmpty(searchFor) Then
                Dim preference As Global.GartaNia.Fundamentals.Model.Preferences.AddressBookSearchUserPreferences = Global.GartaNia.Fundamentals.Model.Preferences.AddressBookSearchUserPreferences.Create(provider)
                preference.Name = searchFor
                preference.SearchPersons = True
                preference.SearchCompanies = True
                preference.ContactListId = -1
                form.AddressBookSearchFilterControl.LoadPreference(preference)
            End If
            If Not runHidden AndAlso Not form.Visible Then
                form.Show(owner)
            End If
            If (searchCriteriaId > 0 AndAlso Not onlyLoadCriteria) OrElse runHidden Then
                form.RunSearch()
            End If
            If Not runHidden Then form.Activate()
            Return form
        End Function

        Private Sub RunSearch()
            If _ExecuteSearch Is Nothing Then Return
            _ExecuteSearch.Invoke(AddressBookSearchFilterControl, New SearchEventArgs(), True)
        End Sub

        Private Sub SearchButton_Click(sender As Object, e As EventArgs)
            RunSearch()
        End Sub
    End Class

    ''' <summary>
    ''' The advanced search window: the filter panel of a search and a Search button, which runs
    ''' the search through the handler the window was opened with. Also tells what the last search
    ''' found (SearchResultsIsEmpty, SearchResultsIsForOneFile).
    ''' </summary>
    Public Class SearchForm
        Inherits System.Windows.Forms.Form

        ''' <summary>True when the last search found nothing.</summary>
        Public Shared Property SearchResultsIsEmpty As Boolean = True
        ''' <summary>True when the last search found exactly one case.</summary>
        Public Shared Property SearchResultsIsForOneFile As Boolean

        Private ReadOnly _ExecuteSearch As ExecuteSearchHandler
        Private ReadOnly _ExplorerViewId As Integer
        Private ReadOnly _SaveSearchUserPreferences As Boolean

        Public ReadOnly SearchFilterControl As New SearchFilterFlowControl() With {.Dock = System.Windows.Forms.DockStyle.Fill}
        Private ReadOnly _SearchButton As New System.Windows.Forms.Button() With {.Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_Search"), .Dock = System.Windows.Forms.DockStyle.Bottom}

        Private Sub New(executeSearch As ExecuteSearchHandler, explorerViewId As Integer, saveSearchUserPreferences As Boolean)
            _ExecuteSearch = executeSearch
            _ExplorerViewId = explorerViewId
            _SaveSearchUserPreferences = saveSearchUserPreferences
            Text = Global.GartaNia.Fundamentals.Label.GetLabel("@Search_AdvancedSearch")
            Size = New Size(480, 560)
            StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            ShowInTaskbar = False
            Controls.Add(SearchFilterControl)
            Controls.Add(_SearchButton)
            AcceptButton = _SearchButton
            AddHandler _SearchButton.Click, Sub(sender As Object, e As EventArgs) RunSearch()
        End Sub

        ''' <summary>
        ''' Opens the search window with the saved search searchCriteriaId (0: the last search when
        ''' loadLastPreference) from the start node on, in the panel settings given; a search runs
        ''' at once when searchImmediately. modal shows the window as a dialog.
        ''' </summary>
        Public Shared Function OpenSearchForm(searchCriteriaId As Integer, executeSearch As ExecuteSearchHandler,
                                              startNodeId As Integer, startNodeType As Global.GartaNia.Fundamentals.Enums.NodeType,
                                              searchFiles As Boolean, searchDocuments As Boolean, showLocation As Boolean,
                                              owner As System.Windows.Forms.IWin32Window, searchFor As String, searchImmediately As Boolean,
                                              explorerViewId As Integer, hideTabs As Boolean, tabAlignment As DevComponents.DotNetBar.eTabStripAlignment,
                                              canResize As Boolean, inDesign As Boolean, saveSearchUserPreferences As Boolean,
                                              loadLastPreference As Boolean, locateIfOne As Boolean,
                                              criteriaType As Global.GartaNia.Fundamentals.Enums.SearchCriteriaType, modal As Boolean) As SearchForm
            Dim form As New SearchForm(executeSearch, explorerViewId, saveSearchUserPreferences)
            With form.SearchFilterControl
                .HideTabs = hideTabs
                .CanResize = canResize
                .InDesign = inDesign
                .LocateIfOne = locateIfOne
                .DisableSearchFilterSearchLocation = Not showLocation
                .SearchCriteriaType(loadLastPreference) = criteriaType
                .SuppressLoadingPreferences = Not loadLastPreference
                If searchCriteriaId > 0 AndAlso Provider IsNot Nothing Then
                    .InitializeSearchControlWithSearchTemplate(Global.GartaNia.Fundamentals.Model.SearchCriteria.LoadById(Provider, searchCriteriaId), Nothing)
                End If
                .SearchOptionsFilterControl.FilesCheckBox.Checked = searchFiles
                .SearchOptionsFilterControl.DocumentsCheckBox.Checked = searchDocuments
                .SetSearchLocation(startNodeId, startNodeType, Nothing)
                If Not String.IsNullOrEmpty(searchFor) Then .SearchText = searchFor
            End With
            If searchImmediately Then form.RunSearch()
            If modal Then
                form.ShowDialog(owner)
            Else
                form.Show(owner)
            End If
            Return form
        End Function

        Private Shared ReadOnly Property Provider As Global.GartaNia.Fundamentals.Model.Provider
            Get
                Return Global.GartaNia.Client.Common.MyApplication.Provider
            End Get
        End Property

        Private Sub RunSearch()
            If _ExecuteSearch Is Nothing Then Return
            Dim e As New SearchEventArgs() With {.ExplorerViewToUseInSearch = _ExplorerViewId, .OpenSearchFormIfNothingFound = True}
            _ExecuteSearch.Invoke(SearchFilterControl, e, _SaveSearchUserPreferences)
            If e.ResultsPresent Then Close()
        End Sub
    End Class

    ''' <summary>
    ''' Lists the saved searches: the user's own (Grid) and those shared with the user
    ''' (SharedGrid). CurrentGrid is the list last used; its context menu deletes the selected
    ''' searches.
    ''' </summary>
    Public Class ListAllSearchesControl
        Inherits BaseClasses.ExplorerBase

        Public ReadOnly Grid As New System.Windows.Forms.DataGridView() With {.Dock = System.Windows.Forms.DockStyle.Fill}
        Public ReadOnly SharedGrid As New System.Windows.Forms.DataGridView() With {.Dock = System.Windows.Forms.DockStyle.Bottom, .Height = 180}
        Private _CurrentGrid As System.Windows.Forms.DataGridView

        Public Sub New()
            For Each g As System.Windows.Forms.DataGridView In New System.Windows.Forms.DataGridView() {Grid, SharedGrid}
                g.ReadOnly = True
                g.AllowUserToAddRows = False
                g.AllowUserToDeleteRows = False
                g.RowHeadersVisible = False
                g.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
                g.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
                g.Columns.Add("NameColumn", Global.GartaNia.Fundamentals.Label.GetLabel("@General_Name"))
                g.Columns.Add("CreatedByColumn", Global.GartaNia.Fundamentals.Label.GetLabel("@General_CreatedBy"))
                g.Columns.Add("LastEditedColumn", Global.GartaNia.Fundamentals.Label.GetLabel("@General_LastEdited"))
                AddHandler g.Enter, Sub(sender As Object, e As EventArgs) _CurrentGrid = CType(sender, System.Windows.Forms.DataGridView)
                AddHandler g.CellDoubleClick, AddressOf Grid_CellDoubleClick
            Next
            Controls.Add(Grid)
            Controls.Add(SharedGrid)
            _CurrentGrid = Grid
        End Sub

        ''' <summary>The list last used (the user's own searches at first).</summary>
        Public ReadOnly Property CurrentGrid As System.Windows.Forms.DataGridView
            Get
                Return _CurrentGrid
            End Get
        End Property

        ''' <summary>The first selected search of the current list; Nothing when none.</summary>
        Public ReadOnly Property SelectedSearchCriteria As Global.GartaNia.Fundamentals.Model.SearchCriteria
            Get
                Dim selected As Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.SearchCriteria) = GetSelectedSearchList(CurrentGrid)
                If selected Is Nothing OrElse selected.Count = 0 Then Return Nothing
                Return selected(0)
            End Get
        End Property

        Public Overrides ReadOnly Property SelectedObject As Object
            Get
                Return SelectedSearchCriteria
            End Get
        End Property

        ''' <summary>Loads both lists again.</summary>
        Public Sub RefreshTables()
            Dim provider As Global.GartaNia.Fundamentals.Model.Provider = Global.GartaNia.Client.Common.MyApplication.Provider
            If provider Is Nothing Then Return
            Dim own As New Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.SearchCriteria)
            For Each criteria As Global.GartaNia.Fundamentals.Model.SearchCriteria In Global.GartaNia.Fundamentals.Model.SearchCriteria.LoadAll(provider)
                If criteria.CreatedBy = provider.UserId Then own.Add(criteria)
            Next
            FillGrid(Grid, own)
            FillGrid(SharedGrid, Global.GartaNia.Fundamentals.Model.SearchCriteria.LoadAllSharedForUser(provider))
        End Sub

        Private Shared Sub FillGrid(grid As System.Windows.Forms.DataGridView, list As IEnumerable(Of Global.GartaNia.Fundamentals.Model.SearchCriteria))
            grid.Rows.Clear()
            If list Is Nothing Then Return
            For Each criteria As Global.GartaNia.Fundamentals.Model.SearchCriteria In list
                Dim index As Integer = grid.Rows.Add(criteria.Name, criteria.CreatedBy_DisplayName, criteria.LastEdited_LocalTime)
                grid.Rows(index).Tag = criteria
            Next
        End Sub

        ''' <summary>A double-clicked saved search runs, its filters in the search tab's filter panel and its hits listed (the main window's ExecuteSearchBySearchCriteria).</summary>
        Private Sub Grid_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs)
            Dim grid As System.Windows.Forms.DataGridView = CType(sender, System.Windows.Forms.DataGridView)
            If e.RowIndex < 0 OrElse e.RowIndex >= grid.Rows.Count Then Return
            Dim criteria As Global.GartaNia.Fundamentals.Model.SearchCriteria = TryCast(grid.Rows(e.RowIndex).Tag, Global.GartaNia.Fundamentals.Model.SearchCriteria)
            If criteria IsNot Nothing Then My.MyApplication.ExplorerManager.ExecuteSearchBySearchCriteria(criteria, True)
        End Sub

        ''' <summary>The searches selected in grid, in the order of the rows.</summary>
        Public Function GetSelectedSearchList(grid As System.Windows.Forms.DataGridView) As Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.SearchCriteria)
            Dim list As New Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.SearchCriteria)
            If grid Is Nothing Then Return list
            For Each rowIndex As Integer In GetSortedRowIndexList(grid.SelectedRows)
                Dim criteria As Global.GartaNia.Fundamentals.Model.SearchCriteria = TryCast(grid.Rows(rowIndex).Tag, Global.GartaNia.Fundamentals.Model.SearchCriteria)
                If criteria IsNot Nothing Then list.Add(criteria)
            Next
            Return list
        End Function

        ''' <summary>The context menu of the selected rows, under the current row.</summary>
        Public Sub BuildAndShowContextMenuForSelectedRow()
            Dim grid As System.Windows.Forms.DataGridView = CurrentGrid
            If grid Is Nothing OrElse grid.SelectedRows.Count = 0 Then Return
            Dim menu As New System.Windows.Forms.ContextMenuStrip()
            Dim deleteItem As System.Windows.Forms.ToolStripItem = menu.Items.Add(Global.GartaNia.Fundamentals.Label.GetLabel("@General_Delete"))
            Dim provider As Global.GartaNia.Fundamentals.Model.Provider = Global.GartaNia.Client.Common.MyApplication.Provider
            deleteItem.Enabled = grid Is Me.Grid
            AddHandler deleteItem.Click,
                Sub(sender As Object, e As EventArgs)
                    For Each criteria As Global.GartaNia.Fundamentals.Model.SearchCriteria In GetSelectedSearchList(grid)
                        criteria.Delete()
                    Next
                    RefreshTables()
                End Sub
            Dim rowBounds As Rectangle = grid.GetRowDisplayRectangle(grid.SelectedRows(0).Index, False)
            menu.Show(grid, New Point(rowBounds.Left + 20, rowBounds.Bottom))
        End Sub
    End Class

End Namespace
