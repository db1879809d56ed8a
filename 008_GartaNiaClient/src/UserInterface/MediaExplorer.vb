' The media explorer of the main window (the pictures of a media folder as tiles, with a slide show),
' written from its callers in this part; the folder's documents are loaded through the provider.
Namespace UserInterface

    Partial Public Class MediaExplorer

        Public Event GridSelectionChanged(sender As Object, item As OU.OUItem, node As DevComponents.AdvTree.Node)
        Public Event GridDoubleClick(item As OU.OUItem)
        Public Event GridControlAdded(control As ImageControl)
        Public Event TabKeyPressed()
        Public Event SlideShowFinished()

        Private Shared ReadOnly PictureExtensions As String() = {".bmp", ".gif", ".jpg", ".jpeg", ".png", ".tif", ".tiff"}

        Private ReadOnly _Tiles As New FlowLayoutPanel() With {.Dock = DockStyle.Fill, .AutoScroll = True}
        Private ReadOnly _Items As New List(Of OU.OUItem)
        Private ReadOnly _SourceItems As New Dictionary(Of OU.OUItem, Fundamentals.Model.HierachyItems.HierarchyItem)
        Private ReadOnly _Selected As New List(Of ImageControl)
        Private WithEvents _SlideShowTimer As New System.Windows.Forms.Timer() With {.Interval = 3000}
        Private _SlideShowIndex As Integer

        ''' <summary>The editor of a tile's name while it is renamed.</summary>
        Public ReadOnly NameCellEditor As New TextBox() With {.Visible = False}

        Public Sub New()
            Controls.Add(_Tiles)
            Controls.Add(NameCellEditor)
        End Sub

        ''' <summary>An explorer of the pictures of node (a node of tree).</summary>
        Public Sub New(node As Fundamentals.Model.Nodes.NodeBase, treeNode As DevComponents.AdvTree.Node, tree As UI.GartaniaTreeView.GartaniaTreeView, autoShowPreview As Boolean, canGenerateEvent As Boolean)
            Me.New()
            Me.Node = node
            ItemNode = treeNode
            Me.Tree = tree
            Me.AutoShowPreview = autoShowPreview
            Me.CanGenerateEvent = canGenerateEvent
        End Sub

        Public Property Tree As UI.GartaniaTreeView.GartaniaTreeView

