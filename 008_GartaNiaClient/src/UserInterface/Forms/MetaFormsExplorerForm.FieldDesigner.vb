' Drives the field-designer side of the meta forms explorer and the ribbon that serves both
' designers. Selecting a node in FieldDesignerTree either loads the shared MetaFieldExplorer grid
' into the document area (for field group nodes) or hands the node to ShowList. The ribbon buttons
' build context-menu runtimes or designer actions. For most of them, a field or form item held in
' MetaFieldItem or MetaFormItem takes priority over the tree's selected node; properties,
' set-as-default and export also require the matching grid to have focus. Tab visibility and
' checked-state changes keep only the active designer's ribbon panel enabled. They also
' re-evaluate the ribbon buttons through CheckRibbonFieldButtons and CheckRibbonFormButtons.
Imports DevComponents.Editors
Imports GartaNia.Client.UserInterface.Designer
Imports GartaNia.Client.UserInterface.MetaField
Imports ActiveUp.Net.Mail

Imports DevComponents.DotNetBar

Imports DevComponents.AdvTree
Imports GartaNia.Client.UI
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.TemporaryLicense

Imports GartaNia.Client.UserInterface
Imports GartaNia.Client.UserInterface.Common
Imports GartaNia.Client.UserInterface.Menu
Imports GartaNia.Client.UserInterface.MetaForms
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model.FileFolder

Namespace UserInterface.Forms
    Partial Public Class MetaFormsExplorerForm
        Inherits GartaNiaOffice2007RibbonForm


        ''' <summary>
        ''' Searches exactly two levels: top-level nodes whose Tag is a VirtualNode, then their
        ''' direct children whose Tag is a DesignerFieldGroupNode with the requested FieldType. The
        ''' first match in tree order is returned, deeper nodes are never visited, and Nothing comes
        ''' back when no child matches.
        ''' </summary>
        Private Function LocateFieldGroupNode(ByVal nodeType As BaseFieldType) As Node
            For Each oNode As Node In FieldDesignerTree.Nodes
                If (TypeOf oNode.Tag Is VirtualNode) Then
                    For Each oChildNode As Node In oNode.Nodes
                        If (TypeOf oChildNode.Tag Is DesignerFieldGroupNode) AndAlso _
                       (CType(oChildNode.Tag, DesignerFieldGroupNode).FieldType = nodeType) Then
                            Return oChildNode
                        End If
                    Next
                End If
            Next
            Return Nothing
        End Function

#Region "Event handlers"


#Region "Button Events"

