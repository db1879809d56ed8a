' The full-text search result list of the main window, written from its callers in this part: runs
' the search of the search filter (a page at a time) through the provider and lists the results.
Namespace UserInterface.Search

    ''' <summary>
    ''' The details of the selected search result (its name and, with labels, its summary).
    ''' </summary>
    Public Class SearchResultListItem
        Inherits UserControl

        Private ReadOnly _Label As New System.Windows.Forms.Label() With {.Dock = DockStyle.Fill}

        Public Sub New(result As Fundamentals.Model.SearchResult)
            Me.Result = result
            Height = 60
            Controls.Add(_Label)
            SetLabels(False)
        End Sub

        Public ReadOnly Property Result As Fundamentals.Model.SearchResult

        ''' <summary>Shows the name; with showDetails also the summary and the last edit.</summary>
        Public Sub SetLabels(showDetails As Boolean)
            _Label.Text = If(showDetails,
                String.Format("{0}{1}{2}{1}{3} {4:g}", Result.DisplayName, Environment.NewLine, Result.Summary, Client.Label.GetLabel("@General_LastEdited"), Result.LastEdited_LocalTime),
                Result.DisplayName)
        End Sub
    End Class

    Partial Public Class SearchResults

        Private ReadOnly _DetailsPanel As New Panel() With {.Dock = DockStyle.Bottom, .Height = 64}

        Public Sub New(searchPreferences As Fundamentals.Model.Preferences.SearchUserPreferences)
            Me.SearchPreferences = searchPreferences
            AddColumn("DisplayName", "@General_Name", True)
            AddColumn("Relevance", "@Search_Relevance")
            AddColumn("LastEdited_LocalTime", "@General_LastEdited")
            Controls.Add(_DetailsPanel)
        End Sub

        Public Property SearchPreferences As Fundamentals.Model.Preferences.SearchUserPreferences
        Public Property SearchFilter As Fundamentals.Model.SearchFilter.SearchFilter
        ''' <summary>The search last run (its page and whether more results are present).</summary>
        Public ReadOnly Property Search As Fundamentals.Model.Search
        Public ReadOnly Property TotalFound As Integer
        Public Property SearchEngineTime As Long
        Public Property SQLServerTime As Long
        Public Property WebServerNetworkTime As Long
        Public Property UITime As Long

        Public ReadOnly Property ItemCount As Integer
            Get
                Return RowsCount
            End Get
        End Property

        ''' <summary>The details view of the selected result; Nothing when none is selected.</summary>
        Public ReadOnly Property SelectedSearchItem As SearchResultListItem
            Get
                Return _DetailsPanel.Controls.OfType(Of SearchResultListItem)().FirstOrDefault()
            End Get
        End Property

        ''' <summary>Runs the search for the page (1-based) and lists its results; the number found in all.</summary>
        Public Function ExecSearch(pageNumber As Integer, firstItemIndex As Integer, isQuickSearch As Boolean) As Integer
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            If provider Is Nothing OrElse SearchPreferences Is Nothing Then Return 0
            _Search = Fundamentals.Model.Search.Create(provider, SearchPreferences, SearchFilter,
                                                       Global.GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.GetLocalOffsetHoursSummer(),
                                                       Global.GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.GetLocalOffsetHoursWinter())
            _Search.CurrentPage = Math.Max(1, pageNumber)
            SetItems(_Search.Execute())
            Dim statistics As Fundamentals.Model.SearchResult = _Search.GetStatistics()
            If statistics IsNot Nothing Then
                _TotalFound = statistics.TotalFound
                _Search.MoreResultsPresent = statistics.MoreResultsPresent
                _Search.PageCount = statistics.PageCount
                SearchEngineTime = statistics.SearchEngineTime
                SQLServerTime = statistics.SQLServerTime
                WebServerNetworkTime = statistics.WebServerNetworkTime
            Else
                _TotalFound = RowsCount
            End If
            ' The page, items and sort boxes follow the search; the page buttons the page now selected.
            My.MyApplication.ExplorerManager.Search_LoadComboBoxes(SearchPreferences, _Search)
            My.Application.GartaNiaExplorer.CheckSearchButtons()
            Return _TotalFound
        End Function

        ''' <summary>Empties the list.</summary>
        Public Sub Clear()
            SetItems(Nothing)
            _TotalFound = 0
            _DetailsPanel.Controls.Clear()
        End Sub

        Protected Overrides Sub OnGridSelectionChanged()
            If _DetailsPanel Is Nothing Then Return
            _DetailsPanel.Controls.Clear()
            If SelectedItem IsNot Nothing Then _DetailsPanel.Controls.Add(New SearchResultListItem(SelectedItem) With {.Dock = DockStyle.Fill})
        End Sub

        Public Sub ShowFirstItemDetailes()
            If RowsCount = 0 Then Return
            SelectRow(0)
            SelectedSearchItem?.SetLabels(True)
        End Sub

        Public Sub ShowFirstItemPropertiesDialog()
            ShowFirstItemDetailes()
        End Sub

        ''' <summary>Shows the details of the selected result again.</summary>
        Public Sub UpdatePreviewMode()
            OnGridSelectionChanged()
        End Sub
    End Class

End Namespace
