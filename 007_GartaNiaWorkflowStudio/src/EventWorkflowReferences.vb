' The event manager's editor (EventManagerAreaManager), written from its calls: the system events
' of a record kind, the workflows each event starts (checked) and the object types a link is
' limited to (checked), with the description of the selected event and workflow.
Imports GartaNia.Fundamentals.Model.Workflow

Public Class EventWorkflowReferences
    Inherits UserControl

    Public Event SystemEventsSelectionChanged(e As SystemEventsSelectionAttributes)
    Public Event WorkflowsSelectionChanged(e As SystemEventsSelectionAttributes)
    Public Event WorkflowItemChecked(e As WorkflowCheckedEventArguments)
    Public Event ObjectTypeItemChecked(e As ObjectTypeCheckedEventArguments)

    ''' <summary>The id of the "all types" entry at the top of the object types list.</summary>
    Public ReadOnly Property AllTypesCheckboxId As Integer = -1

    Private ReadOnly SystemEventsListView As New ListView With {.Dock = DockStyle.Fill, .View = View.List, .MultiSelect = False, .HideSelection = False}
    Private ReadOnly WorkflowsListView As New ListView With {.Dock = DockStyle.Fill, .View = View.List, .MultiSelect = False, .HideSelection = False, .CheckBoxes = True}
    Private ReadOnly ObjectTypesListView As New ListView With {.Dock = DockStyle.Fill, .View = View.List, .MultiSelect = False, .HideSelection = False, .CheckBoxes = True}
    Private ReadOnly DescriptionTextBox As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical}
    Private ReadOnly ConditionGroupBox As New GroupBox With {.Dock = DockStyle.Fill}
    Private _Populating As Boolean

    Public Sub New()
        Dim layout As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .RowCount = 2}
        layout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
        layout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
        layout.RowStyles.Add(New RowStyle(SizeType.Percent, 60))
        layout.RowStyles.Add(New RowStyle(SizeType.Percent, 40))
        Dim eventsGroupBox As New GroupBox With {.Dock = DockStyle.Fill, .Text = Fundamentals.Label.GetLabel("@Workflow_SystemEvents")}
        eventsGroupBox.Controls.Add(SystemEventsListView)
        Dim workflowsGroupBox As New GroupBox With {.Dock = DockStyle.Fill, .Text = Fundamentals.Label.GetLabel("@Workflow_Workflows")}
        workflowsGroupBox.Controls.Add(WorkflowsListView)
        ConditionGroupBox.Controls.Add(ObjectTypesListView)
        Dim descriptionGroupBox As New GroupBox With {.Dock = DockStyle.Fill, .Text = Fundamentals.Label.GetLabel("@General_Description")}
        descriptionGroupBox.Controls.Add(DescriptionTextBox)
        layout.Controls.Add(eventsGroupBox, 0, 0)
        layout.Controls.Add(workflowsGroupBox, 1, 0)
        layout.Controls.Add(ConditionGroupBox, 0, 1)
        layout.Controls.Add(descriptionGroupBox, 1, 1)
        Controls.Add(layout)
        AddHandler SystemEventsListView.SelectedIndexChanged, Sub() RaiseEvent SystemEventsSelectionChanged(New SystemEventsSelectionAttributes)
        AddHandler WorkflowsListView.SelectedIndexChanged, Sub() RaiseEvent WorkflowsSelectionChanged(New SystemEventsSelectionAttributes)
        AddHandler WorkflowsListView.ItemChecked, AddressOf WorkflowsListView_ItemChecked
        AddHandler ObjectTypesListView.ItemChecked, AddressOf ObjectTypesListView_ItemChecked
    End Sub

#Region "Selection"
    Public ReadOnly Property SelectedSystemEvent As SystemEvent
        Get
            If SystemEventsListView.SelectedItems.Count = 0 Then Return Nothing
            Return DirectCast(SystemEventsListView.SelectedItems(0).Tag, SystemEvent)
        End Get
    End Property

    Public ReadOnly Property SelectedWorkflow As Fundamentals.Model.Workflow.Workflow
        Get
            If WorkflowsListView.SelectedItems.Count = 0 Then Return Nothing
            Return DirectCast(WorkflowsListView.SelectedItems(0).Tag, Fundamentals.Model.Workflow.Workflow)
        End Get
    End Property

    Public ReadOnly Property IsSelectionInSystemEvents As Boolean
        Get
            Return SystemEventsListView.SelectedItems.Count > 0
        End Get
    End Property

    Public WriteOnly Property ConditionGroupLabel As String
        Set(value As String)
            ConditionGroupBox.Text = value
        End Set
    End Property
#End Region

#Region "Lists"
    Public Sub PopulateSystemEventsListView(systemEvents As IEnumerable(Of SystemEvent))
        SystemEventsListView.BeginUpdate()
        SystemEventsListView.Items.Clear()
        If systemEvents IsNot Nothing Then
            For Each systemEvent As SystemEvent In systemEvents
                SystemEventsListView.Items.Add(New ListViewItem(If(String.IsNullOrEmpty(systemEvent.Description), systemEvent.SystemName, systemEvent.Description)) With {.Tag = systemEvent})
            Next
        End If
        SystemEventsListView.EndUpdate()
    End Sub

    Public Sub PopulateWorkflowsListView(workflows As IEnumerable(Of Fundamentals.Model.Workflow.Workflow))
        _Populating = True
        WorkflowsListView.BeginUpdate()
        WorkflowsListView.Items.Clear()
        If workflows IsNot Nothing Then
            For Each workflowItem As Fundamentals.Model.Workflow.Workflow In workflows
                WorkflowsListView.Items.Add(New ListViewItem(workflowItem.Name) With {.Tag = workflowItem})
            Next
        End If
        WorkflowsListView.EndUpdate()
        _Populating = False
    End Sub

    ''' <summary>Checks the workflows that have an enabled link in wses; Nothing disables the list.</summary>
    Public Sub PopulateWorkflowCheckboxes(wses As IEnumerable(Of WseContainer))
        _Populating = True
        WorkflowsListView.Enabled = wses IsNot Nothing
        For Each item As ListViewItem In WorkflowsListView.Items
            Dim workflowId As Integer = DirectCast(item.Tag, Fundamentals.Model.Workflow.Workflow).WorkflowId
            item.Checked = wses IsNot Nothing AndAlso wses.Any(Function(wse) wse.IsEnabled AndAlso wse.Item.WorkflowId = workflowId)
        Next
        _Populating = False
    End Sub

    ''' <summary>Lists the object types of tableId, after the "all types" entry.</summary>
    Public Sub PopulateObjectTypesListView(tableId As Fundamentals.Enums.TableId, objectTypes As ArrayList)
        _Populating = True
        ObjectTypesListView.BeginUpdate()
        ObjectTypesListView.Items.Clear()
        ObjectTypesListView.Items.Add(New ListViewItem(Fundamentals.Label.GetLabel("@General_All")) With {.Tag = AllTypesCheckboxId})
        If objectTypes IsNot Nothing Then
            For Each objectType As Object In objectTypes
                ObjectTypesListView.Items.Add(New ListViewItem(ObjectTypeName(objectType)) With {.Tag = ObjectTypeId(objectType)})
            Next
        End If
        ObjectTypesListView.EndUpdate()
        _Populating = False
    End Sub

    Private Shared Function ObjectTypeId(objectType As Object) As Integer
        For Each name As String In {"DocumentTypeId", "FileTypeId", "ContactTypeId", "FormId", "TaskTypeId"}
            Dim member As Reflection.PropertyInfo = objectType.GetType().GetProperty(name)
            If member IsNot Nothing Then Return CInt(member.GetValue(objectType, Nothing))
        Next
        Return 0
    End Function

    Private Shared Function ObjectTypeName(objectType As Object) As String
        For Each name As String In {"Name", "Description"}
            Dim member As Reflection.PropertyInfo = objectType.GetType().GetProperty(name)
            If member IsNot Nothing AndAlso Not String.IsNullOrEmpty(CStr(member.GetValue(objectType, Nothing))) Then Return CStr(member.GetValue(objectType, Nothing))
        Next
        Return objectType.ToString()
    End Function

    ''' <summary>
    ''' Checks the object types the link's condition names (its conditionCell values); no
    ''' condition rows means all types. Nothing (no link selected) disables the list.
    ''' </summary>
    Public Sub PopulateObjectTypesCheckboxes(wse As WseContainer)
        _Populating = True
        ObjectTypesListView.Enabled = wse IsNot Nothing AndAlso wse.IsEnabled
        Dim typeIds As New List(Of Integer)
        If wse IsNot Nothing AndAlso Not String.IsNullOrEmpty(wse.Item.Condition) Then
            Try
                Dim document As New Xml.XmlDocument()
                document.LoadXml(wse.Item.Condition)
                For Each cell As Xml.XmlElement In document.SelectNodes("//row/conditionCell")
                    typeIds.Add(CInt(cell.GetAttribute("valueMember")))
                Next
            Catch ex As Xml.XmlException
            End Try
        End If
        Dim all As Boolean = wse IsNot Nothing AndAlso typeIds.Count = 0
        For Each item As ListViewItem In ObjectTypesListView.Items
            item.Checked = all OrElse typeIds.Contains(CInt(item.Tag))
        Next
        _Populating = False
    End Sub

    ''' <summary>Checks or unchecks every object type (set by code: raises no ObjectTypeItemChecked).</summary>
    Public Sub SetAllObjectTypesCheckboxes(checked As Boolean)
        _Populating = True
        For Each item As ListViewItem In ObjectTypesListView.Items
            item.Checked = checked
        Next
        _Populating = False
    End Sub

    Public Property IsAllObjectTypesChecked As Boolean
        Get
            Return ObjectTypesListView.Items.Count > 0 AndAlso ObjectTypesListView.Items(0).Checked
        End Get
        Set(value As Boolean)
            _Populating = True
            If ObjectTypesListView.Items.Count > 0 Then ObjectTypesListView.Items(0).Checked = value
            _Populating = False
        End Set
    End Property

    ''' <summary>True when every object type (the "all types" entry aside) is checked.</summary>
    Public ReadOnly Property AreAllObjectTypesChecked As Boolean
        Get
            Return ObjectTypesListView.Items.Cast(Of ListViewItem)().Where(Function(item) CInt(item.Tag) <> AllTypesCheckboxId).All(Function(item) item.Checked)
        End Get
    End Property

    ''' <summary>The ids of the checked object types (the "all types" entry aside).</summary>
    Public ReadOnly Property SelectedObjectTypeIdList As List(Of Integer)
        Get
            Return ObjectTypesListView.Items.Cast(Of ListViewItem)().Where(Function(item) item.Checked AndAlso CInt(item.Tag) <> AllTypesCheckboxId).Select(Function(item) CInt(item.Tag)).ToList()
        End Get
    End Property

    Public Sub PopulateDescriptionBox()
        Dim lines As New List(Of String)
        If SelectedSystemEvent IsNot Nothing Then lines.Add(SelectedSystemEvent.Description)
        If SelectedWorkflow IsNot Nothing Then lines.Add(SelectedWorkflow.Description)
        DescriptionTextBox.Text = String.Join(Environment.NewLine & Environment.NewLine, lines)
    End Sub
#End Region

#Region "Checks"
    Private Sub WorkflowsListView_ItemChecked(sender As Object, e As ItemCheckedEventArgs)
        If _Populating Then Return
        Dim args As New WorkflowCheckedEventArguments(e)
        RaiseEvent WorkflowItemChecked(args)
        If args.Cancel Then
            RevertCheck(e.Item)
        End If
    End Sub

    Private Sub ObjectTypesListView_ItemChecked(sender As Object, e As ItemCheckedEventArgs)
        If _Populating Then Return
        Dim args As New ObjectTypeCheckedEventArguments(e)
        RaiseEvent ObjectTypeItemChecked(args)
        If args.Cancel Then
            RevertCheck(e.Item)
        End If
    End Sub

    Private Sub RevertCheck(item As ListViewItem)
        _Populating = True
        item.Checked = Not item.Checked
        _Populating = False
    End Sub
#End Region

End Class
