' Shows the per-object results of an archiving run held by an ArchivingItem and lets the user
' export them. The item-taking constructor stores the item, sets localized captions, then binds
' the grid to the item's ImportEmailResult list. The cell painter and both exporters read that
' same list, the painter by grid row index, so rows and list entries must stay in step. Escape and
' the close button both end in CloseForm. The PDF export wraps each result in a proxy for a
' report, while the Excel export writes a header row plus one row per result and opens the saved
' file.
Imports System.Windows.Forms

Imports DevComponents.DotNetBar

Imports Aspose.Cells

Imports GartaNia.Fundamentals

Imports ToolStripComboBox = GartaNiaClientControls.ToolStripComboBox
Imports ToolStripTextBox = GartaNiaClientControls.ToolStripTextBox
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Functions

Namespace Archiving
Public Class WarningsForm

    ''' <summary>
    ''' Every label, grid and export routine reads this property, and the parameterless constructor
    ''' leaves it unset.
    ''' </summary>
    Public Property Item As ArchivingItem

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Item is assigned before SetLabels and RefreshGrid because both read it.
    ''' </summary>
    Public Sub New(ByVal item As ArchivingItem)
        Me.New
        Me.Item = item
        SetLabels()
        RefreshGrid()
    End Sub

    ''' <summary>
    ''' Key handling here runs before the focused control sees the key, so Escape closes the form
    ''' even while the grid has focus. Returning True marks the key as handled. KeyCode drops
    ''' modifier bits, so Shift+Escape also closes.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, keyData As System.Windows.Forms.Keys) As Boolean
        Dim e As New KeyEventArgs(keyData)
        If e.KeyCode = Keys.Escape Then
            CloseForm()
            Return True
        Else
            Return MyBase.ProcessCmdKey(msg, keyData)
        End If
    End Function

    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        CloseForm()
    End Sub

    Private Sub PrintAsPdfButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintAsPdfButton.Click
        GeneratePdfReport()
    End Sub

    Private Sub PrintAsExcelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintAsExcelButton.Click
        GenerateExcelReport()
    End Sub

    ''' <summary>
    ''' Owner-draws the Name and Status cells of data rows, leaving the header row (index -1) and
    ''' other columns to default painting. It takes the result at the same position as the grid row.
    ''' </summary>
    Private Sub MainGrid_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles MainGrid.CellPainting
        If e.RowIndex >= 0 Then
            If e.ColumnIndex = NameColumn.Index OrElse e.ColumnIndex = StatusColumn.Index Then
                Dim importItem As ImportResultItem = Item.ImportEmailResult.Item(e.RowIndex)
                Dim forecolor As Color
                Dim backcolor As Color
                ' Selection colours are used when the Selected flag is set, so custom-drawn cells
                ' still show the highlight.
                If (e.State And DataGridViewElementStates.Selected) = DataGridViewElementStates.Selected Then
                    forecolor = e.CellStyle.SelectionForeColor
                    backcolor = e.CellStyle.SelectionBackColor
                Else
                    forecolor = e.CellStyle.ForeColor
                    backcolor = e.CellStyle.BackColor
                End If

                Dim font As System.Drawing.Font = e.CellStyle.Font
                Using backBrush As New SolidBrush(backcolor)
                    e.Graphics.FillRectangle(backBrush, e.CellBounds)
                End Using
                Dim spacer = 3
                Dim xOffset = 2
                If e.ColumnIndex = NameColumn.Index Then
                    ' Text width is the cell width minus horizontal padding, 1, the spacer and the
                    ' DocumentEmailImage width. For example, a 200-pixel cell with no padding and
                    ' a 16-pixel image gives 200-1-3-16 = 180.
                    Dim width As Integer = e.CellBounds.Width - e.CellStyle.Padding.Left - e.CellStyle.Padding.Right - 1 - spacer - Item.DocumentEmailImage.Width
                    Dim height = CInt((e.CellBounds.Height - e.CellStyle.Padding.All * 3) / 2) - 1 - spacer
                    Dim x As Integer = e.CellBounds.Left + xOffset
                    Dim y As Integer = e.CellBounds.Top + e.CellStyle.Padding.Top + xOffset
                    ' The icon is drawn scaled to 16x16, but x moves by the bitmap's real width
                    ' plus the spacer.
                    e.Graphics.DrawImage(importItem.ObjectBitmap, x, y, 16, 16)
                    x += importItem.ObjectBitmap.Width + spacer
                    ' EndEllipsis cuts long names with "...", and NoPrefix keeps "&" literal
                    ' instead of treating it as a mnemonic.
                    TextRenderer.DrawText(e.Graphics, importItem.ObjectName, font, New Rectangle(x, y, width, e.CellBounds.Height), forecolor, TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix Or TextFormatFlags.PreserveGraphicsClipping)
                ElseIf e.ColumnIndex = StatusColumn.Index Then
                    Dim width As Integer = e.CellBounds.Width - e.CellStyle.Padding.Left - e.CellStyle.Padding.Right
                    ' Centres the result icon horizontally. For example, with a width of 40 and a
                    ' Status width of 16, x = left + 2 + 12. CInt rounds an odd half to even.
                    Dim x As Integer = e.CellBounds.Left + xOffset + CInt((width - Item.Status.Width) / 2)
                    Dim y As Integer = e.CellBounds.Top + e.CellStyle.Padding.Top + xOffset
                    e.Graphics.DrawImage(importItem.ImportResultImage, x, y)
                End If

                ' The background fill covers the border, so only the border is repainted. Handled
                ' stops the default painting from drawing over the custom content.
                e.Paint(e.ClipBounds, DataGridViewPaintParts.Border)
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub SetLabels()
        Text = Label.GetLabel("@General_ProblemsWhileArchiving", Item.Name)
        CancelButton.Text = Label.GetLabel("@General_Close")
        PrintAsPdfButton.Text = Label.GetLabel("@MailList_PrintListAsPDF")
        PrintAsExcelButton.Text = Label.GetLabel("@General_PrintListAsExcel")
        ' This column shows only icons, so its header stays blank.
        StatusColumn.HeaderText = String.Empty
        NameColumn.HeaderText = Label.GetLabel("@Contacts_ContactName")
        ImportResultColumn.HeaderText = Label.GetLabel("@Outlook_ArchivingError")
    End Sub

    Private Sub RefreshGrid()
        ' Without this, the grid would add a column for each bound property next to the designer
        ' columns.
        MainGrid.AutoGenerateColumns = False
        MainGrid.DataSource = Item.ImportEmailResult
    End Sub

    Private Sub CloseForm()
        ' The form always reports Cancel, whichever way it is closed.
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
        Dispose()
    End Sub

    Private Sub EnableAllControls(ByVal enabled As Boolean)
        MainGrid.Enabled = enabled
        Me.CancelButton.Enabled = enabled
        Me.PrintAsPdfButton.Enabled = enabled
        Me.PrintAsExcelButton.Enabled = enabled
        Me.Refresh()
    End Sub

    Private Sub GeneratePdfReport()
        ' One proxy is built per result, in list order.
        Dim pdfList As GartaNiaObjectList(Of EmailArchivingItemProxy) = New GartaNiaObjectList(Of EmailArchivingItemProxy)
        For Each archivingImportResult As ImportResultItem In Item.ImportEmailResult
            pdfList.Add(New EmailArchivingItemProxy(archivingImportResult))
        Next
        Dim emailArchivingReport = New EmailArchivingReport(pdfList)
        emailArchivingReport.Generate(GartaNia.Fundamentals.Functions.IO.Path.CreateGUIDTempFolder(), Nothing, False)
    End Sub

    Private Function GenerateExcelReport() As Boolean
        ' The license is applied before any workbook is built so the library does not run in
        ' evaluation mode. This sits outside the Try, so a failure here reaches the caller instead
        ' of the message box.
        Dim lic As License = New License()
        lic.SetLicense("Aspose.Total.lic")

        Dim workBook As Workbook = New Workbook()
        Dim worksheet As Worksheet = workBook.Worksheets(0)
        Try
            Dim style As Style = workBook.CreateStyle()
            style.Font.IsBold = True
            Dim stylFlag As StyleFlag = New StyleFlag()
            stylFlag.CellShading = True
            stylFlag.FontName = True
            stylFlag.FontSize = True
            stylFlag.FontColor = True
            stylFlag.FontBold = True
            stylFlag.FontItalic = True
            ' StyleFlag decides which style attributes are copied to row 0. FontBold carries the
            ' bold setting.
            workBook.Worksheets(0).Cells.Rows(0).ApplyStyle(style, stylFlag)
            worksheet.Cells(0, 0).PutValue(Label.GetLabel("@Outlook_ArchivingResult"))
            worksheet.Cells.SetColumnWidth(0, 40)
            worksheet.Cells(0, 1).PutValue(Label.GetLabel("@General_Name"))
            worksheet.Cells.SetColumnWidth(1, 60)
            worksheet.Cells(0, 2).PutValue(Label.GetLabel("@Outlook_ArchivingError"))
            worksheet.Cells.SetColumnWidth(2, 200)

            ' Header is row 0, so result i goes to row i+1. An empty list gives a header-only
            ' file.
            For i As Integer = 0 To Item.ImportEmailResult.Count - 1
                Dim importItem As ImportResultItem = Item.ImportEmailResult(i)
                worksheet.Cells(i + 1, 0).PutValue(importItem.ImportResultString)
                worksheet.Cells(i + 1, 1).PutValue(importItem.ObjectName)
                worksheet.Cells(i + 1, 2).PutValue(importItem.ImportResultMessage)
            Next

            Const fileName = "Email Archiving Report.xlsx"
            Dim path As String = MyApplication.GetReportFullPath(fileName)
            workBook.Save(path, SaveFormat.Xlsx)
            ' Opens the saved file with the application associated with .xlsx.
            Process.Start(path)
        Catch ex As Exception
            MyApplication.MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text, Nothing, "")
            Return False
        End Try

        Return True
    End Function

End Class
End Namespace