#Region "Field Designer Tree"


        ''' <summary>
        ''' Opens the properties job for one of two targets. If a field item is set and the field
        ''' grid has focus, the target is that meta field, with parent 0. Otherwise it is the
        ''' selected tree node's data, with that node's own type and parent.
        ''' </summary>
        Private Sub FieldPropertyButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FieldPropertyButtonItem.Click
            If (Not MetaFieldItem Is Nothing) AndAlso (Not MetaFieldExplorer Is Nothing) AndAlso _
            (MetaFieldExplorer.MetaFieldTreeExplorerDataGridView.Focused) Then
                Dim oContentMenu As New Client.Menu.ContextMenu.Runtime(Enums.Job.Properties, MetaFieldItem.Id, Enums.NodeType.MetaField, Enums.TreeType.MetaField, 0)
                oContentMenu.Execute()
                ' The grid is reloaded only when the selected tree node is a field group, the only
                ' node kind whose content is the field grid.
                If TypeOf FieldDesignerTree.SelectedNode.Tag Is DesignerFieldGroupNode Then
                    RefreshMetaFieldGrid(FieldDesignerTree.SelectedNode)
                End If
            Else
                If (Not FieldDesignerTree.SelectedNode Is Nothing) Then
                    ' Layout is suspended while the properties job runs. The saved node is
                    ' reassigned afterwards, so the selection ends on the node the dialog was
                    ' opened for.
                    SuspendLayout()
                    Dim oSelectedNode As Node = FieldDesignerTree.SelectedNode
                    ' CType expects the node's Tag to derive from NodeBase; any other Tag type
                    ' raises an InvalidCastException.
                    Dim oSelectedNodeData As NodeBase = CType(FieldDesignerTree.SelectedNode.Tag, NodeBase)
                    Dim oContentMenu As New Client.Menu.ContextMenu.Runtime(Enums.Job.Properties, oSelectedNodeData.Id, oSelectedNodeData.NodeType, Enums.TreeType.MetaField, oSelectedNodeData.Parent)
                    oContentMenu.Execute()
                    ResumeLayout()
                    FieldDesignerTree.SelectedNode = oSelectedNode
                End If
            End If
        End Sub

        ''' <summary>
        ''' Unlike the properties button, any non-null MetaFieldItem wins here without checking grid
        ''' focus; only when it is Nothing is the selected tree node deleted. The display name,
        ''' either the item name or the node text, goes in as the last argument.
        ''' </summary>
        Private Sub FieldDeleteButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FieldDeleteButtonItem.Click
            If (Not MetaFieldItem Is Nothing) Then
                Dim oContentMenu As New Client.Menu.ContextMenu.Runtime(Enums.Job.DeleteItem, MetaFieldItem.Id, Enums.NodeType.MetaField, Enums.TreeType.MetaField, 0, Nothing, Nothing, MetaFieldItem.ItemName)
                oContentMenu.Execute()
                If TypeOf FieldDesignerTree.SelectedNode.Tag Is DesignerFieldGroupNode Then
                    RefreshMetaFieldGrid(FieldDesignerTree.SelectedNode)
                    ' With the item gone from the grid, the field buttons are re-evaluated with no
                    ' item and no node.
                    CheckRibbonFieldButtons(Nothing, Nothing)
                End If
            Else
                If (Not FieldDesignerTree.SelectedNode Is Nothing) Then
                    Dim oSelectedNodeData As NodeBase = CType(FieldDesignerTree.SelectedNode.Tag, NodeBase)
                    Dim oContentMenu As New Client.Menu.ContextMenu.Runtime(Enums.Job.DeleteItem, oSelectedNodeData.Id, oSelectedNodeData.NodeType, Enums.TreeType.MetaField, oSelectedNodeData.Parent, Nothing, Nothing, FieldDesignerTree.SelectedNode.Text)
                    oContentMenu.Execute()
                End If
            End If
            ' Focus returns to the field explorer after either branch.
            MetaFieldExplorer.Focus()

        End Sub


        ''' <summary>
        ''' Reloads the view that belongs to the selected node: the grid for a field group, the list
        ''' otherwise. It then asks the shared tree node watcher to reload that node's children
        ''' inside FieldDesignerTree.
        ''' </summary>
        Private Sub FieldRefreshButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FieldRefreshButtonItem.Click
            If (Not FieldDesignerTree.SelectedNode Is Nothing) Then
                If TypeOf FieldDesignerTree.SelectedNode.Tag Is DesignerFieldGroupNode Then
                    RefreshMetaFieldGrid(FieldDesignerTree.SelectedNode)
                Else
                    ShowList(Enums.TreeType.MetaField, FieldDesignerTree.SelectedNode)
                End If
                Dim oTreeNodeDataField As NodeBase = Nothing
                If Not (FieldDesignerTree.SelectedNode Is Nothing) Then
                    oTreeNodeDataField = CType(FieldDesignerTree.SelectedNode.Tag, NodeBase)
                End If

                If (Not oTreeNodeDataField Is Nothing) Then
                    Watchers.GartaniaTreeNodeWatcher.Instance.RefreshChildren(oTreeNodeDataField.Id, oTreeNodeDataField.NodeType, FieldDesignerTree)
                End If
            End If
        End Sub

        ''' <summary>
        ''' While the tree has focus, the field buttons are evaluated against its selected node.
        ''' </summary>
        Private Sub FieldDesignerTree_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles FieldDesignerTree.GotFocus
            CheckRibbonFieldButtons(Nothing, FieldDesignerTree.SelectedNode)
        End Sub


        ''' <summary>
        ''' Losing focus evaluates the field buttons with nothing selected, so node-specific buttons
        ''' follow the tree's focus.
        ''' </summary>
        Private Sub FieldDesignerTree_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles FieldDesignerTree.LostFocus
            CheckRibbonFieldButtons(Nothing, Nothing)
        End Sub

        ''' <summary>
        ''' A removed node can no longer be the target, so the buttons are re-evaluated with nothing
        ''' selected.
        ''' </summary>
        Private Sub FieldDesignerTree_RemoveNode(ByVal nodeData As Fundamentals.Model.Nodes.NodeBase) Handles FieldDesignerTree.RemoveNode
            CheckRibbonFieldButtons(Nothing, Nothing)
        End Sub


