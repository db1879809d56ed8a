' Decides how drags over the explorer grid, the most-recently-used file list and the media
' explorer are shown, and carries out drops on them, including a timer-driven step-scroll of
' whichever grid is active. Each drag is first sorted as either external (file paths or
' FileGroupDescriptor data) or internal (a ShellDataObject holding explorer nodes). External drags
' are shown as imports. Internal drags are checked against a Ctrl/Alt decision matrix: Ctrl
' copies, Alt creates shortcuts, and no modifier moves. DragOver sets e.Effect to Copy only when
' the drop is allowed, and DragDrop acts only when that Copy effect arrives, so both must resolve
' the destination node the same way. Form-level flags such as CancelDragOver,
' ShowMsgAboutExtensionChange and AutoScrollDirection carry state between these handlers.
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.DotNetBar.Layout
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Controls
Imports GartaNia.Client.UserInterface.Enums
Imports System.Threading
Imports GartaNia.Client.UserInterface.ToolTip
Imports GartaNia.Client.UI
Imports GartaNia.Client.UI.ControlExtensions
Imports GartaNia.Client.UserInterface.Import
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Client.UserInterface.Mail
Imports GartaNia.Client.UserInterface.Calendar
Imports GartaNia.Client.UserInterface.Contacts
Imports GartaNia.Client.UserInterface.ToolStrips
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Client.UserInterface.Hotkeys
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.SearchCapability
Imports GartaNia.Fundamentals.CacheSystem
Imports System.IO
Imports System.Xml.Serialization
Imports GartaNia.Client.UserInterface.OU.MetaData
Imports System.Runtime.InteropServices
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.NodeHelper
Imports GartaNia.Client.UserInterface.BaseClasses.ModuleController
Imports ModuleController = GartaNia.Client.UserInterface.BaseClasses.ModuleController.ModuleController
Imports AsposeFunctions
Imports GartaNia.Client.Grid
Imports GartaNia.Client.Printing
Imports GartaNia.Client.UserInterface.Presentation
Imports GartaNia.Client.UserInterface.Common.ribbon
Imports GartaNia.Client.UserInterface.Common.Grid
Imports ShellIntegration

Namespace UserInterface.Forms

Partial Class GartaNiaExplorer
    Inherits GartaNia.Client.UserInterface.BaseClasses.FormBase
    Implements IMessageFilter, IHiddableForm, IHotKeysDefinable

#Region "Variables"

#End Region

