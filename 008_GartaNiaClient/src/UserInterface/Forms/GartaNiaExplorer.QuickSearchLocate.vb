' Handles what happens after a quick search finds something, and runs the search tab of the
' ribbon. A found document or file is located in the organisation tree and its grid explorer, or
' its properties are opened, depending on a user setting. Deleted or discarded items get an
' information message, and permission failures end the running progress before their message box.
' The view buttons, the view combo box and the sort combo share state through DetailedSearchView,
' SearchResultViewId (-1 list, -2 detailed, a saved view's id otherwise), SuppressSearch and
' AreEventsAllowed. FillSearchResultViewComboBox puts the detailed entry at index 0 and the list
' entry at index 1, and SelectSearchResultViewItem falls back to that index. The theme handlers
' preview, apply and store the ribbon style and tint.
Imports DevComponents.DotNetBar
Imports GartaNia.Client.ActionModel
Imports GartaNia.Client.App
Imports GartaNia.Client.Common
Imports GartaNia.Client.UserInterface.Search
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Users

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits GartaNia.Client.UserInterface.BaseClasses.FormBase

#Region " Locate document in explorer and show property "

#Region " DAILY MAIL ONLY "

    ''' <summary>
    ''' Returns False without locating anything when the document is Nothing or is not a daily mail
    ''' document still waiting to be journalized. Otherwise it checks view permission: if allowed,
    ''' the result comes from LocateDocumentInDailyMailExplorer; if not, the progress is ended and
    ''' the reason is shown, and the result is False.
    ''' </summary>
    Public Function LocateDocumentAsDailyMail(ByVal progress As RunningProcess, ByVal document As GartaNia.Fundamentals.Model.Document) As Boolean
        If document Is Nothing OrElse document.IsNotJournalizedDailyMailDocument = False Then Return False

        Dim reasonViewForbidden As DocumentAction.ReasonForbiddenShow = DocumentAction.CanViewDocument(document)

        If reasonViewForbidden = DocumentAction.ReasonForbiddenShow.None Then
            Return LocateDocumentInDailyMailExplorer(document)
        Else
            ' Here progress may be Nothing and is checked before use.
            If progress IsNot Nothing Then
                progress.EndIfProgressRunning()
            End If

            ShowMessageForNotAllowedDocument(document, reasonViewForbidden)

            Return False
        End If
    End Function

#End Region

