' Shows a dialog that lists mail items and composed PDF outputs while they are archived, with a
' custom-painted grid of status icons and names. Callers fill the list through the public
' constructor, AddList or AddComposePdfList, then report progress through UpdateItem,
' UpdateArchivingAction and UpdateProgress. Each item update finds the matching row by source id
' and import location, updates the item, sets the status tooltip, scrolls the row into view and
' rebuilds the progress label. CurrentState decides whether the controls are enabled and whether
' Escape closes the form; only Finished enables them. Once finished, the list can be exported to a
' PDF or Excel report.
Imports System.Drawing.Drawing2D
Imports Gartania.ImageHelperFunctions
Imports Gartania.StringHelperFunctions
Imports GartaNia.Client
Imports GartaNia.Client.Archiving
Imports GartaNia.Client.Common.ComposePdf
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.Functions.IO
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Log

Namespace Archiving
Public Class ArchivingDlg

#Region " Constants "
    ''' <summary>
    ''' Gap in pixels between a painted icon and its text, also subtracted when sizing the name text
    ''' box.
    ''' </summary>
    Private Const GRID_CELL_INNER_PADDING As Integer = 3
    ''' <summary>
    ''' Offset in pixels from the cell's left and top edges at which painted icons start.
    ''' </summary>
    Private Const GRID_CELL_BORDER_PADDING As Integer = 2
#End Region

#Region " Fields "
    ''' <summary>
    ''' Holds the caller's text without the current item's suffix, so the label can be rebuilt
    ''' whenever a different item becomes InProgress.
    ''' </summary>
    Private _ProgressText As String
    Private _CurrentState As ProgressState
    ''' <summary>
    ''' Bound to MainGrid as its DataSource; the grid handlers index this list with e.RowIndex, so
    ''' row order must stay equal to list order.
    ''' </summary>
    Private _ArchivingItems As GartaNiaObjectList(Of ArchivingItem)
#End Region

#Region " Properties "
    ''' <summary>
    ''' Created on first use, so the public constructor and the Add methods can append items without
    ''' any separate setup.
    ''' </summary>
    Private ReadOnly Property ArchivingItems As GartaNiaObjectList(Of ArchivingItem)
        Get
            If _ArchivingItems Is Nothing Then
                _ArchivingItems = New GartaNiaObjectList(Of ArchivingItem)
            End If
            Return _ArchivingItems
        End Get
    End Property

    ''' <summary>
    ''' First item whose state is InProgress, or Nothing when none is, which drops the second line
    ''' of the progress label.
    ''' </summary>
    Private ReadOnly Property CurrentItem As ArchivingItem
        Get
            Return ArchivingItems.Where(Function(o) o.State = DocumentEmailState.InProgress).FirstOrDefault()
        End Get
    End Property

    Public Property FormTitle As String
        Get
            Return Me.Text
        End Get
        Set(ByVal value As String)
            Me.Text = value
        End Set
    End Property

    ''' <summary>
    ''' The setter shows the text, plus a new line and the current item's DisplayText when one is in
    ''' progress; Refresh repaints the label at once instead of waiting for the next paint cycle.
    ''' </summary>
    Public Property ProgressText As String
        Get
            Return _ProgressText
        End Get
        Set(ByVal value As String)
            _ProgressText = value

            Dim item As ArchivingItem = Me.CurrentItem

            If item IsNot Nothing Then
                ProgressLabel.Text = _ProgressText & vbCrLf & item.DisplayText
            Else
                ProgressLabel.Text = _ProgressText
            End If

            ProgressLabel.Refresh()
        End Set
    End Property

    Public Property CurrentState As ProgressState
        Get
            Return _CurrentState
        End Get
        Set(ByVal value As ProgressState)
            ' Layout changes only on a real transition: while InProgress the picture box is shown
            ' and the label moves right by the box width plus 10 pixels, otherwise the label takes
            ' the box's place.
            If value <> _CurrentState Then
                _CurrentState = value

                Select Case value
                    Case ProgressState.InProgress
                        Me.ProgressPictureBox.Visible = True
                        ProgressLabel.Left = Me.ProgressPictureBox.Left + Me.ProgressPictureBox.Width + 10
                    Case Else
                        Me.ProgressPictureBox.Visible = False
                        ProgressLabel.Left = Me.ProgressPictureBox.Left
                End Select
            End If

            ' This runs on every set, even when the value is unchanged; NotStarted and InProgress
            ' both keep controls disabled, and only Finished enables them, shows the control box
            ' and clears TopMost.
            If value = ProgressState.Finished Then
                EnableAllControls(True)
                Me.ControlBox = True
                Me.TopMost = False
                Me.Refresh()
            Else
                EnableAllControls(False)
            End If
        End Set
    End Property
#End Region

#Region " Constructor "
    ''' <summary>
    ''' Shared setup that the public constructor chains to before adding items.
    ''' </summary>
    Private Sub New()
        InitializeComponent()
        SetLabels()
        ' _CurrentState already defaults to NotStarted, so the layout branch is skipped, but the
        ' setter still disables every control until Finished is set.
        CurrentState = ProgressState.NotStarted

        ' In big-font mode rows are at least 30 pixels tall, the label moves up 30 and the picture
        ' box up 15 pixels, and the form grows by 80 pixels.
        If StringHelperFunctionsFW.Text.IsBigFontUsed Then
            If Me.MainGrid.RowTemplate IsNot Nothing AndAlso Me.MainGrid.RowTemplate.Height < 30 Then
                Me.MainGrid.RowTemplate.Height = 30
            End If

            ProgressLabel.Location = New Point(ProgressLabel.Location.X, ProgressLabel.Location.Y - 30)
            Me.ProgressPictureBox.Location = New Point(Me.ProgressPictureBox.Location.X, Me.ProgressPictureBox.Location.Y - 15)
            Me.Height = Me.Height + 80
        End If
    End Sub

    ''' <summary>
    ''' Each list entry is converted to OutlookDocumentEmail by the loop variable, so entries of any
    ''' other OutlookItem type cannot be added here.
    ''' </summary>
    Public Sub New(ByVal list As GartaNiaObjectList(Of OutlookItem))
        Me.New()

        For Each outlookEmail As OutlookDocumentEmail In list
            Me.ArchivingItems.Add(New ArchivingItem(outlookEmail))
        Next

        Me.RefreshGrid()
    End Sub

    Private Sub SetLabels()
        Me.Text = Label.GetLabel("@Outlook_ArchivingSelectedItems")
        ProgressLabel.Text = String.Empty

        Me.CancelButton.Text = Label.GetLabel("@General_Close")
        Me.PrintAsPdfButton.Text = Label.GetLabel("@MailList_PrintListAsPDF")
        Me.PrintAsExcelButton.Text = Label.GetLabel("@General_PrintListAsExcel")

        Me.StatusColumn.HeaderText = String.Empty
        Me.NameColumn.HeaderText = Label.GetLabel("@Contacts_ContactName")
        Me.LocationColumn.HeaderText = Label.GetLabel("@SKI_ImportLocation")
    End Sub

    Private Sub RefreshGrid()
        Me.MainGrid.AutoGenerateColumns = False
        Me.MainGrid.DataSource = Me.ArchivingItems
    End Sub
