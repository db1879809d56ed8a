' A user control for editing a list of email notifications. The list is shown in a grid through a
' binding source, and add, edit and remove buttons open a selector dialog for one notification.
' The list can be assigned as an object or as an XML string. Either way the incoming list is kept
' and a clone is bound, so edits work on the clone. Each add, remove or edit raises DataChanged so
' the host can read the list back. The grid is bound and labelled on Load, and the button
' shortcuts exist only while the grid has focus.
Imports System.Xml.Serialization
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Forms
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common
Imports DevComponents.DotNetBar
Imports System.IO
Imports System.Text

Public Class EmailNotificationListEditor
    Inherits GartaNiaBaseControl
    Implements IHotKeysDefinable

    Public Event DataChanged()

    ''' <summary>
    ''' The working copy that the grid and dialogs edit. The getter creates it on first read.
    ''' </summary>
    Private _EmailNotificationList As EmailNotificationList
    ''' <summary>
    ''' The list most recently assigned through the setter. Only the clone in _EmailNotificationList
    ''' is bound and edited.
    ''' </summary>
    Private _EmailNotificationListInitial As EmailNotificationList

    <XmlIgnore()> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property EmailNotificationList() As EmailNotificationList
        Get
            ' Creating the list on first read means callers and the grid binding never get
            ' Nothing.
            If _EmailNotificationList Is Nothing Then
                _EmailNotificationList = New EmailNotificationList
            End If
            Return _EmailNotificationList
        End Get
        Set(ByVal value As EmailNotificationList)
            If value IsNot Nothing Then
                _EmailNotificationListInitial = value
                ' Cloning keeps grid edits off the caller's instance until the host reads the list
                ' back.
                _EmailNotificationList = CType(_EmailNotificationListInitial.Clone, EmailNotificationList)
                ' If the binding source does not exist yet, Load binds the list later by reading
                ' this property.
                If EmailNotificationListBindingSource IsNot Nothing Then
                    EmailNotificationListBindingSource.DataSource = _EmailNotificationList
                End If
            Else
                ' Nothing empties the current list in place and leaves
                ' _EmailNotificationListInitial as it was.
                EmailNotificationList.Clear()
            End If
        End Set
    End Property

    <XmlIgnore()> _
     <System.ComponentModel.Browsable(False)> _
     <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property EmailNotificationListString As String
        Get
            ' Serializes the current list as XML using its runtime type. Any exception yields an
            ' empty string, which the setter turns back into a new empty list.
            Try
                Dim s As StringBuilder = New StringBuilder
                Dim w As StringWriter = New StringWriter(s)
                Dim serializer As XmlSerializer = New XmlSerializer(EmailNotificationList.GetType)
                serializer.Serialize(w, EmailNotificationList)
                w.Close()
                Return s.ToString
            Catch ex As Exception
                Return String.Empty
            End Try
        End Get
        Set(ByVal value As String)
            If String.IsNullOrEmpty(value) Then
                ' Goes through the object setter, so the new empty list is cloned and rebound like
                ' any other assignment.
                EmailNotificationList = New EmailNotificationList
                Exit Property
            End If

            ' Exceptions from malformed XML are not caught here. The deserialized list is assigned
            ' through the property, so it is cloned and bound.
            Dim serializer As XmlSerializer = New XmlSerializer(EmailNotificationList.GetType)
            Dim s As StringReader = New StringReader(value.ToString())
            EmailNotificationList = CType(serializer.Deserialize(s), EmailNotificationList)

        End Set
    End Property

    Private _TableId As TableId
    Public Property TableId() As TableId
        Get
            Return _TableId
        End Get
        Set(ByVal value As TableId)
            _TableId = value
        End Set
    End Property

    Private _WorkflowVersionProperties As GartaNiaObjectList(Of WorkflowVersionProperty)
    <XmlIgnore()> _
         <System.ComponentModel.Browsable(False)> _
         <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property WorkflowVersionProperties() As GartaNiaObjectList(Of WorkflowVersionProperty)
        Get
            Return _WorkflowVersionProperties
        End Get
        Set(ByVal value As GartaNiaObjectList(Of WorkflowVersionProperty))
            _WorkflowVersionProperties = value
        End Set
    End Property

    Private Sub AddButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddButtonItem.Click
        AddItem()
    End Sub

    Private Sub EmailNotificationListEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Only the designer-defined Subject and Body columns are shown.
        EmailNotificationListDataGridViewX.AutoGenerateColumns = False
        ' Reading the property rather than the field makes sure a list exists before binding.
        EmailNotificationListBindingSource.DataSource = EmailNotificationList
        EmailNotificationListDataGridViewX.DataSource = EmailNotificationListBindingSource
        LoadLabels()
        CheckButtons()
    End Sub

    Private Sub RemoveButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveButtonItem.Click
        RemoveSelectedItem()
    End Sub

    Private Sub EditButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditButtonItem.Click
        EditSelectedItem()
    End Sub

    Private Sub EmailNotificationListDataGridViewX_CellContentDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles EmailNotificationListDataGridViewX.CellContentDoubleClick
        EditSelectedItem()
    End Sub

    ''' <summary>
    ''' Add Item
    ''' </summary>
    Private Sub AddItem()
        ' TableId and WorkflowVersionProperties are passed through unchanged for the dialog to
        ' use.
        Dim dialog As EmailNotificationSelectorForm = New EmailNotificationSelectorForm(TableId, WorkflowVersionProperties)
        dialog.FormText = AddEditDialogHeader
        ' Items are added only on OK. An item the list already Contains is silently skipped, with
        ' no change event.
        If dialog.ShowDialog = Windows.Forms.DialogResult.OK AndAlso Not EmailNotificationList.Contains(dialog.EmailNotification) Then
            EmailNotificationList.Add(dialog.EmailNotification)
            ' The item was added to the list directly, so the binding source is reset to make the
            ' grid show the new row.
            EmailNotificationListBindingSource.ResetBindings(False)
            RaiseEvent DataChanged()
        End If
    End Sub

    Private Sub RemoveSelectedItem()
        ' Only the first selected row is removed, and only after the user answers Yes.
        If EmailNotificationListDataGridViewX.SelectedRows.Count > 0 AndAlso MsgBox(Label.GetLabel("@General_ConfirmItemDelete"), MsgBoxStyle.YesNo, AddEditDialogHeader) = MsgBoxResult.Yes Then
            ' Removing through the binding source by grid row index updates both the list and the
            ' grid.
            EmailNotificationListBindingSource.RemoveAt(EmailNotificationListDataGridViewX.SelectedRows(0).Index)
            RaiseEvent DataChanged()
        End If
    End Sub

    Private Sub EditSelectedItem()
        If EmailNotificationListDataGridViewX.SelectedRows.Count > 0 Then
            ' The bound item itself is passed to the dialog, so changes made there land directly
            ' in the list entry.
            Dim dialog As EmailNotificationSelectorForm = New EmailNotificationSelectorForm(TableId, CType(EmailNotificationListBindingSource(EmailNotificationListDataGridViewX.SelectedRows(0).Index), EmailNotification), _WorkflowVersionProperties)
            dialog.FormText = AddEditDialogHeader
            dialog.ShowDialog()
            ' DataChanged is raised whenever the dialog closes, whatever result it returns.
            RaiseEvent DataChanged()
        End If
    End Sub

    Private Sub LoadLabels()
        SubjectTextBoxColumn.HeaderText = Label.GetLabel("@General_Subject")
        SubjectTextBoxColumn.ToolTipText = Label.GetLabel("@General_Subject")
        BodyTextBoxColumn.HeaderText = Label.GetLabel("@Workflow_Body")
        BodyTextBoxColumn.ToolTipText = Label.GetLabel("@Workflow_Body")
        ' A header set by the host before Load is kept. Otherwise the default notification-editor
        ' label is used.
        If String.IsNullOrEmpty(AddEditDialogHeader) Then
            AddEditDialogHeader = Label.GetLabel("@General_NotificationEditor")
        End If
        AddButtonItem.Text = Label.GetLabel("@General_Add")
        AddButtonItem.Tooltip = Label.GetLabel("@General_Add")
        RemoveButtonItem.Text = Label.GetLabel("@General_Remove")
        RemoveButtonItem.Tooltip = Label.GetLabel("@General_Remove")
        EditButtonItem.Text = Label.GetLabel("@General_Edit")
        EditButtonItem.Tooltip = Label.GetLabel("@General_Edit")
    End Sub

    Private _AddEditDialogHeader As String
    ''' <summary>
    ''' Form Text, Header Text. Default Value "NOTIFICATION EDITOR"
    ''' </summary>
    <XmlIgnore()> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Property AddEditDialogHeader() As String
        Get
            Return _AddEditDialogHeader
        End Get
        Set(ByVal value As String)
            _AddEditDialogHeader = value
        End Set
    End Property

    Private _Publishername As String
    ''' <summary>
    ''' Defines to which Publisher the list of EmailNotifications will be added
    ''' </summary>
    <XmlIgnore()> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Property PublisherName() As String
        Get
            Return _Publishername
        End Get
        Set(ByVal value As String)
            _Publishername = value
        End Set
    End Property

    Private Sub PublisherListDataGridViewX_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles EmailNotificationListDataGridViewX.SelectionChanged
        CheckButtons()
    End Sub

    Private Sub CheckButtons()
        ' Remove and Edit both work on SelectedRows(0), so they are enabled only when a row is
        ' selected.
        RemoveButtonItem.Enabled = EmailNotificationListDataGridViewX.SelectedRows.Count > 0
        EditButtonItem.Enabled = EmailNotificationListDataGridViewX.SelectedRows.Count > 0
    End Sub


#Region "CONTROL HOTKEY"
    ''' <summary>
    ''' Shortcuts are assigned only while the grid has focus.
    ''' </summary>
    Private Sub EmailNotificationListDataGridViewX_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles EmailNotificationListDataGridViewX.GotFocus
        SetHotKeys()
    End Sub

    Private Sub EmailNotificationListDataGridViewX_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles EmailNotificationListDataGridViewX.LostFocus
        ' Clearing the shortcuts on focus loss keeps them from firing while another control has
        ' focus.
        AddButtonItem.Shortcuts.Clear()
        EditButtonItem.Shortcuts.Clear()
        RemoveButtonItem.Shortcuts.Clear()
    End Sub

    Public Sub SetHotKeys() Implements IHotKeysDefinable.SetHotKeys
        HotKeysManager.SetShortCut(AddButtonItem, HotKeys.HotKey.HotKeyAction.AddNewItem)
        HotKeysManager.SetShortCut(EditButtonItem, HotKeys.HotKey.HotKeyAction.EditSelectedItem)
        HotKeysManager.SetShortCut(RemoveButtonItem, HotKeys.HotKey.HotKeyAction.Delete)
    End Sub
#End Region


End Class
