' Extends a DataGridViewX with one checkbox laid over the header of a chosen column; the checkbox
' sets or clears that column in every row and shows whether all rows are checked.
' CreateMarkAllCheckbox must run first, because the public and event paths that use the checkbox
' skip it until it exists. RefreshGrid then moves the column header text onto the checkbox.
' Toggling the checkbox writes its state into each row, and editing a cell in the mark column
' re-evaluates the checkbox through CheckMarkAllCheckBox. Both paths share the IgnoreMarkEvents
' flag so that the writes of one do not trigger the other, and painting also tints rows whose
' bound item is part of an archive.
Imports System.Windows.Forms
Imports DevComponents.DotNetBar.Controls

Public Class GridWithOneCheckBoxHeader
    Inherits DataGridViewX

    Dim MarkAllCheckBox As CheckBox
    ''' <summary>
    ''' Set around programmatic writes so the CellValueChanged and CheckedChanged handlers ignore
    ''' them; without it, toggling the checkbox would re-evaluate it once per row, and setting
    ''' Checked would rewrite every row.
    ''' </summary>
    Dim IgnoreMarkEvents As Boolean = False
    Dim _MarkColumnIndex As Integer = 0

    Public Sub New()
        RowHeadersVisible = False
    End Sub

    Public Event MarkAllCheckBoxClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)

    Public Property MarkColumnIndex() As Integer
        Get
            Return _MarkColumnIndex
        End Get
        Set(ByVal value As Integer)
            _MarkColumnIndex = value
            ' Indexes Columns directly, so the column must already exist when this is set.
            Columns(value).Resizable = DataGridViewTriState.False
        End Set
    End Property


    Private Sub MarkAllCheckBox_CheckedChanged(sender As System.Object, e As System.EventArgs)
        If IgnoreMarkEvents Then
            Return
        End If

        Try
            ' Commits any pending cell edit before the bulk update; failures are swallowed.
            EndEdit()
        Catch ex As Exception
            'Do nothing, because .IsInEditMode property is useless in Windows Forms applications!!!
        End Try

        IgnoreMarkEvents = True

        If Not MarkAllCheckBox Is Nothing AndAlso MarkColumnIndex >= 0 AndAlso MarkColumnIndex < ColumnCount AndAlso Not Rows Is Nothing AndAlso Rows.Count > 0 Then
            For Each row As DataGridViewRow In Rows
                Try
                    ' Cells whose value cannot be set are skipped; the other rows still receive
                    ' the new state.
                    row.Cells(MarkColumnIndex).Value = MarkAllCheckBox.Checked
                Catch ex As Exception
                    'Just leave it.
                End Try
            Next
        End If

        ' Makes any cell still in edit mode show the newly written value.
        RefreshEdit()

        IgnoreMarkEvents = False

        ' Raised after the flag is cleared, with row index -1 standing for the header cell of the
        ' mark column.
        RaiseEvent MarkAllCheckBoxClick(Me, New DataGridViewCellEventArgs(_MarkColumnIndex, -1))

    End Sub

    Private Sub GridWithOneCheckBoxHeader_CellPainting(sender As Object, e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles Me.CellPainting
        If e.RowIndex >= 0 Then
            Dim isarchivedattachment As Boolean = False

            Try
                ' Works only when DataSource is a BindingSource; otherwise the cast fails, the
                ' exception is swallowed and the row stays unmarked.
                Dim o As Object = CType(Me.DataSource, BindingSource).Item(e.RowIndex)
                If Not o Is Nothing Then
                    If TypeOf (o) Is AttachmentDataSourceObject Then
                        isarchivedattachment = DirectCast(o, AttachmentDataSourceObject).IsPartOfArchive
                    ElseIf TypeOf (o) Is OutlookDocumentAttachmentClass Then
                        isarchivedattachment = DirectCast(o, OutlookDocumentAttachmentClass).Attachment.IsPartOfArchive
                    End If
                End If
            Catch ex As Exception
                'Just leave it.
            End Try

            If isarchivedattachment Then
                ' Archived rows get a light green background and, in column 0, right-aligned
                ' content.
                Rows(e.RowIndex).DefaultCellStyle.BackColor = Drawing.Color.LightGreen
                If e.ColumnIndex = 0 Then
                    Rows(e.RowIndex).Cells(e.ColumnIndex).Style.Alignment = DataGridViewContentAlignment.MiddleRight
                End If
            End If
        End If
    End Sub

    Private Sub ElementsDataGridView_CellValueChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Me.CellValueChanged
        ' Header cells, other columns and writes made during the bulk update are ignored.
        If e.RowIndex < 0 OrElse e.ColumnIndex <> MarkColumnIndex OrElse IgnoreMarkEvents Then Exit Sub

        CheckMarkAllCheckBox()
    End Sub

    Public Sub CheckMarkAllCheckBox()
        If Not MarkAllCheckBox Is Nothing Then
            ' Starts as checked and is cleared by the first row whose mark value converts to
            ' False, so with no rows the checkbox ends up checked; rows whose value cannot convert
            ' to Boolean are skipped. For example, rows True, True, False give unchecked.
            Dim chvalue As Boolean = True
            If Not MarkAllCheckBox Is Nothing AndAlso MarkColumnIndex >= 0 AndAlso MarkColumnIndex < ColumnCount AndAlso Not Rows Is Nothing AndAlso Rows.Count > 0 Then
                For Each row As DataGridViewRow In Rows
                    Try
                        If Not CType(row.Cells(MarkColumnIndex).Value, Boolean) Then
                            chvalue = False
                            Exit For
                        End If
                    Catch ex As Exception
                        'Just leave it.
                    End Try
                Next
            End If
            ' Suppresses MarkAllCheckBox_CheckedChanged so that syncing the checkbox does not
            ' write the value back into every row.
            IgnoreMarkEvents = True
            MarkAllCheckBox.Checked = chvalue
            IgnoreMarkEvents = False
        End If
    End Sub

    Private Sub LocateMarkAllCheckBox()
        Dim canvasRectangle As Rectangle = GetCellDisplayRectangle(MarkColumnIndex, -1, True)
        MarkAllCheckBox.MinimumSize = New Size(1, 1)
        ' MaximumSize is one pixel smaller than the header cell, so assigning the full cell size
        ' is clamped down; a 40x20 cell gives a 39x19 box at X + 0 + 1, Y + 0 + 1, inset by one
        ' pixel.
        MarkAllCheckBox.MaximumSize = New Size(canvasRectangle.Width - 1, canvasRectangle.Height - 1)
        MarkAllCheckBox.Size = canvasRectangle.Size
        MarkAllCheckBox.Location = New Point(canvasRectangle.X + (canvasRectangle.Width - MarkAllCheckBox.Size.Width) \ 2 + 1, _
                      canvasRectangle.Y + (canvasRectangle.Height - MarkAllCheckBox.Size.Height) \ 2 + 1)
    End Sub


    Private Sub ElementsDataGridView_Scroll(sender As Object, e As System.Windows.Forms.ScrollEventArgs) Handles Me.Scroll
        ' Only horizontal scrolling moves the header cell, so vertical scrolling needs no
        ' relocation.
        If e.ScrollOrientation = ScrollOrientation.HorizontalScroll AndAlso Not MarkAllCheckBox Is Nothing Then
            LocateMarkAllCheckBox()
        End If
    End Sub

    Private Sub GridWithOneCheckBoxHeader_SizeChanged(sender As System.Object, e As System.EventArgs) Handles Me.SizeChanged
        If Not MarkAllCheckBox Is Nothing Then LocateMarkAllCheckBox()
    End Sub

    Public Sub RefreshGrid()
        If Not MarkAllCheckBox Is Nothing Then
            MarkAllCheckBox.TextAlign = Drawing.ContentAlignment.MiddleLeft
            ' Moves the header text onto the checkbox and clears the header so it is not drawn
            ' beneath it; once it is cleared, later calls keep the checkbox text as it is.
            If Not String.IsNullOrEmpty(Columns(_MarkColumnIndex).HeaderText) Then
                MarkAllCheckBox.Text = Columns(_MarkColumnIndex).HeaderText
                Columns(_MarkColumnIndex).HeaderText = Nothing
            End If
            LocateMarkAllCheckBox()
        End If
    End Sub

    Public Sub CreateMarkAllCheckbox()
        MarkAllCheckBox = New CheckBox()
        MarkAllCheckBox.BackColor = Drawing.Color.Transparent
        Controls.Add(MarkAllCheckBox)
        LocateMarkAllCheckBox()
        ' The handler is attached after creation and placement, so the new checkbox starts
        ' unchecked without touching any row.
        AddHandler MarkAllCheckBox.CheckedChanged, AddressOf MarkAllCheckBox_CheckedChanged
    End Sub

End Class
