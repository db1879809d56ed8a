' Provides a grid editor for building a workflow condition. Each row holds an object type, a
' field, an operator, a value and an And/Or link, and most of these are chosen from context menus
' that write the picked ComboItem into the current cell. Rows can be bundled into at most four
' groups; each group is a flag in the row's Tag and is shown by background color. GetCondition
' walks the filled rows and joins their condition strings, with parentheses around groups and
' And/Or codes between rows, in plain or VB syntax. Each edit triggers an adjustment of the next
' column, then a refresh of the preview and the buttons. The grid round-trips through XML, and a
' loaded instance gets its VB flag before Initialize, because Initialize builds the menus that the
' row-added handler needs.
Option Compare Text
Option Explicit On

Imports System.ComponentModel
Imports System.Text
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Status
Imports System.Xml
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.Editors
Imports GartaNia.ADODBApi
Imports GartaNia.Client.Methods
Imports GartaNia.Client.SetMetaFormFieldListEditor
Imports GartaNia.Client.UserInterface
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Date
Imports GartaNia.Client.UserInterface.Workflow
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Config.GartaNiaObjectCache
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Enums.Workflow
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.MicrosoftOfficeProperty
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.InterfaceExtensions
Imports GartaNia.SharedControls.Workflow
Imports GartaNia.SharedControls.Workflow.WorkflowActivities
Imports MissingMember = System.Reflection.Missing
Imports ADOC = GartaNia.Client.Database.ADO_Connection

Namespace Workflow
Public Partial Class WorkflowConditionGenerator
    Inherits GreedWithMenu
    Implements IObjectWithMenu

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Hands the designer-created grid and its context menu to the base class fields. This must
        ' come after InitializeComponent, because those controls do not exist before it runs.
        Me._DataGrid = Me.DataGridViewX
        Me._DataGridContextMenu = Me.GridContextMenuStrip
        ' Add any initialization after the InitializeComponent() call.

    End Sub

#Region "Fields"

    ''' <summary>
    ''' Background colors for the four row groups, returned by GetGroupColor. Ungrouped rows are
    ''' painted white.
    ''' </summary>
    Private _GroupColor1 As Color = Color.LightSalmon
    Private _GroupColor2 As Color = Color.LightGreen
    Private _GroupColor3 As Color = Color.Gold
    Private _GroupColor4 As Color = Color.LightSkyBlue
    ''' <summary>
    ''' When True, the condition text, the And/Or codes and the workflow-property menu use the VB
    ''' variant. It must be set before Initialize, because RenderMenuForGrid reads it only once.
    ''' </summary>
    Private _GenerateVBCondition As Boolean = False
#End Region

#Region "Properties"

    Public ReadOnly Property Condition As String
        Get
            ' The condition is rebuilt from the grid on every read, so the preview box and the XML
            ' condition attribute always follow the current rows.
            Return GetCondition()
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the MenuLoader object which will be used to get contextual menu items.
    ''' </summary>
    ''' <value>The MenuLoader object.</value>
    ''' <returns>The MenuLoader object.</returns>
    Public Shadows Property MenuLoader As MenuLoader
        Get
            Return CType(MyBase.MenuLoader, MenuLoader)
        End Get
        Set(value As MenuLoader)
            MyBase.MenuLoader = value
        End Set
    End Property

    Public Property GenerateVBCondition As Boolean
        set (value As Boolean)
            _GenerateVBCondition = value
        End set
        Get
            Return _GenerateVBCondition
        End Get
    End Property

#End Region

#Region "Methods"

    Public Shadows Sub MenuItemSelected(item As ComboItem) Implements IObjectWithMenu.MenuItemSelected
        ' Menus for every column end here, so the chosen item lands in whichever cell is current,
        ' and the caller must set CurrentCell first, as the row-added handler does. CheckRibbon
        ' then runs again, because a row that has just been completed can enable Add or Group.
        Me.DataGridViewX.CurrentCell.Value = item
        CheckRibbon()
    End Sub

    Public Shadows Sub MenuItemSelected1(ByVal item As String) Implements IObjectWithMenu.MenuItemSelected
        ' The string overload of the interface member is rejected. Only ComboItem selections are
        ' written into the grid.
        Throw New NotSupportedException("The item is not supported")
    End Sub

#Region "MyBase Overrides and Overloads"

    ''' <summary>
    ''' These overrides give the base class this grid's field column, its value column and the value
    ''' column's context menu.
    ''' </summary>
    Protected Overrides ReadOnly Property FieldGridColumn As DataGridViewTextBoxColumn
        Get
            Return Me.FieldNameColumn
        End Get
    End Property

    Protected Overrides ReadOnly Property ValueGridColumn As DataGridViewTextBoxColumn
        Get
            Return Me.ConditionColumn
        End Get
    End Property

    Protected Overrides ReadOnly Property RightGridColumnContextMenu As ContextMenuStrip
        Get
            Return Me.ConditionContextMenuStrip
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Works out which toolbar buttons are usable from the current table and selection.
    ''' BuildGridContextMenu applies nearly the same tests to decide which context menu items to
    ''' create, so a change here should be mirrored there.
    ''' </summary>
    Protected Overrides Sub CheckRibbon()

        ' Group, ungroup and move start disabled and are switched on only by the checks below.
        Me.UngroupButtonItem.Enabled = False
        Me.GroupButtonItem.Enabled = False
        Me.MoveUpButtonItem.Enabled = False
        Me.MoveDownButtonItem.Enabled = False

        ' With skipLastRow False, Add needs every cell of every row to hold a value, the last
        ' row's final column included. An empty grid counts as filled, so the first row can always
        ' be added.
        If IsFilledTable(False) Then
            Me.AddButtonItem.Enabled = True
        Else
            Me.AddButtonItem.Enabled = False
        End If

        ' Whole-row selection enables Delete and the group and move checks. Otherwise only Delete
        ' can be enabled, and only when some cells are selected.
        If Me.DataGridViewX.SelectedRows IsNot Nothing AndAlso Me.DataGridViewX.SelectedRows.Count > 0 Then

            Me.DeleteButtonItem.Enabled = True

            ' Move and group depend on whether the selection is ungrouped rows only, exactly one
            ' whole group, or something else. Corrupted and Unknown leave these buttons off.
            Dim GroupState As GroupState = Me.GetSelectionGroupState

            If GroupState = GroupState.Ungrouped OrElse
                                   GroupState = GroupState.Grouped Then

                ' Move up is offered only when the first grid row is not selected and the selected
                ' rows are contiguous. Move down uses the same test with the final grid row.
                If Not Me.DataGridViewX.Rows(0).Selected AndAlso Me.AreAllSelectedRowsNear Then
                    Me.MoveUpButtonItem.Enabled = True
                End If

                If Not Me.DataGridViewX.Rows(Me.DataGridViewX.Rows.Count - 1).Selected AndAlso Me.AreAllSelectedRowsNear Then
                    Me.MoveDownButtonItem.Enabled = True
                End If

            End If

            Select Case GroupState

                Case GroupState.Grouped
                    Me.UngroupButtonItem.Enabled = True

                Case GroupState.Ungrouped

                    Dim freeGroupIndex As GroupIndexes = GetFreeGroupIndex()

                    ' Grouping needs a contiguous block of filled rows and a free group flag. When
                    ' all four flags are in use, GetFreeGroupIndex returns NoGroup and the button
                    ' stays off.
                    If Me.AreAllSelectedRowsNear AndAlso Me.AreAllSelectedRowsFilled AndAlso Not freeGroupIndex = GroupIndexes.NoGroup Then
                        Me.GroupButtonItem.Enabled = True
                    End If

            End Select

        Else
            ' Without whole-row selection, Delete still works on selected cells; the delete
            ' handler collects the rows those cells belong to.
            If Me.DataGridViewX.SelectedCells.Count > 0 Then
                Me.DeleteButtonItem.Enabled = True
            Else
                Me.DeleteButtonItem.Enabled = False
            End If
        End If

    End Sub

    Protected Overrides Sub BuildGridContextMenu()

        ' The menu is rebuilt from nothing each time it opens, so items from the previous opening
        ' are discarded.
        GridContextMenuStrip.Items.Clear()

        If IsFilledTable(False) Then
            Dim addMenuItem As New ToolStripMenuItem(Fundamentals.Label.GetLabel("@General_Add"), My.Resources.add_16x16)
            AddHandler addMenuItem.Click, AddressOf AddButtonItem_Click
            GridContextMenuStrip.Items.Add(addMenuItem)
        End If

        ' Unlike the ribbon, the menu offers Delete only when whole rows are selected, not when
        ' only cells are selected.
        If Me.DataGridViewX.SelectedRows IsNot Nothing AndAlso Me.DataGridViewX.SelectedRows.Count > 0 Then

            Dim GroupState As GroupState = Me.GetSelectionGroupState

            Dim deleteMenuItem As New ToolStripMenuItem(Fundamentals.Label.GetLabel("@General_Delete"), My.Resources.Delete_16x16)
            AddHandler deleteMenuItem.Click, AddressOf DeleteButtonItem_Click
            GridContextMenuStrip.Items.Add(deleteMenuItem)

            If GroupState = GroupState.Ungrouped OrElse
                                   GroupState = GroupState.Grouped Then

                If Not Me.DataGridViewX.Rows(0).Selected AndAlso Me.AreAllSelectedRowsNear Then
                    Dim moveUpMenuItem As New ToolStripMenuItem(Fundamentals.Label.GetLabel("@General_MoveUp"), My.Resources.ArrowUp_16x16)
                    AddHandler moveUpMenuItem.Click, AddressOf MoveUpButtonItem_Click
                    GridContextMenuStrip.Items.Add(moveUpMenuItem)
                End If

                If Not Me.DataGridViewX.Rows(Me.DataGridViewX.Rows.Count - 1).Selected AndAlso Me.AreAllSelectedRowsNear Then
                    Dim moveDownMenuItem As New ToolStripMenuItem(Fundamentals.Label.GetLabel("@General_MoveDown"), My.Resources.ArrowDown_16x16)
                    AddHandler moveDownMenuItem.Click, AddressOf MoveDownButtonItem_Click
                    GridContextMenuStrip.Items.Add(moveDownMenuItem)
                End If

            End If

            Select Case GroupState
                Case GroupState.Grouped
                    Dim ungroupMenuItem As New ToolStripMenuItem(Fundamentals.Label.GetLabel("@General_Ungroup"), My.Resources.branch_delete_16x16)
                    AddHandler ungroupMenuItem.Click, AddressOf UngroupButtonItem_Click
                    GridContextMenuStrip.Items.Add(ungroupMenuItem)
                Case GroupState.Ungrouped
                    Dim freeGroupIndex As GroupIndexes = GetFreeGroupIndex()
                    If Me.AreAllSelectedRowsNear AndAlso Me.AreAllSelectedRowsFilled AndAlso Not freeGroupIndex = GroupIndexes.NoGroup Then
                        Dim groupMenuItem As New ToolStripMenuItem(Fundamentals.Label.GetLabel("@General_Group"), My.Resources.branch_add_16x16)
                        AddHandler groupMenuItem.Click, AddressOf GroupButtonItem_Click
                        GridContextMenuStrip.Items.Add(groupMenuItem)
                    End If
            End Select

        End If

    End Sub

    Protected Overrides Function GetRowOperator(ByVal rowIndex As Integer) As Operations

        ' The operator cell may hold a raw Integer or a ComboItem whose ValueMember is the enum
        ' value. Any other content, or an index outside the grid, returns Nothing, which is the
        ' enum's zero value. GetOperation, by contrast, returns -1 for an empty cell.
        If rowIndex >= 0 AndAlso Me.DataGridViewX.Rows IsNot Nothing AndAlso Me.DataGridViewX.Rows.Count > rowIndex AndAlso
        Me.DataGridViewX.Rows(rowIndex).Cells(OperatorColumn.Index).Value IsNot Nothing Then
            Dim value As Object = Me.DataGridViewX.Rows(rowIndex).Cells(OperatorColumn.Index).Value

            If TypeOf value Is Integer Then
                Return CType(CInt(value), Operations)
            ElseIf TypeOf value Is ComboItem Then
                Return CType(CType(value, ComboItem).ValueMember, Operations)
            End If

        End If

        Return Nothing
    End Function

