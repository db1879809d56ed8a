' Stand-in for the parts every paid Aspose.* library shares: the licence check (which refuses every
' licence file, as a licence class does when its file is absent or not valid) and a plain page
' renderer. The renderer lays text lines out on A4 pages and hands the real drawing on to PDFsharp
' (PDF files), System.Drawing (JPEG/PNG/TIFF pages) and BitMiracle.LibTiff.NET (a TIFF of several
' pages). It is no layout-exact renderer.

Namespace Aspose

    ''' <summary>
    ''' The state a valid licence file leaves every library of this stand-in in. No licence file
    ''' brings it about and the product never sets it: only a test or a try does, to begin behind
    ''' the product's SetLicense calls. Unset, each License class refuses.
    ''' </summary>
    Public NotInheritable Class LicenseState
        Public Shared Property Licensed As Boolean
    End Class

    ''' <summary>
    ''' Licence check shared by the per-product License classes. No key is made and no file passes;
    ''' only libraries a test or a try put in the licensed state (LicenseState) have nothing to check.
    ''' </summary>
    Friend Module LicenseCheck
        Friend Sub Refuse(product As String, licenseName As String)
            If LicenseState.Licensed Then Return
            If String.IsNullOrEmpty(licenseName) Then
                Throw New ArgumentException("No licence file name was given.", NameOf(licenseName))
            End If
            Dim found As String = Nothing
            For Each candidate In New String() {licenseName,
                                                 Path.Combine(AppDomain.CurrentDomain.BaseDirectory, licenseName),
                                                 Path.Combine(Environment.CurrentDirectory, licenseName)}
                Try
                    If File.Exists(candidate) Then found = candidate : Exit For
                Catch
                End Try
            Next
            If found Is Nothing Then
                Throw New FileNotFoundException(String.Format("Cannot find the {0} licence file '{1}'.", product, licenseName), licenseName)
            End If
            Throw New InvalidOperationException(String.Format("The {0} licence in '{1}' is not valid for this build.", product, found))
        End Sub
    End Module

    ''' <summary>One laid-out page: its text lines and its size in points.</summary>
    Friend Class PlainPage
        Public Lines As New List(Of String)
        Public Width As Double = PlainRender.A4Width
        Public Height As Double = PlainRender.A4Height
    End Class

    ''' <summary>Text-only page layout and drawing used by the document stand-ins.</summary>
    Friend Module PlainRender
        Public Const A4Width As Double = 595
        Public Const A4Height As Double = 842
        Public Const Margin As Double = 50
        Public Const FontSize As Double = 10
        Public Const LineHeight As Double = 14
        Public Const PageNumberField As Char = ChrW(&HE000)

        Private ReadOnly FontLock As New Object

        Public Function CharsPerLine(pageWidth As Double) As Integer
            Return Math.Max(20, CInt((pageWidth - 2 * Margin) / (FontSize * 0.5)))
        End Function

        Public Function LinesPerPage(pageHeight As Double) As Integer
            Return Math.Max(5, CInt(Math.Floor((pageHeight - 2 * Margin) / LineHeight)))
        End Function

        ''' <summary>Breaks text into lines of at most maxChars, at spaces where it can.</summary>
        Public Function Wrap(text As String, maxChars As Integer) As List(Of String)
            Dim result As New List(Of String)
            If text Is Nothing Then text = String.Empty
            For Each rawLine In text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(ChrW(10))
                Dim line = rawLine.Replace(vbTab, "    ")
                If line.Length = 0 Then result.Add(String.Empty) : Continue For
                While line.Length > maxChars
                    Dim cut = line.LastIndexOf(" "c, maxChars)
                    If cut <= 0 Then cut = maxChars
                    result.Add(line.Substring(0, cut).TrimEnd())
                    line = line.Substring(cut).TrimStart()
                End While
                result.Add(line)
            Next
            Return result
        End Function

        ''' <summary>Splits wrapped lines into pages; an empty text still gives one page.</summary>
        Public Function Paginate(lines As IEnumerable(Of String), width As Double, height As Double, Optional onePage As Boolean = False) As List(Of PlainPage)
            Dim pages As New List(Of PlainPage)
            Dim all = lines.SelectMany(Function(l) Wrap(l, CharsPerLine(width))).ToList()
            Dim perPage = If(onePage, Math.Max(all.Count, 1), LinesPerPage(height))
            Dim index As Integer = 0
            Do
                Dim page As New PlainPage With {.Width = width, .Height = height}
                page.Lines.AddRange(all.Skip(index).Take(perPage))
                If onePage Then page.Height = Math.Max(height, 2 * Margin + LineHeight * (page.Lines.Count + 1))
                pages.Add(page)
                index += perPage
            Loop While index < all.Count
            Return pages
        End Function

        ''' <summary>Pages with the same header and footer lines on each; the body fills the space between.</summary>
        Public Function PaginateWith(body As IEnumerable(Of String), header As IList(Of String), footer As IList(Of String), width As Double, height As Double) As List(Of PlainPage)
            Dim chars = CharsPerLine(width)
            Dim head = header.SelectMany(Function(l) Wrap(l, chars)).ToList()
            Dim foot = footer.SelectMany(Function(l) Wrap(l, chars)).ToList()
            Dim room = Math.Max(5, LinesPerPage(height) - head.Count - foot.Count)
            Dim all As New List(Of String)
            For Each line In body.SelectMany(Function(l) Wrap(l, chars))
                ' A page break (form feed) fills the rest of the page with empty lines.
                Dim parts = line.Split(ChrW(12))
                all.Add(parts(0))
                For Each rest In parts.Skip(1)
                    all.AddRange(Enumerable.Repeat(String.Empty, (room - all.Count Mod room) Mod room))
                    all.Add(rest)
                Next
            Next
            Dim pages As New List(Of PlainPage)
            Dim index As Integer = 0
            Do
                Dim page As New PlainPage With {.Width = width, .Height = height}
                Dim chunk = all.Skip(index).Take(room).ToList()
                page.Lines.AddRange(head)
                page.Lines.AddRange(chunk)
                If foot.Count > 0 Then
                    For i = chunk.Count To room - 1
                        page.Lines.Add(String.Empty)
                    Next
                    page.Lines.AddRange(foot)
                End If
                pages.Add(page)
                index += room
            Loop While index < all.Count
            Return pages
        End Function

        ''' <summary>Lays a table out as text lines: each column gets a share of the line by its width.</summary>
        Public Function TableLines(rows As IList(Of IList(Of String)), widths As IList(Of Double), totalChars As Integer) As List(Of String)
            Dim result As New List(Of String)
            If rows.Count = 0 Then Return result
            Dim columns = rows.Max(Function(r) r.Count)
            If columns = 0 Then Return result
            Dim w As New List(Of Double)
            For c = 0 To columns - 1
                w.Add(If(widths IsNot Nothing AndAlso c < widths.Count AndAlso widths(c) > 0, widths(c), 1.0))
            Next
            Dim sum = w.Sum()
            Dim chars = w.Select(Function(x) Math.Max(3, CInt(Math.Floor(x / sum * (totalChars - columns))))).ToList()
            For Each row In rows
                Dim cells As New List(Of List(Of String))
                For c = 0 To columns - 1
                    cells.Add(Wrap(If(c < row.Count, row(c), String.Empty), chars(c)))
                Next
                Dim height = cells.Max(Function(x) x.Count)
                For i = 0 To height - 1
                    Dim line As New StringBuilder()
                    For c = 0 To columns - 1
                        Dim part = If(i < cells(c).Count, cells(c)(i), String.Empty)
                        line.Append(part.PadRight(chars(c))).Append(" "c)
                    Next
                    result.Add(line.ToString().TrimEnd())
                Next
            Next
            Return result
        End Function

        Public Sub EnsureFonts()
            SyncLock FontLock
                If PdfSharp.Fonts.GlobalFontSettings.FontResolver Is Nothing Then
                    PdfSharp.Fonts.GlobalFontSettings.FontResolver = New FileFontResolver()
                End If
            End SyncLock
        End Sub

        ''' <summary>Writes the pages as a PDF through PDFsharp; the page number field is filled in.</summary>
        Public Sub WritePdf(pages As IList(Of PlainPage), output As Stream, Optional title As String = Nothing)
            EnsureFonts()
            Using pdf As New PdfSharp.Pdf.PdfDocument()
                If Not String.IsNullOrEmpty(title) Then pdf.Info.Title = title
                Dim font As New PxD.XFont("Arial", FontSize, PxD.XFontStyleEx.Regular, New PxD.XPdfFontOptions(PdfSharp.Pdf.PdfFontEncoding.Unicode))
                Dim number As Integer = 0
                For Each page In pages
                    number += 1
                    Dim pdfPage = pdf.AddPage()
                    pdfPage.Width = PxD.XUnit.FromPoint(page.Width)
                    pdfPage.Height = PxD.XUnit.FromPoint(page.Height)
                    Using gfx = PxD.XGraphics.FromPdfPage(pdfPage)
                        Dim y = Margin
                        For Each line In page.Lines
                            Dim text = line.Replace(PageNumberField, number.ToString())
                            If text.Length > 0 Then gfx.DrawString(text, font, PxD.XBrushes.Black, New PxD.XPoint(Margin, y + FontSize), PxD.XStringFormats.Default)
                            y += LineHeight
                        Next
                    End Using
                Next
                pdf.Save(output, False)
            End Using
        End Sub

        ''' <summary>Draws one page on a white bitmap at the given resolution.</summary>
        Public Function DrawPage(page As PlainPage, number As Integer, dpi As Integer) As Sd.Bitmap
            If dpi <= 0 Then dpi = 96
            Dim scale = dpi / 72.0
            Dim bmp As New Sd.Bitmap(Math.Max(1, CInt(page.Width * scale)), Math.Max(1, CInt(page.Height * scale)))
            bmp.SetResolution(dpi, dpi)
            Using g = Sd.Graphics.FromImage(bmp)
                g.Clear(Sd.Color.White)
                g.PageUnit = Sd.GraphicsUnit.Point
                Using font As New Sd.Font(Sd.FontFamily.GenericSansSerif, CSng(FontSize), Sd.FontStyle.Regular, Sd.GraphicsUnit.Point)
                    Dim y = Margin
                    For Each line In page.Lines
                        Dim text = line.Replace(PageNumberField, number.ToString())
                        If text.Length > 0 Then g.DrawString(text, font, Sd.Brushes.Black, CSng(Margin), CSng(y))
                        y += LineHeight
                    Next
                End Using
            End Using
            Return bmp
        End Function

        ''' <summary>Saves bitmaps: every page into one TIFF, otherwise the first page in the given format.</summary>
        Public Sub SaveBitmaps(bitmaps As IList(Of Sd.Bitmap), output As Stream, format As SdI.ImageFormat, Optional lzw As Boolean = True)
            If bitmaps.Count = 0 Then Return
            If format.Guid <> SdI.ImageFormat.Tiff.Guid OrElse bitmaps.Count = 1 Then
                If format.Guid = SdI.ImageFormat.Tiff.Guid Then
                    Dim codec = SdI.ImageCodecInfo.GetImageEncoders().First(Function(c) c.FormatID = SdI.ImageFormat.Tiff.Guid)
                    Using ep As New SdI.EncoderParameters(1)
                        ep.Param(0) = New SdI.EncoderParameter(SdI.Encoder.Compression, CLng(If(lzw, SdI.EncoderValue.CompressionLZW, SdI.EncoderValue.CompressionNone)))
                        bitmaps(0).Save(output, codec, ep)
                    End Using
                Else
                    bitmaps(0).Save(output, format)
                End If
                Return
            End If
            ' Several pages: one frame each (libgdiplus has no Image.SaveAdd), written by LibTiff.NET.
            Dim buffer As New MemoryStream()
            Using tif = Lt.Tiff.ClientOpen("pages", "w", buffer, New Lt.TiffStream())
                For i = 0 To bitmaps.Count - 1
                    WriteTiffFrame(tif, bitmaps(i), lzw, i, bitmaps.Count)
                Next
            End Using
            Dim bytes = buffer.ToArray()
            output.Write(bytes, 0, bytes.Length)
        End Sub

        ''' <summary>Writes bitmap as page index of count (RGB, 8 bits a sample, at its resolution) into tif.</summary>
        Private Sub WriteTiffFrame(tif As Lt.Tiff, bitmap As Sd.Bitmap, lzw As Boolean, index As Integer, count As Integer)
            Dim width = bitmap.Width, height = bitmap.Height
            tif.SetField(Lt.TiffTag.IMAGEWIDTH, width)
            tif.SetField(Lt.TiffTag.IMAGELENGTH, height)
            tif.SetField(Lt.TiffTag.SAMPLESPERPIXEL, 3)
            tif.SetField(Lt.TiffTag.BITSPERSAMPLE, 8)
            tif.SetField(Lt.TiffTag.PHOTOMETRIC, Lt.Photometric.RGB)
            tif.SetField(Lt.TiffTag.PLANARCONFIG, Lt.PlanarConfig.CONTIG)
            tif.SetField(Lt.TiffTag.COMPRESSION, If(lzw, Lt.Compression.LZW, Lt.Compression.NONE))
            tif.SetField(Lt.TiffTag.ROWSPERSTRIP, tif.DefaultStripSize(0))
            tif.SetField(Lt.TiffTag.XRESOLUTION, CDbl(bitmap.HorizontalResolution))
            tif.SetField(Lt.TiffTag.YRESOLUTION, CDbl(bitmap.VerticalResolution))
            tif.SetField(Lt.TiffTag.RESOLUTIONUNIT, Lt.ResUnit.INCH)
            tif.SetField(Lt.TiffTag.SUBFILETYPE, Lt.FileType.PAGE)
            tif.SetField(Lt.TiffTag.PAGENUMBER, index, count)
            Dim data = bitmap.LockBits(New Sd.Rectangle(0, 0, width, height), SdI.ImageLockMode.ReadOnly, SdI.PixelFormat.Format24bppRgb)
            Try
                Dim row(data.Stride - 1) As Byte
                For y = 0 To height - 1
                    Runtime.InteropServices.Marshal.Copy(data.Scan0 + y * data.Stride, row, 0, data.Stride)
                    ' GDI+ keeps blue, green, red; the TIFF wants red, green, blue.
                    For x = 0 To width - 1
                        Dim blue = row(3 * x)
                        row(3 * x) = row(3 * x + 2)
                        row(3 * x + 2) = blue
                    Next
                    tif.WriteScanline(row, y)
                Next
            Finally
                bitmap.UnlockBits(data)
            End Try
            tif.WriteDirectory()
        End Sub

        ''' <summary>Renders pages (all, or those listed) and saves them as images.</summary>
        Public Sub SavePagesAsImages(pages As IList(Of PlainPage), output As Stream, format As SdI.ImageFormat, dpi As Integer, Optional pageIndexes As IEnumerable(Of Integer) = Nothing)
            Dim indexes = If(pageIndexes, Enumerable.Range(0, pages.Count)).Where(Function(i) i >= 0 AndAlso i < pages.Count).ToList()
            Dim bitmaps = indexes.Select(Function(i) DrawPage(pages(i), i + 1, dpi)).ToList()
            Try
                SaveBitmaps(bitmaps, output, format)
            Finally
                For Each b In bitmaps
                    b.Dispose()
                Next
            End Try
        End Sub

        Public Function FormatFromExtension(fileName As String) As String
            Return Path.GetExtension(If(fileName, String.Empty)).ToLowerInvariant()
        End Function

        Public Function ReadAll(stream As Stream) As Byte()
            If TypeOf stream Is MemoryStream Then Return DirectCast(stream, MemoryStream).ToArray()
            If stream.CanSeek Then stream.Position = 0
            Using ms As New MemoryStream()
                stream.CopyTo(ms)
                Return ms.ToArray()
            End Using
        End Function

        ''' <summary>Plain text of an HTML fragment: tags dropped, block ends kept as line breaks.</summary>
        Public Function HtmlToText(html As String) As String
            If String.IsNullOrEmpty(html) Then Return String.Empty
            Dim t = RegularExpressions.Regex.Replace(html, "(?is)<(script|style|head)[^>]*>.*?</\1>", "")
            t = RegularExpressions.Regex.Replace(t, "(?i)<br\s*/?>|</p>|</div>|</tr>|</h[1-6]>|</li>", vbLf)
            t = RegularExpressions.Regex.Replace(t, "(?i)</t[dh]>", "  ")
            t = RegularExpressions.Regex.Replace(t, "<[^>]+>", "")
            t = Net.WebUtility.HtmlDecode(t)
            t = RegularExpressions.Regex.Replace(t, "[ \t]+\n", vbLf)
            t = RegularExpressions.Regex.Replace(t, "\n{3,}", vbLf & vbLf)
            Return t.Trim()
        End Function
    End Module

    ''' <summary>Gives PDFsharp a TrueType file: the Windows fonts where present, else DejaVu or Liberation.</summary>
    Friend Class FileFontResolver
        Implements PdfSharp.Fonts.IFontResolver

        Private Shared ReadOnly Candidates As String()() = {
            New String() {"arial.ttf", "DejaVuSans.ttf", "LiberationSans-Regular.ttf"},
            New String() {"arialbd.ttf", "DejaVuSans-Bold.ttf", "LiberationSans-Bold.ttf"},
            New String() {"ariali.ttf", "DejaVuSans-Oblique.ttf", "LiberationSans-Italic.ttf"},
            New String() {"arialbi.ttf", "DejaVuSans-BoldOblique.ttf", "LiberationSans-BoldItalic.ttf"}}

        Private Shared ReadOnly Folders As String() = {
            Environment.GetFolderPath(Environment.SpecialFolder.Fonts),
            "/usr/share/fonts/truetype/dejavu", "/usr/share/fonts/truetype/liberation",
            "/usr/share/fonts/truetype/liberation2", "/usr/share/fonts/TTF"}

        Public Function ResolveTypeface(familyName As String, bold As Boolean, italic As Boolean) As PdfSharp.Fonts.FontResolverInfo Implements PdfSharp.Fonts.IFontResolver.ResolveTypeface
            Dim style = If(bold, 1, 0) + If(italic, 2, 0)
            For Each styleIndex In New Integer() {style, 0}
                For Each name In Candidates(styleIndex)
                    For Each folder In Folders
                        If String.IsNullOrEmpty(folder) Then Continue For
                        Dim file = Path.Combine(folder, name)
                        If IO.File.Exists(file) Then Return New PdfSharp.Fonts.FontResolverInfo(file)
                    Next
                Next
            Next
            Return Nothing
        End Function

        Public Function GetFont(faceName As String) As Byte() Implements PdfSharp.Fonts.IFontResolver.GetFont
            Return File.ReadAllBytes(faceName)
        End Function
    End Class

End Namespace