#End Region

#Region " Private Methods "
    ''' <summary>
    ''' DialogResult is set to Cancel before closing, and the form is disposed right away, so this
    ''' instance cannot be shown again.
    ''' </summary>
    Private Sub CloseForm()
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub EnableAllControls(ByVal isEnabled As Boolean)
        Me.MainGrid.Enabled = isEnabled

        Me.CancelButton.Enabled = isEnabled
        Me.PrintAsPdfButton.Enabled = isEnabled
        Me.PrintAsExcelButton.Enabled = isEnabled

        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Copies each item's status image, icon, display text (MailDisplayText called with False) and
    ''' full error text into a proxy, then has EmailArchivingReport generate the report in a new
    ''' GUID-named temporary folder.
    ''' </summary>
    Private Sub GeneratePdfReport()
        Dim reportItems As New GartaNiaObjectList(Of EmailArchivingItemProxy)

        For Each item As ArchivingItem In Me.ArchivingItems
            Dim itemProxy As New EmailArchivingItemProxy()
            itemProxy.Status = item.Status
            itemProxy.DocumentEmailImage = item.DocumentEmailImage
            itemProxy.MailDisplayText = item.MailDisplayText(False)
            itemProxy.ErrorText = item.FullErrorText

            reportItems.Add(itemProxy)
        Next

        Dim reportGenerator As New EmailArchivingReport(reportItems)
        reportGenerator.Generate(Path.CreateGUIDTempFolder(), Nothing, False)
    End Sub

    ''' <summary>
    ''' Writes a header row and one row per item, saves the workbook to the report path and opens it
    ''' with Process.Start; any exception after licensing is shown in a message box and gives False,
    ''' otherwise True.
    ''' </summary>
    Private Function GenerateExcelReport() As Boolean
        'Set Aspose license
        Dim license As New Aspose.Cells.License
        license.SetLicense("Aspose.Total.lic")

        Dim workbook As New Aspose.Cells.Workbook()
        Dim worksheet As Aspose.Cells.Worksheet = workbook.Worksheets(0)

        Try
            'setting the font of the first row
            Dim resultStyle As Aspose.Cells.Style = workbook.CreateStyle
            resultStyle.Font.IsBold = True
            Dim flag As New Aspose.Cells.StyleFlag
            flag.CellShading = True
            flag.FontName = True
            flag.FontSize = True
            flag.FontColor = True
            flag.FontBold = True
            flag.FontItalic = True
            ' Styles row 0 as bold before the headers are written; the flag limits which style
            ' attributes ApplyStyle copies onto the row.
            workbook.Worksheets.Item(0).Cells.Rows(0).ApplyStyle(resultStyle, flag)

            worksheet.Cells(0, 0).PutValue(Label.GetLabel("@Outlook_ArchivingResult"))
            worksheet.Cells.SetColumnWidth(0, 20)
            worksheet.Cells(0, 1).PutValue(Label.GetLabel("@General_Name"))
            worksheet.Cells.SetColumnWidth(1, 60)
            worksheet.Cells(0, 2).PutValue(Label.GetLabel("@Outlook_ArchivingError"))
            ' Column widths 20, 60 and 200 suit a short result word, a mail name and a long error
            ' text.
            worksheet.Cells.SetColumnWidth(2, 200)

            ' Item i goes to sheet row i + 1 because row 0 holds the headers; for two items the
            ' data fills rows 1 and 2.
            For i As Integer = 0 To Me.ArchivingItems.Count - 1
                Dim aitem As ArchivingItem = Me.ArchivingItems(i)
                worksheet.Cells(i + 1, 0).PutValue(aitem.StateString)
                worksheet.Cells(i + 1, 1).PutValue(aitem.MailDisplayText(False))
                worksheet.Cells(i + 1, 2).PutValue(aitem.FullErrorText)
            Next

            Dim filePath As String = MyApplication.GetReportFullPath("Archiving Report.xlsx")
            workbook.Save(filePath, Aspose.Cells.SaveFormat.Xlsx)
            Process.Start(filePath)
        Catch ex As Exception
            MyApplication.MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text, Nothing, "")
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Changes the cursor of whichever form is active, not always this one, and does nothing when
    ''' no form is active.
    ''' </summary>
    Private Sub SetCurrentCursor(ByVal newCursor As Cursor)
        If Form.ActiveForm IsNot Nothing Then
            Form.ActiveForm.Cursor = newCursor
        End If
    End Sub
