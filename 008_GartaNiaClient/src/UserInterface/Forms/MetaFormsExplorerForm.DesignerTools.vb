' Handles the designer explorer's ribbon commands: most handlers build a DesignerAction from the
' current selection, set a Job on it and pass it to Action.Execute. The target comes from the
' FormDesignerTree selection, from MetaFormItem when a group node shows the explorer grid with a
' selected row, or from the selected version row in LevelListView. The LevelListView selection
' handler turns the version-history buttons on and off, so which history handlers can be clicked
' depends on it. Other handlers open modal designer dialogs, create fixed field sets, check
' whether those fields exist, and bind hotkeys.
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.SuperGrid
Imports GartaNia.Client.ActionModel
Imports GartaNia.Client.Common
Imports GartaNia.Client.Events
Imports GartaNia.Client.Event
Imports GartaNia.Client.Handlers
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.UserInterface.AdminMenus
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.JobFlowDesigner
Imports GartaNia.Client.UserInterface.MetaForm
Imports GartaNia.Client.UserInterface.MetaFormSkinManager
Imports GartaNia.Client.UserInterface.RecordsRetentionGroups.DispositionForms.Designer.Layout.Write
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.HotKeys
Imports GartaNia.Fundamentals.Model.Jobs
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Settings
Namespace UserInterface.Forms
	Partial Public Class MetaFormsExplorerForm
		Inherits GartaNiaOffice2007RibbonForm
		Implements IHotKeysDefinable

#Region "Fields"

#End Region