#Region "User manages the grid"

    '''<summary>
    ''' Generalny kontrakt: Jezeli cos jest w kolumnie to znaczy ze kolumny przed nia sa wypelnione
    ''' Jezeli cos nie jest w kolumnie to znaczy ze kolumny ktore sa przed nia nie musza byc wypelnione
    ''' </summary>
    Private Sub ConditionDataGridViewX_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGridViewX.CellBeginEdit

        'sprawdzenie czy wszystkie kolumny przed aktualnie edytowaną są wypełninione
        'Modyfikacja tego algorytmu moze spowodować zmianę działania metody CheckRibbon
        For I = 0 To e.ColumnIndex - 1
            ' For example, the operator cell cannot open until both the object type and the field
            ' hold a value.
            If Me.DataGridViewX.Rows(e.RowIndex).Cells(I).Value Is Nothing OrElse
            String.IsNullOrEmpty(Me.DataGridViewX.Rows(e.RowIndex).Cells(I).Value.ToString) Then
                e.Cancel = True
                Return
            End If
        Next

        ' The start location set here is cleared again at the end of the handler, so it exists
        ' only while the per-column method below runs.
        If IsStartLocationNotSet() Then SetStartLocation(e)

        ' Object type, field and And/Or cells are never typed into: their handlers show a menu and
        ' cancel the edit, and the menu choice then writes the value. For operator and value
        ' cells, the returned Boolean becomes e.Cancel, so True means a menu or dialog supplies
        ' the value and False allows typing in the cell.
        Select Case e.ColumnIndex
            Case Me.ObjectTypeColumn.Index
                ObjectTypeBeginEdit(e)
            Case Me.FieldNameColumn.Index
                FieldNameBeginEdit(e)
            Case Me.OperatorColumn.Index
                e.Cancel = OperatorBeginEdit()
            Case Me.ValueGridColumn.Index
                e.Cancel = ConditionBeginEdit()
            Case Me.AndOrColumn.Index
                AndOrBeginEdit(e)
        End Select

        ' Once in-cell editing really starts, the Del shortcut is taken off the delete button, so
        ' pressing Del edits the text instead of deleting rows. CellEndEdit and GotFocus add it
        ' back.
        If Not e.Cancel Then
            Me.DeleteButtonItem.Shortcuts.Clear()
        End If
        ClearStartLocation()
    End Sub

    Private Sub DataGridViewX_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewX.CellEndEdit
        ' Restores the Del shortcut removed when editing began. The Contains check keeps it from
        ' being added twice.
        If Not Me.DeleteButtonItem.Shortcuts.Contains(eShortcut.Del) Then
            Me.DeleteButtonItem.Shortcuts.Add(eShortcut.Del)
        End If
    End Sub

    Private Sub DataGridViewX_GotFocus(sender As Object, e As EventArgs) Handles DataGridViewX.GotFocus

        If Not Me.DeleteButtonItem.Shortcuts.Contains(eShortcut.Del) Then
            Me.DeleteButtonItem.Shortcuts.Add(eShortcut.Del)
        End If

    End Sub

    Private Sub DataGridViewX_LostFocus(sender As Object, e As EventArgs) Handles DataGridViewX.LostFocus

        ' Del is bound to row deletion only while the grid has focus; GotFocus binds it again.
        Me.DeleteButtonItem.Shortcuts.Clear()

    End Sub

