' Quick-search and search-result handling for the explorer form. The sort and result-count combo
' boxes copy their choice into the filter panel. They then rerun either the list search or the
' detailed search, depending on DetailedSearchView, and SetSearchControlsBeforeSearch repaints the
' ribbon first. The quick-search button opens the QuickSearch dialog only when no modal form is
' open, then moves focus according to the type of result the dialog returns.
' PerformSearchByIdentityForCase looks files up by identity: several matches are shown in the OU
' tree explorer through ShowSearchResultsView and RefreshItemsView, a single match is located
' directly if the user has permission, and no match gives a message.
#Region " Imports "
Imports System.IO
Imports System.IO.Path
Imports System.Windows.Forms
Imports System.Windows.Forms.Keys
Imports AxMSComContainer
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.DotNetBar.Rendering
Imports DevComponents.DotNetBar.SuperGrid
Imports DevComponents.DotNetBar.SuperGrid.Style
Imports DevComponents.DotNetBar.TabStrip
Imports GartaNia.Client.App
Imports GartaNia.Client.Common
Imports GartaNia.Client.CommonFunctions
Imports GartaNia.Client.CommonFunctions.BaseFunctions
Imports GartaNia.Client.CommonFunctions.FileFunctions
Imports GartaNia.Client.CommonFunctions.OUObjectFunctions
Imports GartaNia.Client.CustomControls.Controls
Imports GartaNia.Client.CustomControls.Interop.BaseClasses
Imports GartaNia.Client.CustomControls.Interop.GartaNiaWordObjects
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Case
Imports GartaNia.Fundamentals.Model.File
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Organization
Imports GartaNia.Fundamentals.Model.Permission
Imports GartaNia.Fundamentals.Model.Preferences
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Favourite
Imports GartaNia.Client.UserInterface.Search
Imports GartaNia.Client.UserInterface.Workflows
Imports GartaNia.Client.UserInterface.Messaging
Imports GartaNia.Client.UserInterface.ContactGroup
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Client.UserInterface.Contact
Imports GartaNia.Fundamentals.Model.SuperGridObjects
Imports System.Threading
Imports GartaNia.Fundamentals.Model.Helper
Imports System.Web.Script.Serialization
Imports GartaNia.Client.Functions
Imports GartaNia.Fundamentals.Model.Order
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports DevComponents.DotNetBar.Bar
Imports GartaNia.Client.Helpers.FileHelper
Imports GartaNia.Client.Helper
Imports GartaNia.Client.CommonClasses
Imports GartaNia.Client.Helpers
Imports GartaNia.Client.CommonFunctions.DateTimeFunctions
Imports System.Windows.Forms.ComboBox
Imports GartaNia.Fundamentals.Model.Team
Imports GartaNia.Fundamentals.Functions.Email
Imports GartaNia.Fundamentals.Model.HierachyItems
Imports GartaNia.Client.CommonFunctions.TwainFunctions
Imports GartaNia.Client.CommonFunctions.EmailFunctions
Imports GartaNia.Client.CommonFunctions.FaxFunctions
Imports GartaNia.Client.CommonFunctions.ControlFunctions
Imports GartaNia.Fundamentals.Model.LocalLogging
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports System.Security.Permissions
Imports GartaNia.Client.CustomControls.Interop.Class
Imports GartaNia.Client.UserInterface.Tasks
Imports GartaNia.Fundamentals.Functions.Patterns
Imports GartaNia.Fundamentals.Model.Notes
Imports System.Windows
Imports GartaNia.Client.CustomControls.Interop
Imports GartaNia.Client.FileImporter
Imports GartaNia.Client.FileImporter.Interface
Imports GartaNia.Fundamentals.Interfaces
Imports DotNetBarTouch
Imports System.Drawing.Drawing2D
Imports DevComponents.DotNetBar.ValueObjects
Imports DevComponents.Editors
Imports GartaNia.Client.Control.ColumnSettings
Imports DevComponents.DotNetBar.SuperGrid.Columns
Imports System.Web.InteropServices
Imports System.Media
Imports DevComponents.AdvTree.TreeDragDropEventArgs
Imports GartaNia.Client.Events
Imports GartaNia.Client.CustomControls.Shortcuts
Imports GartaNia.Client.CustomControls.Shortcuts.Classes
Imports GartaNia.Client.CustomControls.Tasks.Classes
Imports GartaNia.Client.CustomControls.Agenda.Classes
Imports GartaNia.Client.UserInterface.Favourite.Classes
#End Region

