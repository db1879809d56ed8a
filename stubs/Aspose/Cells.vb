' Stand-in for Aspose.Cells (the Excel workbook library): Workbook, Worksheet, Cells, Style and the
' sheet renderers the GartaNia parts call. .xlsx/.xlsm reading and writing is handed on to the Open XML
' SDK; PDF and image output is a plain text layout of the used cells drawn by PDFsharp and
' System.Drawing. Binary .xls workbooks are neither read nor written.

Namespace Aspose.Cells

    Public Class License
        Public Sub SetLicense(licenseName As String)
            LicenseCheck.Refuse("Aspose.Cells", licenseName)
        End Sub
    End Class

    Public Enum SaveFormat
        Xlsx = 6
        Pdf = 13
    End Enum

    Public Enum PrintingPageType
        [Default] = 0
        IgnoreBlank = 1
    End Enum

    Public Class CellsException
        Inherits Exception
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PdfSaveOptions
        Public Property OnePagePerSheet As Boolean
        Public Property OptimizationType As Rendering.PdfOptimizationType = Rendering.PdfOptimizationType.Standard
    End Class

    Public Class StyleFlag
        Public Property CellShading As Boolean
        Public Property FontName As Boolean
        Public Property FontSize As Boolean
        Public Property FontColor As Boolean
        Public Property FontBold As Boolean
        Public Property FontItalic As Boolean
    End Class

    Public Class Style
        Public ReadOnly Property Font As New StandIn.Font()
        Public Property IsTextWrapped As Boolean
        ''' <summary>Built-in number format id (0 is General).</summary>
        Public Property Number As Integer

        Friend Function Clone() As Style
            Dim s As New Style() With {.IsTextWrapped = IsTextWrapped, .Number = Number}
            s.Font.IsBold = Font.IsBold
            s.Font.IsItalic = Font.IsItalic
            Return s
        End Function
    End Class

    Public Class Cell
        Friend Row As Integer
        Friend Column As Integer
        Friend Style As Style
        Friend ReadOnly Property Value As Object

        Friend Sub New(row As Integer, column As Integer)
            Me.Row = row
            Me.Column = column
        End Sub

        Public Sub PutValue(value As Object)
            _Value = value
        End Sub

        Public ReadOnly Property StringValue As String
            Get
                If _Value Is Nothing Then Return String.Empty
                If TypeOf _Value Is Double Then Return DirectCast(_Value, Double).ToString(Globalization.CultureInfo.CurrentCulture)
                Return Convert.ToString(_Value)
            End Get
        End Property

        Public Function GetStyle() As Style
            Return If(Style Is Nothing, New Style(), Style.Clone())
        End Function

        Public Sub SetStyle(style As Style)
            Me.Style = If(style Is Nothing, Nothing, style.Clone())
        End Sub
    End Class

    Public Class Cells
        Friend ReadOnly Items As New Dictionary(Of Long, Cell)
        Friend ReadOnly ColumnWidths As New Dictionary(Of Integer, Double)
        Friend ReadOnly RowHeights As New Dictionary(Of Integer, Double)
        Friend ReadOnly RowStyles As New Dictionary(Of Integer, Style)
        Public ReadOnly Property Rows As StandIn.RowCollection

        Friend Sub New()
            Rows = New StandIn.RowCollection(Me)
        End Sub

        Default Public ReadOnly Property Item(row As Integer, column As Integer) As Cell
            Get
                Dim key = CLng(row) * 100000L + column
                Dim cell As Cell = Nothing
                If Not Items.TryGetValue(key, cell) Then
                    cell = New Cell(row, column)
                    Dim rowStyle As Style = Nothing
                    If RowStyles.TryGetValue(row, rowStyle) Then cell.Style = rowStyle.Clone()
                    Items(key) = cell
                End If
                Return cell
            End Get
        End Property

        Public Sub SetColumnWidth(column As Integer, width As Double)
            ColumnWidths(column) = width
        End Sub

        Public Sub SetRowHeight(row As Integer, height As Double)
            RowHeights(row) = height
        End Sub

        Public Function GetRowHeight(row As Integer) As Double
            Dim h As Double
            If RowHeights.TryGetValue(row, h) Then Return h
            Return 15.0
        End Function

        Friend Function ColumnWidth(column As Integer) As Double
            Dim w As Double
            If ColumnWidths.TryGetValue(column, w) Then Return w
            Return 8.43
        End Function

        Friend Function Used() As IEnumerable(Of Cell)
            Return Items.Values.Where(Function(c) c.Value IsNot Nothing AndAlso c.StringValue.Length > 0)
        End Function
    End Class

    Public Class Worksheet
        Friend Name As String
        Public ReadOnly Property Cells As New Cells()
        Public ReadOnly Property PageSetup As New StandIn.PageSetup()

        Friend Sub New(name As String)
            Me.Name = name
        End Sub

        ''' <summary>Widens the column to its longest text.</summary>
        Public Sub AutoFitColumn(column As Integer)
            Dim longest = Cells.Items.Values.Where(Function(c) c.Column = column).Select(Function(c) c.StringValue.Length).DefaultIfEmpty(0).Max()
            Cells.SetColumnWidth(column, Math.Max(8.43, longest + 2))
        End Sub

        ''' <summary>The used cells (or the print area) as rows of text.</summary>
        Friend Function TextRows(ByRef widths As List(Of Double)) As List(Of IList(Of String))
            Dim used = Cells.Used().ToList()
            widths = New List(Of Double)
            Dim rows As New List(Of IList(Of String))
            If used.Count = 0 Then Return rows
            Dim r0 = 0, c0 = 0, r1 = used.Max(Function(c) c.Row), c1 = used.Max(Function(c) c.Column)
            Dim area = StandIn.PageSetup.ParseArea(PageSetup.PrintArea)
            If area IsNot Nothing Then r0 = area(0) : c0 = area(1) : r1 = area(2) : c1 = area(3)
            For c = c0 To c1
                widths.Add(Cells.ColumnWidth(c))
            Next
            For r = r0 To r1
                Dim row As New List(Of String)
                For c = c0 To c1
                    Dim cell As Cell = Nothing
                    row.Add(If(Cells.Items.TryGetValue(CLng(r) * 100000L + c, cell), cell.StringValue, String.Empty))
                Next
                rows.Add(row)
            Next
            Return rows
        End Function

        Friend Function Layout(onePage As Boolean) As List(Of PlainPage)
            Dim widths As List(Of Double) = Nothing
            Dim rows = TextRows(widths)
            If rows.Count = 0 Then Return New List(Of PlainPage)
            Dim lines = PlainRender.TableLines(rows, widths, PlainRender.CharsPerLine(PlainRender.A4Width))
            Return PlainRender.Paginate(lines, PlainRender.A4Width, PlainRender.A4Height, onePage)
        End Function
    End Class

    Public Class Workbook
        Implements IDisposable

        Public ReadOnly Property Worksheets As New StandIn.WorksheetCollection()
        Public ReadOnly Property Settings As New StandIn.WorkbookSettings()

        Public Sub New()
            Worksheets.Add(New Worksheet("Sheet1"))
        End Sub

        Public Sub New(fileName As String)
            WorkbookPackage.Read(Me, File.ReadAllBytes(fileName))
        End Sub

        Public Sub New(stream As Stream)
            WorkbookPackage.Read(Me, PlainRender.ReadAll(stream))
        End Sub

        Public Function CreateStyle() As Style
            Return New Style()
        End Function

        Public Sub Save(fileName As String)
            Select Case PlainRender.FormatFromExtension(fileName)
                Case ".pdf" : Save(fileName, SaveFormat.Pdf)
                Case ".xlsx", ".xlsm" : Save(fileName, SaveFormat.Xlsx)
                Case Else : Throw New NotSupportedException("This stand-in writes .xlsx and .pdf workbooks only: " & fileName)
            End Select
        End Sub

        Public Sub Save(fileName As String, format As SaveFormat)
            Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                Save(fs, format)
            End Using
        End Sub

        Public Sub Save(fileName As String, options As PdfSaveOptions)
            Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                WritePdf(fs, options.OnePagePerSheet)
            End Using
        End Sub

        Public Sub Save(stream As Stream, format As SaveFormat)
            If format = SaveFormat.Pdf Then
                WritePdf(stream, False)
            Else
                Dim bytes = WorkbookPackage.Write(Me)
                stream.Write(bytes, 0, bytes.Length)
            End If
        End Sub

        Private Sub WritePdf(stream As Stream, onePagePerSheet As Boolean)
            Dim pages = Worksheets.SelectMany(Function(s) s.Layout(onePagePerSheet)).ToList()
            If pages.Count = 0 Then pages.Add(New PlainPage())
            PlainRender.WritePdf(pages, stream)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>Open XML SDK work for workbooks: cell values in, cell values and simple styles out.</summary>
    Friend Module WorkbookPackage
        Friend Sub Read(workbook As Workbook, bytes As Byte())
            If bytes.Length >= 4 AndAlso bytes(0) = &HD0 AndAlso bytes(1) = &HCF AndAlso bytes(2) = &H11 AndAlso bytes(3) = &HE0 Then
                If Encoding.Unicode.GetString(bytes).Contains("EncryptedPackage") Then
                    Throw New CellsException("Invalid password: the workbook is encrypted and no password was given.")
                End If
                Throw New CellsException("Binary .xls workbooks are not read by this stand-in.")
            End If
            Using ms As New MemoryStream(bytes, False)
                Using doc = OxPkg.SpreadsheetDocument.Open(ms, False)
                    Dim wbPart = doc.WorkbookPart
                    Dim sharedStrings = wbPart.SharedStringTablePart?.SharedStringTable?.Elements(Of OxS.SharedStringItem)().Select(Function(i) i.InnerText).ToList()
                    For Each sheet In wbPart.Workbook.Sheets.Elements(Of OxS.Sheet)()
                        Dim ws As New Worksheet(sheet.Name?.Value)
                        workbook.Worksheets.Add(ws)
                        Dim part = TryCast(wbPart.GetPartById(sheet.Id.Value), OxPkg.WorksheetPart)
                        If part Is Nothing Then Continue For
                        For Each c In part.Worksheet.Descendants(Of OxS.Cell)()
                            If c.CellReference Is Nothing Then Continue For
                            Dim pos = ParseReference(c.CellReference.Value)
                            Dim value As Object = Nothing
                            If c.DataType IsNot Nothing AndAlso c.DataType.Value = OxS.CellValues.SharedString AndAlso sharedStrings IsNot Nothing Then
                                value = sharedStrings(Integer.Parse(c.CellValue.Text))
                            ElseIf c.DataType IsNot Nothing AndAlso c.DataType.Value = OxS.CellValues.InlineString Then
                                value = c.InlineString?.InnerText
                            ElseIf c.DataType IsNot Nothing AndAlso c.DataType.Value = OxS.CellValues.Boolean Then
                                value = (c.CellValue?.Text = "1")
                            ElseIf c.CellValue IsNot Nothing Then
                                Dim d As Double
                                If Double.TryParse(c.CellValue.Text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) AndAlso (c.DataType Is Nothing OrElse c.DataType.Value = OxS.CellValues.Number) Then
                                    value = d
                                Else
                                    value = c.CellValue.Text
                                End If
                            End If
                            ws.Cells(pos(0), pos(1)).PutValue(value)
                        Next
                        For Each col In part.Worksheet.Descendants(Of OxS.Column)()
                            If col.Width Is Nothing Then Continue For
                            For i = CInt(col.Min.Value) To CInt(col.Max.Value)
                                ws.Cells.SetColumnWidth(i - 1, col.Width.Value)
                            Next
                        Next
                    Next
                    Dim protection = wbPart.Workbook.WorkbookProtection
                    workbook.Settings.IsProtected = protection IsNot Nothing AndAlso ((protection.LockStructure IsNot Nothing AndAlso protection.LockStructure.Value) OrElse (protection.LockWindows IsNot Nothing AndAlso protection.LockWindows.Value))
                    Dim view = wbPart.Workbook.BookViews?.Elements(Of OxS.WorkbookView)().FirstOrDefault()
                    If view IsNot Nothing AndAlso view.ActiveTab IsNot Nothing Then workbook.Worksheets.ActiveSheetIndex = CInt(view.ActiveTab.Value)
                End Using
            End Using
        End Sub

        ''' <summary>"B3" gives row 2, column 1 (zero-based).</summary>
        Friend Function ParseReference(reference As String) As Integer()
            Dim column = 0, i = 0
            While i < reference.Length AndAlso Char.IsLetter(reference(i))
                column = column * 26 + (AscW(Char.ToUpperInvariant(reference(i))) - AscW("A"c) + 1)
                i += 1
            End While
            Dim row = If(i < reference.Length, Integer.Parse(reference.Substring(i)), 1)
            Return New Integer() {row - 1, column - 1}
        End Function

        Friend Function ColumnName(column As Integer) As String
            Dim name = String.Empty
            column += 1
            While column > 0
                Dim m = (column - 1) Mod 26
                name = ChrW(AscW("A"c) + m) & name
                column = (column - 1) \ 26
            End While
            Return name
        End Function

        Friend Function Write(workbook As Workbook) As Byte()
            Dim formats As New List(Of String) From {"0|False|False|False"}
            Using ms As New MemoryStream()
                Using doc = OxPkg.SpreadsheetDocument.Create(ms, Ox.SpreadsheetDocumentType.Workbook)
                    Dim wbPart = doc.AddWorkbookPart()
                    wbPart.Workbook = New OxS.Workbook()
                    Dim sheets = wbPart.Workbook.AppendChild(New OxS.Sheets())
                    Dim sheetId As UInteger = 1
                    For Each ws In workbook.Worksheets
                        Dim part = wbPart.AddNewPart(Of OxPkg.WorksheetPart)()
                        Dim data As New OxS.SheetData()
                        Dim worksheet As New OxS.Worksheet()
                        If ws.Cells.ColumnWidths.Count > 0 Then
                            Dim cols As New OxS.Columns()
                            For Each kv In ws.Cells.ColumnWidths.OrderBy(Function(k) k.Key)
                                cols.Append(New OxS.Column() With {.Min = CUInt(kv.Key + 1), .Max = CUInt(kv.Key + 1), .Width = kv.Value, .CustomWidth = True})
                            Next
                            worksheet.Append(cols)
                        End If
                        worksheet.Append(data)
                        part.Worksheet = worksheet
                        For Each rowGroup In ws.Cells.Items.Values.Where(Function(c) c.Value IsNot Nothing).GroupBy(Function(c) c.Row).OrderBy(Function(g) g.Key)
                            Dim row As New OxS.Row() With {.RowIndex = CUInt(rowGroup.Key + 1)}
                            If ws.Cells.RowHeights.ContainsKey(rowGroup.Key) Then
                                row.Height = ws.Cells.RowHeights(rowGroup.Key)
                                row.CustomHeight = True
                            End If
                            For Each c In rowGroup.OrderBy(Function(x) x.Column)
                                Dim cell As New OxS.Cell() With {.CellReference = ColumnName(c.Column) & (c.Row + 1).ToString()}
                                Dim style = If(c.Style, New Style())
                                Dim number = style.Number
                                If TypeOf c.Value Is Double OrElse TypeOf c.Value Is Integer OrElse TypeOf c.Value Is Long OrElse TypeOf c.Value Is Decimal OrElse TypeOf c.Value Is Single Then
                                    cell.CellValue = New OxS.CellValue(Convert.ToDouble(c.Value).ToString("R", Globalization.CultureInfo.InvariantCulture))
                                ElseIf TypeOf c.Value Is Boolean Then
                                    cell.DataType = OxS.CellValues.Boolean
                                    cell.CellValue = New OxS.CellValue(If(CBool(c.Value), "1", "0"))
                                ElseIf TypeOf c.Value Is DateTime Then
                                    cell.CellValue = New OxS.CellValue(DirectCast(c.Value, DateTime).ToOADate().ToString("R", Globalization.CultureInfo.InvariantCulture))
                                    If number = 0 Then number = 22
                                Else
                                    cell.DataType = OxS.CellValues.InlineString
                                    cell.InlineString = New OxS.InlineString(New OxS.Text(Convert.ToString(c.Value)) With {.Space = Ox.SpaceProcessingModeValues.Preserve})
                                End If
                                Dim key = String.Join("|", number, style.Font.IsBold, style.Font.IsItalic, style.IsTextWrapped)
                                Dim index = formats.IndexOf(key)
                                If index < 0 Then formats.Add(key) : index = formats.Count - 1
                                If index > 0 Then cell.StyleIndex = CUInt(index)
                                row.Append(cell)
                            Next
                            data.Append(row)
                        Next
                        sheets.Append(New OxS.Sheet() With {.Id = wbPart.GetIdOfPart(part), .SheetId = sheetId, .Name = If(ws.Name, "Sheet" & sheetId.ToString())})
                        sheetId += 1UI
                    Next
                    Dim stylesPart = wbPart.AddNewPart(Of OxPkg.WorkbookStylesPart)()
                    stylesPart.Stylesheet = BuildStyles(formats)
                    stylesPart.Stylesheet.Save()
                    wbPart.Workbook.Save()
                End Using
                Return ms.ToArray()
            End Using
        End Function

        ''' <summary>Four fonts (regular, bold, italic, both) and one cell format per number/font/wrap mix used.</summary>
        Private Function BuildStyles(formats As List(Of String)) As OxS.Stylesheet
            Dim fonts As New OxS.Fonts()
            For Each bi In {(False, False), (True, False), (False, True), (True, True)}
                Dim f As New OxS.Font()
                If bi.Item1 Then f.Append(New OxS.Bold())
                If bi.Item2 Then f.Append(New OxS.Italic())
                f.Append(New OxS.FontSize() With {.Val = 11})
                f.Append(New OxS.FontName() With {.Val = "Calibri"})
                fonts.Append(f)
            Next
            fonts.Count = 4UI
            Dim fills As New OxS.Fills(New OxS.Fill(New OxS.PatternFill() With {.PatternType = OxS.PatternValues.None}),
                                      New OxS.Fill(New OxS.PatternFill() With {.PatternType = OxS.PatternValues.Gray125})) With {.Count = 2UI}
            Dim borders As New OxS.Borders(New OxS.Border()) With {.Count = 1UI}
            Dim xfs As New OxS.CellFormats()
            For Each key In formats
                Dim parts = key.Split("|"c)
                Dim fontId = If(Boolean.Parse(parts(1)), 1, 0) + If(Boolean.Parse(parts(2)), 2, 0)
                Dim xf As New OxS.CellFormat() With {.NumberFormatId = UInteger.Parse(parts(0)), .FontId = CUInt(fontId), .FillId = 0UI, .BorderId = 0UI}
                If xf.NumberFormatId.Value <> 0UI Then xf.ApplyNumberFormat = True
                If fontId <> 0 Then xf.ApplyFont = True
                If Boolean.Parse(parts(3)) Then
                    xf.Append(New OxS.Alignment() With {.WrapText = True})
                    xf.ApplyAlignment = True
                End If
                xfs.Append(xf)
            Next
            xfs.Count = CUInt(formats.Count)
            Return New OxS.Stylesheet(fonts, fills, borders, xfs)
        End Function
    End Module

End Namespace

Namespace Aspose.Cells.StandIn

    Public Class Font
        Public Property IsBold As Boolean
        Public Property IsItalic As Boolean
    End Class

    Public Class WorkbookSettings
        Public Property IsProtected As Boolean
    End Class

    Public Class PageSetup
        Public Property PrintArea As String = String.Empty
        Public Property LeftMargin As Double = 1.8
        Public Property RightMargin As Double = 1.8
        Public Property TopMargin As Double = 1.9
        Public Property BottomMargin As Double = 1.9

        ''' <summary>"A1:D20" gives {0, 0, 19, 3}; an empty or unreadable area gives Nothing.</summary>
        Friend Shared Function ParseArea(area As String) As Integer()
            If String.IsNullOrWhiteSpace(area) Then Return Nothing
            Dim parts = area.Split(","c)(0).Replace("$", "").Split(":"c)
            If parts.Length <> 2 Then Return Nothing
            Try
                Dim a = WorkbookPackage.ParseReference(parts(0).Substring(parts(0).LastIndexOf("!"c) + 1))
                Dim b = WorkbookPackage.ParseReference(parts(1))
                Return New Integer() {a(0), a(1), b(0), b(1)}
            Catch
                Return Nothing
            End Try
        End Function
    End Class

    Public Class WorksheetCollection
        Inherits List(Of Worksheet)
        Public Property ActiveSheetIndex As Integer
    End Class

    Public Class RowCollection
        Private ReadOnly _Cells As Cells
        Friend Sub New(cells As Cells)
            _Cells = cells
        End Sub
        Default Public ReadOnly Property Item(row As Integer) As Row
            Get
                Return New Row(_Cells, row)
            End Get
        End Property
    End Class

    Public Class Row
        Private ReadOnly _Cells As Cells
        Private ReadOnly _Index As Integer
        Friend Sub New(cells As Cells, index As Integer)
            _Cells = cells
            _Index = index
        End Sub

        ''' <summary>Gives the row's cells, present and later made, the flagged parts of the style.</summary>
        Public Sub ApplyStyle(style As Style, flag As StyleFlag)
            Dim applied As Style = Nothing
            If Not _Cells.RowStyles.TryGetValue(_Index, applied) Then applied = New Style()
            If flag.FontBold Then applied.Font.IsBold = style.Font.IsBold
            If flag.FontItalic Then applied.Font.IsItalic = style.Font.IsItalic
            _Cells.RowStyles(_Index) = applied
            For Each cell In _Cells.Items.Values.Where(Function(c) c.Row = _Index)
                Dim s = cell.GetStyle()
                If flag.FontBold Then s.Font.IsBold = style.Font.IsBold
                If flag.FontItalic Then s.Font.IsItalic = style.Font.IsItalic
                cell.SetStyle(s)
            Next
        End Sub
    End Class

End Namespace

Namespace Aspose.Cells.Drawing

    Public Enum ImageType
        Jpeg = 1
        Tiff = 3
    End Enum

End Namespace

Namespace Aspose.Cells.Rendering

    Public Enum TiffCompression
        CompressionNone = 0
        CompressionLZW = 1
    End Enum

    Public Enum PdfOptimizationType
        Standard = 0
    End Enum

    Public Class ImageOrPrintOptions
        Public Property ImageType As Drawing.ImageType = Drawing.ImageType.Jpeg
        Public Property PrintingPage As PrintingPageType = PrintingPageType.Default
        Public Property TiffCompression As TiffCompression = TiffCompression.CompressionLZW
        Public Property OnePagePerSheet As Boolean
        Public Property HorizontalResolution As Integer = 96
        Public Property VerticalResolution As Integer = 96

        Friend ReadOnly Property Format As SdI.ImageFormat
            Get
                Return If(ImageType = Drawing.ImageType.Tiff, SdI.ImageFormat.Tiff, SdI.ImageFormat.Jpeg)
            End Get
        End Property
    End Class

    ''' <summary>Renders one worksheet's pages: the plain text layout of its used cells.</summary>
    Public Class SheetRender
        Private ReadOnly _Options As ImageOrPrintOptions
        Private ReadOnly _Pages As List(Of PlainPage)

        Public Sub New(worksheet As Worksheet, options As ImageOrPrintOptions)
            _Options = options
            _Pages = worksheet.Layout(options.OnePagePerSheet)
        End Sub

        Public ReadOnly Property PageCount As Integer
            Get
                Return _Pages.Count
            End Get
        End Property

        Public Sub ToImage(pageIndex As Integer, stream As Stream)
            PlainRender.SavePagesAsImages(_Pages, stream, _Options.Format, _Options.HorizontalResolution, {pageIndex})
        End Sub

        Public Sub ToTiff(fileName As String)
            Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                PlainRender.SavePagesAsImages(_Pages, fs, SdI.ImageFormat.Tiff, _Options.HorizontalResolution)
            End Using
        End Sub
    End Class

    ''' <summary>Renders every worksheet's pages, in sheet order, into one image file.</summary>
    Public Class WorkbookRender
        Private ReadOnly _Options As ImageOrPrintOptions
        Private ReadOnly _Pages As List(Of PlainPage)

        Public Sub New(workbook As Workbook, options As ImageOrPrintOptions)
            _Options = options
            _Pages = workbook.Worksheets.SelectMany(Function(s) s.Layout(options.OnePagePerSheet)).ToList()
        End Sub

        Public Sub ToImage(fileName As String)
            Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                If _Pages.Count = 0 Then
                    PlainRender.SavePagesAsImages(New List(Of PlainPage) From {New PlainPage()}, fs, _Options.Format, _Options.HorizontalResolution)
                Else
                    PlainRender.SavePagesAsImages(_Pages, fs, _Options.Format, _Options.HorizontalResolution)
                End If
            End Using
        End Sub
    End Class

End Namespace
