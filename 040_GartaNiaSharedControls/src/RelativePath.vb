' A user control for editing a relative path: a root node picked in a selection dialog or loaded
' from a stored node type and record id, a number of levels to go up, and an ordered list of path
' items shown in a grid. The grid is bound to the item list through PathItemListBindingSource, and
' CellValueNeeded supplies the text for its name, type and project type columns. Add and edit open
' a modal PathItemForm; on OK the list is changed, the binding is reset and ValueChanged is
' raised. RootNodeType and RootRecordId should be set before the control loads, so that Load can
' resolve the root node. Once a root node is resolved, the level spinner is disabled; clearing the
' root enables it again.
Option Compare Text
Option Strict On
Option Explicit On

Public Class RelativePath

#Region "Class members"
	''' <summary>
	''' Backing list for PathItemList. It stays Nothing until the setter runs, which is why
	''' PathItemListIsEmpty tests for Nothing.
	''' </summary>
	Private _PathItemList As GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.PathItemList
	''' <summary>
	''' Root node type stored as a plain integer and cast to NodeType when the node is resolved. It
	''' is 0 after the root is cleared.
	''' </summary>
	Private _RootNodeType As Integer
	''' <summary>
	''' Record id of the root object. 0 means no root, and SetSelectedNode returns at once for it.
	''' </summary>
	Private _RootRecordId As Integer
	''' <summary>
	''' Cached root node. Load and the "..." button only resolve it from RootNodeType and
	''' RootRecordId while it is Nothing.
	''' </summary>
	Private _SelectedNode As GartaNia.Fundamentals.Model.Nodes.NodeBase
#End Region

#Region "Delegates and Events"

	''' <summary>
	''' Raised after an item is added, edited or deleted, and on every change of the level spinner.
	''' </summary>
	Public Event ValueChanged()
#End Region