#End Region

    ''' <summary>
    ''' Must run before any row exists. It builds the context menus from the table id and the
    ''' workflow properties, and the row-added handler throws while the object type menu is still
    ''' empty.
    ''' </summary>
    Public Overloads Sub Initialize(tableId As TableId,
                           workflowVersionProperties As GartaNiaObjectList(Of WorkflowVersionProperty))

        Me.TableId = tableId
        Me.MenuLoader = New MenuLoader(Me, Me.TableId, workflowVersionProperties)
        Me.MenuLoader.IsIEConditionMenu = True
        Me.TableId = tableId

        '##Section######################################################################
        Me._EnableRaiseEvents = False
        ' Events are switched off around menu rendering and the first ribbon check. While the flag
        ' is off, CellValueChanged skips its adjustments and the preview refresh.
        RenderMenuForGrid()
        CheckRibbon()
        Me._EnableRaiseEvents = True

    End Sub

    Public Function GetCondition() As String

        ' Joins the condition of each filled row in grid order. A grouped row opens "(" when the
        ' row above is in another group, and closes ")" when the row below is. The And/Or code
        ' comes after the closing parenthesis. Example: rows A and B in Group1 with And on A, Or
        ' on B, then row C ungrouped, give "(" + A + " " + And code + B + ")" + " " + Or code + C.
        Dim stringBuilder As New StringBuilder

        If Me.DataGridViewX.Rows IsNot Nothing AndAlso Me.DataGridViewX.Rows.Count > 0 Then

            For Each dataGridRow As DataGridViewRow In Me.DataGridViewX.Rows

                ' Incomplete rows are left out completely. Their group neighbours still decide the
                ' parentheses, because grouping compares neighbouring grid rows, not neighbouring
                ' filled rows.
                If IsFilledRow(dataGridRow.Index) Then

                    Dim objectType As TableId = Me.GetLeftConditionTableId(dataGridRow.Index)
                    Dim leftcptr As ComboItem = Me.GetLeftConditionComboItem(dataGridRow.Index)
                    Dim operation As Operations = Me.GetOperation(dataGridRow.Index)
                    Dim rightCondition As Object = Me.GetRightConditionObject(dataGridRow.Index)

                    Dim conditionRow As New SingleConditionRow(Me.TableId, objectType, leftcptr, operation, rightCondition)
                    ' The VB flag is set on every object used by GetConditionString. The value
                    ' ComboItem is the object stored in the cell itself, so it keeps the mode of
                    ' the latest call.
                    conditionRow.GenerateVBCondition = Me.GenerateVBCondition
                    leftcptr.GenerateVBCondition = Me.GenerateVBCondition
                    If TypeOf rightCondition Is ComboItem Then
                        DirectCast(rightCondition, ComboItem).GenerateVBCondition = Me.GenerateVBCondition
                    End If

                    If IsFirstRowInGroup(dataGridRow.Index) Then stringBuilder.Append("(")
                    stringBuilder.Append(conditionRow.GetConditionString)
                    If IsLastRowInGroup(dataGridRow.Index) Then stringBuilder.Append(")")

                    ' The And/Or code is written only when its cell shows text and a later filled
                    ' row follows, so the condition never ends with a trailing operator. IsLastRow
                    ' ignores trailing incomplete rows.
                    If Me.DataGridViewX.Rows.Count > dataGridRow.Index AndAlso
                    Not String.IsNullOrEmpty(CStr(Me.DataGridViewX.Rows(dataGridRow.Index).Cells(Me.AndOrColumn.Index).EditedFormattedValue)) Then
                        If Not IsLastRow(dataGridRow.Index) Then
                            ' Both branches map the same RowOperators value; only the mapping
                            ' function differs between VB and plain syntax.
                            If GenerateVBCondition Then
                                stringBuilder.Append(" " + SingleConditionRow.GetVBOperationCode(Me.GetRowAndOrOperator(dataGridRow.Index)))
                            Else
                                stringBuilder.Append(" " + SingleConditionRow.GetOperationCode(Me.GetRowAndOrOperator(dataGridRow.Index)))
                            End If
                        End If
                    End If

                End If

            Next
        End If

        Return stringBuilder.ToString

    End Function

    Private Sub FillImages()

        Me.AddButtonItem.Image = My.Resources.add_16x16
        Me.DeleteButtonItem.Image = My.Resources.Delete_16x16
        Me.MoveUpButtonItem.Image = My.Resources.ArrowUp_16x16
        Me.MoveDownButtonItem.Image = My.Resources.ArrowDown_16x16
        Me.GroupButtonItem.Image = My.Resources.branch_add_16x16
        Me.UngroupButtonItem.Image = My.Resources.branch_delete_16x16

    End Sub

    Private Sub FillLabels()

        ' Texts come from label resource keys, and the same keys feed the context menu items, so
        ' buttons, tooltips and menu entries show the same localized words.
        Me.AddButtonItem.Text = Fundamentals.Label.GetLabel("@General_Add")
        Me.DeleteButtonItem.Text = Fundamentals.Label.GetLabel("@General_Delete")
        Me.MoveUpButtonItem.Text = Fundamentals.Label.GetLabel("@General_MoveUp")
        Me.MoveDownButtonItem.Text = Fundamentals.Label.GetLabel("@General_MoveDown")
        Me.GroupButtonItem.Text = Fundamentals.Label.GetLabel("@General_Group")
        Me.UngroupButtonItem.Text = Fundamentals.Label.GetLabel("@General_Ungroup")

        Me.AddButtonItem.Tooltip = Fundamentals.Label.GetLabel("@General_Add")
        Me.DeleteButtonItem.Tooltip = Fundamentals.Label.GetLabel("@General_Delete")
        Me.MoveUpButtonItem.Tooltip = Fundamentals.Label.GetLabel("@General_MoveUp")
        Me.MoveDownButtonItem.Tooltip = Fundamentals.Label.GetLabel("@General_MoveDown")
        Me.GroupButtonItem.Tooltip = Fundamentals.Label.GetLabel("@General_Group")
        Me.UngroupButtonItem.Tooltip = Fundamentals.Label.GetLabel("@General_Ungroup")

        Me.PreviewLabel.Text = Fundamentals.Label.GetLabel("@scan_preview") & ":"
        Me.PreviewLabel.Text = Fundamentals.Label.GetLabel("@scan_preview")

        ' Column headers get their localized captions when the control loads.
        Me.AndOrColumn.HeaderText = Fundamentals.Label.GetLabel("@Workflow_RowCondition")
        Me.ConditionColumn.HeaderText = Fundamentals.Label.GetLabel("@Workflow_ConditionValue")
        Me.OperatorColumn.HeaderText = Fundamentals.Label.GetLabel("@Workflow_Operator")
        Me.FieldNameColumn.HeaderText = Fundamentals.Label.GetLabel("@Property_FieldName")
        Me.ObjectTypeColumn.HeaderText = Fundamentals.Label.GetLabel("@Workflow_ObjectType")

    End Sub

#End Region

#Region "Working with menu"

    Private Sub RenderMenuForGrid()

        ' Fills the shared context menus once per Initialize. The field-name menu also receives
        ' system fields for the row's table each time a field cell is edited.
        Me.MenuLoader.RenderObjectTypeMenu(Me.ObjectTypeContextMenuStrip, Me.TableId)

        Me.MenuLoader.RenderCustomMetaFieldsMenu(Me.FieldNameContextMenuStrip)

        Me.MenuLoader.RenderAndOrMenu(Me.AndOrContextMenuStrip)

        Me.MenuLoader.RenderSetMetFormFieldWorkflowPropertiesMenu(Me.WorkflowPropetyContextMenuStrip)

        ' System workflow properties are offered only in VB mode, which is why GenerateVBCondition
        ' has to be set before Initialize.
        If GenerateVBCondition Then
            Me.MenuLoader.AddWorkflowSystemPropertiesMenu(Me.WorkflowPropetyContextMenuStrip)
        End If

    End Sub

#Region "Begin edit methods for every column"

    Private Sub ObjectTypeBeginEdit(e As DataGridViewCellCancelEventArgs)
        ' The object type and And/Or handlers both show their menu just below the cell and cancel
        ' the edit. The value arrives later through MenuItemSelected.
        Me.ObjectTypeContextMenuStrip.Show(Me.DataGridViewX, GetStartPoint(e))
        e.Cancel = True
    End Sub

    Private Sub AndOrBeginEdit(e As DataGridViewCellCancelEventArgs)
        Me.AndOrContextMenuStrip.Show(Me.DataGridViewX, GetStartPoint(e))
        e.Cancel = True
    End Sub

    Private Sub FieldNameBeginEdit(e As DataGridViewCellCancelEventArgs)

        Dim objectTableId As TableId = Me.GetLeftConditionTableId(e.RowIndex)

        ' Rows whose object type is Workflow choose from workflow properties. For any other object
        ' type, system fields for that table are added to the field menu before it opens.
        If objectTableId = TableId.Workflow Then
            'Workflow property
            Me.WorkflowPropetyContextMenuStrip.Show(Me.DataGridViewX, GetStartPoint(e))
        Else
            Me.MenuLoader.AddSystemFieldsMenu(Me.FieldNameContextMenuStrip, objectTableId)
            Me.FieldNameContextMenuStrip.Show(Me.DataGridViewX, GetStartPoint(e))
        End If

        e.Cancel = True

    End Sub

    Private Function OperatorBeginEdit() As Boolean
        ' Operators are rendered for the field chosen in the same row, so the list depends on that
        ' field's type. The method always returns True, which makes operator cells menu-only.
        Me.MenuLoader.RenderConditionOperatorMenu(Me.OperatorMenuStrip, Me.GetLeftConditionComboItem(Me.DataGridViewX.CurrentCell.RowIndex), False)
        Me.OperatorMenuStrip.Show(Me.DataGridViewX, Me.GetMenuLocation)
        Return True
    End Function

    Private Function ConditionBeginEdit() As Boolean

        'Wyjątek dla if empty i if not empty dla których wartośc nie jest wymagana
        Dim canEdit As Boolean = True

        ' With the IsBlank operator, the value is a true/false choice whatever the field's type.
        If Me.GetOperation(Me.DataGridViewX.CurrentCell.RowIndex) = Operations.IsBlank Then
            canEdit = Me.BuildTrueFalseValueMenu()
        Else

            ' Otherwise the field's base type chooses the editor. Numeric and multi-entry fields
            ' use EditSimpleValue; dates, booleans, journal items, users, groups and templates use
            ' dialogs or menus; plain strings are typed into the cell.
            Dim type As BaseFieldType = SingleConditionRow.GetSystemTypeOfField(Me.GetLeftConditionComboItem(Me.DataGridViewX.CurrentCell.RowIndex))

            Select Case type

                Case BaseFieldType.[Integer]
                    canEdit = Me.EditSimpleValue(GetType(Integer))

                Case BaseFieldType.[Double]
                    canEdit = Me.EditSimpleValue(GetType(Double))

                Case BaseFieldType.Date
                    canEdit = Me.BuildDateComboItem()

                Case BaseFieldType.MultiEntryWithValuesForSelect, BaseFieldType.MultiEntry
                    canEdit = Me.EditSimpleValue(GetType(String))

                Case BaseFieldType.String
                    'problem in edit, it may be modified entered text
                    Me.DataGridViewX.CurrentCell.ValueType = GetType(String)
                    canEdit = False
                Case BaseFieldType.UsedTemplate
                    canEdit = Me.BuildSystemFieldValues()
                Case BaseFieldType.CountryComboWithValues, BaseFieldType.LanguageComboWithValues,
                    BaseFieldType.CurrencyComboWithValues
                    ' When advanced possibilities are shown, no picker is built and canEdit stays
                    ' True, so the cell is neither edited in place nor given a menu here.
                    If Not MyBase._ShowAdvancedPossibilities Then
                        canEdit = Me.BuildSelectComboItem(Me.GetRowFieldValue(Me.DataGridViewX.CurrentCell.RowIndex), type)
                    End If
                Case BaseFieldType.[Bool]
                    canEdit = Me.BuildCheckComboItem()
                Case BaseFieldType.GartaNiaJournalItem
                    canEdit = Me.BuildPickerComboItem(Me.GetRowFieldValue(Me.DataGridViewX.CurrentCell.RowIndex))
                Case BaseFieldType.User
                    canEdit = Me.BuildUserPickerComboItem
                Case BaseFieldType.UserGroup
                    canEdit = Me.BuildUserGroupPickerComboItem
            End Select
        End If
        ' Field types without a case keep the initial True, which cancels in-cell editing.
        Return canEdit
    End Function

#End Region

    Private Function BuildDateComboItem() As Boolean

        Dim selectedItem As ComboItem = Nothing
        ' Opens the date dialog seeded with the cell's current ComboItem, if it has one. On OK the
        ' cell's ValueType becomes DateTime and the dialog's item is stored; Cancel leaves the
        ' cell as it was. The method always returns True, so date cells are never edited in place.
        Dim value As Object = Me.DataGridViewX.CurrentCell.Value

        If TypeOf value Is ComboItem Then selectedItem = CType(value, ComboItem)

        Dim aDateSelectForm As New DateSelectForm(selectedItem, True)

        Dim result = aDateSelectForm.ShowDialog

        If result = DialogResult.OK Then
            Dim loadedItem As ComboItem = aDateSelectForm.LoadedItem
            Me.DataGridViewX.CurrentCell.ValueType = GetType(DateTime)
            Me.DataGridViewX.CurrentCell.Value = loadedItem
        End If

        Return True

    End Function

    Private Function BuildJournalItemsComboItem() As Boolean

        ' Dialog pickers for journal items and templates work the same way: on OK the chosen
        ' ComboItem goes into the current cell. Both return True, so in-cell editing is cancelled.
        Dim journalItemSelectForm As New JournalItemSelectForm
        Dim result = journalItemSelectForm.ShowDialog

        If result = DialogResult.OK Then
            Dim loadedItem As ComboItem = journalItemSelectForm.LoadedItem
            Me.DataGridViewX.CurrentCell.Value = loadedItem
        End If

        Return True

    End Function

    Private Function BuildUsedTemplateComboItem() As Boolean

        Dim templateSelectForm As New TemplateSelectForm
        Dim result = templateSelectForm.ShowDialog

        If result = DialogResult.OK Then
            Dim loadedItem As ComboItem = templateSelectForm.LoadedItem
            Me.DataGridViewX.CurrentCell.Value = loadedItem
        End If

        Return True

    End Function

#Region "Other menu related methods"

    ''' <summary>
    ''' Does the same as MyBase.BuildSelectComboItem with difference in used data provider
    ''' </summary>
    ''' <param name="e"></param>
    ''' <returns>True if coparing with SystemField is possible</returns>
    Private Function BuildSystemFieldCondition(e As DataGridViewCellCancelEventArgs, builtInField As GartaniaBuiltInField) As Boolean

        ' The template and journal item built-in fields use dialogs. Any other built-in field gets
        ' its value list rendered into the value column's menu, which is then shown under the
        ' cell.
        Select Case builtInField

            Case GartaniaBuiltInField.UsedTemplate
                Return Me.BuildUsedTemplateComboItem()

            Case GartaniaBuiltInField.JournalItem

                Return Me.BuildJournalItemsComboItem()

            Case Else

                Me.MenuLoader.RenderBuiltInFieldValuesMenu(Me.RightGridColumnContextMenu, builtInField)
                Me.RightGridColumnContextMenu.Show(Me.DataGridViewX, Me.GetStartPoint(e))
                Return True

        End Select

    End Function

