' Renders the first pages of Word, Excel, PowerPoint, PDF and e-mail documents from the document
' store into JPEG previews and thumbnails and records each page in the database.
' CreatePreviewThumbnail deletes the document's earlier files, then picks a renderer by extension;
' each renderer loads the whole file into memory, decides how many pages to extract, and for every
' page crops white borders, scales to the preview and thumbnail boxes, uploads both and saves a
' row through DBHelper. The page state travels in the CurrentExtractedPage fields of sourceFile,
' which are reset before each page and read by each save. When the page count was capped,
' AddLastVirtualPage appends one stock image as an extra page. CancelImageExtraction is polled
' before each upload and save; once it is seen set, the methods return without further database
' writes.
Imports System
Imports System.Drawing
Imports System.IO

Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.WebServiceClient

Imports Aspose.Words
Imports Aspose.Words.Saving
Imports Aspose.Slides
Imports Aspose.Cells

Imports Aspose.Pdf
Imports Aspose.Pdf.Facades

Public Class PreviewThumbnailMaker
#Region "Private property"
    Private Shared Property DocumentStore() As DocumentStore
#End Region

#Region "Constructor"
    Public Sub New()
    End Sub
#End Region

#Region "Caspose"
    ''' <summary>
    ''' Cap on pages rendered for a non-template document. Example: a 35-page file gets 20 pages,
    ''' UsePageCountLimitation becomes True and AddLastVirtualPage adds page 21; a 12-page file gets
    ''' all 12 and no extra page.
    ''' </summary>
    Public Const MaxDocPreviewCount As Integer = 20

    ''' <summary>
    ''' Preview and thumbnail boxes share a width-to-height ratio of about 0.70 (563/800, 100/142);
    ''' the heights 800 and 142 also appear in every stored file name.
    ''' </summary>
    Public Const PreviewWidth As Integer = 563
    Public Const PreviewHeight As Integer = 800
    Public Const ThumbnailWidth As Integer = 100
    Public Const ThumbnailHeight As Integer = 142

    Public Shared Sub CreatePreviewThumbnail(webServiceServer As DocumentStoreServiceClient, provider As GartaNia.Fundamentals.Model.Provider, sourceFile As DocumentToCreateThumbnailPreview)
        ' Old files go first so pages from an earlier run, possibly more than this run produces,
        ' are not left in the store; this runs even when no branch below matches.
        Helper.DeletePrevThumbnailPreviewFilesFromDocumentStore(webServiceServer, sourceFile)
        ' Extension matching is case-insensitive through ToLower; .eml shares the Msg path with
        ' .msg, Excel has its own method, and any other extension ends here with nothing rendered.
        If sourceFile.DocumentPath.ToLower.EndsWith(".docx") OrElse sourceFile.DocumentPath.ToLower.EndsWith(".doc") Then
            ProcessDocumentByType(webServiceServer, provider, sourceFile, Helper.DocumentType.Word)
        ElseIf sourceFile.DocumentPath.ToLower.EndsWith(".xlsx") OrElse sourceFile.DocumentPath.ToLower.EndsWith(".xls") Then
            ProcessExcel(webServiceServer, provider, sourceFile)
        ElseIf sourceFile.DocumentPath.ToLower.EndsWith(".pptx") OrElse sourceFile.DocumentPath.ToLower.EndsWith(".ppt") Then
            ProcessDocumentByType(webServiceServer, provider, sourceFile, Helper.DocumentType.PowerPoint)
        ElseIf sourceFile.DocumentPath.ToLower.EndsWith(".pdf") Then
            ProcessDocumentByType(webServiceServer, provider, sourceFile, Helper.DocumentType.PDF)
        ElseIf sourceFile.DocumentPath.ToLower.EndsWith(".msg") OrElse sourceFile.DocumentPath.ToLower.EndsWith(".eml") Then
            ProcessDocumentByType(webServiceServer, provider, sourceFile, Helper.DocumentType.Msg)

        End If
    End Sub

    Private Shared Sub ProcessDocumentByType(webServiceServer As DocumentStoreServiceClient, provider As GartaNia.Fundamentals.Model.Provider, sourceFile As DocumentToCreateThumbnailPreview, documentType As Helper.DocumentType)
        ' document holds a Words Document, Presentation or PdfConverter depending on documentType
        ' and is cast back at each use; the Finally disposes it by the same type switch.
        Dim document As Object = Nothing
        Dim vFirstPicture As Bitmap
        Dim extractedPageCount As Integer = 0
        Select Case documentType
            Case Helper.DocumentType.Word
                Dim wdlic As New Aspose.Words.License
                wdlic.SetLicense("Aspose.Total.lic")
                Exit Select
            Case Helper.DocumentType.PowerPoint
                Dim pplic As New Aspose.Slides.License
                pplic.SetLicense("Aspose.Total.lic")
                Exit Select
            Case Helper.DocumentType.PDF
                Dim pdflic As New Aspose.Pdf.License
                pdflic.SetLicense("Aspose.Total.lic")
                Exit Select
            ' Messages need both licenses: Aspose.Email reads the message and Aspose.Words renders
            ' the MHTML it is converted to.
            Case Helper.DocumentType.Msg
                Dim msglic As New Aspose.Email.License
                msglic.SetLicense("Aspose.Total.lic")
                Dim wdlic As New Aspose.Words.License
                wdlic.SetLicense("Aspose.Total.lic")
                Exit Select
        End Select

        Dim documentPageCount As Integer
        Dim saveOptions As Aspose.Words.Saving.ImageSaveOptions
        Try
            ' Reset to 0 before loading, so a load failure leaves 0 for the error row and for the
            ' delete call in the Finally.
            sourceFile.CurrentExtractedPageNumber = 0
            saveOptions = New Aspose.Words.Saving.ImageSaveOptions(Aspose.Words.SaveFormat.Jpeg)

            Select Case documentType
                Case Helper.DocumentType.Word
                    ' The whole file is fetched through GetBytes and read from memory; nothing is
                    ' written to local disk.
                    document = New Aspose.Words.Document(New MemoryStream(webServiceServer.GetBytes(sourceFile.FullDocumentPath)))
                    documentPageCount = CType(document, Aspose.Words.Document).PageCount
                    saveOptions = New Aspose.Words.Saving.ImageSaveOptions(Aspose.Words.SaveFormat.Jpeg)
                    Exit Select
                Case Helper.DocumentType.PowerPoint
                    ' Both branches load the same way; one of them always matches here because
                    ' CreatePreviewThumbnail routes only .pptx and .ppt to this case.
                    If sourceFile.DocumentPath.ToLower.EndsWith(".pptx") Then
                        document = New Presentation(New MemoryStream(webServiceServer.GetBytes(sourceFile.FullDocumentPath)))
                        documentPageCount = CType(document, Presentation).Slides.Count
                    ElseIf sourceFile.DocumentPath.ToLower.EndsWith(".ppt") Then
                        document = New Presentation(New MemoryStream(webServiceServer.GetBytes(sourceFile.FullDocumentPath)))
                        documentPageCount = CType(document, Presentation).Slides.Count
                    End If
                    Exit Select
                Case Helper.DocumentType.PDF
                    document = New PdfConverter
                    CType(document, PdfConverter).BindPdf(New MemoryStream(webServiceServer.GetBytes(sourceFile.FullDocumentPath)))
                    ' DoConvert must run before PageCount and GetNextImage; the page loop then
                    ' pulls images in order with GetNextImage, one per pass, so for PDF the index
                    ' i does not select the page.
                    CType(document, PdfConverter).DoConvert()
                    documentPageCount = CType(document, PdfConverter).PageCount
                    Exit Select
                Case Helper.DocumentType.Msg
                    Dim msg As Aspose.Email.MailMessage = Aspose.Email.MailMessage.Load(New MemoryStream(webServiceServer.GetBytes(sourceFile.FullDocumentPath)))
                    Dim ms As New MemoryStream
                    msg.Save(ms, Aspose.Email.SaveOptions.DefaultMhtml)
                    ' The message is converted to MHTML in memory and the stream rewound, so
                    ' Aspose.Words loads it from the start and the rest of the path treats it like
                    ' a Word document.
                    ms.Position = 0
                    document = New Aspose.Words.Document(ms)
                    documentPageCount = CType(document, Aspose.Words.Document).PageCount
                    saveOptions = New Aspose.Words.Saving.ImageSaveOptions(Aspose.Words.SaveFormat.Jpeg)
                    Exit Select
            End Select

            ' i is the zero-based source page. extractedPageCount counts the pages
            ' that produced an image or failed and becomes the stored page number.
            Dim i As Integer = 0
            ' Templates keep the PageNumberToExtract and UsePageCountLimitation set by the caller;
            ' other documents use the smaller of page count and 20, e.g. 8 pages gives 8, 50 gives
            ' 20 with the limitation flag set.
            If Not sourceFile.IsTemplate Then
                sourceFile.PageNumberToExtract = Math.Min(documentPageCount, Gartania.AsposeFunctions.PreviewThumbnailMaker.MaxDocPreviewCount)
                If MaxDocPreviewCount < documentPageCount Then
                    sourceFile.UsePageCountLimitation = True
                Else
                    sourceFile.UsePageCountLimitation = False
                End If
            End If
            sourceFile.NeedToContinueImageExtraction = True
            ' Zero pages to extract means an empty document or a template asking for none; one row
            ' with page number -1 and the stop flag is saved instead of images.
            Select Case sourceFile.PageNumberToExtract
                Case 0
                    'Nothing to create preview or thumbnail, store error message to DB table
                    sourceFile.NeedToContinueImageExtraction = False
                    sourceFile.CurrentExtractedPageNumber = -1
                    If sourceFile.CancelImageExtraction Then
                        Exit Sub
                    End If
                    DBHelper.SaveDocumentPreviewThumbnailPathes(sourceFile)
                Case Else
                    Dim pageNumber As String = String.Empty
                    Dim currentUnprocessedPage As Boolean
                    ' Blank pages are not counted, so the loop may read more source pages than
                    ' PageNumberToExtract; e.g. with two blank pages, 22 source pages are read to
                    ' get 20 images, but never more than documentPageCount.
                    While i < documentPageCount AndAlso extractedPageCount < sourceFile.PageNumberToExtract
                        Try
                            If sourceFile.CancelImageExtraction Then
                                Exit Sub
                            End If
                            currentUnprocessedPage = False
                            ' These fields form the row that each save writes, so they are cleared
                            ' first to keep values from the previous page out of it.
                            sourceFile.CurrentExtractedPageNumber = -1
                            sourceFile.CurrentExtractedPageErrorMessage = String.Empty
                            sourceFile.CurrentExtractedPagePathToPreview = String.Empty
                            sourceFile.CurrentExtractedPagePathToThumbnail = String.Empty
                            Dim ms As New MemoryStream()
                            Select Case documentType
                                Case Helper.DocumentType.Word
                                    ' PageRange is zero-based and inclusive, so (i, i) renders
                                    ' exactly source page i into the stream.
                                    saveOptions.PageSet = New Aspose.Words.Saving.PageSet(New Aspose.Words.Saving.PageRange() {New Aspose.Words.Saving.PageRange(i, i)})
                                    CType(document, Aspose.Words.Document).Save(ms, saveOptions)
                                    vFirstPicture = New Bitmap(ms)
                                    Exit Select
                                Case Helper.DocumentType.PowerPoint
                                    ' Slides are indexed by the same zero-based i and rendered at
                                    ' scale 1 by GetBitmapFromPresentationSlide.
                                    vFirstPicture = GetBitmapFromPresentationSlide(document, i)
                                    Exit Select
                                Case Helper.DocumentType.PDF
                                    CType(document, PdfConverter).GetNextImage(ms, System.Drawing.Imaging.ImageFormat.Jpeg)
                                    vFirstPicture = New Bitmap(ms)
                                    Exit Select
                                Case Helper.DocumentType.Msg
                                    saveOptions.PageSet = New Aspose.Words.Saving.PageSet(New Aspose.Words.Saving.PageRange() {New Aspose.Words.Saving.PageRange(i, i)})
                                    CType(document, Aspose.Words.Document).Save(ms, saveOptions)
                                    vFirstPicture = New Bitmap(ms)
                                    Exit Select
                            End Select

                            ' A Nothing result means the page was white: it is marked unprocessed,
                            ' is not counted, and gets no row unless it is the last one.
                            vFirstPicture = CropBorders.CropWhiteBorders(vFirstPicture)
                            If vFirstPicture Is Nothing Then
                                currentUnprocessedPage = True
                                sourceFile.CurrentExtractedPageNumber = -1
                            Else
                                extractedPageCount += 1
                                sourceFile.CurrentExtractedPageNumber = extractedPageCount
                                ' Orientation is taken from the first counted page only and then
                                ' applies to every later page's box and to the stock image chosen
                                ' by AddLastVirtualPage.
                                If extractedPageCount = 1 Then
                                    If vFirstPicture.Size.Width > vFirstPicture.Size.Height Then
                                        sourceFile.IsLandscape = True
                                    Else
                                        sourceFile.IsLandscape = False
                                    End If
                                End If
                                ' Both target sizes are computed from the cropped image before any
                                ' upload; ZoomImageNew then scales to them.
                                Dim bitmapNewSize As Size = GartaNia.ImageHelperFunctions.PictureHelper.GetSizeFilledInDesiredSize(CInt(vFirstPicture.PhysicalDimension.Width), CInt(vFirstPicture.PhysicalDimension.Height), PreviewWidth, PreviewHeight, sourceFile.IsLandscape)
                                Dim bitmapNewSize2 As Size = GartaNia.ImageHelperFunctions.PictureHelper.GetSizeFilledInDesiredSize(CInt(vFirstPicture.PhysicalDimension.Width), CInt(vFirstPicture.PhysicalDimension.Height), ThumbnailWidth, ThumbnailHeight, sourceFile.IsLandscape)
                                ' The file name uses the count of extracted pages, not the source
                                ' index, so names stay contiguous across skipped blank pages;
                                ' preview names end in _800x800.jpg and thumbnail names in
                                ' _142x142.jpg.
                                pageNumber = Helper.GetPreviewThumbnailFileName(sourceFile.DocumentPath, sourceFile.DocumentVersionId, sourceFile.CurrentExtractedPageNumber, Gartania.AsposeFunctions.PreviewThumbnailMaker.PreviewHeight, PreviewHeight)
                                Dim dstFileName As String = sourceFile.PreviewThumbnailStorePath + pageNumber
                                ' Each upload is preceded by a cancel check; the Exit Sub still
                                ' runs both Finally blocks, which skip all database work once
                                ' cancelled.
                                If sourceFile.CancelImageExtraction Then
                                    Exit Sub
                                End If
                                Helper.ZoomImageNew(webServiceServer, vFirstPicture, dstFileName, bitmapNewSize)
                                ' A path is stored only after its upload returns, so a failed
                                ' upload leaves the path empty and the error message set by the
                                ' Catch.
                                sourceFile.CurrentExtractedPagePathToPreview = pageNumber
                                pageNumber = Helper.GetPreviewThumbnailFileName(sourceFile.DocumentPath, sourceFile.DocumentVersionId, sourceFile.CurrentExtractedPageNumber, Gartania.AsposeFunctions.PreviewThumbnailMaker.ThumbnailHeight, ThumbnailHeight)
                                dstFileName = sourceFile.PreviewThumbnailStorePath + pageNumber
                                If sourceFile.CancelImageExtraction Then
                                    Exit Sub
                                End If
                                Helper.ZoomImageNew(webServiceServer, vFirstPicture, dstFileName, bitmapNewSize2)
                                sourceFile.CurrentExtractedPagePathToThumbnail = pageNumber
                            End If
                        Catch ex As Exception
                            ' A failure before the page was counted, such as in rendering, still
                            ' consumes a page number so the error row gets its own number; e.g.
                            ' after 4 good pages a failed render is saved as page 5.
                            sourceFile.CurrentExtractedPageErrorMessage = ex.ToString
                            If sourceFile.CurrentExtractedPageNumber = -1 Then
                                extractedPageCount += 1
                                sourceFile.CurrentExtractedPageNumber = extractedPageCount
                            End If
                        Finally
                            ' Runs on every pass, including errors and cancel; on cancel i is not
                            ' advanced, so the loop's next pass meets the cancel check at its top
                            ' and leaves.
                            If vFirstPicture IsNot Nothing Then
                                vFirstPicture.Dispose()
                            End If
                            If Not sourceFile.CancelImageExtraction Then
                                ' The last pass is either the final source page or the one that
                                ' reached the extraction count; its row is saved with
                                ' NeedToContinueImageExtraction False.
                                Dim lastPage As Boolean = i + 1 = documentPageCount OrElse extractedPageCount = sourceFile.PageNumberToExtract
                                If lastPage Then
                                    sourceFile.NeedToContinueImageExtraction = False
                                End If
                                ' Unprocessed blank pages are saved only when they end the loop,
                                ' so the run still ends with a row carrying the stop flag.
                                If Not currentUnprocessedPage OrElse lastPage Then
                                    DBHelper.SaveDocumentPreviewThumbnailPathes(sourceFile)
                                End If
                                i = i + 1
                            End If
                        End Try
                    End While
                    ' After the loop the field holds the number of counted pages, which
                    ' AddLastVirtualPage increments for its extra page and the Finally passes to
                    ' the delete call.
                    sourceFile.CurrentExtractedPageNumber = extractedPageCount
            End Select
            If sourceFile.CancelImageExtraction Then
                Exit Sub
            End If
            AddLastVirtualPage(webServiceServer, provider, sourceFile)
        Catch ex As Exception
            ' Reached by load or page-count failures, or anything outside the per-page Try; the
            ' error is saved against the current page number, 0 if loading failed.
            If Not sourceFile.CancelImageExtraction Then
                sourceFile.CurrentExtractedPageErrorMessage = ex.ToString
                DBHelper.SaveDocumentPreviewThumbnailPathes(sourceFile)
            End If
        Finally
            If Not (sourceFile.CancelImageExtraction) Then
                ' Runs after success and failure alike, with the final page number, unless
                ' cancelled.
                DBHelper.DeleteDocumentPreviewThumbnailPathes(sourceFile, sourceFile.CurrentExtractedPageNumber)
            End If
            If vFirstPicture IsNot Nothing Then
                vFirstPicture.Dispose()
            End If
            If document IsNot Nothing Then
                ' Only Presentation and PdfConverter get a Dispose call; a Words Document from the
                ' Word or Msg path is just released.
                Select Case documentType
                    Case Helper.DocumentType.PowerPoint
                        If sourceFile.DocumentPath.ToLower.EndsWith(".pptx") Then
                            CType(document, Presentation).Dispose()
                        ElseIf sourceFile.DocumentPath.ToLower.EndsWith(".ppt") Then
                            CType(document, Presentation).Dispose()
                        End If
                        Exit Select
                    Case Helper.DocumentType.PDF
                        CType(document, PdfConverter).Dispose()
                        Exit Select
                End Select
                document = Nothing
            End If
        End Try
    End Sub

    Private Shared Sub ProcessExcel(webServiceServer As DocumentStoreServiceClient, provider As GartaNia.Fundamentals.Model.Provider, sourceFile As DocumentToCreateThumbnailPreview)
        ' Excel takes its own path because pages come from several worksheets, each with its own
        ' SheetRender.
        Dim wdlic As New Aspose.Cells.License
        wdlic.SetLicense("Aspose.Total.lic")

        Dim workbook As Workbook
        Dim vFirstPicture As Bitmap
        Try
            sourceFile.CurrentExtractedPageNumber = 0
            workbook = New Workbook(New MemoryStream(webServiceServer.GetBytes(sourceFile.FullDocumentPath)))
            Dim imageOptions As New Aspose.Cells.Rendering.ImageOrPrintOptions()
            imageOptions.ImageType = Aspose.Cells.Drawing.ImageType.Jpeg
            ' IgnoreBlank leaves empty pages out of both the count and the rendering, so blank
            ' sheets add no pages.
            imageOptions.PrintingPage = Aspose.Cells.PrintingPageType.IgnoreBlank

            Dim sheetRender As Aspose.Cells.Rendering.SheetRender
            Dim documentPageCount As Integer = 0
            ' This first pass only totals pages over all sheets; the renders are rebuilt in the
            ' extraction pass below.
            For s As Integer = 0 To workbook.Worksheets.Count - 1
                sheetRender = New Aspose.Cells.Rendering.SheetRender(workbook.Worksheets(s), imageOptions)
                documentPageCount += sheetRender.PageCount
            Next s


            Dim pageNumberToExtract As Integer
            ' Unlike the other types, a template is capped at 1 page here and never gets the extra
            ' page; the count is kept in a local rather than in sourceFile.PageNumberToExtract.
            If sourceFile.IsTemplate Then
                pageNumberToExtract = Math.Min(documentPageCount, 1)
                sourceFile.UsePageCountLimitation = False
            Else
                pageNumberToExtract = Math.Min(documentPageCount, Gartania.AsposeFunctions.PreviewThumbnailMaker.MaxDocPreviewCount)
                If MaxDocPreviewCount < documentPageCount Then
                    sourceFile.UsePageCountLimitation = True
                Else
                    sourceFile.UsePageCountLimitation = False
                End If
            End If
            sourceFile.NeedToContinueImageExtraction = True
            If pageNumberToExtract = 0 Then
                'Nothing to create preview or thumbnail, store error message to DB table
                sourceFile.NeedToContinueImageExtraction = False
                sourceFile.CurrentExtractedPageNumber = -1
                If sourceFile.CancelImageExtraction Then
                    Exit Sub
                End If
                DBHelper.SaveDocumentPreviewThumbnailPathes(sourceFile)
            Else
                ' i counts pages across all sheets and i+1 is the stored page number, so a first
                ' sheet with 3 pages gives 1 to 3 and the next sheet starts at 4.
                Dim i As Integer = 0
                For s As Integer = 0 To workbook.Worksheets.Count - 1
                    If sourceFile.CancelImageExtraction Then
                        Exit Sub
                    End If
                    sheetRender = New Aspose.Cells.Rendering.SheetRender(workbook.Worksheets(s), imageOptions)
                    If sheetRender.PageCount <> 0 Then
                        '' Render worksheet pages into the image
                        If i >= pageNumberToExtract Then
                            Exit For
                        End If
                        For j As Integer = 0 To sheetRender.PageCount - 1
                            Try
                                If i >= pageNumberToExtract Then
                                    Exit For
                                End If
                                If sourceFile.CancelImageExtraction Then
                                    Exit Sub
                                End If
                                ' The page number is set before rendering, so a failed page still
                                ' has its own number and still counts toward the cap.
                                sourceFile.CurrentExtractedPageNumber = i + 1
                                sourceFile.CurrentExtractedPageErrorMessage = String.Empty
                                sourceFile.CurrentExtractedPagePathToPreview = String.Empty
                                sourceFile.CurrentExtractedPagePathToThumbnail = String.Empty
                                Dim ms As New MemoryStream()
                                sheetRender.ToImage(j, ms)
                                vFirstPicture = New Bitmap(ms)

                                ' Orientation comes from page 0 of sheet 0, measured before
                                ' cropping; if that sheet renders no pages, IsLandscape keeps its
                                ' earlier value.
                                If s = 0 AndAlso j = 0 Then
                                    If vFirstPicture.Size.Width > vFirstPicture.Size.Height Then
                                        sourceFile.IsLandscape = True
                                    Else
                                        sourceFile.IsLandscape = False
                                    End If
                                End If
                                vFirstPicture = CropBorders.CropWhiteBorders(vFirstPicture)
                                ' A page that crops to nothing ends the whole extraction instead
                                ' of being skipped, and AddLastVirtualPage is not reached.
                                If vFirstPicture Is Nothing Then
                                    'It is white page that we should skip and preview for this page is absent
                                    sourceFile.NeedToContinueImageExtraction = False
                                    DBHelper.SaveDocumentPreviewThumbnailPathes(sourceFile)
                                    Exit Sub
                                End If
                                Dim bitmapNewSize As Size = GartaNia.ImageHelperFunctions.PictureHelper.GetSizeFilledInDesiredSize(CInt(vFirstPicture.PhysicalDimension.Width), CInt(vFirstPicture.PhysicalDimension.Height), Gartania.AsposeFunctions.PreviewThumbnailMaker.PreviewWidth, Gartania.AsposeFunctions.PreviewThumbnailMaker.PreviewHeight, sourceFile.IsLandscape)
                                Dim bitmapNewSize2 As Size = GartaNia.ImageHelperFunctions.PictureHelper.GetSizeFilledInDesiredSize(CInt(vFirstPicture.PhysicalDimension.Width), CInt(vFirstPicture.PhysicalDimension.Height), Gartania.AsposeFunctions.PreviewThumbnailMaker.ThumbnailWidth, Gartania.AsposeFunctions.PreviewThumbnailMaker.ThumbnailHeight, sourceFile.IsLandscape)
                                Dim pageNumber As String = Helper.GetPreviewThumbnailFileName(sourceFile.DocumentPath, sourceFile.DocumentVersionId, i + 1, Gartania.AsposeFunctions.PreviewThumbnailMaker.PreviewHeight, PreviewHeight)
                                Dim dstFileName As String = sourceFile.PreviewThumbnailStorePath + pageNumber
                                If sourceFile.CancelImageExtraction Then
                                    Exit Sub
                                End If
                                Helper.ZoomImageNew(webServiceServer, vFirstPicture, dstFileName, bitmapNewSize)
                                sourceFile.CurrentExtractedPagePathToPreview = pageNumber
                                pageNumber = Helper.GetPreviewThumbnailFileName(sourceFile.DocumentPath, sourceFile.DocumentVersionId, i + 1, Gartania.AsposeFunctions.PreviewThumbnailMaker.ThumbnailHeight, Gartania.AsposeFunctions.PreviewThumbnailMaker.ThumbnailHeight)
                                dstFileName = sourceFile.PreviewThumbnailStorePath + pageNumber
                                If sourceFile.CancelImageExtraction Then
                                    Exit Sub
                                End If
                                Helper.ZoomImageNew(webServiceServer, vFirstPicture, dstFileName, bitmapNewSize2)
                                sourceFile.CurrentExtractedPagePathToThumbnail = pageNumber
                            Catch ex As Exception
                                ' The error stays on the row that the Finally saves, and i still
                                ' advances, so extraction continues with the next page.
                                sourceFile.CurrentExtractedPageErrorMessage = ex.ToString

                            Finally
                                If Not sourceFile.CancelImageExtraction Then
                                    ' The row for the last allowed page carries
                                    ' NeedToContinueImageExtraction False.
                                    If i = pageNumberToExtract - 1 Then
                                        sourceFile.NeedToContinueImageExtraction = False
                                    End If
                                    i = i + 1
                                    DBHelper.SaveDocumentPreviewThumbnailPathes(sourceFile)
                                End If
                            End Try
                        Next j
                    End If
                Next s
            End If
            If sourceFile.CancelImageExtraction Then
                Exit Sub
            End If
            AddLastVirtualPage(webServiceServer, provider, sourceFile)
        Catch ex As Exception
            If Not sourceFile.CancelImageExtraction Then
                sourceFile.CurrentExtractedPageErrorMessage = ex.ToString
                DBHelper.SaveDocumentPreviewThumbnailPathes(sourceFile)
            End If
        Finally
            If Not sourceFile.CancelImageExtraction Then
                DBHelper.DeleteDocumentPreviewThumbnailPathes(sourceFile, sourceFile.CurrentExtractedPageNumber)
            End If
            If vFirstPicture IsNot Nothing Then
                vFirstPicture.Dispose()
            End If
            If workbook IsNot Nothing Then
                workbook.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Renders slide pageNumber at scale 1 in both directions, encodes it as PNG in memory and
    ''' decodes that into a new Bitmap; anything other than a Presentation yields Nothing.
    ''' </summary>
    Private Shared Function GetBitmapFromPresentationSlide(presentation As Object, pageNumber As Integer) As Bitmap
        If TypeOf presentation Is Presentation Then
            Using image As Aspose.Slides.IImage = CType(presentation, Presentation).Slides(pageNumber).GetImage(1, 1)
                Using ms = New MemoryStream()
                    image.Save(ms, Aspose.Slides.ImageFormat.Png)
                    ms.Position = 0
                    Return New Bitmap(ms)
                End Using
            End Using
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Adds one extra page after the last extracted one, only when the page count was capped, by
    ''' copying a stock JPEG from the LastPictures folder next to the executing assembly into the
    ''' store. Example: a 35-page document has 20 pages, so the copies are named with
    ''' _21_800x800.jpg and _21_142x142.jpg; IsLandscape picks the landscape or portrait pair.
    ''' </summary>
    Private Shared Sub AddLastVirtualPage(webServiceServer As DocumentStoreServiceClient, provider As GartaNia.Fundamentals.Model.Provider, ByRef sourceFile As DocumentToCreateThumbnailPreview)
        If sourceFile.UsePageCountLimitation Then
            Try
                ' Builds on the CurrentExtractedPageNumber left by the page loop; the fields are
                ' cleared so the saved row describes only this page.
                sourceFile.CurrentExtractedPageNumber += 1
                sourceFile.CurrentExtractedPageErrorMessage = String.Empty
                sourceFile.CurrentExtractedPagePathToPreview = String.Empty
                sourceFile.CurrentExtractedPagePathToThumbnail = String.Empty
                Dim pageNumber As String
                If sourceFile.IsLandscape Then
                    pageNumber = Helper.GetPreviewThumbnailFileName(sourceFile.DocumentPath, sourceFile.DocumentVersionId, sourceFile.CurrentExtractedPageNumber, PreviewHeight, PreviewHeight)
                    Dim dstFileName As String = sourceFile.PreviewThumbnailStorePath + pageNumber
                    If sourceFile.CancelImageExtraction Then
                        Exit Sub
                    End If
                    Helper.CopyFile(webServiceServer, Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) + "\LastPictures\LastPreviewLandscape.jpg", dstFileName)
                    sourceFile.CurrentExtractedPagePathToPreview = pageNumber
                    pageNumber = Helper.GetPreviewThumbnailFileName(sourceFile.DocumentPath, sourceFile.DocumentVersionId, sourceFile.CurrentExtractedPageNumber, ThumbnailHeight, ThumbnailHeight)
                    dstFileName = sourceFile.PreviewThumbnailStorePath + pageNumber
                    If sourceFile.CancelImageExtraction Then
                        Exit Sub
                    End If
                    Helper.CopyFile(webServiceServer, Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) + "\LastPictures\LastThumbnailLandscape.jpg", dstFileName)
                    sourceFile.CurrentExtractedPagePathToThumbnail = pageNumber
                Else
                    pageNumber = Helper.GetPreviewThumbnailFileName(sourceFile.DocumentPath, sourceFile.DocumentVersionId, sourceFile.CurrentExtractedPageNumber, PreviewHeight, PreviewHeight)
                    Dim dstFileName As String = sourceFile.PreviewThumbnailStorePath + pageNumber
                    If sourceFile.CancelImageExtraction Then
                        Exit Sub
                    End If
                    Helper.CopyFile(webServiceServer, Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) + "\LastPictures\LastPreviewPortrait.jpg", dstFileName)
                    sourceFile.CurrentExtractedPagePathToPreview = pageNumber
                    pageNumber = Helper.GetPreviewThumbnailFileName(sourceFile.DocumentPath, sourceFile.DocumentVersionId, sourceFile.CurrentExtractedPageNumber, ThumbnailHeight, ThumbnailHeight)
                    dstFileName = sourceFile.PreviewThumbnailStorePath + pageNumber
                    If sourceFile.CancelImageExtraction Then
                        Exit Sub
                    End If
                    Helper.CopyFile(webServiceServer, Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) + "\LastPictures\LastThumbnailPortrait.jpg", dstFileName)
                    sourceFile.CurrentExtractedPagePathToThumbnail = pageNumber
                End If
            Catch ex As Exception
                ' A failed copy is recorded on this page's row rather than thrown to the caller.
                sourceFile.CurrentExtractedPageErrorMessage = ex.ToString
            Finally
                ' Exit Sub still runs this Finally, so the row is saved only when the run is
                ' not cancelled.
                If Not sourceFile.CancelImageExtraction Then
                    DBHelper.SaveDocumentPreviewThumbnailPathes(sourceFile)
                End If
            End Try
        End If
    End Sub
#End Region

End Class
