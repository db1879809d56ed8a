''' <summary>
''' Dialog that lets the user pick a node from a project tree. On load it labels its controls,
''' creates and docks the tree when needed, and drops first-level nodes whose virtual type is not
''' started or completed. OK is enabled only while an employee or project node is selected. On OK
''' the node's tag is stored in SelectedNode for the caller to read after the dialog returns OK.
''' </summary>
Public Class LocateProject
    Dim _SelectedNode As GartaNia.Fundamentals.Model.Nodes.NodeBase
    Public Property SelectedNode() As GartaNia.Fundamentals.Model.Nodes.NodeBase
        Get
            Return _SelectedNode
        End Get
        Set(ByVal Value As GartaNia.Fundamentals.Model.Nodes.NodeBase)
            _SelectedNode = Value
        End Set
    End Property
    Private Sub LocateContact_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ProjectsLabel.Text = GartaNia.Client.Label.GetLabel("@File_Files")
        OK_Button.Text = GartaNia.Client.Label.GetLabel("@General_Ok")
        Cancel_Button.Text = GartaNia.Client.Label.GetLabel("@General_Cancel")
        Me.Text = GartaNia.Client.Label.GetLabel("@OutlookWizard_SelectFile")
        ' The tree is built here only when no control was assigned. Assigning the WithEvents field
        ' also hooks the AfterNodeSelect handler below to the new control.
        If ProjectTreeView Is Nothing Then
            ProjectTreeView = New GartaNia.Client.UI.GartaniaTreeView.OU
            Me.Panel1.Controls.Add(ProjectTreeView)
            ProjectTreeView.Dock = DockStyle.Fill
            If ProjectTreeView.Nodes.Count > 0 Then
                ProjectTreeView.Nodes(0).Expand()
            End If
        End If
        OK_Button.Enabled = False
        ' Walks the children of the first root node from last to first, so Remove does not shift
        ' nodes not yet visited. With no root node, or a root with no children, the start is -1
        ' and the loop does not run.
        For i As Integer = If(ProjectTreeView.Nodes.Count > 0, ProjectTreeView.Nodes(0).Nodes.Count, 0) - 1 To 0 Step -1
            Dim node As DevComponents.AdvTree.Node
            node = ProjectTreeView.Nodes(0).Nodes.Item(i)
            If TypeOf node.Tag Is GartaNia.Fundamentals.Model.Nodes.VirtualNode Then
                If DirectCast(node.Tag, GartaNia.Fundamentals.Model.Nodes.VirtualNode).VirtualNodeType = Fundamentals.Enums.VirtualNodeType.NOT_STARTED OrElse DirectCast(node.Tag, GartaNia.Fundamentals.Model.Nodes.VirtualNode).VirtualNodeType = Fundamentals.Enums.VirtualNodeType.COMPLETED Then
                    node.Remove()
                End If
            End If
        Next

    End Sub

    Private Sub ProjectTreeView_AfterSelect(ByVal sender As Object, ByVal e As DevComponents.AdvTree.AdvTreeNodeEventArgs) Handles ProjectTreeView.AfterNodeSelect
        If e.Node IsNot Nothing Then
            Dim node As GartaNia.Fundamentals.Model.Nodes.NodeBase
            ' Every node's Tag must be a NodeBase; a Tag of any other type makes DirectCast throw.
            node = DirectCast(e.Node.Tag, GartaNia.Fundamentals.Model.Nodes.NodeBase)
            If node.NodeType = Fundamentals.Enums.NodeType.Employee Or node.NodeType = Fundamentals.Enums.NodeType.Project Then
                OK_Button.Enabled = True
            Else
                OK_Button.Enabled = False
            End If
        End If
    End Sub
    Private Sub ProjectTreeView_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If ProjectTreeView.SelectedNode IsNot Nothing Then
            ' With no selection, SelectedNode keeps its earlier value, yet the dialog still closes
            ' with OK.
            _SelectedNode = ProjectTreeView.SelectedNode.Tag

        End If
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