#End Region

    Public Overloads Function GetStartPoint(e As DataGridViewCellCancelEventArgs) As Point

        ' Returns the point just below the cell's displayed rectangle, one pixel to the right, in
        ' grid coordinates. Example: a cell displayed at (120, 44) with height 22 gives (121, 66).
        Dim startPoint As Point = Me.DataGridViewX.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True).Location
        startPoint.Y += Me.DataGridViewX.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True).Height
        startPoint.X += 1

        Return startPoint

    End Function

#End Region

#Region "Groups and logika"

    Private Function GetGroupColor(ByVal groupNumber As GroupIndexes) As Color

        ' Maps a single group flag to its color, with NoGroup mapped to white. Any other value
        ' falls through to the default, Color.Empty.
        Select Case groupNumber

            Case GroupIndexes.NoGroup
                Return Color.White

            Case GroupIndexes.Group1
                Return Me._GroupColor1

            Case GroupIndexes.Group2
                Return Me._GroupColor2

            Case GroupIndexes.Group3
                Return Me._GroupColor3

            Case GroupIndexes.Group4
                Return Me._GroupColor4
        End Select

    End Function

    Private Function GetRowGroupIndex(ByVal rowIndex As Integer) As GroupIndexes

        Dim groupIndex As GroupIndexes = GroupIndexes.NoGroup

        ' Group membership lives in the row Tag. A missing Tag, a Tag of another type, or an index
        ' outside the grid reads as NoGroup, so IsFirstRowInGroup and IsLastRowInGroup can probe
        ' row -1 and the row past the end without extra bounds checks.
        If rowIndex >= 0 AndAlso Me.DataGridViewX.Rows IsNot Nothing AndAlso
        Me.DataGridViewX.Rows.Count > rowIndex AndAlso Me.DataGridViewX.Rows(rowIndex).Tag IsNot Nothing AndAlso
        TypeOf Me.DataGridViewX.Rows(rowIndex).Tag Is GroupIndexes Then

            groupIndex = CInt(Me.DataGridViewX.Rows(rowIndex).Tag)
        End If

        Return groupIndex

    End Function

    Private Function GetFreeGroupIndex() As GroupIndexes

        Dim groupIndex As GroupIndexes = GroupIndexes.NoGroup

        ' With fewer than two rows this block is skipped and the function ends without a Return,
        ' which yields the enum default NoGroup; a single row therefore can never be grouped.
        If Me.DataGridViewX.Rows IsNot Nothing AndAlso Me.DataGridViewX.Rows.Count > 1 Then

            For Each dataGridRow As DataGridViewRow In Me.DataGridViewX.Rows
                ' ORs the flags of all rows into one mask, then returns the lowest flag not in it.
                ' Example: Group1 and Group3 in use give mask 5, so Group2 is returned; with all
                ' four in use, mask 15 leads to NoGroup.
                groupIndex = groupIndex Or Me.GetRowGroupIndex(dataGridRow.Index)
            Next

            If (groupIndex And GroupIndexes.Group1) = 0 Then
                Return GroupIndexes.Group1
            ElseIf (groupIndex And GroupIndexes.Group2) = 0 Then
                Return GroupIndexes.Group2
            ElseIf (groupIndex And GroupIndexes.Group3) = 0 Then
                Return GroupIndexes.Group3
            ElseIf (groupIndex And GroupIndexes.Group4) = 0 Then
                Return GroupIndexes.Group4
            Else
                Return GroupIndexes.NoGroup
            End If

        End If

    End Function

    Private Function GetRowsCountInGroup(ByVal groupIndex As GroupIndexes) As Integer

        ' Counts rows whose Tag flag equals the given one; passing NoGroup counts ungrouped rows.
        ' The count tells whether a selection covers a whole group.
        Dim count As Integer = 0

        If Me.DataGridViewX.Rows IsNot Nothing AndAlso Me.DataGridViewX.Rows.Count > 0 Then

            For Each dataGridRow As DataGridViewRow In Me.DataGridViewX.Rows
                If Me.GetRowGroupIndex(dataGridRow.Index) = groupIndex Then count += 1
            Next

        End If

        Return count

    End Function

    Private Function GetSelectionGroupState() As GroupState

        ' Selected rows that are all ungrouped give Ungrouped. Rows that all carry one flag give
        ' Grouped only when they are every row of that group, and Corrupted otherwise. Mixed flags
        ' set the marker to Integer.MaxValue, which also ends as Corrupted. Example: rows 2 and 3
        ' are selected and in Group2, but row 4 is in Group2 too; a count of 3 against 2 selected
        ' gives Corrupted.
        Dim GroupState As GroupState = WorkflowConditionGenerator.GroupState.Unknown

        ' -1 means no row has been seen yet. With no selection it survives the loop and falls into
        ' Case Else, so the result is Corrupted, not Unknown.
        Dim groupIndex As GroupIndexes = -1

        If Me.DataGridViewX.SelectedRows IsNot Nothing AndAlso Me.DataGridViewX.SelectedRows.Count > 0 Then
            For Each row As DataGridViewRow In Me.DataGridViewX.SelectedRows
                Dim rowGroupIndex As GroupIndexes = GetRowGroupIndex(row.Index)
                If groupIndex = -1 Then
                    groupIndex = rowGroupIndex
                ElseIf rowGroupIndex <> groupIndex Then
                    'Selection contains rows with different GroupsIndex
                    groupIndex = Integer.MaxValue
                Else
                    ' ok, all the rows have the same GroupIndex
                    groupIndex = groupIndex Or rowGroupIndex
                End If
            Next
        End If

        Select Case groupIndex
            Case 0
                GroupState = WorkflowConditionGenerator.GroupState.Ungrouped
            ' Only the four single-flag values are valid group markers.
            Case 1, 2, 4, 8
                If Me.GetRowsCountInGroup(groupIndex) = Me.DataGridViewX.SelectedRows.Count Then
                    GroupState = WorkflowConditionGenerator.GroupState.Grouped
                Else
                    GroupState = WorkflowConditionGenerator.GroupState.Corrupted
                End If
            Case Else
                GroupState = WorkflowConditionGenerator.GroupState.Corrupted
        End Select

        Return GroupState

    End Function

    Private Function IsLastRowInGroup(ByVal rowIndex As Integer) As Boolean

        Dim isLast As Boolean = False

        Dim groupIndex As GroupIndexes = GetRowGroupIndex(rowIndex)

        ' A grouped row closes its group when the next grid row carries another flag or does not
        ' exist. IsFirstRowInGroup checks the previous row the same way. Example: Group1 on rows
        ' 1-2 and row 3 ungrouped make row 1 the first row and row 2 the last.
        If Not groupIndex = GroupIndexes.NoGroup AndAlso
        Not groupIndex = GetRowGroupIndex(rowIndex + 1) Then

            isLast = True

        End If

        Return isLast

    End Function

    Private Function IsFirstRowInGroup(ByVal rowIndex As Integer) As Boolean

        Dim isLast As Boolean = False

        Dim groupIndex As GroupIndexes = GetRowGroupIndex(rowIndex)

        If Not groupIndex = GroupIndexes.NoGroup AndAlso
        Not groupIndex = GetRowGroupIndex(rowIndex - 1) Then

            isLast = True

        End If

        Return isLast

    End Function

    Private Sub GroupSelectedRows(ByVal groupIndex As GroupIndexes)

        ' Writes the flag into each selected row's Tag and paints every cell in the group's color.
        ' Called with NoGroup, it ungroups the rows and paints them white. Callers recolor the
        ' And/Or cell of a group's last row separately.
        If Me.DataGridViewX.SelectedRows IsNot Nothing AndAlso Me.DataGridViewX.SelectedRows.Count > 0 Then
            For Each row As DataGridViewRow In Me.DataGridViewX.SelectedRows
                row.Tag = groupIndex
                For Each cell As DataGridViewCell In row.Cells
                    cell.Style.BackColor = Me.GetGroupColor(groupIndex)
                Next
            Next
        End If

    End Sub

