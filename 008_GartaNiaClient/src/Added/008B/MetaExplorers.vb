' The explorers of the form designer window (the forms of a form folder, the fields of a field
' folder) and their rows, written from their callers in this part; loaded through the provider.
Namespace UserInterface.MetaForm

    ''' <summary>
    ''' A form row of the form explorer.
    ''' </summary>
    Public Class MetaFormItem
        Public Sub New(form As Fundamentals.Model.MetaForms.Form)
            Me.Form = form
        End Sub

        Public ReadOnly Property Form As Fundamentals.Model.MetaForms.Form

        Public ReadOnly Property Id As Integer
            Get
                Return Form.FormId
            End Get
        End Property

        Public ReadOnly Property ItemName As String
            Get
                Return Form.Name
            End Get
        End Property

        Public ReadOnly Property ParentId As Integer
            Get
                Return Form.ParentId
            End Get
        End Property

        Public ReadOnly Property Type As Fundamentals.Enums.Designer.FormType
            Get
                Return Form.Type
            End Get
        End Property

        Public ReadOnly Property FormKind As Fundamentals.Enums.Designer.FormKind
            Get
                Return Form.FormKind
            End Get
        End Property

        Public ReadOnly Property FormUsage As Fundamentals.Enums.Designer.FormUsage
            Get
                Return Form.FormUsage
            End Get
        End Property

        Public ReadOnly Property IsDefaultForVirtualContact As Boolean
            Get
                Return Form.IsDefaultForVirtualContact
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Lists the forms of the selected form folder.
    ''' </summary>
    Public Class MetaFormExplorer
        Inherits BaseClasses.ItemGridExplorer(Of MetaFormItem)

        Public Event GridSelectionChanged(item As MetaFormItem, node As DevComponents.AdvTree.Node)
        Public Event GridDoubleClick(item As MetaFormItem, node As DevComponents.AdvTree.Node)

        Private ReadOnly _Tree As UI.GartaniaTreeView.GartaniaTreeView

        Public Sub New(node As Fundamentals.Model.Nodes.NodeBase, treeNode As DevComponents.AdvTree.Node, tree As UI.GartaniaTreeView.GartaniaTreeView)
            _Tree = tree
            Me.Node = node
            MetaFormTreeNode = treeNode
            AddColumn("ItemName", "@General_Name", True)
            AddColumn("Type", "@General_Type")
            RefreshGrid()
        End Sub

        Public Property Node As Fundamentals.Model.Nodes.NodeBase
        Public Property MetaFormTreeNode As DevComponents.AdvTree.Node

        Public ReadOnly Property MetaFormTreeExplorerDataGridView As DevComponents.DotNetBar.Controls.DataGridViewX
            Get
                Return MainGrid
            End Get
        End Property

        ''' <summary>Lists the forms under Node again.</summary>
        Public Sub RefreshGrid()
            If Node Is Nothing OrElse Common.MyApplication.Provider Is Nothing Then
                SetItems(Nothing)
                Return
            End If
            SetItems(Fundamentals.Model.MetaForms.Form.LoadByParentId(Common.MyApplication.Provider, Node.Id).Select(Function(f) New MetaFormItem(f)))
        End Sub

        ''' <summary>Selects the row of the form.</summary>
        Public Sub SelectGridItem(formId As Integer)
            SelectWhere(Function(f) f.Id = formId)
        End Sub

        Protected Overrides Sub OnGridSelectionChanged()
            RaiseEvent GridSelectionChanged(SelectedItem, MetaFormTreeNode)
        End Sub

        Protected Overrides Sub OnGridDoubleClick()
            RaiseEvent GridDoubleClick(SelectedItem, MetaFormTreeNode)
        End Sub
    End Class

End Namespace

Namespace UserInterface.MetaField

    ''' <summary>
    ''' A field row of the field explorer.
    ''' </summary>
    Public Class MetaFieldItem
        Public Sub New(node As Fundamentals.Model.Nodes.NodeBase)
            Me.Node = node
        End Sub

        Public ReadOnly Property Node As Fundamentals.Model.Nodes.NodeBase

        Public ReadOnly Property Id As Integer
            Get
                Return Node.Id
            End Get
        End Property

        Public ReadOnly Property ItemName As String
            Get
                Return Node.Name
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Lists the fields of the selected field folder.
    ''' </summary>
    Public Class MetaFieldExplorer
        Inherits BaseClasses.ItemGridExplorer(Of MetaFieldItem)

        Public Event GridSelectionChanged(item As MetaFieldItem, node As DevComponents.AdvTree.Node)
        Public Event GridDoubleClick(item As MetaFieldItem, node As DevComponents.AdvTree.Node)

        Private ReadOnly _Tree As UI.GartaniaTreeView.GartaniaTreeView
        Private _Node As Fundamentals.Model.Nodes.NodeBase

        Public Sub New(node As Fundamentals.Model.Nodes.NodeBase, treeNode As DevComponents.AdvTree.Node, tree As UI.GartaniaTreeView.GartaniaTreeView)
            _Tree = tree
            MetaFieldTreeNode = treeNode
            AddColumn("ItemName", "@General_Name", True)
            Me.Node = node
        End Sub

        Public Property MetaFieldTreeNode As DevComponents.AdvTree.Node

        ''' <summary>The field folder whose fields are listed; setting lists them.</summary>
        Public Property Node As Fundamentals.Model.Nodes.NodeBase
            Get
                Return _Node
            End Get
            Set(value As Fundamentals.Model.Nodes.NodeBase)
                _Node = value
                RefreshGrid()
            End Set
        End Property

        Public ReadOnly Property MetaFieldTreeExplorerDataGridView As DevComponents.DotNetBar.Controls.DataGridViewX
            Get
                Return MainGrid
            End Get
        End Property

        Public Sub RefreshGrid()
            If _Node Is Nothing OrElse Common.MyApplication.Provider Is Nothing Then
                SetItems(Nothing)
                Return
            End If
            SetItems(Fundamentals.Model.Nodes.DesignerFieldNode.LoadTreeLevel(Common.MyApplication.Provider, _Node.Id, _Node.NodeType).Select(Function(n) New MetaFieldItem(n)))
        End Sub

        Protected Overrides Sub OnGridSelectionChanged()
            RaiseEvent GridSelectionChanged(SelectedItem, MetaFieldTreeNode)
        End Sub

        Protected Overrides Sub OnGridDoubleClick()
            RaiseEvent GridDoubleClick(SelectedItem, MetaFieldTreeNode)
        End Sub
    End Class

End Namespace
