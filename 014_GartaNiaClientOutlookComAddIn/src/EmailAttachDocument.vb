' The dialog in which the user picks GartaNia documents to attach to an Outlook e-mail or
' appointment and how to attach them (the documents, as PDF, as GartaNia links or as web
' addresses), which the first commit lacks. The Engine opens it and reads SelectedNodes and
' AttachmentType once the user pressed OK.

Public Class EmailAttachDocument
    Inherits System.Windows.Forms.Form

    Private ReadOnly _Tree As New System.Windows.Forms.TreeView()
    Private ReadOnly _TypeComboBox As New System.Windows.Forms.ComboBox()
    Private ReadOnly _OkButton As New System.Windows.Forms.Button()
    Private ReadOnly _CancelButton As New System.Windows.Forms.Button()
    Private ReadOnly _SelectedNodes As New List(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)

    ''' <summary>The ways a document can be attached, in the order the list offers them.</summary>
    Private Shared ReadOnly OfferedTypes As GartaNia.Fundamentals.Enums.AttachmentType() = {GartaNia.Fundamentals.Enums.AttachmentType.Document, GartaNia.Fundamentals.Enums.AttachmentType.DocumentAsPdf, GartaNia.Fundamentals.Enums.AttachmentType.DnoLink, GartaNia.Fundamentals.Enums.AttachmentType.Url}

    Public Sub New()
        Text = Label.GetLabel("@General_GartaNia")
        StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Size = New System.Drawing.Size(420, 480)
        MinimizeBox = False
        MaximizeBox = False
        ShowInTaskbar = False

        _Tree.Dock = System.Windows.Forms.DockStyle.Fill
        _Tree.CheckBoxes = True
        Dim bottom As New System.Windows.Forms.FlowLayoutPanel() With {.Dock = System.Windows.Forms.DockStyle.Bottom, .Height = 36, .FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft}
        _OkButton.Text = "OK"
        _OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
        _CancelButton.Text = Label.GetLabel("@General_Cancel")
        _CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        _TypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        _TypeComboBox.Width = 180
        For Each attachmentType As GartaNia.Fundamentals.Enums.AttachmentType In OfferedTypes
            _TypeComboBox.Items.Add(attachmentType)
        Next
        _TypeComboBox.SelectedIndex = 0
        bottom.Controls.AddRange(New System.Windows.Forms.Control() {_CancelButton, _OkButton, _TypeComboBox})
        Controls.Add(_Tree)
        Controls.Add(bottom)
        AcceptButton = _OkButton
        CancelButton = _CancelButton
        AddHandler _Tree.BeforeExpand, AddressOf Tree_BeforeExpand
        AddHandler _OkButton.Click, Sub() CollectSelectedNodes()
    End Sub

    ''' <summary>How the selected documents are attached.</summary>
    Public Property AttachmentType As GartaNia.Fundamentals.Enums.AttachmentType
        Get
            If _TypeComboBox.SelectedItem Is Nothing Then Return GartaNia.Fundamentals.Enums.AttachmentType.Document
            Return CType(_TypeComboBox.SelectedItem, GartaNia.Fundamentals.Enums.AttachmentType)
        End Get
        Set(ByVal value As GartaNia.Fundamentals.Enums.AttachmentType)
            Dim index As Integer = _TypeComboBox.Items.IndexOf(value)
            If index >= 0 Then _TypeComboBox.SelectedIndex = index
        End Set
    End Property

    ''' <summary>The nodes (documents and other objects) the user checked, once OK was pressed.</summary>
    Public ReadOnly Property SelectedNodes As List(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
        Get
            Return _SelectedNodes
        End Get
    End Property

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        AddNodes(_Tree.Nodes, LoadLevel(0, GartaNia.Fundamentals.Enums.NodeType.Root))
    End Sub

    Private Shared Function LoadLevel(ByVal parentId As Integer, ByVal parentType As GartaNia.Fundamentals.Enums.NodeType) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
        Dim provider As GartaNia.Fundamentals.Model.Provider = GartaNia.Fundamentals.Model.Settings.SharedProvider
        If provider Is Nothing Then Return New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
        Return GartaNia.Fundamentals.Model.Nodes.NodeBase.LoadTreeLevel(provider, parentId, parentType, parentType, showDocuments:=True)
    End Function

    Private Shared Sub AddNodes(ByVal target As System.Windows.Forms.TreeNodeCollection, ByVal nodes As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase))
        If nodes Is Nothing Then Return
        For Each node As GartaNia.Fundamentals.Model.Nodes.NodeBase In nodes
            Dim treeNode As New System.Windows.Forms.TreeNode(node.Name) With {.Tag = node}
            If node.NodeType <> GartaNia.Fundamentals.Enums.NodeType.Document Then
                ' A placeholder child, so that the folder can be expanded and loads its level then.
                treeNode.Nodes.Add(New System.Windows.Forms.TreeNode())
            End If
            target.Add(treeNode)
        Next
    End Sub

    Private Sub Tree_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
        Dim node As GartaNia.Fundamentals.Model.Nodes.NodeBase = TryCast(e.Node.Tag, GartaNia.Fundamentals.Model.Nodes.NodeBase)
        If node Is Nothing OrElse Not (e.Node.Nodes.Count = 1 AndAlso e.Node.Nodes(0).Tag Is Nothing) Then Return
        e.Node.Nodes.Clear()
        AddNodes(e.Node.Nodes, LoadLevel(node.Id, node.NodeType))
    End Sub

    Private Sub CollectSelectedNodes()
        _SelectedNodes.Clear()
        CollectChecked(_Tree.Nodes)
    End Sub

    Private Sub CollectChecked(ByVal nodes As System.Windows.Forms.TreeNodeCollection)
        For Each treeNode As System.Windows.Forms.TreeNode In nodes
            Dim node As GartaNia.Fundamentals.Model.Nodes.NodeBase = TryCast(treeNode.Tag, GartaNia.Fundamentals.Model.Nodes.NodeBase)
            If treeNode.Checked AndAlso node IsNot Nothing Then _SelectedNodes.Add(node)
            CollectChecked(treeNode.Nodes)
        Next
    End Sub

End Class