#Region "Methods"
		''' <summary>
		''' The default target is Id 6 with type Form; it is replaced by the selected model form
		''' only when both SupportSubForms checks pass.
		''' </summary>
		Private Sub ImportButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ImportButtonItem.Click
			Dim actionInstance As New Client.ActionModel.DesignerAction() With {
				.Tree = FormDesignerTree,
				.Explorer = MetaFormExplorer,
				.OpenerType = Client.ActionModel.Action.OpenerType.NodeSelector,
				.Id = 6,
				.Type = NodeType.Form
			}
			If FormDesignerTree.SelectedNode IsNot Nothing Then
				If TypeOf (FormDesignerTree.SelectedNode.Tag) Is DesignerModelFormNode Then
					' Both the selected form's own type and FormType.Subform must support
					' subforms; if either check fails, the default target stays.
					If Form.SupportSubForms(DirectCast(FormDesignerTree.SelectedNode.Tag, DesignerModelFormNode).FormType) Then
						If Form.SupportSubForms(FormType.Subform) Then
							' Id and ParentId both get the selected node's Id, so the import is
							' placed under the selected form.
							actionInstance.Id = CType(FormDesignerTree.SelectedNode.Tag, DesignerModelFormNode).Id
							actionInstance.Type = NodeType.DesignerModelForm
							actionInstance.ParentId = CType(FormDesignerTree.SelectedNode.Tag, DesignerModelFormNode).Id
						End If
					End If
				End If
			End If
			' The Job is set after the selection branch, so every path runs the same import job.
			actionInstance.Job = Fundamentals.Enums.Job.ImportDmsformToLatestDesign
			Dim action As New Client.ActionModel.Action(actionInstance)
			action.Execute()
		End Sub
		''' <summary>
		''' Remove buttons are disabled for rows tagged with an AdvTree Node and enabled for the
		''' others. Preview and rollback change only in the enabled branch, so with no selection or
		''' a Node-tagged row they keep their previous state.
		''' </summary>
		Private Sub LevelListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LevelListView.SelectedIndexChanged
			If LevelListView.SelectedItems.Count > 0 Then
				If TypeOf LevelListView.SelectedItems(0).Tag Is DevComponents.AdvTree.Node Then
					RemoveHistoryButtonItem.Enabled = False
					RemoveOldDesignerVersionsButtonItem.Enabled = False
				Else
					RemoveHistoryButtonItem.Enabled = True
					RemoveOldDesignerVersionsButtonItem.Enabled = True
					' A missing IsNewDesign subitem counts as an old design. When the subitem is
					' present, its Text must parse as a Boolean, such as "True", or CBool throws.
					If Not LevelListView.SelectedItems(0).SubItems("IsNewDesign") Is Nothing AndAlso CBool(LevelListView.SelectedItems(0).SubItems("IsNewDesign").Text) Then
						PreviewSelectedVersionButtonItem.Enabled = True
						' Index 0 is the top row, and rollback to it is blocked; any lower row of
						' a new design enables rollback.
						If LevelListView.SelectedItems(0).Index = 0 Then
							RollbackToSelectedVersionButtonItem.Enabled = False
						Else
							RollbackToSelectedVersionButtonItem.Enabled = True
						End If
					Else
						PreviewSelectedVersionButtonItem.Enabled = False
						RollbackToSelectedVersionButtonItem.Enabled = False
					End If
				End If
			Else
				RemoveHistoryButtonItem.Enabled = False
				RemoveOldDesignerVersionsButtonItem.Enabled = False
			End If
		End Sub
		''' <summary>
		''' Two selections lead to execution: a group node with the grid visible and a row selected
		''' uses MetaFormItem, and a model form node uses the node itself. Any other selection, or
		''' no selection, runs nothing.
		''' </summary>
		Private Sub RemoveHistoryButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RemoveHistoryButtonItem.Click
			Dim actionInstance As ActionBase = New DesignerAction()
			actionInstance.Job = Fundamentals.Enums.Job.RemoveHistory

			If FormDesignerTree.SelectedNode IsNot Nothing Then
				' When a group node is selected but the grid is hidden or has no selected row,
				' this test fails and the ElseIf also fails, so nothing runs.
				If TypeOf FormDesignerTree.SelectedNode.Tag Is DesignerFormGroupNode AndAlso MetaFormExplorer.MetaFormTreeExplorerDataGridView.Visible AndAlso MetaFormExplorer.MetaFormTreeExplorerDataGridView.SelectedRows.Count > 0 Then
					If MetaFormItem IsNot Nothing Then

						actionInstance.Tree = FormDesignerTree
						actionInstance.Explorer = MetaFormExplorer
						actionInstance.OpenerType = Client.ActionModel.Action.OpenerType.Grid
						actionInstance.Id = MetaFormItem.Id
						actionInstance.Type = NodeType.DesignerModelForm
						actionInstance.Name = MetaFormItem.ItemName
						actionInstance.ParentId = MetaFormItem.ParentId

						Dim action = New Client.ActionModel.Action(actionInstance)
						action.Execute()
					End If
				ElseIf TypeOf FormDesignerTree.SelectedNode.Tag Is DesignerModelFormNode Then
					' The node's own NodeType is sent here, while the grid route always sends
					' DesignerModelForm.
					Dim form As NodeBase = CType(FormDesignerTree.SelectedNode.Tag, NodeBase)

					actionInstance.Tree = FormDesignerTree
					actionInstance.Explorer = MetaFormExplorer
					actionInstance.OpenerType = Client.ActionModel.Action.OpenerType.Grid
					actionInstance.Id = form.Id
					actionInstance.Type = form.NodeType
					actionInstance.Name = form.Name
					actionInstance.ParentId = form.Parent

					Dim action = New Client.ActionModel.Action(actionInstance)
					action.Execute()
				End If
			End If
		End Sub
		''' <summary>
		''' Uses the same routing as RemoveHistoryButtonItem_Click with a different Job, so a change
		''' to either selection rule must be made in both handlers.
		''' </summary>
		Private Sub RemoveOldDesignerVersionsButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RemoveOldDesignerVersionsButtonItem.Click
			Dim actionInstance As ActionBase = New DesignerAction()
			actionInstance.Job = Fundamentals.Enums.Job.RemoveHistoryDesignerVersions

			If FormDesignerTree.SelectedNode IsNot Nothing Then
				If TypeOf FormDesignerTree.SelectedNode.Tag Is DesignerFormGroupNode AndAlso MetaFormExplorer.MetaFormTreeExplorerDataGridView.Visible AndAlso MetaFormExplorer.MetaFormTreeExplorerDataGridView.SelectedRows.Count > 0 Then
					If MetaFormItem IsNot Nothing Then

						actionInstance.Tree = FormDesignerTree
						actionInstance.Explorer = MetaFormExplorer
						actionInstance.OpenerType = Client.ActionModel.Action.OpenerType.Grid
						actionInstance.Id = MetaFormItem.Id
						actionInstance.Type = NodeType.DesignerModelForm
						actionInstance.Name = MetaFormItem.ItemName
						actionInstance.ParentId = MetaFormItem.ParentId

						Dim action = New Client.ActionModel.Action(actionInstance)
						action.Execute()
					End If
				ElseIf TypeOf FormDesignerTree.SelectedNode.Tag Is DesignerModelFormNode Then
					Dim form As NodeBase = CType(FormDesignerTree.SelectedNode.Tag, NodeBase)

					actionInstance.Tree = FormDesignerTree
					actionInstance.Explorer = MetaFormExplorer
					actionInstance.OpenerType = Client.ActionModel.Action.OpenerType.Grid
					actionInstance.Id = form.Id
					actionInstance.Type = form.NodeType
					actionInstance.Name = form.Name
					actionInstance.ParentId = form.Parent

					Dim action = New Client.ActionModel.Action(actionInstance)
					action.Execute()
				End If
			End If
		End Sub
		''' <summary>
		''' Sends the selected row's version to the preview job as a two-string Value. The second
		''' string reports whether the row is not the top one.
		''' </summary>
		Private Sub PreviewSelectedVersionButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PreviewSelectedVersionButtonItem.Click
			Dim actionInstance As ActionBase = Nothing
			Dim job As Fundamentals.Enums.Job = Fundamentals.Enums.Job.ViewHistoryStructure

			If FormDesignerTree.SelectedNode IsNot Nothing Then
				If TypeOf FormDesignerTree.SelectedNode.Tag Is DesignerModelFormNode Then
					If LevelListView.Visible Then
						If LevelListView.SelectedItems.Count > 0 Then
							actionInstance = New DesignerAction()
							Dim [node] As NodeBase = CType(FormDesignerTree.SelectedNode.Tag, NodeBase)

							actionInstance.Tree = FormDesignerTree
							actionInstance.Explorer = MetaFormExplorer
							actionInstance.OpenerType = Client.ActionModel.Action.OpenerType.Grid
							actionInstance.Id = [node].Id
							actionInstance.Type = [node].NodeType
							actionInstance.Name = [node].Name
							actionInstance.ParentId = [node].Parent
							' Example: selecting the second row with Version "3" gives {"3",
							' "True"}; selecting the top row gives {its version, "False"}.
							actionInstance.Value = New String() {LevelListView.SelectedItems(0).SubItems("Version").Text, (LevelListView.SelectedItems(0).Index <> 0).ToString()}
						End If
					End If
				End If
			End If

			' actionInstance stays Nothing unless every nested check passed, and in that case no
			' job is run.
			If actionInstance IsNot Nothing Then
				actionInstance.Job = job

				Dim action = New Client.ActionModel.Action(actionInstance)
				action.Execute()
			End If
		End Sub
		''' <summary>
		''' Follows the same selection checks as the preview handler, but Value is a single Integer
		''' version number.
		''' </summary>
		Private Sub RollbackToSelectedVersionButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RollbackToSelectedVersionButtonItem.Click
			Dim actionInstance As ActionBase = Nothing
			Dim job As Fundamentals.Enums.Job = Fundamentals.Enums.Job.RollbackHistory

			If FormDesignerTree.SelectedNode IsNot Nothing Then
				If TypeOf FormDesignerTree.SelectedNode.Tag Is DesignerModelFormNode Then
					If LevelListView.Visible Then
						If LevelListView.SelectedItems.Count > 0 Then
							actionInstance = New DesignerAction()
							Dim [node] As NodeBase = CType(FormDesignerTree.SelectedNode.Tag, NodeBase)

							actionInstance.Tree = FormDesignerTree
							actionInstance.Explorer = MetaFormExplorer
							actionInstance.OpenerType = Client.ActionModel.Action.OpenerType.Grid
							actionInstance.Id = [node].Id
							actionInstance.Type = [node].NodeType
							actionInstance.Name = [node].Name
							actionInstance.ParentId = [node].Parent
							' CInt converts the Version text and throws if it is not numeric; for
							' example, "5" becomes 5.
							actionInstance.Value = CInt(LevelListView.SelectedItems(0).SubItems("Version").Text)
						End If
					End If
				End If
			End If

			If actionInstance IsNot Nothing Then
				actionInstance.Job = job

				Dim action = New Client.ActionModel.Action(actionInstance)
				action.Execute()
			End If
		End Sub
		Private Sub SkinManagerButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SkinManagerButtonItem.Click
			Dim template As New MetaFormSkinManagerForm()
			template.ShowDialog()
		End Sub
		Private Sub RulesDesignerButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RulesDesignerButtonItem.Click
			' The feature ad is closed before the modal rules designer opens.
			MyApplication.CloseFeatureAd()

			Dim ruleDesigner As New MetaFormRulesDesignerForm()
			ruleDesigner.ShowDialog()
		End Sub
		''' <summary>
		''' Creates the fields through the application provider, confirms with a message, then hides
		''' the button so it cannot be used again while the form stays open.
		''' </summary>
		Private Sub AddStateArchiveFieldsButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddStateArchiveFieldsButtonItem.Click
			Field.CreateStateArchiveFields(MyApplication.Provider)
			MyApplication.MsgBox(Label.GetLabel("@General_SAFieldsCreatedSuccessfully"), MsgBoxStyle.OkOnly, Nothing, Nothing, "")
			AddStateArchiveFieldsButtonItem.Visible = False
		End Sub
		Private Sub AddMailRoomFieldsButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddMailRoomFieldsButtonItem.Click
			Field.CreateMailRoomFields(MyApplication.Provider)
			MyBase.MsgBox(Label.GetLabel("@MailRoom_FieldsCreated"), MsgBoxStyle.OkOnly, Nothing, Nothing)
			AddMailRoomFieldsButtonItem.Visible = False
		End Sub
		''' <summary>
		''' Returns True only when all four required names appear among the loaded
		''' StateArchiveLookup and Text fields. Names are compared in lowercase, so differences in
		''' case do not matter.
		''' </summary>
		Private Function IsStateArchiveFieldsExists() As Boolean
			Dim objList As GartaNiaObjectList(Of Field) = Field.LoadByType(MyApplication.Provider, BaseFieldType.StateArchiveLookup)
			objList.AddRange(Field.LoadByType(MyApplication.Provider, BaseFieldType.Text))

			Dim fieldNames As List(Of String) = objList.Select(Function(s) s.Name.ToLower()).ToList()
			Dim allStateArchiveFieldNames As New List(Of String) From {"submissioninformation", "systeminformation", "operationalinformation", "contextdocumentationorder"}

			' Intersect removes duplicates, so a count equal to the list's four entries means each
			' name is present. Example: if only three of the names exist, the count is 3, not 4,
			' and the result is False.
			Return allStateArchiveFieldNames.Intersect(fieldNames).Count = allStateArchiveFieldNames.Count
		End Function

		''' <summary>
		''' Scans the loaded Tags fields for one named scannoteoperator, ignoring case, and returns
		''' on the first match.
		''' </summary>
		Private Function IsMailRoomFieldsExists() As Boolean
			Dim objList As GartaNiaObjectList(Of Field) = Field.LoadByType(MyApplication.Provider, BaseFieldType.Tags)
			For Each fld As Field In objList
				' The non-short-circuit And evaluates both comparisons for every field.
				If fld.Type = BaseFieldType.Tags And fld.Name.ToLower() = "scannoteoperator" Then
					Return True
				End If
			Next

			Return False
		End Function
		''' <summary>
		''' Both property buttons are bound to the same FieldProperties hotkey action.
		''' </summary>
		Public Sub SetHotKeys() Implements IHotKeysDefinable.SetHotKeys
			HotKeysManager.SetShortCut(FieldPropertyButtonItem, HotKey.HotKeyAction.FieldProperties)
			HotKeysManager.SetShortCut(PropertiesButtonItem, HotKey.HotKeyAction.FieldProperties)
		End Sub

#End Region

#Region "Enums"

		''' <summary>
		''' Underlying type is Long; FieldDesignRibbonTabItem is implicitly 0,
		''' FormDesignRibbonTabItem is implicitly 1, and Unknown is set to -1.
		''' </summary>
		Private Enum RibbonTabEnumItem As Long

			FieldDesignRibbonTabItem
			FormDesignRibbonTabItem

			Unknown = -1

		End Enum
		''' <summary>
		''' Uses the default Integer base, with Field as 0, Form as 1 and Unknown as -1.
		''' </summary>
		Private Enum CurrentRibbonTab
			Field
			Form

			Unknown = -1
		End Enum

#End Region
	End Class
End Namespace