#Region "Meta Field"
        ''' <summary>
        ''' A Nothing argument falls back to the tree's selected node; if both are Nothing, the
        ''' method does nothing. The explorer is created on first use and otherwise re-pointed at
        ''' the new node and its Tag.
        ''' </summary>
        Public Sub RefreshMetaFieldGrid(ByVal oNode As Node)
            If oNode Is Nothing And FieldDesignerTree.SelectedNode IsNot Nothing Then
                oNode = FieldDesignerTree.SelectedNode
            End If

            If oNode IsNot Nothing Then
                If MetaFieldExplorer Is Nothing Then
                    MetaFieldExplorer = New Client.UserInterface.MetaField.MetaFieldExplorer(oNode.Tag, oNode, FieldDesignerTree)
                Else
                    MetaFieldExplorer.MetaFieldTreeNode = oNode
                    MetaFieldExplorer.Node = oNode.Tag
                End If

                MetaFieldExplorer.Dock = DockStyle.Fill
                Dim isExists As Boolean = False
                Dim control As Control
                ' Looks for an explorer already hosted in the document area; only the first one
                ' found is used.
                For Each tempControl As Control In DocumentAreaTableLayoutPanel.Controls
                    If TypeOf tempControl Is MetaFieldExplorer Then
                        isExists = True
                        control = tempControl
                        Exit For
                    End If
                Next
                ' For an explorer that is already hosted, CanGenerateEvent stays False while its
                ' node is set, the grid is reloaded and the control is shown. It is switched back
                ' to True only at the end.
                If isExists Then
                    DirectCast(control, MetaFieldExplorer).CanGenerateEvent = False
                    DirectCast(control, MetaFieldExplorer).Node = oNode.Tag
                    DirectCast(control, MetaFieldExplorer).RefreshGrid()
                    HideControls(control)
                    DirectCast(control, MetaFieldExplorer).Show()
                    DirectCast(control, MetaFieldExplorer).CanGenerateEvent = True
                Else
                    ' On first use the explorer goes into column 0, row 1 of the table layout. The
                    ' row selection is cleared while events are off, so no grid row starts out
                    ' selected.
                    DocumentAreaTableLayoutPanel.Controls.Add(MetaFieldExplorer, 0, 1)
                    HideControls(MetaFieldExplorer)
                    MetaFieldExplorer.CanGenerateEvent = False
                    MetaFieldExplorer.Show()
                    MetaFieldExplorer.MetaFieldTreeExplorerDataGridView.ClearSelection()
                    MetaFieldExplorer.CanGenerateEvent = True
                End If
            End If
        End Sub


        ''' <summary>
        ''' Nodes without a Tag are ignored. The explorer is created before the buttons are checked,
        ''' so later handlers find it even when the first selected node is not a field group. Field
        ''' groups load the grid and all other nodes go to ShowList.
        ''' </summary>
        Private Sub FieldDesignerTree_AfterNodeSelect(ByVal sender As Object, ByVal e As DevComponents.AdvTree.AdvTreeNodeEventArgs) Handles FieldDesignerTree.AfterNodeSelect
            If (Not e.Node Is Nothing) AndAlso (Not e.Node.Tag Is Nothing) Then
                If MetaFieldExplorer Is Nothing Then
                    MetaFieldExplorer = New Client.UserInterface.MetaField.MetaFieldExplorer(e.Node.Tag, e.Node, FieldDesignerTree)
                End If
                CheckRibbonFieldButtons(Nothing, e.Node)

                If TypeOf e.Node.Tag Is DesignerFieldGroupNode Then
                    RefreshMetaFieldGrid(e.Node)
                Else
                    ShowList(Enums.TreeType.MetaField, e.Node)
                End If
            End If
        End Sub


#End Region

#End Region

