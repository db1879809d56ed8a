' The case bar of the main window (the case the selected node lies in, with its user defined menu,
' the "all documents" switch and the quick search in the case), written from its callers in this
' part, only the members they use.

Namespace UserInterface.ExplorerControls

    ''' <summary>
    ''' The bar above the explorer that shows the case of the selected node (its DisplayText, where
    ''' [Project_Number], [Project_Title] and [Project_Type] stand for the case's number, title and
    ''' type), the case's user defined menu, the switch that lists all documents of the case, the
    ''' saved document searches as quick search buttons, and the search panel (taken over by the
    ''' main window) with the quick search in the case. A search lists its hits as search results
    ''' until RemoveNecassaryControlsAndGoBack ends that mode.
    ''' </summary>
    Public Class ParentFileControl
        Inherits System.Windows.Forms.UserControl

        Public Event ExecuteQuickSearch(e As Search.QuickSearchEventArgs)
        Public Event ExecuteSearch(searchFilterControl As Search.SearchFilterFlowControlBase, e As Search.SearchEventArgs, saveSearchUserPreferences As Boolean)
        Public Event SearchCalledEvent()
        Public Event SearchCompleteEvent(showVB As Boolean)
        Public Event CleanSearchResultsEvent()
        Public Event ShowAllDocumentsChanged()
        Public Event QuickSearchTextBox_Enter()
        Public Event QuickSearchTextBox_Leave()

        Private ReadOnly _CaptionLabel As New System.Windows.Forms.Label() With {.Dock = System.Windows.Forms.DockStyle.Fill, .AutoEllipsis = True, .TextAlign = ContentAlignment.MiddleLeft, .Font = New Font("Segoe UI", 11.0!, FontStyle.Bold)}
        Private ReadOnly _ItemBar As New DevComponents.DotNetBar.Bar() With {.Dock = System.Windows.Forms.DockStyle.Right, .Width = 300}
        Private ReadOnly _SearchPanel As New DevComponents.DotNetBar.PanelEx() With {.Width = 260, .Height = 26}
        Private ReadOnly _SearchTextBox As New DevComponents.DotNetBar.Controls.TextBoxX() With {.Dock = System.Windows.Forms.DockStyle.Fill}
        Private ReadOnly _SearchButton As New System.Windows.Forms.Button() With {.Dock = System.Windows.Forms.DockStyle.Right, .Width = 26, .Text = "?"}
        Private ReadOnly _CaseSearchFilter As New Search.SearchFilterFlowControl() With {.SuppressLoadingPreferences = True, .Visible = False}
        Private ReadOnly _ShowAllDocumentsButtonItem As New DevComponents.DotNetBar.ButtonItem("ShowAllDocumentsButtonItem", Global.GartaNia.Fundamentals.Label.GetLabel("@ParentFile_ShowAllDocuments")) With {.AutoCheckOnClick = True}
        Private ReadOnly _QuickSearchButtons As New List(Of DevComponents.DotNetBar.ButtonItem)
        Private _DisplayText As String = String.Empty
        Private _CurrentFile As Global.GartaNia.Fundamentals.Model.File
        Private _Permission As Global.GartaNia.Client.ClientObjects.Permission
        Private _PanelShownEventAssigned As Boolean
        Private _FormatItemsVisible As Boolean = True
        Private _UpdatingShowAllDocuments As Boolean

        Public ReadOnly ExternalAdvSearchButtonItem As New DevComponents.DotNetBar.ButtonItem("ExternalAdvSearchButtonItem", Global.GartaNia.Fundamentals.Label.GetLabel("@Search_AdvancedSearch"))
        Public ReadOnly UserDefinedOrgButtonItem As New DevComponents.DotNetBar.ButtonItem("UserDefinedOrgButtonItem", Global.GartaNia.Fundamentals.Label.GetLabel("@General_UserDefinedMenu")) With {.Visible = False}
        Public ReadOnly SearchResultsCustomViewComboItemLabel As New DevComponents.DotNetBar.LabelItem("SearchResultsCustomViewComboItemLabel", Global.GartaNia.Fundamentals.Label.GetLabel("@Search_ResultView")) With {.Visible = False}
        Public ReadOnly SearchResultsCustomViewComboItem As New DevComponents.DotNetBar.ComboBoxItem() With {.Name = "SearchResultsCustomViewComboItem", .Visible = False}

        Public Sub New()
            _SearchPanel.Controls.Add(_SearchTextBox)
            _SearchPanel.Controls.Add(_SearchButton)
            _ItemBar.Items.Add(_ShowAllDocumentsButtonItem)
            _ItemBar.Items.Add(UserDefinedOrgButtonItem)
            Controls.Add(_CaptionLabel)
            Controls.Add(_ItemBar)
            Controls.Add(_CaseSearchFilter)
            AddHandler _SearchTextBox.Enter, Sub(sender As Object, e As EventArgs) RaiseEvent QuickSearchTextBox_Enter()
            AddHandler _SearchTextBox.Leave, Sub(sender As Object, e As EventArgs) RaiseEvent QuickSearchTextBox_Leave()
            AddHandler _SearchTextBox.KeyDown, AddressOf SearchTextBox_KeyDown
            AddHandler _SearchButton.Click, Sub(sender As Object, e As EventArgs) SearchInCase(_SearchTextBox.Text)
            AddHandler _ShowAllDocumentsButtonItem.CheckedChanged, AddressOf ShowAllDocumentsButtonItem_CheckedChanged
        End Sub

