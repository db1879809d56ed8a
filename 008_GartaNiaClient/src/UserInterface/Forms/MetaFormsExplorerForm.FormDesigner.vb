' Drives the form-designer and field-designer sides of the meta-forms explorer. Ribbon tab clicks
' re-select a node in the matching tree. A form-tree selection then either loads a form group into
' the MetaFormExplorer grid or fills LevelListView with child nodes or form versions. Every tree
' or grid selection change recomputes which ribbon buttons are enabled. Whether
' FormDesignRibbonTabItem is checked decides which tree and which button set ShowList uses, so a
' tab must be checked before the selection is refreshed. Methods share MetaFormExplorer,
' MetaFormItem, CurrentNodeBase, CurrentTreeType, DefaultTemplateDesign and the tree type kept in
' LevelListView.Tag.
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.SuperGrid
Imports GartaNia.Client.ActionModel
Imports GartaNia.Client.Common
Imports GartaNia.Client.Menu
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.FolderInfo
Imports GartaNia.Client.UserInterface.MetaField
Imports GartaNia.Client.UserInterface.MetaForm
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Extensions
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.FileFolder
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Functions.Search
Namespace UserInterface.Forms
Partial Class MetaFormsExplorerForm
    Inherits GartaNiaOffice2007RibbonForm

#Region "Methoden"

