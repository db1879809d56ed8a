' The organisation tree of the main window (008): its own events (Delete on a media (image)
' folder asks for the folder to be deleted; LocatePerformed), locating nodes by their path, the
' checks of the selected node and the node of objects whose path the user may not see.

Namespace Global.GartaNia.Client.UI.GartaniaTreeView
    Partial Public Class OU

        ''' <summary>Delete was pressed on a media (image) folder: the folder is to be deleted.</summary>
        Public Event NeedDeleteImageFolder(imageFolder As Global.GartaNia.Fundamentals.Model.Nodes.FileFolder)
        ''' <summary>A node located by LocateNode is selected.</summary>
        Public Event LocatePerformed()

        Protected Overrides Sub OnKeyDown(e As System.Windows.Forms.KeyEventArgs)
            If e.KeyCode = System.Windows.Forms.Keys.Delete AndAlso SelectedNode IsNot Nothing Then
                Dim folder As Global.GartaNia.Fundamentals.Model.Nodes.FileFolder = TryCast(SelectedNode.Tag, Global.GartaNia.Fundamentals.Model.Nodes.FileFolder)
                If folder IsNot Nothing AndAlso (folder.FolderType = Global.GartaNia.Fundamentals.Model.FileFolder.FolderTypes.Media OrElse
                                                 folder.FolderType = Global.GartaNia.Fundamentals.Model.FileFolder.FolderTypes.Image) Then
                    e.Handled = True
                    RaiseEvent NeedDeleteImageFolder(folder)
                    Return
                End If
            End If
            MyBase.OnKeyDown(e)
        End Sub

        ''' <summary>Raises LocatePerformed (after a node was located and selected).</summary>
        Protected Sub OnLocatePerformed()
            RaiseEvent LocatePerformed()
        End Sub

        Private Shared ReadOnly Property TreeProvider As Global.GartaNia.Fundamentals.Model.Provider
            Get
                Return Global.GartaNia.Client.Common.MyApplication.Provider
            End Get
        End Property

        ''' <summary>True: a selection is not recorded for back/forward navigation.</summary>
        Public Property IgnoreSelectedNodeToBackStackPushNode As Boolean

        ''' <summary>True when the selected node was expanded when it was selected.</summary>
        Public ReadOnly Property IsSelectedNodeWasExpanded As Boolean
            Get
                Return _IsSelectedNodeWasExpanded
            End Get
        End Property
        Private _IsSelectedNodeWasExpanded As Boolean

        ''' <summary>True while the text of a node is edited.</summary>
        Public ReadOnly Property IsCellEditing As Boolean
            Get
                Dim viewNode As System.Windows.Forms.TreeNode = DirectCast(Me, System.Windows.Forms.TreeView).SelectedNode
                Return viewNode IsNot Nothing AndAlso viewNode.IsEditing
            End Get
        End Property

        Protected Overrides Sub OnBeforeSelect(e As System.Windows.Forms.TreeViewCancelEventArgs)
            _IsSelectedNodeWasExpanded = e.Node IsNot Nothing AndAlso e.Node.IsExpanded
            MyBase.OnBeforeSelect(e)
        End Sub

