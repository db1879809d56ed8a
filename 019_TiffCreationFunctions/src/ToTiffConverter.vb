' Converts office documents, mail messages, diagrams, PDFs and images into TIFF files using the
' Aspose libraries and System.Drawing. ConvertToTiff looks at the lower-cased file extension and
' sends the file to one converter per format family. The three-argument overload also names each
' output with a running counter and records it as an ArchiveDocument; that list is serialized to
' XML for the caller. A mail message is saved as MHT, rendered to an image by HtmlRenderer on a
' separate STA thread through shared static fields, and each attachment goes back through the same
' dispatcher, so nested messages recurse. The counter, the document list and the accumulated error
' text persist across calls until ResetCounter or the next public overload call clears them.
Option Explicit On

Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.Model
Imports Aspose
Imports System.Globalization
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Drawing
Imports System.Threading
Imports GartaNia.Fundamentals.Model.Archiving
Imports GartaNia.Fundamentals.Model.Project
Imports System.Text
Imports Aspose.Cells.Rendering
Imports Aspose.Cells.Drawing
Imports Aspose.Cells
Imports Aspose.Slides.Export
Imports Aspose.Slides
Imports Aspose.Pdf
Imports Aspose.Words
Imports Aspose.Tasks
Imports Aspose.Tasks.Saving
Imports Aspose.Tasks.Visualization
Imports Aspose.Words.Tables
Imports Aspose.Diagram
Imports Aspose.Email
Imports Aspose.Words.Saving
Imports System.Windows.Forms
Imports Aspose.Email.Saving
Imports Aspose.Email.Tools.Search
Imports Aspose.Email.Vendors