#Region "State"
        Public Property CanGenerateEvent As Boolean = True
        Public Property AutoShowPreview As Boolean = True
        ''' <summary>The folder opened from the command line (its slide show starts at once); 0 for none.</summary>
        Public Property FolderIdFromDNOCommandLine As Integer
        ''' <summary>The folder (tree node and model) whose pictures are shown.</summary>
        Public Property ItemNode As DevComponents.AdvTree.Node
        Public Property Node As Fundamentals.Model.Nodes.NodeBase
        ''' <summary>Objects (id, type) to select once they are listed.</summary>
        Public ReadOnly Property ObjectsToSelect As New Dictionary(Of Integer, Fundamentals.Enums.NodeType)

        Public ReadOnly Property AllItems As List(Of OU.OUItem)
            Get
                Return _Items
            End Get
        End Property
#End Region

#Region "Content"
        ''' <summary>Loads the documents of the folder again and shows them as tiles.</summary>
        Public Sub RefreshList()
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            ClearExplorer()
            If provider Is Nothing OrElse Node Is Nothing Then Return
            For Each item As Fundamentals.Model.HierachyItems.HierarchyItem In Fundamentals.Model.HierachyItems.Organization.OrganizationItem.LoadDocumentsByParent(provider, Node.Id, Node.NodeType)
                Dim row As OU.OUItem = OU.OUItem.ConvertItemToOUItem(item, Nothing, Nothing, Nothing)
                _SourceItems(row) = item
                AddTile(row)
            Next
            For Each pair As KeyValuePair(Of Integer, Fundamentals.Enums.NodeType) In ObjectsToSelect.ToList()
                If SelectItem(pair.Key, pair.Value) Then ObjectsToSelect.Remove(pair.Key)
            Next
        End Sub

        ''' <summary>Loads the pictures again (with reload) and selects the document candidateId when it is listed.</summary>
        Public Sub RefreshList(reload As Boolean, candidateId As Integer)
            If reload OrElse _Items.Count = 0 Then RefreshList()
            If candidateId > 0 Then SelectItem(candidateId, Fundamentals.Enums.NodeType.Document)
        End Sub

        Private Sub AddTile(item As OU.OUItem)
            _Items.Add(item)
            Dim tile As New ImageControl(item, Nothing)
            AddHandler tile.Click, Sub(sender As Object, e As EventArgs) SelectTile(tile, (ModifierKeys And Keys.Control) = Keys.Control)
            AddHandler tile.DoubleClick, Sub(sender As Object, e As EventArgs) RaiseEvent GridDoubleClick(tile.OUItem)
            _Tiles.Controls.Add(tile)
            RaiseEvent GridControlAdded(tile)
        End Sub

        Private ReadOnly Property Tiles As IEnumerable(Of ImageControl)
            Get
                Return _Tiles.Controls.OfType(Of ImageControl)()
            End Get
        End Property

        Public Sub ClearExplorer()
            StopSlideShow()
            _Selected.Clear()
            _Items.Clear()
            _SourceItems.Clear()
            _Tiles.Controls.Clear()
        End Sub

        ''' <summary>Loads the document again and shows its tile with the new version.</summary>
        Public Overloads Sub RefreshItem(documentId As Integer, counter As Integer, previewCounter As Integer)
            Dim tile As ImageControl = Tiles.FirstOrDefault(Function(t) t.OUItem IsNot Nothing AndAlso t.OUItem.Id = documentId)
            If tile Is Nothing Then Return
            Dim document As Fundamentals.Model.Document = Fundamentals.Model.Document.LoadById(Common.MyApplication.Provider, documentId)
            If document Is Nothing Then Return
            Dim index As Integer = _Items.IndexOf(tile.OUItem)
            Dim row As OU.OUItem = OU.OUItem.ConvertDocumentToOUItem(document, 0)
            If index >= 0 Then _Items(index) = row
            tile.OUItem = row
        End Sub

        ''' <summary>Loads the selected item again.</summary>
        Public Sub UpdateSelectedItem()
            If SelectedItem IsNot Nothing Then RefreshItem(SelectedItem.Id, -1, -1)
        End Sub

        ''' <summary>Orders the tiles by the item property (e.g. "Title") in the given direction.</summary>
        Public Sub UpdateSorting(sortProperty As String, direction As System.ComponentModel.ListSortDirection)
            Dim prop As System.Reflection.PropertyInfo = GetType(OU.OUItem).GetProperty(If(sortProperty, String.Empty))
            If prop Is Nothing Then Return
            Dim ordered As List(Of ImageControl) = Tiles.OrderBy(Function(t) TryCast(prop.GetValue(t.OUItem), IComparable)).ToList()
            If direction = System.ComponentModel.ListSortDirection.Descending Then ordered.Reverse()
            _Tiles.SuspendLayout()
            For i As Integer = 0 To ordered.Count - 1
                _Tiles.Controls.SetChildIndex(ordered(i), i)
            Next
            _Tiles.ResumeLayout()
        End Sub
#End Region

