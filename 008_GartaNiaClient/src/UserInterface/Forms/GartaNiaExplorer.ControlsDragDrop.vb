' Handles a drop on the organisation tree or on the start page's recently-used-file list, in up to
' four independent stages. First, files dropped from outside the client go into an ImportWizard,
' and the wizard call chosen depends on the Shift and Ctrl key bits, the destination type and
' several form flags. Second and third, one node or a set of nodes dragged inside OUTree is moved,
' and the tree, grid and media views are refreshed. Fourth, a ShellDataObject dropped on OUTree is
' copied, turned into shortcuts or moved, depending on the Ctrl and Alt keys. The handler reads
' and resets form-level flags (OpenImportWizard, ExtensionsMergedAutomatically,
' ShowMsgAboutExtensionChange) that are set elsewhere, and it logs each step through
' AddDnDTempoLog, closing the log in Finally.
#Region "Imports"

Imports CommonClasses
Imports Functions
Imports DevComponents.Tree
Imports DevComponents.WinForms.Controls
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Client.UserInterface.BaseClasses

Imports GartaNia.Functions
Imports GartaNia.Fundamentals
Imports GartaNia.Client.UserInterface.Import
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Client.UserInterface.Properties
Imports GartaNia.Client.UserInterface.TreeViews
Imports GartaNia.Client.UserInterface.UserControls
Imports GartaNia.Client.UserInterface.MultiDocuments
Imports DevComponents.AdvTree
Imports GartaNia.Client.ActionModel
Imports GartaNia.Client.WebServices
Imports Action = GartaNia.Client.ActionModel.Action
Imports GartaNia.Export
Imports GartaNia.Functions.CopyCutPasteMoveOperations
Imports ShellIntegration
Imports GartaNia.Client.Watchers
Imports System.Drawing.Printing
Imports GartaNia.Fundamentals.ProjectSettings
Imports GartaNia.Client.UserInterface.Toolbars
Imports GartaNia.CacheHelperFunctions.StartPage
Imports System.Collections.ObjectModel

#End Region

Namespace UserInterface.Forms
    Partial Public Class GartaNiaExplorer
        Inherits FormBase
        Implements IMessageFilter

#Region "Methods"

#Region "Public Methods"