Public Class ToTiffConverter
    ''' <summary>
    ''' Extensions the dispatchers recognise. ConvertMsg also loads ".mht", but no dispatcher branch
    ''' routes that extension to it.
    ''' </summary>
    Public Shared Property SupportedFormats() As String() = {".msg", ".eml", ".pptx", ".ppt", ".doc", ".docx", ".xls", ".xlsx", ".xlsm", ".vsd", ".vsx", ".vdx", ".vss", ".pdf", ".bmp", ".jpg", ".jpeg", ".gif", ".png", ".tif", ".tiff", ".rtf", ".txt", ".xml"}
    Private Property Provider As Provider
    ''' <summary>
    ''' Running number used to name outputs, such as "1.tiff" and "2.tiff". Only ResetCounter sets
    ''' it back to zero, so numbering continues across calls.
    ''' </summary>
    Private _FileCounter As Integer = 0
    ''' <summary>
    ''' Grows by one entry for every ConvertToTiffInternal call, attachments included. Each returned
    ''' documentXML therefore describes every document since the last ResetCounter, not only the
    ''' latest one.
    ''' </summary>
    Private Property DocumentsCollection As New GartaNiaObjectList(Of ArchiveDocument)
    ''' <summary>
    ''' Error messages are appended without separators. Only the three-argument ConvertToTiff clears
    ''' this field.
    ''' </summary>
    Private _InnerExceptions As String
    Public ReadOnly Property Exceptions() As String
        Get
            Return Me._InnerExceptions
        End Get
    End Property
    ''' <summary>
    ''' Set by ConvertMsg to the path of the rendered message body. The two-argument ConvertToTiff
    ''' then moves that file to the requested name.
    ''' </summary>
    Public Property LastCreatedTiffFile As String = String.Empty
    Public Sub New(ByVal provider As Provider)
        _Provider = provider
    End Sub

    ''' <summary>
    ''' Call between batches so that output numbering restarts at 1.tiff and earlier documents drop
    ''' out of the XML.
    ''' </summary>
    Public Sub ResetCounter()
        Me._FileCounter = 0
        Me.DocumentsCollection.Clear()
    End Sub

    ''' <summary>
    ''' Converts one file to an explicit output name without touching the counter-based bookkeeping.
    ''' It returns False for an unknown extension or any exception, and it does not record the
    ''' exception message in Exceptions.
    ''' </summary>
    Public Function ConvertToTiff(ByVal resourceFileName As String, ByVal resultFileName As String) As Boolean
        Dim buf As String = resourceFileName.ToLower
        ' Only the directory of the result is used, and only by the mail branch. That branch
        ' writes into the directory first and renames the file afterwards.
        Dim resultFileNameInfo As New FileInfo(resultFileName)
        Dim resultPath As String = resultFileNameInfo.Directory.FullName
        Try
            ' The branch order matters: ".pptx" is tested before ".ppt" because both are checked
            ' with EndsWith, and a plain ".ppt" name never ends with ".pptx".
            If buf.EndsWith(".msg") OrElse buf.EndsWith(".eml") Then
                Dim res As Boolean = ConvertMsg(resourceFileName, resultPath, True)
                If res Then
                    ' ConvertMsg names the body image after the current counter value, so the file
                    ' is moved from there to the caller's name. The move only happens when the
                    ' whole message, including its attachments, succeeded.
                    System.IO.File.Move(LastCreatedTiffFile, resultFileName)
                End If
                Return res
            ElseIf buf.EndsWith(".pptx") Then
                ConvertPptx(resourceFileName, resultFileName)
                Return True
            ElseIf buf.EndsWith(".ppt") Then
                ConvertPpt(resourceFileName, resultFileName)
                Return True
            ElseIf buf.EndsWith(".doc") OrElse buf.EndsWith(".docx") OrElse buf.EndsWith(".rtf") OrElse buf.EndsWith(".txt") OrElse buf.EndsWith(".xml") Then
                ConvertDoc(resourceFileName, resultFileName)
                Return True
            ElseIf buf.EndsWith(".xls") OrElse buf.EndsWith(".xlsx") OrElse buf.EndsWith(".xlsm") Then
                ConvertXls(resourceFileName, resultFileName)
                Return True
            ElseIf buf.EndsWith(".vsd") OrElse buf.EndsWith(".vsx") OrElse buf.EndsWith(".vdx") OrElse buf.EndsWith(".vss") Then
                ConvertDiagram(resourceFileName, resultFileName)
                Return True
            ElseIf buf.EndsWith(".pdf") Then
                ConvertPdf(resourceFileName, resultFileName)
                Return True
            ElseIf buf.EndsWith(".bmp") OrElse buf.EndsWith(".gif") OrElse buf.EndsWith(".jpeg") OrElse buf.EndsWith(".jpg") OrElse buf.EndsWith(".png") OrElse buf.EndsWith(".tif") OrElse buf.EndsWith(".tiff") Then
                ' Here TIFF input is re-saved by ConvertImage, whereas ConvertToTiffInternal sends
                ' TIFF input to ConvertTifToTif.
                ConvertImage(resourceFileName, resultFileName)
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
        Return False
    End Function

    Public Function ConvertToTiff(ByVal resourceFileName As String, ByVal resultPath As String, ByRef documentXML As String) As Boolean
        ' Clearing the error text here, and not in the internal routine, lets recursive calls for
        ' attachments add to one combined message.
        Me._InnerExceptions = String.Empty
        Return ConvertToTiffInternal(resourceFileName, resultPath, documentXML)
    End Function


    ''' <summary>
    ''' Allocates the next counter number, adds an ArchiveDocument for it, and dispatches by
    ''' extension. documentXML receives the serialized list on every path. The entry is flagged as
    ''' not converted on an exception or an unknown extension.
    ''' </summary>
    Private Function ConvertToTiffInternal(ByVal resourceFileName As String, ByVal resultPath As String, ByRef documentXML As String) As Boolean

        Dim archDocument As ArchiveDocument = ArchiveDocument.Create(Provider)
        Dim resultFileName As String
        Dim buf As String
        ' The counter is increased before the extension check, so an unsupported file still uses
        ' up a number. For example, calls for a.pdf, b.zip and c.doc produce 1.tiff, no file for
        ' 2, and 3.tiff.
        Me._FileCounter += 1
        ' The name is the text after the last backslash, so "C:\in\report.pdf" gives "report.pdf".
        ' A name without a backslash is kept whole because LastIndexOf returns -1.
        archDocument.DocumentName = resourceFileName.Substring(resourceFileName.LastIndexOf("\") + 1)
        resultFileName = resultPath + "\" + Me._FileCounter.ToString() + ".tiff"

        archDocument.FileName = Me._FileCounter.ToString() + ".tiff"
        archDocument.Converted = True
        ' The entry is added before the conversion is attempted. A failure is later shown by
        ' setting Converted to False on this same object.
        Me.DocumentsCollection.Add(archDocument)

        buf = resourceFileName.ToLower
        Try
            If buf.EndsWith(".msg") OrElse buf.EndsWith(".eml") Then
                Dim res As Boolean = ConvertMsg(resourceFileName, resultPath, True)
                ' The entry is marked as failed only if the body image was not written either. A
                ' body that rendered, with one failed attachment, stays Converted = True while the
                ' method still returns False.
                If Not res AndAlso Not System.IO.File.Exists(resultFileName) Then
                    archDocument.Converted = False
                End If
                ' By this point the attachments have added their own entries after this one, so
                ' the XML lists the message followed by its attachments.
                documentXML = DocumentsCollection.ToXMLString()
                Return res
            ElseIf buf.EndsWith(".pptx") Then
                ConvertPptx(resourceFileName, resultFileName)
                documentXML = DocumentsCollection.ToXMLString()
                Return True
            ElseIf buf.EndsWith(".ppt") Then
                ConvertPpt(resourceFileName, resultFileName)
                documentXML = DocumentsCollection.ToXMLString()
                Return True
            ElseIf buf.EndsWith(".doc") OrElse buf.EndsWith(".docx") OrElse buf.EndsWith(".rtf") OrElse buf.EndsWith(".txt") OrElse buf.EndsWith(".xml") Then
                ConvertDoc(resourceFileName, resultFileName)
                documentXML = DocumentsCollection.ToXMLString()
                Return True
            ElseIf buf.EndsWith(".xls") OrElse buf.EndsWith(".xlsx") OrElse buf.EndsWith(".xlsm") Then
                ConvertXls(resourceFileName, resultFileName)
                documentXML = DocumentsCollection.ToXMLString()
                Return True
            ElseIf buf.EndsWith(".vsd") OrElse buf.EndsWith(".vsx") OrElse buf.EndsWith(".vdx") OrElse buf.EndsWith(".vss") Then
                ConvertDiagram(resourceFileName, resultFileName)
                documentXML = DocumentsCollection.ToXMLString()
                Return True
            ElseIf buf.EndsWith(".pdf") Then
                ConvertPdf(resourceFileName, resultFileName)
                documentXML = DocumentsCollection.ToXMLString()
                Return True
            ElseIf buf.EndsWith(".tif") OrElse buf.EndsWith(".tiff") Then
                ' For images, the XML is serialized before the conversion. If the conversion
                ' throws, the Catch block marks the entry and serializes the list again, so the
                ' caller still gets the failed state.
                documentXML = DocumentsCollection.ToXMLString()
                ConvertTifToTif(resourceFileName, resultFileName)
                Return True
            ElseIf buf.EndsWith(".bmp") OrElse buf.EndsWith(".gif") OrElse buf.EndsWith(".jpeg") OrElse buf.EndsWith(".jpg") OrElse buf.EndsWith(".png") Then
                documentXML = DocumentsCollection.ToXMLString()
                ConvertImage(resourceFileName, resultFileName)
                Return True
            End If

        Catch ex As Exception
            ' Any converter exception ends up here, and the message is appended to the accumulated
            ' error text.
            archDocument.Converted = False
            documentXML = DocumentsCollection.ToXMLString()
            Me._InnerExceptions += ex.Message
            Return False
        End Try
        ' Reached only when no extension matched, and nothing was written to disk.
        archDocument.Converted = False
        documentXML = DocumentsCollection.ToXMLString()
        Return False
    End Function

    ''' <summary>
    ''' Tries 300 dpi first, then retries once at 200 dpi, writing to the same file. If the retry
    ''' also fails, its exception goes up to the caller.
    ''' </summary>
    Public Shared Sub ConvertPdf(ByVal sourceFile As String, ByVal resultFilename As String)
        Try
            ConvertPdfEx(sourceFile, resultFilename, 300)
        Catch ex As Exception
            Try
                'Try with another resolution
                ConvertPdfEx(sourceFile, resultFilename, 200)
            Catch ex1 As Exception
                Throw
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Binds the PDF, renders every page at the given square resolution, and writes a single
    ''' LZW-compressed TIFF. The Using block disposes the converter even when saving throws.
    ''' </summary>
    Private Shared Sub ConvertPdfEx(ByVal sourceFile As String, ByVal resultFilename As String, ByVal resolution As Integer)
        Using pdf As New Aspose.Pdf.Facades.PdfConverter()
            pdf.BindPdf(sourceFile)
            pdf.Resolution = New Aspose.Pdf.Devices.Resolution(resolution)
            pdf.SaveAsTIFF(resultFilename, Aspose.Pdf.Devices.CompressionType.LZW)
        End Using
    End Sub

    ''' <summary>
    ''' Writes one TIFF per worksheet next to the source file, named from the source path plus a
    ''' sheet number. For example, "C:\a\book.xlsx" gives "C:\a\book.xlsx1.tiff" and
    ''' "C:\a\book.xlsx2.tiff". OnePagePerSheet puts each sheet on a single image.
    ''' </summary>
    Private Shared Sub ConvertXlsSimple(sourceFile As String)
        Dim workbook As New Aspose.Cells.Workbook(sourceFile)
        Dim options As New ImageOrPrintOptions
        options.ImageType = Aspose.Cells.Drawing.ImageType.Tiff

        options.TiffCompression = Aspose.Cells.Rendering.TiffCompression.CompressionLZW
        options.OnePagePerSheet = True

        Dim sheetIndex As Integer = 1
        For Each sheet As Worksheet In workbook.Worksheets
            Dim sheetRender As New SheetRender(sheet, options)
            sheetRender.ToTiff(sourceFile & sheetIndex.ToString & ".tiff")
            sheetIndex += 1
        Next
    End Sub

    ''' <summary>
    ''' Renders the whole workbook into the single result file at 300 dpi with LZW compression.
    ''' IgnoreBlank skips empty printed pages.
    ''' </summary>
    Private Shared Sub ConvertXls(sourceFile As String, resultFile As String)
        Dim workbook As New Aspose.Cells.Workbook(sourceFile)
        Dim options As New ImageOrPrintOptions
        options.ImageType = Aspose.Cells.Drawing.ImageType.Tiff

        options.TiffCompression = Aspose.Cells.Rendering.TiffCompression.CompressionLZW
        options.HorizontalResolution = 300
        options.VerticalResolution = 300
        options.PrintingPage = PrintingPageType.IgnoreBlank

        ' Margins are set to zero on the loaded workbook only, so the rendered pages have no blank
        ' border. The source file is not saved back.
        For Each sheet As Worksheet In workbook.Worksheets
            sheet.PageSetup.LeftMargin = 0.0
            sheet.PageSetup.RightMargin = 0.0
            sheet.PageSetup.TopMargin = 0.0
            sheet.PageSetup.BottomMargin = 0.0
        Next

        ' WorkbookRender works across all worksheets, unlike SheetRender, so every sheet ends up
        ' as pages of one TIFF.
        Dim book As WorkbookRender = New WorkbookRender(workbook, options)
        book.ToImage(resultFile)
    End Sub

    'docx to Tiff using AsposeLib
    Private Shared Sub ConvertDoc(sourceFile As String, resultFile As String)
        ' Aspose.Words loads each extension this branch accepts (doc, docx, rtf, txt, xml). The
        ' Tiff save format writes all pages into one multi-page file at 300 dpi with LZW
        ' compression.
        Dim document = New Aspose.Words.Document(sourceFile)

        Dim options As New Aspose.Words.Saving.ImageSaveOptions(Aspose.Words.SaveFormat.Tiff)
        options.TiffCompression = Aspose.Words.Saving.TiffCompression.Lzw
        options.Resolution = 300

        document.Save(resultFile, options)
    End Sub

    ''' <summary>
    ''' Scales every cell by the same factor so that the widest row exactly fills the space
    ''' available. Narrower rows shrink or grow in proportion and stay narrower.
    ''' </summary>
    Public Shared Sub FitTableToPageWidth(ByVal table As Aspose.Words.Tables.Table)
        Dim maxRowWidth As Double = 0.0
        For Each row As Aspose.Words.Tables.Row In table.Rows
            Dim rowWidth As Double = 0.0
            For Each cell As Aspose.Words.Tables.Cell In row.Cells
                rowWidth += cell.CellFormat.Width
            Next
            maxRowWidth = Math.Max(maxRowWidth, rowWidth)
        Next

        ' A table inside another table is limited to its enclosing cell's width. A top-level table
        ' is limited to the page width minus the left and right margins.
        Dim maxAllowedWidth As Double
        Dim cellAncestor As Aspose.Words.Tables.Cell = CType(table.GetAncestor(Aspose.Words.NodeType.Cell), Aspose.Words.Tables.Cell)
        If cellAncestor Is Nothing Then
            Dim sectAncestor As Aspose.Words.Section = CType(table.GetAncestor(Aspose.Words.NodeType.Section), Aspose.Words.Section)
            maxAllowedWidth = (sectAncestor.PageSetup.PageWidth - (sectAncestor.PageSetup.LeftMargin + sectAncestor.PageSetup.RightMargin))
        Else
            maxAllowedWidth = cellAncestor.CellFormat.Width
        End If

        For Each row As Aspose.Words.Tables.Row In table.Rows
            For Each cell As Aspose.Words.Tables.Cell In row.Cells
                ' Example: cells of 100 and 200 make the widest row 300. On a 612-wide page with
                ' 72 margins the limit is 468, so the cells become 156 and 312.
                Dim newWidth As Double = cell.CellFormat.Width / maxRowWidth
                cell.CellFormat.Width = newWidth * maxAllowedWidth
            Next
        Next
    End Sub

    ''' <summary>
    ''' Renders every slide as a page of one TIFF at 300 dpi, with LZW compression set explicitly.
    ''' </summary>
    Private Shared Sub ConvertPptx(sourceFile As String, resultFile As String)
        Dim PPTXpresentation As New Aspose.Slides.Presentation(sourceFile)

        Dim options As New Aspose.Slides.Export.TiffOptions()

        ' Set the options for the LZW compression type 
        options.CompressionType = Aspose.Slides.Export.TiffCompressionTypes.LZW

        ' Set the horizontal resolution 
        options.DpiX = 300

        ' Set the vertical resolution 
        options.DpiY = 300
        ' Save the Presentation in TIFF format with the given options. 
        PPTXpresentation.Save(resultFile, Aspose.Slides.Export.SaveFormat.Tiff, options)
    End Sub

    ''' <summary>
    ''' Same as ConvertPptx, except that no compression type is set, so the Slides library's default
    ''' TIFF compression is used.
    ''' </summary>
    Private Shared Sub ConvertPpt(sourceFile As String, resultFile As String)
        Dim PPTXpresentation As New Aspose.Slides.Presentation(sourceFile)

        Dim options As New Aspose.Slides.Export.TiffOptions()

        ' Set the horizontal resolution 
        options.DpiX = 300

        ' Set the vertical resolution 
        options.DpiY = 300
        ' Save the Presentation in TIFF format with the given options. 
        PPTXpresentation.Save(resultFile, Aspose.Slides.Export.SaveFormat.Tiff, options)
    End Sub

    ''' <summary>
    ''' Renders a project file as an A3 Gantt-chart TIFF. The stream is rewound to the start before
    ''' the project is built from it.
    ''' </summary>
    Private Shared Sub ConvertTask(ByVal sourceFile As String, ByVal resultFile As String)
        ' Open an MPP file in a stream.
        Using fs As Stream = New FileStream(sourceFile, FileMode.Open, FileAccess.Read)
            ' Instantiate a Task object by using a stream object.
            fs.Position = 0
            Dim t As New Aspose.Tasks.Project(fs)
            ' Access the calendar, the start date and the finish date of the first task.
            Dim firstTask As Aspose.Tasks.Task = t.RootTask.Children.GetById(1)
            Dim taskCalendar As Aspose.Tasks.Calendar = firstTask.Get(Tsk.Calendar)
            Dim startDate As Date = firstTask.Get(Tsk.Start)
            Dim stopDate As Date = firstTask.Get(Tsk.Finish)
            ' Render the image using ImageSaveOptions class. You can also fit content
            ' that will let you fit the text based on the size of the image.
            ' Rolling up the Gantt chart can be done using RollUpGanttBars.
            ' It is very useful to set drawing non working time to visualize the
            ' changing timings.
            Dim options As New Aspose.Tasks.Saving.ImageSaveOptions(Aspose.Tasks.Saving.SaveFileFormat.TIFF)
            ' FitContent sizes the chart to its text, RollUpGanttBars folds subtask bars into
            ' their parents, and DrawNonWorkingTime shades non-working periods.
            options.PresentationFormat = Aspose.Tasks.Visualization.PresentationFormat.GanttChart
            options.FitContent = True
            options.RollUpGanttBars = True
            options.DrawNonWorkingTime = True
            options.PageSize = Aspose.Tasks.Visualization.PageSize.A3
            t.Save(resultFile, options)
        End Using
    End Sub

    Private Shared Function ToCustomDateFormat(ByVal convertDate As Date) As String
        Dim day As String = String.Empty

        ' The day name comes from the DayOfWeek enum name, cut to three letters, and day and month
        ' are padded to two digits. For example, Friday with day 7 and month 9 gives "Fri 07-09-"
        ' followed by the year.
        day = String.Format("{0} {1}-{2}-{3}", System.Enum.GetName(GetType(DayOfWeek), convertDate.DayOfWeek).Substring(0, 3), convertDate.Day.ToString().PadLeft(2, "0"c), convertDate.Month.ToString().PadLeft(2, "0"c), convertDate.Year)

        Return day
    End Function

    ''' <summary>
    ''' Renders a message body to "&lt;counter&gt;.tiff" in resultPath. If attachment processing is
    ''' requested, it then converts each non-HTML attachment through ConvertToTiffInternal. It
    ''' returns False if the body render fails, and it combines the attachment results with And.
    ''' </summary>
    Public Function ConvertMsg(ByVal sourceFile As String, ByVal resultPath As String, Optional ByVal processAttchments As Boolean = True) As Boolean
        Dim res As Boolean = True
        Dim msg As MailMessage = Nothing
        ' The loader is chosen by extension. MHT files are accepted here even though the
        ' dispatchers never send them.
        If sourceFile.ToLower.EndsWith(".msg") Then
            msg = MailMessage.Load(sourceFile, New MsgLoadOptions())
        ElseIf sourceFile.ToLower.EndsWith(".eml") Then
            msg = MailMessage.Load(sourceFile, New EmlLoadOptions())
        ElseIf sourceFile.ToLower.EndsWith(".mht") Then
            msg = MailMessage.Load(sourceFile, New MhtmlLoadOptions())
        End If

        Try
            Dim ms As New MhtSaveOptions()
            ' These flags are OR-ed onto the default MHT formatting. They move styles, drop CSS
            ' and wrap the output in MHT-compliant HTML before the browser renders it.
            ms.MhtFormatOptions = MhtFormatOptions.Default Or (MhtFormatOptions.MoveStyles Or MhtFormatOptions.DropCSS Or MhtFormatOptions.WrapInMhtCompliantHtml)
            ' A GUID name keeps the temporary MHT from colliding with the numbered TIFFs or with
            ' attachments saved in the same folder.
            Dim tempFileName As String = Guid.NewGuid.ToString() & ".mht"
            Dim additionSourceFileName As String = resultPath & "\" & tempFileName
            ' Output the HTML to a .mht file
            msg.Save(resultPath & "\" & tempFileName, ms)

            Try
                ' The current counter value is used as it stands, which is the number
                ' ConvertToTiffInternal has just reserved for this message. Attachments processed
                ' below take the next numbers.
                Dim resultTiff As String = resultPath & "\" & _FileCounter.ToString & ".tiff"
                Me.LastCreatedTiffFile = resultTiff
                'mail message
                'We want to run the conversion in STA mode, we must create a new thread and call our conversion routine from that thread
                Dim ths As New Thread(Sub() HtmlRenderer.Render())
                ' WebBrowser needs an STA thread, and Render reads its input and output paths from
                ' Shared fields. Those fields must be set before Start, and only one render can
                ' use them at a time.
                HtmlRenderer.InputUri = additionSourceFileName
                HtmlRenderer.OutputPath = resultTiff
                ths.SetApartmentState(ApartmentState.STA)
                ths.Start()

                ' Polls once a second until the render thread has ended, then
                ' reads the result from the shared fields.
                While ths.IsAlive
                    ' The caller blocks until the render thread ends. It checks once a second, so
                    ' a render that is still running when the first check happens costs at least a
                    ' full second.
                    Thread.Sleep(1000)
                End While

                ' The result is read from the Shared field instead of the thread's return value,
                ' because a thread started this way does not hand back Render's Boolean.
                If Not HtmlRenderer.LastConversionResult Then
                    Me._InnerExceptions += HtmlRenderer.ErrorString
                    Return False
                End If
            Catch ex As Exception
                Me._InnerExceptions += ex.Message
                Return False
            Finally
                ' The temporary MHT is deleted on every exit from this block, including the early
                ' Return False paths.
                GartaNia.Fundamentals.Functions.File.DeleteFile(additionSourceFileName, "")
            End Try

            'If true - process attachments of a message
            If processAttchments Then
                If msg.Attachments.Count > 0 Then
                    For Each attachment In msg.Attachments
                        Dim buf = attachment.Name
                        ' Long names are cut to their first 240 and last 5 characters, which keeps
                        ' a short extension. For example, a 300-character "...x.docx" becomes 245
                        ' characters ending in "x.docx".
                        If buf.Length > 250 Then
                            buf = buf.Substring(0, 240) + buf.Substring(buf.Length - 5)
                        End If
                        Dim additionalSourceFileName As String = resultPath & "\" & RemoveIllegalSymbols(buf)
                        ' If the full path is still over 255 characters, a GUID name with the
                        ' original extension is used instead, so the dispatcher still recognises
                        ' the type.
                        If additionalSourceFileName.Length > 255 Then
                            Dim extension = System.IO.Path.GetExtension(RemoveIllegalSymbols(buf))
                            additionalSourceFileName = resultPath & "\" & Guid.NewGuid.ToString & extension
                        End If
                        'If no html in attachment
                        If Not (additionalSourceFileName.ToLower.EndsWith(".htm") Or additionalSourceFileName.ToLower.EndsWith(".html")) Then
                            'If nested msg
                            If Not (additionalSourceFileName.ToLower.EndsWith(".msg") Or additionalSourceFileName.ToLower.EndsWith(".eml")) Then
                                ' An embedded message whose name lacks a mail extension gets
                                ' ".eml" added. The dispatcher then routes it back into
                                ' ConvertMsg, which converts nested messages recursively.
                                If attachment.ContentType.MediaType.Contains("message") Then
                                    additionalSourceFileName = additionalSourceFileName & ".eml"
                                End If
                            End If

                            'Save attachment to a disk
                            attachment.Save(additionalSourceFileName)

                            Dim addedDompressedXML As String = String.Empty
                            ' Each attachment gets its own counter number and ArchiveDocument
                            ' entry. The XML returned here is not used, because the outer call
                            ' serializes the whole list afterwards.
                            Dim cres As Boolean = ConvertToTiffInternal(additionalSourceFileName, resultPath, addedDompressedXML)
                            ' And is used instead of AndAlso, so one failed attachment makes the
                            ' message result False while the remaining attachments are still
                            ' converted.
                            res = res And cres

                            Try
                                ' The saved copy is only needed as converter input. A failed
                                ' delete is recorded in the error text and does not change the
                                ' result.
                                System.IO.File.Delete(additionalSourceFileName)
                            Catch ex As Exception
                                Me._InnerExceptions += ex.Message
                            End Try

                        End If
                    Next
                End If
            End If
        Finally
            'Release msg resources
            If Not msg Is Nothing Then
                ' Disposal happens in Finally, so the message is released even after an early
                ' Return from the render block.
                msg.Dispose()
                msg = Nothing
            End If
        End Try
        Return res
    End Function

    Private Shared Function RemoveIllegalSymbols(fileName As String) As String
        ' Each listed character becomes an underscore, for example "a:b?.pdf" becomes "a_b_.pdf".
        ' Characters not in the list are kept.
        Return fileName.Replace(":", "_").Replace("!", "_").Replace("@", "_").Replace("#", "_").Replace("$", "_").Replace("^", "_").Replace("&", "_").Replace("*", "_").Replace("?", "_").Replace(";", "_").Replace(">", "_").Replace("<", "_").Replace("=", "_").Replace("""", "_").Replace("\", "_").Replace("/", "_")
    End Function

    ''' <summary>
    ''' Loads any of the Visio extensions the dispatcher routes here and saves it in the Diagram
    ''' library's TIFF format.
    ''' </summary>
    Private Shared Sub ConvertDiagram(sourceFile As String, resultFile As String)
        Dim diag As New Aspose.Diagram.Diagram(sourceFile)
        diag.Save(resultFile, Aspose.Diagram.SaveFileFormat.TIFF)
    End Sub

    ''' <summary>
    ''' Loads the image through GDI+ and saves it with the TIFF encoder's default settings.
    ''' </summary>
    Private Sub ConvertImage(sourceFile As String, resultFile As String)
        Dim resultInfo As String = String.Empty
        Dim infoSource As New FileInfo(sourceFile)
        Dim source As System.Drawing.Image = Nothing
        ' Get the bitmap.
        source = System.Drawing.Image.FromFile(sourceFile)
        Try
            ' Save as TIFF.
            source.Save(resultFile, System.Drawing.Imaging.ImageFormat.Tiff)
        Finally
            ' Disposing the image releases the handle that Image.FromFile keeps on the source file
            ' until the image is disposed.
            If Not source Is Nothing Then
                source.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Re-encodes a TIFF page by page. A single-page file is saved directly with LZW compression. A
    ''' multi-page file is rebuilt through GDI+ multi-frame saving so that every page appears in the
    ''' result.
    ''' </summary>
    Private Sub ConvertTifToTif(sourceFile As String, resultFile As String)
        Dim objImage As System.Drawing.Image = Nothing
        ' Get the bitmap.
        objImage = System.Drawing.Image.FromFile(sourceFile)
        Dim bmp As System.Drawing.Image = Nothing
        Dim img As System.Drawing.Image = Nothing
        Try
            If Not objImage Is Nothing Then
                ' Counting page frames decides between the single-page path and the multi-page
                ' path.
                Dim FrameCount As Integer = objImage.GetFrameCount(FrameDimension.Page)
                If FrameCount = 1 Then
                    Dim info As ImageCodecInfo = GetEncoderInfo("image/tiff")
                    ' Save the TIFF with a different compression method. Use
                    ' the LZW compression.
                    Dim myEncoder As System.Drawing.Imaging.Encoder = System.Drawing.Imaging.Encoder.Compression
                    Dim myEncoderParameters As New EncoderParameters(1)
                    Dim myEncoderParameter As New EncoderParameter(myEncoder, Fix(EncoderValue.CompressionLZW))
                    myEncoderParameters.Param(0) = myEncoderParameter
                    objImage.Save(resultFile, info, myEncoderParameters)
                    If Not objImage Is Nothing Then
                        objImage.Dispose()
                    End If
                    Return
                End If
                ' The first page is copied into a Bitmap and round-tripped through a memory stream
                ' as TIFF. The reloaded image then acts as the writer object for the multi-frame
                ' save.
                Dim stream As New MemoryStream()
                objImage.SelectActiveFrame(FrameDimension.Page, 0)
                bmp = New Bitmap(objImage)
                bmp.Save(stream, ImageFormat.Tiff)

                img = System.Drawing.Image.FromStream(stream)
                Dim tiffCodecInfo As System.Drawing.Imaging.ImageCodecInfo = GetEncoderInfo("image/tiff")

                Dim EncoderParams As System.Drawing.Imaging.EncoderParameters = New System.Drawing.Imaging.EncoderParameters(2)
                ' The first page is written with Save, carrying compression and save-flag
                ' parameters. This opens the multi-page output that the later SaveAdd calls append
                ' to.
                Dim EncoderParam As System.Drawing.Imaging.EncoderParameter = New System.Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Compression, 2L)
                EncoderParams.Param(0) = EncoderParam
                EncoderParam = New System.Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.SaveFlag, 18L)
                EncoderParams.Param(1) = EncoderParam
                img.Save(resultFile, tiffCodecInfo, EncoderParams)
                If Not bmp Is Nothing Then
                    bmp.Dispose()
                End If
                ' Each later page is selected on the source, copied to a fresh Bitmap, and
                ' appended with SaveAdd. For a three-page file, the loop appends pages 1 and 2
                ' after page 0.
                For i As Integer = 1 To FrameCount - 1
                    EncoderParams = New System.Drawing.Imaging.EncoderParameters(2)
                    EncoderParam = New System.Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.SaveFlag, 23L)
                    EncoderParams.Param(0) = EncoderParam
                    EncoderParam = New System.Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Compression, 2L)
                    EncoderParams.Param(1) = EncoderParam
                    objImage.SelectActiveFrame(FrameDimension.Page, i)
                    bmp = New Bitmap(objImage)
                    img.SaveAdd(bmp, EncoderParams)
                    If Not bmp Is Nothing Then
                        bmp.Dispose()
                    End If
                Next
                EncoderParams = New System.Drawing.Imaging.EncoderParameters(1)

                ' A final SaveAdd carrying only a save flag ends the multi-frame sequence so that
                ' the file on disk is complete before the image is disposed.
                EncoderParam = New System.Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.SaveFlag, 20L)
                EncoderParams.Param(0) = EncoderParam
                img.SaveAdd(EncoderParams)
                img.Dispose()
                objImage.Dispose()
            End If
        Finally
            If Not bmp Is Nothing Then
                bmp.Dispose()
            End If
            If Not img Is Nothing Then
                img.Dispose()
            End If
            If Not objImage Is Nothing Then
                objImage.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Searches the installed GDI+ encoders for an exact MIME type match and returns the first one
    ''' found, or Nothing if none matches.
    ''' </summary>
    Private Shared Function GetEncoderInfo(ByVal mimeType As String) As System.Drawing.Imaging.ImageCodecInfo
        Dim j As Integer
        Dim encoders As System.Drawing.Imaging.ImageCodecInfo()
        encoders = System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders()
        For j = 0 To encoders.Length - 1
            If encoders(j).MimeType = mimeType Then
                Return encoders(j)
            End If
        Next j
        Return Nothing
    End Function

    ''' <summary>
    ''' Each Aspose library keeps its own licence state, so the same licence file is applied to all
    ''' seven libraries used here. Run this before the converters.
    ''' </summary>
    Public Sub CheckLicense()
        Dim lic As New Aspose.Cells.License()
        lic.SetLicense("Aspose.Total.lic")
        Dim LicenseW As New Aspose.Words.License()
        LicenseW.SetLicense("Aspose.Total.lic")
        Dim SlidesL As New Aspose.Slides.License
        SlidesL.SetLicense("Aspose.Total.lic")
        Dim pdfL As New Aspose.Pdf.License()
        pdfL.SetLicense("Aspose.Total.lic")
        Dim diag As New Aspose.Diagram.License()
        diag.SetLicense("Aspose.Total.lic")
        Dim Task As New Aspose.Tasks.License
        Task.SetLicense("Aspose.Total.lic")
        Dim Email As New Aspose.Email.License
        Email.SetLicense("Aspose.Total.lic")
    End Sub

End Class

''' <summary>
''' Draws an HTML or MHT page into a TIFF using a WebBrowser control. Input, output and outcome pass
''' through Shared fields, so callers set the fields, run Render on an STA thread, and then read the
''' result.
''' </summary>
Public Class HtmlRenderer

    Public Shared InputUri As String
    Public Shared OutputPath As String
    Public Shared ErrorString As String
    ''' <summary>
    ''' Starts as True and is reset at the beginning of each Render. It therefore reflects only the
    ''' most recent render.
    ''' </summary>
    Public Shared LastConversionResult As Boolean = True

    Public Shared Function Render() As Boolean
        Dim browser As New WebBrowser

        Try
            ' The status is reset first so that an error from an earlier render does not carry
            ' over.
            ErrorString = String.Empty
            LastConversionResult = True
            browser.ScrollBarsEnabled = False
            browser.ScriptErrorsSuppressed = True
            ' Scroll bars are disabled so they are not drawn into the image. Script errors are
            ' suppressed so that no dialog blocks this background thread.
            browser.Navigate(HtmlRenderer.InputUri)

            'Wait for browser to finish rendering
            While browser.ReadyState <> WebBrowserReadyState.Complete
                ' The page loads through this thread's message loop, so messages are pumped until
                ' loading is complete. Without this, ReadyState would never advance.
                System.Windows.Forms.Application.DoEvents()
            End While

            'Resize the browser control based on content sizes
            browser.Width = browser.Document.Body.ScrollRectangle.Width
            ' The control is resized to the body's full scroll size, together with the width set
            ' above, so the whole page is captured instead of only the default viewport.
            browser.Height = browser.Document.Body.ScrollRectangle.Height

            'Draw the web browser into a bitmap
            Using bm As New Bitmap(browser.Width, browser.Height)
                ' The control is drawn into the bitmap and then disposed before the bitmap is
                ' saved as a single-image TIFF at OutputPath.
                browser.DrawToBitmap(bm, New System.Drawing.Rectangle(0, 0, browser.Width, browser.Height))
                browser.Dispose()
                bm.Save(OutputPath, System.Drawing.Imaging.ImageFormat.Tiff)
            End Using
            Return True
        Catch ex As Exception
            ' The stack trace, not the exception message, is stored. ConvertMsg appends it to its
            ' own accumulated error text.
            ErrorString = ex.StackTrace
            LastConversionResult = False
            Return False
        Finally
            If browser IsNot Nothing Then
                browser.Dispose()
                browser = Nothing
            End If
        End Try
    End Function
End Class
