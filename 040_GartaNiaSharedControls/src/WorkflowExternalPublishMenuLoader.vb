' Extends the inherited external-publish context menu with workflow entries. BuildMenu takes the
' base menu and adds a separator and two workflow-starter groups. It then adds an activity system
' field group with one clickable item per tag from WorkflowSurface.GetWorkflowTags. Every
' clickable item stores its tag string in Tag and shares the inherited
' ClickableToolStripItem_Click handler.
Imports GartaNia.Fundamentals.Enums.SystemFields
Imports GartaNia.Fundamentals.Model
''' <summary>
''' Loader for the toolstrip containing the fieldnames and tags available for Workflow
''' </summary>
Public Class WorkflowExternalPublishMenuLoader
    Inherits Client.UserInterface.Forms.ExternalPublish.ExternalPublishMenuLoader

    Sub New(ByVal objectWithMenu As IObjectWithMenu)
        MyBase.New(objectWithMenu)
    End Sub

    Public Overrides Function BuildMenu() As System.Windows.Forms.ContextMenuStrip
        Dim result As System.Windows.Forms.ContextMenuStrip = MyBase.BuildMenu
        result.Items.Add(New ToolStripSeparator)

        BuildWorkflowSystemFields(result)

        'Default activity items
        BuildActivitySystemFieldList(result)

        Return result
    End Function

    ''' <summary>
    ''' Places the workflow system fields in the dropdown list.
    ''' </summary>
    Private Sub BuildWorkflowSystemFields(ByRef fieldNameContextMenuStrip As System.Windows.Forms.ContextMenuStrip)
        ' MyBase forces the inherited AddGroup overload that takes a tag, not the private overload
        ' declared below.
        MyBase.AddGroup(Fundamentals.Label.GetLabel("@Workflow_WorkflowStarterName"), fieldNameContextMenuStrip, "workflowStarterName")
        MyBase.AddGroup(Fundamentals.Label.GetLabel("@Workflow_WorkflowStarterIdentifier"), fieldNameContextMenuStrip, "workflowStarter")
    End Sub

    ''' <summary>
    ''' Places the system fields of the different activities in the dropdown list
    ''' </summary>
    Public Sub BuildActivitySystemFieldList(ByRef fieldNameContextMenuStrip As System.Windows.Forms.ContextMenuStrip)
        ' With no tags, no activity group is added at all.
        If SharedControls.WorkflowSurface.GetWorkflowTags().Count <= 0 Then
            Return
        End If

        'Create group label
        Dim groupLabel As String = Fundamentals.Label.GetLabel("@General_ActivitySystemFields")

        'Remove if a group with this name is already in the list
        If fieldNameContextMenuStrip.Items.ContainsKey(groupLabel) Then
            ' AddGroup sets each item's Name to its label, so the label works as the key. Removing
            ' by that key makes a rebuild replace the group instead of duplicating it.
            fieldNameContextMenuStrip.Items.RemoveByKey(groupLabel)
        End If

        ' No tag is passed, so this item is a non-clickable group header holding a ComboItem. The
        ' tag items go into its drop-down.
        Dim toolStripItem As ToolStripMenuItem = AddGroup(groupLabel, Fundamentals.Enums.Designer.BaseFieldType.NO_FIELD_TYPE, fieldNameContextMenuStrip)

        For Each systemField As String In SharedControls.WorkflowSurface.GetWorkflowTags()
            toolStripItem.DropDownItems.Add(CreateSimpleTagToolStripItem(systemField))
        Next
    End Sub

    Private Function AddGroup(label As String, fieldtype As Fundamentals.Enums.Designer.BaseFieldType, ByRef fieldNameContextMenuStrip As System.Windows.Forms.ContextMenuStrip, Optional ByVal tag As String = "") As ToolStripMenuItem
        ' With an empty tag, the item stores a ComboItem and gets no click handler, so it acts as
        ' a header. With a tag, it stores the string and becomes clickable. Either way it is
        ' appended to the menu and returned.
        Dim toolStripItem As New ToolStripMenuItem(label)
        toolStripItem.Name = label
        Dim comboItem As New ComboItem(fieldtype, label)
        If String.IsNullOrEmpty(tag) Then
            toolStripItem.Tag = comboItem
        Else
            toolStripItem.Tag = tag
            AddHandler toolStripItem.Click, AddressOf ClickableToolStripItem_Click
        End If

        fieldNameContextMenuStrip.Items.Add(toolStripItem)
        Return toolStripItem
    End Function

    Private Function CreateSimpleTagToolStripItem(tagName As String) As ToolStripItem
        ' A leaf item whose Tag is the tag name itself, handled by the shared click handler.
        Dim toolStripItem As New ToolStripMenuItem(tagName)
        toolStripItem.Tag = tagName
        AddHandler toolStripItem.Click, AddressOf ClickableToolStripItem_Click
        Return toolStripItem
    End Function
End Class