#End Region

    ''' <summary>
    ''' Shows one information message for a deleted document, or else for a document waiting in the
    ''' discarding recycle bin, and nothing in any other case, including a Nothing document.
    ''' Whenever a message is shown, progress.EndIfProgressRunning is called with no Nothing check,
    ''' so callers pass a progress object.
    ''' </summary>
    Public Sub QuickSearchShowMsgDocumentDeleted(ByVal document As GartaNia.Fundamentals.Model.Document, ByVal progress As RunningProcess)
        Dim UserDisplayName As String
        Dim DeleteDate As String

        If document IsNot Nothing AndAlso document.Deleted Then
            UserDisplayName = String.Empty
            ' The deleter's name comes from the loaded DeletedBy object first. Only when that is
            ' missing and DeletedById is positive is it loaded from the user cache. If neither
            ' gives a user, the name stays empty.
            If document.DeletedBy IsNot Nothing Then
                UserDisplayName = document.DeletedBy.DisplayName
            ElseIf document.DeletedById > 0 Then
                Dim deletedByUser As UserInformation = CacheHelperFunctions.UserCache.UserInformationCache_LoadById(MyApplication.Provider, document.DeletedById)
                If deletedByUser IsNot Nothing Then UserDisplayName = deletedByUser.DisplayName
            End If

            ' Combines the long local date with a 24-hour time. For example, a deletion at 14:05
            ' local time gives the long date text followed by " 14:05".
            DeleteDate = document.DeletedDate_LocalTime.ToLongDateString & Space(1) & document.DeletedDate_LocalTime.ToString("HH:mm")
            Dim caseTypeText As String = String.Empty

            ' Template documents use the template label as returned; every other type uses the
            ' document label in lower case.
            If document.Type = Fundamentals.Enums.DocumentType.TemplateDocument Then
                caseTypeText = Label.GetLabel("@general_template")
            Else
                caseTypeText = Label.GetLabel("@General_Document").ToLower
            End If

            ' These values are passed to the label lookup in this order. Reordering them changes
            ' which value lands where in the message.
            Dim sections() As String = {caseTypeText, document.Title, UserDisplayName, DeleteDate}
            Dim msg As String = Label.GetLabel("@General_DocumentDeteletedByUser", sections)

            progress.EndIfProgressRunning()
            MsgBox(msg, _
                        MsgBoxStyle.Information, _
                        Label.GetLabel("@DocumentAction_DocumentWasDeleted"), Nothing)
        Else
            ' The discarding-bin message carries only the title and the long date of the automatic
            ' discard, with no time and no user.
            If document IsNot Nothing AndAlso document.InDiscardingRecycleBin Then
                DeleteDate = document.AutomaticDiscardedDate.ToLongDateString

                Dim sections() As String = {document.Title, DeleteDate}
                Dim msg As String = Label.GetLabel("@General_DocumentLocatedinDiscardingBin", sections)

                progress.EndIfProgressRunning()
                MsgBox(msg, _
                            MsgBoxStyle.Information, _
                            Label.GetLabel("@DocumentAction_DocumentWasDeleted"), Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the discarding-bin message only when the file is discarded and does nothing otherwise.
    ''' The file itself and, when the message is shown, progress are used without a Nothing check.
    ''' </summary>
    Private Sub QuickSearchShowMsgFileDeleted(ByVal file As Fundamentals.Model.File, ByVal progress As RunningProcess)
        If file.Discarded Then
            Dim DeleteDate As String = file.AutomaticDiscardedDate.ToLongDateString
            Dim sections() As String = {file.Title, DeleteDate}
            Dim msg As String = Label.GetLabel("@General_ProjectLocatedInDiscardingBin", sections)

            progress.EndIfProgressRunning()
            MsgBox(msg, _
                        MsgBoxStyle.Information, _
                        Label.GetLabel("@General_ProjectWasDeleted"), Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Builds the tree path from the root down to the document and, if the organisation tree
    ''' exists, clears its selection and opens the tree at the document's parent. Documents in a
    ''' Media folder are then located through LocateMediaItem; any other document is selected in the
    ''' grid explorer, and the organisation tab is checked. The path is returned even when the tree
    ''' is Nothing, so callers can still use it.
    ''' </summary>
    Private Function LocateDocumentSearchResultItem(ByVal document As GartaNia.Fundamentals.Model.Document) As GartaNiaObjectList(Of NodeBase)
        Dim documentNodePath As GartaNiaObjectList(Of NodeBase) = GartaNia.Fundamentals.Model.Nodes.NodeBase.GetTreePath(My.MyApplication.Provider, document.Id, NodeType.Document, NodeType.Document)

        If OUTree IsNot Nothing Then
            OUTree.DeselectNode(OUTree.SelectedNode, DevComponents.AdvTree.eTreeAction.Code)
            ' The tree is expanded to the parent node given by document.ParentId, and the document
            ' is picked out afterwards in the grid or media view.
            OUTree.LocateNode(documentNodePath, NodeType.File, document.ParentId)

            ' Keeps the enum's default value when the parent is not a folder or the folder cannot
            ' be loaded. Only a loaded folder's type can select the media branch.
            Dim parentFolderType As GartaNia.Fundamentals.Model.FileFolder.FolderTypes

            If document.ParentType = NodeType.Folder Then
                Dim parentFolder As GartaNia.Fundamentals.Model.FileFolder

                parentFolder = Fundamentals.Model.FileFolder.LoadById(My.MyApplication.Provider, document.ParentId, False)

                If parentFolder IsNot Nothing Then
                    parentFolderType = parentFolder.FolderType
                End If
            End If

            If parentFolderType = Fundamentals.Model.FileFolder.FolderTypes.Media Then
                LocateMediaItem(document.Id, NodeType.Document, False)
            Else
                If OUTreeExplorer IsNot Nothing Then
                    OUTreeExplorer.Visible = True
                    OUTreeExplorer.Focus()
                    LocateGridItem(document.Id, NodeType.Document, documentNodePath, False, -1)
                End If

                ActiveForm = Me

                OrganizationButtonItem.Checked = True
            End If
        End If

        Return documentNodePath
    End Function

    ''' <summary>
    ''' Does nothing when there is no organisation tree or the file's tree path is Nothing or empty.
    ''' If the user may not view the nodes on the path, it ends the progress, shows a permission
    ''' message and stops. Otherwise it selects the file in the tree, switches to the organisation
    ''' tab if needed and selects the file's row in the grid explorer.
    ''' </summary>
    Private Sub LocateFileSearchResultItem(ByVal fileId As Integer, ByVal progress As RunningProcess)
        Dim fileNodePath As GartaNiaObjectList(Of NodeBase)

        If OUTree IsNot Nothing Then
            fileNodePath = GartaNia.Fundamentals.Model.Nodes.NodeBase.GetTreePath(My.MyApplication.Provider, fileId, NodeType.File, NodeType.File)

            If fileNodePath IsNot Nothing AndAlso fileNodePath.Count <> 0 Then
                If Not CommonFunctions.CheckPermissionsToViewNodeList(fileNodePath) Then
                    If progress IsNot Nothing Then
                        progress.EndIfProgressRunning()
                    End If

                    MsgBox(Label.GetLabel("@GartaNiaExplorer_NoPermissionViewFileOrDepartment"), MsgBoxStyle.Information, Label.GetLabel("@GartaNiaExplorer_ConflictWithPermissions"), Nothing)
                    Return
                End If

                ' Hides the back button when the tree node is a search result, before the tree is
                ' moved to the file's real position.
                If Common.MyApplication.ExplorerManager.OUTree.NodeIsSearchResult Then
                    OUTreeExplorer.HideBackToOUButton()
                End If

                If StartButton.Expanded Then
                    StartButton.Expanded = False
                End If

                OUTree.LocateNode(fileNodePath, NodeType.File, fileId)

                If OUTreeExplorer IsNot Nothing Then
                    ' The tab is activated and the explorer placed only when the organisation tab
                    ' is not already checked; the tab is marked checked at the end in every case.
                    If Not CBool(OrganizationButtonItem.Checked) Then
                        ActivateOrgTab()
                        HideExplorerInDocumentArea(OUTreeExplorer)
                    End If

                    OUTreeExplorer.Visible = True
                    OUTreeExplorer.Focus()
                    LocateGridItem(fileId, NodeType.File, fileNodePath, False, -1)
                End If

                ActiveForm = Me
                OrganizationButtonItem.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The progress is ended before any outcome, so it is closed whether a message or the details
    ''' action follows. A missing file always gets the not-found message, even without permission.
    ''' An existing file without the OpenProjectProperties permission gets a message with its
    ''' number. Only an existing, permitted file runs the FileDetails action.
    ''' </summary>
    Private Sub ShowPropertyFileSearchResultItem(ByVal fileId As Integer, ByVal progress As RunningProcess)
        Dim currentFile As Fundamentals.Model.File = Fundamentals.Model.File.LoadById(Common.MyApplication.Provider, fileId, False, False, True, True, False, False)
        Dim hasPermissionToPropertyFile As Boolean = CommonFunctions.FilePermission(fileId).HasPermission(Fundamentals.Enums.[Function].OpenProjectProperties)

        If progress IsNot Nothing Then
            progress.EndIfProgressRunning()
        End If

        If Not hasPermissionToPropertyFile AndAlso currentFile IsNot Nothing Then
            Dim sections() As String = {currentFile.Number}
            Dim noPermsMsg As String = Label.GetLabel("@GartaNiaExplorer_NoPermissionToSeeFile", sections)
            MsgBox(noPermsMsg, MsgBoxStyle.Information, Label.GetLabel("@GartaNiaExplorer_ConflictWithPermissions"), Nothing)
            Return
        End If

        If currentFile IsNot Nothing Then
            Dim fileDetailsAction As New FileAction

            ' The action is wired to the same tree and explorer used for locating, with the file
            ' already loaded, so the details view can use it directly. ParentId is taken from the
            ' file's RefNodeId.
            fileDetailsAction.Job = Fundamentals.Enums.Job.FileDetails
            fileDetailsAction.Tree = OUTree
            fileDetailsAction.Explorer = OUTreeExplorer
            fileDetailsAction.OpenerType = GartaNia.Client.ActionModel.Action.OpenerType.Default
            fileDetailsAction.Id = currentFile.Id
            fileDetailsAction.Type = NodeType.File
            fileDetailsAction.Name = currentFile.Title
            fileDetailsAction.ParentId = currentFile.RefNodeId
            fileDetailsAction.CurrentFile = currentFile

            Dim actionToRun As GartaNia.Client.ActionModel.Action = New GartaNia.Client.ActionModel.Action(fileDetailsAction)

            actionToRun.Execute()
        Else
            MsgBox(Label.GetLabel("@General_CaseNotFound"), MsgBoxStyle.OkOnly, "GartaNia", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Reads the setting that chooses what a single search hit should do, as a drop-down item
    ''' value.
    ''' </summary>
    Public Function GetSearchResultBehaviourForOneItem() As Setting.SettingDropDownItemNew
        Return CType(GartaNia.Fundamentals.Model.Settings.AllSettings(Setting.SettingEnum.SearchResultOnlyOneResultAction).Value, Setting.DropDownValueNew).Value(Setting.TypeSetting.ItemValue)
    End Function

    ''' <summary>
    ''' Performs the same setting lookup as GetSearchResultBehaviourForOneItem and dispatches on it.
    ''' Locating in the explorer and opening properties are the only handled values; any other value
    ''' does nothing.
    ''' </summary>
    Public Sub LocateOrShowPropertyFileSearchResultItem(ByVal fileId As Integer, ByVal progress As RunningProcess)
        Select Case CType(GartaNia.Fundamentals.Model.Settings.AllSettings(Setting.SettingEnum.SearchResultOnlyOneResultAction).Value, Setting.DropDownValueNew).Value(Setting.TypeSetting.ItemValue)
            Case Setting.SettingDropDownItemNew.ShowExplorerToFile
                LocateFileSearchResultItem(fileId, progress)
            Case Setting.SettingDropDownItemNew.ShowPropertyFile
                ShowPropertyFileSearchResultItem(fileId, progress)
        End Select
    End Sub

    ''' <summary>
    ''' An empty search string returns True without searching. searchData is read for its Length
    ''' first, so it cannot be Nothing. This overload also passes the identity search flag on to
    ''' QuickSearch.
    ''' </summary>
    Public Overloads Function ParseQuickSearchData(ByVal documentSearch As Boolean, ByVal fileSearch As Boolean, ByVal identitySearch As Boolean, ByVal searchData As String, Optional ByVal askQickSearch As Boolean = False, Optional ByVal isSearchtabMode As Boolean = True) As Boolean
        If searchData.Length = 0 Then Return True
        Return QuickSearch(documentSearch, fileSearch, identitySearch, searchData, askQickSearch, isSearchtabMode)
    End Function

    ''' <summary>
    ''' Same as the overload above, without the identity search flag.
    ''' </summary>
    Public Overloads Function ParseQuickSearchData(ByVal documentSearch As Boolean, ByVal fileSearch As Boolean, ByVal searchData As String, Optional ByVal askQickSearch As Boolean = False, Optional ByVal isSearchtabMode As Boolean = True) As Boolean
        If searchData.Length = 0 Then Return True
        Return QuickSearch(documentSearch, fileSearch, searchData, askQickSearch, isSearchtabMode)
    End Function

#Region " Search tab button event handlers "

    ''' <summary>
    ''' Switches to the built-in list view by setting id -1 and selecting the list entry in the
    ''' combo box while search is suppressed. The search is rerun only if there is a filter control,
    ''' the all-searches list is not shown, a detailed result exists to convert, and criteria-type
    ''' suppression is off.
    ''' </summary>
    Private Sub SearchListViewButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SearchListViewButtonItem.Click
        DetailedSearchView = False
        SearchResultViewId = -1
        _SearchResultViewName = String.Empty

        SetSearchResultView(LIST_SEARCH_RESULT_VIEW_INDEX)

        SuppressSearch = False

        If Not SearchFilterFlowControl Is Nothing AndAlso Not SearchListAllButtonItem.Checked AndAlso ExistDetailSearchResult AndAlso Not SupressSearchOnSearchCriteriaTypeChange Then ChangeSearch()
    End Sub

    ''' <summary>
    ''' Mirror of the list button for the built-in detailed view (id -2). It reruns only when a list
    ''' result exists and does not check for a filter control.
    ''' </summary>
    Private Sub SearchDetailedViewButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SearchDetailedViewButtonItem.Click
        DetailedSearchView = True
        SearchResultViewId = -2
        _SearchResultViewName = String.Empty

        SetSearchResultView(DETAILED_SEARCH_RESULT_VIEW_INDEX)

        If Not SearchListAllButtonItem.Checked AndAlso ExistListSearchResult AndAlso Not SupressSearchOnSearchCriteriaTypeChange Then ChangeSearch()
    End Sub

    Private Sub SyncronizeSearchPreviewButtonState()
        If Not SearchResults Is Nothing Then SearchResults.UpdatePreviewMode()
    End Sub

#End Region

    ''' <summary>
    ''' A view button is bold only when both the flag and the id match its built-in view. For
    ''' example, with a saved view (positive id), neither button is bold. The items-per-page
    ''' controls and the navigation bar are shown only in the detailed view.
    ''' </summary>
    Private Sub SetSearchRibbon()
        SearchDetailedViewButtonItem.FontBold = (DetailedSearchView = True) And (SearchResultViewId = -2)
        SearchListViewButtonItem.FontBold = (DetailedSearchView = False) And (SearchResultViewId = -1)

        ItemsPerPageLabel.Visible = DetailedSearchView
        ItemsComboBox.Visible = DetailedSearchView

        ' Each call shifts the navigation bar one pixel to the left of its current position.
        SearchNavigationRibbonBar.Location = New Point(SearchNavigationRibbonBar.Location.X - 1, SearchNavigationRibbonBar.Location.Y)

        SearchNavigationRibbonBar.Visible = DetailedSearchView
        ' The containers are resized before the settings bar, because the minimum width below is
        ' computed from their current widths.
        SearchListViewContainer.RecalcSize()
        SearchListViewContainer.Refresh()
        SearchViewRibbonBar.RecalcLayout()
        SearchViewRibbonBar.AutoSyncSize()
        SearchViewRibbonBar.Refresh()
        SearchRibbonBar.RecalcLayout()
        SearchRibbonBar.AutoSyncSize()
        SearchRibbonBar.Refresh()
        SearchNavigationRibbonBar.RecalcLayout()
        SearchNavigationRibbonBar.AutoSyncSize()
        SearchNavigationRibbonBar.Refresh()
        ItemsPerPageContainer.RecalcSize()
        ItemsPerPageContainer.Refresh()
        SearchResultSortSettingContainer.RecalcSize()
        SearchResultSortSettingContainer.Refresh()
        SearchResultNumberSettingContainer.RecalcSize()
        SearchResultNumberSettingContainer.Refresh()

        If DetailedSearchView Then
            ' Minimum width is the sum of the three container widths plus twice the left margin
            ' plus 4. For example, widths 120, 90 and 80 with a margin of 3 give 120+90+80+6+4 =
            ' 300. The height is 0, so only the width is constrained.
            SearchSettingsRibbonBar.MinimumSize = New Size(ItemsPerPageContainer.Size.Width + SearchResultSortSettingContainer.Size.Width + SearchResultNumberSettingContainer.Size.Width + (SearchSettingsRibbonBar.Margin.Left * 2) + 4, 0)
        Else
            ' In the list view, the items-per-page container is left out of the sum, and the bar's
            ' size is set as well as its minimum.
            SearchSettingsRibbonBar.MinimumSize = New Size(SearchResultSortSettingContainer.Size.Width + SearchResultNumberSettingContainer.Size.Width + (SearchSettingsRibbonBar.Margin.Left * 2) + 4, 0)
            SearchSettingsRibbonBar.Size = New Size(SearchResultSortSettingContainer.Size.Width + SearchResultNumberSettingContainer.Size.Width + (SearchSettingsRibbonBar.Margin.Left * 2) + 4, 0)
        End If

        SearchSettingsRibbonBar.RecalcLayout()
        SearchSettingsRibbonBar.AutoSyncSize()
        SearchSettingsRibbonBar.Refresh()

        MainRibbon.RecalcLayout()
        MainRibbon.Refresh()

        Me.Refresh()

        Me.TopMost = False
    End Sub

    ''' <summary>
    ''' Start a search if the criteria type is changed
    ''' </summary>
    Private Sub ChangeSearch()
        RunSearch(False, True, "", True)
    End Sub

    ''' <summary>
    ''' Change the index of the item selected in the search result view combo box.
    ''' </summary>
    ''' <remarks>
    ''' Note that events are suppressed while this is done.
    ''' </remarks>
    Private Sub SetSearchResultView(ByVal newIndex As Integer)
        ' Both flags are raised for the change and restored in Finally, even if setting the index
        ' throws; any exception is discarded. The index is applied only if it does not exceed the
        ' last item's index.
        SuppressSearch = True
        AreEventsAllowed = False

        Try
            If SearchResultViewComboBox.Items.Count - 1 >= newIndex Then
                SearchResultViewComboBox.SelectedIndex = newIndex
            End If
        Catch
        Finally
            SuppressSearch = False
            AreEventsAllowed = True
        End Try
    End Sub

#Region " Search tab item event handlers "

    ''' <summary>
    ''' Passing the current Checked value as the disable argument inverts it, so each click flips
    ''' the state. The navigation toggle and the branch below then read the new value.
    ''' </summary>
    Private Sub SearchListAllButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SearchListAllButtonItem.Click
        EnableAllSearchesButton(SearchListAllButtonItem.Checked)

        ToggleSearchNavigationAndSortingOptions()

        If SearchListAllButtonItem.Checked Then
            ShowAllSearches()
        Else
            ShowSearchFilter(True)
        End If
    End Sub

    ''' <summary>
    ''' The all-searches control is created, docked and added to the document area only the first
    ''' time. Its tables are refreshed on every call before it is shown.
    ''' </summary>
    Private Sub ShowAllSearches()
        If AllSearches Is Nothing Then
            AllSearches = New ListAllSearchesControl
            AllSearches.Dock = DockStyle.Fill

            AddSearchToDocumentArea(AllSearches)
        End If

        AllSearches.RefreshTables()

        HideExplorerInDocumentArea(AllSearches)
        AllSearches.Show()
    End Sub

    ''' <summary>
    ''' The parameter is inverted: True unchecks the button and shows the "list all" text, and False
    ''' checks it and shows the "hide" text. The ribbon's minimum width is fixed at its size after
    ''' relayout, before SetSearchRibbon recalculates the rest.
    ''' </summary>
    Public Sub EnableAllSearchesButton(ByVal disable As Boolean)
        SearchListAllButtonItem.Checked = Not disable

        If SearchListAllButtonItem.Checked Then
            SearchListAllButtonItem.Text = Label.GetLabel("@Search_HideAllMySearches")
        Else
            SearchListAllButtonItem.Text = Label.GetLabel("@Search_ListAllMySearches")
        End If

        SearchRibbonBar.RecalcLayout()
        SearchRibbonBar.AutoSyncSize()
        SearchRibbonBar.Refresh()

        SearchRibbonBar.MinimumSize = New Size(SearchRibbonBar.Size.Width, 0)

        SetSearchRibbon()
    End Sub

    ''' <summary>
    ''' Returns early when the combo box has no parent. Otherwise it rebuilds the list as built-in
    ''' detailed (-2) at index 0, built-in list (-1) at index 1, then saved search result views in
    ''' load order. It reselects SearchResultViewId with AreEventsAllowed off, falling back to the
    ''' list entry when the id is not found.
    ''' </summary>
    Public Sub FillSearchResultViewComboBox()
        If SearchResultViewComboBox.Parent Is Nothing Then Return

        SearchResultViewComboBox.Items.Clear()

        Dim searchResultViewDetailed As ExplorerView = ExplorerView.Create(MyApplication.Provider)
        searchResultViewDetailed.ExplorerViewId = -2
        searchResultViewDetailed.DisplayName = Label.GetLabel("@General_DefaultDetailedView")
        Dim searchResultViewList As ExplorerView = ExplorerView.Create(MyApplication.Provider)
        searchResultViewList.ExplorerViewId = -1
        searchResultViewList.DisplayName = Label.GetLabel("@General_DefaultListView")

        SearchResultViewComboBox.Items.Add(searchResultViewDetailed)
        SearchResultViewComboBox.Items.Add(searchResultViewList)

        Dim searchResultViews As GartaNiaObjectList(Of ExplorerView) = ExplorerView.LoadByNodeType(MyApplication.Provider, ExplorerView.ExplorerViewType.SearchResult, NodeType.Search, True, False)
        Dim i As Integer

        If Not searchResultViews Is Nothing Then
            For i = 0 To searchResultViews.Count - 1
                SearchResultViewComboBox.Items.Add(searchResultViews(i))
            Next i
        End If

        SearchResultViewComboBox.DisplayMember = "DisplayName"

        AreEventsAllowed = False

        SelectSearchResultViewItem(SearchResultViewId)

        AreEventsAllowed = True
    End Sub

    ''' <summary>
    ''' Stores the chosen view's id and name and copies them to the filter control, then adjusts the
    ''' sort combo. The built-in entries are routed through their button click handlers, and the
    ''' detailed click is raised only when not already detailed. A saved view clears
    ''' DetailedSearchView. If nothing is selected, the cast result is Nothing, the dereference
    ''' throws, and the handler only logs.
    ''' </summary>
    Private Sub SearchResultViewComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SearchResultViewComboBox.SelectedIndexChanged
        Try
            Dim searchResultView As ExplorerView = CType(SearchResultViewComboBox.SelectedItem, ExplorerView)

            SearchResultViewId = searchResultView.ExplorerViewId
            _SearchResultViewName = searchResultView.DisplayName

            If Not SearchFilterFlowControl Is Nothing Then
                SearchFilterFlowControl.SearchResultViewId = SearchResultViewId
                SearchFilterFlowControl.SearchResultViewName = SearchResultViewName
            End If

            ApplyCustomSorting(searchResultView)

            If SearchResultViewComboBox.SelectedIndex = DETAILED_SEARCH_RESULT_VIEW_INDEX Then ' Detailed search view
                If Not DetailedSearchView Then SearchDetailedViewButtonItem.RaiseClick(eEventSource.Code)
            ElseIf SearchResultViewComboBox.SelectedIndex = LIST_SEARCH_RESULT_VIEW_INDEX Then
                SearchListViewButtonItem.RaiseClick(eEventSource.Code)
            Else
                DetailedSearchView = False
            End If

            SetSearchRibbon()

            ' Index 0 is left out here. A rerun happens only when the all-searches list is hidden,
            ' a result of either kind exists and criteria-type suppression is off.
            If SearchResultViewComboBox.SelectedIndex >= 1 AndAlso Not SearchListAllButtonItem.Checked Then
                If ExistDetailSearchResult OrElse ExistListSearchResult Then
                    If Not SupressSearchOnSearchCriteriaTypeChange Then ChangeSearch()
                End If
            End If
        Catch ex As Exception
            LogException.LogFromClient(Common.MyApplication.Provider, ex.ToString, True)
        End Try
    End Sub

    ''' <summary>
    ''' Saved views (id greater than 0) need ComboItem6 in the sort combo and select index 9;
    ''' built-in views remove it. The item is added before index 9 is selected, and the selection is
    ''' moved to 0 before the item is removed, so the selected index always points at an existing
    ''' item.
    ''' </summary>
    Private Sub ApplyCustomSorting(ByVal searchResultView As ExplorerView)
        Try
            SuppressSearch = True

            Dim ComboItem As ComboBoxItem = SortComboBox

            If searchResultView.ExplorerViewId > 0 Then
                ' Add the custom sort option before applying the selection
                If Not ComboItem.Items.Contains(ComboItem6) Then
                    ComboItem.Items.Add(ComboItem6)
                End If

                ComboItem.SelectedIndex = 9
            Else
                If ComboItem.SelectedIndex = 9 Then
                    ComboItem.SelectedIndex = 0
                End If

                If ComboItem.Items.Contains(ComboItem6) Then
                    ComboItem.Items.Remove(ComboItem6)
                End If
            End If

            ComboItem = Nothing

            SuppressSearch = False
        Catch ex As Exception
            LogException.LogFromClient(Common.MyApplication.Provider, ex.ToString, True)
        End Try
    End Sub

    ''' <summary>
    ''' Selects the first entry whose ExplorerViewId equals the given id. If none matches, it
    ''' selects index 1. It does nothing if the combo box has no parent or no items.
    ''' </summary>
    Public Sub SelectSearchResultViewItem(ByVal searchResultViewId As Integer)
        If SearchResultViewComboBox.Parent Is Nothing OrElse SearchResultViewComboBox.Items.Count <= 0 Then Return

        Dim i As Integer

        For i = 0 To SearchResultViewComboBox.Items.Count - 1
            If CType(SearchResultViewComboBox.Items(i), ExplorerView).ExplorerViewId = searchResultViewId Then
                SearchResultViewComboBox.SelectedIndex = i
                Return
            End If
        Next i

        '#1 item is always the default list view
        SearchResultViewComboBox.SelectedIndex = 1
    End Sub

#End Region

    ''' <summary>
    ''' Is used to change the state of the navigation of the search when switching List all searches ON and OFF
    ''' </summary>
    Private Sub ToggleSearchNavigationAndSortingOptions()
        ' Reads the button state after EnableAllSearchesButton has changed it. The items, sort and
        ' navigation controls are enabled only while the all-searches list is hidden.
        If SearchFilterFlowControl Is Nothing Then Return

        Dim enadled As Boolean = Not SearchListAllButtonItem.Checked

        ItemsComboBox.Enabled = enadled
        SortComboBox.Enabled = enadled
        SearchNavigationRibbonBar.Enabled = enadled
    End Sub

    ''' <summary>
    ''' Always exports the list results grid, whichever view is active.
    ''' </summary>
    Private Sub PrintSearchResults() Handles PrintSearchResultsButtonItem.Click
        _ListSearchResults.PrintGridToExcel()
    End Sub

#Region " Appearances events "
    ''' <summary>
    ''' On opening, the current style is remembered and the colour-chosen flag is cleared. On
    ''' closing without a chosen colour, the remembered style is reapplied with an empty tint, which
    ''' drops the live preview set by the ColorPreview handler.
    ''' </summary>
    Private Sub buttonStyleCustom_ExpandChange(ByVal sender As Object, ByVal e As EventArgs) Handles buttonStyleCustom.ExpandChange
        If buttonStyleCustom.Expanded Then
            m_ColorSelected = False
            m_ManagerStyle = StyleManager.Style
        Else
            If Not m_ColorSelected Then
                ChangeStyle(m_ManagerStyle, Color.Empty)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the hovered colour as a live tint. It is kept only if a colour is then selected;
    ''' otherwise the collapse handler reverts it.
    ''' </summary>
    Private Sub buttonStyleCustom_ColorPreview(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.ColorPreviewEventArgs) Handles buttonStyleCustom.ColorPreview
        StyleManager.ColorTint = e.Color
    End Sub

    ''' <summary>
    ''' The chosen colour becomes the item's CommandParameter. When AppCommandTheme_Executed runs
    ''' with this item as sender, it takes its Color branch.
    ''' </summary>
    Private Sub buttonStyleCustom_SelectedColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles buttonStyleCustom.SelectedColorChanged
        Dim item As BaseItem = buttonStyleCustom
        m_ColorSelected = True

        item.CommandParameter = buttonStyleCustom.SelectedColor
    End Sub
    ' Style visualization
    Private Sub AppCommandTheme_Executed(ByVal sender As Object, ByVal e As EventArgs) Handles AppCommandTheme.Executed
        ' A String parameter is parsed as an eStyle name, and Enum.Parse throws for a name that is
        ' not a member. A Color parameter changes only the tint. Any other parameter only
        ' refreshes the scheme and buttons.
        Dim item As ICommandSource = CType(sender, ICommandSource)

        If TypeOf (item.CommandParameter) Is String Then
            Dim style As DevComponents.DotNetBar.eStyle = CType([Enum].Parse(GetType(DevComponents.DotNetBar.eStyle), item.CommandParameter.ToString()), DevComponents.DotNetBar.eStyle)

            ChangeStyle(style, Color.Empty)
            ' The picker's colour is cleared after a named style is applied. The style and the
            ' resulting tint are then written to the user preferences.
            buttonStyleCustom.SelectedColor = Color.Empty

            'Need to save the style to user preferences
            MyApplication.ApplicationUserPreferences.Style = CommonFunctions.ConvertDevComponentsStyleToStyleTo(StyleManager.Style)
            MyApplication.ApplicationUserPreferences.StyleColor = StyleManager.ColorTint
        ElseIf TypeOf (item.CommandParameter) Is Color Then
            StyleManager.ColorTint = CType(item.CommandParameter, Color)
            MyApplication.ApplicationUserPreferences.StyleColor = StyleManager.ColorTint
        End If

        ChangeColorScheme(ColorScheme, True)
        CheckStyleButtons(Nothing)
        Me.Invalidate()
    End Sub
#End Region

End Class
End Namespace
