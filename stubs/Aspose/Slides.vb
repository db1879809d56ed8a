' Stand-in for Aspose.Slides (the PowerPoint library): Presentation, slide images and PDF/TIFF export
' as the GartaNia parts call them. .pptx/.pptm slides are read by the Open XML SDK (their text, in
' order); export is a plain text page per slide drawn by PDFsharp and System.Drawing. Binary .ppt
' files are not read.

Namespace Aspose.Slides

    Public Class License
        Public Sub SetLicense(licenseName As String)
            LicenseCheck.Refuse("Aspose.Slides", licenseName)
        End Sub
    End Class

    ' ImageFormat sits in a module so that a file importing both this namespace and System.Drawing.Imaging
    ' still finds System.Drawing.Imaging.ImageFormat, while Aspose.Slides.ImageFormat names this one.
    Public Module SlideImageFormats
        Public Enum ImageFormat
            Png = 0
            Jpeg = 1
        End Enum
    End Module

    Public Interface IImage
        Inherits IDisposable
        Sub Save(stream As Stream, format As ImageFormat)
    End Interface

    Public Class Presentation
        Implements IDisposable

        Public ReadOnly Property Slides As New StandIn.SlideCollection()

        Public Sub New(fileName As String)
            Load(File.ReadAllBytes(fileName))
        End Sub

        Public Sub New(stream As Stream)
            Load(PlainRender.ReadAll(stream))
        End Sub

        Private Sub Load(bytes As Byte())
            If bytes.Length < 2 OrElse bytes(0) <> AscW("P"c) OrElse bytes(1) <> AscW("K"c) Then
                Throw New NotSupportedException("Binary PowerPoint 97-2003 presentations are not read by this stand-in.")
            End If
            Using ms As New MemoryStream(bytes, False)
                Using doc = OxPkg.PresentationDocument.Open(ms, False)
                    Dim part = doc.PresentationPart
                    Dim width = PlainRender.A4Height, height = PlainRender.A4Width
                    Dim size = part.Presentation.SlideSize
                    If size IsNot Nothing AndAlso size.Cx IsNot Nothing AndAlso size.Cy IsNot Nothing Then
                        width = size.Cx.Value / 12700.0
                        height = size.Cy.Value / 12700.0
                    End If
                    Dim ids = part.Presentation.SlideIdList
                    If ids Is Nothing Then Return
                    For Each id In ids.Elements(Of DocumentFormat.OpenXml.Presentation.SlideId)()
                        Dim slidePart = TryCast(part.GetPartById(id.RelationshipId.Value), OxPkg.SlidePart)
                        If slidePart Is Nothing Then Continue For
                        Dim lines = slidePart.Slide.Descendants(Of OxA.Paragraph)().Select(Function(p) String.Concat(p.Descendants(Of OxA.Text)().Select(Function(t) t.Text))).ToList()
                        Slides.Add(New StandIn.Slide(lines, width, height))
                    Next
                End Using
            End Using
        End Sub

        Friend Function Pages() As List(Of PlainPage)
            Return Slides.Select(Function(s) s.Page()).ToList()
        End Function

        Public Sub Save(fileName As String, format As Export.SaveFormat)
            Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                Save(fs, format)
            End Using
        End Sub

        Public Sub Save(fileName As String, format As Export.SaveFormat, options As Export.TiffOptions)
            Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                If format = Export.SaveFormat.Tiff Then
                    PlainRender.SavePagesAsImages(NonEmpty(Pages()), fs, SdI.ImageFormat.Tiff, If(options Is Nothing, 96, options.DpiX))
                Else
                    Save(fs, format)
                End If
            End Using
        End Sub

        Public Sub Save(stream As Stream, format As Export.SaveFormat)
            If format = Export.SaveFormat.Tiff Then
                PlainRender.SavePagesAsImages(NonEmpty(Pages()), stream, SdI.ImageFormat.Tiff, 96)
            Else
                PlainRender.WritePdf(NonEmpty(Pages()), stream)
            End If
        End Sub

        Private Shared Function NonEmpty(pages As List(Of PlainPage)) As List(Of PlainPage)
            If pages.Count = 0 Then pages.Add(New PlainPage() With {.Width = PlainRender.A4Height, .Height = PlainRender.A4Width})
            Return pages
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace

Namespace Aspose.Slides.StandIn

    Public Class SlideCollection
        Inherits List(Of Slide)
    End Class

    ''' <summary>One slide: its text paragraphs and its size in points.</summary>
    Public Class Slide
        Private ReadOnly _Lines As List(Of String)
        Private ReadOnly _Width As Double
        Private ReadOnly _Height As Double

        Friend Sub New(lines As List(Of String), width As Double, height As Double)
            _Lines = lines
            _Width = width
            _Height = height
        End Sub

        Friend Function Page() As PlainPage
            Dim result As New PlainPage With {.Width = _Width, .Height = _Height}
            Dim chars = PlainRender.CharsPerLine(_Width)
            result.Lines.AddRange(_Lines.SelectMany(Function(l) PlainRender.Wrap(l, chars)).Take(PlainRender.LinesPerPage(_Height)))
            Return result
        End Function

        ''' <summary>The slide drawn at 72 dpi times the scale.</summary>
        Public Function GetImage(scaleX As Single, scaleY As Single) As IImage
            Return New SlideImage(PlainRender.DrawPage(Page(), 1, CInt(72 * Math.Max(scaleX, scaleY))))
        End Function
    End Class

    Friend Class SlideImage
        Implements IImage
        Private ReadOnly _Bitmap As Sd.Bitmap
        Friend Sub New(bitmap As Sd.Bitmap)
            _Bitmap = bitmap
        End Sub
        Public Sub Save(stream As Stream, format As ImageFormat) Implements IImage.Save
            _Bitmap.Save(stream, If(format = ImageFormat.Jpeg, SdI.ImageFormat.Jpeg, SdI.ImageFormat.Png))
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            _Bitmap.Dispose()
        End Sub
    End Class

End Namespace

Namespace Aspose.Slides.Export

    Public Enum SaveFormat
        Pdf = 2
        Tiff = 4
    End Enum

    Public Enum TiffCompressionTypes
        [Default] = 0
        LZW = 2
    End Enum

    Public Class TiffOptions
        Public Property CompressionType As TiffCompressionTypes = TiffCompressionTypes.Default
        Public Property DpiX As Integer = 96
        Public Property DpiY As Integer = 96
    End Class

End Namespace
