Namespace Global.GartaNia.Client.UserInterface.BaseClasses
    ''' <summary>
    ''' Builds the context menus of fields and tags that the tagged editors and the condition
    ''' generator offer. A menu item that holds a ComboItem hands it to the owner through
    ''' IObjectWithMenu.MenuItemSelected(ComboItem); an item that holds a tag hands the tag text
    ''' through MenuItemSelected(String). Group items (submenus) hand on nothing. The custom
    ''' (meta form) fields come from SetCustomFieldList, or are loaded once when it was not called.
    ''' </summary>
    Public Class MenuLoaderForConditionGenerator

        Private Shared _CustomFieldList As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field)

        Private ReadOnly _ObjectWithMenu As Global.GartaNia.SharedControls.IObjectWithMenu
        Private ReadOnly _TableId As Fundamentals.Enums.TableId

        Public Sub New(objectWithMenu As Global.GartaNia.SharedControls.IObjectWithMenu, tableId As Fundamentals.Enums.TableId)
            _ObjectWithMenu = objectWithMenu
            _TableId = tableId
        End Sub

        Public ReadOnly Property TableId As Fundamentals.Enums.TableId
            Get
                Return _TableId
            End Get
        End Property

        ''' <summary>True while the menus serve a condition (the system fields a condition can test).</summary>
        Public Property IsIEConditionMenu As Boolean