#End Region

        Private Sub ExitButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitButtonItem.Click
            Close()
        End Sub


        ''' <summary>
        ''' Picks one active tab from visibility, with the field tab winning when both are visible.
        ''' For example, both visible gives Field: the field panel is enabled and the form panel
        ''' disabled. Neither visible gives Unknown, which disables both panels.
        ''' </summary>
        Private Sub RibbonTab_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormDesignRibbonTabItem.VisibleChanged, FieldDesignRibbonTabItem.VisibleChanged
            Dim tempKey As CurrentRibbonTab = CurrentRibbonTab.Unknown

            If FieldDesignRibbonTabItem.Visible Then
                tempKey = CurrentRibbonTab.Field
            ElseIf FormDesignRibbonTabItem.Visible Then
                tempKey = CurrentRibbonTab.Form
            Else
                tempKey = CurrentRibbonTab.Unknown
            End If

            FieldDesignRibbonPanel.Enabled = tempKey = CurrentRibbonTab.Field
            FormDesignRibbonPanel.Enabled = tempKey = CurrentRibbonTab.Form
        End Sub

        ''' <summary>
        ''' Same rule keyed on the selected tab's Id: only the panel whose tab Id matches the
        ''' selected tab stays enabled.
        ''' </summary>
        Private Sub MainRibbonSelectedRibbonTabChanged()
            FieldDesignRibbonPanel.Enabled = MainRibbon.SelectedRibbonTabItem.Id = FieldDesignRibbonTabItem.Id
            FormDesignRibbonPanel.Enabled = MainRibbon.SelectedRibbonTabItem.Id = FormDesignRibbonTabItem.Id
        End Sub

        ''' <summary>
        ''' The sending tab's Checked state enables or disables its own panel, and a sender that is
        ''' not a RibbonTabItem throws. Checking a tab then clicks that designer's button and resets
        ''' the other designer's buttons. For example, checking the field tab raises the field
        ''' designer click and clears the form buttons.
        ''' </summary>
        Private Sub AllTab_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FormDesignRibbonTabItem.CheckedChanged, FieldDesignRibbonTabItem.CheckedChanged
            GetRibbonTabEnumItemByMainRibbonSelectedTab()
            Dim sendedRibbonTabItem As RibbonTabItem = TryCast(sender, RibbonTabItem)

            If (sendedRibbonTabItem IsNot Nothing) AndAlso (Not sendedRibbonTabItem.Checked) Then
                Dim tempPanel As RibbonPanel


                tempPanel = GetRibbonPanelByRibbonTabEnumItem(sendedRibbonTabItem)
                If (tempPanel IsNot Nothing) Then
                    tempPanel.Enabled = False
                End If

            ElseIf (sendedRibbonTabItem IsNot Nothing) AndAlso (sendedRibbonTabItem.Checked) Then
                Dim tempPanel As RibbonPanel

                tempPanel = GetRibbonPanelByRibbonTabEnumItem(sendedRibbonTabItem)
                If (tempPanel IsNot Nothing) Then
                    tempPanel.Enabled = True
                End If
            Else
                Throw New Exception("Error in AllTab_CheckedChanged (unknown ribbon tab")
            End If

            If sender Is FieldDesignRibbonTabItem AndAlso FieldDesignRibbonTabItem.Checked Then
                FieldDesignerButtonItem.RaiseClick()
                CheckRibbonFormButtons(Nothing, Nothing)
            ElseIf sender Is FormDesignRibbonTabItem AndAlso FormDesignRibbonTabItem.Checked Then
                FormDesignerButtonItem.RaiseClick()
                CheckRibbonFieldButtons(Nothing, Nothing)
            End If

        End Sub

        ''' <summary>
        ''' Matches by tab Id. Any other tab yields Nothing, which the caller skips.
        ''' </summary>
        Private Function GetRibbonPanelByRibbonTabEnumItem(ByVal ribbonTabEnumItem As RibbonTabItem) As RibbonPanel

            Select Case ribbonTabEnumItem.Id
                Case FieldDesignRibbonTabItem.Id
                    Return FieldDesignRibbonPanel

                Case FormDesignRibbonTabItem.Id
                    Return FormDesignRibbonPanel

                Case Else
                    Return Nothing
            End Select
        End Function

        ''' <summary>
        ''' Maps the main ribbon's selected tab to its enum value, with Unknown for any tab other
        ''' than the two designer tabs.
        ''' </summary>
        Private Function GetRibbonTabEnumItemByMainRibbonSelectedTab() As RibbonTabEnumItem
            Select Case MainRibbon.SelectedRibbonTabItem.Id
                Case FieldDesignRibbonTabItem.Id
                    Return RibbonTabEnumItem.FieldDesignRibbonTabItem

                Case FormDesignRibbonTabItem.Id
                    Return RibbonTabEnumItem.FormDesignRibbonTabItem

                Case Else
                    Return RibbonTabEnumItem.Unknown
            End Select
        End Function

