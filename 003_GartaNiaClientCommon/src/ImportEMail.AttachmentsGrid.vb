' Drives the attachments grid of the e-mail import form: it checks rows for validation errors,
' sets which cells are editable, fills each row's document-type and action combo boxes, lets the
' user pick a target node and shows a delayed tooltip per row. Rows are paired with the list from
' GetAttachmentsListFromGrid by position, so row i always means item i of that list. Most handlers
' end by calling SetAttachmentsGridCellsStates, which recomputes read-only flags from each
' attachment's import flag and action type. The hover tooltip works in three steps: a mouse move
' starts a background thread, which waits Delay and then calls ShowToolTip on the UI thread if the
' pointer is still on the same row.
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls

Imports GartaNia.Client.Common.UserInterface.Dialogs
Imports GartaNia.Client.Common.UserInterface.Dialogs.FilterControls

Imports GartaNia.Client.UserInterface.Dialogs

Imports GartaNia.Fundamentals.Extensions
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Nodes

Partial Public Class ImportEMail
  Inherits GartaNia.Client.UserInterface.BaseClasses.SimpleFormBase

#Region "Attachments"
  ''' <summary>
  ''' Returns False at the first row where the document name, save flag, location or action cell
  ''' carries error text, and True when no row has any (including an empty grid).
  ''' </summary>
  Private Function CheckAttachmentsGrid() As Boolean
    Dim i As Integer = 0

    For i = 0 To AttachmentsDataGrid.Rows.Count - 1
      If Not String.IsNullOrEmpty(AttachmentsDataGrid.Rows(i).Cells(DocumentNameColumn.Index).ErrorText) Then
        Return False
      End If
      If Not String.IsNullOrEmpty(AttachmentsDataGrid.Rows(i).Cells(SaveAttachmentColumn.Index).ErrorText) Then
        Return False
      End If

      If Not String.IsNullOrEmpty(AttachmentsDataGrid.Rows(i).Cells(SaveAttachmentLocationColumn.Index).ErrorText) Then
        Return False
      End If
      If Not String.IsNullOrEmpty(AttachmentsDataGrid.Rows(i).Cells(SaveAttachmentActionColumn.Index).ErrorText) Then
        Return False
      End If
    Next i

    Return True
  End Function
  Private Sub SetAttachmentsGridCellsStates()

    ' Row i is read as item i of this list, so the list is expected to be in grid order with an
    ' item for every row.
    Dim attachmentsDataSource As GartaNiaObjectList(Of AttachmentDataSourceObject) = GetAttachmentsListFromGrid()

    ' With no list or an empty one, the cell states are left as they are.
    If attachmentsDataSource Is Nothing OrElse attachmentsDataSource.Count = 0 Then
      Exit Sub
    End If

    For i As Integer = 0 To AttachmentsDataGrid.Rows.Count - 1
      Dim grdRow As DataGridViewRow = AttachmentsDataGrid.Rows(i)

      Dim attach As AttachmentDataSourceObject = attachmentsDataSource.Item(i)

      ' An imported attachment gets its action cell unlocked only when the column itself is
      ' editable. Location is editable only for NewVersionToDocument and OtherLocation, and the
      ' name is locked only for NewVersionToDocument. Example: an attachment that is not imported
      ' gets action and location locked and the name editable.
      If attach.IsNeedImport Then
        If Not AttachmentsDataGrid.Columns(SaveAttachmentActionColumn.Index).ReadOnly Then
          grdRow.Cells(SaveAttachmentActionColumn.Index).ReadOnly = False
        End If
        If attach.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument OrElse
          attach.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.OtherLocation Then
          grdRow.Cells(SaveAttachmentLocationColumn.Index).ReadOnly = False
        Else
          grdRow.Cells(SaveAttachmentLocationColumn.Index).ReadOnly = True
        End If
        If attach.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument Then
          grdRow.Cells(DocumentNameColumn.Index).ReadOnly = True
        Else
          grdRow.Cells(DocumentNameColumn.Index).ReadOnly = False
        End If
      Else
        grdRow.Cells(SaveAttachmentActionColumn.Index).ReadOnly = True
        grdRow.Cells(SaveAttachmentLocationColumn.Index).ReadOnly = True
        grdRow.Cells(DocumentNameColumn.Index).ReadOnly = False
      End If

    Next i

  End Sub
  Private Sub AttachmentsDataGrid_SelectionChanged(sender As Object, e As System.EventArgs) Handles AttachmentsDataGrid.SelectionChanged
    ' The group box is enabled only when the grid has rows and import is checked. The raw checkbox
    ' state is passed as the second argument.
    EnableAttachmentGroupBox((AttachmentsDataGrid.Rows.Count > 0 AndAlso ImportAttachmentsCheckBox.Checked), ImportAttachmentsCheckBox.Checked)
  End Sub

  Private Sub AttachmentsDataGrid_Sorted(sender As Object, e As System.EventArgs) Handles AttachmentsDataGrid.Sorted
    ' Sorting changes which item sits at each row index, so the list is re-read, processed and the
    ' read-only states rebuilt for the new order.
    Dim attachments As GartaNiaObjectList(Of AttachmentDataSourceObject) = GetAttachmentsListFromGrid()
    ProcessAttachments(attachments, False)
    SetAttachmentsGridCellsStates()
  End Sub

  ''' <summary>
  ''' Handles single checkbox clicks and the mark-all header click. A pending checkbox edit is
  ''' committed first so the later checks see the new value, and clearing CurrentCell leaves edit
  ''' mode. Errors from committing are swallowed.
  ''' </summary>
  Private Sub AttachmentsGrid_CellContentClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles AttachmentsDataGrid.CellContentClick, AttachmentsDataGrid.MarkAllCheckBoxClick
    If e.ColumnIndex = SaveAttachmentColumn.Index Then
      Try
        If AttachmentsDataGrid.IsCurrentCellDirty OrElse AttachmentsDataGrid.IsCurrentCellInEditMode Then
          AttachmentsDataGrid.EndEdit()
          AttachmentsDataGrid.CurrentCell = Nothing
        End If
      Catch
        'ignore
      End Try

      CheckControlsHowToCreateDocumentWizardPage(Nothing, Nothing)
      ' A header click (RowIndex -1) skips refreshing the mark-all box and archive items.
      If e.RowIndex >= 0 Then
        AttachmentsDataGrid.CheckMarkAllCheckBox()
        CheckArchiveItems()
      End If
    ElseIf e.ColumnIndex = SaveAttachmentLocationColumn.Index AndAlso e.RowIndex >= 0 AndAlso e.RowIndex < AttachmentsDataGrid.RowCount AndAlso Not AttachmentsDataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).ReadOnly Then

      Dim attachment As AttachmentDataSourceObject = GetAttachmentObjectFromGrid(e.RowIndex)

      If attachment IsNot Nothing Then
        If attachment.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument OrElse
           attachment.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.OtherLocation Then

          Dim parentNode As NodeBase = GetParentNodeForAttachment(attachment)

          ' If the dialog is cancelled, the attachment keeps its old parent node.
          If parentNode IsNot Nothing Then
            attachment.ParentNode = parentNode
            ' Document types are reloaded only when a node for a new version has actually been
            ' set.
            If attachment.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument AndAlso attachment.ParentNodeIsSet Then
              LoadDocumentTypes()
            End If
            CheckControlsHowToCreateDocumentWizardPage(Nothing, Nothing)
          End If
        End If
      End If
    End If

    ' Runs after a click on any column, so cell states follow whatever the click changed.
    SetAttachmentsGridCellsStates()
  End Sub
  ''' <summary>
  ''' The dialog preselects a category only when exactly one node is checked, and otherwise gets
  ''' Nothing. It returns the chosen node and copies the auto-change flag only on OK; on any other
  ''' result it returns Nothing. The form is disposed explicitly because a form closed after
  ''' ShowDialog is not disposed automatically.
  ''' </summary>
  Private Function GetParentNodeForAttachment(ByVal attachment As AttachmentDataSourceObject) As NodeBase
    Dim selectedNode As NodeBase = Nothing
    Dim selectedCategory As NodeBase = Nothing

    If CheckedNodes.Count = 1 Then
      selectedCategory = CheckedNodes(0)
    End If
    Dim itemSelectForm As New SelectParentNodeForAttachment(attachment, selectedCategory)
    itemSelectForm.AllowMultiSelect = False


    If itemSelectForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
      AutomaticalyChangeMatchedDocumentInfoInstance = itemSelectForm.AutomaticalyChangeMatchedDocumentInfoInstance
      selectedNode = itemSelectForm.SelectedNode
    End If
    itemSelectForm.Dispose()
    Return selectedNode
  End Function
  Private Sub LoadDocumentTypes()
    ' The drop-down button is hidden while the combos are rebuilt and restored afterwards. The
    ' restore sits outside the Try, so it also runs after a logged exception.
    AttachDocTypeIdColumn.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
    Try
      Dim attachmentsDataSource As GartaNiaObjectList(Of AttachmentDataSourceObject) = GetAttachmentsListFromGrid()
      If attachmentsDataSource IsNot Nothing AndAlso
         attachmentsDataSource.Count > 0 Then
        ' Each attachment's combo is cleared and refilled with every document type, and the
        ' selected item is chosen by the rules below.
        For iAttach As Integer = 0 To attachmentsDataSource.Count - 1
          If iAttach < AttachmentsDataGrid.RowCount Then
            DirectCast(AttachmentsDataGrid.Rows(iAttach).Cells(AttachDocTypeIdColumn.Index), DataGridViewComboBoxCell).Items.Clear()
          End If
          For it As Integer = 0 To DocumentTypes.Count - 1
            Dim docType As DocumentType = DocumentTypes(it)

            ' The attachment's own type is preselected only if its id is positive and present in
            ' DocumentTypes; otherwise a default id is used. Example: an attachment with id 7 and
            ' types {3, 7} selects 7. With id 0, the daily-mail default or DefaultDocumentTypeId
            ' is selected, and if that default is not positive, the first type is selected.
            Dim NeedToSkipItem As Boolean = False
            If attachmentsDataSource(iAttach).DocumentTypeId > 0 Then
              If DocumentTypes.Where(Function(dt) dt.DocumentTypeId = attachmentsDataSource(iAttach).DocumentTypeId).Count = 0 Then
                NeedToSkipItem = True
              End If
            Else
              NeedToSkipItem = True
            End If

            If NeedToSkipItem = False Then
              AddComboItem(docType, iAttach, (docType.DocumentTypeId = attachmentsDataSource(iAttach).DocumentTypeId))
            Else
              Dim defaultDocTypeId As Integer
              defaultDocTypeId = If(DailyMailNodeSelected, DocumentType.DefaultDocumentTypeIdForDailyMail, DefaultDocumentTypeId)

              If defaultDocTypeId > 0 Then
                AddComboItem(docType, iAttach, docType.DocumentTypeId = defaultDocTypeId)
              Else
                AddComboItem(docType, iAttach, (it = 0))
              End If
            End If
          Next it
        Next iAttach
      End If
    Catch ex As Exception
      Log.LogException.LogFromOutlook(MyApplication.Provider, ex, True)
    End Try
    AttachDocTypeIdColumn.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
  End Sub
  ''' <summary>
  ''' Wraps the document type in a combo item shown through its Text member. For the default item,
  ''' the cell's Value and Tag are set from it. GetDocTypeIdFromGrid later reads this Tag and uses
  ''' it only if it is a DocumentType.
  ''' </summary>
  Public Sub AddComboItem(ByVal documentType As DocumentType, ByVal rowIndex As Integer, Optional ByVal isDefault As Boolean = False)
    If rowIndex >= 0 AndAlso
       rowIndex <= AttachmentsDataGrid.RowCount Then
      Dim item As DocTypeComboBoxItem = New DocTypeComboBoxItem(documentType)
      Dim c As DataGridViewComboBoxCell = AttachmentsDataGrid.Rows(rowIndex).Cells(AttachDocTypeIdColumn.Index)
      c.DisplayMember = "Text"
      c.Items.Add(item)
      If isDefault Then
        c.Value = item
        c.Tag = item.Tag
      End If
    End If
  End Sub
  Private Sub LoadAttachmentActionTypes()
    ' Uses the same hide, fill and restore pattern as LoadDocumentTypes.
    SaveAttachmentActionColumn.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
    Try
      Dim attachmentsDataSource As GartaNiaObjectList(Of AttachmentDataSourceObject) = GetAttachmentsListFromGrid()
      If attachmentsDataSource IsNot Nothing AndAlso
         attachmentsDataSource.Count > 0 Then
        For iAttach As Integer = 0 To attachmentsDataSource.Count - 1
          ' Loops from the value after None to the value before Last, so those two bounds are
          ' never offered. The attachment's current ActionType becomes the selected item.
          For at As OutlookDocumentAttachmentClass.AttachmentActionType = OutlookDocumentAttachmentClass.AttachmentActionType.None + 1 To OutlookDocumentAttachmentClass.AttachmentActionType.Last - 1
            If AttachmentActionTypeAllowed(at) Then
              AddComboItem(at, iAttach, (at = attachmentsDataSource(iAttach).ActionType))
            End If
          Next
        Next iAttach
      End If
      SetAttachmentsGridCellsStates()
    Catch ex As Exception
      Log.LogException.LogFromOutlook(MyApplication.Provider, ex, True)
    End Try
    SaveAttachmentActionColumn.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
  End Sub
  ''' <summary>
  ''' NewVersionToDocument and OtherLocation are refused when more than one node is checked or the
  ''' daily-mail node is selected; every other type is always allowed. Example: with two nodes
  ''' checked, only the remaining action types are listed.
  ''' </summary>
  Private Function AttachmentActionTypeAllowed(ByVal actionType As OutlookDocumentAttachmentClass.AttachmentActionType) As Boolean
    Dim allowed As Boolean = True
    If CheckedNodes.Count > 1 OrElse DailyMailNodeSelected Then
      If actionType = OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument Then
        allowed = False
      ElseIf actionType = OutlookDocumentAttachmentClass.AttachmentActionType.OtherLocation Then
        allowed = False
      End If
    End If
    Return allowed
  End Function
  ''' <summary>
  ''' Same as the document-type overload, but it fills the action column with action-type items.
  ''' </summary>
  Public Sub AddComboItem(ByVal actionType As OutlookDocumentAttachmentClass.AttachmentActionType, ByVal rowIndex As Integer, Optional ByVal isDefault As Boolean = False)
    If rowIndex >= 0 AndAlso
       rowIndex <= AttachmentsDataGrid.RowCount Then
      Dim item As New AttachmentActionTypeComboBoxItem(actionType)
      Dim c As DataGridViewComboBoxCell = AttachmentsDataGrid.Rows(rowIndex).Cells(SaveAttachmentActionColumn.Index)
      c.DisplayMember = "Text"
      c.Items.Add(item)
      If isDefault Then
        c.Value = item
        c.Tag = item.Tag
      End If
    End If
  End Sub
  ''' <summary>
  ''' The grid reuses one editing control across cells, so removing the handler before adding it
  ''' keeps exactly one subscription. Every combo column gets this handler, and the handler tells
  ''' the columns apart by the type of the selected item.
  ''' </summary>
  Private Sub AttachmentsDataGrid_EditingControlShowing(sender As Object, e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles AttachmentsDataGrid.EditingControlShowing
    Try
      Dim combo As ComboBox
      If e IsNot Nothing AndAlso e.Control IsNot Nothing AndAlso
         TypeOf e.Control Is ComboBox Then
        combo = TryCast(e.Control, ComboBox)
        If combo IsNot Nothing Then
          RemoveHandler combo.SelectedIndexChanged, AddressOf AttachmentsDocTypeComboBox_SelectedIndexChanged
          AddHandler combo.SelectedIndexChanged, AddressOf AttachmentsDocTypeComboBox_SelectedIndexChanged
        End If
      End If
    Catch ex As Exception
      Log.LogException.LogFromOutlook(MyApplication.Provider, ex, True)
    End Try
  End Sub
  Private Sub AttachmentsDocTypeComboBox_SelectedIndexChanged(sender As Object, e As EventArgs)
    Try
      'e is always Nothing here; the coordinate handling is kept to make it clearer how this code works.
      Dim coords As DataGridViewCellEventArgs

      ' The row is taken from the first selected cell.
      If AttachmentsDataGrid.SelectedCells.Count > 0 Then
        coords = New DataGridViewCellEventArgs(AttachmentsDataGrid.SelectedCells(0).ColumnIndex, AttachmentsDataGrid.SelectedCells(0).RowIndex)
      Else
        coords = TryCast(e, DataGridViewCellEventArgs)
      End If

      ' An empty editor text or a header row changes nothing, but the refresh calls below still
      ' run.
      If coords.RowIndex > -1 AndAlso TypeOf sender Is DataGridViewComboBoxEditingControl AndAlso DirectCast(sender, DataGridViewComboBoxEditingControl).Text <> String.Empty Then
        Dim obj As Object = DirectCast(sender, DataGridViewComboBoxEditingControl).SelectedItem
        If TypeOf obj Is DocTypeComboBoxItem Then
          Dim item As DocTypeComboBoxItem = DirectCast(obj, DocTypeComboBoxItem)
          ' The Tag is stored next to the text so GetDocTypeIdFromGrid can read the chosen type
          ' back.
          AttachmentsDataGrid.Rows(coords.RowIndex).Cells(AttachDocTypeIdColumn.Index).Tag = item.Tag
          Try
            AttachmentsDataGrid.Rows(coords.RowIndex).Cells(AttachDocTypeIdColumn.Index).Value = item.Text
          Catch ex As Exception
            LogException.LogFromOutlook(MyApplication.Provider, ex, True)
          End Try
        ElseIf TypeOf obj Is AttachmentActionTypeComboBoxItem Then
          Dim item As AttachmentActionTypeComboBoxItem = DirectCast(obj, AttachmentActionTypeComboBoxItem)
          Dim att As AttachmentDataSourceObject = GetAttachmentObjectFromGrid(coords.RowIndex)
          If att IsNot Nothing Then
            ' The action is written to the attachment object before SetAttachmentsGridCellsStates
            ' runs, because the cell states are computed from the object and not from the cell.
            att.ActionType = item.Tag
          End If
          Try
            AttachmentsDataGrid.Rows(coords.RowIndex).Cells(SaveAttachmentActionColumn.Index).Value = item.Text
          Catch ex As Exception
            LogException.LogFromOutlook(MyApplication.Provider, ex, True)
          End Try
        End If
      End If
      SetAttachmentsGridCellsStates()
      Attachments_UpdateDocumentTypes()
      UpdateButtons()
      AttachmentsDataGrid.Refresh()
      CheckControlsHowToCreateDocumentWizardPage(Nothing, Nothing)
    Catch ex As Exception
      Log.LogException.LogFromOutlook(MyApplication.Provider, ex, True)
    End Try
  End Sub
  ''' <summary>
  ''' Returns the list item at the row's position, or Nothing when the list is missing or empty or
  ''' the index is outside it. Example: rowIndex 2 with five items gives the third item, and
  ''' rowIndex 5 gives Nothing.
  ''' </summary>
  Private Function GetAttachmentObjectFromGrid(ByVal rowIndex As Integer) As AttachmentDataSourceObject
    Dim att As AttachmentDataSourceObject = Nothing
    Dim attachmentsDataSource As GartaNiaObjectList(Of AttachmentDataSourceObject) = GetAttachmentsListFromGrid()
    If attachmentsDataSource IsNot Nothing AndAlso
       attachmentsDataSource.Count > 0 Then
      For iAttach As Integer = 0 To attachmentsDataSource.Count - 1
        If iAttach = rowIndex Then
          att = attachmentsDataSource(iAttach)
          Exit For
        End If
      Next
    End If
    Return att
  End Function
  ''' <summary>
  ''' Returns 0 when the cell's Tag is not a DocumentType or when reading the cell throws; the
  ''' exception is logged.
  ''' </summary>
  Private Function GetDocTypeIdFromGrid(ByVal rowIndex As Integer) As Int32
    Dim docTypeId As Int32 = 0
    Try
      Dim c As DataGridViewComboBoxCell = AttachmentsDataGrid.Rows(rowIndex).Cells(AttachDocTypeIdColumn.Index)
      If c IsNot Nothing AndAlso
         c.Tag IsNot Nothing AndAlso
         TypeOf c.Tag Is DocumentType Then
        docTypeId = DirectCast(c.Tag, DocumentType).DocumentTypeId
      End If
    Catch ex As Exception
      Log.LogException.LogFromOutlook(MyApplication.Provider, ex, True)
    End Try
    Return docTypeId
  End Function

  ''' <summary>
  ''' Runs before each cell is painted and switches the column-wide color table, so editable
  ''' location buttons use Office2007 colors and read-only ones use orange.
  ''' </summary>
  Private Sub SaveAttachmentLocationColumn_BeforeCellPaint(sender As Object, e As BeforeCellPaintEventArgs) Handles SaveAttachmentLocationColumn.BeforeCellPaint
    If AttachmentsDataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).ReadOnly = False Then
      SaveAttachmentLocationColumn.ColorTable = eButtonColor.Office2007WithBackground
    Else
      SaveAttachmentLocationColumn.ColorTable = eButtonColor.OrangeWithBackground
    End If
  End Sub
  Private Sub AttachmentsDataGrid_CellMouseLeave(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles AttachmentsDataGrid.CellMouseLeave
    ' Hiding also resets LastRow to -1, so coming back to the same row starts a new delay.
    HideToolTip()
  End Sub
  Private Sub AttachmentsDataGrid_CellMouseMove(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles AttachmentsDataGrid.CellMouseMove
    ' A row stored in _CurrentRowIndex is applied to the selection on the next move: Shift adds
    ' it, Control toggles it and no modifier makes it the only selection. The field is then
    ' cleared to -1.
    If _CurrentRowIndex <> -1 AndAlso _CurrentRowIndex < AttachmentsDataGrid.RowCount Then

      If Control.ModifierKeys = Keys.Shift Then
        AttachmentsDataGrid.Rows(_CurrentRowIndex).Selected = True
      ElseIf Control.ModifierKeys = Keys.Control Then
        AttachmentsDataGrid.Rows(_CurrentRowIndex).Selected = Not AttachmentsDataGrid.Rows(_CurrentRowIndex).Selected
      Else
        AttachmentsDataGrid.ClearSelection()
        AttachmentsDataGrid.Rows(_CurrentRowIndex).Selected = True
      End If
    End If
    _CurrentRowIndex = -1

    ' A delay thread starts only when the pointer enters a different row. It is a background
    ' thread, so it does not keep the process alive.
    If e.RowIndex <> LastRow Then
      LastRow = e.RowIndex
      Dim thread As New System.Threading.Thread(AddressOf Execute)
      thread.IsBackground = True
      thread.Priority = System.Threading.ThreadPriority.Normal
      thread.Start()
    End If
  End Sub
  ''' <summary>
  ''' Takes a snapshot of LastRow, sleeps, and shows the tooltip only if LastRow is unchanged and
  ''' not -1. Example: moving from row 3 to row 4 within the delay makes the row-3 thread do
  ''' nothing. Invoke runs ShowToolTip on the UI thread, and its failures, such as when the form's
  ''' handle is gone, are ignored.
  ''' </summary>
  Private Sub Execute()
    Dim LastRowCell As Integer
    LastRowCell = LastRow
    System.Threading.Thread.Sleep(Delay)
    If LastRow = LastRowCell AndAlso LastRowCell > -1 Then
      Dim updateTooltip As New ShowToolTipDelegate(AddressOf ShowToolTip)
      Try
        Me.Invoke(updateTooltip, LastRowCell)
      Catch ex As Exception
        'ignore
      End Try
    End If
  End Sub
  ''' <summary>
  ''' Clearing _TooltipItem makes the next ShowToolTip rebuild the tooltip. The empty body makes
  ''' BeforeTooltipDisplay cancel any pending display.
  ''' </summary>
  Protected Sub HideToolTip()
    LastRow = -1
    _TooltipItem = Nothing
    If SuperToolTip IsNot Nothing Then
      If SuperToolTip.DefaultTooltipSettings IsNot Nothing Then
        SuperToolTip.DefaultTooltipSettings.BodyText = ""
      End If
      SuperToolTip.DelayTooltipHideDuration = 0
      SuperToolTip.HideTooltip()
    End If
  End Sub
  Private Sub ShowToolTip(ByVal row As Integer)
    If row >= 0 AndAlso row < AttachmentsDataGrid.RowCount AndAlso AttachmentsDataGrid.RowCount > 0 Then
      Dim att As AttachmentDataSourceObject = GetAttachmentObjectFromGrid(row)
      If att IsNot Nothing Then
        ' The tooltip is rebuilt only when the pointer moves to a different attachment or after it
        ' was hidden, so it does not flicker within the same one.
        If _TooltipItem Is Nothing OrElse _TooltipItem IsNot att Then
          ' The body comes from the attachment's ToolTip text. An empty text is registered but not
          ' shown, and _TooltipItem is still set so it is not rebuilt on every move. Hiding before
          ' showing makes the tooltip appear at the new row.
          SuperToolTip.DefaultTooltipSettings = New SuperTooltipInfo()
          SuperToolTip.DefaultTooltipSettings.BodyText = att.ToolTip
          SuperToolTip.PositionBelowControl = False
          SuperToolTip.SetSuperTooltip(AttachmentsDataGrid, SuperToolTip.DefaultTooltipSettings)
          If SuperToolTip.DefaultTooltipSettings.BodyText.Length > 0 Then
            SuperToolTip.DelayTooltipHideDuration = 0
            SuperToolTip.HideTooltip()
            SuperToolTip.TooltipDuration = TooltipDuration
            SuperToolTip.CheckTooltipPosition = False
            SuperToolTip.ShowTooltip(AttachmentsDataGrid)
          End If
          _TooltipItem = att
        End If
      End If
    End If
  End Sub
  Private Sub SuperToolTip_BeforeTooltipDisplay(sender As Object, e As SuperTooltipEventArgs) Handles SuperToolTip.BeforeTooltipDisplay

    ' Cancels any display that has no settings or an empty body.
    If SuperToolTip.DefaultTooltipSettings Is Nothing OrElse SuperToolTip.DefaultTooltipSettings.BodyText.Length = 0 Then
      e.Cancel = True
    End If
  End Sub

  Private Sub DocumentTypeComboBox_MouseHover(sender As Object, e As EventArgs) Handles DocumentTypeComboBox.MouseHover
    ' The selected item is cast to DocumentType, and its name is shown 10 and 20 pixels off the
    ' cursor for 2000 ms.
    If DocumentTypeComboBox.SelectedItem IsNot Nothing Then

      Dim itemDocumentTypeDocDefault As DocumentType = DirectCast(DocumentTypeComboBox.SelectedItem, DocumentType)

      If itemDocumentTypeDocDefault IsNot Nothing Then
        Dim p = DocumentTypeComboBox.PointToClient(Cursor.Position)
        Tooltip.Show(itemDocumentTypeDocDefault.Name, DocumentTypeComboBox, (p.X) + 10, (p.Y) + 20, 2000)
      End If

    End If
  End Sub

  ''' <summary>
  ''' Shared by both grids. Only the title-like cells are checked: the e-mail display name and the
  ''' attachment document name. A whitespace-only value counts as empty, and exceptions are ignored.
  ''' </summary>
  Private Sub EmailAttachmentsGrid_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) _
          Handles EmailDataGrid.CellEndEdit, AttachmentsDataGrid.CellEndEdit
    CheckControlsHowToCreateDocumentWizardPage(Nothing, Nothing)
    Try
      If (sender Is EmailDataGrid AndAlso e.RowIndex >= 0 AndAlso e.ColumnIndex = DisplayNameColumn.Index) Then
        Dim cel As DataGridViewCell = EmailDataGrid.Rows(e.RowIndex).Cells(DisplayNameColumn.Index)
        Dim str As String = Convert.ToString(cel.Value)
        SetTitleEmptyError(String.IsNullOrWhiteSpace(str), cel)
      ElseIf (sender Is AttachmentsDataGrid AndAlso e.RowIndex >= 0 AndAlso e.ColumnIndex = DocumentNameColumn.Index) Then
        Dim cel As DataGridViewCell = AttachmentsDataGrid.Rows(e.RowIndex).Cells(DocumentNameColumn.Index)
        Dim str As String = Convert.ToString(cel.Value)
        SetTitleEmptyError(String.IsNullOrWhiteSpace(str), cel)
      End If
    Catch
      'ignore
    End Try
  End Sub
  Private Sub EmailAttachmentsGrid_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles EmailDataGrid.CellPainting, AttachmentsDataGrid.CellPainting
    ' A disabled grid draws all text gray, selected cells included.
    If TypeOf sender Is DataGridViewX AndAlso
       CType(sender, DataGridViewX).Enabled = False Then
      e.CellStyle.ForeColor = Color.Gray
      e.CellStyle.SelectionForeColor = Color.Gray
    End If
  End Sub
  ''' <summary>
  ''' String values pushed from cells are trimmed before they are stored; other value types pass
  ''' through unchanged.
  ''' </summary>
  Private Sub EmailAttachmentsGrid_CellValuePushed(sender As Object, e As DataGridViewCellValueEventArgs) Handles EmailDataGrid.CellValuePushed, AttachmentsDataGrid.CellValuePushed
    If TypeOf e.Value Is String Then
      e.Value = CStr(e.Value).Trim
    End If
  End Sub
#End Region

End Class
