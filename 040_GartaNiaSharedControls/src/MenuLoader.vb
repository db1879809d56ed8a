' Fills Windows Forms context menus with the field, workflow starter, workflow property and
' activity tag entries that the workflow designer offers, using the menu helpers of
' MenuLoaderForConditionGenerator. Each Render method is an entry point that usually clears the
' strip and then calls the Add helpers in a fixed order. The helpers turn lists of workflow
' properties, designer tags or enum values into ComboItem entries. State shared across calls is
' the workflow version property list given to the constructor, the active field names read once
' from the current designer, and two flags. RenderTaggedTextEditorMenu switches these flags on
' only while it runs, so that the overridden picker and starter helpers add contact and user
' sub-fields.
Imports System.ComponentModel
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.MicrosoftOfficeProperty
Imports GartaNia.Fundamentals.Model.Workflow

Partial Public Class MenuLoader
    Inherits MenuLoaderForConditionGenerator

    ''' <summary>
    ''' Properties of the workflow version offered under the Properties submenu; it may be Nothing,
    ''' which the helpers treat like an empty list.
    ''' </summary>
    Private _WorkflowVersionProperties As GartaNiaObjectList(Of WorkflowVersionProperty) = Nothing
    ''' <summary>
    ''' When True, AddPickerSystemFieldMenu expands Contact fields into their built-in sub-fields;
    ''' it is set only for the duration of RenderTaggedTextEditorMenu.
    ''' </summary>
    Private _AddSystemFieldsForContacts As Boolean = False
    ''' <summary>
    ''' When True, User fields get built-in sub-fields and AddWorkflowStarterMenu builds a starter
    ''' submenu instead of plain entries; like the contact flag, it is only on during
    ''' RenderTaggedTextEditorMenu.
    ''' </summary>
    Private _AddSystemFieldsForUser As Boolean = False
    ''' <summary>
    ''' Names of the fields active in the designer, read once in the constructor; it stays empty
    ''' when no designer instance exists, so CheckNameInFieldNameList then returns False for every
    ''' name.
    ''' </summary>
    Private FieldNameList As New List(Of String)

    Public ReadOnly Property WorkflowVersionProperties As GartaNiaObjectList(Of WorkflowVersionProperty)
        Get
            Return _WorkflowVersionProperties
        End Get
    End Property

    ''' <summary>
    ''' Main constructor; the other two chain here, so the field name list is always loaded after
    ''' the base class has been set up with the menu owner and table.
    ''' </summary>
    Public Sub New(objectWithMenu As IObjectWithMenu, tableId As TableId, workflowVersionProperties As GartaNiaObjectList(Of WorkflowVersionProperty))
        MyBase.New(objectWithMenu, tableId)
        _WorkflowVersionProperties = workflowVersionProperties
        InitializeActiveFieldList()
    End Sub

    Public Sub New(objectWithMenu As IObjectWithMenu, tableId As TableId)
        Me.New(objectWithMenu, tableId, Nothing)
    End Sub

    ''' <summary>
    ''' Defaults to the Document table with no workflow version properties.
    ''' </summary>
    Public Sub New(objectWithMenu As IObjectWithMenu)
        Me.New(objectWithMenu, Fundamentals.Enums.TableId.Document, Nothing)
    End Sub

    Private Sub InitializeActiveFieldList()
        If WorkflowSurface.CurrentDesignerInstance IsNot Nothing Then
            FieldNameList = WorkflowSurface.GetActiveFieldNameList(My.Application.Provider)
        End If
    End Sub

    Public Sub AddDnoLink(ByRef fieldNameContextMenuStrip As ContextMenuStrip)
        MyBase.AddFirstLevelMenuItem(fieldNameContextMenuStrip, Fundamentals.Label.GetLabel("@General_DNOLink"), BaseFieldType.Text, "[Dno_Link]")
    End Sub

    Public Sub AddDnoLinkTask(ByRef fieldNameContextMenuStrip As ContextMenuStrip)
        MyBase.AddFirstLevelMenuItem(fieldNameContextMenuStrip, Fundamentals.Label.GetLabel("@General_DNOLinkTask"), BaseFieldType.Text, "[Dno_LinkTask]")
    End Sub

    ''' <summary>
    ''' Custom fields must come first because RenderCustomMetaFieldsMenu clears the strip; the
    ''' editable system fields for the table are then appended below them.
    ''' </summary>
    Public Overrides Sub RenderSetMetaFormFieldListMenu(contextMenuStrip As ContextMenuStrip)
        RenderCustomMetaFieldsMenu(contextMenuStrip)
        MyBase.AddSystemFieldsMenu(contextMenuStrip, Functions.Field.GetEditableWorkflowSystemFieldList(MyBase.TableId))
    End Sub

    ''' <summary>
    ''' Clears the strip, then adds a single starter entry of type WorkflowProperty followed by the
    ''' Properties submenu; no starter submenu is built because addTags is False.
    ''' </summary>
    Public Sub RenderSetMetFormFieldWorkflowPropertiesMenu(contextMenuStrip As ContextMenuStrip)
        contextMenuStrip.Items.Clear()
        AddWorkflowStarterMenu(contextMenuStrip, False)
        AddWorkflowPropertiesMenu(contextMenuStrip)
    End Sub

    Public Sub RenderCustomMetaFieldsMenu(contextMenuStrip As ContextMenuStrip)
        contextMenuStrip.Items.Clear()
        Dim baseFieldTypes As BaseFieldType() = GetAvailabelBaseFieldTypeList()
        MyBase.AddCustomFieldMenu(contextMenuStrip, baseFieldTypes)
    End Sub

    ''' <summary>
    ''' Builds the full placeholder menu for the tagged text editor: custom fields, tag system
    ''' fields, the workflow starter, the base object identifier, workflow properties and, when the
    ''' designer has tags, the activity system fields. Both flags are switched on first because
    ''' AddWorkflowStarterMenu and the AddPickerSystemFieldMenu override read them while the menu is
    ''' built.
    ''' </summary>
    Public Sub RenderTaggedTextEditorMenu(contextMenuStrip As ContextMenuStrip)
        _AddSystemFieldsForContacts = True
        _AddSystemFieldsForUser = True
        RenderCustomMetaFieldsMenu(contextMenuStrip)
        contextMenuStrip.Items.Add(New ToolStripSeparator())
        MyBase.AddSystemFieldsMenu(contextMenuStrip, Functions.Field.GetTagWorkflowSystemFieldList(MyBase.TableId))
        AddWorkflowStarterMenu(contextMenuStrip, True)
        MyBase.AddFirstLevelMenuItem(contextMenuStrip, Fundamentals.Label.GetLabel("@Workflow_BaseObjectIdentifier"), BaseFieldType.Text, "[baseObjectIdentifier]")
        AddWorkflowPropertiesMenu(contextMenuStrip)
        If WorkflowSurface.GetWorkflowTags().Count > 0 Then
            contextMenuStrip.Items.Add(New ToolStripSeparator())
            AddActivitySystemFieldsMenu(contextMenuStrip)
        End If
        ' Switches the flags off again, so later renders on this instance produce plain User and
        ' Contact entries.
        _AddSystemFieldsForUser = False
        _AddSystemFieldsForContacts = False
    End Sub

    Public Overrides Sub RenderWorkflowPropertiesValueMenu(contextMenuStrip As ContextMenuStrip)
        RenderWorkflowPropertiesMenu(contextMenuStrip)
    End Sub

    ''' <summary>
    ''' Passes the base class's IsIEConditionMenu setting through, so callers only supply the table.
    ''' </summary>
    Public Overloads Sub AddSystemFieldsMenu(ByRef contextMenuStrip As ContextMenuStrip, currentTableId As TableId)
        MyBase.AddSystemFieldsMenu(contextMenuStrip, currentTableId, MyBase.IsIEConditionMenu)
    End Sub

    ''' <summary>
    ''' Fills a submenu rather than a whole strip, and leaves it empty when there are no workflow
    ''' properties.
    ''' </summary>
    Private Sub RenderWorkflowPropertiesMenu(toolStripMenuItem As ToolStripMenuItem)
        toolStripMenuItem.DropDownItems.Clear()
        Dim comboItems As GartaNiaObjectList(Of ComboItem) = GetWorkflowPropertiesComboItemList()
        If comboItems.Count > 0 Then
            MyBase.RenderComboitemListMenu(toolStripMenuItem, comboItems)
        End If
    End Sub

    Private Sub RenderWorkflowPropertiesMenu(contextMenuStrip As ContextMenuStrip)
        contextMenuStrip.Items.Clear()
        Dim comboItems As GartaNiaObjectList(Of ComboItem) = GetWorkflowPropertiesComboItemList()
        If comboItems.Count > 0 Then
            MyBase.RenderComboitemListMenu(contextMenuStrip, comboItems)
        End If
    End Sub

    ''' <summary>
    ''' The entries depend on addTags and the user flag. With addTags False, a single ComboItem is
    ''' added. With addTags True and the user flag on, a submenu holds the starter's user sub-fields
    ''' plus an identifier entry. With addTags True and the flag off, two first-level text entries
    ''' are added for the starter's name and identifier.
    ''' </summary>
    Private Sub AddWorkflowStarterMenu(ByRef contextMenuStrip As ContextMenuStrip, Optional addTags As Boolean = False)
        Dim starterMenuItem As ToolStripMenuItem
        Dim identifierItem As ComboItem
        If addTags Then
            If _AddSystemFieldsForUser Then
                starterMenuItem = MyBase.AddTextMenuItem(contextMenuStrip, Fundamentals.Label.GetLabel("@Workflow_WorkflowStarter"), "")
                AddPickerSystemFieldMenu(starterMenuItem, BaseFieldType.User, "workflowStarter")
                identifierItem = New ComboItem(-1, Fundamentals.Label.GetLabel("@Workflow_WorkflowStarterIdentifier"))
                identifierItem.NameMember = "workflowStarter"
                identifierItem.ValueMember = -1
                identifierItem.BaseFieldType = BaseFieldType.Text
                identifierItem.TypeMember = 6
                MyBase.AddComboItemMenu(starterMenuItem, identifierItem)
                ' Returning here keeps the first-level name and identifier entries from also being
                ' added.
                Return
            End If
            MyBase.AddFirstLevelMenuItem(contextMenuStrip, Fundamentals.Label.GetLabel("@Workflow_WorkflowStarterName"), BaseFieldType.Text, "[workflowStarterName]")
            MyBase.AddFirstLevelMenuItem(contextMenuStrip, Fundamentals.Label.GetLabel("@Workflow_WorkflowStarterIdentifier"), BaseFieldType.Text, "[workflowStarter]")
            Return
        End If
        Dim starterItem As New ComboItem(-1, Fundamentals.Label.GetLabel("@Workflow_WorkflowStarter"))
        starterItem.NameMember = "workflowStarter"
        starterItem.ValueMember = -1
        starterItem.BaseFieldType = BaseFieldType.WorkflowProperty
        starterItem.TypeMember = 6
        MyBase.AddComboItemMenu(contextMenuStrip, starterItem)
    End Sub

    ''' <summary>
    ''' Rebuilds the activity system fields submenu with one text item per designer tag. Any
    ''' existing item keyed by the same label is removed first, so a repeated call does not stack
    ''' submenus.
    ''' </summary>
    Public Sub AddActivitySystemFieldsMenu(ByRef fieldNameContextMenuStrip As ContextMenuStrip)
        Dim menuName As String = Fundamentals.Label.GetLabel("@General_ActivitySystemFields")
        If fieldNameContextMenuStrip.Items.ContainsKey(menuName) Then
            fieldNameContextMenuStrip.Items.RemoveByKey(menuName)
        End If
        Dim activityMenuItem As ToolStripMenuItem = MyBase.AddFirstLevelMenuItem(menuName, BaseFieldType.None, fieldNameContextMenuStrip)
        For Each tag As String In WorkflowSurface.GetWorkflowTags()
            MyBase.AddTextMenuItemWithTag(activityMenuItem, tag)
        Next
    End Sub

    ''' <summary>
    ''' Adds one User-typed entry per designer tag for picking a user. TypeMember carries
    ''' referenceValueType, so the selection keeps whether the user or their manager is meant.
    ''' </summary>
    Public Sub AddActivitySystemFieldsMenuForUserPickerSelection(ByRef toolStripMenuItem As ToolStripMenuItem, referenceValueType As Fundamentals.Enums.Workflow.ValueType)
        If WorkflowSurface.GetWorkflowTags().Count > 0 Then
            For Each tag As String In WorkflowSurface.GetWorkflowTags()
                ' Tags ending in "name", in any letter case, are skipped; for example
                ' "ApproverName" is left out, while "Approver" becomes an entry with NameMember
                ' "[Approver]".
                If Not tag.ToLower().EndsWith("name") Then
                    Dim displayText As String = tag
                    ' For manager selection the display text gets the localized manager word
                    ' appended, e.g. "Approver" followed by a space and that label.
                    If referenceValueType = Fundamentals.Enums.Workflow.ValueType.UserManager Then
                        displayText = tag & " " & Fundamentals.Label.GetLabel("@Workflow_ManagerLowCase")
                    End If
                    Dim tagItem As New ComboItem(-1, displayText)
                    tagItem.NameMember = "[" & tag & "]"
                    tagItem.BaseFieldType = BaseFieldType.User
                    tagItem.TypeMember = CInt(referenceValueType)
                    MyBase.AddComboItemMenu(toolStripMenuItem, tagItem)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Expands a picker field into built-in sub-fields only while the matching flag is set;
    ''' otherwise it adds nothing.
    ''' </summary>
    Protected Overrides Sub AddPickerSystemFieldMenu(toolStripMenuItem As ToolStripMenuItem, fieldType As BaseFieldType, fieldName As String)
        If _AddSystemFieldsForContacts AndAlso fieldType = BaseFieldType.Contact Then
            Dim contactItems As New GartaNiaObjectList(Of ComboItem)
            ' Each built-in contact field becomes an item with its localized label, a
            ' "fieldName.Member" string and the enum's integer value. With fieldName
            ' "workflowStarter" and a member X, the string is "workflowStarter.X". The list is
            ' sorted by display text before rendering.
            contactItems.AddRange(Functions.Field.GetTagWorkflowSystemFieldList(Fundamentals.Enums.TableId.Contact).Select(Function(builtInField As GartaniaBuiltInField) New ComboItem(Fundamentals.EnumValueToLabel.EnumValueToString(My.Application.Provider, builtInField), String.Format("{0}.{1}", fieldName, builtInField.ToString()), CInt(builtInField))))
            contactItems.Sort("DisplayMember", ListSortDirection.Ascending)
            MyBase.RenderComboitemListMenu(toolStripMenuItem, contactItems)
            Return
        End If
        ' A field type equals either Contact or User, so at most one of the two branches renders.
        If _AddSystemFieldsForUser AndAlso fieldType = BaseFieldType.User Then
            Dim userItems As New GartaNiaObjectList(Of ComboItem)
            userItems.AddRange(Functions.Field.GetTagWorkflowSystemFieldList(Fundamentals.Enums.TableId.User).Select(Function(builtInField As GartaniaBuiltInField) New ComboItem(Fundamentals.EnumValueToLabel.EnumValueToString(My.Application.Provider, builtInField), String.Format("{0}.{1}", fieldName, builtInField.ToString()), CInt(builtInField))))
            userItems.Sort("DisplayMember", ListSortDirection.Ascending)
            MyBase.RenderComboitemListMenu(toolStripMenuItem, userItems)
        End If
    End Sub

    ''' <summary>
    ''' Fills the submenu of a WorkflowStarter or WorkflowStarterManager picker value; any other
    ''' value type leaves it empty.
    ''' </summary>
    Protected Overrides Sub AddWorkflowSystemPropertiesMenu(ByRef toolStripMenuItem As ToolStripMenuItem, valueType As Fundamentals.Enums.Workflow.ValueType)
        Dim starterItem As ComboItem = Nothing
        If valueType = Fundamentals.Enums.Workflow.ValueType.WorkflowStarter Then
            starterItem = New ComboItem(-1, Fundamentals.Label.GetLabel("@Workflow_WorkflowStarter"))
            starterItem.NameMember = "[workflowStarter]"
            starterItem.BaseFieldType = BaseFieldType.User
            starterItem.TypeMember = CInt(valueType)
            MyBase.AddComboItemMenu(toolStripMenuItem, starterItem)
            ' After the starter itself, the designer tags are offered as plain users; the manager
            ' branch below offers them as managers instead.
            AddActivitySystemFieldsMenuForUserPickerSelection(toolStripMenuItem, Fundamentals.Enums.Workflow.ValueType.User)
            Return
        End If
        If valueType = Fundamentals.Enums.Workflow.ValueType.WorkflowStarterManager Then
            starterItem = New ComboItem(-1, Fundamentals.Label.GetLabel("@Workflow_WorkflowStarterManager"))
            starterItem.NameMember = "[workflowStarter]"
            starterItem.BaseFieldType = BaseFieldType.User
            starterItem.TypeMember = CInt(valueType)
            MyBase.AddComboItemMenu(toolStripMenuItem, starterItem)
            AddActivitySystemFieldsMenuForUserPickerSelection(toolStripMenuItem, Fundamentals.Enums.Workflow.ValueType.UserManager)
        End If
    End Sub

    ''' <summary>
    ''' Works like AddActivitySystemFieldsMenu, but each tag is added as a WorkflowProperty
    ''' ComboItem with TypeMember 9. These are the same settings GetWorkflowPropertiesComboItemList
    ''' uses for version properties.
    ''' </summary>
    Public Overrides Sub AddWorkflowSystemPropertiesMenu(ByRef contextMenuStrip As ContextMenuStrip)
        Dim menuName As String = Fundamentals.Label.GetLabel("@General_ActivitySystemFields")
        If contextMenuStrip.Items.ContainsKey(menuName) Then
            contextMenuStrip.Items.RemoveByKey(menuName)
        End If
        Dim activityMenuItem As ToolStripMenuItem = MyBase.AddFirstLevelMenuItem(menuName, BaseFieldType.None, contextMenuStrip)
        For Each tag As String In WorkflowSurface.GetWorkflowTags()
            Dim tagItem As New ComboItem()
            tagItem.BaseFieldType = BaseFieldType.WorkflowProperty
            tagItem.NameMember = tag
            tagItem.DisplayMember = tag
            tagItem.TypeMember = 9
            MyBase.AddComboItemMenu(activityMenuItem, tagItem)
        Next
    End Sub

    ''' <summary>
    ''' Removes any earlier Properties submenu and adds a new one only when there is at least one
    ''' workflow version property, so an empty submenu never appears.
    ''' </summary>
    Protected Overrides Sub AddWorkflowPropertiesMenu(ByRef contextMenuStrip As ContextMenuStrip)
        Dim menuName As String = Fundamentals.Label.GetLabel("@General_Properties")
        If contextMenuStrip.Items.ContainsKey(menuName) Then
            contextMenuStrip.Items.RemoveByKey(menuName)
        End If
        If WorkflowVersionProperties IsNot Nothing AndAlso WorkflowVersionProperties.Count > 0 Then
            Dim propertiesMenuItem As ToolStripMenuItem = MyBase.AddFirstLevelMenuItem(menuName, BaseFieldType.None, contextMenuStrip)
            RenderWorkflowPropertiesMenu(propertiesMenuItem)
        End If
    End Sub

    ''' <summary>
    ''' Adds the six user picker value entries in the order of GetUserPickerValuesComboItemList and
    ''' gives some of them a submenu.
    ''' </summary>
    Public Overrides Sub RenderUserPickerValuesMenu(contextMenuStrip As ContextMenuStrip, excludeFieldName As String)
        contextMenuStrip.Items.Clear()
        Dim pickerValues As GartaNiaObjectList(Of ComboItem) = GetUserPickerValuesComboItemList()
        contextMenuStrip.Items.Clear()
        For Each pickerValue As ComboItem In pickerValues
            Dim pickerMenuItem As ToolStripMenuItem = MyBase.AddComboItemMenu(contextMenuStrip, pickerValue)
            If pickerValue.BaseFieldType = BaseFieldType.UserPickerValue Then
                ' The cast back works because GetUserPickerValuesComboItemList stored the enum's
                ' integer in TypeMember.
                Dim pickerValueType As Fundamentals.Enums.Workflow.ValueType = CType(pickerValue.TypeMember, Fundamentals.Enums.Workflow.ValueType)
                ' User field choices list the custom User fields except excludeFieldName, and
                ' starter choices get the starter and tag entries. CurrentUser and
                ' CurrentUserManager stay leaf items.
                If pickerValueType = Fundamentals.Enums.Workflow.ValueType.UserField OrElse pickerValueType = Fundamentals.Enums.Workflow.ValueType.UserFieldManager Then
                    MyBase.AddCustomFieldMenu(pickerMenuItem, BaseFieldType.User, excludeFieldName)
                ElseIf pickerValueType = Fundamentals.Enums.Workflow.ValueType.WorkflowStarter OrElse pickerValueType = Fundamentals.Enums.Workflow.ValueType.WorkflowStarterManager Then
                    AddWorkflowSystemPropertiesMenu(pickerMenuItem, pickerValueType)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' List.Contains compares the strings ordinally and case-sensitively.
    ''' </summary>
    Protected Overrides Function CheckNameInFieldNameList(name As String) As Boolean
        Return FieldNameList.Contains(name)
    End Function

    ''' <summary>
    ''' Turns each version property into a WorkflowProperty item whose name and display text are
    ''' both the property name.
    ''' </summary>
    Private Function GetWorkflowPropertiesComboItemList() As GartaNiaObjectList(Of ComboItem)
        Dim comboItems As New GartaNiaObjectList(Of ComboItem)
        ' A Nothing property list is replaced by an empty one, so the result is then an empty list
        ' rather than an error.
        For Each versionProperty As WorkflowVersionProperty In If(WorkflowVersionProperties, New GartaNiaObjectList(Of WorkflowVersionProperty))
            Dim propertyItem As New ComboItem()
            propertyItem.BaseFieldType = BaseFieldType.WorkflowProperty
            propertyItem.NameMember = versionProperty.Name
            propertyItem.DisplayMember = versionProperty.Name
            propertyItem.TypeMember = 9
            comboItems.Add(propertyItem)
        Next
        ' Sorted by display text ascending; for example, properties "Zeta" and "Alpha" come out as
        ' "Alpha", "Zeta".
        comboItems.Sort("DisplayMember", ListSortDirection.Ascending)
        Return comboItems
    End Function

    ''' <summary>
    ''' Builds the fixed list of six picker value types. Each item shows the enum's label and keeps
    ''' its integer value in TypeMember, with no NameMember set.
    ''' </summary>
    Private Function GetUserPickerValuesComboItemList() As GartaNiaObjectList(Of ComboItem)
        Dim comboItems As New GartaNiaObjectList(Of ComboItem)
        Dim valueTypes As New List(Of Fundamentals.Enums.Workflow.ValueType)
        valueTypes.Add(Fundamentals.Enums.Workflow.ValueType.CurrentUser)
        valueTypes.Add(Fundamentals.Enums.Workflow.ValueType.CurrentUserManager)
        valueTypes.Add(Fundamentals.Enums.Workflow.ValueType.UserField)
        valueTypes.Add(Fundamentals.Enums.Workflow.ValueType.UserFieldManager)
        valueTypes.Add(Fundamentals.Enums.Workflow.ValueType.WorkflowStarter)
        valueTypes.Add(Fundamentals.Enums.Workflow.ValueType.WorkflowStarterManager)
        ' The order of this list is the order in which the entries appear in the menu.
        For Each pickerValueType As Fundamentals.Enums.Workflow.ValueType In valueTypes
            Dim pickerItem As New ComboItem()
            pickerItem.BaseFieldType = BaseFieldType.UserPickerValue
            pickerItem.DisplayMember = Fundamentals.EnumValueToLabel.EnumValueToString(pickerValueType)
            pickerItem.TypeMember = CInt(pickerValueType)
            comboItems.Add(pickerItem)
        Next
        Return comboItems
    End Function

End Class