#Region "Properties"
	''' <summary>
	''' Returns True if PathItemList is a null reference or contains no items 
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	<System.ComponentModel.Browsable(False)> _
		<System.Xml.Serialization.XmlIgnore()> _
		<System.ComponentModel.DesignerSerializationVisibilityAttribute( _
				System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
		Public ReadOnly Property PathItemListIsEmpty() As Boolean
		Get
			' OrElse short-circuits, so Count is never read on a Nothing list.
			Return PathItemList Is Nothing OrElse PathItemList.Count = 0
		End Get
	End Property
	<System.ComponentModel.Browsable(False)> _
		<System.Xml.Serialization.XmlIgnore()> _
		<System.ComponentModel.DesignerSerializationVisibilityAttribute( _
				System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
		Public Property PathItemList() As GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.PathItemList
		Get
			Return _PathItemList
		End Get
		Set(ByVal Value As GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.PathItemList)
			_PathItemList = Value
			If _PathItemList Is Nothing Then
				' A Nothing value is replaced by a new empty list, so after any assignment the
				' property and the binding source always hold a list.
				_PathItemList = New GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.PathItemList
			End If
			' Pointing the binding source at the new list makes the grid show it, because the grid
			' is bound to this binding source.
			Me.PathItemListBindingSource.DataSource = _PathItemList
		End Set
	End Property
	<System.ComponentModel.Browsable(False)> _
	<System.Xml.Serialization.XmlIgnore()> _
	<System.ComponentModel.DesignerSerializationVisibilityAttribute( _
			System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public Property LevelsUpCount() As Integer
		Get
			' NumericUpDown.Value is a Decimal. CInt rounds it to the nearest integer, with halves
			' going to the even number.
			Return CInt(Me.LevelNumericUpDown.Value)
		End Get
		Set(ByVal Value As Integer)
			' NumericUpDown throws ArgumentOutOfRangeException for a value outside its Minimum and
			' Maximum. A changed value also raises ValueChanged through
			' LevelNumericUpDown_ValueChanged.
			Me.LevelNumericUpDown.Value = Value
		End Set
	End Property

	''' <summary>
	''' Gets or sets the label "Go up x levels..." text value
	''' </summary>
	''' <value>String value</value>
	''' <returns>String value</returns>
	''' <remarks></remarks>
	Public Property GoUpLevelLabel() As String
		Get
			Return Me.GoUpLabelX.Text
		End Get
		Set(ByVal Value As String)
			Me.GoUpLabelX.Text = Value
		End Set
	End Property

	''' <summary>
	''' Gets or sets type of the root node
	''' </summary>
	''' <value>Type of the root node</value>
	''' <returns>Type of the root node</returns>
	<System.ComponentModel.Browsable(False)>
	<System.Xml.Serialization.XmlIgnore()>
	<System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
	Public Property RootNodeType() As Integer
		Get
			Return _RootNodeType
		End Get
		Set(ByVal Value As Integer)
			_RootNodeType = Value
		End Set
	End Property

	''' <summary>
	''' Gets or sets ID of the GartaNia object - root of the relative path
	''' </summary>
	''' <value>ID of the GartaNia object - root of the relative path</value>
	''' <returns>ID of the GartaNia object - root of the relative path</returns>
	<System.ComponentModel.Browsable(False)>
	<System.Xml.Serialization.XmlIgnore()>
	<System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
	Public Property RootRecordId() As Integer
		Get
			Return _RootRecordId
		End Get
		Set(ByVal Value As Integer)
			_RootRecordId = Value
		End Set
	End Property


	''' <summary>
	''' Gets or sets Node object - root of the relative path
	''' </summary>
	''' <value>Node object - root of the relative path</value>
	''' <returns>Node object - root of the relative path</returns>
	Private Property SelectedNode() As GartaNia.Fundamentals.Model.Nodes.NodeBase
		Get
			Return _SelectedNode
		End Get

		Set(ByVal Value As GartaNia.Fundamentals.Model.Nodes.NodeBase)
			_SelectedNode = Value
		End Set
	End Property
#End Region

#Region "Event-Handlers"
	''' <summary>
	''' Loads the control
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Private Sub RelativePath_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
			Handles MyBase.Load
		' In the designer, labels, binding and database lookups are skipped.
		If Not Me.DesignMode Then
			FillLabels()
			' Automatic columns are turned off, so only the predefined columns appear and their
			' text comes from CellValueNeeded.
			Me.PathDataGridViewX.AutoGenerateColumns = False
			Me.PathDataGridViewX.DataSource = Me.PathItemListBindingSource
			If Me.SelectedNode Is Nothing Then
				' With RootRecordId 0 this loads nothing, so the root box stays empty and the
				' spinner stays enabled. An unsupported node type throws from here.
				SetSelectedNode(CType(Me.RootNodeType, GartaNia.Fundamentals.Enums.NodeType), Me.RootRecordId)
				If Not Me.SelectedNode Is Nothing Then
					Me.RootPathTextBoxX.Text = Me.SelectedNode.Name
					Me.LevelNumericUpDown.Enabled = False
				End If
			End If
		End If
	End Sub

	Private Sub PathDataGridViewX_CellValueNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValueEventArgs) _
			Handles PathDataGridViewX.CellValueNeeded
		' Row indexes at or past the list count, such as a grid row with no list item behind it,
		' get no value.
		If e.RowIndex < Me.PathItemListBindingSource.Count Then
			Dim PathItem As GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.PathItem = _
					CType(Me.PathItemListBindingSource.Item(e.RowIndex), GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.PathItem)
			If Not PathItem Is Nothing Then
				' Under Option Compare Text these column name comparisons ignore case.
				If Me.PathDataGridViewX.Columns(e.ColumnIndex).Name = "NameColumn" Then
					e.Value = PathItem.Name
				End If
				If Me.PathDataGridViewX.Columns(e.ColumnIndex).Name = "TypeColumn" Then
					' The node type is turned into a table id, and the localized label for that id
					' is shown.
					e.Value = Fundamentals.EnumValueToLabel.EnumValueToString(My.Application.Provider, Fundamentals.Enums.Convert.NodeTypeToTableId(PathItem.ItemType))
				End If
				If Me.PathDataGridViewX.Columns(e.ColumnIndex).Name = "ProjectTypeColumn" Then
					' The file type is loaded by id each time the cell value is needed. If none is
					' found, the cell is left empty.
					Dim FileType As Fundamentals.Model.FileType = GartaNia.Fundamentals.Model.FileType.LoadById(My.Application.Provider, PathItem.ProjectTypeId)
					If Not FileType Is Nothing Then
						e.Value = FileType.Name
					End If
				End If
			End If
		End If

	End Sub

	Private Sub PathItemListBindingSource_CurrentChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
			Handles PathItemListBindingSource.CurrentChanged
		' Edit and Delete are enabled only while a current item exists, so an empty list disables
		' both.
		Me.EditButtonItem.Enabled = Me.PathItemListBindingSource.Current IsNot Nothing
		Me.DeleteButtonItem.Enabled = Me.PathItemListBindingSource.Current IsNot Nothing
	End Sub


	Private Sub PathDataGridViewX_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
			Handles PathDataGridViewX.CellDoubleClick
		EditItem()
	End Sub

	Private Sub PathDataGridViewX_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
			Handles PathDataGridViewX.GotFocus
		' Adding hot keys
		Client.UserInterface.Forms.HotKeysManager.SetShortCut(Me.AddButtonItem, Fundamentals.Model.HotKeys.HotKey.HotKeyAction.AddNewItem)
		' The shortcuts are bound only while the grid has focus, and LostFocus clears them again.
		Client.UserInterface.Forms.HotKeysManager.SetShortCut(Me.EditButtonItem, Fundamentals.Model.HotKeys.HotKey.HotKeyAction.EditSelectedItem)
		Client.UserInterface.Forms.HotKeysManager.SetShortCut(Me.DeleteButtonItem, Fundamentals.Model.HotKeys.HotKey.HotKeyAction.Delete)
	End Sub

	Private Sub PathDataGridViewX_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
			Handles PathDataGridViewX.LostFocus
		' Removing hotkeys
		Me.AddButtonItem.Shortcuts.Clear()
		' Clearing the shortcuts keeps the add, edit and delete hot keys from acting while focus
		' is elsewhere.
		Me.EditButtonItem.Shortcuts.Clear()
		Me.DeleteButtonItem.Shortcuts.Clear()
	End Sub


	Private Sub EditButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
			Handles EditButtonItem.Click
		EditItem()
	End Sub

	Private Sub DeleteButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
			Handles DeleteButtonItem.Click
		' Position is -1 when the list is empty, so there is nothing to delete.
		If Me.PathItemListBindingSource.Position >= 0 Then
			If Client.Common.MyApplication.MsgBox(GartaNia.Fundamentals.Label.GetLabel("@General_ConfirmItemDelete"), MsgBoxStyle.YesNo, GartaNia.Fundamentals.Label.GetLabel("@Journal_DeleteItem"), Nothing, "") = MsgBoxResult.Yes Then
				' The current item is removed by reference. ResetBindings then makes the grid
				' re-read the list.
				Me.PathItemList.Remove(CType(Me.PathItemListBindingSource.Current, GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.PathItem))
				PathItemListBindingSource.ResetBindings(False)
				RaiseEvent ValueChanged()
			End If
		End If
	End Sub

	Private Sub AddButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
			Handles AddButtonItem.Click
		Dim fm As New PathItemForm
		fm.PathItem = New GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.PathItem
		' The new item gets its index before the dialog opens. Cancelling discards the item
		' without touching the list; OK appends it at the end.
		fm.PathItem.ItemIndex = GetNextIndex()
		If fm.ShowDialog = Windows.Forms.DialogResult.OK Then
			Me.PathItemList.Add(fm.PathItem)
			PathItemListBindingSource.ResetBindings(False)
			RaiseEvent ValueChanged()
		End If
	End Sub

#End Region

#Region "Methods"
	''' <summary>
	''' Fills labels of the contols with localization labels
	''' </summary>
	''' <remarks></remarks>
	Private Sub FillLabels()
		Me.GoUpLabelX.Text = Fundamentals.Label.GetLabel("@Workflow_GoUpXLevelsBeforeMove")
		Me.DefineRootLabelX.Text = Fundamentals.Label.GetLabel("@General_DefineRoot")
		Me.AddButtonItem.Text = Fundamentals.Label.GetLabel("@General_Add")
		Me.EditButtonItem.Text = Fundamentals.Label.GetLabel("@General_Edit")
		Me.DeleteButtonItem.Text = Fundamentals.Label.GetLabel("@General_Delete")
		Me.RelativeGroupPanel.Text = Fundamentals.Label.GetLabel("@Workflow_RelativePath")
		Me.AddButtonItem.Tooltip = Fundamentals.Label.GetLabel("@General_Add")
		Me.DeleteButtonItem.Tooltip = Fundamentals.Label.GetLabel("@General_Delete")
		Me.EditButtonItem.Tooltip = Fundamentals.Label.GetLabel("@General_Edit")

		Me.NameColumn.HeaderText = Fundamentals.Label.GetLabel("@Log_ItemName")
		Me.TypeColumn.HeaderText = Fundamentals.Label.GetLabel("@General_ItemType")
		Me.ProjectTypeColumn.HeaderText = Fundamentals.Label.GetLabel("@FileType_FileType")
	End Sub


	''' <summary>
	''' Shared by the Edit button and a double-click on a cell, so both follow the same edit path.
	''' </summary>
	Private Sub EditItem()
		If Me.PathItemListBindingSource.Position >= 0 Then
			Dim SelectedItem As GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.PathItem = CType(Me.PathItemListBindingSource.Current, GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.PathItem)
			Dim fm As New PathItemForm
			' The dialog edits a clone, so Cancel leaves the stored item untouched.
			fm.PathItem = CType(SelectedItem.Clone, GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.PathItem)
			If fm.ShowDialog = Windows.Forms.DialogResult.OK Then
				Dim Index As Integer = Me.PathItemList.IndexOf(SelectedItem)
				Me.PathItemList.Remove(SelectedItem)
				' On OK the clone takes the original's position. For example, an item at position
				' 2 is removed, and the edited copy is inserted back at 2, so the list order is
				' kept.
				Me.PathItemList.Insert(Index, fm.PathItem)
				PathItemListBindingSource.ResetBindings(False)
				RaiseEvent ValueChanged()
			End If
		End If
	End Sub

	''' <summary>
	''' Gets next available index in the list
	''' </summary>
	''' <returns>Next available index</returns>
	''' <remarks></remarks>
	Private Function GetNextIndex() As Integer
		' An empty list yields 0. Otherwise this returns one more than the largest ItemIndex
		' present. For example, indexes 1, 3 and 2 give 4.
		Dim Index As Integer = 0
		For i As Integer = 0 To Me.PathItemList.Count - 1
			Index = Math.Max(Index, Me.PathItemList(i).ItemIndex + 1)
		Next

		Return Index
	End Function

	''' <summary>
	''' Raises ValueChanged event
	''' </summary>
	Private Sub LevelNumericUpDown_ValueChanged(sender As Object, e As EventArgs) Handles LevelNumericUpDown.ValueChanged
		' Fires for user changes and for changes made through LevelsUpCount alike.
		RaiseEvent ValueChanged()
	End Sub


	''' <summary>
	''' Handles click on the "..." button. Opening select dialog
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Private Sub ButtonX1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonX1.Click
		If Me.SelectedNode Is Nothing Then
			' The root is resolved from the stored values first, so the dialog can start from the
			' current root.
			SetSelectedNode(CType(Me.RootNodeType, GartaNia.Fundamentals.Enums.NodeType), Me.RootRecordId)
		End If
		Dim Node As Fundamentals.Model.Nodes.NodeBase = GartaNia.Client.UserInterface.Dialogs.SelectGartaNiaItem.PromptForCreateFileLocation(Me.SelectedNode)
		' A Nothing result leaves the root and the spinner as they were.
		If Not Node Is Nothing Then
			Me.SelectedNode = Node
			Me.RootPathTextBoxX.Text = Me.SelectedNode.Name
			Me.RootNodeType = CInt(Me.SelectedNode.NodeType)
			' The stored type and id are kept in step with the chosen node, so reading
			' RootNodeType and RootRecordId returns the new root.
			Me.RootRecordId = Me.SelectedNode.GetGartaNiaObjectId()
			Me.LevelNumericUpDown.Enabled = False
		End If
	End Sub

	''' <summary>
	''' Sets selected node by NodeType and RecordId
	''' </summary>
	''' <param name="nodeType"></param>
	''' <param name="id"></param>
	''' <remarks></remarks>
	Public Sub SetSelectedNode(ByVal nodeType As Fundamentals.Enums.NodeType, ByVal id As Integer)
		' Id 0 means no root, and SelectedNode is left unchanged.
		If id = 0 Then Exit Sub
		' Each supported type loads its model object by id and wraps it in the matching node
		' class. If the load returns Nothing, SelectedNode keeps its previous value.
		Select Case nodeType
			Case Fundamentals.Enums.NodeType.File
				Dim File As Fundamentals.Model.File = Fundamentals.Model.File.LoadById(My.Application.Provider, id, False, False, True, True, False, False)
				If File IsNot Nothing Then
					Me.SelectedNode = Fundamentals.Model.Nodes.File.Create(File)
				End If
			Case Fundamentals.Enums.NodeType.FileFolder
				Dim oFileFolder As Fundamentals.Model.FileFolder = Fundamentals.Model.FileFolder.LoadById(My.Application.Provider, id, False)
				If oFileFolder IsNot Nothing Then
					Me.SelectedNode = Fundamentals.Model.Nodes.FileFolder.Create(oFileFolder)
				End If
			Case Fundamentals.Enums.NodeType.OUnit
				Dim oOU As Fundamentals.Model.OrganizationalUnit = Fundamentals.Model.OrganizationalUnit.LoadById(My.Application.Provider, id, False)
				If oOU IsNot Nothing Then
					Me.SelectedNode = Fundamentals.Model.Nodes.OU.Create(oOU)
				End If
			Case Fundamentals.Enums.NodeType.OUnitFolder
				Dim oFolder As Fundamentals.Model.OUFolder = Fundamentals.Model.OUFolder.LoadById(My.Application.Provider, id, False)
				If oFolder IsNot Nothing Then
					Me.SelectedNode = Fundamentals.Model.Nodes.OUFolder.Create(oFolder)
				End If
			Case Fundamentals.Enums.NodeType.FormFolder
				Dim oFormFolder As Fundamentals.Model.WFForm.FormFolder = Fundamentals.Model.WFForm.FormFolder.LoadById(My.Application.Provider, id)
				If oFormFolder IsNot Nothing Then
					Me.SelectedNode = Fundamentals.Model.Nodes.FormFolder.Create(oFormFolder)
				End If
			Case Else
				' Any other node type throws. The exception reaches Load or the "..." button click
				' handler, whichever called this.
				Throw New NotImplementedException(String.Format("{0} node type is not supported as Destination property", nodeType.ToString))
		End Select
	End Sub

	Private Sub DeleteRootButtonX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteRootButtonX.Click
		' Resetting the id to 0 returns the control to the no-root state, so the next Load or
		' "..." click resolves nothing from the old values. The spinner is enabled again so a
		' level count can be entered.
		Me.RootRecordId = 0
		Me.RootNodeType = 0
		Me.SelectedNode = Nothing
		Me.RootPathTextBoxX.Text = String.Empty
		Me.LevelNumericUpDown.Enabled = True
	End Sub
#End Region

End Class