#Region "Properties"
        ''' <summary>The pattern of the case caption.</summary>
        Public Property DisplayText As String
            Get
                Return _DisplayText
            End Get
            Set(value As String)
                _DisplayText = If(value, String.Empty)
                UpdateCaseFolderItemLabels()
            End Set
        End Property

        ''' <summary>The case shown (Nothing: none).</summary>
        Public Property CurrentFile As Global.GartaNia.Fundamentals.Model.File
            Get
                Return _CurrentFile
            End Get
            Set(value As Global.GartaNia.Fundamentals.Model.File)
                _CurrentFile = value
                UpdateCaseFolderItemLabels()
            End Set
        End Property

        Public Property IsOffline As Boolean
        Public Property OUTreeExplorer As OU.OUTreeExplorer
        Public Property IsStartupPage As Boolean
        Public Property SelectedNode As DevComponents.AdvTree.Node
        Public Property RootNode As DevComponents.AdvTree.Node
        ''' <summary>True while a search started by Ctrl+F runs.</summary>
        Public Property CallFromCTRLFSearch As Boolean
        ''' <summary>True once the user was told that the search found nothing.</summary>
        Public Property NoResultsMessageAlreadyShown As Boolean

        ''' <summary>True while the explorer lists the hits of a search.</summary>
        Public ReadOnly Property IsSearchResultsMode As Boolean
            Get
                Return _IsSearchResultsMode
            End Get
        End Property
        Private _IsSearchResultsMode As Boolean

        Public Property CrumbBarInstance As DevComponents.DotNetBar.CrumbBar
        Public Property ExplorerViewBarInstance As DevComponents.DotNetBar.Bar
        Public Property BackForwardNavigationInstance As Global.GartaNia.Client.Controls.BackForwardNavigation
        Public Property OUTreeInstance As Global.GartaNia.Client.UI.GartaniaTreeView.OU

        ''' <summary>True: the explorer lists all documents of the case, not only those of the folder.</summary>
        Public Property ShowAllDocuments As Boolean
            Get
                Return _ShowAllDocumentsButtonItem.Checked
            End Get
            Set(value As Boolean)
                _UpdatingShowAllDocuments = True
                Try
                    _ShowAllDocumentsButtonItem.Checked = value
                Finally
                    _UpdatingShowAllDocuments = False
                End Try
            End Set
        End Property

        Public ReadOnly Property QuickSearchTextBoxIsFocused As Boolean
            Get
                Return _SearchTextBox.Focused
            End Get
        End Property

        ''' <summary>The case's user defined menu (loaded by LoadUserDefinedMenu).</summary>
        Public ReadOnly Property ParentFileUserDefinedMenu As Global.GartaNia.Fundamentals.Model.Menu.UserDefinedMenu
            Get
                Return _ParentFileUserDefinedMenu
            End Get
        End Property
        Private _ParentFileUserDefinedMenu As Global.GartaNia.Fundamentals.Model.Menu.UserDefinedMenu

        ''' <summary>The hot keys of the user defined menu: keys -> menu item id.</summary>
        Public ReadOnly Property UserDefinedMenuItemHotKeysDict As Dictionary(Of System.Windows.Forms.Keys, Integer)
            Get
                Return _UserDefinedMenuItemHotKeysDict
            End Get
        End Property
        Private ReadOnly _UserDefinedMenuItemHotKeysDict As New Dictionary(Of System.Windows.Forms.Keys, Integer)

        Public ReadOnly Property HasQuickSearchButtons As Boolean
            Get
                Return _QuickSearchButtons.Count > 0
            End Get
        End Property

        Public ReadOnly Property FirstQuickSearchButton As DevComponents.DotNetBar.ButtonItem
            Get
                Return _QuickSearchButtons.FirstOrDefault()
            End Get
        End Property
