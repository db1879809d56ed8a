' The explorer of the organisation tree, written from its callers in this part: a grid that lists
' OUItem rows, with the selection, counting, locating and refresh members the main window uses.
Imports GartaNia.Fundamentals.Enums

Namespace UserInterface.OU

    ''' <summary>
    ''' Lists the rows (OUItem) of the selected tree node or of a search in a grid.
    ''' </summary>
    Partial Public Class OUTreeExplorer
        Inherits BaseClasses.ExplorerBase

#Region "Events"
        Public Event GridSelectionChanged(sender As Object, item As OUItem, node As DevComponents.AdvTree.Node)
        Public Event OUGridDoubleClick(item As OUItem)
        Public Event BackToOUButtonClicked()
        Public Event SortingChanged(showDefaultSortingButton As Boolean)
#End Region

#Region "Controls"
        Public WithEvents OUTreeExplorerDataGridView As BaseClasses.ExplorerDataGridView
        Public ReadOnly OUItemListBindingSource As BindingSource
        Public ReadOnly ItemNameDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
        Private ReadOnly ItemTypeDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
        Private WithEvents BackToOUButton As Button
        Private ReadOnly StatusLabel As System.Windows.Forms.Label
        Public ReadOnly NetworkAvailabilityLabeltem As DevComponents.DotNetBar.LabelItem
        Public ReadOnly PreviewButtonItem As DevComponents.DotNetBar.ButtonItem
#End Region

        Public Sub New()
            OUItemListBindingSource = New BindingSource()
            OUItemListBindingSource.DataSource = OUItemList

            OUTreeExplorerDataGridView = New BaseClasses.ExplorerDataGridView()
            OUTreeExplorerDataGridView.Dock = DockStyle.Fill
            OUTreeExplorerDataGridView.AutoGenerateColumns = False
            OUTreeExplorerDataGridView.AllowUserToAddRows = False
            OUTreeExplorerDataGridView.AllowUserToDeleteRows = False
            OUTreeExplorerDataGridView.ReadOnly = True
            OUTreeExplorerDataGridView.RowHeadersVisible = False
            OUTreeExplorerDataGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect

            ItemNameDataGridViewTextBoxColumn = New DataGridViewTextBoxColumn() With {.DataPropertyName = "ItemName", .HeaderText = "Name", .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill}
            ItemTypeDataGridViewTextBoxColumn = New DataGridViewTextBoxColumn() With {.DataPropertyName = "Type", .HeaderText = "Type", .Width = 120}
            OUTreeExplorerDataGridView.Columns.Add(ItemNameDataGridViewTextBoxColumn)
            OUTreeExplorerDataGridView.Columns.Add(ItemTypeDataGridViewTextBoxColumn)
            OUTreeExplorerDataGridView.DataSource = OUItemListBindingSource

            BackToOUButton = New Button() With {.Text = "Back", .Dock = DockStyle.Top, .Visible = False}
            StatusLabel = New System.Windows.Forms.Label() With {.Dock = DockStyle.Bottom, .Height = 20}
            NetworkAvailabilityLabeltem = New DevComponents.DotNetBar.LabelItem()
            PreviewButtonItem = New DevComponents.DotNetBar.ButtonItem()

            Controls.Add(OUTreeExplorerDataGridView)
            Controls.Add(BackToOUButton)
            Controls.Add(StatusLabel)
        End Sub

#Region "State"
        ''' <summary>While False the explorer raises no selection events.</summary>
        Public Property CanGenerateEvent As Boolean = True
        ''' <summary>The tree node whose content is listed.</summary>
        Public Property Node As Fundamentals.Model.Nodes.NodeBase
        Public Property OUTreeNode As DevComponents.AdvTree.Node
        Public Property ParentNodeType As NodeType
        Public Property ExplorerView As Fundamentals.Model.Explorers.ExplorerView
        Public Property Resolution As ImageResolution = ImageResolution.size16px
        Public Property Identifier As String
        Public Property SearchMoreResultsInfoMessage As String
        Public Property MoreSearchResultsPresent As Boolean
        Public Property SkipRecalculateRatio As Boolean
        Public Property PreventDocumentPreview As Boolean
        Public Property DocumentDnDStarted As Boolean
        Public Property ShowAllDocumentsInCase As Boolean
        Public Property NeedForceRefreshGrid As Boolean
        Public Property PageNumber As Integer = 1
        Public Property IsSearchResults As Boolean
        Public Property IsEmailFolderExplorer As Boolean
        Public Property IsAgendaItemFolderExplorer As Boolean
        Public Property IsOpenedFromAgendaTab As Boolean

        ''' <summary>The rows the grid shows.</summary>
        Public ReadOnly Property OUItemList As New List(Of OUItem)

        ''' <summary>All rows of the explorer (the same list).</summary>
        Public ReadOnly Property AllItems As List(Of OUItem)
            Get
                Return OUItemList
            End Get
        End Property

        Public ReadOnly Property ExplorerViewId As Integer
            Get
                Return If(ExplorerView Is Nothing, 0, ExplorerView.ExplorerViewId)
            End Get
        End Property

        Public ReadOnly Property ItemTypeColumnIndex As Integer
            Get
                Return ItemTypeDataGridViewTextBoxColumn.Index
            End Get
        End Property
#End Region

#Region "Selection"
        ''' <summary>
        ''' The grid has the focus of its window: it is focused, or it is where the window's focus is kept while
        ''' another window was active (a button of the window clicked then finds it there, as Windows gives it back).
        ''' </summary>
        Public ReadOnly Property GridIsFocused As Boolean
            Get
                Dim window As System.Windows.Forms.Form = FindForm()
                Return OUTreeExplorerDataGridView.Focused OrElse (ActiveControl Is OUTreeExplorerDataGridView AndAlso window IsNot Nothing AndAlso window.ActiveControl Is Me)
            End Get
        End Property

        Public ReadOnly Property RowsCount As Integer
            Get
                Return OUTreeExplorerDataGridView.Rows.Count
            End Get
        End Property

        Public ReadOnly Property SelectedRowsCount As Integer
            Get
                Return OUTreeExplorerDataGridView.SelectedRows.Count
            End Get
        End Property

        Public ReadOnly Property MultipleSelectionExist As Boolean
            Get
                Return SelectedRowsCount > 1
            End Get
        End Property

        Public Function GetOuItemByRowIndex(rowIndex As Integer) As OUItem
            If rowIndex < 0 OrElse rowIndex >= OUItemListBindingSource.Count Then Return Nothing
            Return TryCast(OUItemListBindingSource(rowIndex), OUItem)
        End Function

        ''' <summary>The selected rows, in grid order.</summary>
        Public ReadOnly Property SelectedItems As List(Of OUItem)
            Get
                Return GetSelectedRowIndexlist().Select(Function(i) GetOuItemByRowIndex(i)).Where(Function(item) item IsNot Nothing).ToList()
            End Get
        End Property

        ''' <summary>The row of the current cell, else the first selected row.</summary>
        Public ReadOnly Property SelectedItem As OUItem
            Get
                If OUTreeExplorerDataGridView.CurrentRow IsNot Nothing AndAlso OUTreeExplorerDataGridView.CurrentRow.Selected Then
                    Return GetOuItemByRowIndex(OUTreeExplorerDataGridView.CurrentRow.Index)
                End If
                Return SelectedItems.FirstOrDefault()
            End Get
        End Property

        Public Overrides ReadOnly Property SelectedObject As Object
            Get
                Return SelectedItem
            End Get
        End Property

        Public Function GetSelectedDocuments() As List(Of OUItem)
            Return SelectedItems.Where(Function(item) item.Type = NodeType.Document).ToList()
        End Function

        Public Function SelectedItemsToNodes() As List(Of Fundamentals.Model.Nodes.NodeBase)
            Return SelectedItems.Select(Function(item) item.ToNodeBase()).Where(Function(node) node IsNot Nothing).ToList()
        End Function

        Private Function CountSelected(type As NodeType, includeShortcuts As Boolean) As Integer
            Return SelectedItems.Where(Function(item) item.Type = type AndAlso (includeShortcuts OrElse Not item.IsShortCut)).Count()
        End Function

        Private Function CountSelectedShortcuts(type As NodeType) As Integer
            Return SelectedItems.Where(Function(item) item.Type = type AndAlso item.IsShortCut).Count()
        End Function

        Public Function SelectedDocumentsCount(Optional includeShortcuts As Boolean = True) As Integer
            Return CountSelected(NodeType.Document, includeShortcuts)
        End Function

        Public Function SelectedDocumentShortCutsCount(Optional includeShortcuts As Boolean = True) As Integer
            Return CountSelectedShortcuts(NodeType.Document)
        End Function

        Public Function SelectedFilesCount(Optional includeShortcuts As Boolean = True) As Integer
            Return CountSelected(NodeType.File, includeShortcuts)
        End Function

        Public Function SelectedFileShortCutsCount(Optional includeShortcuts As Boolean = True) As Integer
            Return CountSelectedShortcuts(NodeType.File)
        End Function

        Public Function SelectedFileFoldersCount() As Integer
            Return CountSelected(NodeType.FileFolder, True)
        End Function

        Public Function SelectedOUCount() As Integer
            Return CountSelected(NodeType.OU, True)
        End Function

        Public Function SelectedOUFolderCount() As Integer
            Return CountSelected(NodeType.OUFolder, True) + CountSelected(NodeType.OuSubFolder, True)
        End Function

        Public Function SelectedFormsCount(Optional includeShortcuts As Boolean = True) As Integer
            Return CountSelected(NodeType.FormDocument, includeShortcuts)
        End Function

        Public Function SelectedFormFoldersCount() As Integer
            Return CountSelected(NodeType.FormFolder, True)
        End Function

        Public ReadOnly Property AreAllSelectedItemsDocumentsAndDocumentShortcuts As Boolean
            Get
                Dim items As List(Of OUItem) = SelectedItems
                Return items.Count > 0 AndAlso items.All(Function(item) item.Type = NodeType.Document)
            End Get
        End Property

        Private Shared ReadOnly PictureExtensions As String() = {".bmp", ".gif", ".jpg", ".jpeg", ".png", ".tif", ".tiff"}

        Public ReadOnly Property AreAllSelectedItemsPictures As Boolean
            Get
                Dim items As List(Of OUItem) = SelectedItems
                Return items.Count > 0 AndAlso items.All(Function(item) item.Type = NodeType.Document AndAlso
                                                             item.Extension IsNot Nothing AndAlso PictureExtensions.Contains(item.Extension.ToLowerInvariant()))
            End Get
        End Property

        Public ReadOnly Property IsLinkSelected As Boolean
            Get
                Return SelectedItems.Any(Function(item) item.Type = NodeType.Link)
            End Get
        End Property

        ''' <summary>True when every selected document can be converted to PDF.</summary>
        Public Function ConvertToPdfAllowed() As Boolean
            Dim documents As List(Of OUItem) = GetSelectedDocuments()
            Return documents.Count > 0 AndAlso documents.All(Function(item) item.CanConvertToPdf)
        End Function

        Public Sub ClearSelection()
            OUTreeExplorerDataGridView.ClearSelection()
        End Sub

        Public Function GetSelectedRowIndex() As Integer
            Dim indexes As List(Of Integer) = GetSelectedRowIndexlist()
            Return If(indexes.Count = 0, -1, indexes(0))
        End Function

        Public Function GetSelectedRowIndexlist() As List(Of Integer)
            Return GetSortedRowIndexList(OUTreeExplorerDataGridView.SelectedRows)
        End Function

        Public Sub SetSelectedRowIndex(rowIndex As Integer)
            SetSelectedRowIndexList(New List(Of Integer) From {rowIndex})
        End Sub

        Public Sub SetSelectedRowIndexList(rowIndexes As List(Of Integer))
            OUTreeExplorerDataGridView.ClearSelection()
            For Each rowIndex As Integer In rowIndexes
                If rowIndex >= 0 AndAlso rowIndex < OUTreeExplorerDataGridView.Rows.Count Then
                    OUTreeExplorerDataGridView.Rows(rowIndex).Selected = True
                End If
            Next
        End Sub

        Public Sub EnsureItemVisibility(rowIndex As Integer)
            If rowIndex >= 0 AndAlso rowIndex < OUTreeExplorerDataGridView.Rows.Count Then
                OUTreeExplorerDataGridView.FirstDisplayedScrollingRowIndex = rowIndex
            End If
        End Sub

        ''' <summary>
        ''' Selects the row of the object id of type; False when the explorer lists no such row.
        ''' </summary>
        Public Function SelectItem(id As Integer, type As NodeType, Optional parentId As Integer = 0, Optional parentType As Integer = 0) As Boolean
            For rowIndex As Integer = 0 To OUItemListBindingSource.Count - 1
                Dim item As OUItem = GetOuItemByRowIndex(rowIndex)
                If item IsNot Nothing AndAlso item.Id = id AndAlso item.Type = type Then
                    SetSelectedRowIndex(rowIndex)
                    EnsureItemVisibility(rowIndex)
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Selects the rows of items (same id and type).
        ''' </summary>
        Public Sub SelectItems(items As IEnumerable(Of OUItem), Optional scrollToSelectedObject As Boolean = False)
            Dim indexes As New List(Of Integer)
            For rowIndex As Integer = 0 To OUItemListBindingSource.Count - 1
                Dim row As OUItem = GetOuItemByRowIndex(rowIndex)
                If row IsNot Nothing AndAlso items.Any(Function(item) item.Id = row.Id AndAlso item.Type = row.Type) Then
                    indexes.Add(rowIndex)
                End If
            Next
            SetSelectedRowIndexList(indexes)
            If scrollToSelectedObject AndAlso indexes.Count > 0 Then
                EnsureItemVisibility(indexes(0))
            End If
        End Sub

        ''' <summary>
        ''' Selects the row of id and type, keeping the other selected rows when asked; scrolls it to
        ''' the top when firstDisplayedRowIndex is not -1.
        ''' </summary>
        Public Function LocateGridItem(id As Integer, type As NodeType, preserveExistingSelection As Boolean, firstDisplayedRowIndex As Integer) As Boolean
            Dim indexes As List(Of Integer) = If(preserveExistingSelection, GetSelectedRowIndexlist(), New List(Of Integer))
            For rowIndex As Integer = 0 To OUItemListBindingSource.Count - 1
                Dim item As OUItem = GetOuItemByRowIndex(rowIndex)
                If item IsNot Nothing AndAlso item.Id = id AndAlso item.Type = type Then
                    indexes.Add(rowIndex)
                    SetSelectedRowIndexList(indexes)
                    If firstDisplayedRowIndex <> -1 Then
                        EnsureItemVisibility(rowIndex)
                    End If
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>The tree node of the row at the given point of the grid.</summary>
        Public Function GetNodeByCoords(x As Integer, y As Integer) As Fundamentals.Model.Nodes.NodeBase
            Dim clientPoint As Point = OUTreeExplorerDataGridView.PointToClient(New Point(x, y))
            Dim hit As DataGridView.HitTestInfo = OUTreeExplorerDataGridView.HitTest(clientPoint.X, clientPoint.Y)
            Dim item As OUItem = GetOuItemByRowIndex(hit.RowIndex)
            Return If(item Is Nothing, Nothing, item.ToNodeBase())
        End Function