Namespace UserInterface.Forms
    Partial Class GartaNiaExplorer
        Inherits FormBase

#Region "Properties"

#End Region

#Region "Functions"

#Region "Quick Search"

        ''' <summary>
        ''' Runs on every click of the sort combo. The filter panel receives the sorting even when
        ''' events are suppressed, so it keeps the chosen value while the form is set up in code.
        ''' Only the rerun of the search depends on AreEventsAllowed.
        ''' </summary>
        Private Sub SortComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SortComboBox.Click

            If SearchFilterFlowControl IsNot Nothing Then
                SearchFilterFlowControl.Sorting = SelectSortingBySelectedIndex(SortComboBox.SelectedIndex)
            End If

            If AreEventsAllowed Then

                ' In list mode the list search reads its settings from the user interface, so
                ' UpdateListSearch is enough. In detailed mode the sorting must also be copied
                ' into the SearchResults preferences before the search runs again.
                If DetailedSearchView = False Then

                    ' Nothing is rerun when no list result exists yet or when SuppressSearch is
                    ' set, so changing the combo before the first search only stores the choice.
                    If ExistListSearchResult AndAlso SuppressSearch = False Then
                        'list search works with user interface
                        UpdateListSearch()
                    End If

                Else

                    If SearchResults IsNot Nothing AndAlso AreEventsAllowed Then

                        ' The preference is written before ExecSearch so that the rerun uses the
                        ' new sorting.
                        SearchResults.SearchPreferences.Sorting = SelectSortingBySelectedIndex(SortComboBox.SelectedIndex)
                        SetSearchControlsBeforeSearch()
                        CheckSearchButtons()
                        ' With SuppressSearch set, the preferences, ribbon and buttons are still
                        ' updated and only the query itself is skipped.
                        If SuppressSearch = False Then SearchResults.ExecSearch(1, 0, False)

                    End If

                End If

            End If

        End Sub

        ''' <summary>
        ''' Same flow as the sort handler, but for the number of search results. The filter panel
        ''' always receives the value mapped from the selected index, and the search is rerun only
        ''' when events are allowed.
        ''' </summary>
        Private Sub SearchResultNumberComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SearchResultNumberComboBox.Click
            If SearchFilterFlowControl IsNot Nothing Then
                SearchFilterFlowControl.NumberOfSearchResults = SelectSearchRusultNumberByIndex(SearchResultNumberComboBox.SelectedIndex)
            End If
            If AreEventsAllowed Then

                If DetailedSearchView = False Then

                    If ExistListSearchResult AndAlso SuppressSearch = False Then
                        'list search works with user interface
                        UpdateListSearch()
                    End If

                Else

                    If SearchResults IsNot Nothing AndAlso AreEventsAllowed Then

                        ' Stored in the detailed search preferences before ExecSearch, so the
                        ' rerun returns the newly chosen number of results.
                        SearchResults.SearchPreferences.NumberOfSearchResults = SelectSearchRusultNumberByIndex(SearchResultNumberComboBox.SelectedIndex)
                        SetSearchControlsBeforeSearch()
                        CheckSearchButtons()

                        ' Do the search
                        If SuppressSearch = False Then SearchResults.ExecSearch(1, 0, False)

                    End If

                End If

            End If
        End Sub

        ''' <summary>
        ''' Shows the detailed result view when one exists and forces a repaint of the ribbon parts
        ''' that hold the search controls. This makes the changed combo values and button states
        ''' visible before the search starts.
        ''' </summary>
        Private Sub SetSearchControlsBeforeSearch()

            If ExistDetailSearchResult Then SearchResults.Show()

            OrganizationSearchItemContainer2.Refresh()
            SearchRibbonBar.Refresh()
            OrganizationRibbonPanel.Refresh()
            SearchRibbonPanel.Refresh()
            MainRibbon.Refresh()

        End Sub

        ''' <summary>
        ''' This is a quick search between cases, OUs, Files, Tasks, Recyle Bin and Client. 
        ''' </summary>
        Private Sub QuickSearchButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuickSearchButtonItem.Click

            ' The dialog is opened with ShowDialog, so it is not started while another modal form
            ' is open; in that case the click does nothing.
            Dim IsAnyModalFormOpen As Boolean = False
            For Each OpeningForm As Form In My.Application.OpenForms
                If OpeningForm.Modal Then
                    IsAnyModalFormOpen = True
                    Exit For
                End If
            Next
            If Not IsAnyModalFormOpen Then
                Dim IsQuickSearchFormOpen As Boolean = False
                ' If a form named QuickSearch is already open, it is brought to the front instead
                ' of a second one being opened.
                For Each OpeningForm As Form In My.Application.OpenForms
                    If OpeningForm.Name = "QuickSearch" Then
                        OpeningForm.BringToFront()
                        IsQuickSearchFormOpen = True
                        Exit For
                    End If
                Next
                If Not IsQuickSearchFormOpen Then
                    ' Before the dialog opens, ActiveForm is cleared and the preview form is
                    ' hidden.
                    ActiveForm = Nothing
                    HidePreviewForm()
                    Dim QuickSearch As New QuickSearch
                    ' The dialog gets the same ParentFileControl that this form uses.
                    QuickSearch.ParentFileControl = ParentFileControl
                    If QuickSearch.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        ' Focus after the dialog depends on what the user picked. Contact results
                        ' go to the contact group grid, OU results go to the OU tree explorer grid
                        ' and file results go to the OU tree.
                        Select Case QuickSearch.ReturnResultType
                            Case QuickSearch.ResultType.Contact
                                Me.Activate()
                                Me.BringToFront()
                                If ContactGroupExplorer IsNot Nothing Then
                                    ContactGroupExplorer.Focus()
                                    ContactGroupExplorer.FocusGrid()
                                    CheckABRibbonButtons()
                                End If
                            Case Else
                                If My.Application.GartaNiaExplorer IsNot Nothing Then
                                    Me.Activate()
                                    ' The OU explorer is focused only when it exists, is visible
                                    ' and sits in a parent control.
                                    If OUTreeExplorer IsNot Nothing AndAlso OUTreeExplorer.Visible AndAlso (OUTreeExplorer.Parent IsNot Nothing) AndAlso QuickSearch.ReturnResultType = QuickSearch.ResultType.OU Then
                                        Me.ActiveControl = OUTreeExplorer
                                        OUTreeExplorer.Focus()
                                        OUTreeExplorer.FocusGrid()
                                    ElseIf QuickSearch.ReturnResultType = QuickSearch.ResultType.File Then
                                        OUTree.Focus()
                                    End If
                                End If
                                ' For every non-contact result, the free-text box of the filter
                                ' panel is then focused and expanded, provided the panel is
                                ' visible.
                                If SearchFilterFlowControl IsNot Nothing AndAlso SearchFilterFlowControl.Visible Then
                                    SearchFilterFlowControl.FocusAndExpandFreeTextLabeledTextBox(True, True)
                                End If
                        End Select
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Forwards to the overload that takes one more Boolean, passing False in the third
        ''' position and keeping the other arguments in their order.
        ''' </summary>
        Private Function QuickSearch(ByVal documentSearch As Boolean, ByVal fileSearch As Boolean, ByVal searchData As String, Optional ByVal askQickSearch As Boolean = False, Optional IsSearchtabMode As Boolean = True) As Boolean
            Return QuickSearch(documentSearch, fileSearch, False, searchData, askQickSearch, IsSearchtabMode)
        End Function

        ''' <summary>
        ''' Shows the search resuls view and switches tab.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ShowSearchResultsView()

            ' Works on the application's main explorer instance rather than on Me. The tab is
            ' checked, the current explorer is hidden from the document area and the form is
            ' repainted only when the organisation tab is not already checked, so repeated calls
            ' do nothing.
            If My.Application.GartaNiaExplorer.OrganisationTab.Checked = False Then
                My.Application.GartaNiaExplorer.OrganisationTab.Checked = True
                My.Application.GartaNiaExplorer.OrganisationTab.Refresh()
                My.Application.GartaNiaExplorer.HideExplorerInDocumentArea(My.Application.GartaNiaExplorer.CurrentExplorer)
                My.Application.GartaNiaExplorer.Update()
            End If

        End Sub

        ''' <summary>
        ''' Populates the listview with the search result.
        ''' </summary>
        ''' <param name="items">The search result that controls what items are recently loaded.</param>
        ''' <remarks></remarks>
        Public Sub RefreshItemsView(ByVal items As GartaNiaObjectList(Of HierarchyItem))

            ' Count <> Nothing compares the count with 0, so a null or empty list leaves the view
            ' unchanged.
            If items IsNot Nothing AndAlso items.Count <> Nothing Then
                ' Builds a comma-separated id list with a trailing comma; for example, items with
                ' ids 5 and 9 give "5,9,".
                Dim Ids As String = String.Empty
                For Each Item As HierarchyItem In items
                    Ids &= Item.Id.ToString() & ","
                Next

                ' Only when the application was started with the case-identifier search key is the
                ' OU tree explorer filled directly from the results. If that explorer is missing,
                ' it is first created through ParentFileControl_SearchCalled.
                If My.Application.ExistsInCommandLineKey(My.MyApplication.CommandLineKeys.SearchCaseIdentifier, CommandLines) Then
                    If CurrentOUTreeExplorer Is Nothing AndAlso ParentFileControl IsNot Nothing Then
                        ParentFileControl_SearchCalled()
                    End If
                    If CurrentOUTreeExplorer IsNot Nothing Then CurrentOUTreeExplorer.LoadOUItemListFromSearchResults(items, True)
                End If
                ' The explorer manager receives the id string and only the type of the first item,
                ' so the whole list is treated as holding items of that one type.
                MyApplication.ExplorerManager.UpdateItemList(CurrentOUTreeExplorer, Ids, items(0).Type)
            End If
        End Sub

        ''' <summary>
        ''' Search result by Identity which for OU and File coupled with Number.
        ''' </summary>
        ''' <param name="identifier">The identifier.</param>
        ''' <remarks></remarks>
        Public Sub PerformSearchByIdentityForCase(ByVal identifier As String)
            ' A null or empty identifier does nothing, and the progress indicator is not even
            ' started.
            If String.IsNullOrEmpty(identifier) = False Then

                Dim process As New RunningProcess(Label.GetLabel("@Search_Searching"), Nothing, True)
                process.StartProgress(False)
                Try
                    ' Marks the file control as driven by this identity search before any results
                    ' are handed to it.
                    If ParentFileControl IsNot Nothing Then
                        ParentFileControl.CallFromCTRLFSearch = True
                    End If

                    ' Previous search state is reset first, namely the tree node flag, the stored
                    ' result items and the result template combo, so old results do not mix with
                    ' the new ones.
                    MyApplication.ExplorerManager.OUTree.NodeIsSearchResult = False
                    If My.Application.GartaNiaExplorer.SearchResultHierarhyItems IsNot Nothing Then
                        My.Application.GartaNiaExplorer.SearchResultHierarhyItems.Clear()
                    End If
                    If MyApplication.ExplorerManager IsNot Nothing AndAlso MyApplication.ExplorerManager.OUTreeExplorer IsNot Nothing Then
                        MyApplication.ExplorerManager.OUTreeExplorer.SearchResultsTemplateComboResetOnDefault(True)
                    End If
                    Dim Files = GartaNia.Fundamentals.Model.File.LoadByIdentity(My.MyApplication.Provider, identifier)
                    ' When the plain identifier matches nothing, a second lookup uses the
                    ' identifier with its hyphens removed and then encrypted by
                    ' Password.EncryptData; for example, "12-34" is looked up again as the
                    ' encrypted form of "1234". A null result skips this retry and ends in the
                    ' no-items message.
                    If Files IsNot Nothing AndAlso Files.Count = 0 Then
                        Files = GartaNia.Fundamentals.Model.File.LoadByIdentity(My.MyApplication.Provider, Password.EncryptData(identifier.Replace("-", "")))
                    End If
                    ' Despite its name, this flag is set for one match as well as for several. It
                    ' stays False only when nothing was found, and that case selects the no-items
                    ' message below.
                    Dim MoreThanTheUniqueItem As Boolean = False
                    Dim FoundFile As GartaNia.Fundamentals.Model.File = Nothing
                    If Files IsNot Nothing Then
                        ' Several matches are converted to hierarchy items and shown as a result
                        ' list in the OU tree explorer. They are shown only when ParentFileControl
                        ' exists.
                        If Files.Count > 1 Then
                            MoreThanTheUniqueItem = True
                            Dim HItems = New GartaNiaObjectList(Of HierarchyItem)

                            For Each File As GartaNia.Fundamentals.Model.File In Files
                                HItems.Add(HierarchyItem.ConvertOUObjectToHierarchyItem(MyApplication.Provider, File))
                            Next

                            If HItems IsNot Nothing AndAlso ParentFileControl IsNot Nothing Then
                                If HItems.Count > 0 Then
                                    ShowSearchResultsView()
                                End If
                                ' The results are handed to the file control before the explorer
                                ' is built or bound.
                                ParentFileControl.RunQuickSearch(identifier, True, HItems, True)

                                ' If no OU tree explorer exists yet, one is created for the first
                                ' root node of the OU tree. It is then placed in the document area
                                ' unless an OU tree explorer is already the visible explorer
                                ' there.
                                If OUTreeExplorer Is Nothing Then
                                    If OUTree IsNot Nothing AndAlso OUTree.Nodes.Count > 0 Then
                                        CreateOuTreeExplorer(OUTree.Nodes(0), Nothing)
                                    End If
                                    If OUTreeExplorer IsNot Nothing Then
                                        Dim CollectedVisibleExplorerControl = GetExplorerFromDocumentArea()
                                        If CollectedVisibleExplorerControl Is Nothing OrElse (CollectedVisibleExplorerControl IsNot Nothing AndAlso TypeOf CollectedVisibleExplorerControl IsNot OUTreeExplorer) Then
                                            AddExplorerToDocumentArea(OUTreeExplorer)
                                        End If
                                        OUTreeExplorer.HideAgendaColumns()
                                        FavouriteTabsHolder.Visible = False
                                        OUTreeExplorer.ParentNodeType = Fundamentals.Enums.NodeType.OU
                                        If OUTree IsNot Nothing AndAlso OUTree.Nodes IsNot Nothing AndAlso OUTree.Nodes.Count > 0 AndAlso OUTree.Nodes(0) IsNot Nothing AndAlso OUTree.Nodes(0).Tag IsNot Nothing AndAlso TypeOf OUTree.Nodes(0).Tag Is Fundamentals.Model.Nodes.NodeBase Then
                                            OUTreeExplorer.Node = CType(OUTree.Nodes(0).Tag, Fundamentals.Model.Nodes.NodeBase)
                                        End If
                                        OUTreeExplorer.Visible = True
                                        ' CanGenerateEvent is turned off while the explorer is
                                        ' shown and its selection cleared, so these steps raise no
                                        ' selection events. It is turned on again right
                                        ' afterwards.
                                        OUTreeExplorer.CanGenerateEvent = False
                                        OUTreeExplorer.Show()
                                        OUTreeExplorer.ClearSelection()
                                        OUTreeExplorer.CanGenerateEvent = True
                                        OUTreeExplorer.Focus()
                                        OUTreeExplorer.Margin = New System.Windows.Forms.Padding(OUTreeExplorer.Margin.Left, 5, OUTreeExplorer.Margin.Right, OUTreeExplorer.Margin.Bottom)
                                        ' SkipRecalculateRatio is set only while the dock style
                                        ' changes and is reset in Finally, so a failure while
                                        ' docking cannot leave it set. The resize handler is then
                                        ' called once explicitly.
                                        Try
                                            OUTreeExplorer.SkipRecalculateRatio = True
                                            OUTreeExplorer.Dock = DockStyle.Fill
                                        Finally
                                            OUTreeExplorer.SkipRecalculateRatio = False
                                        End Try
                                        OUTreeExplorer.OUTreeExplorerPreview_Resize(Nothing, Nothing)
                                        BringToFrontRespectingState()
                                    End If
                                End If
                                ' Fills the explorer with the hierarchy items and updates the
                                ' explorer manager's item list.
                                RefreshItemsView(HItems)

                                ' With events off, the binding source is reattached to OUItemList
                                ' and the grid to the binding source, so the grid shows the
                                ' refreshed list with no row selected.
                                If OUTreeExplorer IsNot Nothing Then
                                    OUTreeExplorer.CanGenerateEvent = False
                                    OUTreeExplorer.OUItemListBindingSource.DataSource = OUTreeExplorer.OUItemList
                                    OUTreeExplorer.OUTreeExplorerDataGridView.DataSource = OUTreeExplorer.OUItemListBindingSource
                                    OUTreeExplorer.ClearSelection()
                                    Dim previewStyle = MyApplication.ApplicationUserPreferences.CurrentPreviewStyle

                                    ' The preview opens only for the ExpandedActive style and only
                                    ' when the explorer is wider than 150 pixels; for example, at
                                    ' a width of 120 no preview is shown.
                                    Select Case previewStyle
                                        Case ApplicationUserPreferences.PreviewStyle.ExpandedActive
                                            If OUTreeExplorer.Width > 150 Then
                                                OUTreeExplorer.ShowPreviewDependingOnSetting()
                                            End If
                                    End Select
                                    OUTreeExplorer.CanGenerateEvent = True
                                End If
                            End If
                        ElseIf Files.Count = 1 Then
                            ' A single match is kept in FoundFile and handled after the list
                            ' branch.
                            MoreThanTheUniqueItem = True
                            FoundFile = Files.Item(0)
                        End If
                    End If

                    ' The progress indicator is ended before the message box, so it is not still
                    ' showing while the modal message waits.
                    If MoreThanTheUniqueItem = False Then
                        process.EndIfProgressRunning()
                        BringToFrontRespectingState()
                        Dim strMessage = Label.GetLabel("@Search_FoundNoItems") & " " & Label.GetLabel("@General_RefineSearch")
                        MsgBox(strMessage, MsgBoxStyle.Information, Label.GetLabel("@General_GartaNia"))
                        Return
                    End If

                    ' A discarded file is reported through QuickSearchShowMsgFileDeleted and the
                    ' method returns. Otherwise the file is located only when the user has
                    ' File_View permission; without it, a message naming the file number is shown.
                    If FoundFile IsNot Nothing Then
                        Dim HasPermission As Boolean = FilePermission(FoundFile.Id).HasPermission(Fundamentals.Enums.Function.File_View)
                        If FoundFile.Discarded Then
                            BringToFrontRespectingState()
                            QuickSearchShowMsgFileDeleted(FoundFile, process)
                            Return
                        End If
                        If HasPermission Then
                            LocateFileSearchResultItem(FoundFile.Id, process)
                            BringToFrontRespectingState()
                        Else
                            process.EndIfProgressRunning()
                            BringToFrontRespectingState()
                            MsgBox(Label.GetLabel("@GartaNiaExplorer_NoPermissionToSeeFile", New String() {FoundFile.Number}), MsgBoxStyle.Information, Label.GetLabel("@GartaNiaExplorer_ConflictWithPermissions"))
                        End If
                    End If

                Catch ex As Exception
                    ' Any exception is logged under a fixed message id and not rethrown, so the
                    ' caller sees no error and the search just ends.
                    Const msgid As String = "137172_01"
                    LogException.MultipleLog(MyApplication.Provider, msgid, ex.ToString, ExceptionType.Exception, False, 3)
                Finally
                    ' Ends the progress indicator on every path, including the early Returns and
                    ' exceptions, even after the earlier calls in the branches.
                    process.EndIfProgressRunning()
                End Try
            End If
        End Sub
#End Region

#End Region
    End Class
End Namespace
