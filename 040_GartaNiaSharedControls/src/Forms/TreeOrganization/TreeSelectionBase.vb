' Provides a tree-picking dialog: subclasses supply the data, and this base class handles lazy
' loading, icons and the OK/Cancel result. On Load the root nodes from LoadRootNodes are added and
' expanded. A node whose data has children gets one placeholder child, so it shows an expand arrow
' before anything is loaded. The first BeforeExpand on such a node finds the placeholder through
' SubNodeHasBeenLoaded, removes it, and adds the real children from LoadChildNodes after
' FilterDataNodes has run. Each tree node keeps its NodeBase in Tag, which selection, OK handling
' and icon lookup read back.
Imports GartaNia.Client.Common
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.CommonApp
Imports GartaNia.Fundamentals.DataTypes
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes

Namespace Forms.TreeOrganization

    Public MustInherit Class TreeSelectionBase
        Inherits DevComponents.DotNetBar.Office2007Form

        Public Sub New()
            InitializeComponent()

            ' The tree is added to TreeControlPanel and brought to the front so it lies above the
            ' panel's other controls.
            _TreeControl = New GartaNia.SharedControls.UI.TreeView.TreeView()
            Me.TreeControlPanel.Controls.Add(_TreeControl)
            Me.TreeControl.BringToFront()

            ' The image list starts empty and is filled on demand by GetTreeNodeImageIndex; 32-bit
            ' depth keeps the icons' alpha channel.
            _TreeControl.ImageList = New ImageList()
            _TreeControl.ImageList.ColorDepth = ColorDepth.Depth32Bit

            Me.OKButton.Text = Fundamentals.Label.GetLabel("@general_ok")
            Me.CancelButtonX.Text = Fundamentals.Label.GetLabel("@general_cancel")
        End Sub

#Region "Properties"
        Public Property FormCaption() As String
            Get
                Return Me.Text
            End Get
            Set(value As String)
                Me.Text = value
            End Set
        End Property

        Public Property LabelCaption() As String
            Get
                Return Me.CaptionLabelX.Text
            End Get
            Set(value As String)
                Me.CaptionLabelX.Text = value
            End Set
        End Property

        Private WithEvents _TreeControl As GartaNia.SharedControls.UI.TreeView.TreeView
        Public ReadOnly Property TreeControl() As GartaNia.SharedControls.UI.TreeView.TreeView
            Get
                Return _TreeControl
            End Get
        End Property

        Dim _SelectedNodeBase As NodeBase
        Public Property SelectedNodeBase() As NodeBase
            Get
                Return _SelectedNodeBase
            End Get
            Set(ByVal value As NodeBase)
                _SelectedNodeBase = value
            End Set
        End Property

        ''' <summary>
        ''' Placeholder children's Names begin with this prefix, while SubNodeHasBeenLoaded tests
        ''' only for "$DUMMY$", which the prefix starts with.
        ''' </summary>
        Const DummyKeyPrefix As String = "$DUMMY$_"
#End Region 'Properties