#End Region

#Region "GetValuesFromTable"

    Private Function GetRowAndOrOperator(ByVal rowIndex As Integer) As RowOperators

        ' Reads the And/Or column with the same rule as GetRowOperator: an Integer or a ComboItem,
        ' and otherwise Nothing, which is the enum's zero value. RowToXml writes this value, so an
        ' empty And/Or cell is saved as 0.
        If rowIndex >= 0 AndAlso Me.DataGridViewX.Rows IsNot Nothing AndAlso Me.DataGridViewX.Rows.Count > rowIndex AndAlso
        Me.DataGridViewX.Rows(rowIndex).Cells(AndOrColumn.Index).Value IsNot Nothing Then
            Dim value As Object = Me.DataGridViewX.Rows(rowIndex).Cells(AndOrColumn.Index).Value

            If TypeOf value Is Integer Then
                Return CType(CInt(value), RowOperators)
            ElseIf TypeOf value Is ComboItem Then
                Return CType(CType(value, ComboItem).ValueMember, RowOperators)
            End If

        End If

        Return Nothing

    End Function

    Private Function GetRowFieldValue(ByVal rowIndex As Integer) As Integer

        ' Returns the field item's ValueMember. Without a field item the function ends without a
        ' Return and yields 0.
        Dim value As ComboItem = Me.GetRowFieldComboItem(rowIndex)

        If Not value Is Nothing Then

            Return value.ValueMember
        End If
    End Function

    Private Function GetLeftConditionTableId(ByVal rowIndex As Integer) As TableId

        ' Object type cells hold a ComboItem, from the menu or from RowFromXml, or an Integer.
        ' Anything else returns Nothing, which is the TableId zero value.
        If rowIndex >= 0 AndAlso Me.DataGridViewX.Rows IsNot Nothing AndAlso Me.DataGridViewX.Rows.Count > rowIndex AndAlso
        Me.DataGridViewX.Rows(rowIndex).Cells(Me.ObjectTypeColumn.Index).Value IsNot Nothing Then
            Dim value As Object = Me.DataGridViewX.Rows(rowIndex).Cells(Me.ObjectTypeColumn.Index).Value

            If TypeOf value Is Integer Then
                Return CType(CInt(value), TableId)
            ElseIf TypeOf value Is ComboItem Then
                Return CType(CType(value, ComboItem).ValueMember, TableId)
            End If

        End If

        Return Nothing

    End Function

    Private Function GetOperation(ByVal rowIndex As Integer) As Operations

        ' Returns -1 when the operator cell shows no text, so rows without an operator match no
        ' operator test, such as the IsBlank check. A non-empty cell is expected to hold a
        ' ComboItem.
        Dim operation As Operations = -1

        If Me.DataGridViewX.Rows IsNot Nothing AndAlso Me.DataGridViewX.Rows.Count > rowIndex AndAlso
        Not String.IsNullOrEmpty(CStr(Me.DataGridViewX.Rows(rowIndex).Cells(Me.OperatorColumn.Index).EditedFormattedValue)) Then
            operation = CType(CType(Me.DataGridViewX.Rows(rowIndex).Cells(Me.OperatorColumn.Index).Value, ComboItem).ValueMember, Operations)
        End If

        Return operation

    End Function

    Public Function GetRightConditionObject(ByVal index As Integer) As Object

        ' Returns the raw value cell, which the editors and RowFromXml fill with a ComboItem,
        ' String, Integer or Double. An index past the end returns Nothing.
        If Me.DataGridViewX.Rows IsNot Nothing AndAlso Me.DataGridViewX.Rows.Count > index Then
            Return Me.DataGridViewX.Rows(index).Cells(Me.ValueGridColumn.Index).Value
        End If
        Return Nothing

    End Function

#End Region

#Region "Check IsFilled-functions"

    Private Function IsEmptyRow(ByVal rowIndex As Integer, Optional ByVal firstCheckedColumn As Integer = 1) As Boolean

        ' True when every cell from firstCheckedColumn onward is Nothing or shows empty text; by
        ' default the first column is not checked. An index outside the grid also counts as empty.
        Dim isEmpty As Boolean = True

        If rowIndex >= 0 AndAlso Me.DataGridViewX.RowCount > rowIndex Then
            For i As Integer = firstCheckedColumn To Me.DataGridViewX.ColumnCount - 1
                If Me.DataGridViewX.Rows(rowIndex).Cells(i).Value IsNot Nothing AndAlso
                Not String.IsNullOrEmpty(Me.DataGridViewX.Rows(rowIndex).Cells(i).Value.ToString) Then
                    isEmpty = False
                    Exit For
                End If
            Next
        End If

        Return isEmpty

    End Function

    Private Function IsLastRow(ByVal rowIndex As Integer) As Boolean

        ' A row is last when it is the final grid row or when no later row is filled, so trailing
        ' incomplete rows do not count. Example: with three rows and row 2 missing its field, row
        ' 1 is last. IsLastRow and IsFilledRow call each other for later rows, and this recursion
        ' stops at the final row index.
        Dim isLast As Boolean = False
        Dim rowCount As Integer = Me.DataGridViewX.Rows.Count

        If Me.DataGridViewX.Rows IsNot Nothing Then

            If rowCount - 1 = rowIndex Then
                isLast = True
            Else
                isLast = True
                For j As Integer = rowIndex + 1 To rowCount - 1
                    If Me.IsFilledRow(j) Then
                        isLast = False
                        Exit For
                    End If
                Next
            End If

        End If
        Return isLast

    End Function

    Private Function IsFilledRow(ByVal rowIndex As Integer, Optional ByVal skipLastRow As Boolean = True) As Boolean

        ' A row is filled when every cell holds a value that is not Nothing. With skipLastRow, the
        ' final column is not required on the last row, so the closing row needs no link value.
        ' Unlike IsEmptyRow, an empty string counts as filled. An index outside the grid returns
        ' True.
        Dim isFilled As Boolean = True

        If rowIndex >= 0 AndAlso Me.DataGridViewX.RowCount > rowIndex Then
            Dim columnCount As Integer = Me.DataGridViewX.ColumnCount
            If skipLastRow AndAlso Me.IsLastRow(rowIndex) Then columnCount = columnCount - 1
            For i As Integer = 0 To columnCount - 1
                If Me.DataGridViewX.Rows(rowIndex).Cells(i).Value Is Nothing Then
                    isFilled = False
                    Exit For
                End If
            Next
        End If

        Return isFilled
    End Function

    Private Function IsFilledTable(Optional ByVal skipLastRow As Boolean = True) As Boolean

        ' Returns False at the first incomplete row; an empty grid returns True.
        If Me.DataGridViewX.Rows IsNot Nothing AndAlso Me.DataGridViewX.Rows.Count > 0 Then

            For Each dataGridRow As DataGridViewRow In Me.DataGridViewX.Rows
                If Me.IsFilledRow(dataGridRow.Index, skipLastRow) = False Then
                    Return False
                End If
            Next

        End If

        Return True

    End Function

#End Region