#Region "Methods"

    ''' <summary>
    ''' Scrolls one row up in only one grid, chosen by priority: the auto-scroll MRU grid when it is
    ''' assigned, otherwise the explorer opened from the favourites tab, otherwise the main
    ''' OUTreeExplorer grid.
    ''' </summary>
    Public Sub ScrollUp()
        If AutoScrollMRUFileExplorer IsNot Nothing Then
            ' FirstDisplayedScrollingRowIndex cannot go below 0, so a grid already showing its
            ' first row is left unchanged.
            If AutoScrollMRUFileExplorer.Grid.FirstDisplayedScrollingRowIndex > 0 Then
                AutoScrollMRUFileExplorer.Grid.FirstDisplayedScrollingRowIndex -= 1
            End If
            ' Returning here keeps the tree grids still while the MRU grid is active, even when
            ' the MRU grid is already at its top.
            Return
        End If


        ' Set only when the favourite grid actually moved. If that grid is already at row 0, the
        ' flag stays False and the main OUTreeExplorer grid gets the scroll instead.
        Dim scrollUpDone As Boolean = False
        If CurrentExplorer IsNot Nothing Then
            If TypeOf CurrentExplorer Is OUTreeExplorer Then
                Dim favouriteExplorer As OUTreeExplorer = CType(CurrentExplorer, OUTreeExplorer)
                If favouriteExplorer.IsOpenedFromFavouriteTab Then
                    If favouriteExplorer.OUTreeExplorerDataGridView.FirstDisplayedScrollingRowIndex > 0 Then
                        favouriteExplorer.OUTreeExplorerDataGridView.FirstDisplayedScrollingRowIndex -= 1
                        scrollUpDone = True
                    End If
                End If
            End If
        End If


        If Not scrollUpDone Then
            If OUTreeExplorer IsNot Nothing Then
                If OUTreeExplorer.OUTreeExplorerDataGridView.FirstDisplayedScrollingRowIndex > 0 Then
                    OUTreeExplorer.OUTreeExplorerDataGridView.FirstDisplayedScrollingRowIndex -= 1
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses up the pending direction: 1 scrolls down one row, -1 scrolls up one row, and any other
    ''' value does nothing.
    ''' </summary>
    Private Sub AutoScrollTimer_Tick(ByVal sender As Object, ByVal e As EventArgs)
        Try

            If AutoScrollDirection = 1 Then
                ScrollDown()
            End If

            If AutoScrollDirection = -1 Then
                ScrollUp()
            End If
            ' Resetting to 0 means each direction set produces a single row step. Without the
            ' reset, every later tick would keep scrolling the same way.
            AutoScrollDirection = 0
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Shared by three drag sources, with sender identifying which control raised the event.
    ''' External data follows the import path and exits early; everything else follows the internal
    ''' node-move path.
    ''' </summary>
    Private Sub OUTreeExplorer_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles OUTreeExplorer.DragOver, MediaExplorer.DragOver, StartUpPage.MostRecentlyUsedFile_DragOver_Event

        AddDnDTempoLog("OUTreeExplorer.DragOver")

        ' CancelDragOver is set in DragDrop when the user declines the extension-change prompt;
        ' from then on this handler leaves e.Effect untouched.
        If CancelDragOver Then Exit Sub

        ' Runs before any classification, so it happens on every drag-over event, external or
        ' internal.
        MouseMoveSimulation(sender, e)

        If IsExternalDnDPerformed(e) Then


            ' The destination for an import is resolved from the sender and the screen position in
            ' e.X/e.Y.
            Dim targetNodeBase As Nodes.NodeBase = GetDestinationNodeForDnDImport(sender, e)
            ' Only the tree explorer and the MRU list get a highlighted drag-over row; the media
            ' explorer gets none.
            If TypeOf sender Is OUTreeExplorer Then
                Dim treeExplorer As OUTreeExplorer = CType(sender, OUTreeExplorer)
                DefineDragOverRowIndex(targetNodeBase, treeExplorer, e.X, e.Y)
            End If

            If TypeOf sender Is MostRecentlyUsedFile Then
                Dim mruFile As MostRecentlyUsedFile = CType(sender, MostRecentlyUsedFile)
                DefineDragOverRowIndex(targetNodeBase, mruFile, e.X, e.Y)
            End If


            ' Copy tells the shell the drop is accepted. Scroll still lets the user scroll the
            ' grid but shows that no drop is possible here.
            If DragEnterCheckCanCreateDocument(targetNodeBase, e) Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Scroll
            End If


            ' DragEventArgs supplies screen coordinates, and the flying control is positioned from
            ' this point.
            Dim mp As New Point(e.X, e.Y)

            If sender IsNot Nothing AndAlso TypeOf sender Is Client.UserInterface.MediaExplorer AndAlso GetDropItemsCount(e) = 1 Then
                targetNodeBase = GetDestinationNodeForDnDImport(sender, e)
            End If

            ' True marks the flying control as showing an external import rather than an internal
            ' move.
            ShowFlyingControl(mp, e, targetNodeBase, True)

            ' Exiting here keeps the ShellDataObject logic below from overriding the import
            ' effect.
            Exit Sub

        End If

        ' moveNodeBase stays Nothing for any sender other than OUTreeExplorer, or for data that is
        ' not a ShellDataObject, so the effect below stays Scroll unless the GetOutlookAsFile
        ' check applies.
        Dim moveNodeBase As Nodes.NodeBase = Nothing
        Dim moveNodeBaseExplorer As OUTreeExplorer
        Dim moveNodeBaseSelected As Boolean = False

        If TypeOf sender Is OUTreeExplorer AndAlso TypeOf e.Data Is ShellDataObject Then

            moveNodeBaseExplorer = CType(sender, OUTreeExplorer)
            ' When agenda item sorting is editable, the drag is accepted as-is without resolving a
            ' destination node, so moveNodeBase stays Nothing.
            If moveNodeBaseExplorer.CanEditAgendaItemsSorting Then
                moveNodeBaseSelected = True
            Else

                Dim ShellDataObjectPassed As ShellDataObject = CType(e.Data, ShellDataObject)

                moveNodeBase = moveNodeBaseExplorer.GetNodeByCoords(e.X, e.Y)

                ' Dropping on empty space below the rows resolves to no node. It falls back to the
                ' node selected in OUTree only when every dragged node is an attachment.
                If moveNodeBase Is Nothing Then
                    If AreAllNodesAttachments(ShellDataObjectPassed.SelectedItems) Then
                        'move to attachments allowed only when desringer we move has attachments
                        moveNodeBase = OUTree.GetSelectedNodeBase()

                    End If
                End If


                ' Evaluated on every drag-over event, so the shown effect follows the Ctrl/Alt
                ' keys as the user presses or releases them mid-drag.
                moveNodeBaseSelected = CanDnDExplorerItems(ShellDataObjectPassed.SelectedItems, moveNodeBase)

            End If

            DefineDragOverRowIndex(moveNodeBase, moveNodeBaseExplorer, e.X, e.Y)

        End If

        If moveNodeBaseSelected Then
            AddDnDTempoLog("OUTreeExplorer.DragOver-1")
            e.Effect = DragDropEffects.Copy
        Else
            AddDnDTempoLog("OUTreeExplorer.DragOver-2")
            e.Effect = DragDropEffects.Scroll
        End If

        ' A non-Nothing result forces Copy, even when the node checks above rejected the drop.
        If GetOutlookAsFile(e, True) IsNot Nothing Then
            AddDnDTempoLog("OUTreeExplorer.DragOver-3")
            e.Effect = DragDropEffects.Copy
        End If

        Dim moveMP As New Point(e.X, e.Y)
        ' False marks the flying control as showing an internal move.
        ShowFlyingControl(moveMP, e, moveNodeBase, False)
    End Sub

    ''' <summary>
    ''' Returns True when the data is not a ShellDataObject and either holds a FileDrop list with at
    ''' least one path or carries FileGroupDescriptor data. For example, an empty FileDrop array has
    ''' GetUpperBound(0) = -1, so that branch alone does not allow the drop.
    ''' </summary>
    Private Function IsExternalDnDPerformed(ByVal e As System.Windows.Forms.DragEventArgs) As Boolean
        If TypeOf e.Data Is ShellDataObject Then
            Return False
        End If
        Dim allow As Boolean = False
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            AddDnDTempoLog("IsExternalDnDPerformed()-1")
            ' autoConvert is True. TryCast yields Nothing when the data is not a string array,
            ' which leaves allow False.
            Dim AData() As String = TryCast(e.Data.GetData(DataFormats.FileDrop, True), String())
            AddDnDTempoLog("IsExternalDnDPerformed()-2")
            If AData IsNot Nothing Then
                If AData.GetUpperBound(0) >= 0 Then
                    AddDnDTempoLog("IsExternalDnDPerformed()-3")
                    allow = True
                End If
            End If
        End If


        ' Either condition is enough. Virtual-file drags without disk paths are treated as
        ' external too.
        If IsDnDFromOutlook(e) Then
            allow = True
        End If
        Return allow
    End Function

    ''' <summary>
    ''' FileGroupDescriptor is the Windows shell clipboard format that describes virtual files with
    ''' no path on disk. Internal ShellDataObject drags are always reported as False.
    ''' </summary>
    Public Function IsDnDFromOutlook(ByVal e As System.Windows.Forms.DragEventArgs) As Boolean
        AddDnDTempoLog("IsDnDFromOutlook - Enter")
        If TypeOf e.Data Is ShellDataObject Then
            Return False
        End If

        AddDnDTempoLog("IsDnDFromOutlook - Continue")
        Dim fromOutlook As Boolean = e.Data.GetDataPresent("FileGroupDescriptor")
        AddDnDTempoLog("IsDnDFromOutlook - End. IsFromOutlook=" & fromOutlook.ToString)

        Return fromOutlook
    End Function


    ''' <summary>
    ''' Clears drag state and the flying control before any dialog can open, so nothing from the
    ''' drag lingers on screen while a message box waits for input.
    ''' </summary>
    Private Sub OUTreeExplorer_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles OUTreeExplorer.DragDrop, StartUpPage.MostRecentlyUsedFile_DragDrop_Event, MediaExplorer.DragDrop

        If OUTreeExplorer IsNot Nothing Then
            OUTreeExplorer.DocumentDnDStarted = False
        End If

        If MouseOutOfDNTimer IsNot Nothing Then
            MouseOutOfDNTimer.Stop()
            MouseOutOfDNTimer.Enabled = False
        End If

        RemoveFlyingControl()
        AddDnDTempoLog("OUTreeExplorer.DragDrop")

        ' Handles dropping a file whose extension differs from the target document's. Yes writes
        ' the new extension both to the tree node and to the cached document; No blocks further
        ' drag-over handling and suppresses the import wizard.
        If ShowMsgAboutExtensionChange Then
            If MsgBox(Label.GetLabel("@Explorer_DragNDrop_UploadNewDocument"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "", Nothing) = MsgBoxResult.Yes Then

                ' The Finally block makes sure EndProgress runs even if loading or saving the
                ' document throws.
                ContextMenuBuilder.StartProgress()
                ContextMenuBuilder.SetProgressText(Label.GetLabel("@General_GartaNiaIsWorking"))
                Try
                    ' FileInfo.Extension includes the dot, so a dropped "report.docx" yields
                    ' ".docx".
                    Dim droppedFile As New IO.FileInfo(GetFileFullNameFromDnD(e))
                    Dim extension As String = droppedFile.Extension

                    Dim targetNodeBase As Nodes.NodeBase = GetDestinationNodeForDnDImport(sender, e)
                    ' Requires the resolved target node to be a Nodes.Document, because its Id is
                    ' read through that cast.
                    Dim cachedDocument As Document = CacheHelperFunctions.DocumentCache.LoadById(Client.Common.MyApplication.Provider, CType(targetNodeBase, Nodes.Document).Id)
                    CType(targetNodeBase, Nodes.Document).Extension = extension
                    cachedDocument.SaveExtension(extension, False)
                    ExtensionsMergedAutomatically = True
                Finally
                    ContextMenuBuilder.EndProgress()
                End Try
            Else
                CancelDragOver = True
                OpenImportWizard = False
            End If

        End If

        ' Nothing further happens for external drops here; only internal ShellDataObject drags
        ' continue.
        If Not IsExternalDnDPerformed(e) Then

            ' Requiring e.Effect = Copy ties the drop to the decision DragOver made, so a drag
            ' shown as rejected (Scroll) does nothing on release.
            If TypeOf sender Is OUTreeExplorer AndAlso e.Effect = DragDropEffects.Copy AndAlso CanDragDrop() AndAlso GetOutlookAsFile(e, True) Is Nothing Then
                Dim treeExplorer As OUTreeExplorer = CType(sender, OUTreeExplorer)
                treeExplorer.RemoveDnDHighlightStyle()
                Dim ShellDataObjectPassed As ShellDataObject = CType(e.Data, ShellDataObject)

                ' Resolves the destination exactly as DragOver does, including the attachments
                ' fallback, so the drop lands where the highlight was shown.
                Dim moveNodeBase As Nodes.NodeBase = treeExplorer.GetNodeByCoords(e.X, e.Y)

                If moveNodeBase Is Nothing Then
                    If AreAllNodesAttachments(ShellDataObjectPassed.SelectedItems) Then
                        'move to attachments allowed only when desringer we move has attachments
                        moveNodeBase = OUTree.GetSelectedNodeBase()
                    End If
                End If

                ' The Ctrl/Alt matrix is checked again using the key state at the moment of
                ' release.
                If CanDnDExplorerItems(ShellDataObjectPassed.SelectedItems, moveNodeBase) Then

                    Dim operationResults As New GartaNiaObjectList(Of DialogResult)
                    Dim nodesTypeObjectIdentTypeList As New GartaNiaObjectList(Of Functions.CopyCutPasteMoveOperations.MultipleObjectsAbilityMatrix.ObjectIdentType)
                    ' Classifies the selection as documents only, document shortcuts only, or a
                    ' mix of both, and each class has its own branch below.
                    nodesTypeObjectIdentTypeList = Functions.CopyCutPasteMoveOperations.MultipleObjectsAbilityMatrix.GetObjectsNodeTypeObjectIdentTypeList(ShellDataObjectPassed.SelectedItems)

                    ' With documents only: Ctrl copies, Alt creates shortcuts, and a plain drag
                    ' moves after a count check and a permission check.
                    If OnlyDocumentsSelected(nodesTypeObjectIdentTypeList) Then

                        If IsCtrlPressed() Then
                            ' The incoming count plus the documents already in the location must
                            ' not exceed MaxCountOfDocumentsInLocation. For example, with a
                            ' location already at the maximum minus 2, dragging 3 documents
                            ' exceeds the limit by one and nothing is copied.
                            If (ShellDataObjectPassed.SelectedItems.Count + ImportWizard.GetExistedDocumentsCount(moveNodeBase)) > Import.ImportWizard.MaxCountOfDocumentsInLocation Then
                                ImportWizard.ShowMessageAboutMaxDocumentRestriction(Nothing)
                                Exit Sub
                            End If

                            CopyDocuments(moveNodeBase, ShellDataObjectPassed.SelectedItems, False, True)
                            Exit Sub
                        ElseIf IsAltPressed() Then

                            CreateShortCuts(moveNodeBase, ShellDataObjectPassed.SelectedItems, True)
                            Exit Sub
                        End If

                        ' The same location limit applies to plain moves.
                        If (ShellDataObjectPassed.SelectedItems.Count + ImportWizard.GetExistedDocumentsCount(moveNodeBase)) > Import.ImportWizard.MaxCountOfDocumentsInLocation Then
                            ImportWizard.ShowMessageAboutMaxDocumentRestriction(Nothing)
                            Exit Sub
                        End If

                        ' Permissions are checked for the whole selection before any move starts.
                        ' On failure, the NoPermission reason is shown and nothing moves.
                        If CheckPermissionsToMoveNodes(ShellDataObjectPassed.SelectedItems) Then
                            operationResults = ItemMoveHelper.MultipleMove(moveNodeBase, ShellDataObjectPassed.SelectedItems, ShellDataObjectPassed.OfflineState, True, Me, Nothing)

                            If operationResults IsNot Nothing Then
                                ' MultipleMove returns one result per item, and a single OK is
                                ' enough to refresh. Favourite-tab lists are reloaded before the
                                ' selection-changed notification.
                                If operationResults.Where(Function(o) o = System.Windows.Forms.DialogResult.OK).Count > 0 Then
                                    If treeExplorer.IsOpenedFromFavouriteTab Then
                                        treeExplorer.RefreshList()
                                    End If
                                    treeExplorer.OnSelectionChanged()
                                End If
                            End If
                        Else
                            DragDropShowReasonOfImpossibleMove(moveNodeBase, ShellDataObjectPassed.SelectedItems, Functions.MoveRejectReason.NoPermission)
                            Exit Sub
                        End If
                    ElseIf OnlyDocumentShortcutsSelected(nodesTypeObjectIdentTypeList) Then
                        ' Alt with shortcuts only does nothing, which matches CanDnDExplorerItems
                        ' returning False for that case.
                        If Not IsAltPressed() Then
                            If IsCtrlPressed() Then
                                CopyDocumentShortCuts(moveNodeBase, ShellDataObjectPassed.SelectedItems, True)
                                Exit Sub
                            End If

                            ' Move ability is checked again before the selected nodes are cast to
                            ' Nodes.Document and moved as shortcuts.
                            If ItemMoveHelper.MultipleCanMoveDocumentShortCuts(moveNodeBase, ShellDataObjectPassed.SelectedItems, True) Then
                                Dim mbaseNodeCollection As New GartaNiaObjectList(Of Nodes.Document)
                                mbaseNodeCollection.AddRange(ShellDataObjectPassed.SelectedItems.Select(Function(node) CType(node, Nodes.Document)))
                                If ItemMoveHelper.MultipleDocumentShortcutsMove(moveNodeBase, mbaseNodeCollection, True) = DialogResult.OK Then
                                    UpdateDestinationNodeAfterDocumentMove(moveNodeBase)

                                    If treeExplorer.IsOpenedFromFavouriteTab Then
                                        treeExplorer.RefreshList()
                                    End If

                                End If
                            Else
                                DragDropShowReasonOfImpossibleMove(moveNodeBase, ShellDataObjectPassed.SelectedItems, CType(0, Functions.MoveRejectReason))
                                Exit Sub
                            End If
                        End If
                    ElseIf DocumentsAndDocumentShortcutsSelected(nodesTypeObjectIdentTypeList) Then
                        ' A mixed selection can only be moved; Ctrl and Alt drops are ignored,
                        ' matching the matrix check.
                        If Not IsCtrlPressed() AndAlso Not IsAltPressed() Then
                            If CheckPermissionsToMoveNodes(ShellDataObjectPassed.SelectedItems) Then
                                Dim moveOperationMultiobjectsResults As DialogResult
                                Dim sourceNodes As New GartaNiaObjectList(Of Nodes.NodeBase)
                                ' The selection is split by node type: documents go through
                                ' MultipleMove and shortcuts through
                                ' MultipleDocumentShortcutsMove. Both moves run even if one fails,
                                ' and either success marks the explorer as modified.
                                sourceNodes.AddRange(ShellDataObjectPassed.SelectedItems.Where(Function(DocumentNode) DocumentNode.NodeType = NodeType.Document))
                                Dim DocumentShortcutsList As New GartaNiaObjectList(Of Nodes.Document)
                                DocumentShortcutsList.AddRange(ShellDataObjectPassed.SelectedItems.Where(Function(node) node.NodeType = NodeType.DocumentShortcut).Select(Function(node) CType(node, Nodes.Document)))
                                operationResults = ItemMoveHelper.MultipleMove(moveNodeBase, sourceNodes, ShellDataObjectPassed.OfflineState, False, Me, Nothing)
                                Dim explorerWasModified As Boolean = False

                                For Each operResult In operationResults
                                    explorerWasModified = explorerWasModified OrElse operResult = DialogResult.OK
                                Next

                                moveOperationMultiobjectsResults = ItemMoveHelper.MultipleDocumentShortcutsMove(moveNodeBase, DocumentShortcutsList, False)
                                If moveOperationMultiobjectsResults = DialogResult.OK Then explorerWasModified = True

                                If explorerWasModified Then
                                    UpdateDestinationNodeAfterDocumentMove(moveNodeBase)
                                    ' The source location is taken from the first selected item's
                                    ' parent and is used for the whole selection.
                                    UpdateSourceNodeAfterDocumentMove(CType(ShellDataObjectPassed.SelectedItems(0), Nodes.NodeBase).Parent, CType(ShellDataObjectPassed.SelectedItems(0), Nodes.NodeBase).ParentNodeType)

                                    If treeExplorer.IsOpenedFromFavouriteTab Then
                                        treeExplorer.RefreshList()
                                    Else
                                        If OUTree IsNot Nothing Then
                                            If OUTree.SelectedNode IsNot Nothing Then
                                                ' Outside the favourites tab, the grid of the node
                                                ' currently selected in OUTree is reloaded.
                                                RefreshOUGrid(OUTree.SelectedNode, False, True, FavouritesListFilter.RemoveFav)
                                            End If
                                        End If
                                    End If

                                End If


                            Else
                                DragDropShowReasonOfImpossibleMove(moveNodeBase, ShellDataObjectPassed.SelectedItems, Functions.MoveRejectReason.NoPermission)
                            End If

                        End If
                    End If

                End If

            End If

        End If
    End Sub

    ''' <summary>
    ''' Returns True only when CanDnDNodes passes, the destination is not a WorkflowInbox, and the
    ''' Ctrl/Alt matrix allows the selection. Documents support copy, shortcut creation and move;
    ''' shortcuts support copy and move; a mix supports move only.
    ''' </summary>
    Private Function CanDnDExplorerItems(ByVal movedNodes As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase), ByVal destinationNode As Fundamentals.Model.Nodes.NodeBase) As Boolean
        Dim canDnD As Boolean = False

        If CanDnDNodes(movedNodes, destinationNode) Then
            If destinationNode.NodeType <> Fundamentals.Enums.NodeType.WorkflowInbox Then
                Dim nodesTypeObjectIdentTypeList As New GartaNiaObjectList(Of Functions.CopyCutPasteMoveOperations.MultipleObjectsAbilityMatrix.ObjectIdentType)
                nodesTypeObjectIdentTypeList = Functions.CopyCutPasteMoveOperations.MultipleObjectsAbilityMatrix.GetObjectsNodeTypeObjectIdentTypeList(movedNodes)

                If OnlyDocumentsSelected(nodesTypeObjectIdentTypeList) Then
                    If IsCtrlPressed() Then
                        canDnD = CanCopyDocuments(movedNodes, destinationNode)
                    ElseIf IsAltPressed() Then
                        canDnD = CanCreateShortcutsForDocuments(movedNodes, destinationNode)
                    Else
                        canDnD = CanMoveDocuments(movedNodes, destinationNode)
                    End If
                ElseIf OnlyDocumentShortcutsSelected(nodesTypeObjectIdentTypeList) Then
                    If IsCtrlPressed() Then
                        canDnD = CanCopyDocumentShortCuts(movedNodes, destinationNode)
                    ElseIf IsAltPressed() Then
                        canDnD = False
                    Else
                        canDnD = ItemMoveHelper.MultipleCanMoveDocumentShortCuts(destinationNode, movedNodes, True)
                    End If
                ElseIf DocumentsAndDocumentShortcutsSelected(nodesTypeObjectIdentTypeList) Then
                    If IsCtrlPressed() Then
                        canDnD = False
                    ElseIf IsAltPressed() Then
                        canDnD = False
                    Else
                        ' A mixed selection needs three checks to pass in order: the move ability
                        ' matrix for these source types against the target's type, the document
                        ' move check, and finally the shortcut move check on the shortcut nodes
                        ' alone.
                        Dim targetObjectIdentTypeque As Functions.CopyCutPasteMoveOperations.MultipleObjectsAbilityMatrix.ObjectIdentType = Functions.CopyCutPasteMoveOperations.MultipleObjectsAbilityMatrix.GetTargetObjectIdentType(destinationNode)
                        canDnD = Functions.CopyCutPasteMoveOperations.MultipleObjectsMoveAbitilyMaxtix.IsAllowedToMoveMultipleObjects(nodesTypeObjectIdentTypeList, targetObjectIdentTypeque)
                        If canDnD Then
                            Dim mbaseNodeCollection As New GartaNiaObjectList(Of Nodes.NodeBase)
                            mbaseNodeCollection.AddRange(movedNodes.Where(Function(DocumentNode) DocumentNode.NodeType = NodeType.Document))
                            canDnD = CanMoveDocuments(movedNodes, destinationNode)
                            If canDnD Then
                                Dim mbaseShortcutNodeCollection As New GartaNiaObjectList(Of Nodes.NodeBase)
                                mbaseShortcutNodeCollection.AddRange(movedNodes.Where(Function(node) node.NodeType = NodeType.DocumentShortcut))
                                canDnD = ItemMoveHelper.MultipleCanMoveDocumentShortCuts(destinationNode, mbaseShortcutNodeCollection, True)
                            End If
                        End If
                    End If
                End If
            End If
        End If

        Return canDnD
    End Function

#End Region

End Class
End Namespace
