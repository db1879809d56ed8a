' Further members of the organisation explorer (OUTreeExplorer) and its rows that the main window uses
' (preview, attachments, printing, selection tests), written from their callers in this part.
Namespace UserInterface.OU

    ''' <summary>
    ''' A list of rows; OUItemUniqueKey names one row (id, type, parent, shortcut or not).
    ''' </summary>
    Public Class OUItemList
        Inherits List(Of OUItem)

        Public Class OUItemUniqueKey
            Public Property Id As Integer
            Public Property Type As Global.GartaNia.Fundamentals.Enums.NodeType
            Public Property ParentId As Integer
            Public Property ParentType As Global.GartaNia.Fundamentals.Enums.NodeType
            Public Property IsShortCut As Boolean

            ''' <summary>True when item is the row the key names.</summary>
            Public Function Matches(item As OUItem) As Boolean
                Return item IsNot Nothing AndAlso item.Id = Id AndAlso item.Type = Type AndAlso item.IsShortCut = IsShortCut AndAlso
                    (ParentId = 0 OrElse item.ParentId = ParentId)
            End Function
        End Class
    End Class

    Partial Public Class OUItem
        ''' <summary>The type of the row (the same as Type).</summary>
        Public ReadOnly Property NodeType As Global.GartaNia.Fundamentals.Enums.NodeType
            Get
                Return Type
            End Get
        End Property

        ''' <summary>True for a folder row whose hierarchy item has children.</summary>
        Public ReadOnly Property HasChildFolders As Boolean
            Get
                Return _SourceItem IsNot Nothing AndAlso _SourceItem.HasChilds
            End Get
        End Property

        ''' <summary>The hierarchy item the row was made from; Nothing for other rows.</summary>
        Public ReadOnly Property SourceItem As Global.GartaNia.Fundamentals.Model.HierachyItems.HierarchyItem
            Get
                Return _SourceItem
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The editor of a row's name while it is renamed in the grid.
    ''' </summary>
    Public Class NameCellEditorControl
        Inherits TextBox

        Public Sub New()
            Visible = False
        End Sub

        ''' <summary>Ends the renaming without keeping the typed name.</summary>
        Public Sub CancelEditing()
            Text = String.Empty
            Visible = False
        End Sub
    End Class

    Partial Public Class OUTreeExplorer

        Public Event DocumentPreviewControlAdded(documentPreviewControl As DocumentPreview.DocumentPreview)
        ''' <summary>Raised when Tab is pressed in the grid, to move the focus on.</summary>
        Public Event TabKeyPressed()

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
            If keyData = Keys.Tab AndAlso OUTreeExplorerDataGridView.Focused Then
                RaiseEvent TabKeyPressed()
                Return True
            End If
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

        Private _DocumentPreview As DocumentPreview.DocumentPreview

        ''' <summary>An explorer of the given kind that lists the content of node (a node of tree).</summary>
        Public Sub New(explorerType As BaseClasses.ExplorerBase.ExplorerTypeEnum, node As Fundamentals.Model.Nodes.NodeBase, treeNode As DevComponents.AdvTree.Node,
                       tree As UI.GartaniaTreeView.GartaniaTreeView, isOpenedFromFavouriteTab As Boolean, explorerView As Fundamentals.Model.Explorers.ExplorerView, canGenerateEvent As Boolean)
            Me.New()
            Me.ExplorerType = explorerType
            Me.Node = node
            OUTreeNode = treeNode
            Me.Tree = tree
            Me.IsOpenedFromFavouriteTab = isOpenedFromFavouriteTab
            Me.ExplorerView = explorerView
            Me.CanGenerateEvent = canGenerateEvent
            IsSearchResults = explorerType = BaseClasses.ExplorerBase.ExplorerTypeEnum.Search OrElse explorerType = BaseClasses.ExplorerBase.ExplorerTypeEnum.SearchResults
            ParentNodeType = If(node Is Nothing, Fundamentals.Enums.NodeType.None, node.NodeType)
        End Sub

        ''' <summary>The tree whose node the explorer lists.</summary>
        Public Property Tree As UI.GartaniaTreeView.GartaniaTreeView

        Public ReadOnly Property NameCellEditor As New NameCellEditorControl()

        ''' <summary>The filter of a mail list explorer (the mail list search of the filter view).</summary>
        Public Property SearchFilter As MailList.MailListSearchFilter

        ''' <summary>The rows of a mail list explorer.</summary>
        Public ReadOnly Property MailListItems As List(Of OUItem)
            Get
                Return OUItemList
            End Get
        End Property

        ''' <summary>The rows, as the collection the main window refreshes a reloaded item in.</summary>
        Public ReadOnly Property ExplorerItems As OUTreeExplorer
            Get
                Return Me
            End Get
        End Property

        Public Property FirstDisplayedScrollingRowIndex As Integer
            Get
                Return OUTreeExplorerDataGridView.FirstDisplayedScrollingRowIndex
            End Get
            Set(value As Integer)
                If value >= 0 AndAlso value < OUTreeExplorerDataGridView.RowCount Then OUTreeExplorerDataGridView.FirstDisplayedScrollingRowIndex = value
            End Set
        End Property

        Public ReadOnly Property SelectedItems_GartaNiaList As Fundamentals.Model.GartaNiaObjectList(Of OUItem)
            Get
                Dim result As New Fundamentals.Model.GartaNiaObjectList(Of OUItem)
                For Each item As OUItem In SelectedItems
                    result.Add(item)
                Next
                Return result
            End Get
        End Property

        Public Function SelectedDocumentsCountNew(includeShortcuts As Boolean) As Integer
            Return SelectedDocumentsCount(includeShortcuts)
        End Function

        Public Function SelectedDocumentShortCutsCountNew(includeShortcuts As Boolean) As Integer
            Return SelectedDocumentShortCutsCount(includeShortcuts)
        End Function

        Public Function GetSelectedHierarchyItems() As List(Of Fundamentals.Model.HierachyItems.HierarchyItem)
            Return SelectedItems.Where(Function(item) item.SourceItem IsNot Nothing).Select(Function(item) item.SourceItem).ToList()
        End Function

        ''' <summary>The selected contacts: none, the organisation explorer lists no contacts.</summary>
        Public Function GetSelectedContacts() As Contact.ContactItemList
            Return New Contact.ContactItemList()
        End Function

        ''' <summary>True when a selected row is locked or checked out, which blocks deleting.</summary>
        Public ReadOnly Property IsSelectionBlockDelete As Boolean
            Get
                Return SelectedItems.Any(Function(item) item.Locked OrElse item.CheckedOutToId > 0)
            End Get
        End Property

        Public ReadOnly Property IsDocumentRegistrationSelected As Boolean
            Get
                Return SelectedItems.Any(Function(item) item.Type = Fundamentals.Enums.NodeType.SimpleRegistration)
            End Get
        End Property

        ''' <summary>True when a selected row is an attachment (a child of a document).</summary>
        Public ReadOnly Property SelectionContainsChildAttachments As Boolean
            Get
                Return SelectedItems.Any(Function(item) item.ParentType = Fundamentals.Enums.NodeType.Document)
            End Get
        End Property

        ''' <summary>Agenda items can be re-ordered in an agenda item folder with more than one row.</summary>
        Public ReadOnly Property CanEditAgendaItemsSorting As Boolean
            Get
                Return IsAgendaItemFolderExplorer AndAlso RowsCount > 1
            End Get
        End Property

        ''' <summary>The explorer shows no e-mail grouping control.</summary>
        Public ReadOnly Property EmailGroupingControlIsVisible As Boolean
            Get
                Return False
            End Get
        End Property

        Public Sub ShowEmailGroupingControlFeatureAd()
        End Sub

        ''' <summary>Selects the e-mail (id) of the group parentId.</summary>
        Public Sub ExpandEmailGroup(parentId As Integer, id As Integer)
            SelectItem(id, Fundamentals.Enums.NodeType.Email)
        End Sub

        ''' <summary>Lists the attachments of the document (parent) in the explorer.</summary>
        Public Sub ExploreAttachments(parent As Object, refreshGrid As Boolean, keepSelection As Boolean)
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            Dim id As Integer
            Dim type As Fundamentals.Enums.NodeType = Fundamentals.Enums.NodeType.Document
            If TypeOf parent Is Fundamentals.Model.Nodes.NodeBase Then
                id = DirectCast(parent, Fundamentals.Model.Nodes.NodeBase).Id
                type = DirectCast(parent, Fundamentals.Model.Nodes.NodeBase).NodeType
            ElseIf TypeOf parent Is Fundamentals.Model.Document Then
                id = DirectCast(parent, Fundamentals.Model.Document).Id
            ElseIf TypeOf parent Is OUItem Then
                id = DirectCast(parent, OUItem).Id
                type = DirectCast(parent, OUItem).Type
            End If
            If provider Is Nothing OrElse id <= 0 Then Return
            OUItemList.Clear()
            For Each item As Fundamentals.Model.HierachyItems.HierarchyItem In Fundamentals.Model.HierachyItems.Organization.OrganizationItem.LoadAttachmentsByParents(provider, id.ToString(), CInt(type).ToString(), ExplorerViewId)
                OUItemList.Add(OUItem.ConvertItemToOUItem(item, Resolution, ExplorerType, Nothing))
            Next
            If refreshGrid Then Me.RefreshGrid(keepSelection:=keepSelection)
        End Sub

        ''' <summary>Puts the reloaded item into the list (at the current row) and shows it.</summary>
        Public Overloads Sub RefreshItem(item As Fundamentals.Model.HierachyItems.HierarchyItem)
            If item Is Nothing Then Return
            Dim row As OUItem = OUItem.ConvertItemToOUItem(item, Resolution, ExplorerType, Nothing)
            Dim index As Integer = OUItemList.FindIndex(Function(r) r.Id = item.Id AndAlso r.Type = item.Type)
            If index >= 0 Then
                OUItemList(index) = row
            Else
                OUItemList.Insert(Math.Min(OUItemList.Count, Math.Max(0, GetSelectedRowIndex())), row)
            End If
            RefreshList()
        End Sub

        ''' <summary>
        ''' Before a new quick search: the results' state goes back to its default, without the notice
        ''' of more results that the last search left (resetToDefault).
        ''' </summary>
        Public Sub SearchResultsTemplateComboResetOnDefault(resetToDefault As Boolean)
            If Not resetToDefault Then Return
            MoreSearchResultsPresent = False
            SearchMoreResultsInfoMessage = String.Empty
        End Sub

        ''' <summary>Shows the rows of a search again.</summary>
        Public Sub RefreshGridAfterSearch(reloadData As Boolean, keepSelection As Boolean, searchPreference As Object)
            IsSearchResults = True
            RefreshGrid(reloadData, False, Nothing, keepSelection)
        End Sub

        ''' <summary>Loads the row that key names again and shows it.</summary>
        Public Sub RaiseItemChanged(sender As Object, key As OUItemList.OUItemUniqueKey)
            If OUItemList.Any(Function(item) key.Matches(item)) Then RefreshItem(key.Id, key.Type, False)
        End Sub

        ''' <summary>Loads the row of the object id (of nodeType) again and shows it; an object the explorer does not list is left out.</summary>
        Public Overrides Sub RefreshItem(id As Integer, nodeType As Fundamentals.Enums.NodeType, selectItem As Boolean)
            If Not OUItemList.Any(Function(item) item.Id = id AndAlso item.Type = nodeType) OrElse Common.MyApplication.Provider Is Nothing Then Return
            Dim reloaded As Fundamentals.Model.HierachyItems.HierarchyItem = Fundamentals.Model.HierachyItems.Organization.OrganizationItem.LoadById(
                Common.MyApplication.Provider, id, nodeType,
                Global.GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.GetLocalOffsetHoursSummer(),
                Global.GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.GetLocalOffsetHoursWinter(),
                ExplorerViewId, Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern,
                Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern, Globalization.CultureInfo.CurrentCulture.Name, False)
            If reloaded IsNot Nothing Then RefreshItem(reloaded)
        End Sub

        ''' <summary>RefreshItem in the form the main window's check-in calls; its further flags ask nothing more of this explorer's rows.</summary>
        Public Overloads Sub RefreshItem(id As Integer, nodeType As Fundamentals.Enums.NodeType, selectItem As Boolean, keepSelection As Boolean, level As Integer, refreshPreview As Boolean)
            RefreshItem(id, nodeType, selectItem)
        End Sub

        ''' <summary>Shows the rows again (the explorer's content was changed elsewhere).</summary>
        Public Sub RaiseEventRefreshNeeded()
            RefreshGrid(keepSelection:=True)
        End Sub

        ''' <summary>Opens the selected document (as a double click on its row does).</summary>
        Public Sub ShowDocument()
            If SelectedItem IsNot Nothing Then RaiseEvent OUGridDoubleClick(SelectedItem)
        End Sub

        ''' <summary>Sorts the rows by name, ascending.</summary>
        Public Sub ApplyDefaultCustomColumnSorting()
            OUItemList.Sort(Function(a, b) String.Compare(a.ItemName, b.ItemName, StringComparison.CurrentCultureIgnoreCase))
            RefreshList()
        End Sub

        Public Sub HideAgendaColumns()
            For Each column As DataGridViewColumn In OUTreeExplorerDataGridView.Columns
                If column.DataPropertyName IsNot Nothing AndAlso column.DataPropertyName.StartsWith("Agenda") Then column.Visible = False
            Next
        End Sub

        Public Sub BuildContextMenuForSelectedItems()
            If OUTreeExplorerDataGridView.ContextMenuStrip Is Nothing OrElse OUTreeExplorerDataGridView.CurrentRow Is Nothing Then Return
            Dim bounds As Rectangle = OUTreeExplorerDataGridView.GetRowDisplayRectangle(OUTreeExplorerDataGridView.CurrentRow.Index, True)
            OUTreeExplorerDataGridView.ContextMenuStrip.Show(OUTreeExplorerDataGridView, New Point(bounds.Left + 20, bounds.Bottom))
        End Sub

        Public Sub BuildContextMenuForEmptySpace()
            ClearSelection()
            If OUTreeExplorerDataGridView.ContextMenuStrip IsNot Nothing Then OUTreeExplorerDataGridView.ContextMenuStrip.Show(Cursor.Position)
        End Sub

        ''' <summary>Takes the drag-and-drop highlight off the rows.</summary>
        Public Sub RemoveDnDHighlightStyle()
            For Each row As DataGridViewRow In OUTreeExplorerDataGridView.Rows
                row.DefaultCellStyle.BackColor = Color.Empty
            Next
        End Sub

        Public Sub CheckMouseLeave()
            If Not OUTreeExplorerDataGridView.ClientRectangle.Contains(OUTreeExplorerDataGridView.PointToClient(Cursor.Position)) Then RemoveDnDHighlightStyle()
        End Sub

        ''' <summary>The preview of the selected document (made on first use, docked on the right).</summary>
        Public Function GetDocumentPreview() As DocumentPreview.DocumentPreview
            Return _DocumentPreview
        End Function

        ''' <summary>Shows the preview of the selected document unless PreventDocumentPreview is set.</summary>
        Public Sub ShowPreviewDependingOnSetting()
            If PreventDocumentPreview Then Return
            If _DocumentPreview Is Nothing Then
                _DocumentPreview = New DocumentPreview.DocumentPreview() With {.Dock = DockStyle.Right, .Width = Math.Max(200, Width \ 3)}
                Controls.Add(_DocumentPreview)
                RaiseEvent DocumentPreviewControlAdded(_DocumentPreview)
            End If
            Dim item As OUItem = SelectedItem
            If item IsNot Nothing AndAlso item.Type = Fundamentals.Enums.NodeType.Document AndAlso Common.MyApplication.Provider IsNot Nothing Then
                _DocumentPreview.Document = Fundamentals.Model.Document.LoadById(Common.MyApplication.Provider, item.Id)
            End If
        End Sub

        ''' <summary>Keeps the preview at a third of the explorer's width.</summary>
        Public Sub OUTreeExplorerPreview_Resize(sender As Object, e As EventArgs)
            If _DocumentPreview IsNot Nothing Then _DocumentPreview.Width = Math.Max(200, Width \ 3)
        End Sub

        ''' <summary>Writes the rows (the visible columns) to a CSV file and opens it.</summary>
        Public Sub PrintGridToExcel()
            Dim path As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "GartaNia_" & Guid.NewGuid().ToString("N") & ".csv")
            Dim columns As List(Of DataGridViewColumn) = OUTreeExplorerDataGridView.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).ToList()
            Using writer As New System.IO.StreamWriter(path, False, System.Text.Encoding.UTF8)
                writer.WriteLine(String.Join(";", columns.Select(Function(c) c.HeaderText)))
                For Each row As DataGridViewRow In OUTreeExplorerDataGridView.Rows
                    writer.WriteLine(String.Join(";", columns.Select(Function(c) System.Convert.ToString(row.Cells(c.Index).FormattedValue).Replace(";", ","))))
                Next
            End Using
            Process.Start(path)
        End Sub

        ''' <summary>Prints the rows (the visible columns) on the printer the user picks (a PDF printer gives a PDF).</summary>
        Public Sub PrintGridToPdf()
            Dim lines As New List(Of String)
            Dim columns As List(Of DataGridViewColumn) = OUTreeExplorerDataGridView.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).ToList()
            lines.Add(String.Join("    ", columns.Select(Function(c) c.HeaderText)))
            For Each row As DataGridViewRow In OUTreeExplorerDataGridView.Rows
                lines.Add(String.Join("    ", columns.Select(Function(c) System.Convert.ToString(row.Cells(c.Index).FormattedValue))))
            Next
            Using document As New System.Drawing.Printing.PrintDocument(), dialog As New PrintDialog()
                Dim next_ As Integer = 0
                AddHandler document.PrintPage, Sub(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)
                                                   Dim y As Single = e.MarginBounds.Top
                                                   While next_ < lines.Count AndAlso y + Font.Height <= e.MarginBounds.Bottom
                                                       e.Graphics.DrawString(lines(next_), Font, Brushes.Black, e.MarginBounds.Left, y)
                                                       y += Font.Height
                                                       next_ += 1
                                                   End While
                                                   e.HasMorePages = next_ < lines.Count
                                               End Sub
                dialog.Document = document
                If dialog.ShowDialog(FindForm()) = DialogResult.OK Then document.Print()
            End Using
        End Sub
    End Class

End Namespace