#Region "Manage movent of rows"

    Private Function CanMove(ByVal moveUp As Boolean) As Boolean

        ' Looks at the row just beyond the selection in the move direction. If that row belongs to
        ' a group whose size differs from the number of selected rows, the move is refused. Next
        ' to an ungrouped row, the move is always allowed.
        Dim result As Boolean = True

        Dim selectedCount As Integer = Me.DataGridViewX.SelectedRows.Count
        Dim selectedRowIndex As Integer = Me.GetFirstSelectedRowIndex

        Dim toGroupIndex As GroupIndexes

        If moveUp Then
            toGroupIndex = Me.GetRowGroupIndex(selectedRowIndex - 1)
        Else
            toGroupIndex = Me.GetRowGroupIndex(selectedRowIndex + selectedCount)
        End If

        If Not toGroupIndex = GroupIndexes.NoGroup AndAlso
            Not selectedCount = GetRowsCountInGroup(toGroupIndex) Then

            result = False

        End If

        Return result

    End Function

    Private Function GetMoveCount(ByVal moveUp As Boolean) As Integer

        ' An ungrouped neighbour means a move of one row; a grouped neighbour makes the selection
        ' jump over the whole group. Example: a selection on rows 4-5 moving up, with Group2 on
        ' rows 1-3, gives 3, so three single-row moves leave the selection on rows 1-2 and the
        ' group on rows 3-5.
        Dim result As Integer = 1

        Dim selectedCount As Integer = Me.DataGridViewX.SelectedRows.Count
        Dim selectedRowIndex As Integer = Me.GetFirstSelectedRowIndex

        Dim toGroupIndex As GroupIndexes

        If moveUp Then
            toGroupIndex = Me.GetRowGroupIndex(selectedRowIndex - 1)
        Else
            toGroupIndex = Me.GetRowGroupIndex(selectedRowIndex + selectedCount)
        End If

        If Not toGroupIndex = GroupIndexes.NoGroup Then

            result = GetRowsCountInGroup(toGroupIndex)

        End If

        Return result

    End Function

    Private Sub MoveSelectedWithGrouping(ByVal moveUp As Boolean)

        If Me.DataGridViewX.SelectedRows IsNot Nothing AndAlso Me.DataGridViewX.SelectedRows.Count > 0 Then

            ' The count is taken once, from the neighbour at the starting position, before any row
            ' moves.
            Dim moveCount As Integer = GetMoveCount(moveUp)

            For i = 1 To moveCount
                Me.MoveSelectedRows(moveUp)
            Next

        End If

    End Sub

    Private Sub MoveSelectedRows(ByVal moveUp As Boolean)

        If Me.DataGridViewX.SelectedRows IsNot Nothing AndAlso Me.DataGridViewX.SelectedRows.Count > 0 Then

            ' Moves each selected row one place by swapping it with its neighbour, then selects
            ' the rows again at their new positions. Moving up works through the indexes in
            ' ascending order and moving down in descending order, so each row swaps into a slot
            ' its selected neighbour has already left. Example: rows 3-4 moving down swap 4 with 5
            ' first, then 3 with 4, leaving rows 4-5 selected.
            Dim selectedRowList As New List(Of Integer)

            For Each row As DataGridViewRow In Me.DataGridViewX.SelectedRows
                selectedRowList.Add(row.Index)
            Next

            'Sortowanie indexów zaznaczonych wierszy rosnąco
            selectedRowList.Sort()

            Me.DataGridViewX.ClearSelection()

            For i = 0 To selectedRowList.Count - 1

                If moveUp AndAlso selectedRowList(i) > 0 Then
                    Me.SwapRows(selectedRowList(i), selectedRowList(i) - 1)
                    Me.DataGridViewX.Rows(selectedRowList(i)).Selected = False
                    Me.DataGridViewX.Rows(selectedRowList(i) - 1).Selected = True
                ElseIf Me.DataGridViewX.RowCount > selectedRowList(selectedRowList.Count - i - 1) + 1 Then
                    Dim t = selectedRowList(selectedRowList.Count - i - 1)
                    Me.SwapRows(t, t + 1)
                    Me.DataGridViewX.Rows(t).Selected = False
                    Me.DataGridViewX.Rows(t + 1).Selected = True
                End If

            Next

        End If

    End Sub

    Private Sub SwapRows(ByVal rowIndex1 As Integer, ByVal rowIndex2 As Integer)

        ' Swaps two rows by removing and reinserting the row objects themselves, so Tag, values
        ' and cell styles move with them. row2's index is read again after row1 is reinserted,
        ' because that step can shift it. Example: swapping 2 and 3 removes row 2 (row 3 slides to
        ' 2), inserts row1 at 3, then removes row2 at 2 and puts it back at 2. Any exception is
        ' swallowed, and the grid stays as it is at that moment.
        If Me.DataGridViewX.RowCount > rowIndex1 AndAlso Me.DataGridViewX.RowCount > rowIndex2 AndAlso rowIndex1 >= 0 AndAlso rowIndex2 >= 0 Then
            Try
                Dim row1 As DataGridViewRow = Me.DataGridViewX.Rows(rowIndex1)
                Dim row2 As DataGridViewRow = Me.DataGridViewX.Rows(rowIndex2)

                Me.DataGridViewX.Rows.RemoveAt(rowIndex1)
                Me.DataGridViewX.Rows.Insert(rowIndex2, row1)

                rowIndex2 = row2.Index

                Me.DataGridViewX.Rows.RemoveAt(rowIndex2)
                Me.DataGridViewX.Rows.Insert(rowIndex1, row2)

            Catch
            End Try
        End If

    End Sub

    Private Sub PaintTable()

        ' Recolors every row from its Tag, then whitens the And/Or cell of each group's last row,
        ' as the group handler does. It runs after loading and after deleting, when colors and
        ' group ends may have changed.
        Dim tmpGroupIndex As GroupIndexes = GroupIndexes.NoGroup

        If Me.DataGridViewX.Rows IsNot Nothing AndAlso Me.DataGridViewX.Rows.Count > 0 Then

            For Each dataGridRow As DataGridViewRow In Me.DataGridViewX.Rows

                tmpGroupIndex = GetRowGroupIndex(dataGridRow.Index)
                For Each cell As DataGridViewCell In dataGridRow.Cells
                    cell.Style.BackColor = Me.GetGroupColor(tmpGroupIndex)
                Next
                If Me.IsLastRowInGroup(dataGridRow.Index) Then
                    dataGridRow.Cells(Me.AndOrColumn.Index).Style.BackColor = Color.White
                End If

            Next

        End If

    End Sub

    Private Function AreAllSelectedRowsNear() As Boolean

        Dim result As Boolean = True

        ' True for zero or one selected row. Otherwise the run of consecutive selected rows
        ' starting at the lowest selected index must cover the whole selection. Example: with rows
        ' 2, 3 and 5 selected, the run is 2 against 3 selected, so the result is False.
        If Me.DataGridViewX.SelectedRows IsNot Nothing AndAlso Me.DataGridViewX.SelectedRows.Count > 1 AndAlso
        Me.GetNearlySelectedCount(Me.GetFirstSelectedRowIndex) <> Me.DataGridViewX.SelectedRows.Count Then
            result = False
        End If

        Return result

    End Function

    Private Function GetFirstSelectedRowIndex() As Integer

        Dim index As Integer = -1

        ' SelectedRows need not be in index order, so the indexes are sorted to find the lowest;
        ' -1 means nothing is selected.
        If Me.DataGridViewX.SelectedRows IsNot Nothing AndAlso Me.DataGridViewX.SelectedRows.Count > 0 Then

            Dim selectedRowList As New List(Of Integer)

            For Each row As DataGridViewRow In Me.DataGridViewX.SelectedRows
                selectedRowList.Add(row.Index)
            Next

            selectedRowList.Sort()

            Return selectedRowList(0)

        End If

        Return index

    End Function

    Private Function GetNearlySelectedCount(ByVal rowIndex As Integer) As Integer

        Dim count As Integer = 0
        ' Counts selected rows going down from rowIndex until the first unselected row or the end
        ' of the grid; a start of -1 counts 0.
        While rowIndex >= 0 AndAlso rowIndex < Me.DataGridViewX.Rows.Count AndAlso Me.DataGridViewX.Rows(rowIndex).Selected
            count += 1
            rowIndex += 1
        End While
        Return count

    End Function

    Private Function AreAllSelectedRowsFilled() As Boolean

        Dim result As Boolean = True

        If Me.DataGridViewX.SelectedRows IsNot Nothing AndAlso Me.DataGridViewX.SelectedRows.Count > 0 Then
            For Each row As DataGridViewRow In Me.DataGridViewX.SelectedRows
                ' Uses IsFilledRow with the last-row rule, so the final condition row can be
                ' grouped without a link value.
                If Not Me.IsFilledRow(row.Index) Then
                    result = False
                    Exit For
                End If
            Next
        End If

        Return result

    End Function