#Region "Selection"
        Private Sub SelectTile(tile As ImageControl, addToSelection As Boolean)
            If Not addToSelection Then
                For Each selected As ImageControl In _Selected
                    selected.BackColor = SystemColors.Control
                Next
                _Selected.Clear()
            End If
            If tile IsNot Nothing AndAlso Not _Selected.Contains(tile) Then
                _Selected.Add(tile)
                tile.BackColor = SystemColors.Highlight
                _Tiles.ScrollControlIntoView(tile)
            End If
            If CanGenerateEvent Then RaiseEvent GridSelectionChanged(Me, SelectedItem, ItemNode)
        End Sub

        Public ReadOnly Property SelectedControl As ImageControl
            Get
                Return _Selected.FirstOrDefault()
            End Get
        End Property

        Public ReadOnly Property SelectedItem As OU.OUItem
            Get
                Return SelectedControl?.OUItem
            End Get
        End Property

        Public Overrides ReadOnly Property SelectedObject As Object
            Get
                Return SelectedItem
            End Get
        End Property

        Public ReadOnly Property SelectedItems As List(Of OU.OUItem)
            Get
                Return _Selected.Select(Function(t) t.OUItem).ToList()
            End Get
        End Property

        Public ReadOnly Property SelectedItems_GartaNiaList As Fundamentals.Model.GartaNiaObjectList(Of OU.OUItem)
            Get
                Dim result As New Fundamentals.Model.GartaNiaObjectList(Of OU.OUItem)
                For Each item As OU.OUItem In SelectedItems
                    result.Add(item)
                Next
                Return result
            End Get
        End Property

        Public ReadOnly Property SelectedHierarchyItems As List(Of Fundamentals.Model.HierachyItems.HierarchyItem)
            Get
                Return SelectedItems.Where(Function(i) _SourceItems.ContainsKey(i)).Select(Function(i) _SourceItems(i)).ToList()
            End Get
        End Property

        Public ReadOnly Property SelectedItemsCount As Integer
            Get
                Return _Selected.Count
            End Get
        End Property

        Public ReadOnly Property SelectedDocumentsCount As Integer
            Get
                Return SelectedItems.Where(Function(i) i.Type = Fundamentals.Enums.NodeType.Document).Count()
            End Get
        End Property

        Public ReadOnly Property SelectedFoldersCount As Integer
            Get
                Return SelectedItems.Where(Function(i) i.Type = Fundamentals.Enums.NodeType.FileFolder).Count()
            End Get
        End Property

        Public Function SelectItem(id As Integer, type As Fundamentals.Enums.NodeType) As Boolean
            Dim tile As ImageControl = Tiles.FirstOrDefault(Function(t) t.OUItem IsNot Nothing AndAlso t.OUItem.Id = id AndAlso (t.OUItem.Type = type OrElse type = Fundamentals.Enums.NodeType.Document))
            If tile Is Nothing Then Return False
            SelectTile(tile, False)
            Return True
        End Function

        Public Sub SelectItems(items As IEnumerable(Of OU.OUItem))
            SelectTile(Nothing, False)
            For Each item As OU.OUItem In items
                Dim tile As ImageControl = Tiles.FirstOrDefault(Function(t) t.OUItem IsNot Nothing AndAlso t.OUItem.Id = item.Id AndAlso t.OUItem.Type = item.Type)
                If tile IsNot Nothing Then SelectTile(tile, True)
            Next
        End Sub

        ''' <summary>Selects the first picture when none is selected; True when it did.</summary>
        Public ReadOnly Property SelectFirstItemIfFilmStrip As Boolean
            Get
                If SelectedControl IsNot Nothing OrElse Not Tiles.Any() Then Return False
                SelectTile(Tiles.First(), False)
                Return True
            End Get
        End Property

        Public Sub ClearSelection()
            SelectTile(Nothing, False)
        End Sub

        ''' <summary>Moves the selection from control by the navigation key of e.</summary>
        Public Overloads Sub SelectNextControl(control As ImageControl, e As KeyEventArgs)
            Dim tiles As List(Of ImageControl) = Tiles.ToList()
            If tiles.Count = 0 Then Return
            Dim index As Integer = If(control Is Nothing, -1, tiles.IndexOf(control))
            Dim perRow As Integer = Math.Max(1, _Tiles.ClientSize.Width \ Math.Max(1, tiles(0).Width + tiles(0).Margin.Horizontal))
            Select Case e.KeyCode
                Case Keys.Right : index += 1
                Case Keys.Left : index -= 1
                Case Keys.Down : index += perRow
                Case Keys.Up : index -= perRow
                Case Keys.Home : index = 0
                Case Keys.End : index = tiles.Count - 1
                Case Keys.PageDown : index += perRow * 3
                Case Keys.PageUp : index -= perRow * 3
                Case Else : Return
            End Select
            e.Handled = True
            SelectTile(tiles(Math.Min(tiles.Count - 1, Math.Max(0, index))), e.Shift)
        End Sub

        Public Overrides Sub FocusGrid()
            _Tiles.Focus()
        End Sub

        Public Sub FocusSelection()
            If SelectedControl IsNot Nothing Then SelectedControl.Focus() Else FocusGrid()
        End Sub

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
            If keyData = Keys.Tab Then
                RaiseEvent TabKeyPressed()
                Return True
            End If
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function
#End Region

