' The main window's drag-and-drop helpers its handlers call (GartaNiaExplorer.MediaExplorer/.DragDropFeedback/.DragDropFiles/.ControlsDragDrop/.ExplorerDragDrop/.AsyncDrop/.SearchByCriteria/.RefreshGrid/.PreviewAndPdf.vb),
' written from those callers: what a selection holds, whether a drop may go to a node, the files a
' drop carries, the highlighted row under the cursor and the refresh after a move.
Imports DevComponents.AdvTree
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes
Imports IdentType = GartaNia.Functions.CopyCutPasteMoveOperations.MultipleObjectsAbilityMatrix.ObjectIdentType

Namespace UserInterface.Forms

    Partial Class GartaNiaExplorer

        Private Delegate Sub RemoveFlyingControlDelegate()
        Private Delegate Sub FlyingControlDelegate(screenPoint As Point, e As DragEventArgs, destinationNode As NodeBase, dndFromWindows As Boolean)

        Private Shared Function AllOf(types As GartaNiaObjectList(Of IdentType), ParamArray allowed As IdentType()) As Boolean
            Return types IsNot Nothing AndAlso types.Count > 0 AndAlso types.All(Function(t) allowed.Contains(t))
        End Function

        Private Function OnlyDocumentsSelected(types As GartaNiaObjectList(Of IdentType)) As Boolean
            Return AllOf(types, IdentType.Document)
        End Function

        Private Function OnlyFilesSelected(types As GartaNiaObjectList(Of IdentType)) As Boolean
            Return AllOf(types, IdentType.File)
        End Function

        Private Function OnlyDocumentShortcutsSelected(types As GartaNiaObjectList(Of IdentType)) As Boolean
            Return AllOf(types, IdentType.DocumentShortCut)
        End Function

        ''' <summary>Documents and document shortcuts, both kinds present.</summary>
        Private Function DocumentsAndDocumentShortcutsSelected(types As GartaNiaObjectList(Of IdentType)) As Boolean
            Return AllOf(types, IdentType.Document, IdentType.DocumentShortCut) AndAlso types.Contains(IdentType.Document) AndAlso types.Contains(IdentType.DocumentShortCut)
        End Function

        Private Function AreAllNodesAttachments(nodes As GartaNiaObjectList(Of NodeBase)) As Boolean
            Return nodes IsNot Nothing AndAlso nodes.Count > 0 AndAlso nodes.All(Function(n) n.NodeType = NodeType.Attachment)
        End Function

        ''' <summary>Shortcuts to the files may be made in target: it takes file shortcuts and the user may manage them there.</summary>
        Private Function CanCreateShortcutsForFiles(files As GartaNiaObjectList(Of NodeBase), target As Object) As Boolean
            Dim destination As NodeBase = TryCast(target, NodeBase)
            If destination Is Nothing OrElse files Is Nothing OrElse files.Count = 0 Then Return False
            For Each file As NodeBase In files
                If Global.GartaNia.Web.MoveHelper.CanMoveFileShortCut(file, destination, Client.Common.MyApplication.Provider, False) <> Global.GartaNia.Web.MoveHelper.CanMoveFileResult.Yes Then Return False
            Next
            Return True
        End Function

        Private Function CanDnDNodes(nodes As GartaNiaObjectList(Of NodeBase), destination As NodeBase) As Boolean
            Return destination IsNot Nothing AndAlso nodes IsNot Nothing AndAlso nodes.Count > 0 AndAlso
                   Not nodes.Any(Function(n) n.Id = destination.Id AndAlso n.NodeType = destination.NodeType)
        End Function

        Private Function CanCopyDocuments(nodes As GartaNiaObjectList(Of NodeBase), destination As NodeBase) As Boolean
            Dim reason As String = Nothing
            Return ItemMoveHelper.CanCreateDocument(destination, reason)
        End Function

        Private Function CanCreateShortcutsForDocuments(nodes As GartaNiaObjectList(Of NodeBase), destination As NodeBase) As Boolean
            Return Fundamentals.Model.FileStatus.Object_CanManageFile(Client.Common.MyApplication.Provider, destination.NodeType, destination.Id, True, Nothing)
        End Function

        Private Function CanMoveDocuments(nodes As GartaNiaObjectList(Of NodeBase), destination As NodeBase) As Boolean
            Dim reason As Global.GartaNia.Functions.MoveRejectReason
            Return CheckPermissionsToMoveNodes(nodes) AndAlso ItemMoveHelper.CanMove(destination, nodes, OfflineState.Undefined, False, reason, True)
        End Function

        Private Function CanCopyDocumentShortCuts(nodes As GartaNiaObjectList(Of NodeBase), destination As NodeBase) As Boolean
            Return CanCreateShortcutsForDocuments(nodes, destination)
        End Function

        ''' <summary>The user may manage (move away) each node where it stands now.</summary>
        Private Function CheckPermissionsToMoveNodes(nodes As GartaNiaObjectList(Of NodeBase)) As Boolean
            If nodes Is Nothing Then Return False
            For Each node As NodeBase In nodes
                If node.NodeType = NodeType.Document AndAlso Not Fundamentals.Model.FileStatus.Object_CanManageDocument(Client.Common.MyApplication.Provider, node.ParentNodeType, node.Parent, node, True) Then Return False
            Next
            Return True
        End Function

        Private Function DragDropCheckCanCreateDocument(destination As NodeBase, e As DragEventArgs) As Boolean
            Dim errorMessage As String = Nothing
            If ItemMoveHelper.CanCreateDocument(destination, errorMessage) Then Return True
            If Not String.IsNullOrEmpty(errorMessage) Then MsgBox(errorMessage, MsgBoxStyle.Exclamation, Label.GetLabel("@General_CannotMoveItem"), Nothing)
            Return False
        End Function

        Private Function DragEnterCheckCanCreateDocument(destination As NodeBase, e As DragEventArgs) As Boolean
            Dim errorMessage As String = Nothing
            Return ItemMoveHelper.CanCreateDocument(destination, errorMessage)
        End Function

        ''' <summary>The names (without path) and the full paths of the files dropped from Windows or Outlook.</summary>
        Private Sub ExtractFilesForDragDrop(e As DragEventArgs, ByRef fileNames As String(), ByRef filePaths As String())
            Dim paths As String() = TryCast(e.Data.GetData(DataFormats.FileDrop, True), String())
            If paths Is Nothing Then paths = GetOutlookAsFile(e)
            If paths Is Nothing Then paths = New String() {}
            filePaths = paths
            fileNames = paths.Select(Function(p) IO.Path.GetFileName(p)).ToArray()
        End Sub

        Private Function GetFileFullNameFromDnD(e As DragEventArgs) As String
            Dim names As String() = Nothing
            Dim paths As String() = Nothing
            ExtractFilesForDragDrop(e, names, paths)
            Return If(paths.Length > 0, paths(0), String.Empty)
        End Function

        Private Function DataContainsFolder(paths As String()) As Boolean
            Return paths IsNot Nothing AndAlso paths.Any(Function(p) IO.Directory.Exists(p))
        End Function

        ''' <summary>The media folder the single dropped item goes to: the folder under the cursor, else the tree's selected node.</summary>
        Private Function ReturnDestinationNodeForMediaFolder(sender As Object, e As DragEventArgs) As NodeBase
            Dim explorer As Client.UserInterface.MediaExplorer = TryCast(sender, Client.UserInterface.MediaExplorer)
            Dim node As NodeBase = Nothing
            If explorer IsNot Nothing AndAlso explorer.Node IsNot Nothing Then node = explorer.Node
            If node Is Nothing Then node = GetOUTreeNodeForDropFiles(GetDestinationTreeNode(sender, e))
            Return node
        End Function

        ''' <summary>Tells the user why the nodes cannot go to the destination.</summary>
        Private Sub DragDropShowReasonOfImpossibleMove(destination As Object, nodes As GartaNiaObjectList(Of NodeBase), reason As Global.GartaNia.Functions.MoveRejectReason)
            Dim text As String
            Select Case reason
                Case Global.GartaNia.Functions.MoveRejectReason.CanMove
                    Return
                Case Global.GartaNia.Functions.MoveRejectReason.NoPermission
                    text = Label.GetLabel("@General_NoPermission")
                Case Global.GartaNia.Functions.MoveRejectReason.TargetIsChild
                    text = Label.GetLabel("@Explorer_DragNDrop_TargetIsChild")
                Case Global.GartaNia.Functions.MoveRejectReason.ThereAreItemsWithTheSameNames
                    text = Label.GetLabel("@Explorer_DragNDrop_SameNames")
                Case Global.GartaNia.Functions.MoveRejectReason.CannotMoveFileToGeneralArchive
                    text = Label.GetLabel("@Explorer_DragNDrop_CannotMoveFileToGeneralArchive")
                Case Else
                    text = Label.GetLabel("@General_CannotMoveItem")
            End Select
            MsgBox(text, MsgBoxStyle.Exclamation, Label.GetLabel("@General_CannotMoveItem"), Nothing)
        End Sub

        ''' <summary>Ends an edit in progress and the auto scroll before a drop is handled.</summary>
        Private Sub UpdateControlsBeforeDragDrop(sender As Object)
            AutoScrollDirection = 0
            If OUTreeExplorer IsNot Nothing AndAlso OUTreeExplorer.OUTreeExplorerDataGridView IsNot Nothing Then
                OUTreeExplorer.OUTreeExplorerDataGridView.SuppressMouseUp = True
                OUTreeExplorer.OUTreeExplorerDataGridView.EndEdit()
            End If
        End Sub

        ''' <summary>No drop while the client works offline or a modal window is open.</summary>
        Private Function CanDragDrop() As Boolean
            Return Client.Common.MyApplication.Provider IsNot Nothing AndAlso Me.CanFocus
        End Function

        ''' <summary>Sets the auto scroll direction from the cursor's place in the explorer's grid (top or bottom edge).</summary>
        Private Sub MouseMoveSimulation(sender As Object, e As DragEventArgs)
            Dim grid As DataGridView = Nothing
            If TypeOf sender Is OU.OUTreeExplorer Then grid = CType(sender, OU.OUTreeExplorer).OUTreeExplorerDataGridView
            If grid Is Nothing OrElse Not grid.IsHandleCreated Then Return
            Dim p As Point = grid.PointToClient(New Point(e.X, e.Y))
            Dim edge As Integer = grid.RowTemplate.Height
            If p.Y < edge + grid.ColumnHeadersHeight Then
                AutoScrollDirection = -1
            ElseIf p.Y > grid.Height - edge Then
                AutoScrollDirection = 1
            Else
                AutoScrollDirection = 0
            End If
        End Sub

        Public Sub ScrollDown()
            If OUTreeExplorer Is Nothing Then Return
            Dim grid As DataGridView = OUTreeExplorer.OUTreeExplorerDataGridView
            If grid.FirstDisplayedScrollingRowIndex >= 0 AndAlso grid.FirstDisplayedScrollingRowIndex < grid.RowCount - 1 Then
                grid.FirstDisplayedScrollingRowIndex += 1
            End If
        End Sub

        ''' <summary>Highlights the row under the cursor (the drop target) in the explorer's or the start page's grid.</summary>
        Private Sub DefineDragOverRowIndex(target As NodeBase, control As Object, x As Integer, y As Integer)
            Dim grid As DataGridView = Nothing
            If TypeOf control Is OU.OUTreeExplorer Then
                grid = CType(control, OU.OUTreeExplorer).OUTreeExplorerDataGridView
            ElseIf TypeOf control Is MostRecentlyUsedFile Then
                grid = CType(control, MostRecentlyUsedFile).Grid
            End If
            If grid Is Nothing OrElse Not grid.IsHandleCreated Then Return
            Dim p As Point = grid.PointToClient(New Point(x, y))
            Dim rowIndex As Integer = grid.HitTest(p.X, p.Y).RowIndex
            grid.ClearSelection()
            If target IsNot Nothing AndAlso rowIndex >= 0 AndAlso rowIndex < grid.RowCount Then grid.Rows(rowIndex).Selected = True
        End Sub

        ''' <summary>Accepts the drop (Copy) when files, Outlook items or client nodes are dragged in.</summary>
        Private Sub Controls_DragEnter(sender As Object, e As DragEventArgs)
            If e.Data.GetDataPresent(DataFormats.FileDrop) OrElse IsDnDFromOutlook(e) OrElse TypeOf e.Data Is ShellIntegration.ShellDataObject Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.None
            End If
        End Sub

        ''' <summary>Reloads the destination's level in the tree and the explorer after documents were moved or copied into it.</summary>
        Public Sub UpdateDestinationNodeAfterDocumentMove(destinationNode As NodeBase)
            If destinationNode Is Nothing Then Return
            Watchers.GartaniaTreeNodeWatcher.Instance.RefreshChildren(destinationNode.Id, destinationNode.NodeType, OUTree, True, NodeKind.None, False, 0, NodeType.None, -1L, True)
            If OUTreeExplorer IsNot Nothing AndAlso OUTreeExplorer.Visible Then OUTreeExplorer.RefreshList()
        End Sub

        ''' <summary>Reloads the level the moved nodes came from.</summary>
        Public Sub UpdateSourceNodeAfterDocumentMove(parentId As Integer, parentType As NodeType)
            Watchers.GartaniaTreeNodeWatcher.Instance.RefreshChildren(parentId, parentType, OUTree, True, NodeKind.None, False, 0, NodeType.None, -1L, True)
        End Sub

        Private Sub UpdateDestinationNodeAfterFileMove(destinationNode As NodeBase)
            UpdateDestinationNodeAfterDocumentMove(destinationNode)
        End Sub

    End Class

End Namespace
