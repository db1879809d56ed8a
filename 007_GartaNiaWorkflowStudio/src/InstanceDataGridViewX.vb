' A grid control that lists workflow instance search results and tracks the user's selection. On
' load it sets localized header and tooltip text for four columns, and the inner grid's selection
' change is re-raised as this control's own event. SelectedItem returns the bound item for the
' selected row, and each data row's item paints its own cells. A right-click on the header of
' column index 5 builds a two-entry sort menu whose tags SortItem parses, and the sort direction
' is kept in a field between clicks. SetStatusBar refills a status container with labels built
' from this control.
Imports GartaNia.Client

Public Class InstanceDataGridViewX
    Public Event SelectionChanged()
    ''' <summary>
    ''' Each column's header text and tooltip use the same label key, so the two always match.
    ''' </summary>
    Private Sub WorkflowDataGridViewX_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        NameDataGridViewTextBoxColumn.HeaderText = GartaNia.Client.Label.GetLabel("@Workflow_Name")
        NameDataGridViewTextBoxColumn.ToolTipText = GartaNia.Client.Label.GetLabel("@Workflow_Name")

        BasedOnDataGridViewTextBoxColumn.HeaderText = GartaNia.Client.Label.GetLabel("@General_BasedOn")
        BasedOnDataGridViewTextBoxColumn.ToolTipText = GartaNia.Client.Label.GetLabel("@General_BasedOn")

        InitiatedDataGridViewTextBoxColumn.HeaderText = GartaNia.Client.Label.GetLabel("@General_Initiated")
        InitiatedDataGridViewTextBoxColumn.ToolTipText = GartaNia.Client.Label.GetLabel("@General_Initiated")

        StartedCompletedDataGridViewTextBoxColumn.HeaderText = GartaNia.Client.Label.GetLabel("@General_StartedCompleted")
        StartedCompletedDataGridViewTextBoxColumn.ToolTipText = GartaNia.Client.Label.GetLabel("@General_StartedCompleted")
    End Sub
    ''' <summary>
    ''' Re-raised without arguments, so listeners read SelectedItem to find the new row.
    ''' </summary>
    Private Sub DataGridViewX_SelectionChanged(sender As Object, e As EventArgs) Handles CustomDataGridViewX.SelectionChanged
        RaiseEvent SelectionChanged()
    End Sub
    Public Sub ClearSelection()
        CustomDataGridViewX.ClearSelection()
    End Sub
    ''' <summary>
    ''' Uses the first selected row's index as a position in BindingSource, so it relies on grid row
    ''' order matching binding order. Returns Nothing when no row is selected, BindingSource is
    ''' Nothing, or that entry is Nothing.
    ''' </summary>
    Public ReadOnly Property SelectedItem As InstanceSearchResultItem
        Get
            If CustomDataGridViewX.SelectedRows IsNot Nothing AndAlso
            CustomDataGridViewX.SelectedRows.Count > 0 AndAlso BindingSource IsNot Nothing AndAlso
            BindingSource(CustomDataGridViewX.SelectedRows(0).Index) IsNot Nothing Then
                Return DirectCast(BindingSource(CustomDataGridViewX.SelectedRows(0).Index), InstanceSearchResultItem)
            End If
            Return Nothing
        End Get
    End Property
    Private Sub DataGridViewX_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles CustomDataGridViewX.CellPainting
        ' The header row has RowIndex -1 and is skipped, so only data rows are handed to an item
        ' for painting.
        If e.RowIndex >= 0 Then
            Dim gridView As DevComponents.DotNetBar.Controls.DataGridViewX = CType(sender, DevComponents.DotNetBar.Controls.DataGridViewX)
            ' The grid's DataSource must be a BindingSource holding InstanceSearchResultItem
            ' entries, or the casts throw.
            Dim item As InstanceSearchResultItem = DirectCast(DirectCast(gridView.DataSource, BindingSource)(e.RowIndex), InstanceSearchResultItem)
            item.PaintCell(gridView, e)
        End If
    End Sub
    Private Sub CustomDataGridViewX_CellMouseDown(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles CustomDataGridViewX.CellMouseDown
        ' The menu is emptied on every mouse down with any button, and it is refilled only on a
        ' right-click on the header of column index 5.
        CurrentContextMenu.Items.Clear()
        If e.Button = MouseButtons.Right AndAlso e.RowIndex = -1 AndAlso e.ColumnIndex = 5 Then
            BuildContextMenu_SortItems(e)
        End If
    End Sub
    Private Sub BuildContextMenu_SortItems(e As DataGridViewCellMouseEventArgs)
        'add started
        Dim mnuItem As New ToolStripMenuItem
        mnuItem.Text = GartaNia.Client.Label.GetLabel("@General_SortByStarted")
        ' The tag joins an action prefix and the column name, for example "SortByStarted" followed
        ' by the column name. SortItem removes the prefix to get the column back.
        mnuItem.Tag = "SortByStarted" + CustomDataGridViewX.Columns(e.ColumnIndex).Name
        AddHandler mnuItem.Click, AddressOf SortItem
        CurrentContextMenu.Items.Add(mnuItem)

        'add completed

        mnuItem = New ToolStripMenuItem
        mnuItem.Text = GartaNia.Client.Label.GetLabel("@General_SortByCompleted")
        mnuItem.Tag = "SortByCompleted" + CustomDataGridViewX.Columns(e.ColumnIndex).Name
        AddHandler mnuItem.Click, AddressOf SortItem
        CurrentContextMenu.Items.Add(mnuItem)
    End Sub
    Protected Sub SortItem(ByVal sender As Object, ByVal e As EventArgs)
        Dim mnuItem As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        ' InStr is 1-based and returns 0 when the text is not found, so greater than 0 means the
        ' prefix is present.
        If InStr(mnuItem.Tag.ToString(), "SortByStarted") > 0 Then
            Dim columnName As String = Replace(mnuItem.Tag.ToString(), "SortByStarted", "")
            ' Only the StartedCompleted column name is handled, and any other name does nothing.
            Select Case columnName
                Case "StartedCompletedDataGridViewTextBoxColumn"
                    SortStartedCompletedDataGridViewTextBoxColumnByProperty("StartedTitle")
            End Select

        ElseIf InStr(mnuItem.Tag.ToString(), "SortByCompleted") > 0 Then
            Dim columnName As String = Replace(mnuItem.Tag.ToString(), "SortByCompleted", "")
            Select Case columnName
                Case "StartedCompletedDataGridViewTextBoxColumn"
                    SortStartedCompletedDataGridViewTextBoxColumnByProperty("CompletedTitle")
            End Select
        End If

    End Sub
    ''' <summary>
    ''' Picking the property the column is already bound to flips the direction, while picking the
    ''' other property rebinds the column and starts at Ascending. For example, with the column
    ''' bound to CompletedTitle, three StartedTitle clicks sort ascending, then descending, then
    ''' ascending again.
    ''' </summary>
    Private Sub SortStartedCompletedDataGridViewTextBoxColumnByProperty(propertyName As String)
        If StartedCompletedDataGridViewTextBoxColumn.DataPropertyName = propertyName Then
            If StartedCompletedDataGridViewTextBoxColumn_ListSortDirection = ComponentModel.ListSortDirection.Ascending Then
                StartedCompletedDataGridViewTextBoxColumn_ListSortDirection = ComponentModel.ListSortDirection.Descending
            Else
                StartedCompletedDataGridViewTextBoxColumn_ListSortDirection = ComponentModel.ListSortDirection.Ascending
            End If
        Else
            StartedCompletedDataGridViewTextBoxColumn.DataPropertyName = propertyName
            StartedCompletedDataGridViewTextBoxColumn_ListSortDirection = ComponentModel.ListSortDirection.Ascending
        End If
        CustomDataGridViewX.Sort(StartedCompletedDataGridViewTextBoxColumn, StartedCompletedDataGridViewTextBoxColumn_ListSortDirection)
    End Sub
    ''' <summary>
    ''' Keeps the direction between menu clicks, so
    ''' SortStartedCompletedDataGridViewTextBoxColumnByProperty can toggle it.
    ''' </summary>
    Dim StartedCompletedDataGridViewTextBoxColumn_ListSortDirection As ComponentModel.ListSortDirection = ComponentModel.ListSortDirection.Ascending
    Public Sub SetStatusBar()
        ' The Finally block refreshes the panel even when building the labels fails, and the
        ' exception still propagates.
        Try
            ItemsInformationItemContainer.SubItems.Clear()
            Dim Info As New DictionaryInfoCountWFInstances(Me)
            For Each lblItem As DevComponents.DotNetBar.LabelItem In Info.GetListLabelItem
                ItemsInformationItemContainer.SubItems.Add(lblItem)
            Next
        Finally
            StatusItemPanel.Refresh()
        End Try
    End Sub
End Class
