' The explorer of the journal (the hierarchy items filed under the selected journal item), written
' from its callers in this part.
Namespace UserInterface

    ''' <summary>
    ''' Lists hierarchy items (documents, files ...) in a grid.
    ''' </summary>
    Public Class HierarchyItemExplorer
        Inherits BaseClasses.ItemGridExplorer(Of Fundamentals.Model.HierachyItems.HierarchyItem)

        ''' <summary>Where the explorer is shown, which decides how it locates items.</summary>
        Public Enum TypeLocate
            JournalTypeLocate
            JournalStarterTypeLocate
            CalendarTypeLocate
            CommunicationLab
            OU_OnJournalPanel
            Project
        End Enum

        Public Event GridSelectionChanged(item As Fundamentals.Model.HierachyItems.HierarchyItem, node As DevComponents.AdvTree.Node)
        Public Event GridDoubleClick(item As Fundamentals.Model.HierachyItems.HierarchyItem)

        Public Sub New(items As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.HierachyItems.HierarchyItem), node As Fundamentals.Model.Nodes.NodeBase,
                       treeNode As DevComponents.AdvTree.Node, tree As UI.GartaniaTreeView.GartaniaTreeView, typeLocate As TypeLocate)
            AddColumn("DisplayName", "@General_Name", True)
            AddColumn("Type", "@General_Type")
            AddColumn("Version", "@General_Version")
            _HierarchyItems = items
            Me.Node = node
            ItemNode = treeNode
            Me.Tree = tree
            TypeLocateEn = typeLocate
            SetItems(items)
        End Sub

        Public Property Tree As UI.GartaniaTreeView.GartaniaTreeView

        Public Property TypeLocateEn As TypeLocate = TypeLocate.JournalTypeLocate
        ''' <summary>The tree node (and its model) whose items are listed.</summary>
        Public Property ItemNode As DevComponents.AdvTree.Node
        Public Property Node As Fundamentals.Model.Nodes.NodeBase

        ''' <summary>The grid of the items.</summary>
        Public ReadOnly Property HierarchyItemDataGridView As DevComponents.DotNetBar.Controls.DataGridViewX
            Get
                Return MainGrid
            End Get
        End Property

        ''' <summary>The items listed; setting shows them.</summary>
        Public Property HierarchyItems As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.HierachyItems.HierarchyItem)
            Get
                Return _HierarchyItems
            End Get
            Set(value As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.HierachyItems.HierarchyItem))
                _HierarchyItems = value
            End Set
        End Property
        Private _HierarchyItems As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.HierachyItems.HierarchyItem)

        ''' <summary>True when the selected item can be selected again after a refresh (a row is selected).</summary>
        Public ReadOnly Property CanReselectItem As Boolean
            Get
                Return SelectedItem IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property SelectedHierarchyItem As Fundamentals.Model.HierachyItems.HierarchyItem
            Get
                Return SelectedItem
            End Get
        End Property

        ''' <summary>Shows HierarchyItems, keeping the selected item where it stays.</summary>
        Public Sub RefreshGrid()
            Dim selectedId As Integer = If(SelectedItem Is Nothing, 0, SelectedItem.Id)
            Dim selectedType As Fundamentals.Enums.NodeType = If(SelectedItem Is Nothing, Fundamentals.Enums.NodeType.None, SelectedItem.Type)
            SetItems(_HierarchyItems)
            If selectedId > 0 Then SelectWhere(Function(i) i.Id = selectedId AndAlso i.Type = selectedType)
        End Sub

        Public Function SelectedDocumentsCount(Optional includeShortcuts As Boolean = True) As Integer
            Return SelectedItems.Where(Function(i) i.Type = Fundamentals.Enums.NodeType.Document OrElse (includeShortcuts AndAlso i.Type = Fundamentals.Enums.NodeType.DocumentShortcut)).Count()
        End Function

        Public Function SelectedDocumentShortCutsCount(Optional includeShortcuts As Boolean = True) As Integer
            Return SelectedItems.Where(Function(i) i.Type = Fundamentals.Enums.NodeType.DocumentShortcut).Count()
        End Function

        Public Function GetSelectedRowIndex() As Integer
            Return SelectedRowIndex
        End Function

        ''' <summary>The item of the row as an OUItem; Nothing for a row that does not exist.</summary>
        Public Function GetOuItemByRowIndex(rowIndex As Integer) As OU.OUItem
            If rowIndex < 0 OrElse rowIndex >= Items.Count Then Return Nothing
            Return OU.OUItem.ConvertItemToOUItem(Items(rowIndex), Nothing, ExplorerTypeEnum.ExplorerTypeJournal, Nothing)
        End Function

        ''' <summary>Shows the grid's context menu under the current row.</summary>
        Public Sub BuildAndShowContextMenuForSelectedRow()
            If MainGrid.CurrentRow Is Nothing OrElse MainGrid.ContextMenuStrip Is Nothing Then Return
            Dim bounds As Rectangle = MainGrid.GetRowDisplayRectangle(MainGrid.CurrentRow.Index, True)
            MainGrid.ContextMenuStrip.Show(MainGrid, New Point(bounds.Left + 20, bounds.Bottom))
        End Sub

        Protected Overrides Sub OnGridSelectionChanged()
            RaiseEvent GridSelectionChanged(SelectedItem, ItemNode)
        End Sub

        Protected Overrides Sub OnGridDoubleClick()
            If SelectedItem IsNot Nothing Then RaiseEvent GridDoubleClick(SelectedItem)
        End Sub
    End Class

End Namespace
