' Stand-in for Aspose.Words (the Word document library): Document, DocumentBuilder, mail merge,
' save options and the enums the GartaNia parts call. Word .docx reading/writing and mail merge are
' handed on to the Open XML SDK; RTF, HTML/MHTML and plain text are read as text; PDF and image output
' is a plain text layout drawn by PDFsharp and System.Drawing (no layout-exact rendering).
' Binary .doc files are not read.

Namespace Aspose.Words

    Public Class License
        Public Sub SetLicense(licenseName As String)
            LicenseCheck.Refuse("Aspose.Words", licenseName)
        End Sub
    End Class

    Public Enum SaveFormat
        Unknown = 0
        Docx = 20
        Pdf = 40
        Html = 50
        Tiff = 100
        Jpeg = 104
    End Enum

    Public Enum LoadFormat
        Auto = 0
        Mhtml = 1
    End Enum

    Public Enum ProtectionType
        NoProtection = -1
        AllowOnlyRevisions = 0
        AllowOnlyComments = 1
        AllowOnlyFormFields = 2
        [ReadOnly] = 3
    End Enum

    Public Enum Orientation
        Portrait = 1
        Landscape = 2
    End Enum

    Public Enum HeaderFooterType
        HeaderPrimary = 1
        FooterPrimary = 3
    End Enum

    Public Enum ParagraphAlignment
        Left = 0
        Center = 1
    End Enum

    Public Enum LineStyle
        None = 0
        [Single] = 1
    End Enum

    Public Enum StyleIdentifier
        MediumGrid1Accent1 = 1
        MediumList2Accent1 = 2
    End Enum

    Public Enum NodeType
        Section = 2
        Cell = 7
    End Enum

    Public NotInheritable Class ConvertUtil
        Private Sub New()
        End Sub
        Public Shared Function InchToPoint(inches As Double) As Double
            Return inches * 72.0
        End Function
    End Class

    Public Class UnsupportedFileFormatException
        Inherits Exception
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PageSetup
        Public Property Orientation As Orientation = Orientation.Portrait
        Public Property TopMargin As Double = 72
        Public Property BottomMargin As Double = 72
        Public Property LeftMargin As Double = 72
        Public Property RightMargin As Double = 72
        Public Property HeaderDistance As Double = 36
        Public Property FooterDistance As Double = 36
        Public Property DifferentFirstPageHeaderFooter As Boolean
        Public ReadOnly Property PageWidth As Double
            Get
                Return If(Orientation = Orientation.Landscape, PlainRender.A4Height, PlainRender.A4Width)
            End Get
        End Property
        Friend ReadOnly Property PageHeight As Double
            Get
                Return If(Orientation = Orientation.Landscape, PlainRender.A4Width, PlainRender.A4Height)
            End Get
        End Property
    End Class

    Public Class Section
        Public ReadOnly Property PageSetup As New PageSetup()
        Friend ReadOnly Body As New List(Of Object)
        Friend ReadOnly Header As New List(Of Object)
        Friend ReadOnly Footer As New List(Of Object)
    End Class

    Public Class Document
        Friend Package As Byte()
        Friend LoadedText As List(Of String)
        Friend ReadOnly Section As New Section()
        Private _MailMerge As MailMerging.MailMerge

        Public Property FieldOptions As New Fields.FieldOptions()
        Public Property FontSettings As Fonts.FontSettings
        Public Property ProtectionType As ProtectionType = ProtectionType.NoProtection

        Public Sub New()
        End Sub

        Public Sub New(fileName As String)
            Load(File.ReadAllBytes(fileName), Path.GetExtension(fileName), LoadFormat.Auto)
        End Sub

        Public Sub New(stream As Stream)
            Me.New(stream, Nothing)
        End Sub

        Public Sub New(stream As Stream, loadOptions As Loading.LoadOptions)
            Load(PlainRender.ReadAll(stream), String.Empty, If(loadOptions Is Nothing, LoadFormat.Auto, loadOptions.LoadFormat))
        End Sub

        Public ReadOnly Property MailMerge As MailMerging.MailMerge
            Get
                If _MailMerge Is Nothing Then _MailMerge = New MailMerging.MailMerge(Me)
                Return _MailMerge
            End Get
        End Property

        Public ReadOnly Property PageCount As Integer
            Get
                Return Layout().Count
            End Get
        End Property

        Public Function Save(fileName As String) As Saving.SaveOutputParameters
            Return Save(fileName, FormatOf(fileName))
        End Function

        Public Function Save(fileName As String, format As SaveFormat) As Saving.SaveOutputParameters
            Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                Return Save(fs, format)
            End Using
        End Function

        Public Function Save(fileName As String, options As Saving.SaveOptions) As Saving.SaveOutputParameters
            Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                Return Save(fs, options)
            End Using
        End Function

        Public Function Save(stream As Stream, format As SaveFormat) As Saving.SaveOutputParameters
            If format = SaveFormat.Jpeg OrElse format = SaveFormat.Tiff Then Return Save(stream, New Saving.ImageSaveOptions(format))
            If format = SaveFormat.Pdf Then Return Save(stream, New Saving.PdfSaveOptions())
            If format = SaveFormat.Html Then
                Dim bytes = Encoding.UTF8.GetBytes(ToHtml())
                stream.Write(bytes, 0, bytes.Length)
                Return New Saving.SaveOutputParameters("text/html")
            End If
            Dim docx = If(Package, WordPackage.Build(Me))
            stream.Write(docx, 0, docx.Length)
            Return New Saving.SaveOutputParameters("application/vnd.openxmlformats-officedocument.wordprocessingml.document")
        End Function

        Public Function Save(stream As Stream, options As Saving.SaveOptions) As Saving.SaveOutputParameters
            Dim pages = Layout()
            If TypeOf options Is Saving.ImageSaveOptions Then
                Dim io = DirectCast(options, Saving.ImageSaveOptions)
                Dim indexes As IEnumerable(Of Integer) = Nothing
                If io.PageSet IsNot Nothing Then indexes = io.PageSet.Indexes(pages.Count)
                Dim format = If(io.Format = SaveFormat.Tiff, SdI.ImageFormat.Tiff, SdI.ImageFormat.Jpeg)
                If io.Format = SaveFormat.Jpeg AndAlso indexes Is Nothing Then indexes = {0}
                PlainRender.SavePagesAsImages(pages, stream, format, CInt(If(io.Resolution > 0, io.Resolution, 96)), indexes)
                Return New Saving.SaveOutputParameters(If(io.Format = SaveFormat.Tiff, "image/tiff", "image/jpeg"))
            End If
            If TypeOf options Is Saving.PdfSaveOptions Then
                PlainRender.WritePdf(pages, stream)
                Return New Saving.SaveOutputParameters("application/pdf")
            End If
            Return Save(stream, options.Format)
        End Function

        Private Shared Function FormatOf(fileName As String) As SaveFormat
            Select Case PlainRender.FormatFromExtension(fileName)
                Case ".pdf" : Return SaveFormat.Pdf
                Case ".htm", ".html" : Return SaveFormat.Html
                Case ".jpg", ".jpeg" : Return SaveFormat.Jpeg
                Case ".tif", ".tiff" : Return SaveFormat.Tiff
                Case ".docx", ".docm", ".dotx", ".dotm" : Return SaveFormat.Docx
                Case Else
                    Throw New NotSupportedException("This stand-in writes .docx, .pdf, .html, .jpg and .tiff only: " & fileName)
            End Select
        End Function

        ''' <summary>Reads the bytes by their content: .docx package, RTF, MHTML/HTML or plain text.</summary>
        Private Sub Load(bytes As Byte(), extension As String, format As LoadFormat)
            extension = If(extension, String.Empty).ToLowerInvariant()
            If bytes.Length >= 4 AndAlso bytes(0) = &HD0 AndAlso bytes(1) = &HCF AndAlso bytes(2) = &H11 AndAlso bytes(3) = &HE0 Then
                If Encoding.Unicode.GetString(bytes).Contains("EncryptedPackage") Then
                    Throw New UnsupportedFileFormatException("The document is encrypted and cannot be opened without a password.")
                End If
                Throw New UnsupportedFileFormatException("Binary Word 97-2003 documents are not read by this stand-in.")
            End If
            If bytes.Length >= 2 AndAlso bytes(0) = AscW("P"c) AndAlso bytes(1) = AscW("K"c) Then
                Package = bytes
                ProtectionType = WordPackage.ReadProtection(bytes)
                Return
            End If
            Dim text = DecodeText(bytes)
            If text.TrimStart().StartsWith("{\rtf", StringComparison.Ordinal) Then
                LoadedText = RtfText(text).Split(ChrW(10)).ToList()
            ElseIf format = LoadFormat.Mhtml OrElse LooksLikeMime(text) Then
                LoadedText = MimeText(bytes).Split(ChrW(10)).ToList()
            ElseIf text.IndexOf("<html", StringComparison.OrdinalIgnoreCase) >= 0 Then
                LoadedText = PlainRender.HtmlToText(text).Split(ChrW(10)).ToList()
            Else
                LoadedText = text.Replace(vbCrLf, vbLf).Split(ChrW(10)).ToList()
            End If
        End Sub

        Private Shared Function DecodeText(bytes As Byte()) As String
            Using reader As New StreamReader(New MemoryStream(bytes), Encoding.UTF8, True)
                Return reader.ReadToEnd()
            End Using
        End Function

        Private Shared Function LooksLikeMime(text As String) As Boolean
            Dim head = text.Substring(0, Math.Min(text.Length, 4096))
            Return head.IndexOf("MIME-Version:", StringComparison.OrdinalIgnoreCase) >= 0 OrElse head.StartsWith("Content-Type:", StringComparison.OrdinalIgnoreCase)
        End Function

        Private Shared Function MimeText(bytes As Byte()) As String
            Dim message = MimeKit.MimeMessage.Load(New MemoryStream(bytes))
            If Not String.IsNullOrEmpty(message.HtmlBody) Then Return PlainRender.HtmlToText(message.HtmlBody)
            Return If(message.TextBody, String.Empty)
        End Function

        ''' <summary>Plain text of RTF: groups of destinations dropped, \par and \line kept as line breaks.</summary>
        Private Shared Function RtfText(rtf As String) As String
            Dim t = RegularExpressions.Regex.Replace(rtf, "\{\\\*[^{}]*(\{[^{}]*\}[^{}]*)*\}", "")
            t = RegularExpressions.Regex.Replace(t, "\{\\(fonttbl|colortbl|stylesheet|info)[^{}]*(\{[^{}]*\}[^{}]*)*\}", "")
            t = RegularExpressions.Regex.Replace(t, "\\(par|line)\b ?", vbLf)
            t = RegularExpressions.Regex.Replace(t, "\\tab\b ?", vbTab)
            t = RegularExpressions.Regex.Replace(t, "\\'([0-9a-fA-F]{2})", Function(m) Encoding.GetEncoding(1252).GetString({Convert.ToByte(m.Groups(1).Value, 16)}))
            t = RegularExpressions.Regex.Replace(t, "\\u(-?\d+)\??", Function(m) ChrW(CInt(m.Groups(1).Value) And &HFFFF).ToString())
            t = RegularExpressions.Regex.Replace(t, "\\[a-zA-Z]+-?\d* ?", "")
            t = t.Replace("\{", ChrW(1)).Replace("\}", ChrW(2)).Replace("{", "").Replace("}", "").Replace(ChrW(1), "{").Replace(ChrW(2), "}")
            Return t.Replace(vbCr, "").Trim()
        End Function

        ''' <summary>The body as text lines: a loaded package or text, or what a DocumentBuilder wrote.</summary>
        Friend Function BodyLines() As List(Of String)
            If Package IsNot Nothing Then Return WordPackage.ReadLines(Package)
            If LoadedText IsNot Nothing Then Return LoadedText
            Return BlockLines(Section.Body)
        End Function

        Friend Function BlockLines(blocks As List(Of Object)) As List(Of String)
            Dim lines As New List(Of String)
            Dim chars = PlainRender.CharsPerLine(Section.PageSetup.PageWidth)
            For Each block In blocks
                If TypeOf block Is StandIn.Paragraph Then
                    lines.Add(DirectCast(block, StandIn.Paragraph).Text.ToString())
                ElseIf TypeOf block Is Tables.Table Then
                    Dim table = DirectCast(block, Tables.Table)
                    Dim rows As New List(Of IList(Of String))
                    Dim widths As New List(Of Double)
                    For Each row In table.Rows
                        rows.Add(row.Cells.Select(Function(c) c.Text).ToList())
                        If widths.Count = 0 Then widths.AddRange(row.Cells.Select(Function(c) c.CellFormat.Width))
                    Next
                    lines.AddRange(PlainRender.TableLines(rows, widths, chars))
                End If
            Next
            Return lines
        End Function

        Friend Function Layout() As List(Of PlainPage)
            Dim ps = Section.PageSetup
            Return PlainRender.PaginateWith(BodyLines(), BlockLines(Section.Header), BlockLines(Section.Footer), ps.PageWidth, ps.PageHeight)
        End Function

        Private Function ToHtml() As String
            Dim sb As New StringBuilder("<!DOCTYPE html><html><head><meta charset=""utf-8""></head><body>")
            For Each line In BodyLines()
                sb.Append("<p>").Append(Net.WebUtility.HtmlEncode(line.Replace(PlainRender.PageNumberField, ""))).Append("</p>")
            Next
            Return sb.Append("</body></html>").ToString()
        End Function
    End Class

    ''' <summary>Writes into a Document the way the callers build their reports: paragraphs, tables, header and footer.</summary>
    Public Class DocumentBuilder
        Private ReadOnly _Document As Document
        Private _Target As List(Of Object)
        Private _Paragraph As StandIn.Paragraph
        Private _Table As Tables.Table
        Private _Row As Tables.Row
        Private _Cell As Tables.Cell

        Public ReadOnly Property Font As New StandIn.Font()
        Public ReadOnly Property ParagraphFormat As New StandIn.ParagraphFormat()
        Public ReadOnly Property CellFormat As New StandIn.CellFormat()

        Public Sub New(document As Document)
            _Document = document
            _Target = document.Section.Body
        End Sub

        Public ReadOnly Property CurrentSection As Section
            Get
                Return _Document.Section
            End Get
        End Property

        Public ReadOnly Property PageSetup As PageSetup
            Get
                Return _Document.Section.PageSetup
            End Get
        End Property

        Public ReadOnly Property CurrentParagraph As StandIn.Paragraph
            Get
                If _Cell IsNot Nothing Then Return _Cell.LastParagraph
                If _Paragraph Is Nothing Then
                    _Paragraph = New StandIn.Paragraph()
                    _Target.Add(_Paragraph)
                End If
                Return _Paragraph
            End Get
        End Property

        Public Sub MoveToHeaderFooter(kind As HeaderFooterType)
            _Target = If(kind = HeaderFooterType.HeaderPrimary, _Document.Section.Header, _Document.Section.Footer)
            _Paragraph = Nothing
        End Sub

        Public Sub MoveToSection(sectionIndex As Integer)
            If sectionIndex <> 0 Then Throw New ArgumentOutOfRangeException(NameOf(sectionIndex))
            _Target = _Document.Section.Body
            _Paragraph = Nothing
        End Sub

        Public Sub Write(text As String)
            CurrentParagraph.Text.Append(text)
        End Sub

        Public Sub Writeln(text As String)
            Write(text)
            If _Cell IsNot Nothing Then
                _Cell.Paragraphs.Add(New StandIn.Paragraph())
            Else
                _Paragraph = New StandIn.Paragraph()
                _Target.Add(_Paragraph)
            End If
        End Sub

        Public Sub InsertField(fieldCode As String, fieldValue As String)
            If fieldCode IsNot Nothing AndAlso fieldCode.Trim().Equals("PAGE", StringComparison.OrdinalIgnoreCase) Then
                Write(PlainRender.PageNumberField)
            Else
                Write(fieldValue)
            End If
        End Sub

        ''' <summary>Keeps the picture with its paragraph; the plain layout draws text only.</summary>
        Public Sub InsertImage(image As Sd.Image, width As Double, height As Double)
            If image IsNot Nothing Then CurrentParagraph.Images.Add(New Sd.Bitmap(image))
        End Sub

        Public Function StartTable() As Tables.Table
            _Table = New Tables.Table(_Document)
            _Target.Add(_Table)
            _Paragraph = Nothing
            _Row = Nothing
            _Cell = Nothing
            Return _Table
        End Function

        Public Function InsertCell() As Tables.Cell
            If _Table Is Nothing Then StartTable()
            If _Row Is Nothing Then
                _Row = New Tables.Row()
                _Table.Rows.Add(_Row)
            End If
            _Cell = New Tables.Cell()
            _Cell.CellFormat.Width = CellFormat.Width
            _Row.Cells.Add(_Cell)
            Return _Cell
        End Function

        Public Function EndRow() As Tables.Row
            Dim row = _Row
            _Row = Nothing
            _Cell = Nothing
            Return row
        End Function

        Public Function EndTable() As Tables.Table
            Dim table = _Table
            _Table = Nothing
            _Row = Nothing
            _Cell = Nothing
            _Paragraph = Nothing
            Return table
        End Function
    End Class

    ''' <summary>Open XML SDK work for Word packages: text, protection, new packages, merge fields.</summary>
    Friend Module WordPackage
        Friend Function ReadLines(package As Byte()) As List(Of String)
            Dim lines As New List(Of String)
            Using ms As New MemoryStream(package, False)
                Using doc = OxPkg.WordprocessingDocument.Open(ms, False)
                    Dim body = doc.MainDocumentPart?.Document?.Body
                    If body Is Nothing Then Return lines
                    For Each element In body.ChildElements
                        If TypeOf element Is OxW.Paragraph Then
                            lines.Add(ParagraphText(element))
                        ElseIf TypeOf element Is OxW.Table Then
                            Dim rows As New List(Of IList(Of String))
                            For Each tr In element.Elements(Of OxW.TableRow)()
                                rows.Add(tr.Elements(Of OxW.TableCell)().Select(Function(tc) String.Join(vbLf, tc.Elements(Of OxW.Paragraph)().Select(Function(p) ParagraphText(p)))).ToList())
                            Next
                            lines.AddRange(PlainRender.TableLines(rows, Nothing, PlainRender.CharsPerLine(PlainRender.A4Width)))
                        End If
                    Next
                End Using
            End Using
            Return lines
        End Function

        Friend Function ParagraphText(paragraph As Ox.OpenXmlElement) As String
            Dim sb As New StringBuilder()
            For Each el In paragraph.Descendants()
                If TypeOf el Is OxW.Text Then
                    sb.Append(el.InnerText)
                ElseIf TypeOf el Is OxW.TabChar Then
                    sb.Append(vbTab)
                ElseIf TypeOf el Is OxW.Break AndAlso DirectCast(el, OxW.Break).Type?.InnerText = "page" Then
                    sb.Append(vbFormFeed)
                ElseIf TypeOf el Is OxW.Break OrElse TypeOf el Is OxW.CarriageReturn Then
                    sb.Append(vbLf)
                End If
            Next
            Return sb.ToString()
        End Function

        Friend Function ReadProtection(package As Byte()) As ProtectionType
            Using ms As New MemoryStream(package, False)
                Using doc = OxPkg.WordprocessingDocument.Open(ms, False)
                    Dim protection = doc.MainDocumentPart?.DocumentSettingsPart?.Settings?.GetFirstChild(Of OxW.DocumentProtection)()
                    If protection Is Nothing OrElse protection.Edit Is Nothing Then Return ProtectionType.NoProtection
                    If protection.Enforcement IsNot Nothing AndAlso Not protection.Enforcement.Value Then Return ProtectionType.NoProtection
                    Dim edit = protection.Edit.Value
                    If edit = OxW.DocumentProtectionValues.ReadOnly Then Return ProtectionType.ReadOnly
                    If edit = OxW.DocumentProtectionValues.Comments Then Return ProtectionType.AllowOnlyComments
                    If edit = OxW.DocumentProtectionValues.TrackedChanges Then Return ProtectionType.AllowOnlyRevisions
                    If edit = OxW.DocumentProtectionValues.Forms Then Return ProtectionType.AllowOnlyFormFields
                    Return ProtectionType.NoProtection
                End Using
            End Using
        End Function

        ''' <summary>A new .docx from what a DocumentBuilder wrote.</summary>
        Friend Function Build(document As Document) As Byte()
            Using ms As New MemoryStream()
                Using doc = OxPkg.WordprocessingDocument.Create(ms, Ox.WordprocessingDocumentType.Document)
                    Dim main = doc.AddMainDocumentPart()
                    Dim body As New OxW.Body()
                    main.Document = New OxW.Document(body)
                    If document.LoadedText IsNot Nothing Then
                        For Each line In document.LoadedText
                            body.Append(New OxW.Paragraph(New OxW.Run(New OxW.Text(line) With {.Space = Ox.SpaceProcessingModeValues.Preserve})))
                        Next
                    Else
                        AppendBlocks(body, document.Section.Body)
                    End If
                    Dim ps = document.Section.PageSetup
                    Dim sect As New OxW.SectionProperties()
                    If document.Section.Header.Count > 0 Then
                        Dim hp = main.AddNewPart(Of OxPkg.HeaderPart)()
                        hp.Header = New OxW.Header()
                        AppendBlocks(hp.Header, document.Section.Header)
                        sect.Append(New OxW.HeaderReference() With {.Type = OxW.HeaderFooterValues.Default, .Id = main.GetIdOfPart(hp)})
                    End If
                    If document.Section.Footer.Count > 0 Then
                        Dim fp = main.AddNewPart(Of OxPkg.FooterPart)()
                        fp.Footer = New OxW.Footer()
                        AppendBlocks(fp.Footer, document.Section.Footer)
                        sect.Append(New OxW.FooterReference() With {.Type = OxW.HeaderFooterValues.Default, .Id = main.GetIdOfPart(fp)})
                    End If
                    Dim size As New OxW.PageSize() With {.Width = CUInt(ps.PageWidth * 20), .Height = CUInt(ps.PageHeight * 20)}
                    If ps.Orientation = Orientation.Landscape Then size.Orient = OxW.PageOrientationValues.Landscape
                    sect.Append(size)
                    sect.Append(New OxW.PageMargin() With {.Top = CInt(ps.TopMargin * 20), .Bottom = CInt(ps.BottomMargin * 20), .Left = CUInt(ps.LeftMargin * 20), .Right = CUInt(ps.RightMargin * 20), .Header = CUInt(ps.HeaderDistance * 20), .Footer = CUInt(ps.FooterDistance * 20)})
                    body.Append(sect)
                    main.Document.Save()
                End Using
                Return ms.ToArray()
            End Using
        End Function

        Private Sub AppendBlocks(container As Ox.OpenXmlCompositeElement, blocks As List(Of Object))
            For Each block In blocks
                If TypeOf block Is StandIn.Paragraph Then
                    container.Append(ToParagraph(DirectCast(block, StandIn.Paragraph).Text.ToString()))
                ElseIf TypeOf block Is Tables.Table Then
                    Dim table = DirectCast(block, Tables.Table)
                    Dim t As New OxW.Table()
                    t.Append(New OxW.TableProperties(New OxW.TableBorders(
                        New OxW.TopBorder() With {.Val = OxW.BorderValues.Single, .Size = 4},
                        New OxW.BottomBorder() With {.Val = OxW.BorderValues.Single, .Size = 4},
                        New OxW.InsideHorizontalBorder() With {.Val = OxW.BorderValues.Single, .Size = 4})))
                    For Each row In table.Rows
                        Dim tr As New OxW.TableRow()
                        For Each cell In row.Cells
                            Dim tc As New OxW.TableCell(New OxW.TableCellProperties(New OxW.TableCellWidth() With {.Width = CInt(cell.CellFormat.Width * 20).ToString(), .Type = OxW.TableWidthUnitValues.Dxa}))
                            For Each p In cell.Paragraphs
                                tc.Append(ToParagraph(p.Text.ToString()))
                            Next
                            tr.Append(tc)
                        Next
                        t.Append(tr)
                    Next
                    container.Append(t)
                End If
            Next
        End Sub

        Private Function ToParagraph(text As String) As OxW.Paragraph
            Dim p As New OxW.Paragraph()
            Dim parts = text.Split(PlainRender.PageNumberField)
            For i = 0 To parts.Length - 1
                Dim lines = parts(i).Replace(vbCrLf, vbLf).Split(ChrW(10))
                Dim run As New OxW.Run()
                For j = 0 To lines.Length - 1
                    If j > 0 Then run.Append(New OxW.Break())
                    run.Append(New OxW.Text(lines(j)) With {.Space = Ox.SpaceProcessingModeValues.Preserve})
                Next
                p.Append(run)
                If i < parts.Length - 1 Then p.Append(New OxW.SimpleField(New OxW.Run(New OxW.Text("1"))) With {.Instruction = " PAGE "})
            Next
            Return p
        End Function
    End Module

End Namespace

Namespace Aspose.Words.StandIn

    ''' <summary>A paragraph written by a DocumentBuilder.</summary>
    Public Class Paragraph
        Friend ReadOnly Text As New StringBuilder()
        Friend ReadOnly Images As New List(Of Sd.Bitmap)
        Public ReadOnly Property ParagraphFormat As New ParagraphFormat()
    End Class

    Public Class ParagraphFormat
        Public Property Alignment As ParagraphAlignment = ParagraphAlignment.Left
    End Class

    Public Class Font
        Public Property Name As String = "Times New Roman"
        Public Property Size As Double = 12
        Public Property Color As Sd.Color = Sd.Color.Empty
        Public Property Bold As Boolean
    End Class

    Public Class Border
        Public Property LineStyle As LineStyle = LineStyle.None
        Public Property Color As Sd.Color = Sd.Color.Empty
        Public Property LineWidth As Double
    End Class

    Public Class BorderCollection
        Public ReadOnly Property Top As New Border()
        Public ReadOnly Property Bottom As New Border()
        Public ReadOnly Property Left As New Border()
        Public ReadOnly Property Right As New Border()
    End Class

    Public Class CellFormat
        Public Property Width As Double = 100
        Public Property LeftPadding As Double
        Public Property RightPadding As Double
        Public Property TopPadding As Double
        Public Property BottomPadding As Double
        Public Property FitText As Boolean
        Public Property WrapText As Boolean = True
        Public Property VerticalAlignment As Tables.CellVerticalAlignment = Tables.CellVerticalAlignment.Top
        Public ReadOnly Property Borders As New BorderCollection()
    End Class

