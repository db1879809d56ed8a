' Exports a Windows Forms ListView to an Excel workbook through Aspose.Cells. Column headers go
' into a bold row 0 and each item goes into the row below it. The workbook is saved under a fixed
' name in the temp folder and opened with the associated application. The result is True only
' after the save and open succeed; a missing or empty list shows a message, and any exception
' yields False.
Imports Aspose.Cells
Imports System.Windows.Forms

Public Class ExcelReport

#Region "Initializations"

  Private _ListView As ListView

#End Region

#Region "Public Properties"

  Public Property ListView As ListView
    Get
      Return _ListView
    End Get
    Set(ByVal Value As ListView)
      _ListView = Value
    End Set
  End Property

#End Region

#Region "Constructor"

  Public Sub New(ByVal listView As ListView)
    Me.ListView = listView
  End Sub

#End Region

#Region "Public Functions"

  ''' <summary>
  ''' Returns False before building anything when there is no ListView or it has no items, and only
  ''' that case shows a message box.
  ''' </summary>
  Public Function GenerateExcelReport() As Boolean
    If ListView Is Nothing OrElse ListView.Items.Count = 0 Then
      MsgBox("The log is empty")
      Return False
    End If

    Try
      Dim license As New Aspose.Cells.License
      license.SetLicense("Aspose.Total.lic")

      Dim wb As New Workbook()

      Dim ws As Worksheet = wb.Worksheets(0)

      Dim st As Style = wb.CreateStyle
      st.Font.IsBold = True

      Dim flg As New StyleFlag
      flg.CellShading = True
      flg.FontName = True
      flg.FontSize = True
      flg.FontColor = True
      flg.FontBold = True
      flg.FontItalic = True

      ' The flags limit which parts of the bold style row 0 takes over; the loop below fills that
      ' row with the column header texts.
      wb.Worksheets(0).Cells.Rows(0).ApplyStyle(st, flg)

      For i As Integer = 0 To ListView.Columns.Count - 1
        ws.Cells(0, i).PutValue(ListView.Columns(i).Text)
        ' The pixel width is halved and clamped to 20..250. For example, 600 becomes 300 and then
        ' 250, 30 becomes 15 and then 20, and 100 becomes 50.
        Dim columnWidth As Double = ListView.Columns(i).Width / 2

        If columnWidth > 250 Then
          ws.Cells.SetColumnWidth(i, 250)
        ElseIf columnWidth < 20 Then
          ws.Cells.SetColumnWidth(i, 20)
        Else
          ws.Cells.SetColumnWidth(i, columnWidth)
        End If
      Next

      For i As Integer = 0 To ListView.Items.Count - 1
        Dim listViewItem As ListViewItem = ListView.Items(i)
        Dim hasMultiline As Boolean = False

        For j As Integer = 0 To ListView.Columns.Count - 1
          Dim listViewColumn As ColumnHeader = ListView.Columns(j)
          Dim cellText As String = String.Empty
          ' SubItems(0) is the item's own text, so column j maps to SubItems(j); when an item has
          ' fewer subitems than there are columns, the extra cells stay empty.
          Dim valueToWrite As Object = If(j < listViewItem.SubItems.Count, listViewItem.SubItems(j).Text, Nothing)

          If valueToWrite IsNot Nothing AndAlso TypeOf valueToWrite Is Keys Then
            cellText = CType(CInt(valueToWrite), Keys).ToString
          ElseIf valueToWrite IsNot Nothing AndAlso TypeOf valueToWrite Is DateTime Then
            If DirectCast(valueToWrite, DateTime) > DateTime.MinValue.AddDays(1) Then
              cellText = DirectCast(valueToWrite, DateTime).ToString
            End If
          ElseIf valueToWrite IsNot Nothing Then
            Try
              cellText = CStr(valueToWrite)
            Catch
              cellText = String.Empty
            End Try
          End If

          ' A cell with a line break gets text wrapping, and the row's height is doubled once
          ' after the row is written, however many of its cells wrap.
          If cellText.Contains(vbNewLine) Then
            hasMultiline = True
            Dim cellStyle As New Aspose.Cells.Style
            cellStyle.IsTextWrapped = True
            ws.Cells(i + 1, j).SetStyle(cellStyle)
          End If

          ' Data rows start at i + 1 because row 0 holds the headers.
          ws.Cells(i + 1, j).PutValue(cellText)
        Next
        If hasMultiline Then
          ws.Cells.SetRowHeight(i + 1, ws.Cells.GetRowHeight(i + 1) * 2)
        End If

      Next

      Const fileName As String = "GartaNia report.xlsx"
      Dim tempFilePath As String = IO.Path.Combine(IO.Path.GetTempPath(), fileName)

      ' The earlier export is deleted first; if it is still open elsewhere, the delete throws and
      ' the method returns False.
      If IO.File.Exists(tempFilePath) Then
        IO.File.Delete(tempFilePath)
      End If
      wb.Save(tempFilePath, Aspose.Cells.SaveFormat.Xlsx)
      System.Diagnostics.Process.Start(tempFilePath)
    Catch ex As Exception
      Return False
    End Try
    Return True
  End Function

#End Region

End Class