#Region "Selected node"
        Public Function GetSelectedNodeBase() As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase
            Return SelectedNodeBase
        End Function

        Private Function SelectedNodeTypeIs(nodeType As Global.GartaNia.Fundamentals.Enums.NodeType) As Boolean
            Return SelectedNodeBase IsNot Nothing AndAlso SelectedNodeBase.NodeType = nodeType
        End Function

        Public Function IsFileNodeSelected() As Boolean
            Return SelectedNodeTypeIs(Global.GartaNia.Fundamentals.Enums.NodeType.File)
        End Function

        Public Function IsFileFolderNodeSelected() As Boolean
            Return SelectedNodeTypeIs(Global.GartaNia.Fundamentals.Enums.NodeType.FileFolder)
        End Function

        Public Function IsDailyMailNodeSelected() As Boolean
            Return SelectedNodeBase IsNot Nothing AndAlso SelectedNodeBase.IsDailyMailNode
        End Function

        Public Function IsDnoObjectWithoutParentRootNodeSelected() As Boolean
            Return SelectedNodeBase IsNot Nothing AndAlso SelectedNodeBase.IsDnoObjectWithoutParentRootNode
        End Function

        ''' <summary>True when the selected node is a general archive case or lies in one.</summary>
        Public Function IsGeneralArchiveNodeSelected() As Boolean
            Dim node As DevComponents.AdvTree.Node = SelectedNode
            While node IsNot Nothing
                Dim file As Global.GartaNia.Fundamentals.Model.Nodes.File = TryCast(node.Tag, Global.GartaNia.Fundamentals.Model.Nodes.File)
                If file IsNot Nothing Then Return file.IsGeneralArchive
                node = node.Parent
            End While
            Return False
        End Function

        ''' <summary>True when the selected node is a case or lies in one.</summary>
        Public Function IsSelectedNodeBelowFile() As Boolean
            Dim node As DevComponents.AdvTree.Node = SelectedNode
            While node IsNot Nothing
                Dim model As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase = TryCast(node.Tag, Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
                If model IsNot Nothing AndAlso model.NodeType = Global.GartaNia.Fundamentals.Enums.NodeType.File Then Return True
                node = node.Parent
            End While
            Return False
        End Function

        ''' <summary>Selects the daily mail node of the top level; False when the tree has none.</summary>
        Public Function SelectDailyMailNode() As Boolean
            For Each node As DevComponents.AdvTree.Node In AllLoadedNodes(Nodes)
                Dim model As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase = TryCast(node.Tag, Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
                If model IsNot Nothing AndAlso model.IsDailyMailNode Then
                    SelectedNode = node
                    Return True
                End If
            Next
            Return False
        End Function
#End Region

#Region "Finding, locating, updating"
        ''' <summary>Every loaded node below nodes, depth first.</summary>
        Private Shared Iterator Function AllLoadedNodes(nodes As DevComponents.AdvTree.NodeCollection) As IEnumerable(Of DevComponents.AdvTree.Node)
            For Each node As DevComponents.AdvTree.Node In nodes.ToList()
                Yield node
                For Each child As DevComponents.AdvTree.Node In AllLoadedNodes(node.Nodes)
                    Yield child
                Next
            Next
        End Function

        Private Shared Function IsNodeOf(node As DevComponents.AdvTree.Node, nodeType As Global.GartaNia.Fundamentals.Enums.NodeType, id As Integer) As Boolean
            Dim model As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase = TryCast(node.Tag, Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
            Return model IsNot Nothing AndAlso model.NodeType = nodeType AndAlso model.Id = id
        End Function

        ''' <summary>The children of node, loaded first when they are not yet.</summary>
        Private Function LoadedChildren(node As DevComponents.AdvTree.Node) As DevComponents.AdvTree.NodeCollection
            If RemoveDummyNode(node.Nodes) > 0 Then UpdateChildNodes(node, False, False, Nothing, False, Nothing)
            Return node.Nodes
        End Function

        ''' <summary>
        ''' Follows path (the nodes from the top down) through the tree, loading levels as needed,
        ''' to the node of nodeType and id and selects it (unless not selectNode). NodeIsFound tells
        ''' whether it was reached; LocatePerformed follows a located node. At the first step a
        ''' node of id excludeFirstParentId (the parent of a shortcut) is passed over
        ''' when the step has another match.
        ''' </summary>
        Public Overrides Sub LocateNode(path As Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.Nodes.NodeBase),
                              nodeType As Global.GartaNia.Fundamentals.Enums.NodeType, id As Integer,
                              Optional selectNode As Boolean = True, Optional excludeFirstParentId As Integer = 0)
            NodeIsFound = False
            If path Is Nothing OrElse path.Count = 0 Then Return
            Dim level As DevComponents.AdvTree.NodeCollection = Nodes
            Dim reached As DevComponents.AdvTree.Node = Nothing
            Dim isFirstStep As Boolean = True
            For Each stepNode As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase In path
                Dim matches As List(Of DevComponents.AdvTree.Node) = level.Where(Function(n) IsNodeOf(n, stepNode.NodeType, stepNode.Id)).ToList()
                If matches.Count = 0 AndAlso reached Is Nothing Then
                    ' The top of the path may lie below a virtual root node: look one level down.
                    matches = level.SelectMany(Function(n) n.Nodes).Where(Function(n) IsNodeOf(n, stepNode.NodeType, stepNode.Id)).ToList()
                End If
                If isFirstStep AndAlso excludeFirstParentId > 0 AndAlso matches.Count > 1 Then
                    matches.RemoveAll(Function(n) CType(n.Tag, Global.GartaNia.Fundamentals.Model.Nodes.NodeBase).Id = excludeFirstParentId)
                End If
                isFirstStep = False
                If matches.Count = 0 Then Continue For
                reached = matches(0)
                If IsNodeOf(reached, nodeType, id) Then
                    NodeIsFound = True
                    Exit For
                End If
                level = LoadedChildren(reached)
                reached.Expand()
            Next
            If Not NodeIsFound AndAlso reached IsNot Nothing Then
                Dim target As DevComponents.AdvTree.Node = LoadedChildren(reached).FirstOrDefault(Function(n) IsNodeOf(n, nodeType, id))
                If target IsNot Nothing Then
                    reached = target
                    NodeIsFound = True
                End If
            End If
            If reached Is Nothing Then Return
            If selectNode Then
                SelectedNode = reached
                reached.EnsureVisible()
            End If
            If NodeIsFound Then OnLocatePerformed()
        End Sub

        ''' <summary>Loads the children of the loaded node of nodeType and id again and expands it.</summary>
        Public Sub ExpandNode(nodeType As Global.GartaNia.Fundamentals.Enums.NodeType, id As Integer, treeType As Global.GartaNia.Fundamentals.Enums.TreeType, childNodes As Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.Nodes.NodeBase))
            For Each node As DevComponents.AdvTree.Node In AllLoadedNodes(Nodes).Where(Function(n) IsNodeOf(n, nodeType, id)).ToList()
                UpdateChildNodes(node, True, True, childNodes, False, Nothing)
            Next
        End Sub

        ''' <summary>
        ''' Shows nodeBase in the loaded nodes of nodeType and id; Nothing (the object is gone)
        ''' takes them out of the tree.
        ''' </summary>
        Public Overloads Sub UpdateNode(id As Integer, nodeType As Global.GartaNia.Fundamentals.Enums.NodeType, nodeBase As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
            For Each node As DevComponents.AdvTree.Node In AllLoadedNodes(Nodes).Where(Function(n) IsNodeOf(n, nodeType, id)).ToList()
                If nodeBase Is Nothing Then
                    node.Remove()
                Else
                    UpdateNode(node, nodeBase)
                End If
            Next
        End Sub
#End Region

#Region "Objects without a parent"
        ''' <summary>The top-level node that holds objects whose path the user may not see; Nothing when absent.</summary>
        Public Function GetDnoObjectWithoutParentRootNode() As DevComponents.AdvTree.Node
            For Each node As DevComponents.AdvTree.Node In Nodes
                Dim model As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase = TryCast(node.Tag, Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
                If model IsNot Nothing AndAlso model.IsDnoObjectWithoutParentRootNode Then Return node
            Next
            Return Nothing
        End Function

        ''' <summary>That top-level node, made (at the end of the top level) when absent.</summary>
        Public Function CheckCreateDnoObjectWithoutParentRootNode() As DevComponents.AdvTree.Node
            Dim root As DevComponents.AdvTree.Node = GetDnoObjectWithoutParentRootNode()
            If root Is Nothing AndAlso TreeProvider IsNot Nothing Then
                Dim model As Global.GartaNia.Fundamentals.Model.Nodes.VirtualNode = Global.GartaNia.Fundamentals.Model.Nodes.VirtualNode.Create(TreeProvider, Global.GartaNia.Fundamentals.Enums.VirtualNodeType.DnoObjectWithoutParentRootNode)
                model.Name = Global.GartaNia.Fundamentals.Label.GetLabel("@OUTree_ObjectsWithoutParent")
                root = New DevComponents.AdvTree.Node(model.Name) With {.Tag = model}
                Nodes.Add(root)
            End If
            Return root
        End Function

        ''' <summary>The node of nodeBase under that top-level node (added when absent).</summary>
        Public Function AddNodeUnderDnoObjectWithoutParentRootNode(nodeBase As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase) As DevComponents.AdvTree.Node
            Dim root As DevComponents.AdvTree.Node = CheckCreateDnoObjectWithoutParentRootNode()
            If root Is Nothing OrElse nodeBase Is Nothing Then Return root
            Dim existing As DevComponents.AdvTree.Node = root.Nodes.FirstOrDefault(Function(n) IsNodeOf(n, nodeBase.NodeType, nodeBase.Id))
            If existing IsNot Nothing Then Return existing
            Dim node As DevComponents.AdvTree.Node = CreateTreeNode(nodeBase)
            root.Nodes.Add(node)
            root.Expand()
            Return node
        End Function
#End Region

#Region "Look"
        ''' <summary>Shows the path of the selected node in CrumbBar; a crumb selects its node.</summary>
        Public Sub RefreshCrumbBar()
            If CrumbBar Is Nothing Then Return
            CrumbBar.Items.Clear()
            Dim path As New List(Of DevComponents.AdvTree.Node)
            Dim node As DevComponents.AdvTree.Node = SelectedNode
            While node IsNot Nothing
                path.Insert(0, node)
                node = node.Parent
            End While
            For Each pathNode As DevComponents.AdvTree.Node In path
                Dim target As DevComponents.AdvTree.Node = pathNode
                Dim crumb As New DevComponents.DotNetBar.ButtonItem("Crumb" & CrumbBar.Items.Count.ToString(), pathNode.Text)
                AddHandler crumb.Click, Sub(sender As Object, e As EventArgs) SelectedNode = target
                CrumbBar.Items.Add(crumb)
            Next
        End Sub

        ''' <summary>Takes the indent (in pixels) the trees are to use (e.Indent).</summary>
        Public Sub UpdateIndent(sender As Object, e As EventArgs)
            Dim indentValue As Integer = CInt(CallByName(e, "Indent", CallType.Get))
            If indentValue > 0 Then Indent = indentValue
        End Sub

#End Region
    End Class
End Namespace