#Region "Button Event"

    ''' <summary>
    ''' The tab is checked before the selection is refreshed because ShowList branches on
    ''' FormDesignRibbonTabItem.Checked. When the tree's select handling runs again, it therefore
    ''' builds the form list and form buttons.
    ''' </summary>
    Private Sub FormDesignerButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FormDesignerButtonItem.Click
        'if the user clicks on the designer button the menu will be changed
        Me.FormDesignRibbonTabItem.Checked = True
        Me.MainRibbon.Refresh()
        Me.RefreshPureTreeSelection(FormDesignerTree)
    End Sub

    ''' <summary>
    ''' Field counterpart of the form designer button, in the same order: check the tab, redraw the
    ''' ribbon, then refresh the field tree's selection.
    ''' </summary>
    Private Sub FieldDesignerButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FieldDesignerButtonItem.Click
        'if the user clicks on the designer button the menu will be changed
        Me.FieldDesignRibbonTabItem.Checked = True
        Me.MainRibbon.Refresh()
        Me.RefreshPureTreeSelection(FieldDesignerTree)
    End Sub

    ''' <summary>
    ''' Makes the tree report a selection again even when the node has not changed. The selected
    ''' node is deselected in code and then set back, so selection handling runs for it. With no
    ''' selection the first root node is chosen, and an empty tree is left untouched.
    ''' </summary>
    Private Sub RefreshPureTreeSelection(ByVal tree As GartaniaTreeView)

        If Not tree.SelectedNode Is Nothing Then
            ' The node is kept in a local so it can be selected again after DeselectNode has
            ' removed it from the selection.
            Dim node As Node = tree.SelectedNode
            Dim index As Integer = tree.SelectedNode.Index
            ' eTreeAction.Code marks the deselection as made by code rather than by mouse or
            ' keyboard.
            tree.DeselectNode(tree.SelectedNode, eTreeAction.Code)
            tree.SelectedNode = node
        Else
            If tree.Nodes.Count > 0 Then
                tree.SelectedNode = tree.Nodes(0)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shows the grid of forms for a node in the document area. A Nothing argument falls back to
    ''' the form tree's current selection, and if both are Nothing the method does nothing. The
    ''' explorer field is created once and afterwards only gets a new tree node and NodeBase.
    ''' CanGenerateEvent is switched off while the grid is reloaded and shown, then switched back
    ''' on.
    ''' </summary>
    Public Sub RefreshMetaFormGrid(ByVal oNode As Node)

        If oNode Is Nothing And Not FormDesignerTree.SelectedNode Is Nothing Then
            oNode = FormDesignerTree.SelectedNode
        End If
        If Not oNode Is Nothing Then
            If MetaFormExplorer Is Nothing Then
                MetaFormExplorer = New MetaFormExplorer(CType(oNode.Tag, NodeBase), oNode, FormDesignerTree)
            Else
                MetaFormExplorer.MetaFormTreeNode = oNode
                MetaFormExplorer.Node = CType(oNode.Tag, NodeBase)
            End If
            MetaFormExplorer.Dock = DockStyle.Fill
            Dim isInCollection As Boolean = False
            Dim existExplorer As Control
            ' Looks for an explorer already placed in the document panel; the first match ends the
            ' search. Because of this, the explorer is added to the panel at most once through
            ' this method.
            For Each frm As Control In DocumentAreaTableLayoutPanel.Controls
                If TypeOf frm Is MetaFormExplorer Then
                    isInCollection = True
                    existExplorer = frm
                    Exit For
                End If
            Next

            ' When the explorer is already in the panel, its node is set again and RefreshGrid
            ' reloads its rows before HideControls is called with it and it is shown.
            If isInCollection Then
                CType(existExplorer, MetaFormExplorer).CanGenerateEvent = False
                CType(existExplorer, MetaFormExplorer).Node = CType(oNode.Tag, NodeBase)
                CType(existExplorer, MetaFormExplorer).RefreshGrid()
                HideControls(existExplorer)
                CType(existExplorer, MetaFormExplorer).Show()

                CType(existExplorer, MetaFormExplorer).CanGenerateEvent = True
            Else
                ' On first use the explorer goes into column 0, row 1 of the layout panel.
                ' ClearSelection leaves no grid row selected, so no form is preselected.
                DocumentAreaTableLayoutPanel.Controls.Add(MetaFormExplorer, 0, 1)
                HideControls(MetaFormExplorer)
                MetaFormExplorer.CanGenerateEvent = False
                MetaFormExplorer.Show()
                MetaFormExplorer.MetaFormTreeExplorerDataGridView.ClearSelection()
                MetaFormExplorer.CanGenerateEvent = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills LevelListView for the node picked in the active designer. In the form branch a
    ''' DesignerModelFormNode lists its stored versions in Details view, and other nodes list the
    ''' children of the selected tree node by name in List view. The field branch lists children of
    ''' the field tree selection unless the node is a DesignerFieldNode. Both branches first reset
    ''' the ribbon buttons and store the current node and tree type.
    ''' </summary>
    Private Sub ShowList(ByVal treeType As TreeType, ByVal oNode As NodeBase)

        If Me.FormDesignRibbonTabItem.Checked Then
            If oNode Is Nothing Then
                ' With no node the ribbon drops to its no-selection state. Otherwise the form
                ' tree's selected node, not oNode itself, drives the buttons.
                CheckRibbonFormButtons(Nothing, Nothing)
            Else
                CheckRibbonFormButtons(Nothing, FormDesignerTree.SelectedNode)
            End If
            ' Both values are stored before a 0 tree type is replaced below, so CurrentTreeType
            ' keeps exactly what the caller passed, including 0.
            Me.CurrentNodeBase = oNode
            Me.CurrentTreeType = treeType
            'sets the current treetype e.g.by right-click
            If treeType = 0 Then
                ' A tree type of 0 reuses the one kept in LevelListView.Tag by the previous call.
                ' For example, a call with OnlyFormTree stores it in the Tag, and a later call
                ' with 0 lists as OnlyFormTree again.
                treeType = CInt(LevelListView.Tag)
            End If
            LevelListView.Items.Clear()
            LevelListView.Tag = treeType
            If TypeOf oNode Is DesignerModelFormNode Then
                Dim metaformList As New GartaNiaObjectList(Of FormVersion)
                ' Versions are loaded for this form's Id through the web-service provider of the
                ' application.
                metaformList = New GartaNia.Fundamentals.Model.Providers.WebService.MetaForms.FormVersion(My.MyApplication.Provider).LoadByFormId(oNode.Id)
                ' The counter starts at the number of versions and drops by one per row. With
                ' three versions, the rows read 3, 2, 1 in the order the provider returns them.
                Dim counter As Integer = metaformList.Count
                If Not metaformList Is Nothing Then
                    For Each gpd As FormVersion In metaformList
                        Dim lvItem As New System.Windows.Forms.ListViewItem
                        ' The five placeholder subitems give indices 0 to 4 for Version,
                        ' VersionCounter, Created, CreatedBy and IsNewDesign; their texts and
                        ' names are set below.
                        lvItem.SubItems.Clear()
                        lvItem.SubItems.Add("Version")
                        lvItem.SubItems.Add("VersionCounter")
                        lvItem.SubItems.Add("Created")
                        lvItem.SubItems.Add("CreatedBy")
                        lvItem.SubItems.Add("IsNewDesign")

                        lvItem.SubItems(0).Text = gpd.Version.ToString
                        lvItem.SubItems(0).Name = "Version"
                        ' Versions not saved with the new design get a light grey background on
                        ' their Version cell.
                        If gpd.IsNewDesign = False Then
                            lvItem.SubItems(0).BackColor = Color.FromArgb(235, 235, 235)
                        End If
                        lvItem.SubItems(1).Text = counter.ToString
                        lvItem.SubItems(1).Name = "VersionCounter"
                        counter -= 1
                        lvItem.SubItems(2).Text = gpd.Created_LocalTime.ToString
                        lvItem.SubItems(2).Name = "Created"
                        ' When no user object is attached to the version, the stored creator name
                        ' is shown instead of the display name.
                        If gpd.CreatedBy Is Nothing Then
                            lvItem.SubItems(3).Text = gpd.CreatedBy_Name
                        Else
                            lvItem.SubItems(3).Text = gpd.CreatedBy.DisplayName
                        End If

                        lvItem.SubItems(3).Name = "CreatedBy"
                        lvItem.SubItems(4).Text = gpd.IsNewDesign.ToString

                        lvItem.SubItems(4).Name = "IsNewDesign"

                        ' The FormVersion itself is kept in the row's Tag so actions on the list
                        ' can read the chosen version.
                        lvItem.Tag = gpd

                        LevelListView.Items.Add(lvItem)
                    Next
                    LevelListView.View = System.Windows.Forms.View.Details
                End If

            Else
                'show all nodes in a listview
                If Not FormDesignerTree.SelectedNode Is Nothing Then
                    ' OnlyFormTree lists the children of the form tree selection; any other tree
                    ' type lists the children of the field tree selection.
                    If treeType = GartaNia.Fundamentals.Enums.TreeType.OnlyFormTree Then
                        For Each tempNode As Node In FormDesignerTree.SelectedNode.Nodes
                            ' Child nodes without a Tag are skipped, since the row text comes from
                            ' the NodeBase in the Tag.
                            If Not tempNode.Tag Is Nothing Then
                                Dim Item As New System.Windows.Forms.ListViewItem
                                Item.ImageIndex = 0
                                Item.SubItems.Clear()
                                Item.SubItems.Add("Name")
                                Item.SubItems(0).Text = CType(tempNode.Tag, NodeBase).Name
                                ' Here the Tag holds the tree Node, unlike version rows, which
                                ' hold a FormVersion.
                                Item.Tag = tempNode
                                LevelListView.Items.Add(Item)
                            End If
                        Next
                    Else
                        For Each tempNode As Node In FieldDesignerTree.SelectedNode.Nodes
                            If Not tempNode.Tag Is Nothing Then
                                Dim Item As New System.Windows.Forms.ListViewItem
                                Item.ImageIndex = 0
                                Item.SubItems.Clear()
                                Item.SubItems.Add("Name")
                                Item.SubItems(0).Text = CType(tempNode.Tag, NodeBase).Name
                                Item.Tag = tempNode
                                LevelListView.Items.Add(Item)
                            End If
                        Next

                    End If
                End If
                ' List view is set for child listings even when no rows were added.
                LevelListView.View = System.Windows.Forms.View.List
            End If
            HideControls(LevelListView)
            LevelListView.Show()
            LevelListView.BringToFront()
            ' The form side uses a 300-pixel first column and the field side uses 180.
            LevelListView.Columns(0).Width = 300

        Else
            If oNode Is Nothing Then
                CheckRibbonFieldButtons(Nothing, Nothing)
            Else
                CheckRibbonFieldButtons(Nothing, FieldDesignerTree.SelectedNode)
            End If
            Me.CurrentNodeBase = oNode
            Me.CurrentTreeType = treeType
            'sets the current treetype e.g.by right-click
            If treeType = 0 Then
                treeType = CInt(LevelListView.Tag)
            End If
            LevelListView.Items.Clear()
            LevelListView.Tag = treeType

            ' For a DesignerFieldNode the list stays empty after the clear above, and its view is
            ' left as it was.
            If Not TypeOf oNode Is DesignerFieldNode Then
                If Not FieldDesignerTree.SelectedNode Is Nothing Then
                    For Each tempNode As Node In FieldDesignerTree.SelectedNode.Nodes
                        Dim Item As New System.Windows.Forms.ListViewItem
                        Item.ImageIndex = 0
                        Item.SubItems.Clear()
                        Item.SubItems.Add("Name")
                        Item.SubItems(0).Text = CType(tempNode.Tag, NodeBase).Name
                        Item.Tag = tempNode
                        LevelListView.Items.Add(Item)
                    Next
                End If
                LevelListView.View = System.Windows.Forms.View.List
            End If

            LevelListView.Columns(0).Width = 180
            HideControls(LevelListView)
            LevelListView.Show()
            LevelListView.BringToFront()

        End If

    End Sub

    ''' <summary>
    ''' Public entry that takes a tree node. It unwraps the NodeBase from the node's Tag; a Nothing
    ''' node passes Nothing, which puts the ribbon into its no-selection state.
    ''' </summary>
    Public Sub ShowList(ByVal treeType As TreeType, ByVal oNode As Node)
        Dim oNodeBase As NodeBase = Nothing
        If Not oNode Is Nothing Then
            oNodeBase = CType(oNode.Tag, NodeBase)
        End If

        ShowList(treeType, oNodeBase)
    End Sub

    ''' <summary>
    ''' Sets the form ribbon in two stages. First it uses the grid item, which is Nothing when
    ''' called from the tree. Then it uses the tree node, whose settings override the first stage.
    ''' Finally WorkflowFormRibbonBar visibility follows the Export and Import buttons. The item is
    ''' stored in MetaFormItem for later ribbon actions.
    ''' </summary>
    Private Sub CheckRibbonFormButtons(ByVal MetaFormItem As MetaFormItem, ByVal node As Node) Handles MetaFormExplorer.GridSelectionChanged

        Me.MetaFormItem = MetaFormItem
        If Not MetaFormItem Is Nothing Then
            Me.PropertiesButtonItem.Enabled = True
            Me.RemoveHistoryButtonItem.Enabled = True
            Me.RemoveOldDesignerVersionsButtonItem.Enabled = True
            Me.PreviewSelectedVersionButtonItem.Enabled = False
            Me.RollbackToSelectedVersionButtonItem.Enabled = False
            ' Structure forms can never be copied.
            Me.CopyFormButtonItem.Enabled = MetaFormItem.Type <> FormType.StructureForm
            ' Copy to web needs a data or file form that is also a DataStorageForm. For example, a
            ' FileForm of kind DataStorageForm enables it, while an ActionForm never does.
            Me.CopyFormToWebButtonItem.Enabled = (MetaFormItem.Type = FormType.DataForm Or _
            MetaFormItem.Type = FormType.FileForm) AndAlso MetaFormItem.FormKind = FormKind.DataStorageForm

            ' The default template Id is reloaded from settings only in this item stage. The node
            ' stage below reads the same field, so a node-only call uses the value from an earlier
            ' item-stage call.
            DefaultTemplateDesign = Setting.Values.GetDefaultTemplateDesign(True)
            ' Deletion is blocked for the default template, for a form that is default for virtual
            ' contacts, and for a form the dependency cache reports as in use as a MetaFormView.
            If MetaFormItem.Id = DefaultTemplateDesign OrElse MetaFormItem.IsDefaultForVirtualContact OrElse _
            Functions.DependencyCache.InUse(My.MyApplication.Provider, NodeType.MetaFormView, _
                                            MyApplication.DependenceList, MetaFormItem.Id, "") Then
                Me.DeleteButtonItem.Enabled = False
            Else
                Me.DeleteButtonItem.Enabled = (MetaFormItem.Type <> FormType.StructureForm)
            End If
            ' Action forms show the templates bar. Only a non-default one can be set as default,
            ' and the default template cannot be deleted.
            If MetaFormItem.Type = FormType.ActionForm AndAlso MetaFormItem.Id <> DefaultTemplateDesign Then
                Me.TemplatesRibbonBar.Visible = True
                Me.SetAsDefaultButtonItem.Enabled = True
            ElseIf MetaFormItem.Type = FormType.ActionForm Then
                Me.TemplatesRibbonBar.Visible = True
                Me.SetAsDefaultButtonItem.Enabled = False
                Me.DeleteButtonItem.Enabled = False
            Else
                Me.TemplatesRibbonBar.Visible = False
                Me.SetAsDefaultButtonItem.Enabled = False
            End If
            If MetaFormItem.Type = FormType.ImportExportForm Then
                Me.ExportButtonItem.Enabled = True
                Me.ImportButtonItem.Enabled = True
            Else
                Me.ExportButtonItem.Enabled = False
                Me.ImportButtonItem.Enabled = False
            End If
            ' Forms used as a FormView are never deletable; this check comes after all other
            ' delete rules so it overrides them.
            If MetaFormItem.FormUsage = FormUsage.FormView Then
                Me.DeleteButtonItem.Enabled = False
            End If
        Else
            ' Without a grid item every form button is disabled and both ribbon bars are hidden.
            Me.CopyFormButtonItem.Enabled = False
            Me.CopyFormToWebButtonItem.Enabled = False
            Me.PropertiesButtonItem.Enabled = False
            Me.DeleteButtonItem.Enabled = False
            Me.SetAsDefaultButtonItem.Enabled = False
            Me.TemplatesRibbonBar.Visible = False
            Me.WorkflowFormRibbonBar.Visible = False
            Me.ExportButtonItem.Enabled = False
            Me.ImportButtonItem.Enabled = False

            Me.RemoveHistoryButtonItem.Enabled = False
            Me.RemoveOldDesignerVersionsButtonItem.Enabled = False
            Me.PreviewSelectedVersionButtonItem.Enabled = False
            Me.RollbackToSelectedVersionButtonItem.Enabled = False
        End If

        ' For a form group node only the Import button changes, and only ImportExportForm groups
        ' enable it.
        If Not node Is Nothing AndAlso Not node.Tag Is Nothing Then
            If TypeOf node.Tag Is DesignerFormGroupNode Then
                If CType(node.Tag, DesignerFormGroupNode).FormType = FormType.ImportExportForm Then
                    Me.ImportButtonItem.Enabled = True
                Else
                    Me.ImportButtonItem.Enabled = False
                End If
            ElseIf Not TypeOf node.Tag Is VirtualNode Then
                Me.CopyFormButtonItem.Enabled = True
                Me.PropertiesButtonItem.Enabled = True
                Me.RemoveHistoryButtonItem.Enabled = True
                Me.RemoveOldDesignerVersionsButtonItem.Enabled = True
                Me.PreviewSelectedVersionButtonItem.Enabled = False
                Me.RollbackToSelectedVersionButtonItem.Enabled = False
                If TypeOf node.Tag Is DesignerModelFormNode AndAlso CType(node.Tag, DesignerModelFormNode).FormKind = FormKind.EmbeddedVirtualContactForm Then
                    Me.CopyFormToWebButtonItem.Enabled = False
                Else
                    Me.CopyFormToWebButtonItem.Enabled = True
                End If

                ' Applies the same delete rules as the item stage using the node's Id, with the
                ' default template Id taken from the last item-stage call.
                If TypeOf node.Tag Is DesignerModelFormNode AndAlso CType(node.Tag, DesignerModelFormNode).IsDefaultForVirtualContact Then
                    Me.DeleteButtonItem.Enabled = False
                ElseIf CType(node.Tag, NodeBase).Id = DefaultTemplateDesign OrElse _
                Functions.DependencyCache.InUse(My.MyApplication.Provider, NodeType.MetaFormView, _
                                                    MyApplication.DependenceList, CType(node.Tag, NodeBase).Id, "") Then
                    Me.DeleteButtonItem.Enabled = False
                Else
                    Me.DeleteButtonItem.Enabled = True
                End If
                If TypeOf node.Tag Is DesignerModelFormNode AndAlso CType(node.Tag, DesignerModelFormNode).FormType = FormType.StructureForm Then
                    Me.DeleteButtonItem.Enabled = False
                    Me.CopyFormButtonItem.Enabled = False
                    Me.CopyFormToWebButtonItem.Enabled = False
                End If
                If TypeOf node.Tag Is DesignerModelFormNode AndAlso CType(node.Tag, DesignerModelFormNode).FormType = FormType.ActionForm Then
                    Me.TemplatesRibbonBar.Visible = True
                    Me.SetAsDefaultButtonItem.Enabled = Not CType(node.Tag, DesignerModelFormNode).IsDefaultTemplateDesign
                Else
                    Me.TemplatesRibbonBar.Visible = False
                    Me.SetAsDefaultButtonItem.Enabled = False
                End If

                If TypeOf node.Tag Is DesignerModelFormNode AndAlso CType(node.Tag, DesignerModelFormNode).FormType = FormType.ImportExportForm Then
                    Me.ExportButtonItem.Enabled = True
                    Me.ImportButtonItem.Enabled = True
                Else
                    Me.ExportButtonItem.Enabled = False
                    Me.ImportButtonItem.Enabled = False
                End If
                If TypeOf node.Tag Is DesignerModelFormNode AndAlso CType(node.Tag, DesignerModelFormNode).FormUsage = FormUsage.FormView Then
                    Me.DeleteButtonItem.Enabled = False
                End If
                ' Sets copy to web for every non-virtual node, replacing the value given earlier
                ' in this branch; only DataStorageForm data or file forms keep it enabled.
                If TypeOf node.Tag Is DesignerModelFormNode AndAlso CType(node.Tag, DesignerModelFormNode).FormKind = FormKind.DataStorageForm AndAlso _
                    (CType(node.Tag, DesignerModelFormNode).FormType = FormType.DataForm Or CType(node.Tag, DesignerModelFormNode).FormType = FormType.FileForm) Then
                    Me.CopyFormToWebButtonItem.Enabled = True
                Else
                    Me.CopyFormToWebButtonItem.Enabled = False
                End If


            End If
        End If
        ' The workflow bar is visible whenever export or import is enabled. For example, an
        ' ImportExportForm group node enables Import only, and the bar still shows.
        Me.WorkflowFormRibbonBar.Visible = Me.ExportButtonItem.Enabled OrElse Me.ImportButtonItem.Enabled
    End Sub

    ''' <summary>
    ''' A double click on a field row opens its properties dialog through a Runtime context-menu job
    ''' keyed by the field Id. When a field group is selected in the tree, the grid is reloaded to
    ''' show any changes.
    ''' </summary>
    Private Sub MetaFieldExplorer_GridDoubleClick(ByVal MetaFieldItem As MetaFieldItem, ByVal node As Node) Handles MetaFieldExplorer.GridDoubleClick
        If Not MetaFieldItem Is Nothing Then
            Call New GartaNia.Client.Menu.ContextMenu.Runtime(Job.FieldPropertiesDialog, MetaFieldItem.Id, NodeType.FieldSuperGridRow, TreeType.OnlyFieldTree, 0, Nothing, NodeType.None, Nothing, 0, Nothing, FolderTypes.None, "", False, Fundamentals.Enums.OfflineState.Unknown, 0, 0, False, False).Execute()
            If TypeOf FieldDesignerTree.SelectedNode.Tag Is DesignerFieldGroupNode Then
                RefreshMetaFieldGrid(FieldDesignerTree.SelectedNode)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the field ribbon from the grid item, then lets a non-virtual, non-group tree node
    ''' override it. Properties are enabled for either, and delete only while Field.InUse reports
    ''' the Id unused. With no item and a group node, both buttons stay disabled.
    ''' </summary>
    Private Sub CheckRibbonFieldButtons(ByVal MetaFieldItem As MetaFieldItem, ByVal node As Node) Handles MetaFieldExplorer.GridSelectionChanged
        Me.MetaFieldItem = MetaFieldItem
        If Not MetaFieldItem Is Nothing Then
            Me.FieldPropertyButtonItem.Enabled = True
            If Field.InUse(My.MyApplication.Provider, MetaFieldItem.Id) Then
                Me.FieldDeleteButtonItem.Enabled = False
            Else
                Me.FieldDeleteButtonItem.Enabled = True
            End If
        Else
            Me.FieldPropertyButtonItem.Enabled = False
            Me.FieldDeleteButtonItem.Enabled = False
        End If

        If Not node Is Nothing AndAlso Not node.Tag Is Nothing Then
            ' Or evaluates both type checks; the override applies only to plain field nodes.
            If Not (TypeOf node.Tag Is VirtualNode Or TypeOf node.Tag Is DesignerFieldGroupNode) Then
                Me.FieldPropertyButtonItem.Enabled = True
                If Field.InUse(My.MyApplication.Provider, CType(node.Tag, NodeBase).Id) Then
                    Me.FieldDeleteButtonItem.Enabled = False
                Else
                    Me.FieldDeleteButtonItem.Enabled = True
                End If

            End If

        End If
    End Sub

    ''' <summary>
    ''' Public way to recompute the field buttons from the tree selection. With no tree or no
    ''' selection it does nothing, and the buttons keep their previous state.
    ''' </summary>
    Public Sub CheckRibbonForSelectedFieldNode()
        If Not FieldDesignerTree Is Nothing AndAlso Not FieldDesignerTree.SelectedNode Is Nothing Then
            CheckRibbonFieldButtons(Nothing, FieldDesignerTree.SelectedNode)
        End If

    End Sub