#End Region

#Region "Case"
        ''' <summary>Shows the bar for the case with the user's permission on it.</summary>
        Public Sub ShowControl(permission As Global.GartaNia.Client.ClientObjects.Permission, file As Global.GartaNia.Fundamentals.Model.File)
            _Permission = permission
            CurrentFile = file
            ShowParts()
            Visible = True
        End Sub

        Public Sub HideControl()
            Visible = False
        End Sub

        ''' <summary>Shows the case caption and its items.</summary>
        Public Sub ShowParts()
            _CaptionLabel.Visible = True
            _ItemBar.Visible = True
        End Sub

        ''' <summary>Hides the case caption and its items (the search panel stays).</summary>
        Public Sub HideParts()
            _CaptionLabel.Visible = False
            _ItemBar.Visible = False
        End Sub

        ''' <summary>The search box tells where it searches.</summary>
        Public Sub ShowWatermarkText()
            If _CurrentFile IsNot Nothing Then
                _SearchTextBox.WatermarkText = Global.GartaNia.Fundamentals.Label.GetLabel("@ParentFile_SearchInCase") & " " & _CurrentFile.Number
            Else
                _SearchTextBox.WatermarkText = Global.GartaNia.Fundamentals.Label.GetLabel("@General_Search")
            End If
        End Sub

        ''' <summary>Writes the caption from DisplayText and the case.</summary>
        Public Sub UpdateCaseFolderItemLabels()
            If _CurrentFile Is Nothing Then
                _CaptionLabel.Text = String.Empty
                Return
            End If
            Dim typeName As String = String.Empty
            If _CurrentFile.FileType IsNot Nothing Then typeName = _CurrentFile.FileType.Name
            Dim text As String = If(String.IsNullOrEmpty(_DisplayText), "[Project_Number] [Project_Title]", _DisplayText)
            text = text.Replace("[Project_Number]", _CurrentFile.Number & " ").Replace("[Project_Title]", _CurrentFile.Title & " ").Replace("[Project_Type]", typeName)
            text = System.Text.RegularExpressions.Regex.Replace(text, "\[[^\]]*\]", String.Empty).Replace("()", String.Empty)
            _CaptionLabel.Text = text.Trim()
        End Sub

        ''' <summary>Loads the case type's user defined menu into its button, with its hot keys.</summary>
        Public Sub LoadUserDefinedMenu()
            UserDefinedOrgButtonItem.SubItems.Clear()
            _UserDefinedMenuItemHotKeysDict.Clear()
            _ParentFileUserDefinedMenu = Nothing
            Dim provider As Global.GartaNia.Fundamentals.Model.Provider = Global.GartaNia.Client.Common.MyApplication.Provider
            If provider Is Nothing OrElse _CurrentFile Is Nothing Then
                UserDefinedOrgButtonItem.Visible = False
                Return
            End If
            _ParentFileUserDefinedMenu = Global.GartaNia.Fundamentals.Model.Menu.UserDefinedMenu.LoadByInstanceAndType(provider, _CurrentFile.TypeId,
                Global.GartaNia.Fundamentals.Enums.NodeType.File, Global.GartaNia.Fundamentals.Enums.UserDefinedMenuStyle.RibbonMenu)
            If _ParentFileUserDefinedMenu IsNot Nothing AndAlso _ParentFileUserDefinedMenu.ListItems IsNot Nothing Then
                For Each item As Global.GartaNia.Fundamentals.Model.Menu.UserDefinedMenuItem In _ParentFileUserDefinedMenu.ListItems
                    UserDefinedOrgButtonItem.SubItems.Add(New DevComponents.DotNetBar.ButtonItem("UserDefinedMenuItem" & item.MenuItemId.ToString(), item.Title) With {.Tag = item})
                    If item.KeyData <> System.Windows.Forms.Keys.None AndAlso Not _UserDefinedMenuItemHotKeysDict.ContainsKey(item.KeyData) Then
                        _UserDefinedMenuItemHotKeysDict.Add(item.KeyData, item.MenuItemId)
                    End If
                Next
            End If
            UserDefinedOrgButtonItem.Visible = UserDefinedOrgButtonItem.SubItems.Count > 0
        End Sub

        Public Function GetUserDefinedMenuItemByMenuItemId(menuItemId As Integer) As Global.GartaNia.Fundamentals.Model.Menu.UserDefinedMenuItem
            If _ParentFileUserDefinedMenu Is Nothing OrElse _ParentFileUserDefinedMenu.ListItems Is Nothing Then Return Nothing
            Return _ParentFileUserDefinedMenu.ListItems.FirstOrDefault(Function(item) item.MenuItemId = menuItemId)
        End Function

        ''' <summary>Shows the crumb bar of the main window (the path of the selected node).</summary>
        Public Sub ShowCrumbBar()
            If CrumbBarInstance IsNot Nothing Then CrumbBarInstance.Visible = True
        End Sub

        Public Sub HideShowAllDocuments()
            _ShowAllDocumentsButtonItem.Visible = False
        End Sub

        ''' <summary>Switches "all documents" off without telling the explorer.</summary>
        Public Sub UnckeckShowAllDocumentsButtons()
            ShowAllDocuments = False
        End Sub

        Private Sub ShowAllDocumentsButtonItem_CheckedChanged(sender As Object, e As EventArgs)
            If _UpdatingShowAllDocuments Then Return
            RaiseEvent ShowAllDocumentsChanged()
        End Sub

        ''' <summary>Shows or hides the quick search buttons (the document formats' searches).</summary>
        Public Sub FileFolderFormatItemsVisible(visible As Boolean)
            _FormatItemsVisible = visible
            For Each button As DevComponents.DotNetBar.ButtonItem In _QuickSearchButtons
                button.Visible = visible
            Next
        End Sub

        ''' <summary>The search box takes a third of the window's width, at least 200 pixels.</summary>
        Public Sub ResizeFormatField(formSize As Size)
            _SearchPanel.Width = Math.Max(200, formSize.Width \ 3)
        End Sub