End Namespace

Namespace Aspose.Words.Tables

    Public Enum CellVerticalAlignment
        Top = 0
        Center = 1
    End Enum

    Public Enum TableStyleOptions
        RowBands = 2
    End Enum

    Public Class Table
        Private ReadOnly _Document As Document
        Public ReadOnly Property Rows As New List(Of Row)
        Public Property StyleIdentifier As StyleIdentifier
        Public Property StyleOptions As TableStyleOptions

        Friend Sub New(document As Document)
            _Document = document
        End Sub

        Public Sub SetBorders(lineStyle As LineStyle, lineWidth As Double, color As Sd.Color)
            For Each cell In Rows.SelectMany(Function(r) r.Cells)
                For Each b In {cell.CellFormat.Borders.Top, cell.CellFormat.Borders.Bottom, cell.CellFormat.Borders.Left, cell.CellFormat.Borders.Right}
                    b.LineStyle = lineStyle
                    b.LineWidth = lineWidth
                    b.Color = color
                Next
            Next
        End Sub

        ''' <summary>Tables written by a DocumentBuilder sit in the document's one section, not in a cell.</summary>
        Public Function GetAncestor(nodeType As NodeType) As Object
            If nodeType = NodeType.Section Then Return _Document.Section
            Return Nothing
        End Function
    End Class

    Public Class Row
        Public ReadOnly Property Cells As New List(Of Cell)
    End Class

    Public Class Cell
        Friend ReadOnly Paragraphs As New List(Of StandIn.Paragraph) From {New StandIn.Paragraph()}
        Public ReadOnly Property CellFormat As New StandIn.CellFormat()

        Friend ReadOnly Property LastParagraph As StandIn.Paragraph
            Get
                Return Paragraphs(Paragraphs.Count - 1)
            End Get
        End Property

        Friend ReadOnly Property Text As String
            Get
                Return String.Join(vbLf, Paragraphs.Select(Function(p) p.Text.ToString()))
            End Get
        End Property
    End Class

End Namespace

Namespace Aspose.Words.Saving

    Public MustInherit Class SaveOptions
        Friend MustOverride ReadOnly Property Format As SaveFormat
    End Class

    Public Class PdfSaveOptions
        Inherits SaveOptions
        Public Property EmbedFullFonts As Boolean
        Friend Overrides ReadOnly Property Format As SaveFormat
            Get
                Return SaveFormat.Pdf
            End Get
        End Property
    End Class

    Public Enum TiffCompression
        Lzw = 2
    End Enum

    Public Class ImageSaveOptions
        Inherits SaveOptions
        Private ReadOnly _Format As SaveFormat
        Public Property PageSet As PageSet
        Public Property TiffCompression As TiffCompression = TiffCompression.Lzw
        Public Property Resolution As Single = 96

        Public Sub New(saveFormat As SaveFormat)
            If saveFormat <> SaveFormat.Jpeg AndAlso saveFormat <> SaveFormat.Tiff Then Throw New ArgumentException("Not an image format: " & saveFormat.ToString())
            _Format = saveFormat
        End Sub

        Friend Overrides ReadOnly Property Format As SaveFormat
            Get
                Return _Format
            End Get
        End Property
    End Class

    Public Class PageRange
        Friend ReadOnly From As Integer
        Friend ReadOnly [To] As Integer
        Public Sub New(from As Integer, [to] As Integer)
            Me.From = from
            Me.To = [to]
        End Sub
    End Class

    Public Class PageSet
        Private ReadOnly _Ranges As PageRange()
        Public Sub New(ParamArray ranges As PageRange())
            _Ranges = ranges
        End Sub
        Friend Function Indexes(pageCount As Integer) As IEnumerable(Of Integer)
            Return _Ranges.SelectMany(Function(r) Enumerable.Range(r.From, Math.Max(0, Math.Min(r.To, pageCount - 1) - r.From + 1))).ToList()
        End Function
    End Class

    Public Class SaveOutputParameters
        Friend ReadOnly ContentType As String
        Friend Sub New(contentType As String)
            Me.ContentType = contentType
        End Sub
    End Class

End Namespace

Namespace Aspose.Words.Loading

    Public Class LoadOptions
        Public Property LoadFormat As LoadFormat = LoadFormat.Auto
    End Class

End Namespace

Namespace Aspose.Words.Fonts

    ''' <summary>Font sources are kept; the plain layout draws with one system sans-serif font.</summary>
    Public Class FontSettings
        Private _Sources As FontSourceBase() = {}
        Public Sub SetFontsSources(sources As FontSourceBase())
            _Sources = If(sources, New FontSourceBase() {})
        End Sub
    End Class

    Public MustInherit Class FontSourceBase
    End Class

    Public Class SystemFontSource
        Inherits FontSourceBase
    End Class

