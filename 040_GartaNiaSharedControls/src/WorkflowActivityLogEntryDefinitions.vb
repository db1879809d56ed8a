' Lets the user maintain a list of workflow activity log entry definitions in a grid, with add,
' edit and delete buttons that open the definition editor dialog. SetValues must be called first:
' it turns the incoming array into a list, binds it to the grid and sets button states. The
' buttons then change that list, and GetValues returns its current contents as an array. The
' buttons' keyboard shortcuts are set while the grid has focus and cleared when it loses focus.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.HotKeys
Imports GartaNia.Client.Common
Imports GartaNia.Client.UserInterface.Forms

Public Class WorkflowActivityLogEntryDefinitions
    Implements IHotKeysDefinable

    ''' <summary>
    ''' Set by SetValues and passed to the editor dialog on every add and edit, together with the
    ''' workflow version.
    ''' </summary>
    Private TableId As TableId
    ''' <summary>
    ''' Built from the caller's array with ToList, so adding or removing rows does not change that
    ''' array.
    ''' </summary>
    Private LogEntryDefinitions As List(Of GartaNia.Workflow.ActivitiesV1.WorkflowActivityLogEntryDefinition)
    Private WorkflowVersion As WorkflowVersion

    ''' <summary>
    ''' Passed to the editor dialog on each add and edit.
    ''' </summary>
    Public Property TrackingCreatedDocumentsEnabled As Boolean

    Private Sub WorkflowActivityLogEntryDefinitions_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Me.AddButtonItem.Text = Label.GetLabel("@General_Add")
        Me.AddButtonItem.Tooltip = Label.GetLabel("@General_Add")

        Me.EditButtonItem.Text = Label.GetLabel("@General_Edit")
        Me.EditButtonItem.Tooltip = Label.GetLabel("@General_Edit")

        Me.DeleteButtonItem.Text = Label.GetLabel("@General_Delete")
        Me.DeleteButtonItem.Tooltip = Label.GetLabel("@General_Delete")

        Me.TrackingLevelColumn.HeaderText = Label.GetLabel("@General_TrackingLevel")
        Me.TextColumn.HeaderText = Label.GetLabel("@Note_Text")
    End Sub

    Public Sub SetValues(tableId As TableId, logEntryDefinitions As GartaNia.Workflow.ActivitiesV1.WorkflowActivityLogEntryDefinition(), workflowVersion As Fundamentals.Model.Workflow.WorkflowVersion)
        Me.TableId = tableId
        ' A list is needed because add and delete change the collection, and the binding source
        ' shows this same list.
        Me.LogEntryDefinitions = logEntryDefinitions.ToList()
        Me.WorkflowVersion = workflowVersion

        Me.BindingSource.DataSource = Me.LogEntryDefinitions

        EnableControls()
    End Sub

    Public Function GetValues() As GartaNia.Workflow.ActivitiesV1.WorkflowActivityLogEntryDefinition()
        ' Returns a new array each call and fails if SetValues has not run, because the list is
        ' still Nothing.
        Return LogEntryDefinitions.ToArray()
    End Function

    Private Sub EnableControls()
        ' Position is -1 when the list is empty, so edit and delete stay disabled until a row
        ' exists.
        Me.EditButtonItem.Enabled = Me.BindingSource.Position >= 0
        Me.DeleteButtonItem.Enabled = Me.BindingSource.Position >= 0
    End Sub

    Private Sub BindingSource_CurrentChanged(sender As Object, e As System.EventArgs) Handles BindingSource.CurrentChanged
        EnableControls()
    End Sub

    Private Sub AddButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles AddButtonItem.Click
        Dim logEntryDefinition As GartaNia.Workflow.ActivitiesV1.WorkflowActivityLogEntryDefinition
        logEntryDefinition = New GartaNia.Workflow.ActivitiesV1.WorkflowActivityLogEntryDefinition()

        ' The new definition is added only when the dialog returns OK. On cancel it is dropped.
        If WorkflowActivityLogEntryDefinitionEditor.EditLogEntryDefinition(Me.TableId, logEntryDefinition, Me.WorkflowVersion, TrackingCreatedDocumentsEnabled) = Windows.Forms.DialogResult.OK Then
            Me.LogEntryDefinitions.Add(logEntryDefinition)

            ' List(Of T) raises no change notifications, so the grid must be told to reread the
            ' list after an add or remove.
            Me.BindingSource.ResetBindings(False)

            EnableControls()
        End If
    End Sub

    Private Sub EditButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles EditButtonItem.Click
        If Me.BindingSource.Position >= 0 Then
            Dim logEntryDefinition As GartaNia.Workflow.ActivitiesV1.WorkflowActivityLogEntryDefinition
            logEntryDefinition = Me.BindingSource.Current

            ' No ResetBindings here, because the row count does not change. Only the button state
            ' is refreshed after OK.
            If WorkflowActivityLogEntryDefinitionEditor.EditLogEntryDefinition(Me.TableId, logEntryDefinition, Me.WorkflowVersion, TrackingCreatedDocumentsEnabled) = Windows.Forms.DialogResult.OK Then
                EnableControls()
            End If
        End If
    End Sub

    Private Sub DeleteButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles DeleteButtonItem.Click
        If Me.BindingSource.Position >= 0 Then
            If MyApplication.MsgBox(Label.GetLabel("@General_ConfirmDeleteActivityLogEntry"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Label.GetLabel("@General_ActivityLog")) = vbYes Then
                ' Removes the current item by matching it in the list. The user is asked to
                ' confirm first.
                Me.LogEntryDefinitions.Remove(CType(Me.BindingSource.Current, GartaNia.Workflow.ActivitiesV1.WorkflowActivityLogEntryDefinition))

                Me.BindingSource.ResetBindings(False)
            End If
        End If
    End Sub

    Private Sub ActivityLogEntriesDataGridView_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ActivityLogEntriesDataGridView.CellDoubleClick
        ' RowIndex is -1 for the header row, so double-clicking a header does not start an edit.
        If e.RowIndex >= 0 Then
            Me.EditButtonItem.RaiseClick()
        End If
    End Sub

    Private Sub ActivityLogEntriesDataGridView_CellFormatting(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles ActivityLogEntriesDataGridView.CellFormatting
        If e.RowIndex >= 0 Then
            If e.ColumnIndex = Me.TextColumn.Index Then
                If e.Value IsNot Nothing Then
                    ' Line breaks would break up the one-line cell, so each CR and LF becomes a
                    ' space: "a" CR LF "b" is shown as "a  b", with two spaces.
                    e.Value = CStr(e.Value).Replace(vbCr, " ").Replace(vbLf, " ")
                    e.FormattingApplied = True
                End If

            ElseIf e.ColumnIndex = Me.TrackingLevelColumn.Index Then
                ' Shows the tracking level as its localized label instead of the raw enum value.
                e.Value = EnumValueToLabel.EnumValueToString(My.Application.Provider, e.Value)
                e.FormattingApplied = True
            End If
        End If
    End Sub

#Region "Hotkeys"
    Private Sub ActivityLogEntriesDataGridView_GotFocus(sender As Object, e As System.EventArgs) Handles ActivityLogEntriesDataGridView.GotFocus
        SetHotKeys()
    End Sub

    Private Sub ActivityLogEntriesDataGridView_LostFocus(sender As Object, e As System.EventArgs) Handles ActivityLogEntriesDataGridView.LostFocus
        ' Clearing the shortcuts means Add, Edit and Delete respond to keys only while the grid
        ' has focus.
        Me.AddButtonItem.Shortcuts.Clear()
        Me.EditButtonItem.Shortcuts.Clear()
        Me.DeleteButtonItem.Shortcuts.Clear()
    End Sub

    ''' <summary>
    ''' Runs when the grid gets focus and can also be called through IHotKeysDefinable.
    ''' </summary>
    Public Sub SetHotKeys() Implements IHotKeysDefinable.SetHotKeys
        HotKeysManager.SetShortCut(Me.AddButtonItem, HotKey.HotKeyAction.AddNewItem)
        HotKeysManager.SetShortCut(Me.EditButtonItem, HotKey.HotKeyAction.EditSelectedItem)
        HotKeysManager.SetShortCut(Me.DeleteButtonItem, HotKey.HotKeyAction.Delete)
    End Sub
#End Region
End Class