#Region "Ribbon Right Button"
        ''' <summary>
        ''' A right-click on the ribbon, a panel or a strip pops up the context menu only when the
        ''' button's Tag holds True, and every such click then sets Tag to True. For example, after
        ''' the customize menu sets Tag to False, the next right-click shows nothing and re-arms the
        ''' flag, so the one after it pops up the menu.
        ''' </summary>
        Private Sub RibbonControlItems_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            If e.Button = Windows.Forms.MouseButtons.Right Then
                If (TypeOf sender Is RibbonControl) OrElse _
                  (TypeOf sender Is RibbonPanel) OrElse _
                  (TypeOf sender Is RibbonStrip) Then
                    If (TypeOf MainRibbonContextButtonItem.Tag Is Boolean) AndAlso (CType(MainRibbonContextButtonItem.Tag, Boolean)) Then
                        MainRibbonContextButtonItem.Popup(System.Windows.Forms.Cursor.Position)
                    End If

                    MainRibbonContextButtonItem.Tag = True
                End If
            End If
        End Sub

        ''' <summary>
        ''' Attaches the handler to the control and its direct children only; grandchildren are not
        ''' covered. Calling this twice for the same control makes the handler run twice per click.
        ''' </summary>
        Private Sub AssignHandlersForRibbonControls(ByVal control As Control)
            AddHandler control.MouseDown, AddressOf RibbonControlItems_MouseDown

            For Each tempControl As Control In control.Controls
                AddHandler tempControl.MouseDown, AddressOf RibbonControlItems_MouseDown
            Next
        End Sub
