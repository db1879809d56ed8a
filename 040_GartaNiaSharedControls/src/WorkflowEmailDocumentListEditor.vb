''' <summary>
''' A user control that edits a list of workflow email documents in a grid, with add, edit and
''' remove actions. Setting the list property drops entries whose ids no longer match a loaded
''' document. It keeps the filtered list as the initial list and binds a clone to the grid, so edits
''' only touch the clone. Add and edit go through a selector dialog and remove through a
''' confirmation box; each then refreshes the grid and raises DataChanged. Buttons are enabled only
''' while a row is selected, and shortcuts are assigned while the grid has focus and cleared when it
''' loses focus.
''' </summary>
Public Class WorkflowEmailDocumentListEditor
    Implements Client.UserInterface.Forms.IHotKeysDefinable

    Public Event DataChanged()

    ''' <summary>
    ''' Working list bound to the grid and changed by add, edit and remove; it is a clone of the
    ''' initial list whenever the setter receives a list.
    ''' </summary>
    Private _WorkflowEmailDocumentList As GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.WorkflowEmailDocumentList

    ''' <summary>
    ''' The filtered list given to the setter, kept apart from the working clone so grid edits do
    ''' not change it.
    ''' </summary>
    Private _WorkflowEmailDocumentListInitial As GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.WorkflowEmailDocumentList


    <Xml.Serialization.XmlIgnore(), _
    ComponentModel.Browsable(False), _
    ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property WorkflowEmailDocumentList() As GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.WorkflowEmailDocumentList
        Get
            ' Lazy creation means the getter never returns Nothing, so Load can bind it even if
            ' the setter was never called.
            If _WorkflowEmailDocumentList Is Nothing Then
                _WorkflowEmailDocumentList = New GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.WorkflowEmailDocumentList
            End If

            Return _WorkflowEmailDocumentList
        End Get
        Set(value As GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.WorkflowEmailDocumentList)

            If value IsNot Nothing Then
                ' Ids are joined with commas for a single lookup; for example, ids 5 and 9 become
                ' "5,9".
                Dim ids As Generic.List(Of String) = New Generic.List(Of String)

                For Each emailPublisher As GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.WorkflowEmailDocument In value
                    ids.Add(emailPublisher.Id.ToString())
                Next

                Dim sIds As String = String.Join(",", ids.ToArray())
                Dim documents As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Document) = Fundamentals.Model.Document.LoadListFromIdList(My.Application.Provider, sIds, False)

                ' If the lookup returns Nothing, no filtering happens and every entry is kept.
                If documents IsNot Nothing Then
                    Dim found As Boolean = False

                    ' Walking backwards lets RemoveAt drop index i without shifting entries not
                    ' yet visited. With three entries, removing index 2 still leaves indices 1 and
                    ' 0 valid.
                    For i As Integer = value.Count - 1 To 0 Step -1
                        For Each d As Fundamentals.Model.Document In documents
                            If value(i).Id = d.Id Then
                                found = True

                                Exit For
                            End If
                        Next

                        If found = False Then
                            ' The removal changes the caller's list object itself, not a copy.
                            value.RemoveAt(i)
                        End If

                        found = False
                    Next
                End If

                _WorkflowEmailDocumentListInitial = value

                ' The grid edits the clone, so the initial list stays as it was after filtering.
                _WorkflowEmailDocumentList = _WorkflowEmailDocumentListInitial.Clone

                ' The check lets the setter run before a binding source exists; Load binds the
                ' list later in that case.
                If DocumentListBindingSource IsNot Nothing Then
                    DocumentListBindingSource.DataSource = _WorkflowEmailDocumentList
                End If
            Else
                ' Nothing clears the current working list through the getter instead of storing
                ' Nothing, and the initial list is left unchanged.
                WorkflowEmailDocumentList.Clear()

                If DocumentListBindingSource IsNot Nothing Then
                    DocumentListBindingSource.ResetBindings(False)
                End If
            End If
        End Set
    End Property


    Private Sub AddButtonItem_Click(sender As Object, e As EventArgs) Handles AddButtonItem.Click
        AddItem()
    End Sub

    Private Sub WorkflowEmailDocumentListEditor_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Turning off auto-generation means only the designer-defined columns are shown.
        DocumentListDataGridViewX.AutoGenerateColumns = False

        Me.DocumentListBindingSource.DataSource = Me.WorkflowEmailDocumentList
        Me.DocumentListDataGridViewX.DataSource = Me.DocumentListBindingSource

        LoadLabels()
        CheckButtons()
    End Sub

    Private Sub RemoveButtonItem_Click(sender As Object, e As EventArgs) Handles RemoveButtonItem.Click
        RemoveSelectedItem()
    End Sub

    Private Sub EditButtonItem_Click(sender As Object, e As EventArgs) Handles EditButtonItem.Click
        EditSelectedItem()
    End Sub

    Private Sub DocumentListDataGridViewX_CellContentDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DocumentListDataGridViewX.CellContentDoubleClick
        EditSelectedItem()
    End Sub

    Private Sub AddItem()
        Dim dlg As WorkflowEmailDocumentSelector = New WorkflowEmailDocumentSelector()

        ' The list changes only when the dialog returns OK; the dialog is disposed either way.
        If dlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            Me.WorkflowEmailDocumentList.Add(dlg.WorkflowEmailDocument)
            Me.DocumentListBindingSource.ResetBindings(False)

            RaiseEvent DataChanged()
        End If

        dlg.Dispose()
    End Sub

    Private Sub RemoveSelectedItem()
        If DocumentListDataGridViewX.SelectedRows.Count > 0 Then
            If Client.Common.MyApplication.MsgBox(Fundamentals.Label.GetLabel("@General_ConfirmItemDelete"), MsgBoxStyle.YesNo, Fundamentals.Label.GetLabel("@General_RemoveDocument"), Nothing, "") = MsgBoxResult.Yes Then
                ' Only the first selected row is removed. Removing through the binding source
                ' updates both the underlying list and the grid.
                Me.DocumentListBindingSource.RemoveAt(DocumentListDataGridViewX.SelectedRows(0).Index)

                RaiseEvent DataChanged()
            End If
        End If
    End Sub

    Private Sub EditSelectedItem()
        If DocumentListDataGridViewX.SelectedRows.Count > 0 Then
            ' The dialog receives the selected item so it opens with its current values. On OK,
            ' the result replaces the entry at the same index in the working list.
            Dim dlg As WorkflowEmailDocumentSelector = New WorkflowEmailDocumentSelector(DocumentListBindingSource(DocumentListDataGridViewX.SelectedRows(0).Index))

            If dlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                Me.WorkflowEmailDocumentList(DocumentListDataGridViewX.SelectedRows(0).Index) = dlg.WorkflowEmailDocument
                ' Refresh redraws the grid because the entry was replaced directly in the list,
                ' not through the binding source.
                DocumentListDataGridViewX.Refresh()

                RaiseEvent DataChanged()
            End If

            dlg.Dispose()
        End If
    End Sub

    Private Sub LoadLabels()
        DocumentTitle.HeaderText = Fundamentals.Label.GetLabel("@GartaNiaControl_FormTitle")
        DocumentLocation.HeaderText = Fundamentals.Label.GetLabel("@General_Location")
        SendType.HeaderText = Fundamentals.Label.GetLabel("@Workflow_SendType")

        AddButtonItem.Text = Fundamentals.Label.GetLabel("@General_Add")
        AddButtonItem.Tooltip = Fundamentals.Label.GetLabel("@General_Add")

        RemoveButtonItem.Text = Fundamentals.Label.GetLabel("@General_Remove")
        RemoveButtonItem.Tooltip = Fundamentals.Label.GetLabel("@General_Remove")

        EditButtonItem.Text = Fundamentals.Label.GetLabel("@General_Edit")
        EditButtonItem.Tooltip = Fundamentals.Label.GetLabel("@General_Edit")
    End Sub

    Private Sub PublisherListDataGridViewX_SelectionChanged(sender As Object, e As EventArgs) Handles DocumentListDataGridViewX.SelectionChanged
        CheckButtons()
    End Sub

    Private Sub CheckButtons()
        ' Remove and edit both act on the first selected row, so both are disabled when no row is
        ' selected.
        RemoveButtonItem.Enabled = DocumentListDataGridViewX.SelectedRows.Count > 0
        EditButtonItem.Enabled = DocumentListDataGridViewX.SelectedRows.Count > 0
    End Sub

    Private Sub DocumentListDataGridViewX_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles DocumentListDataGridViewX.CellFormatting
        ' Column 3 is treated as the send type column; its enum value is shown as a label, and any
        ' other value is left as is.
        If e.ColumnIndex = 3 Then
            Dim sendType As GartaNia.Workflow.ActivitiesV1.DocumentVersionSendType = DirectCast(e.Value, GartaNia.Workflow.ActivitiesV1.DocumentVersionSendType)

            If sendType = GartaNia.Workflow.ActivitiesV1.DocumentVersionSendType.ActiveVersion Then
                e.Value = Fundamentals.Label.GetLabel("@General_ActiveVersion")
            ElseIf sendType = GartaNia.Workflow.ActivitiesV1.DocumentVersionSendType.LatestVersion Then
                e.Value = Fundamentals.Label.GetLabel("@Workflow_LatestVersion")
            End If
        End If
    End Sub

    Private Sub DocumentListDataGridViewX_GotFocus(sender As Object, e As EventArgs) Handles DocumentListDataGridViewX.GotFocus
        SetHotKeys()
    End Sub

    Private Sub DocumentListDataGridViewX_LostFocus(sender As Object, e As EventArgs) Handles DocumentListDataGridViewX.LostFocus
        ' Clearing the shortcuts when the grid loses focus keeps the hot keys active only while
        ' the grid has focus.
        AddButtonItem.Shortcuts.Clear()
        EditButtonItem.Shortcuts.Clear()
        RemoveButtonItem.Shortcuts.Clear()
    End Sub

    ''' <summary>
    ''' Maps the add, edit and delete hot key actions onto the three buttons; called each time the
    ''' grid gains focus.
    ''' </summary>
    Public Sub SetHotKeys() Implements Client.UserInterface.Forms.IHotKeysDefinable.SetHotKeys
        Client.UserInterface.Forms.HotKeysManager.SetShortCut(AddButtonItem, Fundamentals.Model.HotKeys.HotKey.HotKeyAction.AddNewItem)
        Client.UserInterface.Forms.HotKeysManager.SetShortCut(EditButtonItem, Fundamentals.Model.HotKeys.HotKey.HotKeyAction.EditSelectedItem)
        Client.UserInterface.Forms.HotKeysManager.SetShortCut(RemoveButtonItem, Fundamentals.Model.HotKeys.HotKey.HotKeyAction.Delete)
    End Sub

End Class
