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
    ''' An explorer that lists the items under a node of a tree (the forms explorer's trees): setting
    ''' Node lists its items (LoadItems), RefreshGrid lists them again.
    ''' </summary>
    Public MustInherit Class NodeItemsExplorer(Of T As Class)
        Inherits BaseClasses.ItemGridExplorer(Of T)

        Private _Node As Fundamentals.Model.Nodes.NodeBase

        Public Property Node As Fundamentals.Model.Nodes.NodeBase
            Get
                Return _Node
            End Get
            Set(value As Fundamentals.Model.Nodes.NodeBase)
                _Node = value
                RefreshGrid()
            End Set
        End Property

        ''' <summary>The items under node.</summary>
        Protected MustOverride Function LoadItems(provider As Fundamentals.Model.Provider, node As Fundamentals.Model.Nodes.NodeBase) As IEnumerable(Of T)

        ''' <summary>Lists the items under Node again.</summary>
        Public Sub RefreshGrid()
            If _Node Is Nothing OrElse Common.MyApplication.Provider Is Nothing Then
                SetItems(Nothing)
                Return
            End If
            SetItems(LoadItems(Common.MyApplication.Provider, _Node))
        End Sub
    End Class

    ''' <summary>
    ''' Lists the forms of the selected form folder (as the forms explorer sets it when another folder is selected).
    ''' </summary>
    Public Class MetaFormExplorer
        Inherits NodeItemsExplorer(Of MetaFormItem)

        Public Event GridSelectionChanged(item As MetaFormItem, node As DevComponents.AdvTree.Node)
        Public Event GridDoubleClick(item As MetaFormItem, node As DevComponents.AdvTree.Node)

        Private ReadOnly _Tree As UI.GartaniaTreeView.GartaniaTreeView

        Public Sub New(node As Fundamentals.Model.Nodes.NodeBase, treeNode As DevComponents.AdvTree.Node, tree As UI.GartaniaTreeView.GartaniaTreeView)
            _Tree = tree
            MetaFormTreeNode = treeNode
            AddColumn("ItemName", "@General_Name", True)
            AddColumn("Type", "@General_Type")
            Me.Node = node
        End Sub

        Public Property MetaFormTreeNode As DevComponents.AdvTree.Node

        Public ReadOnly Property MetaFormTreeExplorerDataGridView As DevComponents.DotNetBar.Controls.DataGridViewX
            Get
                Return MainGrid
            End Get
        End Property

        Protected Overrides Function LoadItems(provider As Fundamentals.Model.Provider, node As Fundamentals.Model.Nodes.NodeBase) As IEnumerable(Of MetaFormItem)
            Return Fundamentals.Model.MetaForms.Form.LoadByParentId(provider, node.Id).Select(Function(f) New MetaFormItem(f))
        End Function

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
        Inherits MetaForm.NodeItemsExplorer(Of MetaFieldItem)

        Public Event GridSelectionChanged(item As MetaFieldItem, node As DevComponents.AdvTree.Node)
        Public Event GridDoubleClick(item As MetaFieldItem, node As DevComponents.AdvTree.Node)

        Private ReadOnly _Tree As UI.GartaniaTreeView.GartaniaTreeView

        Public Sub New(node As Fundamentals.Model.Nodes.NodeBase, treeNode As DevComponents.AdvTree.Node, tree As UI.GartaniaTreeView.GartaniaTreeView)
            _Tree = tree
            MetaFieldTreeNode = treeNode
            AddColumn("ItemName", "@General_Name", True)
            Me.Node = node
        End Sub

        Public Property MetaFieldTreeNode As DevComponents.AdvTree.Node

        Public ReadOnly Property MetaFieldTreeExplorerDataGridView As DevComponents.DotNetBar.Controls.DataGridViewX
            Get
                Return MainGrid
            End Get
        End Property

        Protected Overrides Function LoadItems(provider As Fundamentals.Model.Provider, node As Fundamentals.Model.Nodes.NodeBase) As IEnumerable(Of MetaFieldItem)
            Return Fundamentals.Model.Nodes.DesignerFieldNode.LoadTreeLevel(provider, node.Id, node.NodeType).Select(Function(n) New MetaFieldItem(n))
        End Function

        Protected Overrides Sub OnGridSelectionChanged()
            RaiseEvent GridSelectionChanged(SelectedItem, MetaFieldTreeNode)
        End Sub

        Protected Overrides Sub OnGridDoubleClick()
            RaiseEvent GridDoubleClick(SelectedItem, MetaFieldTreeNode)
        End Sub
    End Class

End Namespace
