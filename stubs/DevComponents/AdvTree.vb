' Stand-in for DevComponents.AdvTree: the AdvTree control, Node, Cell, ColumnHeader and the event data.
' AdvTree is a TreeView; each Node keeps a TreeNode that shows it, and the tree maps the TreeView's
' selection, expansion, checks and clicks onto its nodes and raises its own events.
Namespace DevComponents.AdvTree

    ''' <summary>A tree of nodes, with optional columns.</summary>
    Public Class AdvTree
        Inherits TreeView
        Implements ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Private ReadOnly _nodes As NodeCollection
        Private _syncing As Boolean

        Public Event AfterNodeSelect As AdvTreeNodeEventHandler
        Public Event BeforeNodeSelect As AdvTreeNodeCancelEventHandler
        Public Event SelectionChanged As EventHandler
        Public Shadows Event AfterExpand As AdvTreeNodeEventHandler
        Public Shadows Event BeforeExpand As AdvTreeNodeCancelEventHandler
        Public Shadows Event AfterCheck As AdvTreeCellEventHandler
        Public Shadows Event BeforeCheck As AdvTreeCellBeforeCheckEventHandler
        Public Event NodeClick As TreeNodeMouseEventHandler
        Public Event NodeDoubleClick As TreeNodeMouseEventHandler
        Public Event NodeMouseDown As TreeNodeMouseEventHandler

        Public Sub New()
            _nodes = New NodeCollection(Me, Nothing)
            HideSelection = False
        End Sub

        Public Shadows ReadOnly Property Nodes As NodeCollection
            Get
                Return _nodes
            End Get
        End Property

        Public ReadOnly Property Columns As New ColumnHeaderCollection
        Public ReadOnly Property Styles As New ElementStyleCollection
        Public Property BackgroundStyle As New DevComponents.DotNetBar.ElementStyle
        Public Property NodeStyle As DevComponents.DotNetBar.ElementStyle
        Public Property NodesConnector As New NodeConnector
        Public Property LicenseKey As String = ""
        Public Property AllowExternalDrop As Boolean
        Public Property DragDropEnabled As Boolean
        Public Property ExpandWidth As Integer
        Public Property ExpandButtonType As eExpandButtonType
        Public Property SelectionBoxStyle As eSelectionStyle
        Public Property SelectionBox As Boolean = True

        Public Property ColumnsVisible As Boolean = True

        Public Shadows Property SelectedNode As Node
            Get
                Return NodeOf(MyBase.SelectedNode)
            End Get
            Set(value As Node)
                MyBase.SelectedNode = If(value Is Nothing, Nothing, value.View)
            End Set
        End Property

        Public ReadOnly Property SelectedNodes As List(Of Node)
            Get
                Dim l As New List(Of Node)
                If SelectedNode IsNot Nothing Then l.Add(SelectedNode)
                Return l
            End Get
        End Property

        Friend Shared Function NodeOf(t As TreeNode) As Node
            If t Is Nothing Then Return Nothing
            Return TryCast(t.Tag, Node)
        End Function

        Public Shadows Function GetNodeAt(x As Integer, y As Integer) As Node
            Return NodeOf(MyBase.GetNodeAt(x, y))
        End Function

        Public Shadows Function GetNodeAt(p As Point) As Node
            Return NodeOf(MyBase.GetNodeAt(p))
        End Function

        Public Function FindNodeByDataKey(key As Object) As Node
            Return Find(_nodes, Function(n) Object.Equals(n.DataKey, key))
        End Function

        Friend Shared Function Find(nodes As NodeCollection, test As Func(Of Node, Boolean)) As Node
            For Each n As Node In nodes
                If test(n) Then Return n
                Dim r = Find(n.Nodes, test)
                If r IsNot Nothing Then Return r
            Next
            Return Nothing
        End Function

        Public Sub RecalcLayout()
            Refresh()
        End Sub

        ''' <summary>Shows check boxes when any node asks for one.</summary>
        Friend Sub UpdateCheckBoxes(n As Node)
            If n.CheckBoxVisible AndAlso Not CheckBoxes Then CheckBoxes = True
        End Sub

        Protected Overrides Sub OnBeforeSelect(e As TreeViewCancelEventArgs)
            MyBase.OnBeforeSelect(e)
            Dim args As New AdvTreeNodeCancelEventArgs(ActionOf(e.Action), NodeOf(e.Node))
            RaiseEvent BeforeNodeSelect(Me, args)
            e.Cancel = e.Cancel OrElse args.Cancel
        End Sub

        Protected Overrides Sub OnAfterSelect(e As TreeViewEventArgs)
            MyBase.OnAfterSelect(e)
            RaiseEvent AfterNodeSelect(Me, New AdvTreeNodeEventArgs(ActionOf(e.Action), NodeOf(e.Node)))
            RaiseEvent SelectionChanged(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnBeforeExpand(e As TreeViewCancelEventArgs)
            MyBase.OnBeforeExpand(e)
            Dim args As New AdvTreeNodeCancelEventArgs(ActionOf(e.Action), NodeOf(e.Node))
            RaiseEvent BeforeExpand(Me, args)
            e.Cancel = e.Cancel OrElse args.Cancel
        End Sub

        Protected Overrides Sub OnAfterExpand(e As TreeViewEventArgs)
            MyBase.OnAfterExpand(e)
            RaiseEvent AfterExpand(Me, New AdvTreeNodeEventArgs(ActionOf(e.Action), NodeOf(e.Node)))
        End Sub

        Protected Overrides Sub OnBeforeCheck(e As TreeViewCancelEventArgs)
            MyBase.OnBeforeCheck(e)
            Dim n = NodeOf(e.Node)
            If n Is Nothing Then Return
            Dim args As New AdvTreeCellBeforeCheckEventArgs(n.Cells(0), ActionOf(e.Action))
            RaiseEvent BeforeCheck(Me, args)
            e.Cancel = e.Cancel OrElse args.Cancel
        End Sub

        Protected Overrides Sub OnAfterCheck(e As TreeViewEventArgs)
            MyBase.OnAfterCheck(e)
            Dim n = NodeOf(e.Node)
            If n Is Nothing Then Return
            RaiseEvent AfterCheck(Me, New AdvTreeCellEventArgs(ActionOf(e.Action), n.Cells(0)))
        End Sub

        Protected Overrides Sub OnNodeMouseClick(e As System.Windows.Forms.TreeNodeMouseClickEventArgs)
            MyBase.OnNodeMouseClick(e)
            RaiseEvent NodeClick(Me, New TreeNodeMouseEventArgs(NodeOf(e.Node), e.Button, e.Clicks, e.Delta, e.X, e.Y))
        End Sub

        Protected Overrides Sub OnNodeMouseDoubleClick(e As System.Windows.Forms.TreeNodeMouseClickEventArgs)
            MyBase.OnNodeMouseDoubleClick(e)
            RaiseEvent NodeDoubleClick(Me, New TreeNodeMouseEventArgs(NodeOf(e.Node), e.Button, e.Clicks, e.Delta, e.X, e.Y))
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Dim t = MyBase.GetNodeAt(e.X, e.Y)
            If t IsNot Nothing Then
                If e.Button = MouseButtons.Right Then MyBase.SelectedNode = t
                RaiseEvent NodeMouseDown(Me, New TreeNodeMouseEventArgs(NodeOf(t), e.Button, e.Clicks, e.Delta, e.X, e.Y))
            End If
        End Sub


        Private Shared Function ActionOf(a As TreeViewAction) As eTreeAction
            Select Case a
                Case TreeViewAction.ByMouse : Return eTreeAction.Mouse
                Case TreeViewAction.ByKeyboard : Return eTreeAction.Keyboard
            End Select
            Return eTreeAction.Code
        End Function
    End Class

    ''' <summary>A node: its first cell is the node's own text and image; more cells fill the columns.</summary>
    Public Class Node
        Inherits Component

        Private ReadOnly _view As New TreeNode
        Private ReadOnly _nodes As NodeCollection
        Private ReadOnly _cells As CellCollection
        Private _checkBoxVisible As Boolean
        Private _visible As Boolean = True

        Public Sub New()
            _view.Tag = Me
            _nodes = New NodeCollection(Nothing, Me)
            _cells = New CellCollection(Me)
            _cells.Add(New Cell())
        End Sub

        Public Sub New(text As String)
            Me.New()
            Me.Text = text
        End Sub

        Public Sub New(text As String, style As DevComponents.DotNetBar.ElementStyle)
            Me.New(text)
            Me.Style = style
        End Sub

        Friend ReadOnly Property View As TreeNode
            Get
                Return _view
            End Get
        End Property

        Public ReadOnly Property Nodes As NodeCollection
            Get
                Return _nodes
            End Get
        End Property

        Public ReadOnly Property Cells As CellCollection
            Get
                Return _cells
            End Get
        End Property

        Public Property Text As String
            Get
                Return _cells(0).Text
            End Get
            Set(value As String)
                _cells(0).Text = value
            End Set
        End Property

        Public Property Image As Image
            Get
                Return _cells(0).Images.Image
            End Get
            Set(value As Image)
                _cells(0).Images.Image = value
                UpdateImage()
            End Set
        End Property

        Public Property Name As String
            Get
                Return _view.Name
            End Get
            Set(value As String)
                _view.Name = value
            End Set
        End Property

        Public Property Tag As Object
        Public Property DataKey As Object
        Public Property Editable As Boolean = True
        Public Property Style As DevComponents.DotNetBar.ElementStyle
        Public Property StyleExpanded As DevComponents.DotNetBar.ElementStyle
        Public Property StyleMouseOver As DevComponents.DotNetBar.ElementStyle
        Public Property StyleSelected As DevComponents.DotNetBar.ElementStyle
        Public Property ExpandVisibility As eNodeExpandVisibility
        Public Property DragDropEnabled As Boolean = True

        Public Property DataKeyString As String
            Get
                Return If(DataKey Is Nothing, "", DataKey.ToString())
            End Get
            Set(value As String)
                DataKey = value
            End Set
        End Property

        Public Property Tooltip As String
            Get
                Return _view.ToolTipText
            End Get
            Set(value As String)
                _view.ToolTipText = value
            End Set
        End Property

        Public Property Checked As Boolean
            Get
                Return _view.Checked
            End Get
            Set(value As Boolean)
                _view.Checked = value
            End Set
        End Property

        Public Property CheckBoxVisible As Boolean
            Get
                Return _checkBoxVisible
            End Get
            Set(value As Boolean)
                _checkBoxVisible = value
                If TreeControl IsNot Nothing Then TreeControl.UpdateCheckBoxes(Me)
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                If _visible = value Then Return
                _visible = value
                Dim owner = OwnerCollection
                If owner IsNot Nothing Then owner.SyncView()
            End Set
        End Property

        Public Property Expanded As Boolean
            Get
                Return _view.IsExpanded
            End Get
            Set(value As Boolean)
                If value Then _view.Expand() Else _view.Collapse()
            End Set
        End Property

        Public ReadOnly Property Parent As Node
            Get
                Return If(OwnerCollection Is Nothing, Nothing, OwnerCollection.ParentNode)
            End Get
        End Property

        Friend Property OwnerCollection As NodeCollection

        Public ReadOnly Property TreeControl As AdvTree
            Get
                Dim c = OwnerCollection
                While c IsNot Nothing
                    If c.Tree IsNot Nothing Then Return c.Tree
                    If c.ParentNode Is Nothing Then Return Nothing
                    c = c.ParentNode.OwnerCollection
                End While
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property Index As Integer
            Get
                Return If(OwnerCollection Is Nothing, -1, OwnerCollection.IndexOf(Me))
            End Get
        End Property

        Public ReadOnly Property Level As Integer
            Get
                Return If(Parent Is Nothing, 0, Parent.Level + 1)
            End Get
        End Property

        Public ReadOnly Property IsSelected As Boolean
            Get
                Return TreeControl IsNot Nothing AndAlso TreeControl.SelectedNode Is Me
            End Get
        End Property

        Public ReadOnly Property HasChildNodes As Boolean
            Get
                Return _nodes.Count > 0
            End Get
        End Property

        Public ReadOnly Property NextNode As Node
            Get
                Dim i = Index
                If i < 0 OrElse i + 1 >= OwnerCollection.Count Then Return Nothing
                Return OwnerCollection(i + 1)
            End Get
        End Property

        Public ReadOnly Property PrevNode As Node
            Get
                Dim i = Index
                If i <= 0 Then Return Nothing
                Return OwnerCollection(i - 1)
            End Get
        End Property

        Public ReadOnly Property FullPath As String
            Get
                Dim sep = If(TreeControl IsNot Nothing, TreeControl.PathSeparator, "\")
                Return If(Parent Is Nothing, Text, Parent.FullPath & sep & Text)
            End Get
        End Property

        ''' <summary>Where the node is shown, in tree coordinates.</summary>
        Public ReadOnly Property Bounds As Rectangle
            Get
                Return _view.Bounds
            End Get
        End Property

        Public Sub Expand()
            _view.Expand()
        End Sub

        Public Sub Expand(action As eTreeAction)
            _view.Expand()
        End Sub


        Public Sub Collapse()
            _view.Collapse()
        End Sub

        Public Sub Collapse(action As eTreeAction)
            _view.Collapse()
        End Sub

        Public Sub CollapseAll()
            _view.Collapse(False)
        End Sub


        Public Sub EnsureVisible()
            _view.EnsureVisible()
        End Sub

        Public Sub [Select]()
            Dim t = TreeControl
            If t IsNot Nothing Then t.SelectedNode = Me
        End Sub

        Public Sub Remove()
            If OwnerCollection IsNot Nothing Then OwnerCollection.Remove(Me)
        End Sub

        Public Sub BeginEdit()
            _view.BeginEdit()
        End Sub

        ''' <summary>Shows the text of the cells in the TreeNode.</summary>
        Friend Sub UpdateText()
            If _cells.Count <= 1 Then
                _view.Text = _cells(0).Text
            Else
                _view.Text = String.Join("   ", _cells.Cast(Of Cell)().Where(Function(c) c.Visible).Select(Function(c) c.Text))
            End If
        End Sub

        Friend Sub UpdateImage()
            Dim t = TreeControl
            If t Is Nothing OrElse Image Is Nothing Then Return
            If t.ImageList Is Nothing Then t.ImageList = New ImageList With {.ColorDepth = ColorDepth.Depth32Bit}
            Dim key = "img" & Image.GetHashCode().ToString()
            If Not t.ImageList.Images.ContainsKey(key) Then t.ImageList.Images.Add(key, Image)
            _view.ImageKey = key
            _view.SelectedImageKey = key
        End Sub

        Friend Sub Attached()
            UpdateImage()
            If _checkBoxVisible AndAlso TreeControl IsNot Nothing Then TreeControl.UpdateCheckBoxes(Me)
            For Each n As Node In _nodes
                n.Attached()
            Next
        End Sub


        Public Function Copy() As Node
            Dim c As New Node(Text)
            c.Name = Name : c.Tag = Tag : c.Image = Image : c.DataKey = DataKey
            For i = 1 To _cells.Count - 1
                c.Cells.Add(New Cell(_cells(i).Text))
            Next
            Return c
        End Function

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>The nodes of a tree or of a node; changes are mirrored into the TreeView.</summary>
    Public Class NodeCollection
        Inherits System.Collections.ObjectModel.Collection(Of Node)

        Friend ReadOnly Tree As AdvTree
        Friend ReadOnly ParentNode As Node

        Friend Sub New(tree As AdvTree, parent As Node)
            Me.Tree = tree
            ParentNode = parent
        End Sub

        Private ReadOnly Property ViewNodes As TreeNodeCollection
            Get
                If Tree IsNot Nothing Then Return DirectCast(Tree, TreeView).Nodes
                Return ParentNode.View.Nodes
            End Get
        End Property

        Public Sub AddRange(nodes As Node())
            For Each n In nodes
                Add(n)
            Next
        End Sub

        Public Overloads Sub Add(node As Node, action As eTreeAction)
            Add(node)
        End Sub

        Public Overloads Sub Remove(node As Node, action As eTreeAction)
            Remove(node)
        End Sub

        Default Public Overloads ReadOnly Property Item(name As String) As Node
            Get
                Return Me.FirstOrDefault(Function(n) n.Name = name)
            End Get
        End Property

        Public Function Find(name As String, searchAllChildren As Boolean) As Node()
            Dim r As New List(Of Node)
            For Each n In Me
                If n.Name = name Then r.Add(n)
                If searchAllChildren Then r.AddRange(n.Nodes.Find(name, True))
            Next
            Return r.ToArray()
        End Function

        Public Sub Sort()
            Dim l = Me.OrderBy(Function(n) n.Text, StringComparer.CurrentCulture).ToList()
            Items.Clear()
            For Each n In l
                Items.Add(n)
            Next
            SyncView()
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As Node)
            If item.OwnerCollection IsNot Nothing Then item.OwnerCollection.Remove(item)
            MyBase.InsertItem(index, item)
            item.OwnerCollection = Me
            SyncView()
            item.Attached()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Dim item = Me(index)
            MyBase.RemoveItem(index)
            item.OwnerCollection = Nothing
            item.View.Remove()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As Node)
            RemoveItem(index)
            InsertItem(index, item)
        End Sub

        Protected Overrides Sub ClearItems()
            For Each n In Me
                n.OwnerCollection = Nothing
            Next
            MyBase.ClearItems()
            ViewNodes.Clear()
        End Sub

        ''' <summary>Puts the TreeNodes of the visible nodes into the view, in order.</summary>
        Friend Sub SyncView()
            Dim vn = ViewNodes
            Dim pos = 0
            For Each n In Me
                If Not n.Visible Then
                    If n.View.TreeView IsNot Nothing OrElse n.View.Parent IsNot Nothing Then n.View.Remove()
                    Continue For
                End If
                If pos < vn.Count AndAlso vn(pos) Is n.View Then
                    pos += 1
                    Continue For
                End If
                If n.View.TreeView IsNot Nothing OrElse n.View.Parent IsNot Nothing Then n.View.Remove()
                vn.Insert(pos, n.View)
                pos += 1
            Next
            While vn.Count > pos
                vn.RemoveAt(vn.Count - 1)
            End While
        End Sub
    End Class

    ''' <summary>One cell of a node.</summary>
    Public Class Cell
        Private _text As String = ""

        Public Sub New()
        End Sub

        Public Sub New(text As String)
            _text = If(text, "")
        End Sub

        Public Sub New(text As String, style As DevComponents.DotNetBar.ElementStyle)
            Me.New(text)
        End Sub

        Friend Property Owner As Node

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = If(value, "")
                If Owner IsNot Nothing Then Owner.UpdateText()
            End Set
        End Property

        Public Property Name As String = ""
        Public Property Tag As Object
        Public Property Tooltip As String = ""
        Public Property Editable As Boolean = True
        Public Property Visible As Boolean = True
        Public Property StyleSelected As DevComponents.DotNetBar.ElementStyle
        Public Property StyleMouseOver As DevComponents.DotNetBar.ElementStyle
        Public ReadOnly Property Images As New CellImages

        Public ReadOnly Property Parent As Node
            Get
                Return Owner
            End Get
        End Property

        Public Property Checked As Boolean
            Get
                Return Owner IsNot Nothing AndAlso Owner.Checked
            End Get
            Set(value As Boolean)
                If Owner IsNot Nothing Then Owner.Checked = value
            End Set
        End Property
    End Class

    ''' <summary>The images of a cell.</summary>
    Public Class CellImages
        Public Property Image As Image
        Public Property ImageIndex As Integer = -1
    End Class

    ''' <summary>The cells of a node.</summary>
    Public Class CellCollection
        Inherits System.Collections.ObjectModel.Collection(Of Cell)

        Private ReadOnly _owner As Node

        Friend Sub New(owner As Node)
            _owner = owner
        End Sub

        Public Sub AddRange(cells As Cell())
            For Each c In cells
                Add(c)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As Cell)
            MyBase.InsertItem(index, item)
            item.Owner = _owner
            _owner.UpdateText()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            _owner.UpdateText()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As Cell)
            MyBase.SetItem(index, item)
            item.Owner = _owner
            _owner.UpdateText()
        End Sub
    End Class

    ''' <summary>Width of a column.</summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class ColumnWidth
        Public Property Absolute As Integer
        Public Property Relative As Integer
        Public Property AutoSize As Boolean
    End Class

    ''' <summary>A column of the tree.</summary>
    Public Class ColumnHeader
        Inherits Component

        Public Sub New()
        End Sub

        Public Sub New(text As String)
            Me.Text = text
        End Sub

        Public Property Text As String = ""
        Public Property Name As String = ""
        Public Property ColumnName As String = ""
        Public Property DataFieldName As String = ""
        Public Property MinimumWidth As Integer
        Public Property StretchToFill As Boolean
        Public Property Visible As Boolean = True
        Public Property Tag As Object
        Public ReadOnly Property Width As New ColumnWidth
    End Class

    ''' <summary>The columns of a tree.</summary>
    Public Class ColumnHeaderCollection
        Inherits System.Collections.ObjectModel.Collection(Of ColumnHeader)

        Public Sub AddRange(columns As ColumnHeader())
            For Each c In columns
                Add(c)
            Next
        End Sub
    End Class

    ''' <summary>Named styles of a tree.</summary>
    Public Class ElementStyleCollection
        Inherits System.Collections.ObjectModel.Collection(Of DevComponents.DotNetBar.ElementStyle)

        Public Sub AddRange(styles As DevComponents.DotNetBar.ElementStyle())
            For Each s In styles
                Add(s)
            Next
        End Sub
    End Class

    ''' <summary>The lines between nodes (kept as set).</summary>
    Public Class NodeConnector
        Inherits Component
        Public Property LineColor As Color = SystemColors.ControlText
        Public Property LineWidth As Integer = 1
    End Class

    Public Delegate Sub AdvTreeNodeEventHandler(sender As Object, e As AdvTreeNodeEventArgs)
    Public Delegate Sub AdvTreeNodeCancelEventHandler(sender As Object, e As AdvTreeNodeCancelEventArgs)
    Public Delegate Sub AdvTreeCellEventHandler(sender As Object, e As AdvTreeCellEventArgs)
    Public Delegate Sub AdvTreeCellBeforeCheckEventHandler(sender As Object, e As AdvTreeCellBeforeCheckEventArgs)
    Public Delegate Sub TreeNodeMouseEventHandler(sender As Object, e As TreeNodeMouseEventArgs)

    ''' <summary>Event data naming a node and what acted on it.</summary>
    Public Class AdvTreeNodeEventArgs
        Inherits EventArgs
        Public Sub New(action As eTreeAction, node As Node)
            Me.Action = action
            Me.Node = node
        End Sub
        Public ReadOnly Property Action As eTreeAction
        Public ReadOnly Property Node As Node
    End Class

    ''' <summary>Event data that may cancel an action on a node.</summary>
    Public Class AdvTreeNodeCancelEventArgs
        Inherits AdvTreeNodeEventArgs
        Public Sub New(action As eTreeAction, node As Node)
            MyBase.New(action, node)
        End Sub
        Public Property Cancel As Boolean
    End Class

    ''' <summary>Event data naming a cell.</summary>
    Public Class AdvTreeCellEventArgs
        Inherits EventArgs
        Public Sub New(action As eTreeAction, cell As Cell)
            Me.Action = action
            Me.Cell = cell
        End Sub
        Public ReadOnly Property Action As eTreeAction
        Public ReadOnly Property Cell As Cell
    End Class

    ''' <summary>Event data sent before a cell's check changes.</summary>
    Public Class AdvTreeCellBeforeCheckEventArgs
        Inherits AdvTreeCellEventArgs
        Public Sub New(cell As Cell, action As eTreeAction)
            MyBase.New(action, cell)
        End Sub
        Public Property Cancel As Boolean
    End Class

    ''' <summary>Mouse event data naming the node under the mouse.</summary>
    Public Class TreeNodeMouseEventArgs
        Inherits MouseEventArgs
        Public Sub New(node As Node, button As MouseButtons, clicks As Integer, delta As Integer, x As Integer, y As Integer)
            MyBase.New(button, clicks, x, y, delta)
            Me.Node = node
        End Sub
        Public ReadOnly Property Node As Node
    End Class


End Namespace
