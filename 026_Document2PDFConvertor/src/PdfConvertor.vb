' Turns office documents, mail messages, diagrams, project plans, CAD drawings and raster images
' into PDF through the Aspose libraries, either as a file on disk or as in-memory bytes or a
' stream. The file path entry GetPdfDocument picks a converter from the lowercased extension, and
' image files go through InsertImageIntoPdf and AddImagePageToPdf, which put each image or TIFF
' frame on its own zero-margin page. Shared static flags record which library licenses have
' already been applied, and every method reads and sets them. Mail messages are rendered to MHTML,
' reloaded by Aspose.Words and saved as PDF, with dates shifted by
' GetMailMessageDanishTimeZoneOffset. ConvertPdfToPDFUA and AddPdfTitle post-process PDFs that
' already exist.
Imports Aspose.Cells
Imports Aspose.Pdf
Imports Aspose.Words
Imports Aspose.Words.Saving
Imports System.IO
Imports System.Threading
Imports Aspose.Pdf.Operators
Imports System.Drawing
Imports System.Drawing.Imaging
Imports Aspose.Email
Imports GartaNia.Fundamentals.Model
Imports Aspose.Diagram
Imports Aspose.Slides
Imports Aspose.Tasks
Imports System.Text
Imports Aspose.Words.Loading
Imports GartaNia.Fundamentals
Imports Aspose.CAD

