' Stand-in for Aspose.Diagram (the Visio library): Diagram load and PDF/TIFF save as the GartaNia parts
' call them. .vsdx packages and .vdx/.vsx XML drawings are read for the text of each page; each page is
' written as a plain text page by PDFsharp or System.Drawing. Binary .vsd/.vss files are not read.

Namespace Aspose.Diagram

    Public Class License
        Public Sub SetLicense(licenseName As String)
            LicenseCheck.Refuse("Aspose.Diagram", licenseName)
        End Sub
    End Class

    Public Enum LoadFileFormat
        Vsd = 0
        Vdx = 1
        Vss = 2
        Vsx = 4
        Vsdx = 6
    End Enum

    Public Enum SaveFileFormat
        Pdf = 1
        TIFF = 6
    End Enum

    Public Class Diagram
        Private ReadOnly _Pages As New List(Of List(Of String))

        Public Sub New(fileName As String)
            Load(File.ReadAllBytes(fileName))
        End Sub

        Public Sub New(fileName As String, format As LoadFileFormat)
            Load(File.ReadAllBytes(fileName))
        End Sub

        Public Sub New(stream As Stream, format As LoadFileFormat)
            Load(PlainRender.ReadAll(stream))
        End Sub

        ''' <summary>By content: a zip package (.vsdx) or an XML drawing (.vdx/.vsx); others are refused.</summary>
        Private Sub Load(bytes As Byte())
            If bytes.Length >= 2 AndAlso bytes(0) = AscW("P"c) AndAlso bytes(1) = AscW("K"c) Then
                Using zip As New IO.Compression.ZipArchive(New MemoryStream(bytes, False), IO.Compression.ZipArchiveMode.Read)
                    Dim pages = zip.Entries.Where(Function(e) RegularExpressions.Regex.IsMatch(e.FullName, "^visio/pages/page\d+\.xml$", RegularExpressions.RegexOptions.IgnoreCase)).
                        OrderBy(Function(e) Integer.Parse(RegularExpressions.Regex.Match(e.Name, "\d+").Value)).ToList()
                    For Each entry In pages
                        Using s = entry.Open()
                            _Pages.Add(Texts(XDocument.Load(s).Root))
                        End Using
                    Next
                End Using
            Else
                Dim doc As XDocument
                Try
                    doc = XDocument.Load(New MemoryStream(bytes, False))
                Catch ex As Xml.XmlException
                    Throw New NotSupportedException("Binary Visio drawings (.vsd/.vss) are not read by this stand-in.", ex)
                End Try
                Dim pages = doc.Descendants().Where(Function(e) e.Name.LocalName = "Page").ToList()
                If pages.Count = 0 Then
                    _Pages.Add(Texts(doc.Root))
                Else
                    For Each page In pages
                        _Pages.Add(Texts(page))
                    Next
                End If
            End If
        End Sub

        Private Shared Function Texts(root As XElement) As List(Of String)
            Return root.Descendants().Where(Function(e) e.Name.LocalName = "Text").Select(Function(e) String.Concat(e.DescendantNodes().OfType(Of XText)().Select(Function(t) t.Value)).Trim()).Where(Function(t) t.Length > 0).ToList()
        End Function

        Private Function Layout() As List(Of PlainPage)
            Dim result = _Pages.SelectMany(Function(lines) PlainRender.Paginate(lines, PlainRender.A4Height, PlainRender.A4Width)).ToList()
            If result.Count = 0 Then result.Add(New PlainPage() With {.Width = PlainRender.A4Height, .Height = PlainRender.A4Width})
            Return result
        End Function

        Public Sub Save(fileName As String, format As SaveFileFormat)
            Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                Save(fs, format)
            End Using
        End Sub

        Public Sub Save(stream As Stream, format As SaveFileFormat)
            If format = SaveFileFormat.TIFF Then
                PlainRender.SavePagesAsImages(Layout(), stream, SdI.ImageFormat.Tiff, 96)
            Else
                PlainRender.WritePdf(Layout(), stream)
            End If
        End Sub
    End Class

End Namespace