#End Region

        ''' <summary>
        ''' Checked mirrors the collapsed state: after collapsing, Expanded is False and the button
        ''' shows as checked.
        ''' </summary>
        Private Sub MinimizeRibbonButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MinimizeRibbonButtonItem.Click
            ' pressing the Minimize Button after menu opening by right click on the ribbon
            MainRibbon.Expanded = Not MainRibbon.Expanded
            MinimizeRibbonButtonItem.Checked = Not MainRibbon.Expanded
        End Sub

        Private Sub MainRibbon_BeforeCustomizeMenuPopup(ByVal sender As Object, ByVal e As RibbonCustomizeEventArgs) Handles MainRibbon.BeforeCustomizeMenuPopup
            If TypeOf e.ContextObject Is ButtonItem Then    ' opening of the context menu (customization menu) 
                ' Clears the flag so the ribbon's own right-click handler skips its popup while
                ' the customization menu opens.
                MainRibbonContextButtonItem.Tag = False
            End If

        End Sub

        ''' <summary>
        ''' Builds a set-default-form action for the focused grid's form item, or else for the
        ''' tree's selected node. The action stays Nothing when neither applies, and then nothing
        ''' executes. The form buttons are re-evaluated in every case.
        ''' </summary>
        Private Sub SetAsDefaultButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetAsDefaultButtonItem.Click
            Dim oaction As Client.ActionModel.ActionBase
            Const Job As Enums.Job = Enums.Job.SetDefaultForm
            If (Not MetaFormItem Is Nothing) AndAlso (Not MetaFormExplorer Is Nothing) AndAlso (MetaFormExplorer.MetaFormTreeExplorerDataGridView.Focused) Then

                oaction = New Client.ActionModel.DesignerAction()
                oaction.Tree = FormDesignerTree
                oaction.Explorer = MetaFormExplorer
                oaction.OpenerType = Client.ActionModel.Action.OpenerType.List
                oaction.Id = MetaFormItem.Id
                oaction.Type = Enums.NodeType.Form
                oaction.Name = MetaFormItem.ItemName
                ' In the grid branch, the parent id comes from the item's Type, while the parent
                ' type is always FormCategory.
                oaction.ParentId = MetaFormItem.Type
                oaction.ParentType = Enums.NodeType.FormCategory

            ElseIf Not FormDesignerTree.SelectedNode Is Nothing Then
                Dim remarkNodeData As NodeBase = CType(FormDesignerTree.SelectedNode.Tag, NodeBase)

                oaction = New Client.ActionModel.DesignerAction()
                oaction.Tree = FormDesignerTree
                oaction.Explorer = MetaFormExplorer
                oaction.OpenerType = Client.ActionModel.Action.OpenerType.Tree
                oaction.Id = remarkNodeData.Id
                oaction.Type = remarkNodeData.NodeType
                oaction.Name = remarkNodeData.Name
                oaction.ParentId = remarkNodeData.Parent
                oaction.ParentType = Enums.NodeType.FormCategory
            End If
            If oaction IsNot Nothing Then
                oaction.Job = Job
                Dim action = New Client.ActionModel.Action(oaction)
                action.Execute()
            End If
            CheckRibbonFormButtons(MetaFormItem, FormDesignerTree.SelectedNode)
        End Sub


        ''' <summary>
        ''' Wired to NewCompanyDesignButtonItem, and starts a design of FormType.Contact.
        ''' </summary>
        Private Sub NewContactDesignButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewCompanyDesignButtonItem.Click
            NewDesign(FormType.Contact)

        End Sub

        ''' <summary>
        ''' Wired to NewPersonDesignButtonItem, and starts a design of FormType.Company.
        ''' </summary>
        Private Sub NewPersonDesignButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewPersonDesignButtonItem.Click
            NewDesign(FormType.Company)
        End Sub

        Private Sub NewFormDataDesignButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewFormDataDesignButtonItem.Click
            NewDesign(FormType.Form)
        End Sub

        ''' <summary>
        ''' This handler and the other handlers without a Handles clause run only where they are
        ''' attached with AddHandler.
        ''' </summary>
        Private Sub NewDocumentButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs)
            NewDesign(FormType.Document)
        End Sub

        Private Sub NewFileButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs)
            NewDesign(FormType.File)
        End Sub

        Private Sub NewTemplateButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs)
            NewDesign(FormType.Template)
        End Sub

        Private Sub NewTaskButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs)
            NewDesign(FormType.Task)
        End Sub

        ''' <summary>
        ''' After the design is started, the button stays enabled only if the user holds the User
        ''' permission and no system user form exists yet. Once a system user form exists, the
        ''' button is disabled.
        ''' </summary>
        Private Sub NewUserDesignButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewUserDesignButtonItem.Click
            NewDesign(FormType.User)
            NewUserDesignButtonItem.Enabled = CommonFunctions.GeneralPermission.HasPermission(Enums.Function.User) AndAlso
                                              Not Model.MetaForms.Form.ExistUserForm(My.MyApplication.Provider, Enums.Designer.FormKind.System)
        End Sub

        Private Sub NewFormButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs)
            NewDesign(FormType.Form)
        End Sub
        Private Sub NewLetterMailingDesignButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewLetterMailingDesignButtonItem.Click
            NewDesign(FormType.LetterMailing)
        End Sub

        ''' <summary>
        ''' The form type's value is passed as the action Id, with node type FormCategory and a user
        ''' tag of "0". The action opens from the form tree with the NewDesign job.
        ''' </summary>
        Private Sub NewDesign(ByVal formType As FormType)
            Dim action As Client.ActionModel.ActionBase
            action = New Client.ActionModel.DesignerAction()
            action.Tree = FormDesignerTree
            action.Explorer = MetaFormExplorer
            action.OpenerType = Client.ActionModel.Action.OpenerType.Tree
            action.Id = formType
            action.Type = Enums.NodeType.FormCategory
            action.UserDefinedTag = 0.ToString()
            action.Job = Enums.Job.NewDesign
            Dim oAction2 = New Client.ActionModel.Action(action)
            oAction2.Execute()
        End Sub

        ''' <summary>
        ''' Any change of ribbon tab closes the feature ad.
        ''' </summary>
        Private Sub MainRibbon_SelectedRibbonTabChanged(ByVal sender As System.Object, _
          ByVal e As System.EventArgs) Handles MainRibbon.SelectedRibbonTabChanged
            Client.Common.MyApplication.CloseFeatureAd()
        End Sub

        ''' <summary>
        ''' Moving the form also closes the feature ad, which Shown anchors to the rules designer
        ''' button.
        ''' </summary>
        Private Sub MetaFormsExplorerForm_Move(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Move
            Client.Common.MyApplication.CloseFeatureAd()
        End Sub

        ''' <summary>
        ''' On first display the form buttons are evaluated with nothing selected, and the ribbon
        ''' and both panels are laid out and repainted. The rules feature ad appears only when both
        ''' the rules button and its bar are visible.
        ''' </summary>
        Private Sub MetaFormsExplorerForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
            CheckRibbonFormButtons(Nothing, Nothing)
            MainRibbon.RecalcLayout()
            MainRibbon.Refresh()
            FormDesignRibbonPanel.Refresh()
            FieldDesignRibbonPanel.Refresh()
            If RulesDesignerButtonItem.Visible AndAlso RulesDesignerRibbonBar.Visible Then
                Client.Common.MyApplication.ShowFeatureAd(Model.Feature.FeatureEnum.Rules, RulesDesignerButtonItem, Me)
            End If
        End Sub

        Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
            Close()
        End Sub

        ''' <summary>
        ''' Shown only while this form is visible; the remaining minutes fill the label's
        ''' placeholder.
        ''' </summary>
        Private Sub LicenseActivation_LicenseExpiresSoon(ByVal sender As Object, ByVal e As LicenseExpiresSoonEventArgs)
            If Visible Then
                MsgBox(Label.GetLabel("@Workflow_LicenseExpiresInMinutes", New String() {e.MinutesToGo.ToString()}),
                       MsgBoxStyle.Information)
            End If
        End Sub

        ''' <summary>
        ''' When visible, every open NewDesignerForm is marked SilentClose and closed before the
        ''' message appears and this form closes. When hidden, nothing happens.
        ''' </summary>
        Private Sub LicenseActivation_LicenseExpired(ByVal sender As Object, ByVal e As EventArgs)
            If Visible Then
                For Each form As form In Application.OpenForms
                    If TypeOf form Is NewDesignerForm Then
                        DirectCast(form, NewDesignerForm).SilentClose = True
                        form.Close()
                    End If
                Next

                MsgBox(Label.GetLabel("@Workflow_LicenseExpired"), MsgBoxStyle.Information)
                Close()
            End If
        End Sub

        ''' <summary>
        ''' Forwards the item id only when the form explorer exists and is visible; otherwise the
        ''' call has no effect.
        ''' </summary>
        Public Sub SelectGridItem(ByVal ItemId As Integer)
            If MetaFormExplorer IsNot Nothing AndAlso MetaFormExplorer.Visible Then
                MetaFormExplorer.SelectGridItem(ItemId)
            End If
        End Sub

        ''' <summary>
        ''' Same target choice as set-as-default: the focused grid's form item first, then the
        ''' tree's selected node. Here the job is ExportForm, and the form buttons are re-evaluated
        ''' afterwards.
        ''' </summary>
        Private Sub ExportButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportButtonItem.Click
            Dim oaction As Client.ActionModel.ActionBase
            Const Job As Enums.Job = Enums.Job.ExportForm
            If (Not MetaFormItem Is Nothing) AndAlso (Not MetaFormExplorer Is Nothing) AndAlso (MetaFormExplorer.MetaFormTreeExplorerDataGridView.Focused) Then

                oaction = New Client.ActionModel.DesignerAction()
                oaction.Tree = FormDesignerTree
                oaction.Explorer = MetaFormExplorer
                oaction.OpenerType = Client.ActionModel.Action.OpenerType.List
                oaction.Id = MetaFormItem.Id
                oaction.Type = Enums.NodeType.Form
                oaction.Name = MetaFormItem.ItemName
                oaction.ParentId = MetaFormItem.Type
                oaction.ParentType = Enums.NodeType.FormCategory

            ElseIf Not FormDesignerTree.SelectedNode Is Nothing Then
                Dim remarkNodeData As NodeBase = CType(FormDesignerTree.SelectedNode.Tag, NodeBase)

                oaction = New Client.ActionModel.DesignerAction()
                oaction.Tree = FormDesignerTree
                oaction.Explorer = MetaFormExplorer
                oaction.OpenerType = Client.ActionModel.Action.OpenerType.Tree
                oaction.Id = remarkNodeData.Id
                oaction.Type = remarkNodeData.NodeType
                oaction.Name = remarkNodeData.Name
                oaction.ParentId = remarkNodeData.Parent
                oaction.ParentType = Enums.NodeType.FormCategory
            End If
            If oaction IsNot Nothing Then
                oaction.Job = Job
                Dim oAction2 = New Client.ActionModel.Action(oaction)
                oAction2.Execute()
            End If
            CheckRibbonFormButtons(MetaFormItem, FormDesignerTree.SelectedNode)
        End Sub

#End Region

    End Class
End Namespace