Public Class PdfConvertor
    ''' <summary>
    ''' Exposes the extension list from the model's Document type; the Select Case branches below
    ''' keep their own lists, so changing this property does not change which extensions actually
    ''' convert.
    ''' </summary>
    Public Shared Property SupportedFormats As String() = GartaNia.Fundamentals.Model.Document.AllowedToConvertToPdf
    ''' <summary>
    ''' Each flag turns True only after its library's SetLicense call returns, so later calls skip
    ''' reloading the license file; if SetLicense throws, the flag stays False and the next call
    ''' tries again. The flags are shared by all callers and are never reset.
    ''' </summary>
    Private Shared EmailLicenseSet As Boolean = False
    Private Shared VsdLicenseLicenseSet As Boolean = False
    Private Shared MppLicenseLicenseSet As Boolean = False
    Private Shared PdfLicenseLicenseSet As Boolean = False
    Private Shared WordsLicenseLicenseSet As Boolean = False
    Private Shared XlLicenseLicenseSet As Boolean = False

    ''' <summary>
    ''' Replaces the extension with .pdf in the same folder without touching the disk, e.g.
    ''' C:\in\report.docx gives C:\in\report.pdf.
    ''' </summary>
    Public Shared Function GetPdfDocumentPath(ByVal fileName As String) As String
        Dim extension As String = Path.GetExtension(fileName)
        Dim directory = Path.GetDirectoryName(fileName)
        Dim filenameNoExt = Path.GetFileNameWithoutExtension(fileName)
        Return Path.Combine(directory, filenameNoExt & ".pdf")


    End Function
    ''' <summary>
    ''' Same as passing writeHeader False, so converted mail messages get no header block.
    ''' </summary>
    Public Shared Function GetPdfDocument(ByVal fileName As String) As String
        Return GetPdfDocument(fileName, False)
    End Function

    ''' <summary>
    ''' Derives the target the same way as GetPdfDocumentPath. Two sources that differ only in
    ''' extension, such as a.doc and a.docx, map to the same a.pdf, and whichever converts first
    ''' wins, because the three-argument overload returns an existing target unchanged.
    ''' </summary>
    Public Shared Function GetPdfDocument(ByVal fileName As String, ByVal writeHeader As Boolean) As String

        If String.IsNullOrEmpty(fileName) Then
            Return String.Empty
        End If

        Dim directory = Path.GetDirectoryName(fileName)
        Dim filenameNoExt = Path.GetFileNameWithoutExtension(fileName)
        Dim pdfPath = Path.Combine(directory, filenameNoExt & ".pdf")

        Return GetPdfDocument(fileName, pdfPath, writeHeader)
    End Function

    ''' <summary>
    ''' Writes an image file to pdfPath as a PDF. Exceptions are caught here and not rethrown; a
    ''' failure leaves no file at pdfPath, which is the caller's only failure signal.
    ''' </summary>
    Public Shared Sub InsertImageIntoPdf(ByVal fileName As String, ByRef pdfPath As String)
        ' The license is applied before the Aspose.Pdf document is created, and only once per
        ' process thanks to the shared flag.
        If Not PdfLicenseLicenseSet Then
            Dim pdflicense As Aspose.Pdf.License = New Aspose.Pdf.License()
            pdflicense.SetLicense("Aspose.Total.lic")
            PdfLicenseLicenseSet = True
        End If

        ' Created before the Try so the Catch can dispose it when reading or saving fails.
        Dim doc As Aspose.Pdf.Document = New Aspose.Pdf.Document()
        Dim fs As FileStream = Nothing
        Dim ms As MemoryStream = Nothing
        Dim multiPageImage As Bitmap = Nothing
        Try
            ' The whole file is copied into a MemoryStream; both the Bitmap and the PDF image
            ' resource read from that copy.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            Dim data(fs.Length) As Byte
            fs.Read(data, 0, fs.Length)
            ms = New MemoryStream(data)

            ' The extension test is case-insensitive. Only .tif and .tiff are split into frames;
            ' every other image format becomes exactly one page.
            If fileName.ToLower.EndsWith(".tif") OrElse fileName.ToLower.EndsWith(".tiff") Then
                multiPageImage = New Bitmap(ms)
                ' Each TIFF page frame is re-encoded as a single-frame TIFF and handed on
                ' separately, so a three-page TIFF yields three PDF pages in the same order.
                For index As Integer = 0 To multiPageImage.GetFrameCount(FrameDimension.Page) - 1 Step 1
                    multiPageImage.SelectActiveFrame(FrameDimension.Page, index)
                    Using singlePageImageStream = New MemoryStream
                        multiPageImage.Save(singlePageImageStream, ImageFormat.Tiff)
                        ' Save leaves the stream positioned at its end; rewinding lets
                        ' AddImagePageToPdf read the frame from its first byte.
                        singlePageImageStream.Position = 0
                        AddImagePageToPdf(doc, singlePageImageStream)
                    End Using
                Next
            Else
                AddImagePageToPdf(doc, ms)
            End If

            ' Saved before any stream below is closed, because the pages' image resources were
            ' added from those streams.
            doc.Save(pdfPath)

            If multiPageImage IsNot Nothing Then
                multiPageImage.Dispose()
                multiPageImage = Nothing
            End If

            ms.Close()
            ms.Dispose()

            fs.Close()
            fs.Dispose()

        Catch ex As Exception
            ' On any failure the objects created so far are released, pdfPath is deleted so no
            ' partial output stays behind, and the exception is swallowed. The caller detects
            ' failure only by the missing file.
            If multiPageImage IsNot Nothing Then
                multiPageImage.Dispose()
            End If
            doc.Dispose()
            Functions.File.DeleteFile(pdfPath)
            If ms IsNot Nothing Then
                ms.Close()
                ms.Dispose()
            End If
            If fs IsNot Nothing Then
                fs.Close()
                fs.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Appends one zero-margin page, swaps it to landscape for wide images, shrinks the image
    ''' dimensions to fit, then draws the stream as an image XObject anchored to the page's top-left
    ''' corner.
    ''' </summary>
    Private Shared Sub AddImagePageToPdf(ByVal pdfDocument As Aspose.Pdf.Document, ByVal page As MemoryStream)
        Using currentPageImageBitmap As Bitmap = New Bitmap(page)

            Dim pdfPage As Aspose.Pdf.Page = pdfDocument.Pages.Add()
            pdfPage.PageInfo.Margin.Bottom = 0
            pdfPage.PageInfo.Margin.Top = 0
            pdfPage.PageInfo.Margin.Left = 0
            pdfPage.PageInfo.Margin.Right = 0

            Dim imageWidth As Double = currentPageImageBitmap.Width
            Dim imageHeight As Double = currentPageImageBitmap.Height
            Dim scaleFactor As Double = 1

            ' page should be rotated if image is squared
            If currentPageImageBitmap.Width > pdfPage.PageInfo.Width AndAlso currentPageImageBitmap.Size.Width > currentPageImageBitmap.Size.Height Then
                ' Reached only when the bitmap is wider than the page and also wider than tall, so
                ' a square bitmap never swaps. The swap happens before the fit checks below, so
                ' they use the new width and height.
                pdfPage.SetPageSize(pdfPage.PageInfo.Height, pdfPage.PageInfo.Width)
            End If

            ' Bitmap pixel sizes are compared directly with page units. With a 600 x 800 page and
            ' a 500 x 2000 image, only the height overflows: the factor is 800 / 2000 = 0.4,
            ' giving 200 x 800. The loop runs at most twice, because after a width pass the width
            ' equals the page width, and a following height pass can only shrink it further.
            Dim imageExeedsPageWidth = currentPageImageBitmap.Width > pdfPage.PageInfo.Width
            Dim imageExeedsPageHeight = currentPageImageBitmap.Height > pdfPage.PageInfo.Height
            While imageExeedsPageWidth OrElse imageExeedsPageHeight
                If imageExeedsPageWidth Then
                    scaleFactor = pdfPage.PageInfo.Width / imageWidth
                    imageWidth = pdfPage.PageInfo.Width
                    imageHeight = imageHeight * scaleFactor
                ElseIf imageExeedsPageHeight Then
                    scaleFactor = pdfPage.PageInfo.Height / imageHeight
                    imageHeight = pdfPage.PageInfo.Height
                    imageWidth = imageWidth * scaleFactor
                End If

                imageExeedsPageWidth = imageWidth > pdfPage.PageInfo.Width
                imageExeedsPageHeight = imageHeight > pdfPage.PageInfo.Height
            End While

            ' Corner coordinates are rounded to whole units. With a 600 x 800 page and a fitted
            ' 600 x 450 image, y = 350, so the rectangle spans (0,350) to (600,800) and the image
            ' touches the top edge.
            Dim x As Integer = 0 ' left
            Dim y As Integer = pdfPage.PageInfo.Height - imageHeight ' top
            Dim width As Integer = imageWidth
            Dim height As Integer = pdfPage.PageInfo.Height
            ' Resources.Images is indexed from 1, so looking it up by Count below returns the
            ' image just added here.
            pdfPage.Resources.Images.Add(page)
            ' Saving and later restoring the graphics state confines the transform to this image,
            ' so later content on the page is not scaled.
            pdfPage.Contents.Add(New Aspose.Pdf.Operators.GSave())

            Dim rectangle As Aspose.Pdf.Rectangle = New Aspose.Pdf.Rectangle(x, y, width, height, True)
            ' An image XObject is painted into a 1 x 1 unit square; this matrix scales that square
            ' to the rectangle's width and height and moves it to its lower-left corner, e.g. [600
            ' 0 0 450 0 350] for the example above.
            Dim matrix As Aspose.Pdf.Matrix = New Aspose.Pdf.Matrix(New Double() {rectangle.URX - rectangle.LLX, 0, 0, rectangle.URY - rectangle.LLY, rectangle.LLX, rectangle.LLY})

            pdfPage.Contents.Add(New Aspose.Pdf.Operators.ConcatenateMatrix(matrix))
            Dim ximage As Aspose.Pdf.XImage = pdfPage.Resources.Images(pdfPage.Resources.Images.Count)
            ' Paints the named XObject through the transform set just before.
            pdfPage.Contents.Add(New Aspose.Pdf.Operators.[Do](ximage.Name))
            ' restore previous graphics state
            pdfPage.Contents.Add(New Aspose.Pdf.Operators.GRestore())
        End Using
    End Sub

    ''' <summary>
    ''' Inserts a new page at pageIndex in a document the caller owns, fits and places the image
    ''' with the same rules as AddImagePageToPdf, and returns that page. Exceptions propagate, and
    ''' the page is inserted before the file is opened, so a failed read still leaves an empty page
    ''' in the document.
    ''' </summary>
    Public Shared Function GetPdfPageFromImage(ByVal document As Aspose.Pdf.Document, ByVal fileName As String, ByVal pageIndex As Integer, ByVal jpgQuality As Integer) As Aspose.Pdf.Page
        Dim pdfPage As Aspose.Pdf.Page = document.Pages.Insert(pageIndex) 'Insert page before page with pageIndex
        pdfPage.PageInfo.Margin.Bottom = 0
        pdfPage.PageInfo.Margin.Top = 0
        pdfPage.PageInfo.Margin.Left = 0
        pdfPage.PageInfo.Margin.Right = 0

        Dim fs As FileStream = Nothing
        Dim ms As MemoryStream = Nothing
        Dim currentPageImageBitmap As Bitmap = Nothing
        Try
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            Dim data(fs.Length) As Byte
            fs.Read(data, 0, fs.Length)
            ms = New MemoryStream(data)
            currentPageImageBitmap = New Bitmap(ms)


            Dim imageWidth As Double = currentPageImageBitmap.Width
            Dim imageHeight As Double = currentPageImageBitmap.Height
            Dim scaleFactor As Double = 1

            ' page should be rotated if image is squared
            If currentPageImageBitmap.Width > pdfPage.PageInfo.Width AndAlso currentPageImageBitmap.Size.Width > currentPageImageBitmap.Size.Height Then
                pdfPage.SetPageSize(pdfPage.PageInfo.Height, pdfPage.PageInfo.Width)
            End If

            Dim imageExeedsPageWidth = currentPageImageBitmap.Width > pdfPage.PageInfo.Width
            Dim imageExeedsPageHeight = currentPageImageBitmap.Height > pdfPage.PageInfo.Height
            While imageExeedsPageWidth OrElse imageExeedsPageHeight
                If imageExeedsPageWidth Then
                    scaleFactor = pdfPage.PageInfo.Width / imageWidth
                    imageWidth = pdfPage.PageInfo.Width
                    imageHeight = imageHeight * scaleFactor
                ElseIf imageExeedsPageHeight Then
                    scaleFactor = pdfPage.PageInfo.Height / imageHeight
                    imageHeight = pdfPage.PageInfo.Height
                    imageWidth = imageWidth * scaleFactor
                End If

                imageExeedsPageWidth = imageWidth > pdfPage.PageInfo.Width
                imageExeedsPageHeight = imageHeight > pdfPage.PageInfo.Height
            End While

            Dim x As Integer = 0 ' left
            Dim y As Integer = pdfPage.PageInfo.Height - imageHeight ' top
            Dim width As Integer = imageWidth
            Dim height As Integer = pdfPage.PageInfo.Height
            ' The earlier Read left the FileStream at its end. Rewinding lets the image resource
            ' be built from the file stream itself, with jpgQuality passed through to Aspose.
            fs.Position = 0
            pdfPage.Resources.Images.Add(fs, jpgQuality)
            pdfPage.Contents.Add(New Aspose.Pdf.Operators.GSave())

            Dim rectangle As Aspose.Pdf.Rectangle = New Aspose.Pdf.Rectangle(x, y, width, height, True)
            Dim matrix As Aspose.Pdf.Matrix = New Aspose.Pdf.Matrix(New Double() {rectangle.URX - rectangle.LLX, 0, 0, rectangle.URY - rectangle.LLY, rectangle.LLX, rectangle.LLY})

            pdfPage.Contents.Add(New Aspose.Pdf.Operators.ConcatenateMatrix(matrix))
            Dim ximage As Aspose.Pdf.XImage = pdfPage.Resources.Images(pdfPage.Resources.Images.Count)
            pdfPage.Contents.Add(New Aspose.Pdf.Operators.[Do](ximage.Name))
            ' restore previous graphics state
            pdfPage.Contents.Add(New Aspose.Pdf.Operators.GRestore())
        Finally
            ' Runs on success and failure alike and releases the bitmap, the memory copy and the
            ' file handle after the page content has been built.
            If currentPageImageBitmap IsNot Nothing Then
                currentPageImageBitmap.Dispose()
            End If
            If ms IsNot Nothing Then
                ms.Close()
                ms.Dispose()
            End If
            If fs IsNot Nothing Then
                fs.Close()
                fs.Dispose()
            End If
        End Try

        Return pdfPage
    End Function

    ''' <summary>
    ''' Looks up the Windows zone id W. Europe Standard Time; FindSystemTimeZoneById throws if that
    ''' id is absent. During daylight time it returns the date's adjusted offset, otherwise the base
    ''' offset, so with a +01:00 base a July date gives +02:00 and a January date gives +01:00.
    ''' </summary>
    Public Shared Function GetMailMessageDanishTimeZoneOffset(ByVal dateTime As System.DateTime) As TimeSpan
        Dim DanishTimeZone As System.TimeZoneInfo = System.TimeZoneInfo.FindSystemTimeZoneById("W. Europe Standard Time")
        If (DanishTimeZone.IsDaylightSavingTime(dateTime)) Then
            Return DanishTimeZone.GetUtcOffset(dateTime)
        Else
            Return DanishTimeZone.BaseUtcOffset
        End If

    End Function

    ''' <summary>
    ''' Converts fileName to a PDF at pdfPath, choosing the converter by extension. Returns pdfPath
    ''' on success. Returns String.Empty for empty arguments, an unsupported extension, an image
    ''' that produced no PDF, or an IOException.
    ''' </summary>
    Public Shared Function GetPdfDocument(ByVal fileName As String, ByVal pdfPath As String, ByVal writeHeader As Boolean) As String


        ' Both paths must be non-empty; nothing is logged or converted otherwise.
        If String.IsNullOrEmpty(fileName) OrElse String.IsNullOrEmpty(pdfPath) Then Return String.Empty

        ' Debug tracing sits in its own Try with an empty Catch, so a tracing error never affects
        ' the conversion. It records the source, the target and the current call stack when
        ' Debug_CheckExistsDebugFile reports true for that file name.
        Try
            If Model.General.Debug_CheckExistsDebugFile("DEBUG_110739.txt") Then
                Dim debugSb As New StringBuilder
                debugSb.AppendLine("~~~~~~~~~~ PdfConveror.GetPdfDocument ~~~~~~~~~~")
                debugSb.AppendLine($"fileName: {fileName}")
                If Not String.IsNullOrEmpty(pdfPath) Then debugSb.AppendLine($"pdfPath (at start): {pdfPath}") Else debugSb.AppendLine($"pdfPath (at start): Is null")
                Dim st2 As String = Environment.StackTrace
                debugSb.AppendLine($"+++++++++++{vbNewLine}{st2}")
                Debug_Track(debugSb.ToString)
            End If

        Catch ex As Exception

        End Try

        Dim ext As String = Path.GetExtension(fileName).ToLower

        ' An existing file at pdfPath is returned as is, whatever its age or source, so it must be
        ' deleted to force a fresh conversion.
        If Functions.File.FileExists(pdfPath) Then Return pdfPath

        Try
            Select Case ext.ToLower
                ' The Words branch covers Word, RTF and OpenDocument text, and it is the only
                ' branch that sets field culture and font options.
                Case ".docx", ".docm", ".doc", ".rtf", ".odt"
                    If Not WordsLicenseLicenseSet Then
                        Dim license As Aspose.Words.License = New Aspose.Words.License()
                        license.SetLicense("Aspose.Total.lic")
                        WordsLicenseLicenseSet = True
                    End If

                    Dim newDoc As Aspose.Words.Document = New Aspose.Words.Document(fileName)
                    ' Fields that get updated during conversion take their culture from the field
                    ' code rather than from the current thread.
                    newDoc.FieldOptions.FieldUpdateCultureSource = Aspose.Words.Fields.FieldUpdateCultureSource.FieldCode

                    ' A new FontSettings limited to SystemFontSource means only fonts installed on
                    ' the machine are used for rendering.
                    newDoc.FontSettings = New Aspose.Words.Fonts.FontSettings()
                    newDoc.FontSettings.SetFontsSources(New Aspose.Words.Fonts.FontSourceBase() {New Aspose.Words.Fonts.SystemFontSource()})

                    Dim saveOptions As Aspose.Words.Saving.PdfSaveOptions = New Aspose.Words.Saving.PdfSaveOptions()
                    ' Whole font files are embedded instead of subsets, which makes the output
                    ' larger.
                    saveOptions.EmbedFullFonts = True
                    newDoc.Save(pdfPath, saveOptions)

                    Return pdfPath

                ' Handles both .msg and .eml. The message is written to MHTML in memory, reloaded
                ' by Aspose.Words as Mhtml, and saved as PDF.
                Case ".msg", ".eml"

                    If Not EmailLicenseSet Then
                        Dim license As Aspose.Email.License = New Aspose.Email.License()
                        license.SetLicense("Aspose.Total.lic")
                        EmailLicenseSet = True
                    End If

                    Dim msg As Aspose.Email.MailMessage = Aspose.Email.MailMessage.Load(fileName)
                    ' Sets the message's TimeZoneOffset from the offset computed for its own date,
                    ' so the rendered dates follow that zone.
                    msg.TimeZoneOffset = GetMailMessageDanishTimeZoneOffset(msg.Date)
                    Dim ms As MemoryStream = New System.IO.MemoryStream()
                    Dim opt As Aspose.Email.MhtSaveOptions = New Aspose.Email.MhtSaveOptions()
                    ' Both branches save the same way; the only difference is that WriteHeader
                    ' adds the header block to the MHTML.
                    If writeHeader Then
                        opt.MhtFormatOptions = Aspose.Email.MhtFormatOptions.WriteHeader
                        msg.Save(ms, opt)
                    Else
                        msg.Save(ms, opt)
                    End If

                    Dim loadOptions As Aspose.Words.Loading.LoadOptions = New Aspose.Words.Loading.LoadOptions()
                    loadOptions.LoadFormat = Aspose.Words.LoadFormat.Mhtml
                    Dim newDoc As Aspose.Words.Document = New Aspose.Words.Document(ms, loadOptions)
                    Dim saveOptions As Aspose.Words.Saving.PdfSaveOptions = New Aspose.Words.Saving.PdfSaveOptions()
                    newDoc.Save(pdfPath, saveOptions)

                    Return pdfPath

                ' Clears the print area of the active sheet only, so that sheet renders its whole
                ' content while other sheets keep their print areas; OnePagePerSheet puts each
                ' sheet on one PDF page.
                Case ".xlsx", ".xlsm", ".xls"

                    If Not XlLicenseLicenseSet Then
                        Dim license As Aspose.Cells.License = New Aspose.Cells.License()
                        license.SetLicense("Aspose.Total.lic")
                        XlLicenseLicenseSet = True
                    End If


                    Dim workbook As Aspose.Cells.Workbook = New Aspose.Cells.Workbook(fileName)
                    ' Guards against a workbook with no sheets or with no active index before
                    ' indexing Worksheets.
                    If (workbook.Worksheets.Count > 0 AndAlso workbook.Worksheets.ActiveSheetIndex >= 0) Then
                        workbook.Worksheets.Item(workbook.Worksheets.ActiveSheetIndex).PageSetup.PrintArea = ""
                    End If
                    Dim saveOptions As Aspose.Cells.PdfSaveOptions = New Aspose.Cells.PdfSaveOptions()
                    saveOptions.OnePagePerSheet = True
                    saveOptions.OptimizationType = Aspose.Cells.Rendering.PdfOptimizationType.Standard
                    workbook.Save(pdfPath, saveOptions)
                    Return pdfPath

                Case ".pptx", ".pptm", ".ppt"

                    ' This branch applies no license of its own.
                    Dim presentation As Aspose.Slides.Presentation = New Aspose.Slides.Presentation(fileName)
                    presentation.Save(pdfPath, Aspose.Slides.Export.SaveFormat.Pdf)
                    Return pdfPath

                Case ".vsd"

                    If Not VsdLicenseLicenseSet Then
                        Dim license As Aspose.Diagram.License = New Aspose.Diagram.License()
                        license.SetLicense("Aspose.Total.lic")
                        VsdLicenseLicenseSet = True
                    End If
                    Dim diagram As Aspose.Diagram.Diagram = New Aspose.Diagram.Diagram(fileName, Aspose.Diagram.LoadFileFormat.Vsd)
                    diagram.Save(pdfPath, Aspose.Diagram.SaveFileFormat.Pdf)
                    Return pdfPath

                ' Unlike .vsd, the .vsdx, .vdx, .vss and .vsx branches apply the license on every
                ' call and leave VsdLicenseLicenseSet unchanged.
                Case ".vsdx"
                    Dim license As Aspose.Diagram.License = New Aspose.Diagram.License()
                    license.SetLicense("Aspose.Total.lic")
                    Dim diagram As Aspose.Diagram.Diagram = New Aspose.Diagram.Diagram(fileName, Aspose.Diagram.LoadFileFormat.Vsdx)
                    diagram.Save(pdfPath, Aspose.Diagram.SaveFileFormat.Pdf)
                    Return pdfPath

                Case ".vdx"
                    Dim license As Aspose.Diagram.License = New Aspose.Diagram.License()
                    license.SetLicense("Aspose.Total.lic")
                    Dim diagram As Aspose.Diagram.Diagram = New Aspose.Diagram.Diagram(fileName, Aspose.Diagram.LoadFileFormat.Vdx)
                    diagram.Save(pdfPath, Aspose.Diagram.SaveFileFormat.Pdf)
                    Return pdfPath

                Case ".vss"
                    Dim license As Aspose.Diagram.License = New Aspose.Diagram.License()
                    license.SetLicense("Aspose.Total.lic")
                    Dim diagram As Aspose.Diagram.Diagram = New Aspose.Diagram.Diagram(fileName, Aspose.Diagram.LoadFileFormat.Vss)
                    diagram.Save(pdfPath, Aspose.Diagram.SaveFileFormat.Pdf)
                    Return pdfPath

                Case ".vsx"
                    Dim license As Aspose.Diagram.License = New Aspose.Diagram.License()
                    license.SetLicense("Aspose.Total.lic")
                    Dim diagram As Aspose.Diagram.Diagram = New Aspose.Diagram.Diagram(fileName, Aspose.Diagram.LoadFileFormat.Vsx)
                    diagram.Save(pdfPath, Aspose.Diagram.SaveFileFormat.Pdf)
                    Return pdfPath

                Case ".mpp"
                    If Not MppLicenseLicenseSet Then
                        Dim license As New Aspose.Tasks.License()
                        license.SetLicense("Aspose.Total.lic")
                        MppLicenseLicenseSet = True
                    End If


                    ' The project is loaded and saved inside the Using, so the file stays open
                    ' while Aspose.Tasks reads it.
                    Using file As Stream = New FileStream(fileName, FileMode.Open, FileAccess.Read)

                        file.Position = 0
                        Dim project As Aspose.Tasks.Project = New Aspose.Tasks.Project(file)

                        project.Save(pdfPath, Aspose.Tasks.Saving.SaveFileFormat.PDF)
                    End Using

                    Return pdfPath

                Case ".bmp", ".jpg", ".jpeg", ".png", ".tif", ".tiff", ".gif"

                    ' InsertImageIntoPdf swallows its own exceptions, so the presence of the
                    ' output file is the only success test; pdfPath is passed ByRef but is not
                    ' reassigned.
                    InsertImageIntoPdf(fileName, pdfPath)
                    If Not Functions.File.FileExists(pdfPath) Then Return String.Empty
                    Return pdfPath

                Case ".dwg"
                    Dim license As Aspose.CAD.License = New Aspose.CAD.License()
                    license.SetLicense("Aspose.Total.lic")
                    ' Resets the attributes of the source file to Normal before loading it, which
                    ' changes that file's attributes on disk.
                    System.IO.File.SetAttributes(fileName, System.IO.FileAttributes.Normal)
                    Using image As Aspose.CAD.Image = Aspose.CAD.Image.Load(fileName)
                        Dim options As Aspose.CAD.ImageOptions.PdfOptions = New Aspose.CAD.ImageOptions.PdfOptions()
                        ' The drawing is laid out on a 1600 by 1600 page with a white background.
                        Dim rasterizationOptions As Aspose.CAD.ImageOptions.CadRasterizationOptions = New Aspose.CAD.ImageOptions.CadRasterizationOptions()
                        rasterizationOptions.BackgroundColor = Aspose.CAD.Color.White
                        rasterizationOptions.PageWidth = 1600
                        rasterizationOptions.PageHeight = 1600
                        options.VectorRasterizationOptions = rasterizationOptions
                        image.Save(pdfPath, options)
                    End Using

                    Return pdfPath
                ' An unsupported extension leaves the Select without returning, so the Finally
                ' runs and the method ends at the final Return String.Empty.
                Case Else


            End Select
        Catch ex As Exception
            ' A file found at pdfPath after a failure was written before the exception and is
            ' removed; a failed removal is ignored. Then an IOException maps to String.Empty and
            ' every other exception is rethrown.
            Functions.File.DeleteFile(pdfPath)
            If TypeOf ex Is System.IO.IOException Then
                Return String.Empty
            Else
                Throw ex
            End If

        Finally
            ' This trace runs on every exit from the Try, including successful returns and
            ' rethrown exceptions.
            Try
                If Model.General.Debug_CheckExistsDebugFile("DEBUG_110739.txt") Then
                    Dim msg As String = "~~~~~~~~~~ PdfConveror.GetPdfDocument (Finally) ~~~~~~~~~~"
                    If Not String.IsNullOrEmpty(pdfPath) Then msg &= $"{vbNewLine}pdfPath: {pdfPath}" Else msg &= $"{vbNewLine}pdfPath: Is null"
                    Debug_Track(msg)
                End If

            Catch ex As Exception

            End Try
        End Try
        Return String.Empty

    End Function

    ''' <summary>
    ''' Converts in-memory bytes whose format is given by extension, including its dot, to PDF
    ''' bytes. It returns Nothing on any exception and also for an unsupported extension, because
    ''' Case Else reaches the end of the function without a Return. A Nothing extension or content
    ''' also ends in Nothing, since both are first used inside the Try.
    ''' </summary>
    Public Shared Function GetPdfDocumentStream(ByVal extension As String, ByVal content As Byte(), ByVal writeHeader As Boolean) As Byte()
        ' The Pdf, Words and Cells licenses are applied up front on every first entry, whatever
        ' the extension.
        If Not PdfLicenseLicenseSet Then
            Dim pdflicense As Aspose.Pdf.License = New Aspose.Pdf.License()
            pdflicense.SetLicense("Aspose.Total.lic")
            PdfLicenseLicenseSet = True
        End If

        If Not WordsLicenseLicenseSet Then
            Dim license As Aspose.Words.License = New Aspose.Words.License()
            license.SetLicense("Aspose.Total.lic")
            WordsLicenseLicenseSet = True
        End If

        If Not XlLicenseLicenseSet Then
            Dim license As Aspose.Cells.License = New Aspose.Cells.License()
            license.SetLicense("Aspose.Total.lic")
            XlLicenseLicenseSet = True
        End If
        Try
            Using sourceStream = New MemoryStream(content)
                Using pdfStream As MemoryStream = New MemoryStream()
                    Select Case extension.ToLower
                        ' Compared with the file path overload, this Select has no .odt, .eml,
                        ' .vdx, .vss, .vsx, image or .dwg branch, and the Words and Cells branches
                        ' save with default options.
                        Case ".docx", ".docm", ".doc", ".rtf"
                            Dim newDoc As Aspose.Words.Document = New Aspose.Words.Document(sourceStream)
                            newDoc.Save(pdfStream, Aspose.Words.SaveFormat.Pdf)
                            ' ToArray copies the bytes out before leaving the Using blocks
                            ' disposes pdfStream.
                            Return pdfStream.ToArray()

                        Case ".msg"
                            If Not EmailLicenseSet Then
                                Dim license As Aspose.Email.License = New Aspose.Email.License()
                                license.SetLicense("Aspose.Total.lic")
                                EmailLicenseSet = True
                            End If

                            Dim msg As Aspose.Email.MailMessage = Aspose.Email.MailMessage.Load(sourceStream)
                            msg.TimeZoneOffset = GetMailMessageDanishTimeZoneOffset(msg.Date)
                            Dim ms As MemoryStream = New System.IO.MemoryStream()
                            Dim opt As Aspose.Email.MhtSaveOptions = New Aspose.Email.MhtSaveOptions()
                            If writeHeader Then
                                opt.MhtFormatOptions = Aspose.Email.MhtFormatOptions.WriteHeader
                                msg.Save(ms, opt)
                            Else
                                msg.Save(ms, opt)
                            End If

                            Dim loadOptions As Aspose.Words.Loading.LoadOptions = New Aspose.Words.Loading.LoadOptions()
                            loadOptions.LoadFormat = Aspose.Words.LoadFormat.Mhtml
                            Dim newDoc As Aspose.Words.Document = New Aspose.Words.Document(ms, loadOptions)
                            Dim saveOptions As Aspose.Words.Saving.PdfSaveOptions = New Aspose.Words.Saving.PdfSaveOptions()
                            newDoc.Save(pdfStream, saveOptions)
                            Return pdfStream.ToArray()

                        Case ".xlsx", ".xlsm", ".xls"
                            Dim workbook As Aspose.Cells.Workbook = New Aspose.Cells.Workbook(sourceStream)
                            If (workbook.Worksheets.Count > 0 AndAlso workbook.Worksheets.ActiveSheetIndex >= 0) Then
                                workbook.Worksheets.Item(workbook.Worksheets.ActiveSheetIndex).PageSetup.PrintArea = ""
                            End If
                            workbook.Save(pdfStream, Aspose.Cells.SaveFormat.Pdf)
                            Return pdfStream.ToArray()

                        Case ".pptx", ".pptm", ".ppt"
                            Dim presentation As Aspose.Slides.Presentation = New Aspose.Slides.Presentation(sourceStream)
                            presentation.Save(pdfStream, Aspose.Slides.Export.SaveFormat.Pdf)
                            Return pdfStream.ToArray()

                        Case ".vsd"
                            If Not VsdLicenseLicenseSet Then
                                Dim license As Aspose.Diagram.License = New Aspose.Diagram.License()
                                license.SetLicense("Aspose.Total.lic")
                                VsdLicenseLicenseSet = True
                            End If
                            Dim diagram As Aspose.Diagram.Diagram = New Aspose.Diagram.Diagram(sourceStream, Aspose.Diagram.LoadFileFormat.Vsd)
                            diagram.Save(pdfStream, Aspose.Diagram.SaveFileFormat.Pdf)
                            Return pdfStream.ToArray()

                        Case ".vsdx"
                            Dim license As Aspose.Diagram.License = New Aspose.Diagram.License()
                            license.SetLicense("Aspose.Total.lic")
                            Dim diagram As Aspose.Diagram.Diagram = New Aspose.Diagram.Diagram(sourceStream, Aspose.Diagram.LoadFileFormat.Vsdx)
                            diagram.Save(pdfStream, Aspose.Diagram.SaveFileFormat.Pdf)
                            Return pdfStream.ToArray()

                        Case ".mpp"
                            If Not MppLicenseLicenseSet Then
                                Dim license As Aspose.Tasks.License = New Aspose.Tasks.License()
                                license.SetLicense("Aspose.Total.lic")
                                MppLicenseLicenseSet = True
                            End If

                            Dim project As Aspose.Tasks.Project = New Aspose.Tasks.Project(sourceStream)
                            project.Save(pdfStream, Aspose.Tasks.Saving.SaveFileFormat.PDF)
                            Return pdfStream.ToArray()

                        Case Else
                    End Select

                End Using
            End Using
        Catch ex As Exception
            Return Nothing
        End Try


    End Function
    ''' <summary>
    ''' Reads the whole file into memory and converts it with the same branches as the byte-array
    ''' overload, returning a new MemoryStream that the caller owns. Any exception, including a
    ''' missing file or a Nothing name, returns Nothing, as does an unsupported extension.
    ''' </summary>
    Public Shared Function GetPdfDocumentStream(ByVal fileName As String, ByVal writeHeader As Boolean) As MemoryStream
        If Not PdfLicenseLicenseSet Then
            Dim pdflicense As Aspose.Pdf.License = New Aspose.Pdf.License()
            pdflicense.SetLicense("Aspose.Total.lic")
            PdfLicenseLicenseSet = True
        End If

        If Not WordsLicenseLicenseSet Then
            Dim license As Aspose.Words.License = New Aspose.Words.License()
            license.SetLicense("Aspose.Total.lic")
            WordsLicenseLicenseSet = True
        End If

        If Not XlLicenseLicenseSet Then
            Dim license As Aspose.Cells.License = New Aspose.Cells.License()
            license.SetLicense("Aspose.Total.lic")
            XlLicenseLicenseSet = True
        End If

        Try
            Dim ext As String = Path.GetExtension(fileName).ToLower
            Dim content As Byte()
            Using reader As New BinaryReader(System.IO.File.OpenRead(fileName))
                ' CInt throws OverflowException for a file longer than Integer.MaxValue bytes, and
                ' the Catch turns that into Nothing.
                content = reader.ReadBytes(CInt(reader.BaseStream.Length))
            End Using


            Using sourceStream = New MemoryStream(content)
                Using pdfStream As MemoryStream = New MemoryStream()
                    Select Case ext.ToLower
                        Case ".docx", ".docm", ".doc", ".rtf"
                            Dim newDoc As Aspose.Words.Document = New Aspose.Words.Document(sourceStream)
                            newDoc.Save(pdfStream, Aspose.Words.SaveFormat.Pdf)
                            ' pdfStream is disposed when the Using ends, so a fresh stream over a
                            ' copy of its bytes is returned, positioned at 0 and not resizable.
                            Return New MemoryStream(pdfStream.ToArray())

                        Case ".msg"

                            If Not EmailLicenseSet Then
                                Dim license As Aspose.Email.License = New Aspose.Email.License()
                                license.SetLicense("Aspose.Total.lic")
                                EmailLicenseSet = True
                            End If

                            Dim msg As Aspose.Email.MailMessage = Aspose.Email.MailMessage.Load(sourceStream)
                            msg.TimeZoneOffset = GetMailMessageDanishTimeZoneOffset(msg.Date)
                            Dim ms As MemoryStream = New System.IO.MemoryStream()
                            Dim opt As Aspose.Email.MhtSaveOptions = New Aspose.Email.MhtSaveOptions()
                            If writeHeader Then
                                opt.MhtFormatOptions = Aspose.Email.MhtFormatOptions.WriteHeader
                                msg.Save(ms, opt)
                            Else
                                msg.Save(ms, opt)
                            End If

                            Dim loadOptions As Aspose.Words.Loading.LoadOptions = New Aspose.Words.Loading.LoadOptions()
                            loadOptions.LoadFormat = Aspose.Words.LoadFormat.Mhtml
                            Dim newDoc As Aspose.Words.Document = New Aspose.Words.Document(ms, loadOptions)
                            Dim saveOptions As Aspose.Words.Saving.PdfSaveOptions = New Aspose.Words.Saving.PdfSaveOptions()
                            newDoc.Save(pdfStream, saveOptions)
                            Return New MemoryStream(pdfStream.ToArray())

                        Case ".xlsx", ".xlsm", ".xls"
                            Dim workbook As Aspose.Cells.Workbook = New Aspose.Cells.Workbook(sourceStream)
                            If (workbook.Worksheets.Count > 0 AndAlso workbook.Worksheets.ActiveSheetIndex >= 0) Then
                                workbook.Worksheets.Item(workbook.Worksheets.ActiveSheetIndex).PageSetup.PrintArea = ""
                            End If
                            workbook.Save(pdfStream, Aspose.Cells.SaveFormat.Pdf)
                            Return New MemoryStream(pdfStream.ToArray())

                        Case ".pptx", ".pptm", ".ppt"
                            Dim presentation As Aspose.Slides.Presentation = New Aspose.Slides.Presentation(sourceStream)
                            presentation.Save(pdfStream, Aspose.Slides.Export.SaveFormat.Pdf)
                            Return New MemoryStream(pdfStream.ToArray())

                        Case ".vsd"
                            If Not VsdLicenseLicenseSet Then
                                Dim license As Aspose.Diagram.License = New Aspose.Diagram.License()
                                license.SetLicense("Aspose.Total.lic")
                                VsdLicenseLicenseSet = True
                            End If
                            Dim diagram As Aspose.Diagram.Diagram = New Aspose.Diagram.Diagram(sourceStream, Aspose.Diagram.LoadFileFormat.Vsd)
                            diagram.Save(pdfStream, Aspose.Diagram.SaveFileFormat.Pdf)
                            Return New MemoryStream(pdfStream.ToArray())

                        Case ".vsdx"
                            Dim license As Aspose.Diagram.License = New Aspose.Diagram.License()
                            license.SetLicense("Aspose.Total.lic")
                            Dim diagram As Aspose.Diagram.Diagram = New Aspose.Diagram.Diagram(sourceStream, Aspose.Diagram.LoadFileFormat.Vsdx)
                            diagram.Save(pdfStream, Aspose.Diagram.SaveFileFormat.Pdf)
                            Return New MemoryStream(pdfStream.ToArray())

                        Case ".mpp"
                            If Not MppLicenseLicenseSet Then
                                Dim license As Aspose.Tasks.License = New Aspose.Tasks.License()
                                license.SetLicense("Aspose.Total.lic")
                                MppLicenseLicenseSet = True
                            End If

                            Dim project As Aspose.Tasks.Project = New Aspose.Tasks.Project(sourceStream)
                            project.Save(pdfStream, Aspose.Tasks.Saving.SaveFileFormat.PDF)
                            Return New MemoryStream(pdfStream.ToArray())

                        Case Else
                    End Select

                End Using
            End Using
        Catch ex As Exception
            Return Nothing
        End Try


    End Function

    ''' <summary>
    ''' Applies the Pdf license on every call and loads the source outside the Try, so a load
    ''' failure throws instead of returning False. Only failures in conversion or saving return
    ''' False, and the document is disposed in the Finally either way.
    ''' </summary>
    Public Shared Function ConvertPdfToPDFUA(ByVal soureceFileName As String, ByVal destFileName As String) As Boolean
        Dim success As Boolean = True
        Dim pdflicense As Aspose.Pdf.License = New Aspose.Pdf.License()
        pdflicense.SetLicense("Aspose.Total.lic")
        Dim doc As Aspose.Pdf.Document = New Aspose.Pdf.Document(soureceFileName)
        Try
            Using ms As New MemoryStream
                ' ConvertErrorAction.None keeps content that fails the PDF/UA checks; the
                ' conversion log goes to ms and is discarded when the Using ends.
                doc.Convert(ms, Aspose.Pdf.PdfFormat.PDF_UA_1, Aspose.Pdf.ConvertErrorAction.None)

                ' save the converted file
                doc.Save(destFileName)

            End Using
        Catch ex As Exception
            success = False
        Finally
            doc.Dispose()
        End Try
        Return success
    End Function


    ''' <summary>
    ''' Sets the document title and makes viewers show it instead of the file name, then overwrites
    ''' the same file. Any failure, from licensing, loading or saving, returns False instead of
    ''' throwing.
    ''' </summary>
    Public Shared Function AddPdfTitle(ByVal pdfFilePath As String, ByVal title As String) As Boolean
        Dim success As Boolean = True
        Try
            Dim license As Aspose.Pdf.License = New Aspose.Pdf.License()
            license.SetLicense("Aspose.Total.lic")

            Using doc As Aspose.Pdf.Document = New Aspose.Pdf.Document(pdfFilePath)
                doc.DisplayDocTitle = True
                doc.SetTitle(title)
                ' Saves back to the path it was opened from while the document is still open
                ' inside the Using.
                doc.Save(pdfFilePath)
            End Using
        Catch ex As Exception
            success = False
        End Try
        Return success
    End Function


    ''' <summary>
    ''' Skips empty messages and swallows every exception, so tracing can never interrupt a
    ''' conversion.
    ''' </summary>
    Private Shared Sub Debug_Track(ByVal msg As String)
        Try
            If String.IsNullOrEmpty(msg) Then Return
            Model.General.Debug_CheckExistsDebugFileAndTrackToIt(msg, "DEBUG_110739.txt")
        Catch ex As Exception

        End Try
    End Sub

End Class
