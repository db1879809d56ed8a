' Handles the ribbon tool buttons of the meta-forms explorer, plus tree, grid and list events used
' to design forms and fields. Most button handlers choose their target the same way. If the
' explorer grid has focus, they use the form's current MetaFormItem; otherwise they use the tag of
' the selected FormDesignerTree node. They then fill a DesignerAction with tree, explorer, opener
' type, id, type, name and parent, and run it through a new Action under a Job that names the
' operation. Field creation instead runs a Runtime with Job.NewField and then refreshes the field
' tree. The double-click handlers move the designer tree selection to match a clicked grid row or
' list item, decoding type numbers from node data keys.
#Region "imports "

Imports System.Messaging
Imports System.Windows.Forms.ListView
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports GartaNia.Client.UserInterface.MetaForm
Imports GartaNia.Client.ActionModel
Imports GartaNia.Client.Common
Imports GartaNia.Client.Controllers.BaseClasses
Imports GartaNia.Client.ErrorHandler
Imports GartaNia.Client.MetaFormService
Imports GartaNia.Client.Menu.ContextMenu
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.Watchers
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.FileFolder
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Structures
Imports GartaNia.Functions

#End Region

Namespace UserInterface.Forms
Partial Public Class MetaFormsExplorerForm
    Inherits GartaNiaOffice2007RibbonForm
    Implements IHotKeysDefinable

#Region "Buttons click event"

