' The favourites view of the main window (the start page tab and one tab per favourite folder) and
' the daily mail explorer, written from their callers in this part; data goes through the provider.
Namespace UserInterface.Favourite

    ''' <summary>
    ''' Tabs: the start page (most recently used) and the user's favourite folders, each listing the
    ''' documents of the folder; the selection of a tab's list is told through the given handler.
    ''' </summary>
    Public Class FavouriteTabsHolder
        Inherits BaseClasses.ExplorerBase

        Public Event ExplorerTypeChanged()
        Public Event OuExplorerAdded(ouExplorer As OU.OUTreeExplorer)
        Public Event SelectedTabChanged As DevComponents.DotNetBar.TabStripTabChangedEventHandler

        Public ReadOnly FavouriteTabControl As New DevComponents.DotNetBar.TabControl() With {.Dock = DockStyle.Fill, .Name = "FavouriteTabControl"}
        Public ReadOnly StartUpPage As StartUp.StartUpPage
        Private ReadOnly _MruTab As DevComponents.DotNetBar.TabItem
        Private ReadOnly _GridSelectionChanged As OU.OUTreeExplorer.GridSelectionChangedEventHandler
        Private ReadOnly _Explorers As New Dictionary(Of DevComponents.DotNetBar.TabItem, OU.OUTreeExplorer)

        Public Sub New(gridSelectionChanged As OU.OUTreeExplorer.GridSelectionChangedEventHandler)
            _GridSelectionChanged = gridSelectionChanged
            Controls.Add(FavouriteTabControl)
            StartUpPage = New StartUp.StartUpPage() With {.Dock = DockStyle.Fill}
            _MruTab = AddTab(Client.Label.GetLabel("@StartUp_RecentlyUsed"), StartUpPage)
            AddHandler FavouriteTabControl.SelectedTabChanged, Sub(sender As Object, e As DevComponents.DotNetBar.TabStripTabChangedEventArgs)
                                                                   RaiseEvent SelectedTabChanged(Me, e)
                                                                   RefreshSelectedTab(FavouriteTabControl.SelectedTab, False)
                                                                   RaiseEvent ExplorerTypeChanged()
                                                               End Sub
            LoadFavouriteTabs()
        End Sub

        Private Function AddTab(text As String, content As Control) As DevComponents.DotNetBar.TabItem
            Dim panel As New DevComponents.DotNetBar.TabControlPanel() With {.Dock = DockStyle.Fill}
            panel.Controls.Add(content)
            Dim tab As New DevComponents.DotNetBar.TabItem() With {.Text = text, .AttachedControl = panel}
            panel.TabItem = tab
            FavouriteTabControl.Controls.Add(panel)
            FavouriteTabControl.Tabs.Add(tab)
            Return tab
        End Function

        ''' <summary>Adds a tab (with a document list) for each favourite folder of the user.</summary>
        Private Sub LoadFavouriteTabs()
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            If provider Is Nothing Then Return
            For Each folder As Fundamentals.Model.Nodes.NodeBase In Fundamentals.Model.Nodes.FavouriteFolderNode.LoadTreeLevel(provider, 0, Fundamentals.Enums.NodeType.FavouriteFolder)
                Dim explorer As New OU.OUTreeExplorer() With {.Dock = DockStyle.Fill, .Node = folder, .IsOpenedFromFavouriteTab = True}
                If _GridSelectionChanged IsNot Nothing Then AddHandler explorer.GridSelectionChanged, _GridSelectionChanged
                _Explorers(AddTab(folder.Name, explorer)) = explorer
                RaiseEvent OuExplorerAdded(explorer)
            Next
        End Sub

        Public ReadOnly Property SelectedTab As DevComponents.DotNetBar.TabItem
            Get
                Return FavouriteTabControl.SelectedTab
            End Get
        End Property

        ''' <summary>The position of the start page tab among the tabs.</summary>
        Public ReadOnly Property MRUPosition As Integer
            Get
                Return FavouriteTabControl.Tabs.IndexOf(_MruTab)
            End Get
        End Property

        Public ReadOnly Property IsMruActive As Boolean
            Get
                Return SelectedTab Is _MruTab
            End Get
        End Property

        Public Sub SelectMruPage()
            FavouriteTabControl.SelectedTab = _MruTab
        End Sub

        ''' <summary>The document list of the selected tab; Nothing on the start page.</summary>
        Public ReadOnly Property OUTreeExplorer As OU.OUTreeExplorer
            Get
                Dim explorer As OU.OUTreeExplorer = Nothing
                If SelectedTab IsNot Nothing Then _Explorers.TryGetValue(SelectedTab, explorer)
                Return explorer
            End Get
        End Property

        ''' <summary>The favourite tabs list documents only, so no tab holds contacts, tasks or journal items.</summary>
        Public ReadOnly Property ContactGroupExplorer As Contact.ContactGroupExplorer
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property TaskList As Task.TaskExplorer
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property HierarchyItemExplorer As HierarchyItemExplorer
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>The table of the selected tab's content (documents), or of the templates on the start page.</summary>
        Public ReadOnly Property SelectedTabTableId As Fundamentals.Enums.TableId
            Get
                Return If(OUTreeExplorer Is Nothing, Fundamentals.Enums.TableId.TemplateTable, Fundamentals.Enums.TableId.Document)
            End Get
        End Property

        Public ReadOnly Property OUItemSelection As List(Of OU.OUItem)
            Get
                If OUTreeExplorer IsNot Nothing Then Return OUTreeExplorer.SelectedItems
                Return New List(Of OU.OUItem)
            End Get
        End Property

        Public ReadOnly Property NodeBaseSelection As List(Of Fundamentals.Model.Nodes.NodeBase)
            Get
                If OUTreeExplorer IsNot Nothing Then Return OUTreeExplorer.SelectedItemsToNodes()
                Return New List(Of Fundamentals.Model.Nodes.NodeBase)
            End Get
        End Property

        ''' <summary>The selected contacts (none: the favourite tabs list documents only).</summary>
        Public Function GetSelected(onlyUniqueItems As Boolean) As Contact.ContactItemList
            Return New Contact.ContactItemList()
        End Function

        ''' <summary>Loads the documents of the tab's favourite folder again (the start page reloads its lists).</summary>
        Public Sub RefreshSelectedTab(Optional tab As DevComponents.DotNetBar.TabItem = Nothing, Optional forceReload As Boolean = False)
            tab = If(tab, SelectedTab)
            If tab Is Nothing Then Return
            If tab Is _MruTab Then
                StartUpPage.RefreshMRUFiles(forceReload)
                Return
            End If
            Dim explorer As OU.OUTreeExplorer = Nothing
            If Not _Explorers.TryGetValue(tab, explorer) OrElse explorer.Node Is Nothing Then Return
            If explorer.OUItemList.Count > 0 AndAlso Not forceReload Then Return
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            explorer.OUItemList.Clear()
            For Each child As Fundamentals.Model.Nodes.NodeBase In Fundamentals.Model.Nodes.NodeBase.LoadTreeLevel(provider, explorer.Node.Id, explorer.Node.NodeType, Fundamentals.Enums.NodeType.Document, showDocuments:=True)
                If TypeOf child Is Fundamentals.Model.Nodes.Document Then
                    Dim document As Fundamentals.Model.Document = Fundamentals.Model.Document.LoadById(provider, child.Id)
                    If document IsNot Nothing Then explorer.OUItemList.Add(OU.OUItem.ConvertDocumentToOUItem(document, 0))
                End If
            Next
            explorer.RefreshGrid(keepSelection:=True)
        End Sub
    End Class

