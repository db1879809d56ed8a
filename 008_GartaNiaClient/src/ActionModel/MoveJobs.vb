' The jobs of the main window's cut, copy and paste keys (GartaNiaExplorer.HotKeys/.MouseDownRedirect.vb: CopyCutPasteAction,
' ClipboardAction) and of its organisational unit and OU folder buttons and menus (GartaNiaExplorer.OrganizationCreate/
' .PropertiesAndDelete.vb and the context menu runtime: OUAction, OUFolderAction), written from those callers: each runs
' through the model's own calls of 009 (moves through ItemMoveHelper, as a drop in the tree does) and
' shows its result in the tree and the explorer it was started from.
Imports System.Windows.Forms

Namespace ActionModel

    ''' <summary>
    ''' Cut, copy and paste of the selected nodes: cut and copy put them on the client's clipboard
    ''' (CopyCutPasteCache), paste moves what was cut, or copies the documents that were copied, into
    ''' the node selected in the tree (or the node the explorer lists); paste from the Windows
    ''' clipboard makes documents of the files (or the picture) on it there.
    ''' </summary>
    Partial Public Class CopyCutPasteAction

        Protected Overrides Function ExecuteJob() As DialogResult
            Select Case Job
                Case Fundamentals.Enums.Job.ADD_TO_CLIPBOARD_AND_CUT
                    Return PutOnClipboard(SelectedNodes(), Fundamentals.Enums.CopyCutPasteCommandType.Cut)
                Case Fundamentals.Enums.Job.ADD_TO_CLIPBOARD
                    Return PutOnClipboard(SelectedNodes(), Fundamentals.Enums.CopyCutPasteCommandType.Copy)
                Case Fundamentals.Enums.Job.STD_PASTE_DOCUMENT
                    Return Paste(False)
                Case Fundamentals.Enums.Job.PASTE_SPECIFIC_DOCUMENT
                    ' Paste special: the copied documents are pasted as PDF documents.
                    Return Paste(True)
                Case Fundamentals.Enums.Job.PASTE_FROM_WINDOWS_CLIPBOARD
                    Return PasteFromWindowsClipboard()
            End Select
            Return DialogResult.Cancel
        End Function

        ''' <summary>The node selected in the tree the job came from, or the rows selected in its explorer.</summary>
        Private Function SelectedNodes() As List(Of Fundamentals.Model.Nodes.NodeBase)
            Dim treeNode As Fundamentals.Model.Nodes.NodeBase = TreeSelection(Tree)
            If treeNode IsNot Nothing Then Return New List(Of Fundamentals.Model.Nodes.NodeBase) From {treeNode}
            Return If(My.Application.GartaNiaExplorer.GetSelectedNodes(TryCast(Explorer, UserInterface.BaseClasses.ExplorerBase)), New List(Of Fundamentals.Model.Nodes.NodeBase))
        End Function

        Private Shared Function TreeSelection(tree As Control) As Fundamentals.Model.Nodes.NodeBase
            Dim advTree As DevComponents.AdvTree.AdvTree = TryCast(tree, DevComponents.AdvTree.AdvTree)
            If advTree Is Nothing OrElse advTree.SelectedNode Is Nothing Then Return Nothing
            Return TryCast(advTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase)
        End Function

        ''' <summary>The nodes become the clipboard's content, to be cut or copied; Cancel when there are none.</summary>
        Friend Shared Function PutOnClipboard(nodes As IEnumerable(Of Fundamentals.Model.Nodes.NodeBase), command As Fundamentals.Enums.CopyCutPasteCommandType) As DialogResult
            If nodes Is Nothing OrElse Not nodes.Any() Then Return DialogResult.Cancel
            Global.GartaNia.Functions.CopyCutPasteMoveOperations.CopyCutPasteCache.Clear()
            For Each node As Fundamentals.Model.Nodes.NodeBase In nodes
                Global.GartaNia.Functions.CopyCutPasteMoveOperations.CopyCutPasteCache.AddItem(New Fundamentals.Model.CopyCutPaste.ObjectIdent(Common.MyApplication.Provider, node))
            Next
            Global.GartaNia.Functions.CopyCutPasteMoveOperations.CopyCutPasteCache.CommandType = command
            Return DialogResult.OK
        End Function

        ''' <summary>Where a paste goes: the node selected in the tree, else the node the explorer lists.</summary>
        Private Function PasteTarget() As Fundamentals.Model.Nodes.NodeBase
            Dim target As Fundamentals.Model.Nodes.NodeBase = TreeSelection(Tree)
            If target IsNot Nothing Then Return target
            Dim ouExplorer As UserInterface.OU.OUTreeExplorer = TryCast(Explorer, UserInterface.OU.OUTreeExplorer)
            Return If(ouExplorer Is Nothing, TreeSelection(My.Application.GartaNiaExplorer.OUTree), ouExplorer.Node)
        End Function

        ''' <summary>
        ''' What was cut is moved into the target (when it may go there; else the user is told), and
        ''' leaves the clipboard; copied documents are copied there (as PDF documents with asPdf).
        ''' </summary>
        Private Function Paste(asPdf As Boolean) As DialogResult
            Dim target As Fundamentals.Model.Nodes.NodeBase = PasteTarget()
            Dim nodes As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase) = Global.GartaNia.Functions.CopyCutPasteMoveOperations.CopyCutPasteCache.CopyCutPasteListNodeBase
            If target Is Nothing OrElse nodes.Count = 0 Then Return DialogResult.Cancel
            Dim owner As Form = My.Application.GartaNiaExplorer
            If Global.GartaNia.Functions.CopyCutPasteMoveOperations.CopyCutPasteCache.CommandType = Fundamentals.Enums.CopyCutPasteCommandType.Cut Then
                Dim reason As Global.GartaNia.Functions.MoveRejectReason
                If Not ItemMoveHelper.CanMove(target, nodes, Fundamentals.Enums.OfflineState.Undefined, False, reason, True) Then
                    Common.MyApplication.MsgBox(Label.GetLabel("@General_CannotMoveItem"), MsgBoxStyle.Exclamation, Label.GetLabel("@General_GartaNia"), owner)
                    Return DialogResult.Cancel
                End If
                If Not ItemMoveHelper.MultipleMove(target, nodes, Fundamentals.Enums.OfflineState.Undefined, False, owner, Nothing).Contains(DialogResult.OK) Then Return DialogResult.Cancel
                Global.GartaNia.Functions.CopyCutPasteMoveOperations.CopyCutPasteCache.Clear()
            Else
                Dim copied As Integer = 0
                For Each node As Fundamentals.Model.Nodes.NodeBase In nodes.Where(Function(n) n.NodeType = Fundamentals.Enums.NodeType.Document)
                    ActionId = Fundamentals.Model.Document.Copy(Common.MyApplication.Provider, node.Id, target.Id, target.NodeType, Globalization.CultureInfo.CurrentUICulture.Name, False, convertToPdf:=asPdf)
                    If ActionId > 0 Then copied += 1
                Next
                If copied = 0 Then Return DialogResult.Cancel
            End If
            ItemMoveHelper.PerformRefreshAfterMultipleMove(target, nodes, OpenerType)
            Return OUAction.OrganisationJobDone(Tree, Explorer, target.Id, target.NodeType)
        End Function

        ''' <summary>
        ''' The files on the Windows clipboard (or its picture, as a PNG file) become documents of the
        ''' target file or folder, each after the user has confirmed its properties.
        ''' </summary>
        Private Function PasteFromWindowsClipboard() As DialogResult
            Dim target As Fundamentals.Model.Nodes.NodeBase = PasteTarget()
            If target Is Nothing Then Return DialogResult.Cancel
            Dim fileNames As New List(Of String)
            If Clipboard.ContainsFileDropList() Then
                fileNames.AddRange(Clipboard.GetFileDropList().Cast(Of String)())
            ElseIf Clipboard.ContainsImage() Then
                Dim picture As String = IO.Path.Combine(IO.Path.GetTempPath(), Label.GetLabel("@General_Picture") & " " & DateTime.Now.ToString("yyyyMMdd HHmmss") & ".png")
                Clipboard.GetImage().Save(picture, Drawing.Imaging.ImageFormat.Png)
                fileNames.Add(picture)
            End If
            If fileNames.Count = 0 Then Return DialogResult.Cancel
            Dim documentAction As New DocumentAction(Owner) With {.Id = target.Id, .Type = target.NodeType, .Tree = If(Tree, My.Application.GartaNiaExplorer.OUTree), .Explorer = Explorer}
            Dim result As DialogResult = documentAction.CreateFromFiles(fileNames)
            ActionId = documentAction.ActionId
            Return result
        End Function
    End Class

    ''' <summary>
    ''' Copy of documents (COPY_DOCUMENT, COPY_SEVERAL_DOCUMENTS): the documents selected in the
    ''' explorer go on the client's clipboard, to be pasted as copies.
    ''' </summary>
    Partial Public Class ClipboardAction

        Protected Overrides Function ExecuteJob() As DialogResult
            If Job <> Fundamentals.Enums.Job.COPY_DOCUMENT AndAlso Job <> Fundamentals.Enums.Job.COPY_SEVERAL_DOCUMENTS Then Return DialogResult.Cancel
            Dim nodes As List(Of Fundamentals.Model.Nodes.NodeBase) = My.Application.GartaNiaExplorer.GetSelectedNodes(TryCast(Explorer, UserInterface.BaseClasses.ExplorerBase))
            If nodes Is Nothing Then Return DialogResult.Cancel
            Return CopyCutPasteAction.PutOnClipboard(nodes.Where(Function(n) n.NodeType = Fundamentals.Enums.NodeType.Document), Fundamentals.Enums.CopyCutPasteCommandType.Copy)
        End Function
    End Class

    ''' <summary>
    ''' The organisational unit jobs: a new unit under the unit Id (OUCreate), the unit Id renamed
    ''' (its properties, OUAction), the unit (or the units selected in the explorer) deleted after
    ''' the user has confirmed it.
    ''' </summary>
    Partial Public Class OUAction

        Protected Overrides Function ExecuteJob() As DialogResult
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            Select Case Job
                Case Fundamentals.Enums.Job.OUCreate
                    Dim name As String = InputBox(Label.GetLabel("@General_Name"), Label.GetLabel("@OrganizationalUnit"))
                    If String.IsNullOrWhiteSpace(name) Then Return DialogResult.Cancel
                    Dim unit As Fundamentals.Model.OrganizationalUnit = Fundamentals.Model.OrganizationalUnit.Create(provider)
                    unit.Name = name.Trim()
                    unit.ParentId = Id
                    ActionId = unit.Save()
                    Return OrganisationJobDone(Tree, Explorer, Id, Fundamentals.Enums.NodeType.OU)
                Case Fundamentals.Enums.Job.OUAction
                    Dim unit As Fundamentals.Model.OrganizationalUnit = Fundamentals.Model.OrganizationalUnit.LoadById(provider, Id)
                    If unit Is Nothing Then Return DialogResult.Cancel
                    Dim name As String = InputBox(Label.GetLabel("@General_Name"), Label.GetLabel("@OrganizationalUnit"), unit.Name)
                    If String.IsNullOrWhiteSpace(name) OrElse name.Trim() = unit.Name Then Return DialogResult.Cancel
                    unit.Name = name.Trim()
                    ActionId = unit.Save()
                    Return OrganisationJobDone(Tree, Explorer, unit.ParentId, If(unit.ParentId > 0, Fundamentals.Enums.NodeType.OU, Fundamentals.Enums.NodeType.None))
                Case Fundamentals.Enums.Job.OUActionDelete, Fundamentals.Enums.Job.OUActionMultipleDelete
                    Return DeleteSelected(Me, Fundamentals.Enums.NodeType.OU, Sub(id) Fundamentals.Model.OrganizationalUnit.Delete(provider, id))
            End Select
            Return DialogResult.Cancel
        End Function

        ''' <summary>Shows the changed children of the node id/nodeType in the tree and the explorer; OK.</summary>
        Friend Shared Function OrganisationJobDone(tree As Control, explorer As Control, id As Integer, nodeType As Fundamentals.Enums.NodeType) As DialogResult
            ActionTree.RefreshChildren(If(tree, My.Application.GartaNiaExplorer.OUTree), id, nodeType)
            Dim ouExplorer As UserInterface.OU.OUTreeExplorer = If(TryCast(explorer, UserInterface.OU.OUTreeExplorer), My.Application.GartaNiaExplorer.CurrentOUTreeExplorer)
            If ouExplorer IsNot Nothing Then ouExplorer.RefreshGrid(True, True, keepSelection:=True)
            Return DialogResult.OK
        End Function

        ''' <summary>
        ''' The node Id of the action (a single delete), or the nodes of the type selected in its
        ''' explorer (a multiple delete), deleted after the user has confirmed it; the parent's
        ''' children are shown anew. A node that is not empty stays, with the server's message.
        ''' </summary>
        Friend Shared Function DeleteSelected(action As ActionBase, nodeType As Fundamentals.Enums.NodeType, delete As System.Action(Of Integer)) As DialogResult
            Dim nodes As New List(Of Fundamentals.Model.Nodes.NodeBase)
            Dim selected As List(Of Fundamentals.Model.Nodes.NodeBase) = My.Application.GartaNiaExplorer.GetSelectedNodes(TryCast(action.Explorer, UserInterface.BaseClasses.ExplorerBase))
            If selected IsNot Nothing Then nodes.AddRange(selected.Where(Function(n) n.NodeType = nodeType AndAlso (action.Job.ToString().Contains("Multiple") OrElse n.Id = action.Id)))
            If nodes.Count = 0 Then
                Dim node As DevComponents.AdvTree.Node = ActionTree.FindLoaded(My.Application.GartaNiaExplorer.OUTree.Nodes, action.Id, nodeType)
                If node IsNot Nothing Then nodes.Add(CType(node.Tag, Fundamentals.Model.Nodes.NodeBase))
            End If
            If nodes.Count = 0 Then Return DialogResult.Cancel
            If Common.MyApplication.MsgBox(Label.GetLabel("@General_DeleteConfirmation", String.Join(", ", nodes.Select(Function(n) n.Name))), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Label.GetLabel("@General_Delete")) <> MsgBoxResult.Yes Then
                Return DialogResult.Cancel
            End If
            For Each node As Fundamentals.Model.Nodes.NodeBase In nodes
                Try
                    delete(node.Id)
                Catch ex As Exception
                    Common.MyApplication.MsgBox(ex.Message, MsgBoxStyle.Exclamation, Label.GetLabel("@General_Delete"))
                    Return DialogResult.Cancel
                End Try
            Next
            Return OrganisationJobDone(action.Tree, action.Explorer, nodes(0).Parent, nodes(0).ParentNodeType)
        End Function
    End Class

    ''' <summary>
    ''' The OU folder jobs: a new folder in the unit or folder Id (OuFolderCreate) and the folder Id's
    ''' properties (OUFolderAction; its name and description), both in the OU folder's form, and the
    ''' folder (or the folders selected in the explorer) deleted after the user has confirmed it.
    ''' </summary>
    Partial Public Class OUFolderAction

        Protected Overrides Function ExecuteJob() As DialogResult
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            Dim folder As Fundamentals.Model.OUFolder
            Select Case Job
                Case Fundamentals.Enums.Job.OuFolderCreate
                    folder = Fundamentals.Model.OUFolder.Create(provider)
                    If Type = Fundamentals.Enums.NodeType.OUFolder Then
                        folder.OUId = Fundamentals.Model.OUFolder.LoadById(provider, Id).OUId
                        folder.ParentId = Id
                        folder.ParentType = Type
                    Else
                        folder.OUId = Id
                    End If
                Case Fundamentals.Enums.Job.OUFolderAction
                    folder = Fundamentals.Model.OUFolder.LoadById(provider, Id)
                    If folder Is Nothing Then Return DialogResult.Cancel
                Case Fundamentals.Enums.Job.OUFolderActionDelete, Fundamentals.Enums.Job.OUFolderActionMultipleDelete
                    Return OUAction.DeleteSelected(Me, Fundamentals.Enums.NodeType.OUFolder, Sub(id) Fundamentals.Model.OUFolder.Delete(provider, id))
                Case Else
                    Return DialogResult.Cancel
            End Select
            Using editField As New UserInterface.OUFolder.OUFolderEditField(folder)
                If CommonFunctions.OpenGartaniaObjectDocument(editField.Key, editField, Label.GetLabel("@General_OUFolder")) <> DialogResult.OK Then Return DialogResult.Cancel
            End Using
            ActionId = folder.OUFolderId
            If folder.ParentType = Fundamentals.Enums.NodeType.OUFolder Then Return OUAction.OrganisationJobDone(Tree, Explorer, folder.ParentId, folder.ParentType)
            Return OUAction.OrganisationJobDone(Tree, Explorer, folder.OUId, Fundamentals.Enums.NodeType.OU)
        End Function
    End Class

End Namespace