#Region "Block toolbuttons"

    ''' <summary>
    ''' Starts a new design of the Task form type; all the creation work is delegated to NewDesign.
    ''' </summary>
    Private Sub NewTaskDesignButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles NewTaskDesignButtonItem.Click
        NewDesign(FormType.Task)
    End Sub

    ''' <summary>
    ''' Opens designer attributes for the current form or node under Job.DesignerAttributes. The
    ''' grid row wins only when the grid itself has focus, so clicking the ribbon while the tree is
    ''' active acts on the tree selection instead.
    ''' </summary>
    Private Sub PropertiesButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _
        PropertiesButtonItem.Click

        Dim _action As ActionBase = Nothing
        Dim _job As Job = Job.DesignerAttributes

        ' The grid branch needs both MetaFormItem and MetaFormExplorer, because the action copies
        ' the item's id, name and parent and stores the explorer for the executed job.
        If MetaFormItem IsNot Nothing AndAlso MetaFormExplorer IsNot Nothing AndAlso MetaFormExplorer.MetaFormTreeExplorerDataGridView.Focused Then
            _action = New DesignerAction()


            If _action Is Nothing Then
                Dim _nodeType As NodeType = NodeType.Form
                Dim _treeType As TreeType = TreeType.FormDesigner
                Dim _offline As OfflineState = Fundamentals.Enums.OfflineState.Online

                Dim _contextRuntime As New Runtime(_job, MetaFormItem.Id, _nodeType, _treeType, 0, Nothing,
                                                   Nothing, Nothing, 0, Nothing, Nothing, "", False, _offline, 0, 0, False, False)
                _contextRuntime.Execute()

                If TypeOf FormDesignerTree.SelectedNode.Tag Is DesignerFormGroupNode Then
                    RefreshMetaFormGrid(FormDesignerTree.SelectedNode)
                End If
            Else
                ' ExplorerListView as opener type tells the action the request came from the grid
                ' rather than from the tree.
                _action.Tree = FormDesignerTree
                _action.Explorer = MetaFormExplorer
                _action.OpenerType = Action.OpenerType.ExplorerListView

                ' Form identity is taken from the grid item, so Type is fixed to NodeType.Form
                ' whatever node is selected in the tree.
                _action.Id = MetaFormItem.Id
                _action.Type = NodeType.Form
                _action.Name = MetaFormItem.ItemName
                _action.ParentId = MetaFormItem.ParentId
            End If
        ElseIf FormDesignerTree.SelectedNode IsNot Nothing Then
            If TypeOf FormDesignerTree.SelectedNode.Tag Is DesignerModelFormNode Then
                Dim modelFormNode As DesignerModelFormNode = DirectCast(FormDesignerTree.SelectedNode.Tag, DesignerModelFormNode)
                Dim selectedFormType As FormType = modelFormNode.FormType
            End If
            ' Tree branch: the selected node's Tag must be a NodeBase, since its id, node type,
            ' name and parent id are copied into the action.
            _action = New DesignerAction()
            Dim nodeItem As NodeBase = DirectCast(FormDesignerTree.SelectedNode.Tag, NodeBase)

            If _action Is Nothing Then
                SuspendLayout()
                Dim sn As Node = FormDesignerTree.SelectedNode
                Dim selectedNodeType As NodeType = nodeItem.NodeType
                Dim designerTreeType As TreeType = TreeType.FormDesigner
                Dim parentId As Integer = nodeItem.Parent
                Dim _contextRuntime As New Runtime(_job, nodeItem.Id, selectedNodeType, designerTreeType, parentId, Nothing,
                                                   Nothing, Nothing, 0, Nothing, Nothing, "", False, Fundamentals.Enums.OfflineState.Online, 0, 0, False, False)

                _contextRuntime.Execute()
                ResumeLayout()
                FormDesignerTree.SelectedNode = sn
            Else
                ' GartaniaTreeView as opener type marks the request as coming from the designer
                ' tree.
                _action.Tree = FormDesignerTree
                _action.Explorer = MetaFormExplorer
                _action.OpenerType = Action.OpenerType.GartaniaTreeView
                _action.Id = nodeItem.Id
                _action.Type = nodeItem.NodeType
                _action.Name = nodeItem.Name
                _action.ParentId = nodeItem.Parent
            End If
        End If

        ' The Job is set only here, after either branch has built the action, so both paths run
        ' the same DesignerAttributes job.
        If _action IsNot Nothing Then
            _action.Job = _job
            Dim Action As New Action(_action)
            Action.Execute()
        End If
    End Sub

    ''' <summary>
    ''' Deletes the focused form or selected designer node with Job.DeleteDesigner, but first checks
    ''' whether the record is still in use elsewhere.
    ''' </summary>
    Private Sub DeleteButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeleteButtonItem.Click
        Dim _action As ActionBase = Nothing
        Dim _Job As Job = Job.DeleteDesigner
        ' tempId stays 0 when nothing usable is focused or selected, which skips the in-use check
        ' below.
        Dim tempId As Integer = 0

        If MetaFormItem IsNot Nothing AndAlso MetaFormExplorer IsNot Nothing AndAlso MetaFormExplorer.MetaFormTreeExplorerDataGridView.Focused Then
            tempId = MetaFormItem.Id
        ElseIf FormDesignerTree.SelectedNode IsNot Nothing AndAlso FormDesignerTree.SelectedNode.Tag IsNot Nothing AndAlso TypeOf FormDesignerTree.SelectedNode.Tag Is NodeBase Then
            Dim _node As NodeBase = TryCast(FormDesignerTree.SelectedNode.Tag, NodeBase)
            If _node IsNot Nothing Then
                tempId = _node.Id
            End If
        End If

        If tempId > 0 Then
            ' The current user's own dependency entry for the form is removed first, so only other
            ' users' entries can be seen as in use by the check that follows.
            ClearDependence(tempId)
            ' If the form is still in use, the delete button is disabled and the handler returns
            ' without building or running any action.
            If DependencyCache.InUse(My.MyApplication.Provider, NodeType.Form, MyApplication.DependenceList, tempId, "") Then
                DeleteButtonItem.Enabled = False
                Return
            End If
        End If

        ' The action is built with the same focus rule as the properties handler: grid item first,
        ' otherwise the selected tree node.
        If MetaFormItem IsNot Nothing AndAlso MetaFormExplorer IsNot Nothing AndAlso MetaFormExplorer.MetaFormTreeExplorerDataGridView.Focused Then
            _action = New DesignerAction
            _action.Tree = FormDesignerTree
            _action.Explorer = MetaFormExplorer
            _action.OpenerType = Action.OpenerType.ExplorerListView

            _action.Id = MetaFormItem.Id
            _action.Type = NodeType.Form
            _action.Name = MetaFormItem.ItemName
            _action.ParentId = MetaFormItem.ParentId
        ElseIf FormDesignerTree.SelectedNode IsNot Nothing Then
            Dim nodeItem As NodeBase = DirectCast(FormDesignerTree.SelectedNode.Tag, NodeBase)

            _action = New DesignerAction()
            _action.Tree = FormDesignerTree
            _action.Explorer = MetaFormExplorer
            _action.OpenerType = Action.OpenerType.GartaniaTreeView
            _action.Id = nodeItem.Id
            _action.Type = nodeItem.NodeType
            _action.Name = nodeItem.Name
            _action.ParentId = nodeItem.Parent
        End If

        ' No action is run when neither the grid nor the tree supplies a target.
        If _action IsNot Nothing Then
            _action.Job = _Job
            Dim Action As New Action(_action)
            Action.Execute()
        End If
    End Sub

    ''' <summary>
    ''' Removes from the shared MyApplication.DependenceList the entry keyed by NodeType.Form, the
    ''' current user's id and the given form id. An empty or missing list, or a non-positive id,
    ''' leaves the list unchanged.
    ''' </summary>
    Private Sub ClearDependence(ByVal formId As Integer)

        Dim key As New DependenceEntry

        If MyApplication.DependenceList IsNot Nothing AndAlso MyApplication.DependenceList.Count > 0 AndAlso formId > 0 Then

            Dim userId As Integer = MyApplication.Provider.CurrentUser.UserId
            key.Type = NodeType.Form
            key.UserID = userId
            key.RecordId = formId

            ' The ContainsKey check means a missing entry is silently ignored rather than treated
            ' as an error.
            If MyApplication.DependenceList.ContainsKey(key) Then
                MyApplication.DependenceList.Remove(key)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reloads the view for the selected designer node, then refreshes that node's children in the
    ''' tree. Nothing happens when no node is selected.
    ''' </summary>
    Private Sub RefreshButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _
        RefreshButtonItem.Click
        Dim _node As NodeBase

        If FormDesignerTree.SelectedNode IsNot Nothing Then
            ' Group nodes reload the meta-form grid; any other node reloads the level list through
            ' ShowList for the form designer tree.
            If TypeOf FormDesignerTree.SelectedNode.Tag Is DesignerFormGroupNode Then
                RefreshMetaFormGrid(FormDesignerTree.SelectedNode)

            Else
                ShowList(TreeType.FormDesigner, FormDesignerTree.SelectedNode)

            End If

            ' The selection is read again after the grid or list reload, and _node stays Nothing
            ' if the tree then has no selection, which skips the child refresh.
            If FormDesignerTree.SelectedNode IsNot Nothing Then
                _node = DirectCast(FormDesignerTree.SelectedNode.Tag, NodeBase)
            End If

            If _node IsNot Nothing Then
                ' The watcher tag is derived from the node's data key and passed along with the
                ' node id and type, so the watcher can rebuild that node's children in
                ' FormDesignerTree.
                Dim tag As Integer = GartaniaTreeNodeWatcher.GetTagForDataKey(_node)
                GartaniaTreeNodeWatcher.Instance.RefreshChildren(_node.Id, _node.NodeType, FormDesignerTree, True, Nothing, True, 0, Nothing, tag, True)
            End If
        End If
    End Sub


#End Region


    ''' <summary>
    ''' Double-clicking a list item either moves a designer tree selection to the matching node or,
    ''' for a form version, previews that version. An empty selection does nothing.
    ''' </summary>
    Private Sub LevelListView_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) _
        Handles LevelListView.DoubleClick
        If LevelListView.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        If TypeOf LevelListView.SelectedItems(0).Tag Is Node OrElse TypeOf LevelListView.SelectedItems(0).Tag Is FormVersion Then
            If TypeOf LevelListView.SelectedItems(0).Tag Is Node Then
                Dim gartaniaNode As Node
                gartaniaNode = TryCast(LevelListView.SelectedItems(0).Tag, Node)
                ' Only nodes with a non-blank data key can be matched, because the target node is
                ' found by decoding a type number from that key.
                If gartaniaNode IsNot Nothing AndAlso Not String.IsNullOrEmpty(gartaniaNode.DataKeyString.Trim()) Then

                    Dim nodeKey As String = gartaniaNode.DataKeyString.Trim()
                    ' With the form design tab checked, the search runs over the second level of
                    ' FormDesignerTree. There a node matches only if its decoded FormType equals
                    ' the clicked one and its FullPath is the same; the first match is selected
                    ' and expanded.
                    If FormDesignRibbonTabItem.Checked Then
                        Dim designerNodeType As FormType = ExtractFormTypeFromNodeKey(nodeKey)
                        ' -1 is the sentinel the Extract helpers return when a key cannot be
                        ' decoded; such keys end the search without a selection.
                        If designerNodeType <> -1 Then
                            For Each lNode As Node In FormDesignerTree.Nodes
                                For Each cNode As Node In lNode.Nodes
                                    Dim cNodeType As FormType = ExtractFormTypeFromNodeKey(cNode.DataKeyString)
                                    If (cNodeType = -1) Or (cNodeType <> designerNodeType) Then
                                        Continue For
                                    End If

                                    If gartaniaNode.FullPath = cNode.FullPath Then
                                        FormDesignerTree.SelectedNode = cNode
                                        cNode.Expand()
                                        Exit Sub
                                    End If
                                Next
                            Next
                        End If
                    Else
                        ' Otherwise the field designer is searched: only the children of the first
                        ' root of FieldDesignerTree are compared. The first child whose decoded
                        ' BaseFieldType equals the clicked one is selected, with no path
                        ' comparison.
                        Dim designerNodeType As BaseFieldType = ExtractBaseFieldTypeFromNodeKey(nodeKey)

                        If designerNodeType <> -1 Then
                            For Each cNode As Node In FieldDesignerTree.Nodes(0).Nodes
                                Dim cNodeType As BaseFieldType = ExtractBaseFieldTypeFromNodeKey(cNode.DataKeyString)
                                If (cNodeType = -1) Or (cNodeType <> designerNodeType) Then
                                    Continue For
                                End If

                                FieldDesignerTree.SelectedNode = cNode
                                cNode.Expand()
                                Exit Sub
                            Next
                        End If
                    End If
                End If

            ElseIf TypeOf LevelListView.SelectedItems(0).Tag Is FormVersion Then
                ' Form versions reuse the preview button's handler by raising its click, so the
                ' preview logic lives in one place.
                Me.PreviewSelectedVersionButtonItem.RaiseClick()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Decodes a FormType from a node key whose prefix is NodeType.Module. A null, empty or
    ''' undecodable key, or any exception, yields FormType -1.
    ''' </summary>
    Private Function ExtractFormTypeFromNodeKey(ByVal nodeKey As String) As FormType
        Dim noKeyForForm As FormType = CType(-1, FormType)
        If String.IsNullOrEmpty(nodeKey) Then
            Return noKeyForForm
        End If

        Try
            Dim key As Integer = ExtractNumberFromNodeKey(nodeKey, NodeType.Module)
            If key = -1 Then
                Return noKeyForForm
            Else
                Return CType(key, FormType)
            End If
        Catch ex As Exception
            Return noKeyForForm
        End Try
    End Function

    ''' <summary>
    ''' Decodes a BaseFieldType from a node key whose prefix is NodeType.Field. As with form types,
    ''' every failure maps to -1.
    ''' </summary>
    Private Function ExtractBaseFieldTypeFromNodeKey(ByVal nodeKey As String) As BaseFieldType
        Dim noKeyForField As BaseFieldType = CType(-1, BaseFieldType)
        If String.IsNullOrEmpty(nodeKey) Then
            Return noKeyForField
        End If

        Try
            Dim key As Integer = ExtractNumberFromNodeKey(nodeKey, NodeType.Field)
            If key = -1 Then
                Return noKeyForField
            Else
                Return CType(key, BaseFieldType)
            End If
        Catch ex As Exception
            Return noKeyForField
        End Try
    End Function

    ''' <summary>
    ''' Reads the number that sits between the node-type prefix and the next underscore. For
    ''' example, for a keyNodeType whose integer value is 4, the key "4_12_x" strips "4_", leaves
    ''' "12_x", finds the underscore at index 2 and returns 12.
    ''' </summary>
    Private Function ExtractNumberFromNodeKey(ByVal nodeKey As String, ByVal keyNodeType As NodeType) As Integer
        If String.IsNullOrEmpty(nodeKey) Then
            Return -1
        End If

        Try
            Dim typePrefix As String = CInt(keyNodeType).ToString() & "_"
            ' A key for another node type fails this prefix test and returns -1. For example, with
            ' prefix "4_" the key "5_12_x" is rejected.
            If Not nodeKey.StartsWith(typePrefix) Then
                Return -1
            End If

            nodeKey = nodeKey.Substring(typePrefix.Length).Trim()
            If String.IsNullOrEmpty(nodeKey) Then
                Return -1
            End If

            ' The number must be followed by an underscore and be at least one character long.
            ' "4_12" has no second underscore and "4__x" has it at index 0, so both return -1.
            Dim underscoreIndex As Integer = nodeKey.IndexOf("_"c)
            If underscoreIndex < 1 Or underscoreIndex > nodeKey.Length Then
                Return -1
            End If

            nodeKey = nodeKey.Substring(0, underscoreIndex).Trim()
            If String.IsNullOrEmpty(nodeKey) Then
                Return -1
            End If

            Dim key As Integer
            ' Non-numeric text such as "4_ab_x" fails TryParse and returns -1 instead of throwing.
            If String.IsNullOrEmpty(nodeKey) OrElse
               Not Integer.TryParse(nodeKey, key) Then

                Return -1
            End If

            Return key
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' When a grid row is double-clicked, the selected designer tree node is expanded and the first
    ''' child whose NodeBase id equals the row item's id is selected and expanded. The MetaFormItem
    ''' parameter is used here, not the form member of the same name.
    ''' </summary>
    Private Sub MetaFormExplorer_GridDoubleClick(ByVal MetaFormItem As MetaFormItem, ByVal lnode As Node) Handles _
        MetaFormExplorer.GridDoubleClick

        If FormDesignerTree.SelectedNode IsNot Nothing Then
            FormDesignerTree.SelectedNode.Expand()
            If MetaFormItem IsNot Nothing Then
                For Each cnode As Node In FormDesignerTree.SelectedNode.Nodes
                    ' Children without a tag are skipped; any tag present is cast to NodeBase to
                    ' compare ids.
                    If cnode.Tag IsNot Nothing Then
                        Dim nodeItem As NodeBase = DirectCast(cnode.Tag, NodeBase)
                        If nodeItem.Id = MetaFormItem.Id Then
                            FormDesignerTree.SelectedNode = cnode
                            cnode.Expand()
                            Exit For
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' On focus, the ribbon buttons are re-evaluated for the currently selected designer tree node.
    ''' </summary>
    Private Sub FormDesinerTree_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles _
        FormDesignerTree.GotFocus
        CheckRibbonFormButtons(Nothing, FormDesignerTree.SelectedNode)
    End Sub

    ''' <summary>
    ''' Losing focus passes no node, so the ribbon buttons are set as if nothing were selected in
    ''' the tree.
    ''' </summary>
    Private Sub FormDesignerTree_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles _
        FormDesignerTree.LostFocus
        CheckRibbonFormButtons(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' After a node is removed, the buttons are reset the same way, so none stay enabled for the
    ''' removed node.
    ''' </summary>
    Private Sub FormDesinerTree_RemoveNode(ByVal nodeData As NodeBase) Handles FormDesignerTree.RemoveNode
        CheckRibbonFormButtons(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Copies a form with Job.CopyDesigner. The grid path needs at least one selected row and grid
    ''' focus; the tree path accepts only a DesignerModelFormNode.
    ''' </summary>
    Private Sub CopyFormButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _
        CopyFormButtonItem.Click

        Dim _action As ActionBase = Nothing
        Dim _job As Job = Job.CopyDesigner
        Dim nodeItem As NodeBase

        If MetaFormExplorer IsNot Nothing AndAlso MetaFormExplorer.MetaFormTreeExplorerDataGridView.SelectedRows.Count > 0 AndAlso MetaFormExplorer.MetaFormTreeExplorerDataGridView.Focused Then
            _job = Job.CopyDesigner
            _action = New DesignerAction
            _action.Job = _job
            _action.Tree = FormDesignerTree
            _action.Explorer = MetaFormExplorer
            _action.OpenerType = Action.OpenerType.ExplorerListView
            _action.Id = MetaFormItem.Id
            _action.Type = NodeType.Form
            _action.Name = MetaFormItem.ItemName
            ' For a grid copy, the integer value of the item's Type goes into ParentId, with
            ' Module as the parent type.
            _action.ParentId = CInt(MetaFormItem.Type)
            _action.ParentType = NodeType.Module
        ElseIf FormDesignerTree.SelectedNode IsNot Nothing AndAlso TypeOf FormDesignerTree.SelectedNode.Tag Is DesignerModelFormNode Then

            If TypeOf FormDesignerTree.SelectedNode.Tag Is DesignerModelFormNode Then
                nodeItem = DirectCast(FormDesignerTree.SelectedNode.Tag, DesignerModelFormNode)
                _job = Job.CopyDesigner
            End If

            _action = New DesignerAction
            _action.Job = _job
            _action.Tree = FormDesignerTree
            _action.Explorer = MetaFormExplorer
            _action.OpenerType = Action.OpenerType.GartaniaTreeView
            ' For a tree copy, the model form node's own parent id is used, still typed as Module.
            _action.Id = nodeItem.Id
            _action.Type = nodeItem.NodeType
            _action.Name = nodeItem.Name
            _action.ParentId = nodeItem.Parent
            _action.ParentType = NodeType.Module
        End If
        If _action IsNot Nothing Then
            _action.Job = _job
            Dim Action As New Action(_action)
            Action.Execute()
        End If
    End Sub

    ''' <summary>
    ''' Publishes a form with Job.PublishDesigner, choosing the target by the same grid-or-tree rule
    ''' as the copy handler.
    ''' </summary>
    Private Sub CopyFormToWebButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _
        CopyFormToWebButtonItem.Click

        Dim _action As ActionBase = Nothing
        Dim _job As Job = Job.PublishDesigner
        Dim nodeItem As NodeBase

        If MetaFormExplorer IsNot Nothing AndAlso MetaFormExplorer.MetaFormTreeExplorerDataGridView.SelectedRows.Count > 0 AndAlso MetaFormExplorer.MetaFormTreeExplorerDataGridView.Focused Then
            _job = Job.PublishDesigner
            _action = New DesignerAction
            _action.Job = _job
            _action.Tree = FormDesignerTree
            _action.Explorer = MetaFormExplorer
            _action.OpenerType = Action.OpenerType.ExplorerListView
            _action.Id = MetaFormItem.Id
            _action.Type = NodeType.Form
            _action.Name = MetaFormItem.ItemName
            ' From the grid the parent id is always 0, unlike the copy handler, which passes the
            ' item's type.
            _action.ParentId = 0
            _action.ParentType = NodeType.Module
        ElseIf FormDesignerTree.SelectedNode IsNot Nothing AndAlso TypeOf FormDesignerTree.SelectedNode.Tag Is DesignerModelFormNode Then

            If TypeOf FormDesignerTree.SelectedNode.Tag Is DesignerModelFormNode Then
                nodeItem = DirectCast(FormDesignerTree.SelectedNode.Tag, DesignerModelFormNode)
                _job = Job.PublishDesigner
            End If

            _action = New DesignerAction
            _action.Job = _job
            _action.Tree = FormDesignerTree
            _action.Explorer = MetaFormExplorer
            _action.OpenerType = Action.OpenerType.GartaniaTreeView
            ' From the tree, the model form node's id, type, name and parent are copied into the
            ' action.
            _action.Id = nodeItem.Id
            _action.Type = nodeItem.NodeType
            _action.Name = nodeItem.Name
            _action.ParentId = nodeItem.Parent
            _action.ParentType = NodeType.Module
        End If
        If _action IsNot Nothing Then
            _action.Job = _job
            Dim Action As New Action(_action)
            Action.Execute()
        End If
    End Sub

#End Region

''' <summary>
''' Creates a new meta field of the type matching the clicked ribbon button. A sender that matches
''' none of the listed buttons returns without creating anything.
''' </summary>
Private Sub CreateMetaFieldButtonItemClick(ByVal sender As Object, ByVal e As EventArgs)
    Dim bft As BaseFieldType
    If sender Is Me.CheckBoxDesignButtonItem Then
        bft = BaseFieldType.CheckBox
    ElseIf sender Is Me.ComboBoxDesignButtonItem Then
        bft = BaseFieldType.ComboBox
    ElseIf sender Is Me.DateDesignButtonItem Then
        bft = BaseFieldType.Date
    ElseIf sender Is Me.DoubleDesignButtonItem Then
        bft = BaseFieldType.Double
    ElseIf sender Is Me.IntegerDesignButtonItem Then
        bft = BaseFieldType.Integer
    ElseIf sender Is Me.MultiLineTextBoxButtonItem Then
        bft = BaseFieldType.MultiLineText
    ElseIf sender Is Me.RadioButtonDesignButtonItem Then
        bft = BaseFieldType.RadioButton
    ElseIf sender Is Me.TextBoxDesignButtonItem Then
        bft = BaseFieldType.Text
    ElseIf sender Is Me.GroupPickerDesignButtonItem Then
        bft = BaseFieldType.GroupPicker
    ElseIf sender Is Me.UserPickerDesignButtonItem Then
        bft = BaseFieldType.UserPicker
    ElseIf sender Is Me.PartPickerDesignButtonItem Then
        bft = BaseFieldType.Part
    ElseIf sender Is Me.LinkDesignButtonItem Then
        bft = BaseFieldType.Link
    ElseIf sender Is Me.SimpleGridDesignButtonItem Then
        bft = BaseFieldType.SimpleGrid
    ElseIf sender Is Me.ContactSelectorDesignerButtonItem Then
        bft = BaseFieldType.ContactSelector
    ElseIf sender Is Me.ItemSelectorDesignerButtonItem Then
        bft = BaseFieldType.ItemSelector
    ElseIf sender Is Me.FormulaButtonItem Then
        bft = BaseFieldType.Formula
    ElseIf sender Is Me.AddExternalLookupButtonItem Then
        bft = BaseFieldType.ExternalLookup
    ElseIf sender Is Me.SuperGridButtonItem Then
        bft = BaseFieldType.SuperGrid

    Else
        Exit Sub
    End If

    ' The chosen BaseFieldType is passed as an integer in the id argument of Runtime, with
    ' Job.NewField, NodeType.Field and the MetaFields tree.
    Dim _contextRuntime As New Runtime(Job.NewField, CInt(bft), NodeType.Field, TreeType.MetaFields, 0, Nothing,
                                       Nothing, Nothing, 0, Nothing, Nothing, "", False, Fundamentals.Enums.OfflineState.Online, 0, 0, False, False)
    _contextRuntime.Execute()

    Try
        ' If a field group node is selected, the meta-field grid is reloaded so the new field
        ' shows there.
        If TypeOf FieldDesignerTree.SelectedNode.Tag Is DesignerFieldGroupNode Then
            RefreshMetaFieldGrid(FieldDesignerTree.SelectedNode)
        End If

        ' The group node hosting this field type is then located, and the watcher reloads its
        ' children in FieldDesignerTree with -1 as the tag.
        Dim hostNode As DesignerFieldGroupNode = DirectCast(LocateFieldGroupNode(bft).Tag, DesignerFieldGroupNode)
        GartaniaTreeNodeWatcher.Instance.RefreshChildren(hostNode.Id, NodeType.Field, FieldDesignerTree, True, Nothing, True, 0, Nothing, -1L, True)

    Catch ex As Exception

    End Try
End Sub

End Class
End Namespace