#End Region

#Region "Search"
        ''' <summary>The panel with the quick search box, which the main window shows in its ribbon.</summary>
        Public Function GetSearchPanel() As DevComponents.DotNetBar.PanelEx
            Return _SearchPanel
        End Function

        ''' <summary>
        ''' Adds the result view choice to the main window's view bar (once); initialize also
        ''' fills the quick search buttons.
        ''' </summary>
        Public Sub LoadCalls(initialize As Boolean)
            If ExplorerViewBarInstance IsNot Nothing AndAlso Not ExplorerViewBarInstance.Items.Contains(SearchResultsCustomViewComboItem) Then
                ExplorerViewBarInstance.Items.Add(SearchResultsCustomViewComboItemLabel)
                ExplorerViewBarInstance.Items.Add(SearchResultsCustomViewComboItem)
            End If
            If initialize Then ReFillDocumentFormatSearchTemplates()
        End Sub

        ''' <summary>Puts the cursor into the search box whenever the search panel is shown (hooked once).</summary>
        Public Sub AssignePanelShownEvent()
            If _PanelShownEventAssigned Then Return
            _PanelShownEventAssigned = True
            AddHandler _SearchPanel.VisibleChanged,
                Sub(sender As Object, e As EventArgs)
                    If _SearchPanel.Visible Then ShowWatermarkText()
                End Sub
        End Sub

        ''' <summary>
        ''' One quick search button per saved document search; a button runs its search in the
        ''' current case.
        ''' </summary>
        Public Sub ReFillDocumentFormatSearchTemplates()
            For Each button As DevComponents.DotNetBar.ButtonItem In _QuickSearchButtons
                _ItemBar.Items.Remove(button)
            Next
            _QuickSearchButtons.Clear()
            Dim provider As Global.GartaNia.Fundamentals.Model.Provider = Global.GartaNia.Client.Common.MyApplication.Provider
            If provider Is Nothing Then Return
            Dim templates As Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.SearchCriteria) =
                Global.GartaNia.Fundamentals.Model.SearchCriteria.LoadByType(provider, Global.GartaNia.Fundamentals.Enums.SearchCriteriaType.DocumentSearchTemplate)
            If templates Is Nothing Then Return
            For Each template As Global.GartaNia.Fundamentals.Model.SearchCriteria In templates
                Dim button As New DevComponents.DotNetBar.ButtonItem("QuickSearchButton" & template.SearchCriteriaId.ToString(), template.Name) With {.Tag = template, .Visible = _FormatItemsVisible}
                AddHandler button.Click, AddressOf QuickSearchButton_Click
                _QuickSearchButtons.Add(button)
                _ItemBar.Items.Add(button)
            Next
        End Sub

        Private Sub QuickSearchButton_Click(sender As Object, e As EventArgs)
            Dim template As Global.GartaNia.Fundamentals.Model.SearchCriteria = TryCast(CType(sender, DevComponents.DotNetBar.ButtonItem).Tag, Global.GartaNia.Fundamentals.Model.SearchCriteria)
            If template Is Nothing Then Return
            _CaseSearchFilter.InitializeSearchControlWithSearchTemplate(template, Nothing)
            RunSearch(_SearchTextBox.Text)
        End Sub

        Private Sub SearchTextBox_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs)
            If e.KeyCode = System.Windows.Forms.Keys.Enter Then
                e.SuppressKeyPress = True
                SearchInCase(_SearchTextBox.Text)
            ElseIf e.KeyCode = System.Windows.Forms.Keys.Escape AndAlso IsSearchResultsMode Then
                e.SuppressKeyPress = True
                RemoveNecassaryControlsAndGoBack(True, True, True, True)
            End If
        End Sub

        ''' <summary>Searches the text in the documents of the current case (everywhere without one).</summary>
        Private Sub SearchInCase(searchFor As String)
            If String.IsNullOrWhiteSpace(searchFor) Then Return
            _CaseSearchFilter.FilterControl_Initialize(String.Empty, Nothing)
            _CaseSearchFilter.SelectDocumentTabItem()
            RunSearch(searchFor)
        End Sub

        Private Sub RunSearch(searchFor As String)
            _CaseSearchFilter.SearchText = searchFor
            If _CurrentFile IsNot Nothing Then
                _CaseSearchFilter.SetSearchLocation(_CurrentFile.Id, Global.GartaNia.Fundamentals.Enums.NodeType.File, _CurrentFile.Title)
            Else
                _CaseSearchFilter.SetSearchLocation(0, Global.GartaNia.Fundamentals.Enums.NodeType.None, Nothing)
            End If
            NoResultsMessageAlreadyShown = False
            RaiseEvent SearchCalledEvent()
            EnterSearchResultsMode()
            RaiseEvent ExecuteSearch(_CaseSearchFilter, New Search.SearchEventArgs() With {.OpenSearchFormIfNothingFound = False}, True)
            RaiseEvent SearchCompleteEvent(True)
        End Sub

        ''' <summary>
        ''' Lists hits found elsewhere (e.g. by an identity or Ctrl+F search) as the search results
        ''' of searchText.
        ''' </summary>
        Public Sub RunQuickSearch(searchText As String, showResults As Boolean,
                                  items As Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.HierachyItems.HierarchyItem),
                                  showSearchResultsView As Boolean)
            _SearchTextBox.Text = If(searchText, String.Empty)
            RaiseEvent SearchCalledEvent()
            If showSearchResultsView Then EnterSearchResultsMode()
            If showResults Then RaiseEvent ExecuteQuickSearch(New Search.QuickSearchEventArgs(searchText, items))
            RaiseEvent SearchCompleteEvent(showSearchResultsView)
        End Sub

        ''' <summary>
        ''' Lists the hits of a quick search dialog; without hits the user is told so once (unless
        ''' the dialog told already).
        ''' </summary>
        Public Sub RunQuickSearchFor(searchFor As String, showResults As Boolean, noResultsMessageShown As Boolean, showSearchResultsView As Boolean,
                                     items As Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.HierachyItems.HierarchyItem),
                                     searchByName As Boolean)
            If noResultsMessageShown Then NoResultsMessageAlreadyShown = True
            If (items Is Nothing OrElse items.Count = 0) AndAlso Not NoResultsMessageAlreadyShown Then
                NoResultsMessageAlreadyShown = True
                MsgBox(Global.GartaNia.Fundamentals.Label.GetLabel("@Search_FoundNoItems"), MsgBoxStyle.Information)
            End If
            RunQuickSearch(searchFor, showResults, items, showSearchResultsView OrElse (items IsNot Nothing AndAlso items.Count > 0))
        End Sub

        Private Sub EnterSearchResultsMode()
            _IsSearchResultsMode = True
            SearchResultsCustomViewComboItemLabel.Visible = True
            SearchResultsCustomViewComboItem.Visible = True
        End Sub

        ''' <summary>
        ''' Ends the search results mode: the result view choice goes, the search text is cleared
        ''' when clearText, and the explorer goes back to the selected node.
        ''' </summary>
        Public Sub RemoveNecassaryControlsAndGoBack(clearText As Boolean, hideResultView As Boolean, resetShowAllDocuments As Boolean, raiseClean As Boolean)
            _IsSearchResultsMode = False
            NoResultsMessageAlreadyShown = False
            If clearText Then _SearchTextBox.Text = String.Empty
            If hideResultView Then
                SearchResultsCustomViewComboItemLabel.Visible = False
                SearchResultsCustomViewComboItem.Visible = False
            End If
            If resetShowAllDocuments Then ShowAllDocuments = False
            If raiseClean Then RaiseEvent CleanSearchResultsEvent()
        End Sub
#End Region

    End Class

End Namespace