#Region "events for forms"


    ''' <summary>
    ''' Responds only to nodes that carry a Tag, and only when there is no explorer manager or it
    ''' allows responding to selection. Group nodes open the forms grid and other nodes fill the
    ''' list. The buttons are then set from the node alone, with no grid item.
    ''' </summary>
    Private Sub FormDesinerTree_AfterNodeSelect(ByVal sender As Object, ByVal e As AdvTreeNodeEventArgs) Handles FormDesignerTree.AfterNodeSelect
        If Not e.Node Is Nothing AndAlso Not e.Node.Tag Is Nothing Then
            If MyApplication.ExplorerManager Is Nothing OrElse MyApplication.ExplorerManager.RespondToSelect Then

                If MetaFormExplorer Is Nothing Then
                    ' The explorer is created on the first selection, so RefreshMetaFormGrid and
                    ' NewForm_NewModel find it already in place.
                    MetaFormExplorer = New MetaFormExplorer(CType(e.Node.Tag, NodeBase), e.Node, CType(FormDesignerTree, GartaniaTreeView))
                End If

                If TypeOf e.Node.Tag Is DesignerFormGroupNode Then
                    RefreshMetaFormGrid(e.Node)
                Else
                    ShowList(TreeType.OnlyFormTree, e.Node)
                End If
                CheckRibbonFormButtons(Nothing, e.Node)
            End If

        End If
    End Sub

    'this sub is using for adding the new model metaforms, if the user use a template
    Private Sub NewForm_NewModel(ByVal id As Integer)
        ' Builds a designer action aimed at the form tree and its explorer, opened from the tree,
        ' with the given Id, the grid-row node type and the AddNewWebGroup job, then runs it
        ' through Action.
        Dim aa As ActionModel.ActionBase = New ActionModel.DesignerAction
        aa.Tree = Me.FormDesignerTree
        aa.Explorer = Me.MetaFormExplorer
        aa.OpenerType = ActionModel.Action.OpenerType.Tree
        aa.Id = id
        aa.Type = NodeType.MetaFormSuperGridRow
        aa.Job = Job.AddNewWebGroup
        Dim action As New ActionModel.Action(aa)
        action.Execute()
    End Sub


#End Region

#Region "dropdown items"

    ''' <summary>
    ''' Each new-design dropdown entry passes one form type to NewDesign: file gives FileForm,
    ''' document gives DataForm, document check-in gives NoteForm and template gives ActionForm.
    ''' </summary>
    Private Sub NewFileDesignButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NewFileDesignButton.Click
        NewDesign(FormType.FileForm)
    End Sub

    Private Sub NewDocumentDesignButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NewDocumentDesignButton.Click
        NewDesign(FormType.DataForm)
    End Sub

    Private Sub NewDocumentCheckInDesignButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NewDocumentCheckInDesignButton.Click
        NewDesign(FormType.NoteForm)
    End Sub

    Private Sub NewTemplateDesignButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NewTemplateDesignButton.Click
        NewDesign(FormType.ActionForm)
    End Sub

#End Region

#End Region

#End Region

End Class
End Namespace
