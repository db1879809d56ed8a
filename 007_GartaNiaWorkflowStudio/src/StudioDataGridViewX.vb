' Shows workflow search results in a grid, taking the column headers from localized labels when
' the control loads. It raises its own parameterless SelectionChanged event whenever the inner
' grid's selection changes, and each row's item paints its own cells. Callers rebind the grid, and
' can re-sort it, through RefreshGrid.
Imports System.ComponentModel
Imports DevComponents.DotNetBar.Controls

Public Class StudioDataGridViewX
    Public Event SelectionChanged()

    Private Sub WorkflowDataGridViewX_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.NameColumn.HeaderText = Client.Label.GetLabel("@Workflow_Name")
        Me.PermissionsColumn.HeaderText = Client.Label.GetLabel("@General_Rights")
        Me.CreatedColumn.HeaderText = Client.Label.GetLabel("@Document_Created")
        Me.LastEditedColumn.HeaderText = Client.Label.GetLabel("@Document_LastEdited")
        Me.EventManagerColumn.HeaderText = Client.Label.GetLabel("@Workflow_EventManager")
        Me.ManualStartColumn.HeaderText = Client.Label.GetLabel("@General_ManualStart")
        Me.PublishedColumn.HeaderText = Client.Label.GetLabel("@DocumentStatus_Published")
    End Sub

    Private Sub DataGridViewX_SelectionChanged(sender As Object, e As EventArgs) Handles CustomDataGridViewX.SelectionChanged
        RaiseEvent SelectionChanged()
    End Sub

    Public Sub ClearSelection()
        Me.CustomDataGridViewX.ClearSelection()
    End Sub

    Private Sub DataGridViewX_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) _
        Handles CustomDataGridViewX.CellPainting
        ' The header row has index -1 and no bound item.
        If e.RowIndex < 0 Then Exit Sub
        Dim grid = CType(sender, DataGridViewX)
        ' This expects the grid's DataSource to be a BindingSource of WorkflowSearchResultItem
        ' objects; any other type throws an InvalidCastException.
        CType(CType(grid.DataSource, BindingSource)(e.RowIndex), WorkflowSearchResultItem).PaintCell(grid, e)
    End Sub

    Public Sub RefreshGrid(Optional sort As Boolean = False)
        ' The workflow list raises no change events: the grid takes its added and removed rows from here.
        Me.BindingSource.ResetBindings(False)
        If sort Then
            ' A re-sort keeps the user's current column and direction; with no sorted column, it
            ' falls back to the name column, descending.
            If Me.CustomDataGridViewX.SortedColumn IsNot Nothing Then
                If Me.CustomDataGridViewX.SortOrder = SortOrder.Descending Then
                    Me.CustomDataGridViewX.Sort(Me.CustomDataGridViewX.SortedColumn, ListSortDirection.Descending)
                Else
                    Me.CustomDataGridViewX.Sort(Me.CustomDataGridViewX.SortedColumn, ListSortDirection.Ascending)
                End If
            Else
                Me.CustomDataGridViewX.Sort(Me.NameColumn, ListSortDirection.Descending)
            End If
        End If
        ' This repaints the grid, so CellPainting runs again for every visible cell.
        Me.CustomDataGridViewX.Refresh()
    End Sub

End Class