#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Every item update follows one pattern: change the item, set its status tooltip, scroll its
    ''' row into view, refresh the grid and rebuild the label; an item not in the list (index -1)
    ''' skips tooltip and scrolling, while a Nothing item changes nothing.
    ''' </summary>
    Public Sub UpdateArchivingAction(ByVal targetItem As ArchivingItem, ByVal archivingAction As String)
        If targetItem IsNot Nothing Then
            targetItem.ArchivingAction = archivingAction

            Dim index As Integer = Me.ArchivingItems.IndexOf(targetItem)

            If index >= 0 Then
                Me.MainGrid.Rows(index).Cells(StatusColumn.Index).ToolTipText = targetItem.StateString

                ' Scrolls down one row at a time until the target row is on screen, keeping the
                ' item being processed visible.
                Do While Not Me.MainGrid.Rows(index).Displayed
                    Me.MainGrid.FirstDisplayedScrollingRowIndex += 1
                Loop
            End If

            Me.MainGrid.Refresh()
            ' Reassigning the same text reruns the setter, which picks up the new CurrentItem now
            ' that this item's state may have changed.
            ProgressText = _ProgressText
        End If
    End Sub

    ''' <summary>
    ''' Variant for results from an email import; the item derives its new state details from the
    ''' list of ImportResultItem values.
    ''' </summary>
    Public Sub UpdateArchivingItem(ByVal targetItem As ArchivingItem, ByVal documentState As DocumentEmailState, ByVal importEmailResult As List(Of ImportResultItem))
        If targetItem IsNot Nothing Then
            targetItem.UpdateDocumentItem(documentState, importEmailResult)

            Dim index As Integer = Me.ArchivingItems.IndexOf(targetItem)

            If index >= 0 Then
                Me.MainGrid.Rows(index).Cells(StatusColumn.Index).ToolTipText = targetItem.StateString

                Do While Not Me.MainGrid.Rows(index).Displayed
                    Me.MainGrid.FirstDisplayedScrollingRowIndex += 1
                Loop
            End If

            Me.MainGrid.Refresh()
            ProgressText = _ProgressText
        End If
    End Sub

    ''' <summary>
    ''' Variant that records a plain error text with the new state.
    ''' </summary>
    Public Sub UpdateArchivingItem(ByVal targetItem As ArchivingItem, ByVal documentState As DocumentEmailState, ByVal errorText As String)
        If targetItem IsNot Nothing Then
            targetItem.UpdateDocumentItem(documentState, errorText)

            Dim index As Integer = Me.ArchivingItems.IndexOf(targetItem)

            If index >= 0 Then
                Me.MainGrid.Rows(index).Cells(StatusColumn.Index).ToolTipText = targetItem.StateString

                Do While Not Me.MainGrid.Rows(index).Displayed
                    Me.MainGrid.FirstDisplayedScrollingRowIndex += 1
                Loop
            End If

            Me.MainGrid.Refresh()
            ProgressText = _ProgressText
        End If
    End Sub

    ''' <summary>
    ''' Matches on both SourceId and CurrentImportLocation, so one source added for two import
    ''' locations maps to two separate rows; any other type, a Nothing argument or no match gives
    ''' Nothing, which the update methods ignore.
    ''' </summary>
    Private Function GetArchivingItemByObject(ByVal item As Object) As ArchivingItem
        If item Is Nothing Then Return Nothing

        If TypeOf (item) Is OutlookDocumentEmail Then
            Dim outlookEmail As OutlookDocumentEmail = DirectCast(item, OutlookDocumentEmail)
            Return Me.ArchivingItems.Where(Function(o) o.SourceId = outlookEmail.Id AndAlso o.CurrentImportLocation = outlookEmail.CurrentImportLocation).FirstOrDefault()
        ElseIf TypeOf (item) Is ComposePdfOutputItem Then
            Dim outputItem As ComposePdfOutputItem = DirectCast(item, ComposePdfOutputItem)
            Return Me.ArchivingItems.Where(Function(o) o.SourceId = outputItem.Id AndAlso o.CurrentImportLocation = outputItem.CurrentImportLocation).FirstOrDefault()
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' These overloads take the source email or compose output directly and look up its row before
    ''' updating it.
    ''' </summary>
    Public Sub UpdateItem(ByVal item As Object, ByVal documentState As DocumentEmailState, ByVal errorText As String)
        Dim foundItem As ArchivingItem = GetArchivingItemByObject(item)
        UpdateArchivingItem(foundItem, documentState, errorText)
    End Sub

    Public Sub UpdateItem(ByVal item As Object, ByVal documentState As DocumentEmailState, ByVal importEmailResult As List(Of ImportResultItem))
        Dim foundItem As ArchivingItem = GetArchivingItemByObject(item)
        UpdateArchivingItem(foundItem, documentState, importEmailResult)
    End Sub

    Public Sub UpdateArchivingAction(ByVal item As Object, ByVal archivingAction As String)
        Dim foundItem As ArchivingItem = GetArchivingItemByObject(item)
        UpdateArchivingAction(foundItem, archivingAction)
    End Sub

    ''' <summary>
    ''' A Nothing text leaves the label as it is, but the state is always applied, so passing
    ''' Finished enables the controls again.
    ''' </summary>
    Public Sub UpdateProgress(ByVal newProgressText As String, ByVal newProgressState As ProgressState)
        If newProgressText IsNot Nothing Then
            ProgressText = newProgressText
        End If
        CurrentState = newProgressState
    End Sub

    Public Sub UpdateTitle(ByVal newTitle As String)
        Me.Text = newTitle
    End Sub

    ''' <summary>
    ''' Appends to the existing rows rather than replacing them; isShortcut is passed on to each new
    ''' item, and entries must be OutlookDocumentEmail.
    ''' </summary>
    Public Sub AddList(ByVal list As GartaNiaObjectList(Of OutlookItem), ByVal isShortcut As Boolean)
        For Each outlookEmail As OutlookDocumentEmail In list
            Me.ArchivingItems.Add(New ArchivingItem(outlookEmail, isShortcut))
        Next

        Me.RefreshGrid()
    End Sub

    ''' <summary>
    ''' Same as AddList for composed PDF outputs, each keyed by its Id and CurrentImportLocation for
    ''' later lookups.
    ''' </summary>
    Public Sub AddComposePdfList(ByVal list As GartaNiaObjectList(Of ComposePdfOutputItem), ByVal isShortcut As Boolean)
        For Each item As ComposePdfOutputItem In list
            Me.ArchivingItems.Add(New ArchivingItem(item, isShortcut))
        Next

        Me.RefreshGrid()
    End Sub
#End Region

#Region " Overrides "
    ''' <summary>
    ''' Escape closes the form only once the state is Finished; otherwise the key goes on to the
    ''' base handling.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Dim e As New KeyEventArgs(keyData)

        Select Case e.KeyCode
            Case Keys.Escape
                'If the close window button is disabled (that is there is a work in progress) don't let the form be closed
                If Me.CurrentState = ProgressState.Finished Then
                    CloseForm()
                    Return True
                End If
        End Select

        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
