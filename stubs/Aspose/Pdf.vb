' Stand-in for Aspose.Pdf (the PDF library): Document, pages with images, text, tables, headers and
' footers, page-number stamps, text extraction and the Facades (file info, decryption, page images,
' stamp removal) the GartaNia parts call. PDF reading and writing is handed on to PDFsharp; text
' extraction and page-to-image rendering read the page through PdfPig (text and embedded images only,
' no vector graphics). The paragraph layout is a plain top-to-bottom flow, not layout-exact.

Namespace Aspose.Pdf

    Public Class License
        Public Sub SetLicense(licenseName As String)
            LicenseCheck.Refuse("Aspose.Pdf", licenseName)
        End Sub
    End Class

    Public Enum HorizontalAlignment
        None = 0
        Left = 1
        Center = 2
        Right = 3
    End Enum

    Public Enum VerticalAlignment
        None = 0
        Top = 1
        Center = 2
        Bottom = 3
    End Enum

    <Flags>
    Public Enum BorderSide
        None = 0
        Left = 1
        Top = 2
        Right = 4
        Bottom = 8
        All = 15
    End Enum

    Public Enum ImageFileType
        Unknown = 0
    End Enum

    Public Enum PdfFormat
        PDF_UA_1 = 20
    End Enum

    Public Enum ConvertErrorAction
        None = 1
    End Enum

    Public Class Color
        Friend ReadOnly Value As Sd.Color
        Private Sub New(value As Sd.Color)
            Me.Value = value
        End Sub
        Public Shared Function FromArgb(r As Integer, g As Integer, b As Integer) As Color
            Return New Color(Sd.Color.FromArgb(r, g, b))
        End Function
        Public Shared ReadOnly Property Black As Color = New Color(Sd.Color.Black)
        Public Shared ReadOnly Property White As Color = New Color(Sd.Color.White)
        Public Shared ReadOnly Property Gray As Color = New Color(Sd.Color.Gray)
        Public Shared ReadOnly Property LightGray As Color = New Color(Sd.Color.LightGray)
        Public Shared ReadOnly Property Navy As Color = New Color(Sd.Color.Navy)
        Friend Function Brush() As PxD.XSolidBrush
            Return New PxD.XSolidBrush(PxD.XColor.FromArgb(Value.A, Value.R, Value.G, Value.B))
        End Function
        Friend Function Pen(width As Double) As PxD.XPen
            Return New PxD.XPen(PxD.XColor.FromArgb(Value.A, Value.R, Value.G, Value.B), width)
        End Function
    End Class

    Public Class Point
        Public Property X As Double
        Public Property Y As Double
        Public Sub New(x As Double, y As Double)
            Me.X = x
            Me.Y = y
        End Sub
    End Class

    Public Class Rectangle
        Public ReadOnly Property LLX As Double
        Public ReadOnly Property LLY As Double
        Public ReadOnly Property URX As Double
        Public ReadOnly Property URY As Double
        Public Sub New(llx As Double, lly As Double, urx As Double, ury As Double, normalizeCoordinates As Boolean)
            If normalizeCoordinates Then
                Me.LLX = Math.Min(llx, urx) : Me.URX = Math.Max(llx, urx)
                Me.LLY = Math.Min(lly, ury) : Me.URY = Math.Max(lly, ury)
            Else
                Me.LLX = llx : Me.LLY = lly : Me.URX = urx : Me.URY = ury
            End If
        End Sub
    End Class

    Public Class Matrix
        Friend ReadOnly Values As Double()
        Public Sub New(matrix As Double())
            If matrix Is Nothing OrElse matrix.Length <> 6 Then Throw New ArgumentException("A matrix has six values.", NameOf(matrix))
            Values = CType(matrix.Clone(), Double())
        End Sub
        Friend Function Multiply(other As Double()) As Double()
            Dim a = Values, b = other
            Return New Double() {a(0) * b(0) + a(1) * b(2), a(0) * b(1) + a(1) * b(3),
                                 a(2) * b(0) + a(3) * b(2), a(2) * b(1) + a(3) * b(3),
                                 a(4) * b(0) + a(5) * b(2) + b(4), a(4) * b(1) + a(5) * b(3) + b(5)}
        End Function
    End Class

    Public Class MarginInfo
        Public Property Top As Double
        Public Property Left As Double
        Public Property Right As Double
        Public Property Bottom As Double
    End Class

    Public Class BorderInfo
        Friend ReadOnly Sides As BorderSide
        Friend ReadOnly Width As Double
        Friend ReadOnly Color As Color
        Public Sub New(borderSide As BorderSide, color As Color)
            Me.New(borderSide, 1.0F, color)
        End Sub
        Public Sub New(borderSide As BorderSide, width As Single, color As Color)
            Me.Sides = borderSide
            Me.Width = width
            Me.Color = color
        End Sub
    End Class

    Public Class XImage
        Public ReadOnly Property Name As String
        Friend ReadOnly Data As Byte()
        Friend Sub New(name As String, data As Byte())
            Me.Name = name
            Me.Data = data
        End Sub
    End Class

    Public Class XForm
        Public ReadOnly Property Resources As StandIn.Resources
        Friend Sub New(resources As StandIn.Resources)
            Me.Resources = resources
        End Sub
    End Class

    Public Class HeaderFooter
        Public Property Margin As New MarginInfo()
        Public ReadOnly Property Paragraphs As New StandIn.Paragraphs()
    End Class

    Public Class Image
        Inherits StandIn.LayoutItem
        Public Property ImageStream As Stream
        Public Property FileType As ImageFileType
        Public Property FixHeight As Double
        Public Property FixWidth As Double
    End Class

    Public Class Table
        Inherits StandIn.LayoutItem
        Public Property DefaultCellPadding As New MarginInfo()
        Public Property ColumnWidths As String = String.Empty
        Public ReadOnly Property Rows As New StandIn.RowCollection()
        Public Property Alignment As HorizontalAlignment = HorizontalAlignment.Left
        Public Property Border As BorderInfo
        Public Property DefaultCellBorder As BorderInfo
        ''' <summary>How many first rows repeat at the top of each further page the table runs onto.</summary>
        Public Property RepeatingRowsCount As Integer

        ''' <summary>The height the table takes when laid out at its column widths.</summary>
        Public Function GetHeight(page As Page) As Double
            Dim widths = Layout.ColumnWidthsOf(Me, If(page Is Nothing, 10000.0, page.ContentWidth))
            Return Rows.Sum(Function(r) Layout.RowHeight(Me, r, widths))
        End Function
    End Class

    Public Class Row
        Public Property BackgroundColor As Color
        Public Property FixedRowHeight As Double
        Public ReadOnly Property Cells As New StandIn.CellCollection()
    End Class

    Public Class Cell
        Public Property Alignment As HorizontalAlignment = HorizontalAlignment.Left
        Public Property VerticalAlignment As VerticalAlignment = VerticalAlignment.Top
        Public Property ColSpan As Integer = 1
        Public Property IsWordWrapped As Boolean = True
        Public Property BackgroundColor As Color
        Public ReadOnly Property DefaultCellTextState As New Text.TextState()
        Public ReadOnly Property Paragraphs As New StandIn.Paragraphs()
    End Class

    ''' <summary>Draws the page number on a page. In Format, "#" stands for the page number.</summary>
    Public Class PageNumberStamp
        Friend StampId As Integer
        Public Property Background As Boolean
        Public Property Format As String = "#"
        Public Property StartingNumber As Integer = 1
        Public ReadOnly Property TextState As New Text.TextState()
        Public Property Opacity As Double = 1
        Public Property OutlineOpacity As Double = 1
        Public Property HorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center
        Public Property VerticalAlignment As VerticalAlignment = VerticalAlignment.Bottom
        Public Property LeftMargin As Double
        Public Property RightMargin As Double
        Public Property TopMargin As Double
        Public Property BottomMargin As Double

        Public Sub setStampId(id As Integer)
            StampId = id
        End Sub
    End Class

    Public Class Page
        Implements IDisposable

        Friend ReadOnly Owner As Document
        Friend ReadOnly PdfPage As Px.PdfPage
        Friend SourceIndex As Integer = -1
        Friend ReadOnly Stamps As New List(Of Tuple(Of PageNumberStamp, Integer))
        Friend HeaderSource As Page

        Public ReadOnly Property PageInfo As StandIn.PageInfo
        Public ReadOnly Property Resources As StandIn.Resources
        Public ReadOnly Property Contents As New StandIn.OperatorCollection()
        Public ReadOnly Property Paragraphs As New StandIn.Paragraphs()
        Public Property Header As HeaderFooter
        Public Property Footer As HeaderFooter

        Friend Sub New(owner As Document, pdfPage As Px.PdfPage)
            Me.Owner = owner
            Me.PdfPage = pdfPage
            PageInfo = New StandIn.PageInfo(pdfPage)
            Resources = StandIn.Resources.FromDictionary(pdfPage.Elements.GetDictionary("/Resources"))
        End Sub

        Friend ReadOnly Property ContentWidth As Double
            Get
                Return PageInfo.Width - PageInfo.Margin.Left - PageInfo.Margin.Right
            End Get
        End Property

        Public Sub SetPageSize(width As Double, height As Double)
            PdfPage.Width = PxD.XUnit.FromPoint(width)
            PdfPage.Height = PxD.XUnit.FromPoint(height)
        End Sub

        Public Sub AddStamp(stamp As PageNumberStamp)
            Stamps.Add(Tuple.Create(stamp, stamp.StampId))
        End Sub

        ''' <summary>Reads the page's text, in content order, through PdfPig.</summary>
        Public Sub Accept(absorber As Text.TextAbsorber)
            absorber.Append(Owner.PageText(SourceIndex))
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class Document
        Implements IDisposable

        Friend Pdf As Px.PdfDocument
        Friend SourceBytes As Byte()
        Public ReadOnly Property Pages As StandIn.PageCollection
        Public ReadOnly Property PageInfo As New StandIn.DocumentPageInfo()
        Public ReadOnly Property Info As StandIn.DocumentInfo

        Public Sub New()
            Pdf = New Px.PdfDocument()
            Pages = New StandIn.PageCollection(Me)
            Info = New StandIn.DocumentInfo(Pdf)
        End Sub

        Public Sub New(fileName As String)
            Me.New(File.ReadAllBytes(fileName), True)
        End Sub

        Public Sub New(stream As Stream)
            Me.New(PlainRender.ReadAll(stream), True)
        End Sub

        Private Sub New(bytes As Byte(), loaded As Boolean)
            SourceBytes = bytes
            Try
                Pdf = PdfSharp.Pdf.IO.PdfReader.Open(New MemoryStream(bytes), PdfSharp.Pdf.IO.PdfDocumentOpenMode.Modify)
            Catch ex As PdfSharp.Pdf.IO.PdfReaderException
                Pdf = PdfSharp.Pdf.IO.PdfReader.Open(New MemoryStream(bytes), PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
            End Try
            Pages = New StandIn.PageCollection(Me)
            For i = 0 To Pdf.PageCount - 1
                Pages.Attach(New Page(Me, Pdf.Pages(i)) With {.SourceIndex = i})
            Next
            Info = New StandIn.DocumentInfo(Pdf)
        End Sub

        Public Property DisplayDocTitle As Boolean
            Get
                Return Pdf.ViewerPreferences.DisplayDocTitle
            End Get
            Set(value As Boolean)
                Pdf.ViewerPreferences.DisplayDocTitle = value
            End Set
        End Property

        Public Sub SetTitle(title As String)
            Pdf.Info.Title = title
        End Sub

        ''' <summary>No PDF/UA conversion is done here: the log says so, the document stays as it is.</summary>
        Public Function Convert(outputLog As Stream, format As PdfFormat, action As ConvertErrorAction) As Boolean
            Dim note = Encoding.UTF8.GetBytes(String.Format("{0}: conversion is not performed by this stand-in; the document is unchanged.{1}", format, Environment.NewLine))
            outputLog.Write(note, 0, note.Length)
            Return False
        End Function

        Public Sub Save(fileName As String)
            Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                Save(fs)
            End Using
        End Sub

        Public Sub Save(stream As Stream)
            Layout.Render(Me)
            If Pdf.PageCount = 0 Then Pdf.AddPage()
            Pdf.Save(stream, False)
        End Sub

        Friend Function PageText(sourceIndex As Integer) As String
            If SourceBytes Is Nothing OrElse sourceIndex < 0 Then Return String.Empty
            Using doc = UglyToad.PdfPig.PdfDocument.Open(SourceBytes, New UglyToad.PdfPig.ParsingOptions())
                If sourceIndex >= doc.NumberOfPages Then Return String.Empty
                Return UglyToad.PdfPig.DocumentLayoutAnalysis.TextExtractor.ContentOrderTextExtractor.GetText(doc.GetPage(sourceIndex + 1), False)
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Pdf?.Dispose()
        End Sub
    End Class

    ''' <summary>The plain flow layout: paragraphs top to bottom, tables row by row, images by operators.</summary>
    Friend Module Layout
        Friend Const LineFactor As Double = 1.25
        <ThreadStatic> Private _Measure As PxD.XGraphics

        ''' <summary>A measuring context per thread, since reports may be made on several threads at once.</summary>
        Friend Function Measure() As PxD.XGraphics
            PlainRender.EnsureFonts()
            If _Measure Is Nothing Then _Measure = PxD.XGraphics.CreateMeasureContext(New PxD.XSize(2000, 2000), PxD.XGraphicsUnit.Point, PxD.XPageDirection.Downwards)
            Return _Measure
        End Function

        Friend Function FontOf(state As Text.TextState) As PxD.XFont
            PlainRender.EnsureFonts()
            Dim style = PxD.XFontStyleEx.Regular
            If (state.FontStyle And Text.FontStyles.Bold) <> 0 Then style = style Or PxD.XFontStyleEx.Bold
            If (state.FontStyle And Text.FontStyles.Italic) <> 0 Then style = style Or PxD.XFontStyleEx.Italic
            Return New PxD.XFont(If(state.Font?.Name, "Arial"), If(state.FontSize > 0, state.FontSize, 10), style, New PxD.XPdfFontOptions(Px.PdfFontEncoding.Unicode))
        End Function

        Friend Function WrapText(text As String, font As PxD.XFont, width As Double) As List(Of String)
            Dim lines As New List(Of String)
            Dim gfx = Measure()
            For Each raw In If(text, String.Empty).Replace(vbCrLf, vbLf).Split(ChrW(10))
                Dim line As String = String.Empty
                For Each word In raw.Split(" "c)
                    Dim candidate = If(line.Length = 0, word, line & " " & word)
                    If line.Length > 0 AndAlso gfx.MeasureString(candidate, font).Width > width Then
                        lines.Add(line)
                        line = word
                    Else
                        line = candidate
                    End If
                Next
                lines.Add(line)
            Next
            Return lines
        End Function

        Friend Function ItemHeight(item As StandIn.LayoutItem, width As Double) As Double
            If TypeOf item Is Text.TextFragment Then
                Dim t = DirectCast(item, Text.TextFragment)
                Dim font = FontOf(t.TextState)
                Dim m = If(t.Margin, New MarginInfo())
                Return m.Top + m.Bottom + WrapText(t.Text, font, Math.Max(10, width - m.Left - m.Right)).Count * font.Size * LineFactor
            ElseIf TypeOf item Is Image Then
                Return DirectCast(item, Image).FixHeight
            ElseIf TypeOf item Is Table Then
                Dim table = DirectCast(item, Table)
                Dim widths = ColumnWidthsOf(table, width)
                Return table.Rows.Sum(Function(r) RowHeight(table, r, widths))
            End If
            Return 0
        End Function

        Friend Function ColumnWidthsOf(table As Table, available As Double) As List(Of Double)
            Dim widths = If(table.ColumnWidths, String.Empty).Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) Double.Parse(s, Globalization.CultureInfo.InvariantCulture)).ToList()
            Dim columns = table.Rows.Select(Function(r) r.Cells.Sum(Function(c) Math.Max(1, c.ColSpan))).DefaultIfEmpty(1).Max()
            If widths.Count = 0 Then widths.Add(available / columns)
            While widths.Count < columns
                widths.Add(widths(widths.Count - 1))
            End While
            Dim sum = widths.Sum()
            If sum > available Then widths = widths.Select(Function(w) w * available / sum).ToList()
            Return widths
        End Function

        Private Function CellWidths(row As Row, widths As List(Of Double)) As List(Of Double)
            Dim result As New List(Of Double)
            Dim column = 0
            For Each cell In row.Cells
                Dim span = Math.Max(1, cell.ColSpan)
                result.Add(widths.Skip(column).Take(span).Sum())
                column += span
            Next
            Return result
        End Function

        Friend Function RowHeight(table As Table, row As Row, widths As List(Of Double)) As Double
            If row.FixedRowHeight > 0 Then Return row.FixedRowHeight
            Dim pad = If(table.DefaultCellPadding, New MarginInfo())
            Dim cw = CellWidths(row, widths)
            Dim h As Double = 0
            For i = 0 To row.Cells.Count - 1
                Dim inner = Math.Max(10, cw(i) - pad.Left - pad.Right)
                h = Math.Max(h, pad.Top + pad.Bottom + row.Cells(i).Paragraphs.Sum(Function(p) ItemHeight(p, inner)))
            Next
            Return Math.Max(h, 1)
        End Function

        ''' <summary>Draws every page's operators, paragraphs, header, footer and stamps into the PDFsharp pages.</summary>
        Friend Sub Render(document As Document)
            Measure()
            Dim all = document.Pages.ToList()
            Dim pageIndex = 0
            While pageIndex < all.Count
                Dim page = all(pageIndex)
                DrawOperators(page)
                If page.Paragraphs.Count > 0 Then
                    Dim overflow = FlowParagraphs(document, page)
                    all.InsertRange(pageIndex + 1, overflow)
                End If
                pageIndex += 1
            End While
            Dim total = document.Pages.Count
            For Each page In document.Pages.ToList()
                Dim number = document.Pages.IndexOf(page) + 1
                Dim header = If(page.Header, page.HeaderSource?.Header)
                Dim footer = If(page.Footer, page.HeaderSource?.Footer)
                If header IsNot Nothing OrElse footer IsNot Nothing OrElse page.Stamps.Count > 0 Then
                    Using gfx = PxD.XGraphics.FromPdfPage(page.PdfPage, PxD.XGraphicsPdfPageOptions.Append)
                        If header IsNot Nothing Then DrawBand(gfx, page, header, header.Margin.Top, number, total)
                        If footer IsNot Nothing Then DrawBand(gfx, page, footer, page.PageInfo.Height - page.PageInfo.Margin.Bottom + footer.Margin.Top + 5, number, total)
                    End Using
                    For Each stamp In page.Stamps
                        DrawStamp(page, stamp.Item1, stamp.Item2, number)
                    Next
                End If
                page.Header = Nothing : page.Footer = Nothing : page.HeaderSource = Nothing
                page.Stamps.Clear()
            Next
        End Sub

        Private Sub DrawBand(gfx As PxD.XGraphics, page As Page, band As HeaderFooter, top As Double, number As Integer, total As Integer)
            Dim left = band.Margin.Left
            Dim width = page.PageInfo.Width - band.Margin.Left - band.Margin.Right
            Dim y = top
            For Each item In band.Paragraphs
                Dim t = TryCast(item, Text.TextFragment)
                If t IsNot Nothing Then
                    Dim copy As New Text.TextFragment(t.Text.Replace("$p", number.ToString()).Replace("$P", total.ToString()))
                    copy.Margin = t.Margin
                    copy.TextStateValue = t.TextState
                    y = DrawItem(gfx, copy, left, y, width)
                Else
                    y = DrawItem(gfx, item, left, y, width)
                End If
            Next
        End Sub

        ''' <summary>Each stamp goes into a content stream of its own, tagged with its id so it can be removed again.</summary>
        Private Sub DrawStamp(page As Page, stamp As PageNumberStamp, id As Integer, number As Integer)
            Using gfx = PxD.XGraphics.FromPdfPage(page.PdfPage, PxD.XGraphicsPdfPageOptions.Append)
                Dim font = FontOf(stamp.TextState)
                Dim text = stamp.Format.Replace("#", (number + stamp.StartingNumber - 1).ToString())
                Dim size = gfx.MeasureString(text, font)
                Dim x As Double
                Select Case stamp.HorizontalAlignment
                    Case HorizontalAlignment.Left : x = stamp.LeftMargin
                    Case HorizontalAlignment.Right : x = page.PageInfo.Width - stamp.RightMargin - size.Width
                    Case Else : x = (page.PageInfo.Width - size.Width) / 2
                End Select
                Dim y = If(stamp.VerticalAlignment = VerticalAlignment.Top, stamp.TopMargin, page.PageInfo.Height - stamp.BottomMargin - size.Height)
                Dim ink = If(stamp.TextState.ForegroundColor, Color.Black)
                Dim alpha = CInt(Math.Max(0, Math.Min(1, stamp.Opacity)) * 255)
                Dim brush As New PxD.XSolidBrush(PxD.XColor.FromArgb(alpha, ink.Value.R, ink.Value.G, ink.Value.B))
                gfx.DrawString(text, font, brush, New PxD.XRect(x, y, size.Width, size.Height), PxD.XStringFormats.TopLeft)
            End Using
            StandIn.StampTags.TagLastContent(page.PdfPage, id)
        End Sub

        ''' <summary>GSave/GRestore/ConcatenateMatrix/Do as recorded; images drawn into their rectangle.</summary>
        Private Sub DrawOperators(page As Page)
            If page.Contents.Count = 0 Then Return
            Dim height = page.PageInfo.Height
            Using gfx = PxD.XGraphics.FromPdfPage(page.PdfPage, PxD.XGraphicsPdfPageOptions.Append)
                Dim stack As New Stack(Of Double())
                Dim current = New Double() {1, 0, 0, 1, 0, 0}
                For Each op In page.Contents
                    If TypeOf op Is Operators.GSave Then
                        stack.Push(current)
                    ElseIf TypeOf op Is Operators.GRestore Then
                        If stack.Count > 0 Then current = stack.Pop()
                    ElseIf TypeOf op Is Operators.ConcatenateMatrix Then
                        current = DirectCast(op, Operators.ConcatenateMatrix).Matrix.Multiply(current)
                    ElseIf TypeOf op Is Operators.Do Then
                        Dim image = page.Resources.Images.Find(DirectCast(op, Operators.Do).Name)
                        If image IsNot Nothing Then
                            Using ximg = ToXImage(image.Data)
                                gfx.DrawImage(ximg, current(4), height - current(5) - current(3), current(0), current(3))
                            End Using
                        End If
                    End If
                Next
            End Using
            page.Contents.Clear()
        End Sub

        Friend Function ToXImage(data As Byte()) As PxD.XImage
            Using source As New MemoryStream(data)
                Using bmp As New Sd.Bitmap(source)
                    Dim png As New MemoryStream()
                    bmp.Save(png, SdI.ImageFormat.Png)
                    png.Position = 0
                    Return PxD.XImage.FromStream(png)
                End Using
            End Using
        End Function

        ''' <summary>Lays the page's paragraphs out; what does not fit goes on new pages after it.</summary>
        Private Function FlowParagraphs(document As Document, page As Page) As List(Of Page)
            Dim overflow As New List(Of Page)
            Dim current = page
            Dim gfx = PxD.XGraphics.FromPdfPage(current.PdfPage, PxD.XGraphicsPdfPageOptions.Append)
            Try
                Dim m = page.PageInfo.Margin
                Dim y = m.Top
                For Each item In page.Paragraphs
                    Dim width = current.PageInfo.Width - m.Left - m.Right
                    Dim table = TryCast(item, Table)
                    If table Is Nothing Then
                        Dim h = ItemHeight(item, width)
                        If y + h > current.PageInfo.Height - m.Bottom AndAlso y > m.Top Then
                            gfx.Dispose()
                            current = NextPage(document, current, page, overflow)
                            gfx = PxD.XGraphics.FromPdfPage(current.PdfPage, PxD.XGraphicsPdfPageOptions.Append)
                            y = m.Top
                        End If
                        y = DrawItem(gfx, item, m.Left, y, width)
                    Else
                        Dim widths = ColumnWidthsOf(table, width)
                        Dim left = m.Left
                        If table.Alignment = HorizontalAlignment.Center Then left += (width - widths.Sum()) / 2
                        Dim repeated = table.Rows.Take(Math.Max(0, table.RepeatingRowsCount)).ToList()
                        For Each row In table.Rows
                            Dim h = RowHeight(table, row, widths)
                            If y + h > current.PageInfo.Height - m.Bottom AndAlso y > m.Top Then
                                gfx.Dispose()
                                current = NextPage(document, current, page, overflow)
                                gfx = PxD.XGraphics.FromPdfPage(current.PdfPage, PxD.XGraphicsPdfPageOptions.Append)
                                y = m.Top
                                If Not repeated.Contains(row) Then
                                    For Each headRow In repeated
                                        Dim hh = RowHeight(table, headRow, widths)
                                        DrawRow(gfx, table, headRow, widths, left, y, hh)
                                        y += hh
                                    Next
                                End If
                            End If
                            DrawRow(gfx, table, row, widths, left, y, h)
                            y += h
                        Next
                    End If
                Next
            Finally
                gfx.Dispose()
            End Try
            page.Paragraphs.Clear()
            Return overflow
        End Function

        Private Function NextPage(document As Document, current As Page, first As Page, overflow As List(Of Page)) As Page
            Dim index = document.Pages.IndexOf(current) + 1
            Dim added = document.Pages.InsertAt(index)
            added.SetPageSize(first.PageInfo.Width, first.PageInfo.Height)
            added.PageInfo.Margin = first.PageInfo.Margin
            added.HeaderSource = first
            overflow.Add(added)
            Return added
        End Function

        Private Sub DrawRow(gfx As PxD.XGraphics, table As Table, row As Row, widths As List(Of Double), left As Double, top As Double, height As Double)
            Dim pad = If(table.DefaultCellPadding, New MarginInfo())
            Dim cw = CellWidths(row, widths)
            Dim total = cw.Sum()
            If row.BackgroundColor IsNot Nothing Then gfx.DrawRectangle(row.BackgroundColor.Brush(), left, top, total, height)
            Dim x = left
            For i = 0 To row.Cells.Count - 1
                Dim cell = row.Cells(i)
                If cell.BackgroundColor IsNot Nothing Then gfx.DrawRectangle(cell.BackgroundColor.Brush(), x, top, cw(i), height)
                Dim border = table.DefaultCellBorder
                If border IsNot Nothing AndAlso border.Sides <> BorderSide.None Then DrawBorder(gfx, border, x, top, cw(i), height)
                Dim inner = Math.Max(10, cw(i) - pad.Left - pad.Right)
                Dim contentHeight = cell.Paragraphs.Sum(Function(p) ItemHeight(p, inner))
                Dim y = top + pad.Top
                If cell.VerticalAlignment = VerticalAlignment.Center Then y = top + (height - contentHeight) / 2
                For Each item In cell.Paragraphs
                    y = DrawItem(gfx, item, x + pad.Left, y, inner, cell.Alignment)
                Next
                x += cw(i)
            Next
            If table.Border IsNot Nothing AndAlso table.Border.Sides <> BorderSide.None Then
                Dim sides = table.Border.Sides And (BorderSide.Left Or BorderSide.Right)
                If table.Rows.IndexOf(row) = 0 Then sides = sides Or (table.Border.Sides And BorderSide.Top)
                If table.Rows.IndexOf(row) = table.Rows.Count - 1 Then sides = sides Or (table.Border.Sides And BorderSide.Bottom)
                DrawBorder(gfx, New BorderInfo(sides, CSng(table.Border.Width), table.Border.Color), left, top, total, height)
            End If
        End Sub

        Private Sub DrawBorder(gfx As PxD.XGraphics, border As BorderInfo, x As Double, y As Double, w As Double, h As Double)
            Dim pen = If(border.Color, Color.Black).Pen(Math.Max(0.1, border.Width))
            If (border.Sides And BorderSide.Top) <> 0 Then gfx.DrawLine(pen, x, y, x + w, y)
            If (border.Sides And BorderSide.Bottom) <> 0 Then gfx.DrawLine(pen, x, y + h, x + w, y + h)
            If (border.Sides And BorderSide.Left) <> 0 Then gfx.DrawLine(pen, x, y, x, y + h)
            If (border.Sides And BorderSide.Right) <> 0 Then gfx.DrawLine(pen, x + w, y, x + w, y + h)
        End Sub

        Private Function DrawItem(gfx As PxD.XGraphics, item As StandIn.LayoutItem, left As Double, top As Double, width As Double, Optional cellAlignment As HorizontalAlignment = HorizontalAlignment.None) As Double
            If TypeOf item Is Text.TextFragment Then
                Dim t = DirectCast(item, Text.TextFragment)
                Dim font = FontOf(t.TextState)
                Dim m = If(t.Margin, New MarginInfo())
                Dim inner = Math.Max(10, width - m.Left - m.Right)
                Dim y = top + m.Top
                Dim ink = If(t.TextState.ForegroundColor, Color.Black)
                Dim align = If(t.TextState.HorizontalAlignment <> HorizontalAlignment.None, t.TextState.HorizontalAlignment, cellAlignment)
                For Each line In WrapText(t.Text, font, inner)
                    Dim lineWidth = gfx.MeasureString(line, font).Width
                    Dim x = left + m.Left
                    If align = HorizontalAlignment.Center Then x += (inner - lineWidth) / 2
                    If align = HorizontalAlignment.Right Then x += inner - lineWidth
                    If t.TextState.BackgroundColor IsNot Nothing Then gfx.DrawRectangle(t.TextState.BackgroundColor.Brush(), x, y, lineWidth, font.Size * LineFactor)
                    If line.Length > 0 Then gfx.DrawString(line, font, ink.Brush(), New PxD.XRect(x, y, lineWidth + 1, font.Size * LineFactor), PxD.XStringFormats.TopLeft)
                    y += font.Size * LineFactor
                Next
                Return y + m.Bottom
            ElseIf TypeOf item Is Image Then
                Dim img = DirectCast(item, Image)
                If img.ImageStream IsNot Nothing Then
                    If img.ImageStream.CanSeek Then img.ImageStream.Position = 0
                    Using ximg = ToXImage(PlainRender.ReadAll(img.ImageStream))
                        Dim w = If(img.FixWidth > 0, img.FixWidth, ximg.PointWidth)
                        Dim h = If(img.FixHeight > 0, img.FixHeight, ximg.PointHeight)
                        gfx.DrawImage(ximg, left, top, w, h)
                        Return top + h
                    End Using
                End If
            ElseIf TypeOf item Is Table Then
                Dim table = DirectCast(item, Table)
                Dim widths = ColumnWidthsOf(table, width)
                Dim y = top
                For Each row In table.Rows
                    Dim h = RowHeight(table, row, widths)
                    DrawRow(gfx, table, row, widths, left, y, h)
                    y += h
                Next
                Return y
            End If
            Return top
        End Function
    End Module

End Namespace

Namespace Aspose.Pdf.StandIn

    ''' <summary>Something that can stand in a Paragraphs list: text, a table or an image.</summary>
    Public MustInherit Class LayoutItem
    End Class

    Public Class Paragraphs
        Inherits List(Of LayoutItem)
    End Class

    Public Class PageInfo
        Private ReadOnly _Page As Px.PdfPage
        Public Property Margin As New MarginInfo() With {.Top = 72, .Bottom = 72, .Left = 72, .Right = 72}
        Friend Sub New(page As Px.PdfPage)
            _Page = page
        End Sub
        Public ReadOnly Property Width As Double
            Get
                Return _Page.Width.Point
            End Get
        End Property
        Public ReadOnly Property Height As Double
            Get
                Return _Page.Height.Point
            End Get
        End Property
        Public Property IsLandscape As Boolean
            Get
                Return Width > Height
            End Get
            Set(value As Boolean)
                If value <> (Width > Height) Then
                    Dim w = _Page.Width
                    _Page.Width = _Page.Height
                    _Page.Height = w
                End If
            End Set
        End Property
    End Class

    ''' <summary>Default page settings of a document: pages added later take its orientation.</summary>
    Public Class DocumentPageInfo
        Public Property IsLandscape As Boolean
    End Class

    Public Class DocumentInfo
        Private ReadOnly _Pdf As Px.PdfDocument
        Friend Sub New(pdf As Px.PdfDocument)
            _Pdf = pdf
        End Sub
        Public Property Title As String
            Get
                Return _Pdf.Info.Title
            End Get
            Set(value As String)
                _Pdf.Info.Title = value
            End Set
        End Property
        Public Property Author As String
            Get
                Return _Pdf.Info.Author
            End Get
            Set(value As String)
                _Pdf.Info.Author = value
            End Set
        End Property
        Public Property Subject As String
            Get
                Return _Pdf.Info.Subject
            End Get
            Set(value As String)
                _Pdf.Info.Subject = value
            End Set
        End Property
        Public Property Keywords As String
            Get
                Return _Pdf.Info.Keywords
            End Get
            Set(value As String)
                _Pdf.Info.Keywords = value
            End Set
        End Property
    End Class

    ''' <summary>The pages, numbered from 1 as the callers count them.</summary>
    Public Class PageCollection
        Implements IEnumerable(Of Page)
        Private ReadOnly _Document As Document
        Private ReadOnly _Pages As New List(Of Page)

        Friend Sub New(document As Document)
            _Document = document
        End Sub

        Friend Sub Attach(page As Page)
            _Pages.Add(page)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _Pages.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Page
            Get
                Return _Pages(index - 1)
            End Get
        End Property

        Public Function Add() As Page
            Return InsertAt(_Pages.Count)
        End Function

        ''' <summary>Inserts a new page so that it becomes page number pageNumber.</summary>
        Public Function Insert(pageNumber As Integer) As Page
            Return InsertAt(Math.Max(0, Math.Min(pageNumber - 1, _Pages.Count)))
        End Function

        Friend Function InsertAt(index As Integer) As Page
            Dim pdfPage = _Document.Pdf.InsertPage(index)
            pdfPage.Width = PxD.XUnit.FromPoint(PlainRender.A4Width)
            pdfPage.Height = PxD.XUnit.FromPoint(PlainRender.A4Height)
            Dim page As New Page(_Document, pdfPage)
            If _Document.PageInfo.IsLandscape Then page.PageInfo.IsLandscape = True
            _Pages.Insert(index, page)
            Return page
        End Function

        Friend Function IndexOf(page As Page) As Integer
            Return _Pages.IndexOf(page)
        End Function

        Public Function GetEnumerator() As IEnumerator(Of Page) Implements IEnumerable(Of Page).GetEnumerator
            Return _Pages.ToList().GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public MustInherit Class ContentOperator
    End Class

    Public Class OperatorCollection
        Inherits List(Of ContentOperator)
    End Class

    ''' <summary>Images of a page or form: those already in the file and those added, numbered from 1.</summary>
    Public Class XImageCollection
        Private ReadOnly _Images As New List(Of XImage)
        Private ReadOnly _Existing As Integer

        Friend Sub New(existing As Integer)
            _Existing = existing
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _Existing + _Images.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As XImage
            Get
                Return _Images(index - _Existing - 1)
            End Get
        End Property

        Public Sub Add(stream As Stream)
            If stream.CanSeek Then stream.Position = 0
            _Images.Add(New XImage("Im" & (Count + 1).ToString(), PlainRender.ReadAll(stream)))
        End Sub

        Public Sub Add(stream As Stream, quality As Integer)
            Add(stream)
        End Sub

        Friend Function Find(name As String) As XImage
            Return _Images.FirstOrDefault(Function(i) i.Name = name)
        End Function
    End Class

    Public Class XFormCollection
        Inherits List(Of XForm)
    End Class

    Public Class Resources
        Public ReadOnly Property Images As XImageCollection
        Public ReadOnly Property Forms As New XFormCollection()

        Private Sub New(existingImages As Integer)
            Images = New XImageCollection(existingImages)
        End Sub

        ''' <summary>Counts the image XObjects and follows the form XObjects of a /Resources dictionary.</summary>
        Friend Shared Function FromDictionary(resources As Px.PdfDictionary, Optional depth As Integer = 0) As Resources
            Dim images = 0
            Dim forms As New List(Of XForm)
            Dim xobjects = resources?.Elements.GetDictionary("/XObject")
            If xobjects IsNot Nothing Then
                For Each key In xobjects.Elements.Keys.ToList()
                    Dim x = xobjects.Elements.GetDictionary(key)
                    If x Is Nothing Then Continue For
                    Dim subtype = x.Elements.GetName("/Subtype")
                    If subtype = "/Image" Then
                        images += 1
                    ElseIf subtype = "/Form" AndAlso depth < 16 Then
                        forms.Add(New XForm(FromDictionary(x.Elements.GetDictionary("/Resources"), depth + 1)))
                    End If
                Next
            End If
            Dim result As New Resources(images)
            result.Forms.AddRange(forms)
            Return result
        End Function
    End Class

    Public Class RowCollection
        Inherits List(Of Row)
        Public Overloads Function Add() As Row
            Dim row As New Row()
            MyBase.Add(row)
            Return row
        End Function
    End Class

    Public Class CellCollection
        Inherits List(Of Cell)
        Public Overloads Function Add(text As String) As Cell
            Dim cell As New Cell()
            If Not String.IsNullOrEmpty(text) Then cell.Paragraphs.Add(New Text.TextFragment(text))
            MyBase.Add(cell)
            Return cell
        End Function
    End Class

    Public Class PdfFont
        Friend ReadOnly Name As String
        Friend Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

    ''' <summary>Marks a page content stream with a stamp id, and removes streams so marked.</summary>
    Friend Module StampTags
        Private Const Key As String = "/StandInStampId"

        Friend Sub TagLastContent(page As Px.PdfPage, id As Integer)
            Dim items = page.Contents.Elements
            If items.Count = 0 Then Return
            Dim reference = TryCast(items(items.Count - 1), Px.Advanced.PdfReference)
            Dim dict = TryCast(reference?.Value, Px.PdfDictionary)
            If dict IsNot Nothing Then dict.Elements.SetInteger(Key, id)
        End Sub

        Friend Function RemoveTagged(page As Px.PdfPage, id As Integer) As Integer
            Dim items = page.Contents.Elements
            Dim removed = 0
            For i = items.Count - 1 To 0 Step -1
                Dim reference = TryCast(items(i), Px.Advanced.PdfReference)
                Dim dict = TryCast(reference?.Value, Px.PdfDictionary)
                If dict IsNot Nothing AndAlso dict.Elements.ContainsKey(Key) AndAlso dict.Elements.GetInteger(Key) = id Then
                    items.RemoveAt(i)
                    removed += 1
                End If
            Next
            Return removed
        End Function
    End Module

End Namespace

Namespace Aspose.Pdf.Operators

    Public Class GSave
        Inherits StandIn.ContentOperator
    End Class

    Public Class GRestore
        Inherits StandIn.ContentOperator
    End Class

    Public Class ConcatenateMatrix
        Inherits StandIn.ContentOperator
        Friend ReadOnly Matrix As Matrix
        Public Sub New(matrix As Matrix)
            Me.Matrix = matrix
        End Sub
    End Class

    Public Class [Do]
        Inherits StandIn.ContentOperator
        Friend ReadOnly Name As String
        Public Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

End Namespace

Namespace Aspose.Pdf.Text

    <Flags>
    Public Enum FontStyles
        Regular = 0
        Bold = 1
        Italic = 2
    End Enum

    Public NotInheritable Class FontRepository
        Private Sub New()
        End Sub
        Public Shared Function FindFont(fontName As String) As StandIn.PdfFont
            Return New StandIn.PdfFont(fontName)
        End Function
    End Class

    Public Class TextState
        Public Property FontSize As Single = 10
        Public Property Font As StandIn.PdfFont
        Public Property FontStyle As FontStyles = FontStyles.Regular
        Public Property ForegroundColor As Color
        Public Property BackgroundColor As Color
        Public Property HorizontalAlignment As HorizontalAlignment = HorizontalAlignment.None
    End Class

    Public Class TextFragment
        Inherits StandIn.LayoutItem
        Public Property Text As String = String.Empty
        Public Property Margin As MarginInfo
        Friend TextStateValue As New TextState()

        Public Sub New()
        End Sub

        Public Sub New(text As String)
            Me.Text = text
        End Sub

        Public ReadOnly Property TextState As TextState
            Get
                Return TextStateValue
            End Get
        End Property
    End Class

    ''' <summary>Collects the text of the pages that accept it.</summary>
    Public Class TextAbsorber
        Private ReadOnly _Text As New StringBuilder()
        Public ReadOnly Property Text As String
            Get
                Return _Text.ToString()
            End Get
        End Property
        Friend Sub Append(text As String)
            If _Text.Length > 0 Then _Text.AppendLine()
            _Text.Append(text)
        End Sub
    End Class

End Namespace

Namespace Aspose.Pdf.Devices

    Public Class Resolution
        Friend ReadOnly X As Integer
        Public Sub New(value As Integer)
            X = value
        End Sub
    End Class

    Public Enum CompressionType
        LZW = 0
        None = 4
    End Enum

End Namespace

Namespace Aspose.Pdf.Optimization

    Public Enum ImageEncoding
        Unchanged = 0
        Jpeg = 1
    End Enum

    ''' <summary>Optimisation settings; this stand-in keeps them but does not re-encode images.</summary>
    Public Class OptimizationOptions
        Public ReadOnly Property ImageCompressionOptions As New ImageCompressionOptions()
        Public Property MaxResoultion As Integer
        Public Property RemoveUnusedObjects As Boolean
        Public Property RemoveUnusedStreams As Boolean
        Public Property AllowReusePageContent As Boolean
    End Class

    Public Class ImageCompressionOptions
        Public Property CompressImages As Boolean
        Public Property Encoding As ImageEncoding
        Public Property ImageQuality As Integer = 100
        Public Property MaxResolution As Integer
        Public Property ResizeImages As Boolean
    End Class

End Namespace

Namespace Aspose.Pdf.Facades

    ''' <summary>Encryption facts of a PDF file, read through PdfPig.</summary>
    Public Class PdfFileInfo
        Implements IDisposable
        Private _Bytes As Byte()
        Public ReadOnly Property IsEncrypted As Boolean
        Public ReadOnly Property HasOpenPassword As Boolean

        Public Sub BindPdf(fileName As String)
            _Bytes = File.ReadAllBytes(fileName)
            Try
                Using doc = UglyToad.PdfPig.PdfDocument.Open(_Bytes, New UglyToad.PdfPig.ParsingOptions())
                    _IsEncrypted = doc.IsEncrypted
                    _HasOpenPassword = False
                End Using
            Catch ex As UglyToad.PdfPig.Exceptions.PdfDocumentEncryptedException
                _IsEncrypted = True
                _HasOpenPassword = True
            End Try
        End Sub

        Public Sub Close()
            _Bytes = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    ''' <summary>Writes a copy of the PDF without encryption, opened through PDFsharp with the password.</summary>
    Public Class PdfFileSecurity
        Implements IDisposable
        Private ReadOnly _Source As String
        Private ReadOnly _Destination As String

        Public Sub New(inputFile As String, outputFile As String)
            _Source = inputFile
            _Destination = outputFile
        End Sub

        ''' <summary>With the owner password the file is rewritten unencrypted; with the user (open) password
        ''' its pages are imported into a new, unencrypted file. A wrong password gives False.</summary>
        Public Function DecryptFile(password As String) As Boolean
            Try
                Using doc = PdfSharp.Pdf.IO.PdfReader.Open(_Source, password, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Modify)
                    doc.SecurityHandler.SetEncryptionToNoneAndResetPasswords()
                    doc.Save(_Destination)
                End Using
                Return True
            Catch ex As PdfSharp.Pdf.IO.PdfReaderException
            End Try
            Dim source As Px.PdfDocument
            Try
                source = PdfSharp.Pdf.IO.PdfReader.Open(_Source, password, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
            Catch ex As PdfSharp.Pdf.IO.PdfReaderException
                Return False
            End Try
            Using source
                Using copy As New Px.PdfDocument()
                    copy.Info.Title = source.Info.Title
                    For Each page In source.Pages
                        copy.AddPage(page)
                    Next
                    copy.Save(_Destination)
                End Using
            End Using
            Return True
        End Function

        Public Sub Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>Page images of a PDF: each page's words and embedded images, as PdfPig reads them, drawn on white.</summary>
    Public Class PdfConverter
        Implements IDisposable
        Private _Bytes As Byte()
        Private _Document As UglyToad.PdfPig.PdfDocument
        Private _Next As Integer = 1
        Public Property Resolution As Devices.Resolution = New Devices.Resolution(150)

        Public Sub BindPdf(fileName As String)
            _Bytes = File.ReadAllBytes(fileName)
        End Sub

        Public Sub BindPdf(stream As Stream)
            _Bytes = PlainRender.ReadAll(stream)
        End Sub

        Public Sub DoConvert()
            _Document?.Dispose()
            _Document = UglyToad.PdfPig.PdfDocument.Open(_Bytes, New UglyToad.PdfPig.ParsingOptions())
            _Next = 1
        End Sub

        Public ReadOnly Property PageCount As Integer
            Get
                If _Document Is Nothing Then DoConvert()
                Return _Document.NumberOfPages
            End Get
        End Property

        Public Sub GetNextImage(output As Stream, format As SdI.ImageFormat)
            If _Document Is Nothing Then DoConvert()
            If _Next > _Document.NumberOfPages Then Throw New InvalidOperationException("There is no next page.")
            Using bmp = DrawPage(_Next)
                bmp.Save(output, format)
            End Using
            _Next += 1
        End Sub

        Public Sub SaveAsTIFF(fileName As String, compression As Devices.CompressionType)
            If _Document Is Nothing Then DoConvert()
            Dim pages As New List(Of Sd.Bitmap)
            Try
                For i = 1 To _Document.NumberOfPages
                    pages.Add(DrawPage(i))
                Next
                Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                    PlainRender.SaveBitmaps(pages, fs, SdI.ImageFormat.Tiff, compression = Devices.CompressionType.LZW)
                End Using
            Finally
                For Each p In pages
                    p.Dispose()
                Next
            End Try
        End Sub

        Private Function DrawPage(number As Integer) As Sd.Bitmap
            Dim page = _Document.GetPage(number)
            Dim dpi = If(Resolution Is Nothing OrElse Resolution.X <= 0, 150, Resolution.X)
            Dim scale = dpi / 72.0
            Dim bmp As New Sd.Bitmap(Math.Max(1, CInt(page.Width * scale)), Math.Max(1, CInt(page.Height * scale)))
            bmp.SetResolution(dpi, dpi)
            Using g = Sd.Graphics.FromImage(bmp)
                g.Clear(Sd.Color.White)
                For Each img In page.GetImages()
                    Dim png As Byte() = Nothing
                    Dim picture As Sd.Image = Nothing
                    Try
                        If img.TryGetPng(png) Then
                            picture = Sd.Image.FromStream(New MemoryStream(png))
                        Else
                            picture = Sd.Image.FromStream(New MemoryStream(img.RawBytes.ToArray()))
                        End If
                    Catch
                        picture = Nothing
                    End Try
                    If picture IsNot Nothing Then
                        Using picture
                            Dim b = img.Bounds
                            g.DrawImage(picture, CSng(b.Left * scale), CSng((page.Height - b.Top) * scale), CSng(b.Width * scale), CSng(b.Height * scale))
                        End Using
                    End If
                Next
                For Each word In page.GetWords()
                    Dim box = word.BoundingBox
                    Dim size = Math.Max(4.0F, CSng(box.Height * scale))
                    Using font As New Sd.Font(Sd.FontFamily.GenericSansSerif, size, Sd.FontStyle.Regular, Sd.GraphicsUnit.Pixel)
                        g.DrawString(word.Text, font, Sd.Brushes.Black, CSng(box.Left * scale), CSng((page.Height - box.Top) * scale))
                    End Using
                Next
            End Using
            Return bmp
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            _Document?.Dispose()
            _Document = Nothing
        End Sub
    End Class

    ''' <summary>Removes the page-number stamps that a Document put on a page, by their id.</summary>
    Public Class PdfContentEditor
        Implements IDisposable
        Private _Pdf As Px.PdfDocument

        Public Sub BindPdf(fileName As String)
            _Pdf = PdfSharp.Pdf.IO.PdfReader.Open(New MemoryStream(File.ReadAllBytes(fileName)), PdfSharp.Pdf.IO.PdfDocumentOpenMode.Modify)
        End Sub

        Public Sub DeleteStampById(pageNumber As Integer, stampId As Integer)
            StandIn.StampTags.RemoveTagged(_Pdf.Pages(pageNumber - 1), stampId)
        End Sub

        Public Sub Save(fileName As String)
            _Pdf.Save(fileName)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _Pdf?.Dispose()
            _Pdf = Nothing
        End Sub
    End Class

End Namespace