#End Region

    Private Sub FixLeftCondition(ByVal rowIndex As Integer)

        ' Runs after the object type changes. If the row's field no longer fits the new type, the
        ' field, operator, value and And/Or cells are all cleared, which keeps the left-to-right
        ' filling rule. For the Workflow type, the field must have the Workflow base type; for any
        ' other type, its TypeMember must be -1.
        Dim value As ComboItem = Me.GetRowFieldComboItem(rowIndex)

        Dim objectTableId As TableId = GetLeftConditionTableId(rowIndex)

        Dim isDirty As Boolean = False

        If objectTableId = TableId.Workflow Then

            If value IsNot Nothing AndAlso Not value.BaseFieldType = BaseFieldType.Workflow Then
                isDirty = True
            End If

        Else

            If value IsNot Nothing AndAlso
                DirectCast(Me.DataGridViewX.Rows(rowIndex).Cells(Me.FieldNameColumn.Index).Value, ComboItem).TypeMember <> -1 Then
                isDirty = True
            End If

        End If

        If isDirty Then
            Me.DataGridViewX.Rows(rowIndex).Cells(Me.FieldNameColumn.Index).Value = Nothing
            Me.DataGridViewX.Rows(rowIndex).Cells(Me.OperatorColumn.Index).Value = Nothing
            Me.DataGridViewX.Rows(rowIndex).Cells(Me.ValueGridColumn.Index).Value = Nothing
            Me.DataGridViewX.Rows(rowIndex).Cells(Me.AndOrColumn.Index).Value = Nothing
        End If

    End Sub

    Private Sub FixOperation(ByVal fieldComboItem As ComboItem, ByVal rowIndex As Integer)

        If rowIndex >= 0 AndAlso Me.DataGridViewX.Rows IsNot Nothing AndAlso Me.DataGridViewX.Rows.Count > rowIndex AndAlso
        Me.DataGridViewX.Rows(rowIndex).Cells(Me.OperatorColumn.Index).Value IsNot Nothing Then

            ' Runs after the field changes. When an operator is already set but is not allowed for
            ' the new field, it is replaced by the first allowed operator, labelled with its
            ' localized enum text; the allowed list must contain at least one entry for this. An
            ' empty operator cell is left alone.
            Dim newAllowedOperations = MenuLoaderForConditionGenerator.GetAllowedOperators(fieldComboItem, False)
            Dim oldOperation = Me.GetOperation(rowIndex)

            If Not newAllowedOperations.Contains(oldOperation) Then
                Dim newOperation = newAllowedOperations(0)
                Me.DataGridViewX.Rows(rowIndex).Cells(Me.OperatorColumn.Index).Value = New ComboItem(CInt(newOperation),
                    GartaNia.Fundamentals.EnumValueToLabel.EnumValueToString(My.Application.Provider, newOperation))
            End If

        End If

    End Sub

    'Event handlers

    Private Sub WorkflowConditionGenerator_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        FillImages()

        FillLabels()

    End Sub

    Private Sub ConditionDataGridViewX_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewX.CellValueChanged

        ' Skipped while _EnableRaiseEvents is off and for the header row. Each edited column
        ' triggers an adjustment of the column to its right, and every change refreshes the
        ' preview text.
        If Me._EnableRaiseEvents AndAlso e.RowIndex > -1 Then

            If e.ColumnIndex = Me.OperatorColumn.Index Then
                Me.FixRightCondition(e.RowIndex)
            ElseIf e.ColumnIndex = Me.FieldNameColumn.Index Then
                Dim leftComboItem As ComboItem = Me.GetLeftConditionComboItem(e.RowIndex)
                FixOperation(leftComboItem, e.RowIndex)
            ElseIf e.ColumnIndex = Me.ObjectTypeColumn.Index Then
                Me.FixLeftCondition(e.RowIndex)

            End If

            PreviewTextBoxX.Text = Me.Condition
        End If

    End Sub

    Private Sub ConditionDataGridViewX_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles DataGridViewX.RowsAdded

        ' Each new row gets the first object type from the menu: its object type cell is made
        ' current and goes through MenuItemSelected, which also runs CheckRibbon again. If there
        ' is only one object type, the cell becomes read-only. An empty menu means Initialize has
        ' not built it yet, so the handler throws. Rows loaded from XML get this default first,
        ' and RowFromXml then overwrites it.
        If Me.ObjectTypeContextMenuStrip.Items.Count > 0 Then

            Me.DataGridViewX.CurrentCell = DataGridViewX.Rows(e.RowIndex).Cells(Me.ObjectTypeColumn.Index)

            MenuItemSelected(CType(ObjectTypeContextMenuStrip.Items(0).Tag, ComboItem))

            If Me.ObjectTypeContextMenuStrip.Items.Count = 1 Then
                Me.DataGridViewX.CurrentCell.ReadOnly = True
            End If

        Else
            Throw New Exception("No object types available to work with")
        End If

    End Sub

    Private Sub ConditionDataGridViewX_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DataGridViewX.DataError

        ' Data errors are reported for every column except object type and And/Or, and only when
        ' the base flag allows messages.
        If e.ColumnIndex <> Me.ObjectTypeColumn.Index AndAlso e.ColumnIndex <> Me.AndOrColumn.Index AndAlso _EnableShowErrorMessge Then
            Me.MsgBox(Fundamentals.Label.GetLabel("@General_InvalidInputString"), vbExclamation, _ErrorMsgCaption)
        End If

    End Sub

    Private Sub DeleteButtonItem_Click(sender As Object, e As EventArgs) Handles DeleteButtonItem.Click


        ' Deletes the selected whole rows or, when only cells are selected, each row that holds a
        ' selected cell, each row taken once. After the user confirms, the preview, the colors and
        ' the buttons are refreshed, because removing rows can change group ends and which row is
        ' last.
        Dim rowsToRemove As New List(Of Windows.Forms.DataGridViewRow)

        If Me.DataGridViewX.SelectedRows IsNot Nothing AndAlso Me.DataGridViewX.SelectedRows.Count > 0 Then

            For Each sRow As Windows.Forms.DataGridViewRow In Me.DataGridViewX.SelectedRows
                rowsToRemove.Add(sRow)
            Next

        ElseIf Me.DataGridViewX.SelectedCells IsNot Nothing AndAlso Me.DataGridViewX.SelectedCells.Count > 0 Then

            For Each sCell As Windows.Forms.DataGridViewCell In Me.DataGridViewX.SelectedCells
                If Not rowsToRemove.Contains(Me.DataGridViewX.Rows(sCell.RowIndex)) Then rowsToRemove.Add(Me.DataGridViewX.Rows(sCell.RowIndex))
            Next

        End If

        If rowsToRemove.Count > 0 Then

            Dim title As String = Fundamentals.Label.GetLabel("@Workflow_ConfirmDeleteSelectedRows")

            ' The singular or plural prompt is chosen by the number of rows to be removed.
            If rowsToRemove.Count = 1 Then
                title = Fundamentals.Label.GetLabel("@Workflow_ConfirmDeleteSelectedRow")
            ElseIf rowsToRemove.Count > 1 Then
                title = Fundamentals.Label.GetLabel("@Workflow_ConfirmDeleteSelectedRows")
            End If

            Dim caption As String = Fundamentals.Label.GetLabel("@simplegrid_confirmdeleterow")
            If Me.MsgBox(title,
                        MsgBoxStyle.Question + MsgBoxStyle.YesNo, caption) = MsgBoxResult.Yes Then

                Dim conditionsToDeleteList As New List(Of DataGridViewRow)
                For Each row As DataGridViewRow In rowsToRemove

                    Me.DataGridViewX.Rows.Remove(row)

                Next

                PreviewTextBoxX.Text = Me.Condition

                PaintTable()
                CheckRibbon()

            End If

        End If

    End Sub

    Private Sub MoveUpButtonItem_Click(sender As Object, e As EventArgs) Handles MoveUpButtonItem.Click

        ' Both move buttons jump over a neighbouring group as a whole, then refresh the preview,
        ' because row order changes the condition text.
        Me.MoveSelectedWithGrouping(True)
        PreviewTextBoxX.Text = Me.Condition

    End Sub

    Private Sub MoveDownButtonItem_Click(sender As Object, e As EventArgs) Handles MoveDownButtonItem.Click

        Me.MoveSelectedWithGrouping(False)
        PreviewTextBoxX.Text = Me.Condition

    End Sub

    Private Sub GroupButtonItem_Click(sender As Object, e As EventArgs) Handles GroupButtonItem.Click

        ' Takes the lowest free flag. CheckRibbon enables this button only when such a flag
        ' exists.
        Dim groupIndex As GroupIndexes = GetFreeGroupIndex()
        GroupSelectedRows(groupIndex)

        'Kolumna AndOr ma inny kolor niż reszta wiersza, zazwyczaj biały
        'stąd to mini dopasowanie
        For Each row As DataGridViewRow In Me.DataGridViewX.SelectedRows
            If Me.IsLastRowInGroup(row.Index) Then
                row.Cells(Me.AndOrColumn.Index).Style.BackColor = Color.White
            End If
        Next

        CheckRibbon()
        PreviewTextBoxX.Text = Me.Condition

    End Sub

    Private Sub UngroupButtonItem_Click(sender As Object, e As EventArgs) Handles UngroupButtonItem.Click

        ' Clearing the flag also paints the rows white, so the And/Or cell needs no separate
        ' recoloring.
        Me.GroupSelectedRows(GroupIndexes.NoGroup)

        CheckRibbon()
        PreviewTextBoxX.Text = Me.Condition

    End Sub

    Private Sub AddButtonItem_Click(sender As Object, e As EventArgs) Handles AddButtonItem.Click
        ' Adding a row raises RowsAdded, which sets the default object type before the ribbon is
        ' checked again.
        Me.DataGridViewX.Rows.Add()
        CheckRibbon()
    End Sub