End Namespace

Namespace Aspose.Words.Fields

    Public Enum FieldUpdateCultureSource
        CurrentThread = 0
        FieldCode = 1
    End Enum

    Public Class FieldOptions
        Public Property FieldUpdateCultureSource As FieldUpdateCultureSource = FieldUpdateCultureSource.CurrentThread
    End Class

End Namespace

Namespace Aspose.Words.MailMerging

    Public Interface IFieldMergingCallback
        Sub FieldMerging(args As FieldMergingArgs)
    End Interface

    Public Class FieldMergingArgs
        Public ReadOnly Property FieldName As String
        Public ReadOnly Property FieldValue As Object
        ''' <summary>Text that replaces the field; Nothing keeps the value as merged.</summary>
        Public Property Text As String
        Friend Sub New(fieldName As String, fieldValue As Object)
            Me.FieldName = fieldName
            Me.FieldValue = fieldValue
        End Sub
    End Class

    ''' <summary>Mail merge on the .docx package through the Open XML SDK: MERGEFIELDs, simple and complex.</summary>
    Public Class MailMerge
        Private ReadOnly _Document As Document
        Public Property FieldMergingCallback As IFieldMergingCallback

        Friend Sub New(document As Document)
            _Document = document
        End Sub

        Public Function GetFieldNames() As String()
            If _Document.Package Is Nothing Then Return New String() {}
            Dim names As New List(Of String)
            Edit(False, Sub(root)
                            For Each field In FindFields(root)
                                names.Add(field.Name)
                            Next
                        End Sub)
            Return names.ToArray()
        End Function

        Public Sub Execute(fieldNames As String(), fieldValues As Object())
            If _Document.Package Is Nothing Then Return
            Dim values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            For i = 0 To Math.Min(fieldNames.Length, fieldValues.Length) - 1
                values(fieldNames(i)) = fieldValues(i)
            Next
            Edit(True, Sub(root) MergeInto(root, values))
        End Sub

        ''' <summary>Repeats the part between «TableStart:name» and «TableEnd:name» once per data row.</summary>
        Public Sub ExecuteWithRegions(table As DataTable)
            If _Document.Package Is Nothing OrElse table Is Nothing Then Return
            Edit(True, Sub(root)
                           Dim fields = FindFields(root)
                           Dim start = fields.FirstOrDefault(Function(f) f.Name.Equals("TableStart:" & table.TableName, StringComparison.OrdinalIgnoreCase))
                           Dim [end] = fields.FirstOrDefault(Function(f) f.Name.Equals("TableEnd:" & table.TableName, StringComparison.OrdinalIgnoreCase))
                           If start Is Nothing OrElse [end] Is Nothing Then Return
                           Dim first = RegionElement(start.Paragraph)
                           Dim last = RegionElement([end].Paragraph)
                           If first Is Nothing OrElse last Is Nothing OrElse first.Parent IsNot last.Parent Then Return
                           Dim region As New List(Of Ox.OpenXmlElement)
                           Dim el = first
                           Do
                               region.Add(el)
                               If el Is last Then Exit Do
                               el = el.NextSibling()
                           Loop While el IsNot Nothing
                           For Each dataRow As DataRow In table.Rows
                               Dim values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                               For Each column As DataColumn In table.Columns
                                   values(column.ColumnName) = dataRow(column)
                               Next
                               values("TableStart:" & table.TableName) = String.Empty
                               values("TableEnd:" & table.TableName) = String.Empty
                               For Each part In region
                                   Dim copy = part.CloneNode(True)
                                   MergeInto(copy, values)
                                   first.InsertBeforeSelf(copy)
                               Next
                           Next
                           For Each part In region
                               part.Remove()
                           Next
                       End Sub)
        End Sub

        Private Shared Function RegionElement(paragraph As Ox.OpenXmlElement) As Ox.OpenXmlElement
            Dim row = paragraph.Ancestors(Of OxW.TableRow)().FirstOrDefault()
            If row IsNot Nothing Then Return row
            Return paragraph
        End Function

        Private Sub Edit(write As Boolean, action As Action(Of Ox.OpenXmlElement))
            Using ms As New MemoryStream()
                ms.Write(_Document.Package, 0, _Document.Package.Length)
                ms.Position = 0
                Using doc = OxPkg.WordprocessingDocument.Open(ms, write)
                    Dim main = doc.MainDocumentPart
                    action(main.Document.Body)
                    For Each hp In main.HeaderParts
                        action(hp.Header)
                    Next
                    For Each fp In main.FooterParts
                        action(fp.Footer)
                    Next
                    If write Then
                        main.Document.Save()
                        For Each hp In main.HeaderParts
                            hp.Header.Save()
                        Next
                        For Each fp In main.FooterParts
                            fp.Footer.Save()
                        Next
                    End If
                End Using
                If write Then _Document.Package = ms.ToArray()
            End Using
        End Sub

        Private Class FoundField
            Public Name As String
            Public Paragraph As Ox.OpenXmlElement
            Public Elements As New List(Of Ox.OpenXmlElement)
        End Class

        Private Shared Function MergeFieldName(instruction As String) As String
            Dim m = RegularExpressions.Regex.Match(If(instruction, String.Empty), "^\s*MERGEFIELD\s+(""([^""]+)""|(\S+))", RegularExpressions.RegexOptions.IgnoreCase)
            If Not m.Success Then Return Nothing
            Return If(m.Groups(2).Success, m.Groups(2).Value, m.Groups(3).Value)
        End Function

        ''' <summary>MERGEFIELDs in document order: w:fldSimple, and runs from fldChar begin to end in one paragraph.</summary>
        Private Shared Function FindFields(root As Ox.OpenXmlElement) As List(Of FoundField)
            Dim found As New List(Of FoundField)
            Dim paragraphs = root.Descendants(Of OxW.Paragraph)().ToList()
            If TypeOf root Is OxW.Paragraph Then paragraphs.Insert(0, DirectCast(root, OxW.Paragraph))
            For Each paragraph In paragraphs
                For Each simple In paragraph.Elements(Of OxW.SimpleField)()
                    Dim name = MergeFieldName(simple.Instruction?.Value)
                    If name IsNot Nothing Then found.Add(New FoundField With {.Name = name, .Paragraph = paragraph, .Elements = New List(Of Ox.OpenXmlElement) From {simple}})
                Next
                Dim current As FoundField = Nothing
                Dim code As StringBuilder = Nothing
                For Each run In paragraph.Elements(Of OxW.Run)().ToList()
                    Dim fc = run.GetFirstChild(Of OxW.FieldChar)()
                    If fc IsNot Nothing AndAlso fc.FieldCharType IsNot Nothing AndAlso fc.FieldCharType.Value = OxW.FieldCharValues.Begin Then
                        current = New FoundField With {.Paragraph = paragraph}
                        code = New StringBuilder()
                    End If
                    If current Is Nothing Then Continue For
                    current.Elements.Add(run)
                    For Each codePart In run.Elements(Of OxW.FieldCode)()
                        code.Append(codePart.Text)
                    Next
                    If fc IsNot Nothing AndAlso fc.FieldCharType IsNot Nothing AndAlso fc.FieldCharType.Value = OxW.FieldCharValues.End Then
                        current.Name = MergeFieldName(code.ToString())
                        If current.Name IsNot Nothing Then found.Add(current)
                        current = Nothing
                    End If
                Next
            Next
            Return found
        End Function

        Private Sub MergeInto(root As Ox.OpenXmlElement, values As Dictionary(Of String, Object))
            For Each field In FindFields(root)
                If Not values.ContainsKey(field.Name) Then Continue For
                Dim value = values(field.Name)
                Dim text = If(value Is Nothing OrElse IsDBNull(value), String.Empty, Convert.ToString(value))
                If FieldMergingCallback IsNot Nothing Then
                    Dim args As New FieldMergingArgs(field.Name, value)
                    FieldMergingCallback.FieldMerging(args)
                    If args.Text IsNot Nothing Then text = args.Text
                End If
                Dim props = field.Elements.OfType(Of OxW.Run)().Select(Function(r) r.RunProperties).FirstOrDefault(Function(p) p IsNot Nothing)
                Dim run As New OxW.Run()
                If props IsNot Nothing Then run.Append(props.CloneNode(True))
                run.Append(New OxW.Text(text) With {.Space = Ox.SpaceProcessingModeValues.Preserve})
                field.Elements(0).InsertBeforeSelf(run)
                For Each el In field.Elements
                    el.Remove()
                Next
            Next
        End Sub
    End Class

End Namespace