#Region "Custom field list"

        Public Shared Sub SetCustomFieldList(fields As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field))
            _CustomFieldList = fields
        End Sub

        Public Shared Sub ClearCustomFieldsCache()
            _CustomFieldList = Nothing
        End Sub

        Private Shared Function CustomFieldList() As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field)
            If _CustomFieldList Is Nothing AndAlso Global.GartaNia.SharedControls.My.Application.Provider IsNot Nothing Then
                _CustomFieldList = Fundamentals.Model.MetaForms.Field.LoadAll(Global.GartaNia.SharedControls.My.Application.Provider)
            End If
            Return _CustomFieldList
        End Function

        ''' <summary>The field types whose values a tag or a condition can use.</summary>
        Protected Function GetAvailabelBaseFieldTypeList() As Fundamentals.Enums.Designer.BaseFieldType()
            Return {Fundamentals.Enums.Designer.BaseFieldType.Integer, Fundamentals.Enums.Designer.BaseFieldType.Double,
                    Fundamentals.Enums.Designer.BaseFieldType.CheckBox, Fundamentals.Enums.Designer.BaseFieldType.RadioButton,
                    Fundamentals.Enums.Designer.BaseFieldType.Date, Fundamentals.Enums.Designer.BaseFieldType.ComboBox,
                    Fundamentals.Enums.Designer.BaseFieldType.UserPicker, Fundamentals.Enums.Designer.BaseFieldType.Text,
                    Fundamentals.Enums.Designer.BaseFieldType.MultiLineText, Fundamentals.Enums.Designer.BaseFieldType.ContactSelector,
                    Fundamentals.Enums.Designer.BaseFieldType.GroupPicker, Fundamentals.Enums.Designer.BaseFieldType.Boolean}
        End Function

        Private Shared Function CustomFieldItem(field As Fundamentals.Model.MetaForms.Field) As Global.GartaNia.SharedControls.ComboItem
            Return New Global.GartaNia.SharedControls.ComboItem(field.FieldId, field.DisplayName, field.Name, -1, field.Type)
        End Function

#End Region

#Region "Menu items"

        Protected Function AddComboItemMenu(contextMenuStrip As System.Windows.Forms.ContextMenuStrip, item As Global.GartaNia.SharedControls.ComboItem) As System.Windows.Forms.ToolStripMenuItem
            Dim menuItem As System.Windows.Forms.ToolStripMenuItem = NewComboItemMenuItem(item)
            contextMenuStrip.Items.Add(menuItem)
            Return menuItem
        End Function

        Protected Function AddComboItemMenu(toolStripMenuItem As System.Windows.Forms.ToolStripMenuItem, item As Global.GartaNia.SharedControls.ComboItem) As System.Windows.Forms.ToolStripMenuItem
            Dim menuItem As System.Windows.Forms.ToolStripMenuItem = NewComboItemMenuItem(item)
            toolStripMenuItem.DropDownItems.Add(menuItem)
            Return menuItem
        End Function

        Private Function NewComboItemMenuItem(item As Global.GartaNia.SharedControls.ComboItem) As System.Windows.Forms.ToolStripMenuItem
            Dim menuItem As New System.Windows.Forms.ToolStripMenuItem(item.DisplayMember) With {.Tag = item}
            AddHandler menuItem.Click, AddressOf ComboItemMenuItem_Click
            Return menuItem
        End Function

        Private Sub ComboItemMenuItem_Click(sender As Object, e As EventArgs)
            Dim menuItem As System.Windows.Forms.ToolStripMenuItem = DirectCast(sender, System.Windows.Forms.ToolStripMenuItem)
            ' An item with a submenu only opens it.
            If menuItem.DropDownItems.Count = 0 Then
                _ObjectWithMenu.MenuItemSelected(DirectCast(menuItem.Tag, Global.GartaNia.SharedControls.ComboItem))
            End If
        End Sub

        Private Sub TagMenuItem_Click(sender As Object, e As EventArgs)
            Dim menuItem As System.Windows.Forms.ToolStripMenuItem = DirectCast(sender, System.Windows.Forms.ToolStripMenuItem)
            If menuItem.DropDownItems.Count = 0 AndAlso Not String.IsNullOrEmpty(CStr(menuItem.Tag)) Then
                _ObjectWithMenu.MenuItemSelected(CStr(menuItem.Tag))
            End If
        End Sub

        ''' <summary>A first-level item that inserts tag (for example "[Dno_Link]").</summary>
        Protected Function AddFirstLevelMenuItem(contextMenuStrip As System.Windows.Forms.ContextMenuStrip, text As String, fieldType As Fundamentals.Enums.Designer.BaseFieldType, tag As String) As System.Windows.Forms.ToolStripMenuItem
            Return AddTextMenuItem(contextMenuStrip, text, tag)
        End Function

        ''' <summary>A first-level group named (and keyed) name, to hold a submenu.</summary>
        Protected Function AddFirstLevelMenuItem(name As String, fieldType As Fundamentals.Enums.Designer.BaseFieldType, contextMenuStrip As System.Windows.Forms.ContextMenuStrip) As System.Windows.Forms.ToolStripMenuItem
            Dim menuItem As New System.Windows.Forms.ToolStripMenuItem(name) With {.Name = name, .Tag = New Global.GartaNia.SharedControls.ComboItem(CInt(fieldType), name)}
            contextMenuStrip.Items.Add(menuItem)
            Return menuItem
        End Function

        ''' <summary>An item showing text that inserts tag; with an empty tag it only holds a submenu.</summary>
        Protected Function AddTextMenuItem(contextMenuStrip As System.Windows.Forms.ContextMenuStrip, text As String, tag As String) As System.Windows.Forms.ToolStripMenuItem
            Dim menuItem As New System.Windows.Forms.ToolStripMenuItem(text) With {.Tag = tag}
            AddHandler menuItem.Click, AddressOf TagMenuItem_Click
            contextMenuStrip.Items.Add(menuItem)
            Return menuItem
        End Function

        ''' <summary>An item showing tag that inserts it in square brackets.</summary>
        Protected Sub AddTextMenuItemWithTag(toolStripMenuItem As System.Windows.Forms.ToolStripMenuItem, tag As String)
            Dim menuItem As New System.Windows.Forms.ToolStripMenuItem(tag) With {.Tag = "[" & tag & "]"}
            AddHandler menuItem.Click, AddressOf TagMenuItem_Click
            toolStripMenuItem.DropDownItems.Add(menuItem)
        End Sub

        Protected Sub RenderComboitemListMenu(contextMenuStrip As System.Windows.Forms.ContextMenuStrip, items As IEnumerable(Of Global.GartaNia.SharedControls.ComboItem))
            For Each item As Global.GartaNia.SharedControls.ComboItem In items
                AddComboItemMenu(contextMenuStrip, item)
            Next
        End Sub

        Protected Sub RenderComboitemListMenu(toolStripMenuItem As System.Windows.Forms.ToolStripMenuItem, items As IEnumerable(Of Global.GartaNia.SharedControls.ComboItem))
            For Each item As Global.GartaNia.SharedControls.ComboItem In items
                AddComboItemMenu(toolStripMenuItem, item)
            Next
        End Sub

#End Region

#Region "Field menus"

        ''' <summary>
        ''' One item per custom field of the given types, sorted by shown name. A user or contact
        ''' picker field also gets the system fields AddPickerSystemFieldMenu gives it.
        ''' </summary>
        Protected Sub AddCustomFieldMenu(contextMenuStrip As System.Windows.Forms.ContextMenuStrip, baseFieldTypes As Fundamentals.Enums.Designer.BaseFieldType())
            For Each field As Fundamentals.Model.MetaForms.Field In CustomFields(baseFieldTypes, Nothing)
                Dim menuItem As System.Windows.Forms.ToolStripMenuItem = AddComboItemMenu(contextMenuStrip, CustomFieldItem(field))
                AddPickerSystemFieldMenu(menuItem, field.Type, field.Name)
            Next
        End Sub

        ''' <summary>The custom fields of fieldType under toolStripMenuItem, leaving out excludeFieldName.</summary>
        Protected Sub AddCustomFieldMenu(toolStripMenuItem As System.Windows.Forms.ToolStripMenuItem, fieldType As Fundamentals.Enums.Designer.BaseFieldType, excludeFieldName As String)
            For Each field As Fundamentals.Model.MetaForms.Field In CustomFields({fieldType}, excludeFieldName)
                AddComboItemMenu(toolStripMenuItem, CustomFieldItem(field))
            Next
        End Sub

        Private Shared Function CustomFields(baseFieldTypes As Fundamentals.Enums.Designer.BaseFieldType(), excludeFieldName As String) As List(Of Fundamentals.Model.MetaForms.Field)
            Dim result As New List(Of Fundamentals.Model.MetaForms.Field)
            Dim fields = CustomFieldList()
            If fields Is Nothing Then
                Return result
            End If
            For Each field As Fundamentals.Model.MetaForms.Field In fields
                If Not String.IsNullOrEmpty(field.Name) AndAlso baseFieldTypes.Contains(field.Type) AndAlso field.Name <> excludeFieldName Then
                    result.Add(field)
                End If
            Next
            result.Sort(Function(a, b) String.Compare(a.DisplayName, b.DisplayName, StringComparison.CurrentCultureIgnoreCase))
            Return result
        End Function

        ''' <summary>A "System fields" submenu with one item per built-in field.</summary>
        Protected Sub AddSystemFieldsMenu(contextMenuStrip As System.Windows.Forms.ContextMenuStrip, systemFields As List(Of Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField))
            If systemFields Is Nothing OrElse systemFields.Count = 0 Then
                Return
            End If
            Dim menuName As String = Fundamentals.Label.GetLabel("@General_SystemFields")
            If contextMenuStrip.Items.ContainsKey(menuName) Then
                contextMenuStrip.Items.RemoveByKey(menuName)
            End If
            Dim groupItem As System.Windows.Forms.ToolStripMenuItem = AddFirstLevelMenuItem(menuName, Fundamentals.Enums.Designer.BaseFieldType.BuiltIn, contextMenuStrip)
            For Each builtInField As Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField In systemFields
                Dim item As New Global.GartaNia.SharedControls.ComboItem(Fundamentals.EnumValueToLabel.EnumValueToString(Global.GartaNia.SharedControls.My.Application.Provider, builtInField), builtInField.ToString(), CInt(builtInField))
                item.BaseFieldType = Fundamentals.Enums.Designer.BaseFieldType.BuiltIn
                AddComboItemMenu(groupItem, item)
            Next
        End Sub

        ''' <summary>The system fields of currentTableId (those a condition can test when isIECondition).</summary>
        Protected Sub AddSystemFieldsMenu(contextMenuStrip As System.Windows.Forms.ContextMenuStrip, currentTableId As Fundamentals.Enums.TableId, isIECondition As Boolean)
            AddSystemFieldsMenu(contextMenuStrip, Global.GartaNia.Functions.Field.FillSystemFields(currentTableId, isIECondition, False))
        End Sub

