' Hosts a lazily loaded tree in an activity properties form, with subclasses supplying data by
' overriding LoadRootNodes, LoadChildNodes and FilterDataNodes. Each node that reports children
' first gets a placeholder child whose key starts with "$DUMMY$". On BeforeExpand, that
' placeholder is swapped for the real children. On Load the roots are built, and a node given
' earlier to SetSelectedNodeBase is found by walking its tree path level by level, loading each
' ancestor's children until the node is selected.
Imports GartaNia.Fundamentals

Namespace UITypeEditors.ActivityDesigner
Public Class TreeSelectionActivityBaseForm
    Inherits AtomicActivityPropertiesBaseForm

    ''' ----------------------------------------------------------------------------
    ''' <summary>Returns the form caption, set to the AtomicActivityPropertiesBaseForm.Text property.</summary>
    ''' ----------------------------------------------------------------------------
    Public Overloads Property FormCaption As String
        Get
            Return Me.Text
        End Get

        Set(ByVal Value As String)
            Me.Text = Value
        End Set
    End Property

    ''' ----------------------------------------------------------------------------
    ''' <summary>Returns the text of the label (caption for the actual tree) in the upper 
    ''' left corner.</summary>
    ''' ----------------------------------------------------------------------------
    Public Property LabelCaption As String
        Get
            Return CaptionLabelX.Text
        End Get

        Set(ByVal Value As String)
            CaptionLabelX.Text = Value
        End Set
    End Property

    Public Sub New(ByVal workflowVersion As Model.Workflow.WorkflowVersion)
        MyBase.New(workflowVersion)

        ' This call is required by the Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If Not Me.DesignMode Then
            ' The tree exists only at run time, so in the designer TreeControl is Nothing;
            ' SelectedNodeBase checks for this.
            Me._TreeControl = New SharedControls.UI.TreeView.TreeView
            Me.TreeControlPanel.Controls.Add(Me._TreeControl)
            Me.TreeControl.BringToFront()
            Me._TreeControl.ImageList = New System.Windows.Forms.ImageList
            Me._TreeControl.ImageList.ColorDepth = Windows.Forms.ColorDepth.Depth32Bit
            Me._TreeControl.CausesValidation = True
        End If
    End Sub

    Private WithEvents _TreeControl As SharedControls.UI.TreeView.TreeView
    Public ReadOnly Property TreeControl As SharedControls.UI.TreeView.TreeView
        Get
            Return Me._TreeControl
        End Get
    End Property

    ''' <summary>
    ''' Holds the node to preselect on Load; only SetSelectedNodeBase sets it, and later clicks in
    ''' the tree do not update it.
    ''' </summary>
    Private _SelectedNodeBase As Model.Nodes.NodeBase
    ''' <summary>
    ''' Reads the live tree selection rather than the stored field, returning Nothing when there is
    ''' no tree, no selection, or a Tag that is not a NodeBase.
    ''' </summary>
    Public Overloads ReadOnly Property SelectedNodeBase() As Model.Nodes.NodeBase
        Get
            If Me.TreeControl IsNot Nothing AndAlso Me.TreeControl.SelectedNode IsNot Nothing AndAlso Me.TreeControl.SelectedNode.Tag IsNot Nothing Then
                Return TryCast(Me.TreeControl.SelectedNode.Tag, Model.Nodes.NodeBase)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Must be called before the form loads, because the Load handler is the only place the stored
    ''' node is used to select a tree item.
    ''' </summary>
    Public Sub SetSelectedNodeBase(ByVal nodeBase As Model.Nodes.NodeBase)
        Me._SelectedNodeBase = nodeBase
    End Sub

    Public Sub SetSelectedNodeBase(ByVal nodeType As Fundamentals.Enums.NodeType, ByVal id As Integer)
        ' An id of zero or less changes nothing. For the five listed types the record is loaded
        ' and wrapped in its node class, and a Nothing result keeps the previous value; any other
        ' type, Document included, throws.
        If id > 0 Then
            Select Case nodeType
                Case Fundamentals.Enums.NodeType.File
                    Dim file As Model.File = Model.File.LoadById(My.Application.Provider, id, False, False, True, True, False, False)
                    If file IsNot Nothing Then
                        Me._SelectedNodeBase = Model.Nodes.File.Create(file)
                    End If
                    Return
                Case Fundamentals.Enums.NodeType.FileFolder
                    Dim fileFolder As Model.FileFolder = Model.FileFolder.LoadById(My.Application.Provider, id, False)
                    If fileFolder IsNot Nothing Then
                        Me._SelectedNodeBase = Model.Nodes.FileFolder.Create(fileFolder)
                    End If
                    Return
                Case Fundamentals.Enums.NodeType.OrganizationalUnit
                    Dim ou As Model.OrganizationalUnit = Model.OrganizationalUnit.LoadById(My.Application.Provider, id, False)
                    If ou IsNot Nothing Then
                        Me._SelectedNodeBase = Model.Nodes.OU.Create(ou)
                    End If
                    Return
                Case Fundamentals.Enums.NodeType.OUFolder
                    Dim ouFolder As Model.OUFolder = Model.OUFolder.LoadById(My.Application.Provider, id, False)
                    If ouFolder IsNot Nothing Then
                        Me._SelectedNodeBase = Model.Nodes.OUFolder.Create(ouFolder)
                    End If
                    Return
                Case Fundamentals.Enums.NodeType.FormFolder
                    Dim formFolder As Model.WFForm.FormFolder = Model.WFForm.FormFolder.LoadById(My.Application.Provider, id)
                    If formFolder IsNot Nothing Then
                        Me._SelectedNodeBase = Model.Nodes.FormFolder.Create(formFolder)
                    End If
                    Return
                Case Else
                    Throw New NotImplementedException(String.Format("{0} node type is not supported as Destination property", nodeType.ToString))
            End Select
        End If
    End Sub

    Protected Overridable Sub TreeView_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles _TreeControl.BeforeExpand
        ' Only items still holding their placeholder are loaded, so collapsing and re-expanding
        ' does not query again.
        If Not SubNodeHasBeenLoaded(e.Node) Then
            Try
                Me.Cursor = Windows.Forms.Cursors.WaitCursor
                ExpandNode(e.Node)
            Catch es As Exception
                ' A failed load is reported in a message box and the expansion still goes ahead;
                ' the Finally restores the cursor in both cases.
                Client.Common.MyApplication.MsgBox(es.Message, MsgBoxStyle.Critical, "Error in ExpandNode in tree view!", Nothing, "")
            Finally
                Me.Cursor = Windows.Forms.Cursors.Default
            End Try
        End If
    End Sub

    Private IsFormLoaded As Boolean = False
    Protected Overridable Sub TreeSelectionBase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Me.DesignMode Then
            InitializeRootNodes(Nothing)

            'Recherche de l'élément sélectionné dans l'arbre
            If Me._SelectedNodeBase IsNot Nothing AndAlso Me._SelectedNodeBase.Id > 0 Then
                Dim gartaniaParents As New Model.GartaNiaObjectList(Of Model.Nodes.NodeBase)
                ' The loop below matches the first element against the root items and each later
                ' one against the children of the previous match, so the list is walked from the
                ' top down.
                gartaniaParents = Model.Nodes.NodeBase.GetTreePath(My.Application.Provider, Me._SelectedNodeBase.Id,
                                                                Me._SelectedNodeBase.NodeType,
                                                                Me._SelectedNodeBase.ParentNodeType)

                Dim treeNodes As System.Windows.Forms.TreeNodeCollection = Me.TreeControl.Nodes
                If gartaniaParents IsNot Nothing AndAlso gartaniaParents.Count > 0 Then
                    For Each node As Model.Nodes.NodeBase In gartaniaParents
                        Dim treeNodeParent As System.Windows.Forms.TreeNode = Nothing

                        'Get Treenode without dummy Expand
                        For Each treeNode As System.Windows.Forms.TreeNode In treeNodes
                            ' Tree items are matched to path elements with CompareTo, not by
                            ' reference; items without a Tag are skipped.
                            If treeNode.Tag IsNot Nothing AndAlso DirectCast(treeNode.Tag, Model.Nodes.NodeBase).CompareTo(node) = 0 Then
                                treeNodeParent = treeNode
                                Exit For
                            End If
                        Next
                        ' When an element has no match at the current level, treeNodes is not
                        ' advanced and the next element is searched among the same items.
                        If treeNodeParent IsNot Nothing Then
                            ' Position in the list separates ancestors from the target: with three
                            ' elements, positions 0 and 1 have their children loaded and searched
                            ' next, and position 2 is selected.
                            If (gartaniaParents.IndexOf(node) + 1) < gartaniaParents.Count Then
                                ' ExpandNode is called directly, which loads the children without
                                ' visually expanding the item; a later BeforeExpand then finds no
                                ' placeholder and skips reloading.
                                If Not treeNodeParent.IsExpanded Then ExpandNode(treeNodeParent)
                                treeNodes = treeNodeParent.Nodes
                            Else
                                Me.TreeControl.SelectedNode = treeNodeParent
                                Me.TreeControl.Select()
                            End If
                        End If
                    Next
                    Me.TreeControl.Refresh()
                End If
            End If

            IsFormLoaded = True
        End If
    End Sub

    ''' <summary>
    ''' LoadRootNodes and LoadChildNodes throw unless a subclass overrides them, so this class
    ''' cannot build a tree on its own.
    ''' </summary>
    Protected Overridable Function LoadRootNodes() As Model.GartaNiaObjectList(Of Model.Nodes.NodeBase)
        Throw New NotImplementedException("LoadRootNodes")
    End Function

    Protected Overridable Function LoadChildNodes(ParentData As Model.Nodes.NodeBase) As Model.GartaNiaObjectList(Of Model.Nodes.NodeBase)
        Throw New NotImplementedException("LoadChildNodes")
    End Function

    Private Const DummyKeyPrefix As String = "$DUMMY$_"
    ''' <summary>
    ''' Only a Nothing argument is handled; with any other node the method does nothing. Roots are
    ''' renamed in the data itself, replacing "#" with "_", before their tree items are made.
    ''' </summary>
    Private Sub InitializeRootNodes(ByVal rootNodeData As Model.Nodes.NodeBase)
        If rootNodeData Is Nothing Then
            Dim rootNodes As Model.GartaNiaObjectList(Of Model.Nodes.NodeBase) = Me.LoadRootNodes()
            For Each rootNodeBase As Model.Nodes.NodeBase In rootNodes
                rootNodeBase.Name = rootNodeBase.Name.Replace("#", "_")
                Dim treeNode As New System.Windows.Forms.TreeNode()
                SetNodeProperties(treeNode, rootNodeBase)
                Me.TreeControl.Nodes.Add(treeNode)
                treeNode.Expand()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Removes the item's single child, which for an unloaded item is the placeholder, then adds
    ''' items for the children LoadChildNodes returns after FilterDataNodes has run.
    ''' </summary>
    Private Sub ExpandNode(ByVal treeNode As System.Windows.Forms.TreeNode)
        'Remove dummy subitem
        If treeNode.Nodes.Count = 1 Then treeNode.Nodes.Remove(treeNode.Nodes(0))

        If treeNode.Tag IsNot Nothing AndAlso TypeOf treeNode.Tag Is Model.Nodes.NodeBase Then
            Dim parentNodeBase As Model.Nodes.NodeBase = DirectCast(treeNode.Tag, Model.Nodes.NodeBase)
            Dim dataNodes As Model.GartaNiaObjectList(Of Model.Nodes.NodeBase) = LoadChildNodes(parentNodeBase)
            If dataNodes IsNot Nothing AndAlso dataNodes.Count <> 0 Then
                ' FilterDataNodes receives the list by reference so an override can prune it in
                ' place or replace it, given the parent's type and id.
                FilterDataNodes(dataNodes, parentNodeBase.NodeType, parentNodeBase.Id)

                For Each dataNode As Model.Nodes.NodeBase In dataNodes
                    Dim newTreeNode As New System.Windows.Forms.TreeNode

                    Me.SetNodeProperties(newTreeNode, dataNode)
                    treeNode.Nodes.Add(newTreeNode)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' The base version links each item to its data through Tag, which both SelectedNodeBase and
    ''' the path matching in Load depend on.
    ''' </summary>
    Protected Overridable Sub SetNodeProperties(ByVal treeNode As Windows.Forms.TreeNode, ByVal nodeData As Model.Nodes.NodeBase)
        treeNode.Text = nodeData.Name
        If nodeData.Name.Contains("#") Then
            treeNode.Text = nodeData.Name.Replace("#", "_")
        Else
            treeNode.Text = nodeData.Name
        End If

        treeNode.Tag = nodeData
        treeNode.ImageIndex = Me.GetTreeNodeImageIndex(nodeData)
        treeNode.SelectedImageIndex = treeNode.ImageIndex
        ' Document nodes are made childless in the data object itself, so they never get a
        ' placeholder and cannot be expanded.
        If nodeData.NodeType = Fundamentals.Enums.NodeType.Document Then nodeData.HasChildren = False
        If nodeData.HasChildren Then Me.AppendDummyNode(treeNode, nodeData)
    End Sub

    ''' <summary>
    ''' Throws unless overridden, and ExpandNode calls it whenever a parent has any children, so
    ''' subclasses must override it as well.
    ''' </summary>
    Protected Overridable Sub FilterDataNodes(ByRef dataNodes As Model.GartaNiaObjectList(Of Model.Nodes.NodeBase), ByVal parentNodeType As Fundamentals.Enums.NodeType, ByVal parentRecordId As Integer)
        Throw New NotImplementedException("FilterDataNodes")
    End Sub

    Protected Overridable Sub AfterNodeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles _TreeControl.AfterSelect
        Me.ValidateAll(False)
    End Sub

    Protected Overridable ReadOnly Property SelectTreeNodeErrorText As String
        Get
            Throw New NotImplementedException("TreeType")
        End Get
    End Property

    Friend Function AppendDummyNode(ByVal treeNode As System.Windows.Forms.TreeNode, ByVal nodeData As Model.Nodes.NodeBase) As System.Windows.Forms.TreeNode
        ' Nodes.Add(key, text) stores the key as the placeholder's Name, which
        ' SubNodeHasBeenLoaded inspects; the user sees ".." until the item is expanded.
        Return treeNode.Nodes.Add(CreateNewDummyKey(nodeData), "..")
    End Function

    Friend Function CreateNewDummyKey(ByVal newNodeData As Model.Nodes.NodeBase) As String
        Return DummyKeyPrefix & CreateNewKey(newNodeData)
    End Function

    Friend Function CreateNewKey(ByVal newNodeData As Model.Nodes.NodeBase) As String
        ' Node type as an integer, id and a new GUID joined by underscores: type 3 with id 42
        ' gives "3_42_" plus the GUID, so keys differ even for the same node.
        Return CType(newNodeData.NodeType, Integer).ToString & "_" & newNodeData.Id & "_" & System.Guid.NewGuid.ToString
    End Function

    Friend Function GetTreeNodeImageIndex(ByVal newNodeData As Model.Nodes.NodeBase) As Integer
        ' Every node except a linked document whose link type is URL takes the cached-image
        ' branch; that one case throws.
        If TypeOf newNodeData IsNot Model.Nodes.Document OrElse Not CType(newNodeData, Model.Nodes.Document).IsLinkedDocument OrElse CType(newNodeData, Model.Nodes.Document).LinkType <> Fundamentals.Enums.LinkType.URL Then
            ' The key joins the image's and the resolution's string forms, so each image is loaded
            ' into the list once per resolution and its index is shared.
            Dim imageKey As String = String.Concat(newNodeData.Image.ToString, TreeNodeImageResolution.ToString)
            Dim image As Drawing.Bitmap
            If Not Me.TreeControl.ImageList.Images.ContainsKey(imageKey) Then
                image = Client.Images.GetBitmap(newNodeData.Image, TreeNodeImageResolution)
                Me.TreeControl.ImageList.Images.Add(imageKey, image)
            End If
            Return Me.TreeControl.ImageList.Images.IndexOfKey(imageKey)
        Else
            Throw New Exception("Support of external images is not implemented yet")
        End If
    End Function

    Friend Overridable ReadOnly Property TreeNodeImageResolution As Fundamentals.Enums.ImageResolution
        Get
            Return Fundamentals.Enums.ImageResolution.Size16x16
        End Get
    End Property

    Friend Function SubNodeHasBeenLoaded(ByVal treeNode As System.Windows.Forms.TreeNode) As Boolean
        If treeNode IsNot Nothing Then
            ' Zero or several children count as loaded. A lone child counts as unloaded only when
            ' its Name starts with "$DUMMY$"; real items are added without a Name.
            If treeNode.Nodes.Count <> 1 Then
                Return True
            ElseIf Not String.IsNullOrEmpty(treeNode.Nodes(0).Name) AndAlso treeNode.Nodes(0).Name.StartsWith("$DUMMY$") Then
                Return False
            Else
                Return True
            End If
        Else
            Throw New ArgumentNullException("node")
        End If
    End Function
End Class
End Namespace