#End Region

    ''' <summary>
    ''' Dialog-wide progress; Finished is the only state in which controls are enabled and Escape
    ''' closes the form.
    ''' </summary>
    Public Enum ProgressState
        NotStarted
        InProgress
        Finished
    End Enum

    ''' <summary>
    ''' Per-item state; status cells of Failed and FinishedWithWarnings rows react to hover and
    ''' click.
    ''' </summary>
    Public Enum DocumentEmailState
        NotStarted
        InProgress
        Archived
        Failed
        FinishedWithWarnings
    End Enum

#Region " Event Handlers "
    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        CloseForm()
    End Sub

    Private Sub PrintAsPdfButton_Click(sender As Object, e As EventArgs) Handles PrintAsPdfButton.Click
        GeneratePdfReport()
    End Sub

    Private Sub PrintAsExcelButton_Click(sender As Object, e As EventArgs) Handles PrintAsExcelButton.Click
        GenerateExcelReport()
    End Sub

    ''' <summary>
    ''' Resets the cursor set by hovering, then opens details: a Failed row with ErrorText shows a
    ''' message box titled with the name cut to 60 characters, a Failed row without it or a
    ''' FinishedWithWarnings row opens WarningsForm.
    ''' </summary>
    Private Sub MainGrid_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles MainGrid.CellContentClick
        If e.RowIndex >= 0 Then
            Dim rowItem As ArchivingItem = Me.ArchivingItems(e.RowIndex)

            If e.ColumnIndex = StatusColumn.Index Then
                If rowItem.State = DocumentEmailState.Failed Then
                    SetCurrentCursor(Cursors.Default)

                    If Not String.IsNullOrEmpty(rowItem.ErrorText) Then
                        Dim message As String = Label.GetLabel("@Outlook_ErrorArchivingDocument", New String() {StringHelperFunctions.[String].CutLongText(rowItem.Name, 60, "...")})
                        MyApplication.MsgBox(rowItem.ErrorText, MsgBoxStyle.Information, message, Nothing, "")
                    Else
                        Using warningForm As New WarningsForm(rowItem)
                            warningForm.ShowDialog()
                        End Using
                    End If

                ElseIf rowItem.State = DocumentEmailState.FinishedWithWarnings Then
                    SetCurrentCursor(Cursors.Default)

                    Using warningForm As New WarningsForm(rowItem)
                        warningForm.ShowDialog()
                    End Using
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' A hand cursor over status cells of Failed or FinishedWithWarnings rows marks them as
    ''' clickable; CellMouseLeave puts back the default cursor.
    ''' </summary>
    Private Sub MainGrid_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles MainGrid.CellMouseEnter
        If e.RowIndex >= 0 Then
            If e.ColumnIndex = StatusColumn.Index Then
                Dim rowItem As ArchivingItem = Me.ArchivingItems(e.RowIndex)

                If rowItem.State = DocumentEmailState.Failed Then
                    SetCurrentCursor(Cursors.Hand)
                ElseIf rowItem.State = DocumentEmailState.FinishedWithWarnings Then
                    SetCurrentCursor(Cursors.Hand)
                End If
            End If
        End If
    End Sub

    Private Sub MainGrid_CellMouseLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles MainGrid.CellMouseLeave
        SetCurrentCursor(Cursors.Default)
    End Sub

    ''' <summary>
    ''' While the mouse moves, only Failed rows set the hand cursor again.
    ''' </summary>
    Private Sub MainGrid_CellMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles MainGrid.CellMouseMove
        If e.RowIndex >= 0 Then
            If e.ColumnIndex = StatusColumn.Index Then
                Dim rowItem As ArchivingItem = Me.ArchivingItems(e.RowIndex)

                If rowItem.State = DocumentEmailState.Failed Then
                    SetCurrentCursor(Cursors.Hand)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Paints the Name and Status columns by hand: fills the background in selection or normal
    ''' colours, calls the column helper, paints only the border on top and sets Handled so the
    ''' default cell drawing is skipped; other columns paint normally.
    ''' </summary>
    Private Sub MainGrid_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles MainGrid.CellPainting
        Dim rowItem As ArchivingItem = Nothing

        If e.RowIndex >= 0 Then
            If e.ColumnIndex = Me.NameColumn.Index OrElse e.ColumnIndex = Me.StatusColumn.Index Then

                'Seen a GDI error after running for a couple of minutes
                Try
                    ' A failed lookup leaves rowItem as Nothing, and the helpers then draw
                    ' nothing, so the cell shows only its background and border.
                    rowItem = Me.ArchivingItems(e.RowIndex)
                Catch
                End Try

                Dim textColor As Color
                Dim fillColor As Color

                If (e.State And DataGridViewElementStates.Selected) = DataGridViewElementStates.Selected Then
                    textColor = e.CellStyle.SelectionForeColor
                    fillColor = e.CellStyle.SelectionBackColor
                Else
                    textColor = e.CellStyle.ForeColor
                    fillColor = e.CellStyle.BackColor
                End If

                Using backbrush As Brush = New SolidBrush(fillColor)
                    e.Graphics.FillRectangle(backbrush, e.CellBounds)
                End Using

                Try
                    If e.ColumnIndex = Me.NameColumn.Index Then
                        Me.MainGrid_CellPainting_NameColumn(e, textColor, rowItem)
                    ElseIf e.ColumnIndex = Me.StatusColumn.Index Then
                        Me.MainGrid_CellPainting_StatusColumn(e, textColor, rowItem)
                    End If
                Catch ex As Exception
                    ' Drawing errors are logged rather than thrown, so the border is still painted
                    ' and the event is still marked handled.
                    LogException.LogFromOutlook(MyApplication.Provider, ex.ToString, True)
                End Try

                e.Paint(e.ClipBounds, DataGridViewPaintParts.Border)
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub MainGrid_CellPainting_NameColumn(ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs, ByVal fcolor As Color, ByVal item As ArchivingItem)
        If item IsNot Nothing Then
            ' Text width is the cell minus padding, one pixel, the inner gap and the icon: a
            ' 200-pixel cell, no padding and a 16-pixel icon give 200 - 1 - 3 - 16 = 180.
            Dim textBoxItemWidth As Integer = e.CellBounds.Width - e.CellStyle.Padding.Left - e.CellStyle.Padding.Right - 1 - GRID_CELL_INNER_PADDING - item.DocumentEmailImage.Width
            Dim textBoxItemHeight As Integer = CInt((e.CellBounds.Height - e.CellStyle.Padding.All * 3) / 2) - 1 - GRID_CELL_INNER_PADDING
            Dim x As Integer = e.CellBounds.Left + GRID_CELL_BORDER_PADDING
            Dim y As Integer = e.CellBounds.Top + e.CellStyle.Padding.Top + GRID_CELL_BORDER_PADDING

            If StringHelperFunctionsFW.Text.IsBigFontUsed Then
                e.Graphics.DrawImage(item.DocumentEmailImage_24x24, x, y, 24, 24)
            Else
                e.Graphics.DrawImage(item.DocumentEmailImage, x, y, 16, 16)
            End If
            ' Text starts after the icon and gap: with a 16-pixel icon, x = left + 2 + 16 + 3 =
            ' left + 21; in big-font mode 24 replaces the icon width.
            x = x + If(StringHelperFunctionsFW.Text.IsBigFontUsed, 24, item.DocumentEmailImage.Width) + GRID_CELL_INNER_PADDING

            ' Long names end with an ellipsis inside the text box, and NoPrefix shows an ampersand
            ' as itself instead of an underline marker.
            TextRenderer.DrawText(e.Graphics, item.DisplayText, Me.Font, New Rectangle(x, y, textBoxItemWidth, e.CellBounds.Height), fcolor, TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix Or TextFormatFlags.PreserveGraphicsClipping)
        End If
    End Sub

    Private Sub MainGrid_CellPainting_StatusColumn(ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs, ByVal fcolor As Color, ByVal item As ArchivingItem)
        If item IsNot Nothing Then
            Dim gridCellWidth As Integer = e.CellBounds.Width - e.CellStyle.Padding.Left - e.CellStyle.Padding.Right
            ' Centres the icon in the padded width: a 40-pixel cell, no padding and a 16-pixel
            ' image give x = left + 2 + (40 - 16) / 2 = left + 14.
            Dim x As Integer = e.CellBounds.Left + GRID_CELL_BORDER_PADDING + CInt((gridCellWidth - item.Status.Width) / 2)
            Dim y As Integer = e.CellBounds.Top + e.CellStyle.Padding.Top + GRID_CELL_BORDER_PADDING

            If StringHelperFunctionsFW.Text.IsBigFontUsed Then
                ' When the 24-pixel image cannot be drawn, the 16-pixel one is tried, and if that
                ' also fails the cell is left without an icon.
                Try
                    e.Graphics.DrawImage(item.Status_24x24, x, y, 24, 24)
                Catch ex As Exception
                    Try
                        e.Graphics.DrawImage(item.Status, x, y, 16, 16)
                    Catch
                    End Try
                End Try
            Else
                e.Graphics.DrawImage(item.Status, x, y, 16, 16)
            End If
        End If
    End Sub

#End Region

End Class
End Namespace