#Region "Preview and slide show"
        Public Sub ClearPreview()
            NameCellEditor.Visible = False
        End Sub

        Public Sub CleanMediaPlayer()
            StopSlideShow()
            ClearPreview()
        End Sub

        ''' <summary>The pictures the slide show can show (with onlySelected the selected ones, when more than one is selected).</summary>
        Public Function GetListOfAvailableForSlideShowImages(useSelection As Boolean) As List(Of OU.OUItem)
            Dim source As List(Of OU.OUItem) = If(useSelection AndAlso SelectedItemsCount > 1, SelectedItems, _Items)
            Return source.Where(Function(i) i.Extension IsNot Nothing AndAlso PictureExtensions.Contains(i.Extension.ToLowerInvariant())).ToList()
        End Function

        Public Function IsStartStopSlideShowAvailable() As Boolean
            Return GetListOfAvailableForSlideShowImages(False).Count > 1
        End Function

        Public Function IsFullScreenSlideShowAvailable() As Boolean
            Return GetListOfAvailableForSlideShowImages(False).Count > 0
        End Function

        Public ReadOnly Property SlideShowIsStarted As Boolean
            Get
                Return _SlideShowTimer.Enabled
            End Get
        End Property

        ''' <summary>Selects the pictures one after the other (every 3 seconds).</summary>
        Public Sub StartSlideShow()
            If Not IsStartStopSlideShowAvailable() Then Return
            _SlideShowIndex = 0
            _SlideShowTimer.Start()
        End Sub

        ''' <summary>The slide show in a full screen window.</summary>
        Public Sub StartFullScreenSlideShow()
            Dim pictures As List(Of OU.OUItem) = GetListOfAvailableForSlideShowImages(True)
            If pictures.Count = 0 Then Return
            Using form As New Form() With {.WindowState = FormWindowState.Maximized, .FormBorderStyle = FormBorderStyle.None, .BackColor = Color.Black, .KeyPreview = True}
                Dim title As New System.Windows.Forms.Label() With {.Dock = DockStyle.Fill, .ForeColor = Color.White, .TextAlign = ContentAlignment.MiddleCenter}
                form.Controls.Add(title)
                Dim index As Integer = 0
                title.Text = pictures(0).Title
                Dim timer As New System.Windows.Forms.Timer() With {.Interval = 3000}
                AddHandler timer.Tick, Sub(sender As Object, e As EventArgs)
                                           index += 1
                                           If index >= pictures.Count Then
                                               form.Close()
                                           Else
                                               title.Text = pictures(index).Title
                                           End If
                                       End Sub
                AddHandler form.KeyDown, Sub(sender As Object, e As KeyEventArgs) If e.KeyCode = Keys.Escape Then form.Close()
                timer.Start()
                form.ShowDialog(FindForm())
                timer.Dispose()
            End Using
            RaiseEvent SlideShowFinished()
        End Sub

        Public Sub StopSlideShow()
            If Not _SlideShowTimer.Enabled Then Return
            _SlideShowTimer.Stop()
            RaiseEvent SlideShowFinished()
        End Sub

        Private Sub SlideShowTimer_Tick(sender As Object, e As EventArgs) Handles _SlideShowTimer.Tick
            Dim pictures As List(Of OU.OUItem) = GetListOfAvailableForSlideShowImages(False)
            If _SlideShowIndex >= pictures.Count Then
                StopSlideShow()
                Return
            End If
            SelectItem(pictures(_SlideShowIndex).Id, pictures(_SlideShowIndex).Type)
            _SlideShowIndex += 1
        End Sub
#End Region

    End Class

End Namespace