End Namespace

Namespace UserInterface.OU

    ''' <summary>
    ''' Lists the documents of the daily mail; below the list a panel shows the selected document's
    ''' title and summary (its height is SplitterPosition, shown while SplitterExpanded).
    ''' </summary>
    Public Class DailyMailExplorer
        Inherits OUTreeExplorer

        Private ReadOnly _DetailsPanel As New System.Windows.Forms.Label() With {.Dock = DockStyle.Bottom, .Height = 120}
        Private ReadOnly _Splitter As New Splitter() With {.Dock = DockStyle.Bottom}

        Public Sub New(node As Fundamentals.Model.Nodes.NodeBase, treeNode As DevComponents.AdvTree.Node, tree As UI.GartaniaTreeView.GartaniaTreeView)
            MyBase.New(BaseClasses.ExplorerBase.ExplorerTypeEnum.DocumentsInDailyReportPanel, node, treeNode, tree, False, Nothing, True)
            Controls.Add(_Splitter)
            Controls.Add(_DetailsPanel)
            _DetailsPanel.SendToBack()
            AddHandler GridSelectionChanged, Sub(sender As Object, item As OUItem, rowNode As DevComponents.AdvTree.Node)
                                                 _DetailsPanel.Text = If(item Is Nothing, String.Empty, item.Title & Environment.NewLine & item.Summary)
                                             End Sub
        End Sub

        Public ReadOnly Property MainGrid As BaseClasses.ExplorerDataGridView
            Get
                Return OUTreeExplorerDataGridView
            End Get
        End Property

        Public Property SplitterPosition As Integer
            Get
                Return _DetailsPanel.Height
            End Get
            Set(value As Integer)
                If value > 0 Then _DetailsPanel.Height = value
            End Set
        End Property

        Public Property SplitterExpanded As Boolean
            Get
                Return _DetailsPanel.Visible
            End Get
            Set(value As Boolean)
                _DetailsPanel.Visible = value
                _Splitter.Visible = value
            End Set
        End Property

        ''' <summary>Loads the daily mail documents of Node (with reloadData or forceReload) and shows them.</summary>
        Public Shadows Sub RefreshGrid(Optional reloadData As Boolean = False, Optional forceReload As Boolean = False)
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            If (reloadData OrElse forceReload) AndAlso Node IsNot Nothing AndAlso provider IsNot Nothing Then
                OUItemList.Clear()
                For Each child As Fundamentals.Model.Nodes.NodeBase In Fundamentals.Model.Nodes.NodeBase.LoadTreeLevel(provider, Node.Id, Node.NodeType, Fundamentals.Enums.NodeType.DailyMailDocument, showDocuments:=True)
                    Dim document As Fundamentals.Model.Document = Fundamentals.Model.Document.LoadById(provider, child.Id)
                    If document IsNot Nothing Then OUItemList.Add(OUItem.ConvertDocumentToOUItem(document, 0))
                Next
            End If
            MyBase.RefreshGrid(keepSelection:=True)
        End Sub

        ''' <summary>Selects the document's row, adding the document when the list does not hold it.</summary>
        Public Sub LocateDocument(document As Fundamentals.Model.Document)
            If document Is Nothing Then Return
            If SelectItem(document.Id, Fundamentals.Enums.NodeType.Document) Then Return
            OUItemList.Add(OUItem.ConvertDocumentToOUItem(document, 0))
            RefreshList()
            SelectItem(document.Id, Fundamentals.Enums.NodeType.Document)
        End Sub
    End Class

End Namespace
