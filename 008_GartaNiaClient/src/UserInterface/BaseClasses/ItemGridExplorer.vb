' The common part of the explorers written for this part: a grid that lists the items of type T,
' the selection and the locating of rows. Each explorer adds its columns, loads its items and raises
' its own events from OnGridSelectionChanged / OnGridDoubleClick.
Namespace UserInterface.BaseClasses

    ''' <summary>
    ''' An explorer that lists items of type T in a grid.
    ''' </summary>
    Public Class ItemGridExplorer(Of T As Class)
        Inherits ExplorerBase

        Public ReadOnly MainGrid As ExplorerDataGridView
        Public ReadOnly ItemsBindingSource As BindingSource
        Private ReadOnly _Items As New List(Of T)

        Public Sub New()
            ItemsBindingSource = New BindingSource() With {.DataSource = _Items}
            MainGrid = New ExplorerDataGridView() With {
                .Dock = DockStyle.Fill, .AutoGenerateColumns = False, .AllowUserToAddRows = False,
                .AllowUserToDeleteRows = False, .ReadOnly = True, .RowHeadersVisible = False,
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
            MainGrid.DataSource = ItemsBindingSource
            Controls.Add(MainGrid)
            AddHandler MainGrid.SelectionChanged, Sub(sender As Object, e As EventArgs) If CanGenerateEvent Then OnGridSelectionChanged()
            AddHandler MainGrid.CellDoubleClick, Sub(sender As Object, e As DataGridViewCellEventArgs) If e.RowIndex >= 0 Then OnGridDoubleClick()
            AddHandler MainGrid.KeyDown, Sub(sender As Object, e As KeyEventArgs) OnGridKeyDown(e)
        End Sub

        ''' <summary>While False the explorer raises no selection events.</summary>
        Public Property CanGenerateEvent As Boolean = True

        Protected Sub AddColumn(dataPropertyName As String, headerLabel As String, Optional fill As Boolean = False)
            MainGrid.Columns.Add(New DataGridViewTextBoxColumn() With {
                .DataPropertyName = dataPropertyName, .HeaderText = Client.Label.GetLabel(headerLabel), .Name = dataPropertyName,
                .AutoSizeMode = If(fill, DataGridViewAutoSizeColumnMode.Fill, DataGridViewAutoSizeColumnMode.NotSet), .Width = 150})
        End Sub

        ''' <summary>The items the grid lists.</summary>
        Public ReadOnly Property Items As List(Of T)
            Get
                Return _Items
            End Get
        End Property

        ''' <summary>Shows items (the selection is kept where the same objects stay).</summary>
        Public Overridable Sub SetItems(items As IEnumerable(Of T))
            Dim wasGenerating As Boolean = CanGenerateEvent
            CanGenerateEvent = False
            Try
                _Items.Clear()
                If items IsNot Nothing Then _Items.AddRange(items)
                ' Bound again before the reset: Mono maps each column to a property index of the first
                ' item's type, and the items are often of a derived type (DocumentSearchResult, TaskNotification).
                MainGrid.DataSource = Nothing
                MainGrid.DataSource = ItemsBindingSource
                ItemsBindingSource.ResetBindings(False)
            Finally
                CanGenerateEvent = wasGenerating
            End Try
            If CanGenerateEvent Then OnGridSelectionChanged()
        End Sub

        Public ReadOnly Property RowsCount As Integer
            Get
                Return _Items.Count
            End Get
        End Property

        Public ReadOnly Property SelectedRowsCount As Integer
            Get
                Return MainGrid.SelectedRows.Count
            End Get
        End Property

        ''' <summary>The index of the current row; -1 when none.</summary>
        Public ReadOnly Property SelectedRowIndex As Integer
            Get
                Return If(MainGrid.CurrentRow Is Nothing, -1, MainGrid.CurrentRow.Index)
            End Get
        End Property

        ''' <summary>The selected items, in grid order.</summary>
        Public ReadOnly Property SelectedItems As List(Of T)
            Get
                Dim indexes As List(Of Integer) = GetSortedRowIndexList(MainGrid.SelectedRows)
                Return indexes.Where(Function(i) i >= 0 AndAlso i < _Items.Count).Select(Function(i) _Items(i)).ToList()
            End Get
        End Property

        ''' <summary>The current item (the first selected one); Nothing when none.</summary>
        Public ReadOnly Property SelectedItem As T
            Get
                Dim index As Integer = If(MainGrid.SelectedRows.Count > 0, GetSortedRowIndexList(MainGrid.SelectedRows)(0), SelectedRowIndex)
                Return If(index >= 0 AndAlso index < _Items.Count, _Items(index), Nothing)
            End Get
        End Property

        Public Overrides ReadOnly Property SelectedObject As Object
            Get
                Return SelectedItem
            End Get
        End Property

        ''' <summary>Selects the first row whose item matches; False when none does.</summary>
        Public Function SelectWhere(match As Func(Of T, Boolean)) As Boolean
            For i As Integer = 0 To _Items.Count - 1
                If match(_Items(i)) Then
                    SelectRow(i)
                    Return True
                End If
            Next
            Return False
        End Function

        Public Sub SelectRow(index As Integer)
            If index < 0 OrElse index >= MainGrid.Rows.Count Then Return
            MainGrid.ClearSelection()
            MainGrid.CurrentCell = MainGrid.Rows(index).Cells.Cast(Of DataGridViewCell).FirstOrDefault(Function(c) c.Visible)
            MainGrid.Rows(index).Selected = True
        End Sub

        Public Overrides Sub FocusGrid()
            MainGrid.Focus()
        End Sub

        Protected Overridable Sub OnGridSelectionChanged()
        End Sub

        Protected Overridable Sub OnGridDoubleClick()
        End Sub

        Protected Overridable Sub OnGridKeyDown(e As KeyEventArgs)
            If e.KeyCode = Keys.Enter AndAlso SelectedItem IsNot Nothing Then
                e.Handled = True
                OnGridDoubleClick()
            End If
        End Sub
    End Class

End Namespace