#End Region

#Region "Menus the derived loaders fill in"

        Public Overridable Sub RenderSetMetaFormFieldListMenu(contextMenuStrip As System.Windows.Forms.ContextMenuStrip)
            contextMenuStrip.Items.Clear()
            AddCustomFieldMenu(contextMenuStrip, GetAvailabelBaseFieldTypeList())
        End Sub

        Public Overridable Sub RenderWorkflowPropertiesValueMenu(contextMenuStrip As System.Windows.Forms.ContextMenuStrip)
            contextMenuStrip.Items.Clear()
        End Sub

        Public Overridable Sub RenderUserPickerValuesMenu(contextMenuStrip As System.Windows.Forms.ContextMenuStrip, excludeFieldName As String)
            contextMenuStrip.Items.Clear()
            For Each field As Fundamentals.Model.MetaForms.Field In CustomFields({Fundamentals.Enums.Designer.BaseFieldType.UserPicker}, excludeFieldName)
                AddComboItemMenu(contextMenuStrip, CustomFieldItem(field))
            Next
        End Sub

        Public Overridable Sub AddWorkflowSystemPropertiesMenu(ByRef contextMenuStrip As System.Windows.Forms.ContextMenuStrip)
        End Sub

        Protected Overridable Sub AddWorkflowSystemPropertiesMenu(ByRef toolStripMenuItem As System.Windows.Forms.ToolStripMenuItem, valueType As Fundamentals.Enums.Workflow.ValueType)
        End Sub

        Protected Overridable Sub AddWorkflowPropertiesMenu(ByRef contextMenuStrip As System.Windows.Forms.ContextMenuStrip)
        End Sub

        Protected Overridable Sub AddPickerSystemFieldMenu(toolStripMenuItem As System.Windows.Forms.ToolStripMenuItem, fieldType As Fundamentals.Enums.Designer.BaseFieldType, fieldName As String)
        End Sub

        ''' <summary>Whether name is a field of the open designer; none without one.</summary>
        Protected Overridable Function CheckNameInFieldNameList(name As String) As Boolean
            Return False
        End Function

#End Region

#Region "Condition generator menus"

        ''' <summary>The object types a condition row can test: the edited object itself and the workflow properties.</summary>
        Public Sub RenderObjectTypeMenu(contextMenuStrip As System.Windows.Forms.ContextMenuStrip, tableId As Fundamentals.Enums.TableId)
            contextMenuStrip.Items.Clear()
            Dim provider = Global.GartaNia.SharedControls.My.Application.Provider
            For Each objectType As Fundamentals.Enums.TableId In {tableId, Fundamentals.Enums.TableId.Workflow}.Distinct()
                AddComboItemMenu(contextMenuStrip, New Global.GartaNia.SharedControls.ComboItem(CInt(objectType), Fundamentals.EnumValueToLabel.EnumValueToString(provider, objectType)))
            Next
        End Sub

        Public Sub RenderAndOrMenu(contextMenuStrip As System.Windows.Forms.ContextMenuStrip)
            contextMenuStrip.Items.Clear()
            Dim provider = Global.GartaNia.SharedControls.My.Application.Provider
            For Each rowOperator As Fundamentals.Enums.RowOperators In {Fundamentals.Enums.RowOperators.AND, Fundamentals.Enums.RowOperators.OR}
                AddComboItemMenu(contextMenuStrip, New Global.GartaNia.SharedControls.ComboItem(CInt(rowOperator), Fundamentals.EnumValueToLabel.EnumValueToString(provider, rowOperator)))
            Next
        End Sub

        ''' <summary>The operators the field of the row allows (see GetAllowedOperators).</summary>
        Public Sub RenderConditionOperatorMenu(contextMenuStrip As System.Windows.Forms.ContextMenuStrip, fieldComboItem As Global.GartaNia.SharedControls.ComboItem, allOperators As Boolean)
            contextMenuStrip.Items.Clear()
            Dim provider = Global.GartaNia.SharedControls.My.Application.Provider
            For Each operation As Fundamentals.Enums.Operations In GetAllowedOperators(fieldComboItem, allOperators)
                AddComboItemMenu(contextMenuStrip, New Global.GartaNia.SharedControls.ComboItem(CInt(operation), Fundamentals.EnumValueToLabel.EnumValueToString(provider, operation)))
            Next
        End Sub

        ''' <summary>
        ''' The values a built-in field can be compared with: true and false for a boolean field;
        ''' other built-in fields offer no fixed values, so the menu stays empty.
        ''' </summary>
        Public Sub RenderBuiltInFieldValuesMenu(contextMenuStrip As System.Windows.Forms.ContextMenuStrip, builtInField As Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField)
            contextMenuStrip.Items.Clear()
            Dim provider = Global.GartaNia.SharedControls.My.Application.Provider
            Select Case Converting.ConvertToBaseFieldType(builtInField)
                Case Fundamentals.Enums.Designer.BaseFieldType.Bool, Fundamentals.Enums.Designer.BaseFieldType.YesNo, Fundamentals.Enums.Designer.BaseFieldType.Boolean
                    For Each value As Boolean In {True, False}
                        AddComboItemMenu(contextMenuStrip, New Global.GartaNia.SharedControls.ComboItem(If(value, 1, 0), Fundamentals.EnumValueToLabel.EnumValueToString(provider, value), CStr(value), -1, Fundamentals.Enums.Designer.BaseFieldType.Bool))
                    Next
            End Select
        End Sub

        ''' <summary>
        ''' The operators a field of the given type can be tested with; the first is the default
        ''' when the field changes. allOperators gives every text and number operator whatever the type.
        ''' </summary>
        Public Shared Function GetAllowedOperators(fieldComboItem As Global.GartaNia.SharedControls.ComboItem, allOperators As Boolean) As List(Of Fundamentals.Enums.Operations)
            Dim textOperators As Fundamentals.Enums.Operations() = {Fundamentals.Enums.Operations.Equal, Fundamentals.Enums.Operations.NotEqual,
                Fundamentals.Enums.Operations.Contains, Fundamentals.Enums.Operations.NotContains, Fundamentals.Enums.Operations.StartsWith,
                Fundamentals.Enums.Operations.NotStartsWith, Fundamentals.Enums.Operations.EndsWith, Fundamentals.Enums.Operations.NotEndsWith,
                Fundamentals.Enums.Operations.IsEmpty}
            Dim numberOperators As Fundamentals.Enums.Operations() = {Fundamentals.Enums.Operations.Equal, Fundamentals.Enums.Operations.NotEqual,
                Fundamentals.Enums.Operations.Less, Fundamentals.Enums.Operations.LessEqual, Fundamentals.Enums.Operations.Great,
                Fundamentals.Enums.Operations.GreatEqual, Fundamentals.Enums.Operations.IsEmpty}
            If allOperators Then Return textOperators.Union(numberOperators).ToList()
            Select Case SingleConditionRow.GetSystemTypeOfField(fieldComboItem)
                Case Fundamentals.Enums.Designer.BaseFieldType.Integer, Fundamentals.Enums.Designer.BaseFieldType.Double,
                     Fundamentals.Enums.Designer.BaseFieldType.Numeric, Fundamentals.Enums.Designer.BaseFieldType.Date
                    Return numberOperators.ToList()
                Case Fundamentals.Enums.Designer.BaseFieldType.Bool, Fundamentals.Enums.Designer.BaseFieldType.YesNo,
                     Fundamentals.Enums.Designer.BaseFieldType.Boolean, Fundamentals.Enums.Designer.BaseFieldType.CheckBox
                    Return New List(Of Fundamentals.Enums.Operations) From {Fundamentals.Enums.Operations.Equal, Fundamentals.Enums.Operations.NotEqual}
                Case Fundamentals.Enums.Designer.BaseFieldType.User, Fundamentals.Enums.Designer.BaseFieldType.UserGroup,
                     Fundamentals.Enums.Designer.BaseFieldType.UserPicker, Fundamentals.Enums.Designer.BaseFieldType.GroupPicker
                    Return New List(Of Fundamentals.Enums.Operations) From {Fundamentals.Enums.Operations.PickerEqual,
                        Fundamentals.Enums.Operations.PickerContainAll, Fundamentals.Enums.Operations.PickerNOTContainAny, Fundamentals.Enums.Operations.IsEmpty}
                Case Fundamentals.Enums.Designer.BaseFieldType.MultiEntry, Fundamentals.Enums.Designer.BaseFieldType.MultiEntryWithValuesForSelect
                    Return New List(Of Fundamentals.Enums.Operations) From {Fundamentals.Enums.Operations.In, Fundamentals.Enums.Operations.NotIn, Fundamentals.Enums.Operations.IsEmpty}
                Case Else
                    Return textOperators.ToList()
            End Select
        End Function

#End Region

    End Class
End Namespace