#End Region

#Region "Content"
        ''' <summary>
        ''' Shows the rows of OUItemList again (after it was changed).
        ''' </summary>
        Public Sub RefreshList()
            OUItemListBindingSource.ResetBindings(False)
        End Sub

        Public Sub RefreshSelectedItems()
            RefreshList()
        End Sub

        ''' <summary>
        ''' Shows the rows of OUItemList again and tells the main window of the selection; with
        ''' forceReload (the main window's "reload from the server") the items under Node are loaded
        ''' from the server first.
        ''' </summary>
        Public Sub RefreshGrid(Optional reloadData As Boolean = False, Optional forceReload As Boolean = False,
                               Optional favouritesListFilter As Object = Nothing, Optional keepSelection As Boolean = False)
            Dim selection As List(Of Integer) = GetSelectedRowIndexlist()
            If forceReload AndAlso ExplorerType = ExplorerTypeEnum.DocumentMailList AndAlso SearchFilter IsNot Nothing AndAlso Common.MyApplication.Provider IsNot Nothing Then
                ' A mail list explorer lists the documents of its filter's mail list type and period.
                Dim culture As Globalization.CultureInfo = Globalization.CultureInfo.CurrentCulture
                Dim items = Fundamentals.Model.MailList.DocumentMailList.LoadBySearchArgs(Common.MyApplication.Provider, SearchFilter.DateFrom, SearchFilter.DateTo, SearchFilter.MailListTypeId,
                    culture.DateTimeFormat.ShortDatePattern, culture.DateTimeFormat.ShortTimePattern, 0, 0, culture.Name)
                OUItemList.Clear()
                If items IsNot Nothing Then
                    OUItemList.AddRange(items.Select(Function(item) OUItem.ConvertItemToOUItem(item, Resolution, ExplorerType, Nothing)))
                End If
            ElseIf forceReload AndAlso Node IsNot Nothing AndAlso Common.MyApplication.Provider IsNot Nothing Then
                Dim culture As Globalization.CultureInfo = Globalization.CultureInfo.CurrentCulture
                Dim items = Fundamentals.Model.HierachyItems.Organization.OrganizationItem.LoadByParent(Common.MyApplication.Provider, Node.Id, Node.NodeType, ExplorerViewId, ExplorerViewId, 0, NodeType.Unknown,
                    False, True, False, IsOpenedFromFavouriteTab, False, 0, ExplorerViewId, culture.DateTimeFormat.ShortDatePattern, culture.DateTimeFormat.ShortTimePattern, 0, 0, culture.Name)
                OUItemList.Clear()
                If items IsNot Nothing Then
                    OUItemList.AddRange(items.Select(Function(item) OUItem.ConvertItemToOUItem(item, Resolution, ExplorerType, Nothing)))
                End If
            End If
            RefreshList()
            If keepSelection Then
                SetSelectedRowIndexList(selection)
            End If
            OnSelectionChanged()
        End Sub

        Public Sub ClearExplorer()
            OUItemList.Clear()
            RefreshList()
        End Sub

        ''' <summary>
        ''' Lists the found items; with refreshGrid the grid shows them at once.
        ''' </summary>
        Public Sub LoadOUItemListFromSearchResults(searchResults As IEnumerable(Of Fundamentals.Model.HierachyItems.HierarchyItem), refreshGrid As Boolean)
            OUItemList.Clear()
            If searchResults IsNot Nothing Then
                For Each found As Fundamentals.Model.HierachyItems.HierarchyItem In searchResults
                    OUItemList.Add(OUItem.ConvertItemToOUItem(found, Resolution, ExplorerTypeEnum.SearchResults, Nothing))
                Next
            End If
            ' The main window unbinds the list before a search (CleanSearchResults): the found items are bound again.
            OUItemListBindingSource.DataSource = OUItemList
            OUTreeExplorerDataGridView.DataSource = OUItemListBindingSource
            IsSearchResults = True
            If refreshGrid Then
                Me.RefreshGrid()
            End If
        End Sub

        ''' <summary>
        ''' Lists the document of a .dno shortcut whose parent is not shown in the tree.
        ''' </summary>
        Public Sub AddDnoObjectWithoutParentRoot(document As Object)
            Dim item As OUItem = TryCast(document, OUItem)
            If item Is Nothing AndAlso TypeOf document Is Fundamentals.Model.Document Then
                item = OUItem.ConvertDocumentToOUItem(DirectCast(document, Fundamentals.Model.Document), 0)
            End If
            If item Is Nothing Then Return
            OUItemList.Clear()
            OUItemList.Add(item)
            RefreshList()
            SetSelectedRowIndex(0)
        End Sub

        Public Sub HideBackToOUButton()
            BackToOUButton.Visible = False
        End Sub

        ''' <summary>
        ''' Shows a message (with its picture) in the explorer's status line.
        ''' </summary>
        Public Sub AddCustomStatusBarMessage(image As Image, text As String)
            StatusLabel.Image = image
            StatusLabel.ImageAlign = ContentAlignment.MiddleLeft
            StatusLabel.Text = "     " & text
        End Sub

        Public Overrides Sub FocusGrid()
            OUTreeExplorerDataGridView.Focus()
        End Sub
#End Region

#Region "Grid events"
        ''' <summary>
        ''' Tells the main window of the current selection (unless events are off).
        ''' </summary>
        Public Sub OnSelectionChanged()
            If Not CanGenerateEvent Then Return
            RaiseEvent GridSelectionChanged(Me, SelectedItem, OUTreeNode)
        End Sub

        Public Sub OUTreeExplorerDataGridView_SelectionChanged(sender As Object, e As EventArgs) Handles OUTreeExplorerDataGridView.SelectionChanged
            If SuppressSelectionChange Then Return
            OnSelectionChanged()
        End Sub

        Private Sub OUTreeExplorerDataGridView_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles OUTreeExplorerDataGridView.CellDoubleClick
            Dim item As OUItem = GetOuItemByRowIndex(e.RowIndex)
            If item IsNot Nothing AndAlso CanGenerateEvent Then
                ' Form data opens its form again (the main window's job for the selected item).
                If item.Type = NodeType.FormData Then
                    Common.MyApplication.ExplorerManager.EditSelectedInExplorerItems()
                Else
                    RaiseEvent OUGridDoubleClick(item)
                End If
            End If
        End Sub

        Private Sub OUTreeExplorerDataGridView_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles OUTreeExplorerDataGridView.ColumnHeaderMouseClick
            RaiseEvent SortingChanged(True)
        End Sub

        Private Sub BackToOUButton_Click(sender As Object, e As EventArgs) Handles BackToOUButton.Click
            RaiseEvent BackToOUButtonClicked()
        End Sub
#End Region

    End Class

End Namespace