#Region "IXmlExtensions"

    Public Shared Function FromXmlStringVB(xmlString As String, workflowVersion As WorkflowVersion) As WorkflowConditionGenerator

        ' Parses the XML and builds a generator in plain, non-VB mode, passing the version's
        ' properties when a version is given. Malformed XML makes LoadXml throw; a Nothing string
        ' returns Nothing.
        If xmlString IsNot Nothing Then
            Dim xmlDoc As New XmlDocument
            xmlDoc.LoadXml(xmlString)
            If workflowVersion Is Nothing Then
                Return FromXml(xmlDoc.DocumentElement, Nothing)
            Else
                Return FromXml(xmlDoc.DocumentElement, workflowVersion.WorkflowVersionProperties)
            End If
        Else
            Return Nothing
        End If

    End Function

    Public Shared Function FromXmlString(xmlString As String, workflowVersion As WorkflowVersion, generateVBCode As Boolean) As WorkflowConditionGenerator

        If xmlString IsNot Nothing Then
            Dim xmlDoc As New XmlDocument
            xmlDoc.LoadXml(xmlString)
            ' With generateVBCode, the properties are read from workflowVersion without a Nothing
            ' check, so a version must be supplied. Without it, this works like FromXmlStringVB.
            If generateVBCode Then
                Return FromXml(xmlDoc.DocumentElement, workflowVersion.WorkflowVersionProperties, True)
            ElseIf workflowVersion Is Nothing Then
                Return FromXml(xmlDoc.DocumentElement, Nothing)
            Else
                Return FromXml(xmlDoc.DocumentElement, workflowVersion.WorkflowVersionProperties)
            End If
            
        Else
            Return Nothing
        End If

    End Function

    Private Shared Function FromXml(currentElement As XmlElement, workflowVersionProperties As GartaNiaObjectList(Of WorkflowVersionProperty)) As WorkflowConditionGenerator
        Return FromXml(currentElement, workflowVersionProperties, False)
    End Function

    Private Shared Function FromXml(currentElement As XmlElement, workflowVersionProperties As GartaNiaObjectList(Of WorkflowVersionProperty), generateVBCode As Boolean) As WorkflowConditionGenerator   

        ' Creates a new control and sets the VB flag before Initialize, so the menus match the
        ' mode. It then replaces the rows with those from each "table" child. The root element
        ' needs a numeric tableId attribute. CheckRibbon and PaintTable run last, because loaded
        ' rows carry group flags but no colors yet.
        If currentElement IsNot Nothing Then

            Dim ruleDesign As New WorkflowConditionGenerator

            ruleDesign.GenerateVBCondition = generateVBCode
            ruleDesign.Initialize(CType(CInt(currentElement.Attributes("tableId").Value), TableId), workflowVersionProperties)

            ruleDesign.DataGridViewX.Rows.Clear()

            If currentElement.HasChildNodes Then
                For Each childNode As XmlNode In currentElement.ChildNodes
                    Select Case childNode.Name
                        Case "table"
                            Dim test As XmlElement = TryCast(childNode, XmlElement)
                            If test IsNot Nothing Then TableFromXml(ruleDesign.DataGridViewX, test)
                    End Select
                Next
            End If

            ruleDesign.CheckRibbon()

            ruleDesign.PaintTable()

            Return ruleDesign
        Else
            Return Nothing
        End If

    End Function

    Public Function ToXmlString() As String

        Dim xmlDocument As New XmlDocument

        Dim root As XmlElement = xmlDocument.CreateElement("root")

        ' Serializes without the incomplete-rows prompt. The root element only serves as a parent
        ' for creating nodes and is not part of the result, which is the RuleDesign element's
        ' outer XML.
        Return Me.ToXml(root, "RuleDesign", False).OuterXml

    End Function

    Private Function ToXml(parentElement As XmlElement, elementName As String, Optional askIfNotFilled As Boolean = True) As XmlElement

        ' When askIfNotFilled is set and some row is incomplete, the user is asked whether to
        ' continue, and No returns Nothing. The element keeps the generated condition text as a
        ' copy next to the table id and the rows.
        If askIfNotFilled AndAlso Not Me.IsFilledTable(True) AndAlso
            Me.MsgBox(Fundamentals.Label.GetLabel("@Workflow_SomeRowsAreEmpty"), vbYesNo + MsgBoxStyle.Question, Nothing) <> vbYes Then
            Return Nothing
        Else

            Dim currentElement As XmlElement = parentElement.OwnerDocument.CreateElement(elementName)
            parentElement.AppendChild(currentElement)

            currentElement.SetAttribute("condition", Me.Condition)
            currentElement.SetAttribute("tableId", CInt(Me.TableId))

            TableToXml(currentElement, "table")

            Return currentElement

        End If

    End Function

    Private Function TableToXml(parentElement As XmlElement, elementName As String) As XmlElement

        Dim currentElement As XmlElement = parentElement.OwnerDocument.CreateElement(elementName)
        parentElement.AppendChild(currentElement)

        If Me.DataGridViewX.Rows IsNot Nothing AndAlso Me.DataGridViewX.Rows.Count > 0 Then

            For Each row As DataGridViewRow In Me.DataGridViewX.Rows
                ' Only rows that pass IsFilledRow are written, so incomplete rows are lost on a
                ' round trip.
                If Me.IsFilledRow(row.Index) Then RowToXml(row, currentElement, "row")
            Next

        End If

        Return currentElement

    End Function

    Private Function RowToXml(row As DataGridViewRow, parentElement As XmlElement, elementName As String) As XmlElement

        Dim currentElement As XmlElement = parentElement.OwnerDocument.CreateElement(elementName)
        parentElement.AppendChild(currentElement)

        ' Each row stores its group flag, object type id, field and operator items, the value with
        ' its type name, and the And/Or value.
        currentElement.SetAttribute("groupIndex", CInt(Me.GetRowGroupIndex(row.Index)))
        currentElement.SetAttribute("objectTypeCell", CInt(Me.GetLeftConditionTableId(row.Index)))

        Dim fieldItem As ComboItem = Me.GetRowFieldComboItem(row.Index)
        If fieldItem IsNot Nothing Then fieldItem.ToXml(currentElement, "fieldNameCell")

        Dim operatorCell As ComboItem = CType(row.Cells(Me.OperatorColumn.Index).Value, ComboItem)
        If Not operatorCell Is Nothing Then operatorCell.ToXml(currentElement, "operatorCell")

        ' conditionCellType records which of the four value types was stored, so RowFromXml can
        ' rebuild the same type. A value of any other type writes neither attribute.
        If TypeOf row.Cells(Me.ValueGridColumn.Index).Value Is ComboItem Then
            currentElement.SetAttribute("conditionCellType", GetType(ComboItem).FullName)
            CType(row.Cells(Me.ValueGridColumn.Index).Value, ComboItem).ToXml(currentElement, "conditionCell")
        ElseIf TypeOf row.Cells(Me.ValueGridColumn.Index).Value Is String Then
            currentElement.SetAttribute("conditionCellType", GetType(String).FullName)
            currentElement.SetAttribute("conditionCell", CStr(row.Cells(Me.ValueGridColumn.Index).Value))
        ElseIf TypeOf row.Cells(Me.ValueGridColumn.Index).Value Is Integer Then
            currentElement.SetAttribute("conditionCellType", GetType(Integer).FullName)
            currentElement.SetAttribute("conditionCell", CStr(row.Cells(Me.ValueGridColumn.Index).Value))
        ElseIf TypeOf row.Cells(Me.ValueGridColumn.Index).Value Is Double Then
            currentElement.SetAttribute("conditionCellType", GetType(Double).FullName)
            ' Doubles use the round-trip "R" format with the invariant culture, so the text parses
            ' back to the same value on any locale.
            currentElement.SetAttribute("conditionCell", CDbl(row.Cells(Me.ValueGridColumn.Index).Value).ToString("R", Globalization.CultureInfo.InvariantCulture))
        End If

        currentElement.SetAttribute("andOrCell", CInt(Me.GetRowAndOrOperator(row.Index)))

        Return currentElement

    End Function

    Private Shared Sub TableFromXml(ByRef table As DataGridViewX, currentElement As XmlElement)

        ' Adds one grid row for each "row" child and fills it. Each Rows.Add raises RowsAdded, so
        ' the control's menus must already be built.
        If currentElement.HasChildNodes Then
            For Each childNode As XmlNode In currentElement.ChildNodes
                Select Case childNode.Name
                    Case "row"
                        Dim test As XmlElement = TryCast(childNode, XmlElement)
                        If test IsNot Nothing Then
                            Dim rowIndex As Integer = table.Rows.Add()
                            RowFromXml(table.Rows(rowIndex), test)
                        End If
                End Select
            Next
        End If

    End Sub

    Private Shared Sub RowFromXml(ByRef row As DataGridViewRow, currentElement As XmlElement)

        ' Restores cells by column name, so the designer columns must keep the names
        ' ObjectTypeColumn, FieldNameColumn, OperatorColumn, ConditionColumn and AndOrColumn.
        ' Object type and And/Or are rebuilt from their stored integers as ComboItems with
        ' localized enum labels.
        row.Tag = CType(CInt(currentElement.Attributes("groupIndex").Value), GroupIndexes) 'grupowanie

        Dim objectTableId As TableId = CInt(currentElement.Attributes("objectTypeCell").Value)
        row.Cells("ObjectTypeColumn").Value = New ComboItem(objectTableId, GartaNia.Fundamentals.EnumValueToLabel.EnumValueToString(My.Application.Provider, objectTableId))

        row.Cells("FieldNameColumn").Value = ComboItem.FromXml(currentElement, "fieldNameCell")

        row.Cells("OperatorColumn").Value = ComboItem.FromXml(currentElement, "operatorCell")

        Dim conditionCellType As String = currentElement.Attributes("conditionCellType").Value

        'porownywany operator
        If conditionCellType = GetType(ComboItem).FullName Then
            row.Cells("ConditionColumn").Value = ComboItem.FromXml(currentElement, "conditionCell")

        ElseIf conditionCellType = GetType(String).FullName Then
            row.Cells("ConditionColumn").Value = currentElement.Attributes("conditionCell").Value

        ElseIf conditionCellType = GetType(Integer).FullName Then
            row.Cells("ConditionColumn").Value = CInt(currentElement.Attributes("conditionCell").Value)

        ElseIf conditionCellType = GetType(Double).FullName Then
            Dim doubleValue As Double
            ' Invariant parsing matches what RowToXml writes; if it fails, the text goes through
            ' the culture-dependent CDbl instead.
            If Not Double.TryParse(currentElement.Attributes("conditionCell").Value, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, doubleValue) Then
                doubleValue = CDbl(currentElement.Attributes("conditionCell").Value)
            End If
            row.Cells("ConditionColumn").Value = doubleValue

        End If

        ' An And/Or stored as 0, which is what an empty cell is saved as, still becomes a
        ' ComboItem here.
        Dim andOr As RowOperators = CInt(currentElement.Attributes("andOrCell").Value)
        row.Cells("AndOrColumn").Value = New ComboItem(andOr, GartaNia.Fundamentals.EnumValueToLabel.EnumValueToString(My.Application.Provider, andOr))

    End Sub

#End Region

#Region "Groups"

    ''' <summary>
    ''' Powers of two, so that row flags can be ORed into one mask in GetFreeGroupIndex; there are
    ''' only four groups.
    ''' </summary>
    <Flags()>
    Enum GroupIndexes
        NoGroup = 0
        Group1 = 1
        Group2 = 2
        Group3 = 4
        Group4 = 8
    End Enum

    ''' <summary>
    ''' Result of GetSelectionGroupState. Unknown is its starting value.
    ''' </summary>
    Enum GroupState
        Unknown = -1
        Ungrouped
        Grouped
        Corrupted
    End Enum

#End Region

End Class
End Namespace