#Region "Protected Methods"
        Public MustOverride ReadOnly Property TreeType() As Fundamentals.Enums.TreeType

        ''' <summary>
        ''' Runs before every expansion but loads only while the placeholder is still there, so
        ''' children are fetched once per node. A load or icon error is shown in a message box, the
        ''' cursor is reset either way, and the expansion is not cancelled.
        ''' </summary>
        Protected Overridable Sub TreeView_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles _TreeControl.BeforeExpand

            If Not SubNodeHasBeenLoaded(e.Node) Then
                Try
                    Me.Cursor = Cursors.WaitCursor
                    Me.ExpandNode(e.Node)
                Catch ex As Exception
                    MyApplication.MsgBox(ex.Message, MsgBoxStyle.Critical, "Error in ExpandNode in tree view!", Nothing, "")
                Finally
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End Sub

        Protected Overridable Sub TreeSelectionBase_Load(sender As Object, e As System.EventArgs) Handles Me.Load
            Me.InitializeRootNodes(Nothing)
        End Sub

        ''' <summary>
        ''' Sets the display text, icon and Tag for one node, and adds a placeholder when the data
        ''' reports children. A "#" is shown as "_", so "A#B" displays as "A_B".
        ''' </summary>
        Protected Overridable Sub SetNodeProperties(ByVal treeNode As TreeNode, ByVal nodeData As NodeBase)
            treeNode.Text = nodeData.Name

            If nodeData.Name.Contains("#") Then
                treeNode.Text = nodeData.Name.Replace("#", "_")
            Else
                treeNode.Text = nodeData.Name
            End If

            treeNode.Tag = nodeData

            treeNode.ImageIndex = GetTreeNodeImageIndex(nodeData)
            treeNode.SelectedImageIndex = treeNode.ImageIndex
            ' This writes to the data object itself, so a document link never gets a placeholder
            ' and cannot be expanded.
            If nodeData.NodeType = NodeType.DocumentLink Then
                nodeData.HasChildren = False
            End If
            If nodeData.HasChildren Then
                AppendDummyNode(treeNode, nodeData)
            End If
        End Sub

        ''' <summary>
        ''' OK is enabled only for a node whose Tag is a NodeBase that is not Disabled; placeholders
        ''' carry no Tag, so selecting one disables OK.
        ''' </summary>
        Protected Overridable Sub AfterNodeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles _TreeControl.AfterSelect
            Dim n As NodeBase
            n = TryCast(e.Node.Tag, NodeBase)
            If Not n Is Nothing Then
                If n.Disabled Then
                    Me.OKButton.Enabled = False
                Else
                    Me.OKButton.Enabled = True
                End If
            Else
                Me.OKButton.Enabled = False
            End If
        End Sub

#End Region ' Protected Methods

#Region " Private Methods "
        ''' <summary>
        ''' Root names have "#" replaced in the data objects themselves. Expanding each root raises
        ''' BeforeExpand, so the first level of children is loaded during Load.
        ''' </summary>
        Private Sub InitializeRootNodes(ByVal rootNodeData As NodeBase)
            If rootNodeData Is Nothing Then
                Dim nodes = LoadRootNodes()
                For Each rootNodeBase In nodes
                    rootNodeBase.Name = rootNodeBase.Name.Replace("#", "_")
                    Dim newNode As New TreeNode()
                    SetNodeProperties(newNode, rootNodeBase)
                    Me.TreeControl.Nodes.Add(newNode)
                    newNode.Expand()
                Next
            End If
        End Sub

        ''' <summary>
        ''' Clears any earlier choice, so a cancelled dialog reports no selection.
        ''' </summary>
        Protected Overridable Sub OnCancelButton(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButtonX.Click
            Me.SelectedNodeBase = Nothing
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End Sub

        ''' <summary>
        ''' On a modally shown form, setting DialogResult closes it. SelectedNodeBase becomes the
        ''' Tag cast to NodeBase, or Nothing if the Tag is of another type.
        ''' </summary>
        Protected Overridable Sub OnOKButton(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
            Me.DialogResult = Windows.Forms.DialogResult.OK

            If Not Me.TreeControl.SelectedNode.Tag Is Nothing Then
                Me.SelectedNodeBase = TryCast(Me.TreeControl.SelectedNode.Tag, NodeBase)
            End If
        End Sub

        ''' <summary>
        ''' Called only when SubNodeHasBeenLoaded returned False, so the single child removed here
        ''' is the placeholder.
        ''' </summary>
        Private Sub ExpandNode(ByVal treeNode As TreeNode)
            If treeNode.Nodes.Count = 1 Then
                treeNode.Nodes.Remove(treeNode.Nodes.Item(0))
            End If

            If Not treeNode.Tag Is Nothing AndAlso TypeOf treeNode.Tag Is NodeBase Then
                Dim nodeData = CType(treeNode.Tag, NodeBase)
                Dim dataNodes = LoadChildNodes(nodeData)
                ' If nothing comes back, the placeholder is already gone. The node stays empty,
                ' and later expansions see zero children and do not reload.
                If Not dataNodes Is Nothing AndAlso dataNodes.Count <> 0 Then

                    ' The list is passed by reference and may be replaced; the loop adds whatever
                    ' list is left. Root nodes skip this filter.
                    FilterDataNodes(dataNodes, nodeData.NodeType, nodeData.Id)

                    For Each childNodeBase In dataNodes
                        Dim n As New TreeNode
                        SetNodeProperties(n, childNodeBase)
                        treeNode.Nodes.Add(n)
                    Next
                End If
            End If
        End Sub

        Protected MustOverride Function LoadRootNodes() As GartaNiaObjectList(Of NodeBase)
        Protected MustOverride Function LoadChildNodes(ByVal ParentData As NodeBase) As GartaNiaObjectList(Of NodeBase)
#End Region ' Private Methods

#Region " Create Node Keys "
        ''' <summary>
        ''' The dummy key becomes the placeholder's Name through the Nodes.Add(key, text) overload,
        ''' and ".." is its visible text.
        ''' </summary>
        Friend Function AppendDummyNode(ByVal treeNode As TreeNode, ByVal nodeData As Fundamentals.Model.Nodes.NodeBase) As TreeNode
            Return CType(treeNode.Nodes.Add(CreateNewDummyKey(nodeData), ".."), TreeNode)
        End Function

        ''' <summary>
        ''' Returns the dummy key for the child nodes to check if the node is expanded
        ''' </summary>
        Friend Function CreateNewDummyKey(ByVal newNodeData As NodeBase) As String
            ' Always start the dummy key with the right prefix to identify dummy nodes in the code
            Return String.Concat(DummyKeyPrefix, CreateNewKey(newNodeData))
        End Function

        ''' <summary>
        ''' Joins the integer node type, the record Id and a new GUID, so keys differ even for the
        ''' same record. For example, type value 3 and Id 42 give "3_42_" plus a GUID, and the dummy
        ''' key becomes "$DUMMY$_3_42_…".
        ''' </summary>
        Friend Function CreateNewKey(ByVal newNodeData As NodeBase) As String
            Return CInt(newNodeData.NodeType).ToString() & "_" & newNodeData.Id & "_" & System.Guid.NewGuid.ToString()
        End Function

#End Region 'Create Node Keys

#Region " Images "

        ''' <summary>
        ''' Caches one bitmap per image and resolution under a combined key, so a repeated icon is
        ''' fetched once. The index is then looked up by that key for both cached and newly added
        ''' bitmaps. URL-linked documents throw instead.
        ''' </summary>
        Friend Function GetTreeNodeImageIndex(ByVal newNodeData As NodeBase) As Integer
            If TypeOf newNodeData Is Fundamentals.Model.Nodes.Document AndAlso CType(newNodeData, Fundamentals.Model.Nodes.Document).IsLinkedDocument AndAlso CType(newNodeData, Fundamentals.Model.Nodes.Document).LinkType = LinkType.URL Then
                Throw New Exception("Support of external images is not implemented yet")
            Else
                Dim k As String = String.Concat(newNodeData.Image.ToString(), TreeNodeImageResolution.ToString())
                If Not Me.TreeControl.ImageList.Images.ContainsKey(k) Then
                    Dim tempBm As Bitmap = Client.Images.GetBitmap(newNodeData.Image, Me.TreeNodeImageResolution)
                    Me.TreeControl.ImageList.Images.Add(k, tempBm)
                End If
                Return Me.TreeControl.ImageList.Images.IndexOfKey(k)
            End If
        End Function

        ''' <summary>
        ''' Overriding this changes the icon size; because the size is part of the cache key, icons
        ''' of different sizes do not collide.
        ''' </summary>
        Friend Overridable ReadOnly Property TreeNodeImageResolution() As ImageResolution
            Get
                Return ImageResolution.Size_16
            End Get
        End Property
#End Region ' Images

#Region " Dummy Child Nodes "
        ''' <summary>
        ''' A child count other than one, including zero, counts as loaded. A single child counts as
        ''' a placeholder only when its Name starts with "$DUMMY$", so a real lone child with an
        ''' empty Name counts as loaded. A null node throws.
        ''' </summary>
        Friend Function SubNodeHasBeenLoaded(ByVal treeNode As TreeNode) As Boolean
            Dim result As Boolean
            If Not treeNode Is Nothing Then
                If treeNode.Nodes.Count <> 1 Then
                    result = True
                Else
                    If Not String.IsNullOrEmpty(treeNode.Nodes.Item(0).Name) AndAlso treeNode.Nodes.Item(0).Name.StartsWith("$DUMMY$") Then
                        result = False
                    Else
                        result = True
                    End If
                End If
            Else
                Throw New ArgumentNullException("node")
            End If
            Return result
        End Function

        ''' <summary>
        ''' Receives the parent's node type and record Id, and may remove entries from the loaded
        ''' children or replace the list before they are added.
        ''' </summary>
        Protected MustOverride Sub FilterDataNodes(ByRef dataNodes As GartaNiaObjectList(Of NodeBase), parentNodeType As NodeType, parentRecordId As Integer)

#End Region

    End Class
End Namespace
