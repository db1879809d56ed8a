Namespace Global.GartaNia.Client.SetMetaFormFieldListEditor
    ''' <summary>
    ''' Base of the grid editors whose cells are filled from context menus (the condition generator
    ''' and the meta form field list editor). The derived control hands its grid and grid menu over
    ''' in _DataGrid and _DataGridContextMenu, and names its field and value columns and the value
    ''' menu. A chosen menu item reaches the current cell through MenuItemSelected. A menu opened
    ''' for a cell is shown at the start location taken when the cell began editing.
    ''' </summary>
    Public Class GreedWithMenu
        Inherits System.Windows.Forms.UserControl
        Implements Global.GartaNia.SharedControls.IObjectWithMenu

        Protected _DataGrid As System.Windows.Forms.DataGridView
        Protected _DataGridContextMenu As System.Windows.Forms.ContextMenuStrip
        ''' <summary>Off while menus are rendered, so cell changes then run no checks.</summary>
        Protected _EnableRaiseEvents As Boolean = True
        Protected _EnableShowErrorMessge As Boolean = True
        Protected _ErrorMsgCaption As String = Nothing
        ''' <summary>On, the select fields (country, language, currency) are not offered as menus.</summary>
        Protected _ShowAdvancedPossibilities As Boolean = False

        Private _StartLocation As System.Drawing.Point? = Nothing
        Private _MenuLoader As Global.GartaNia.Client.UserInterface.BaseClasses.MenuLoaderForConditionGenerator

        Public Property TableId As Fundamentals.Enums.TableId

        <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
        Public Property MenuLoader As Global.GartaNia.Client.UserInterface.BaseClasses.MenuLoaderForConditionGenerator
            Get
                Return _MenuLoader
            End Get
            Set(value As Global.GartaNia.Client.UserInterface.BaseClasses.MenuLoaderForConditionGenerator)
                _MenuLoader = value
            End Set
        End Property

#Region "Overridables"

        Protected Overridable ReadOnly Property FieldGridColumn As System.Windows.Forms.DataGridViewTextBoxColumn
            Get
                Return Nothing
            End Get
        End Property

        Protected Overridable ReadOnly Property ValueGridColumn As System.Windows.Forms.DataGridViewTextBoxColumn
            Get
                Return Nothing
            End Get
        End Property

        Protected Overridable ReadOnly Property RightGridColumnContextMenu As System.Windows.Forms.ContextMenuStrip
            Get
                Return Nothing
            End Get
        End Property

        Protected Overridable Sub CheckRibbon()
        End Sub

        Protected Overridable Sub BuildGridContextMenu()
        End Sub

        ''' <summary>The grid has no operator column here; Nothing is the enum's zero value.</summary>
        Protected Overridable Function GetRowOperator(ByVal rowIndex As Integer) As Fundamentals.Enums.Operations
            Return Nothing
        End Function

#End Region

#Region "IObjectWithMenu"

        Public Overridable Sub MenuItemSelected(item As Global.GartaNia.SharedControls.ComboItem) Implements Global.GartaNia.SharedControls.IObjectWithMenu.MenuItemSelected
            If _DataGrid Is Nothing OrElse _DataGrid.CurrentCell Is Nothing Then Return
            _DataGrid.CurrentCell.Value = item
            CheckRibbon()
        End Sub

        Public Overridable Sub MenuItemSelected(item As String) Implements Global.GartaNia.SharedControls.IObjectWithMenu.MenuItemSelected
            If _DataGrid Is Nothing OrElse _DataGrid.CurrentCell Is Nothing Then Return
            _DataGrid.CurrentCell.Value = item
            CheckRibbon()
        End Sub

#End Region

#Region "Menu location"

        Protected Function IsStartLocationNotSet() As Boolean
            Return Not _StartLocation.HasValue
        End Function

        ''' <summary>Keeps the lower left corner of the cell that begins editing.</summary>
        Protected Sub SetStartLocation(e As System.Windows.Forms.DataGridViewCellCancelEventArgs)
            If _DataGrid Is Nothing OrElse e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            Dim rect As System.Drawing.Rectangle = _DataGrid.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False)
            _StartLocation = New System.Drawing.Point(rect.Left, rect.Bottom)
        End Sub

        Protected Sub ClearStartLocation()
            _StartLocation = Nothing
        End Sub

        ''' <summary>The start location, or else the lower left corner of the current cell.</summary>
        Protected Function GetMenuLocation() As System.Drawing.Point
            If _StartLocation.HasValue Then Return _StartLocation.Value
            If _DataGrid IsNot Nothing AndAlso _DataGrid.CurrentCell IsNot Nothing Then
                Dim rect As System.Drawing.Rectangle = _DataGrid.GetCellDisplayRectangle(_DataGrid.CurrentCell.ColumnIndex, _DataGrid.CurrentCell.RowIndex, False)
                Return New System.Drawing.Point(rect.Left, rect.Bottom)
            End If
            Return System.Drawing.Point.Empty
        End Function

        Private Sub ShowValueMenu()
            RightGridColumnContextMenu.Show(_DataGrid, GetMenuLocation())
        End Sub

#End Region

#Region "Row values"

        Protected Function GetRowFieldComboItem(ByVal rowIndex As Integer) As Global.GartaNia.SharedControls.ComboItem
            If _DataGrid Is Nothing OrElse FieldGridColumn Is Nothing OrElse rowIndex < 0 OrElse rowIndex >= _DataGrid.Rows.Count Then Return Nothing
            Return TryCast(_DataGrid.Rows(rowIndex).Cells(FieldGridColumn.Index).Value, Global.GartaNia.SharedControls.ComboItem)
        End Function

        ''' <summary>The left side of a row is its field.</summary>
        Protected Function GetLeftConditionComboItem(ByVal rowIndex As Integer) As Global.GartaNia.SharedControls.ComboItem
            Return GetRowFieldComboItem(rowIndex)
        End Function

        ''' <summary>
        ''' After the operator changes, a value that no longer fits it is cleared: an emptiness test
        ''' takes only true/false, and other operators take no true/false unless the field is boolean.
        ''' </summary>
        Protected Sub FixRightCondition(ByVal rowIndex As Integer)
            If _DataGrid Is Nothing OrElse ValueGridColumn Is Nothing OrElse rowIndex < 0 OrElse rowIndex >= _DataGrid.Rows.Count Then Return
            Dim cell As System.Windows.Forms.DataGridViewCell = _DataGrid.Rows(rowIndex).Cells(ValueGridColumn.Index)
            If cell.Value Is Nothing Then Return
            Dim needsBool As Boolean = GetRowOperator(rowIndex) = Fundamentals.Enums.Operations.IsEmpty OrElse
                SingleConditionRow.GetSystemTypeOfField(GetLeftConditionComboItem(rowIndex)) = Fundamentals.Enums.Designer.BaseFieldType.Bool
            Dim item As Global.GartaNia.SharedControls.ComboItem = TryCast(cell.Value, Global.GartaNia.SharedControls.ComboItem)
            Dim isBool As Boolean = item IsNot Nothing AndAlso item.BaseFieldType = Fundamentals.Enums.Designer.BaseFieldType.Bool
            If needsBool <> isBool Then cell.Value = Nothing
        End Sub

#End Region

#Region "Value editors"

        ''' <summary>Leaves the in-place editor open for a typed value of the given type.</summary>
        Protected Function EditSimpleValue(valueType As System.Type) As Boolean
            _DataGrid.CurrentCell.ValueType = valueType
            Return False
        End Function

        Protected Function BuildTrueFalseValueMenu() As Boolean
            Dim menu As System.Windows.Forms.ContextMenuStrip = RightGridColumnContextMenu
            menu.Items.Clear()
            AddValueMenuItem(menu, New Global.GartaNia.SharedControls.ComboItem(1, Fundamentals.Label.GetLabel("@General_True"), "True", -1, Fundamentals.Enums.Designer.BaseFieldType.Bool))
            AddValueMenuItem(menu, New Global.GartaNia.SharedControls.ComboItem(0, Fundamentals.Label.GetLabel("@General_False"), "False", -1, Fundamentals.Enums.Designer.BaseFieldType.Bool))
            ShowValueMenu()
            Return True
        End Function

        Protected Function BuildCheckComboItem() As Boolean
            Return BuildTrueFalseValueMenu()
        End Function

        ''' <summary>The values of the built-in field the row tests (the used template by default).</summary>
        Protected Function BuildSystemFieldValues() As Boolean
            Dim field As Global.GartaNia.SharedControls.ComboItem = GetLeftConditionComboItem(_DataGrid.CurrentCell.RowIndex)
            Dim builtInField As Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField
            If field IsNot Nothing AndAlso field.BaseFieldType = Fundamentals.Enums.Designer.BaseFieldType.BuiltInField Then
                builtInField = CType(field.TypeMember, Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField)
            Else
                builtInField = Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.UsedTemplate
            End If
            MenuLoader.RenderBuiltInFieldValuesMenu(RightGridColumnContextMenu, builtInField)
            ShowValueMenu()
            Return True
        End Function

        ''' <summary>A menu of the countries, languages or currencies the select field offers.</summary>
        Protected Function BuildSelectComboItem(fieldValue As Integer, type As Fundamentals.Enums.Designer.BaseFieldType) As Boolean
            Dim provider = Global.GartaNia.SharedControls.My.Application.Provider
            Dim items As IEnumerable = Nothing
            Select Case type
                Case Fundamentals.Enums.Designer.BaseFieldType.CountryComboWithValues
                    items = Fundamentals.Model.AddressBook.Country.LoadAll(provider, False)
                Case Fundamentals.Enums.Designer.BaseFieldType.LanguageComboWithValues
                    items = Fundamentals.Model.Localization.Language.LoadAll(provider)
                Case Fundamentals.Enums.Designer.BaseFieldType.CurrencyComboWithValues
                    items = Fundamentals.Model.Currency.Currency.LoadAll(provider)
            End Select
            Dim menu As System.Windows.Forms.ContextMenuStrip = RightGridColumnContextMenu
            menu.Items.Clear()
            If items IsNot Nothing Then
                For Each o As Object In items
                    AddValueMenuItem(menu, New Global.GartaNia.SharedControls.ComboItem(CInt(o.Id), DisplayText(o), Nothing, fieldValue, type))
                Next
            End If
            ShowValueMenu()
            Return True
        End Function

        ''' <summary>A journal item is given by its number, typed in place.</summary>
        Protected Function BuildPickerComboItem(fieldValue As Integer) As Boolean
            Return EditSimpleValue(GetType(Integer))
        End Function

        ''' <summary>The user picker fields of the form.</summary>
        Protected Function BuildUserPickerComboItem() As Boolean
            MenuLoader.RenderUserPickerValuesMenu(RightGridColumnContextMenu, Nothing)
            ShowValueMenu()
            Return True
        End Function

        ''' <summary>The user groups.</summary>
        Protected Function BuildUserGroupPickerComboItem() As Boolean
            Dim menu As System.Windows.Forms.ContextMenuStrip = RightGridColumnContextMenu
            menu.Items.Clear()
            For Each group As Fundamentals.Model.Users.Group In Fundamentals.Model.Users.Group.LoadAll(Global.GartaNia.SharedControls.My.Application.Provider)
                AddValueMenuItem(menu, New Global.GartaNia.SharedControls.ComboItem(CInt(CObj(group).Id), group.Name, group.Name, -1, Fundamentals.Enums.Designer.BaseFieldType.UserGroup))
            Next
            ShowValueMenu()
            Return True
        End Function

        Private Shared Function DisplayText(o As Object) As String
            For Each name As String In {"DisplayName", "Name"}
                Dim p As System.Reflection.PropertyInfo = o.GetType().GetProperty(name)
                If p IsNot Nothing AndAlso p.GetIndexParameters().Length = 0 Then Return CStr(p.GetValue(o, Nothing))
            Next
            Return o.ToString()
        End Function

        Private Sub AddValueMenuItem(menu As System.Windows.Forms.ContextMenuStrip, item As Global.GartaNia.SharedControls.ComboItem)
            Dim menuItem As New System.Windows.Forms.ToolStripMenuItem(item.DisplayMember) With {.Tag = item}
            AddHandler menuItem.Click, AddressOf ValueMenuItem_Click
            menu.Items.Add(menuItem)
        End Sub

        Private Sub ValueMenuItem_Click(sender As Object, e As EventArgs)
            CType(Me, Global.GartaNia.SharedControls.IObjectWithMenu).MenuItemSelected(CType(CType(sender, System.Windows.Forms.ToolStripMenuItem).Tag, Global.GartaNia.SharedControls.ComboItem))
        End Sub

#End Region

        Protected Shadows Function MsgBox(prompt As Object, Optional buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional title As Object = Nothing) As MsgBoxResult
            Return Microsoft.VisualBasic.Interaction.MsgBox(prompt, buttons, title)
        End Function

    End Class
End Namespace