#Region "Event handlers"

        ''' <summary>
        ''' A drop must pass these gates in order: e is not Nothing and its Effect is Copy, then
        ''' UpdateControlsBeforeDragDrop(sender), then CanDragDrop, and finally a destination tree
        ''' node resolved from sender and e. Only after that do the import and move stages run. The
        ''' move and shell stages act only when sender is OUTree, so a drop on the start page can at
        ''' most import files.
        ''' </summary>
        Private Sub Controls_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) _
            Handles OUTree.DragDrop, StartUpPage.MostRecentlyUsedFile_DragDrop_Event

            ' Set to ToolBar before any stage runs, then passed unchanged to every MultipleMove
            ' call and to PerformRefreshAfterMultipleMove.
            Dim actionOpenerType As Action.OpenerType
            ' Handed to each ItemMoveHelper.CanMove call, and then to
            ' DragDropShowReasonOfImpossibleMove when that CanMove refuses the move.
            Dim moveRejectReason As MoveRejectReason

            ' Every early Exit Sub or Return below still passes through Finally, so DnDTempoLogEnd
            ' runs on each path. Any exception is only logged in Catch and is not rethrown, so a
            ' failed drop shows the user nothing from this handler.
            Try
                AddDnDTempoLog("OUTree.DragDrop - Enter")

                If e Is Nothing Then
                    AddDnDTempoLog("OUTree.DragDrop - 001 - e before in NULL")
                Else
                    AddDnDTempoLog("OUTree.DragDrop - 001 - e before. Effect=" & e.Effect.ToString)
                End If

                ' Runs before the Effect check, so the dragged visual is removed even when the
                ' drop is rejected. The Effect is logged both before and after this call.
                RemoveFlyingControl()

                AddDnDTempoLog("OUTree.DragDrop - 001")
                If e Is Nothing Then
                    AddDnDTempoLog("OUTree.DragDrop - 001 - e after in NULL")
                Else
                    AddDnDTempoLog("OUTree.DragDrop - 001 - e after. Effect=" & e.Effect.ToString)
                End If

                ' Only a Copy effect goes on. Move, Link or None, or a missing e, ends the drop
                ' here, before any import or move.
                If e Is Nothing OrElse e.Effect <> DragDropEffects.Copy Then
                    AddDnDTempoLog("OUTree.DragDrop - 001 - EXIT")
                    Exit Sub
                End If

                actionOpenerType = Action.OpenerType.ToolBar
                AddDnDTempoLog("OUTree.DragDrop - 002")

                ' Called before CanDragDrop and given the sender, so the controls are updated for
                ' the control that received the drop before the check runs.
                UpdateControlsBeforeDragDrop(sender)

                AddDnDTempoLog("OUTree.DragDrop - 003")
                ' When CanDragDrop is False, nothing is imported or moved, and Finally still
                ' closes the log.
                If CanDragDrop() = False Then
                    AddDnDTempoLog("OUTree.DragDrop - 003 - EXIT")
                    Return
                End If
                AddDnDTempoLog("OUTree.DragDrop - Can DragDrop")
                AddDnDTempoLog("OUTree.DragDrop - 1")

                ' We distinguish the filenames and the filePaths for different reasons
                ' I. we want to handle the filenames and find out that we import the same document in the same path
                ' II.we want to handle the filepaths during the importing procedure (see the import wizard part)
                Dim filePaths() As String
                Dim fileNames() As String

                ' I. we get the fileNames from the ModuleDragDrop.ExtractFilesForDragDrop method,
                ' and fileNames contains only the fileNames without the path of the files.

                ' II. Although we get the fileNames,
                ' But the filePaths contains the full path of the fileNames
                ' For Example: filePaths contains this type of string => C:\Upload\filename1.txt etc..
                ExtractFilesForDragDrop(e, fileNames, filePaths)

                ' AllFilesAreOutlookFiles is called only when names were extracted, so a drop with
                ' no file names skips it.
                If fileNames Is Nothing = False Then
                    AllFilesAreOutlookFiles(fileNames)
                End If

                AddDnDTempoLog("OUTree.DragDrop - 2")

                ' The wrapper needs a non-Nothing array. If ExtractFilesForDragDrop leaves
                ' filePaths as Nothing, ReadOnlyCollection throws ArgumentNullException, which
                ' Catch logs, and the drop ends.
                Dim filePathsElems As ReadOnlyCollection(Of String) = New ReadOnlyCollection(Of String)(filePaths)

                AddDnDTempoLog("OUTree.DragDrop - 3")

                ' Resolved once and reused by all later stages. When no tree node lies under the
                ' drop point, the handler leaves before any import or move.
                Dim destNode As DevComponents.AdvTree.Node = GetDestinationTreeNode(sender, e)
                If destNode Is Nothing Then
                    Exit Sub
                End If

                AddDnDTempoLog("OUTree.DragDrop - 4")

                ' The import part runs for one or more paths. With no path Count is 0, the flag
                ' stays False, and the drop goes straight on to the tree-move checks below.
                Dim isDropedWindowsExplorerFiles As Boolean = filePathsElems IsNot Nothing AndAlso filePathsElems.Count > 0

                'IF we have multiple files dragged and dropped from Windows Explorer then we need to create a new document to import there content

                Dim filesDestinationNode As Fundamentals.Model.Nodes.NodeBase = Nothing
                If isDropedWindowsExplorerFiles Then
                    ' filesDestinationNode is set only for file drops. For any other drop it
                    ' stays Nothing.
                    filesDestinationNode = GetDestinationNodeForDnDImport(sender, e)
                End If

                AddDnDTempoLog("OUTree.DragDrop - 5 IsDropedWindowsExplorerFiles" & isDropedWindowsExplorerFiles.ToString)

                ' Both parts must hold. The file list must be non-empty, and
                ' DragDropCheckCanCreateDocument must accept the import destination. Otherwise the
                ' import stage is skipped and control falls through to the move stages.
                If isDropedWindowsExplorerFiles AndAlso DragDropCheckCanCreateDocument(filesDestinationNode, e) Then

                    AddDnDTempoLog("OUTree.DragDrop - 6")
                    Dim wizard As Client.UserInterface.Import.ImportWizard = Nothing
                    ' When TryCreate returns False, no wizard is shown and the handler goes on to
                    ' the move stages below.
                    If Client.UserInterface.Import.ImportWizard.TryCreate(wizard, filePathsElems, False, Nothing, filesDestinationNode) Then


                        ' Changes NodeType on the destination object itself, so the wizard and the
                        ' type tests below see Archive, not FileUploadArchive.
                        If filesDestinationNode.NodeType = NodeType.FileUploadArchive Then
                            filesDestinationNode.NodeType = NodeType.Archive
                        End If

                        AddDnDTempoLog("OUTree.DragDrop - 7")

                        If filesDestinationNode IsNot Nothing Then
                            wizard.SelectedNode = filesDestinationNode

                        End If
                        ' Computed from the drop data once and stored on the wizard, so the
                        ' Outlook tracking just below and the wizard share one answer.
                        wizard.IsDnDFromOutlook = IsDnDFromOutlook(e)

                        AddDnDTempoLog("OUTree.DragDrop - 8")

                        ' The feature is tracked through a cloned provider, which is disposed at
                        ' once so the shared application provider is left untouched.
                        If wizard.IsDnDFromOutlook Then
                            Dim provider1 As Provider = Client.Common.MyApplication.Provider.Clone
                            AddDnDTempoLog("OUTree.DragDrop - 9")
                            FeatureTrack.FeatureTrack.Track(provider1, Fundamentals.Model.Feature.FeatureEnum.SendToOutlook)
                            provider1?.Dispose()
                            provider1 = Nothing
                        End If

                        AddDnDTempoLog("OUTree.DragDrop - 10")

                        ' In DragEventArgs.KeyState, bit 4 is Shift. For example, KeyState 5 (left
                        ' button plus Shift) gives 5 And 4 = 4. So dropFile means Shift is held,
                        ' the destination is a Document, and exactly one item is dropped.
                        Dim dropFile As Boolean = ((e.KeyState And 4) = 4) AndAlso (filesDestinationNode.NodeType = NodeType.Document) AndAlso GetDropItemsCount(e) = 1

                        AddDnDTempoLog("OUTree.DragDrop - 11")

                        ' Calls GetDestinationNodeForDnDImport a second time rather than reusing
                        ' filesDestinationNode. TryCast yields Nothing when the FileDrop data is
                        ' not a string array, and DataContainsFolder receives that Nothing.
                        Dim desTypeRefersToFolder As Boolean = GetDestinationNodeForDnDImport(sender, e).NodeType = NodeType.Document AndAlso
                                                           DataContainsFolder(TryCast(e.Data.GetData(DataFormats.FileDrop, True), String()))

                        AddDnDTempoLog("OUTree.DragDrop - 12")

                        ' True only when the sender is a MediaExplorer and the import destination
                        ' is a Document. It picks the extension-matching path further down.
                        Dim dndFromMediaExplorer As Boolean = TypeOf sender Is MediaExplorer AndAlso Not filesDestinationNode Is Nothing AndAlso filesDestinationNode.NodeType = NodeType.Document

                        AddDnDTempoLog("OUTree.DragDrop - 13")

                        'if at least on item was uploaded
                        If wizard.FileUploadCount > 0 Then

                            ' Stored in a shared field on ImportWizard, so the ribbon tab that was
                            ' selected at drop time is available to the wizard after it is shown.
                            GartaNia.Client.UserInterface.Import.ImportWizard.ExplorerOrganisationTab = If(MainRibbon IsNot Nothing AndAlso MainRibbon.SelectedRibbonTabItem IsNot Nothing, MainRibbon.SelectedRibbonTabItem, Nothing)

                            AddDnDTempoLog("OUTree.DragDrop - 14")

                            ' Bit 8 of KeyState is Ctrl. Ctrl without the Shift-onto-one-document
                            ' case shows the wizard with no target document.
                            If (e.KeyState And 8) = 8 AndAlso Not dropFile Then 'CTRL

                                Client.Common.MyApplication.ExplorerManager.GartaNiaNotifyIcon.ShowBalloonTip(5, Client.Label.GetLabel("@ImportPrepare"))
                                wizard.Show(Nothing, True, Nothing, False, False)

                            ElseIf dropFile AndAlso Not desTypeRefersToFolder AndAlso fileNames.Count() = 1 AndAlso OpenImportWizard Then
                                'When as destination location a single file is selected (not a folder)
                                'then the dragged file will be an a version (when the extensions are adjacent)
                                Dim indexOfSeparator As Integer = fileNames(0).LastIndexOf(".")
                                ' The extension keeps its dot: "report.v2.pdf" gives ".pdf". A
                                ' name with no dot gives an empty extension.
                                Dim fileExtension As String = If(indexOfSeparator >= 0, fileNames(0).Substring(indexOfSeparator), String.Empty)

                                ' The document is loaded from the cache by the id of the
                                ' destination node, so the extension below is compared against the
                                ' stored document.
                                Dim fileDestDocument As Fundamentals.Model.Document = Gartania.CacheHelperFunctions.DocumentCache.LoadById(Client.Common.MyApplication.Provider, filesDestinationNode.Id)

                                ' dropFile is always True in this branch, so the body runs whether
                                ' the extensions match or not.
                                If AreMatchingExtensions(fileExtension, fileDestDocument.Extension) OrElse dropFile Then
                                    'Select the target file
                                    Dim targetNode = GetDestinationTreeNode(sender, e)
                                    wizard.SelectedNode = GetOUTreeNodeForDropFiles(targetNode)
                                    Client.Common.MyApplication.ExplorerManager.GartaNiaNotifyIcon.ShowBalloonTip(5, Client.Label.GetLabel("@ImportPrepare"))
                                    ' The flags are reset after the wizard is shown, so the next
                                    ' drop starts without an automatic merge or a pending
                                    ' extension-change message.
                                    wizard.Show(Nothing, True, fileDestDocument, True, True)
                                    ExtensionsMergedAutomatically = False
                                    ShowMsgAboutExtensionChange = False
                                End If

                            Else

                                AddDnDTempoLog("OUTree.DragDrop - 15")

                                ' A one-shot flag: this path uses it, and it is cleared right
                                ' after the wizard is shown.
                                If ExtensionsMergedAutomatically Then

                                    AddDnDTempoLog("OUTree.DragDrop - 16")

                                    Dim destinationFolder As Fundamentals.Model.Document = Gartania.CacheHelperFunctions.DocumentCache.LoadById(Client.Common.MyApplication.Provider, filesDestinationNode.Id)

                                    ' The third argument passes the destination as a loaded
                                    ' Document, and ShiftPressedBeforeMsgBox supplies the fourth.
                                    wizard.Show(Nothing, True, destinationFolder, ShiftPressedBeforeMsgBox, False)

                                    ExtensionsMergedAutomatically = False

                                Else

                                    AddDnDTempoLog("OUTree.DragDrop - 17")

                                    'Drag and drop of multiple files from outside the client will be done over the last selected document....
                                    If OpenImportWizard Then

                                        ' Starts as True, so when there is no destination node,
                                        ' the capacity check below is skipped and the drop is
                                        ' allowed.
                                        Dim enoughSpaceForDocuments As Boolean = True
                                        Dim existingDocsCount As Integer = 0

                                        AddDnDTempoLog("OUTree.DragDrop - 18")
                                        If Not filesDestinationNode Is Nothing Then
                                            AddDnDTempoLog("OUTree.DragDrop - 19")

                                            existingDocsCount = ImportWizard.GetExistedDocumentsCount(filesDestinationNode)

                                            If Not filePathsElems Is Nothing Then
                                                ' Count - 1 is added to the documents already in the
                                                ' location. For example, with a maximum of 100 and
                                                ' 99 documents present, 2 paths give 1 + 99 = 100,
                                                ' which is allowed. 3 paths give 2 + 99 = 101, which
                                                ' is refused with a message.
                                                Dim plusOne As Integer = filePathsElems.Count - 1

                                                AddDnDTempoLog("OUTree.DragDrop - 20")

                                                If (plusOne + existingDocsCount) > ImportWizard.MaxCountOfDocumentsInLocation Then
                                                    ImportWizard.ShowMessageAboutMaxDocumentRestriction(Me)
                                                    enoughSpaceForDocuments = False
                                                End If

                                            End If

                                        End If

                                        If enoughSpaceForDocuments Then
                                            AddDnDTempoLog("OUTree.DragDrop - 21")

                                            ' Unlike the Shift branch above, dropFile can be False
                                            ' here, so the extensions must match for the wizard to
                                            ' open. If they don't, nothing is shown.
                                            If dndFromMediaExplorer Then
                                                AddDnDTempoLog("OUTree.DragDrop - 22")

                                                'When as destination location a single file is selected (not a folder)
                                                'then the dragged file will be an a version (when the extensions are adjacent)
                                                Dim indexOfSepe As Integer = fileNames(0).LastIndexOf(".")
                                                ' The extension keeps its dot:
                                                ' "a.b.docx" gives ".docx". A dotless name gives
                                                ' an empty extension.
                                                Dim fileExt As String = If(indexOfSepe >= 0, fileNames(0).Substring(indexOfSepe), String.Empty)

                                                Dim fileDestDocument As Fundamentals.Model.Document = Gartania.CacheHelperFunctions.DocumentCache.LoadById(Client.Common.MyApplication.Provider, filesDestinationNode.Id)

                                                If AreMatchingExtensions(fileExt, fileDestDocument.Extension) OrElse dropFile Then
                                                    'Select the target file
                                                    Dim targetNode = GetDestinationTreeNode(sender, e)
                                                    wizard.SelectedNode = GetOUTreeNodeForDropFiles(targetNode)
                                                    Client.Common.MyApplication.ExplorerManager.GartaNiaNotifyIcon.ShowBalloonTip(5, Client.Label.GetLabel("@ImportPrepare"))
                                                    ' Same call as the Shift branch except that the
                                                    ' second argument is False.
                                                    wizard.Show(Nothing, False, fileDestDocument, True, True)
                                                    ExtensionsMergedAutomatically = False
                                                    ShowMsgAboutExtensionChange = False
                                                End If

                                            Else

                                                AddDnDTempoLog("OUTree.DragDrop - 23 Show wizard")

                                                ' Plain import into the selected location: no target
                                                ' document and no version flags.
                                                wizard.Show(Nothing, False, Nothing, False, False)

                                            End If

                                        End If

                                    Else
                                        'It was shown above
                                        OpenImportWizard = True

                                    End If

                                End If

                            End If

                        End If

                    End If

                End If

                ' The import stage above does not end the handler. The single-node, multi-node and
                ' shell stages below are separate If blocks, each checked on every drop that gets
                ' this far.
                AddDnDTempoLog("OUTree.DragDrop - 24")

                '************************************************************************
                'When a single/multiple node is dragged and dropped (in OUTree) the code is implemented below
                '************************************************************************
                If (sender Is OUTree) AndAlso (e.Data.GetDataPresent("movedNode")) Then
                    ' The payload stored under "movedNode" is one NodeBase placed in the drag data
                    ' by the drag source.
                    Dim movedNode As NodeBase = IIf(TypeOf e.Data.GetData("movedNode") Is NodeBase, CType(e.Data.GetData("movedNode"), NodeBase), Nothing)
                    ' Checked against the tree node resolved earlier. When CanMove refuses, this
                    ' stage does nothing and shows no reason, unlike the multi-node stage.
                    If (destNode IsNot Nothing) AndAlso ItemMoveHelper.CanMove(destNode, movedNode, False, destNode, False, True, moveRejectReason, Nothing, True, Nothing) Then

                        ' The move and refresh need the model node behind the tree node. A tree
                        ' node whose Tag is not a NodeBase ends this stage quietly.
                        Dim destinationNodeBase As NodeBase = TryCast(destNode.Tag, NodeBase)
                        If destinationNodeBase IsNot Nothing Then
                            ' The views are refreshed only when the move dialog returns OK. A
                            ' cancelled move leaves them as they are.
                            If ItemMoveHelper.MultipleMove(destNode, movedNode, True, Nothing, actionOpenerType) = DialogResult.OK Then

                                ' All open nodes are refreshed first, and the destination is then
                                ' expanded in the organisation tree, so the moved item can be
                                ' found under it.
                                RefreshAllOpenedNodes(False)

                                OUTree.ExpandNode(destinationNodeBase.NodeType, destinationNodeBase.Id, TreeType.Organisation, Nothing)

                                ' Built after the move, from the destination id and type plus the
                                ' moved node's type. It is used both to locate the node in the
                                ' tree and to locate the item in the grid.
                                Dim treePath As GartaNiaObjectList(Of NodeBase) = NodeBase.GetTreePath(My.MyApplication.Provider, destinationNodeBase.Id, destinationNodeBase.NodeType, movedNode.NodeType)
                                'Refresh the treestructure
                                GartaniaTreeNodeWatcher.Instance.RefreshChildren(movedNode.Parent, movedNode.ParentNodeType, OUTree, True, NodeKind.None, False, 0, NodeType.None, -1L, True)
                                ' The tree is located first. The grid and the media view are then
                                ' updated only if they are visible.
                                If OUTree IsNot Nothing Then
                                    OUTree.LocateNode(treePath, destinationNodeBase.NodeType, destinationNodeBase.Id)
                                    If OUTreeExplorer IsNot Nothing AndAlso OUTreeExplorer.Visible Then
                                        OUTreeExplorer.Focus()
                                        OUTreeExplorer.OUTreeExplorerDataGridView.ClearSelection()
                                        ' Rows are matched by Id. A matching row becomes selected,
                                        ' and its name cell becomes the current cell.
                                        For i = 0 To OUTreeExplorer.OUItemListBindingSource.Count - 1
                                            If CType(OUTreeExplorer.OUItemListBindingSource.Item(i), OUItem).Id = movedNode.Id Then
                                                OUTreeExplorer.OUTreeExplorerDataGridView.CurrentCell = OUTreeExplorer.OUTreeExplorerDataGridView.Rows(i).Cells(OUTreeExplorer.ItemNameDataGridViewTextBoxColumn.Index)
                                                OUTreeExplorer.OUTreeExplorerDataGridView.Rows(i).Selected = True
                                            End If
                                        Next
                                        ' The fourth argument is False here, while the multi-node
                                        ' stage passes True.
                                        LocateGridItem(movedNode.Id, movedNode.NodeType, treePath, False, -1)
                                    End If
                                    If MediaExplorer IsNot Nothing AndAlso MediaExplorer.Visible Then
                                        ' The moved item is located in the media view only when
                                        ' that view is visible.
                                        LocateMediaItem(movedNode.Id, movedNode.NodeType, False)
                                    End If

                                End If
                            End If
                        End If
                    End If
                End If


                AddDnDTempoLog("OUTree.DragDrop - 25")

                ' Needs both keys in the drag data. A drop that carries "movedNodes" but no
                ' "offlineState" skips this stage.
                If (sender Is OUTree) AndAlso (e.Data.GetDataPresent("movedNodes")) AndAlso (e.Data.GetDataPresent("offlineState")) Then

                    ' A payload of another type is replaced by a new empty list, so the next check
                    ' ends the drop.
                    Dim movedNodes As GartaNiaObjectList(Of NodeBase) = IIf(TypeOf e.Data.GetData("movedNodes") Is GartaNiaObjectList(Of NodeBase), CType(e.Data.GetData("movedNodes"), GartaNiaObjectList(Of NodeBase)), New GartaNiaObjectList(Of NodeBase))
                    ' An empty selection ends the whole handler here, so the shell stage below
                    ' never runs for this drop.
                    If movedNodes Is Nothing OrElse movedNodes.Count = 0 Then
                        Exit Sub
                    End If

                    ' When the stored state is not an OfflineState, Source is used.
                    Dim offlineMove As OfflineState = IIf(TypeOf e.Data.GetData("offlineState") Is OfflineState, CType(e.Data.GetData("offlineState"), OfflineState), OfflineState.Source)

                    ' This overload checks all moved nodes at once against the destination,
                    ' together with the offline state.
                    If ItemMoveHelper.CanMove(destNode, movedNodes, offlineMove, True, moveRejectReason, True) Then
                        Dim currentDestinationNodeBase As NodeBase = Nothing
                        ' The Is Nothing test runs first, so TypeOf is only applied to a Tag that
                        ' exists.
                        If Not destNode.Tag Is Nothing AndAlso TypeOf (destNode.Tag) Is NodeBase Then
                            currentDestinationNodeBase = TryCast(destNode.Tag, NodeBase)
                        End If
                        If Not currentDestinationNodeBase Is Nothing Then

                            Dim moveRes As Boolean = False
                            ' Documents and all other node types are moved by separate calls, so
                            ' each group gets its own dialog and result.
                            Dim documents As GartaNiaObjectList(Of NodeBase) = New GartaNiaObjectList(Of NodeBase)
                            documents.AddRange(From n In movedNodes Where n.NodeType = NodeType.Document)
                            Dim others As New GartaNiaObjectList(Of NodeBase)
                            others.AddRange(From n In movedNodes Where n.NodeType <> NodeType.Document)
                            ' MultipleMove returns one result per group here. moveRes becomes True
                            ' if any of them is OK. For example, results Cancel and OK give True.
                            For Each res In ItemMoveHelper.MultipleMove(destNode, documents, offlineMove, False, Me, Nothing)
                                moveRes = moveRes OrElse (res = DialogResult.OK)
                            Next

                            ' The others group is handled only if it has members, so a selection
                            ' of documents only never calls the ability matrix.
                            If Not others Is Nothing AndAlso others.Count > 0 Then
                                Dim objectIdentTypeList As GartaNiaObjectList(Of CopyCutPasteMoveOperations.MultipleObjectsAbilityMatrix.ObjectIdentType) = New GartaNiaObjectList(Of CopyCutPasteMoveOperations.MultipleObjectsAbilityMatrix.ObjectIdentType)
                                objectIdentTypeList = CopyCutPasteMoveOperations.MultipleObjectsAbilityMatrix.GetObjectsNodeTypeObjectIdentTypeList(others)

                                'pickup allselected dcoument shortcuts
                                If DocumentsAndDocumentShortcutsSelected(objectIdentTypeList) Then
                                    ' Only the DocumentShortcut nodes among the others are passed
                                    ' on here. Any other node types in that group are not moved by
                                    ' this call.
                                    Dim lstDocumentShortcuts As New GartaNiaObjectList(Of Fundamentals.Model.Nodes.Document)
                                    lstDocumentShortcuts.AddRange(From n In others Where n.NodeType = NodeType.DocumentShortcut Select CType(n, Fundamentals.Model.Nodes.Document))
                                    ' moveRes is only ever raised, never lowered. A cancelled
                                    ' shortcut move keeps True from an earlier successful document
                                    ' move.
                                    moveRes = If(ItemMoveHelper.MultipleDocumentShortcutsMove(destNode, lstDocumentShortcuts, False) = DialogResult.OK, True, moveRes)
                                Else
                                    moveRes = If(ItemMoveHelper.MultipleMove(destNode, others, False, Nothing, actionOpenerType, Me) = DialogResult.OK, True, moveRes)
                                End If
                                'end of pickup documentshortcuts
                            End If

                            ' Nothing is refreshed unless at least one of the move calls returned
                            ' OK.
                            If moveRes = True AndAlso movedNodes.Count > 0 AndAlso Not OUTree Is Nothing Then
                                ' Unlike the single-node stage, the destination's own type is
                                ' passed as the last argument.
                                Dim treePath As GartaNiaObjectList(Of NodeBase) = NodeBase.GetTreePath(My.MyApplication.Provider, currentDestinationNodeBase.Id, currentDestinationNodeBase.NodeType, currentDestinationNodeBase.NodeType)
                                'Refresh the treestructure
                                For Each movedNode As NodeBase In movedNodes
                                    ' Each moved node's parent is refreshed, so the items drop out
                                    ' of their source folders.
                                    GartaniaTreeNodeWatcher.Instance.RefreshChildren(movedNode.Parent, movedNode.ParentNodeType, OUTree, True, NodeKind.None, False, 0, NodeType.None, -1L, True)
                                Next
                                OUTree.LocateNode(treePath, currentDestinationNodeBase.NodeType, currentDestinationNodeBase.Id)
                                ' The destination children are refreshed after the node is
                                ' located. The fourth argument is False here, while the source
                                ' refresh above passes True.
                                GartaniaTreeNodeWatcher.Instance.RefreshChildren(currentDestinationNodeBase.Id, currentDestinationNodeBase.NodeType, OUTree, False, NodeKind.None, False, 0, NodeType.None, -1L, True)

                                If Not OUTreeExplorer Is Nothing AndAlso OUTreeExplorer.Visible Then
                                    OUTreeExplorer.Focus()
                                    OUTreeExplorer.OUTreeExplorerDataGridView.ClearSelection()
                                    ' Each grid row is compared with every moved node, so the work
                                    ' grows with rows times moved nodes. Every match calls
                                    ' LocateGridItem with True.
                                    For i As Integer = 0 To OUTreeExplorer.OUItemListBindingSource.Count - 1
                                        Dim gridNodeId As Integer = CType(OUTreeExplorer.OUItemListBindingSource.Item(i), OUItem).Id
                                        For Each moveNode As NodeBase In movedNodes
                                            If gridNodeId = moveNode.Id Then
                                                LocateGridItem(moveNode.Id, moveNode.NodeType, treePath, True, -1)
                                            End If
                                        Next
                                    Next
                                End If
                            End If
                        End If
                    Else
                        ' Repeats the entry condition on e, then shows why CanMove refused the
                        ' nodes, using the reason it filled in.
                        If Not e Is Nothing AndAlso e.Effect = DragDropEffects.Copy Then
                            DragDropShowReasonOfImpossibleMove(destNode, movedNodes, moveRejectReason)
                        End If
                    End If
                End If

                AddDnDTempoLog("OUTree.DragDrop - 26")

                ' Handles a shell data object dropped on OUTree. Its SelectedItems are the nodes
                ' being copied, linked or moved.
                If (sender Is OUTree) AndAlso (TypeOf e.Data Is ShellDataObject) Then

                    Dim filesToUpload As ShellDataObject = e.Data

                    ' Ctrl without Alt copies. Alt, with or without Ctrl, creates shortcuts.
                    ' Anything else moves.
                    If IsCtrlPressed() AndAlso Not IsAltPressed() Then
                        If Not destNode Is Nothing AndAlso Not destNode.Tag Is Nothing AndAlso TypeOf (destNode.Tag) Is NodeBase Then

                            ' The whole selection counts toward the limit. For example, with a
                            ' maximum of 100 and 98 present, 3 selected items give 101, so the
                            ' drop ends with a message.
                            If filesToUpload.SelectedItems.Count + ImportWizard.GetExistedDocumentsCount(destNode.Tag) > ImportWizard.MaxCountOfDocumentsInLocation Then
                                ImportWizard.ShowMessageAboutMaxDocumentRestriction(Nothing)
                                Exit Sub
                            End If

                            Dim objectIdentTypeList As GartaNiaObjectList(Of CopyCutPasteMoveOperations.MultipleObjectsAbilityMatrix.ObjectIdentType) = New GartaNiaObjectList(Of CopyCutPasteMoveOperations.MultipleObjectsAbilityMatrix.ObjectIdentType)
                            objectIdentTypeList = CopyCutPasteMoveOperations.MultipleObjectsAbilityMatrix.GetObjectsNodeTypeObjectIdentTypeList(filesToUpload.SelectedItems)

                            ' The selection must hold only documents or only document shortcuts. A
                            ' mixed selection passes neither test, so nothing is copied.
                            If OnlyDocumentsSelected(objectIdentTypeList) Then
                                CopyDocuments(destNode.Tag, filesToUpload.SelectedItems, True, False)
                            ElseIf OnlyDocumentShortcutsSelected(objectIdentTypeList) Then

                                CopyDocumentShortCuts(destNode.Tag, filesToUpload.SelectedItems, True)

                            End If

                        End If

                    ElseIf IsAltPressed() Then
                        ' Shortcuts are created without the capacity check used by the copy and
                        ' move paths.
                        If Not destNode Is Nothing AndAlso Not destNode.Tag Is Nothing AndAlso TypeOf (destNode.Tag) Is NodeBase Then
                            CreateShortCuts(destNode.Tag, filesToUpload.SelectedItems, True)
                        End If
                    Else
                        'this part is for standard drag and drop
                        Dim nodesToMove As GartaNiaObjectList(Of NodeBase) = filesToUpload.SelectedItems
                        ' An empty selection ends the handler with no move and no message.
                        If nodesToMove Is Nothing OrElse nodesToMove.Count = 0 Then
                            Exit Sub
                        End If


                        ' The offline state comes from the data object itself rather than from a
                        ' drag-data key, as it does in the stage above.
                        Dim offlineMove As OfflineState = filesToUpload.OfflineState

                        ' When CanMove refuses, the Else below shows the reason.
                        If ItemMoveHelper.CanMove(destNode, nodesToMove, offlineMove, True, moveRejectReason, True) Then

                            ' When the general archive check fails, the drop ends here, before the
                            ' capacity check and before anything is moved.
                            If Not ItemMoveHelper.CheckGeneralArchiveBeforeMove(nodesToMove, destNode, True) Then

                                Exit Sub

                            End If

                            Dim destGartaNiaTreeNode As NodeBase = Nothing
                            If Not destNode.Tag Is Nothing AndAlso TypeOf (destNode.Tag) Is NodeBase Then
                                destGartaNiaTreeNode = TryCast(destNode.Tag, NodeBase)
                            End If

                            If Not destGartaNiaTreeNode Is Nothing Then
                                Dim documents As GartaNiaObjectList(Of NodeBase) = New GartaNiaObjectList(Of NodeBase)
                                documents.AddRange(From n In nodesToMove Where n.NodeType = NodeType.Document)
                                Dim others As GartaNiaObjectList(Of NodeBase) = New GartaNiaObjectList(Of NodeBase)
                                others.AddRange(From n In nodesToMove Where n.NodeType <> NodeType.Document)

                                ' Only the documents in the selection count toward the limit. For
                                ' example, 2 documents plus 3 folders into a location holding 99
                                ' of 100 gives 101, so the drop is refused.
                                If (documents.Count + ImportWizard.GetExistedDocumentsCount(CType(destNode.Tag, NodeBase))) > ImportWizard.MaxCountOfDocumentsInLocation Then
                                    ImportWizard.ShowMessageAboutMaxDocumentRestriction(Nothing)
                                    Exit Sub
                                End If

                                Dim moveRes As Boolean = False
                                ' The move result is accumulated the same way as in the multi-node
                                ' stage: any OK result makes moveRes True.
                                For Each res In ItemMoveHelper.MultipleMove(destNode, documents, offlineMove, False, Me, Nothing)
                                    moveRes = moveRes OrElse (res = DialogResult.OK)
                                Next

                                ' Non-document nodes go through either the shortcut move or the
                                ' generic MultipleMove, and the choice depends on the ability
                                ' matrix.
                                If Not others Is Nothing AndAlso others.Count > 0 Then
                                    Dim objectIdentTypeList As GartaNiaObjectList(Of CopyCutPasteMoveOperations.MultipleObjectsAbilityMatrix.ObjectIdentType) = New GartaNiaObjectList(Of CopyCutPasteMoveOperations.MultipleObjectsAbilityMatrix.ObjectIdentType)
                                    objectIdentTypeList = CopyCutPasteMoveOperations.MultipleObjectsAbilityMatrix.GetObjectsNodeTypeObjectIdentTypeList(others)

                                    'pickup allselected dcoument shortcuts
                                    If DocumentsAndDocumentShortcutsSelected(objectIdentTypeList) Then
                                        Dim lstDocumentShortcuts As New GartaNiaObjectList(Of Fundamentals.Model.Nodes.Document)
                                        lstDocumentShortcuts.AddRange(From n In others Where n.NodeType = NodeType.DocumentShortcut Select CType(n, Fundamentals.Model.Nodes.Document))
                                        moveRes = If(ItemMoveHelper.MultipleDocumentShortcutsMove(destNode, lstDocumentShortcuts, False) = DialogResult.OK, True, moveRes)
                                    Else
                                        moveRes = If(ItemMoveHelper.MultipleMove(destNode, others, False, Nothing, actionOpenerType, Me) = DialogResult.OK, True, moveRes)
                                    End If
                                    'end of pickup documentshortcuts


                                End If

                                ' The refresh is delegated to ItemMoveHelper, unlike the manual
                                ' refresh in the multi-node stage.
                                If moveRes = True AndAlso nodesToMove.Count > 0 AndAlso Not OUTree Is Nothing Then
                                    ItemMoveHelper.PerformRefreshAfterMultipleMove(destNode, nodesToMove, actionOpenerType)
                                End If
                            End If
                        Else

                            ' Shows why the shell selection could not be moved, using the reason
                            ' filled in by CanMove.
                            If Not e Is Nothing AndAlso e.Effect = DragDropEffects.Copy Then
                                DragDropShowReasonOfImpossibleMove(destNode, nodesToMove, moveRejectReason)
                            End If
                        End If


                    End If
                End If

            Catch ex As Exception
                ' Only the message is logged. The stack trace and any inner exception are dropped,
                ' and the user sees nothing.
                AddDnDTempoLog("OUTree.DragDrop - Exception: " & ex.Message)
            Finally
                ' Runs after every exit path, including the early Exit Sub and Return lines, and
                ' closes the log the handler opened.
                DnDTempoLogEnd(Nothing, Nothing)
            End Try
        End Sub

#End Region

#End Region

#End Region

    End Class
End Namespace
