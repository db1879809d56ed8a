' Wraps Aspose.Pdf for several PDF tasks: checking whether a file needs an open password,
' decrypting to a new file, stamping and removing page numbers, building optimization options,
' computing where a page number goes, and detecting images on a page. The password check can keep
' results in a shared, lock-guarded list keyed by path, which ClearBuffer empties. Page-number
' stamping and removal work as a pair through one stamp id, Int32.MaxValue: SetPageNumber gives
' every stamp that id and RemovePageNumber deletes stamps with it on each page. Stamp styling
' comes from the OCRFontSettings module.
Imports System.Drawing
Imports GartaNia.Fundamentals
Imports Aspose.Pdf
Imports Aspose.Pdf.Facades
Imports Aspose.Pdf.Optimization
Public Class Pdf
    ''' <summary>
    ''' Used as the JPEG image quality in GetOptimzationOptions, so images are recompressed at the
    ''' top of the quality scale.
    ''' </summary>
    Public Const DefaultJpgQuality As Integer = 100

    ''' <summary>
    ''' List of encrypted Pdf which will be shared between threads and can used like cache
    ''' </summary>
    Private Shared EncryptedPDFInfoList As New List(Of EncryptedPDFInfo)
    ''' <summary>
    ''' Cache entry: Key is the document path exactly as the caller passed it, compared with =, so
    ''' two spellings of the same file give two entries; IsProtected holds the computed answer.
    ''' </summary>
    Public Class EncryptedPDFInfo

        Public Key As String
        Public IsProtected As Boolean

        Public Sub New()

        End Sub

        Public Sub New(key As String, isProtected As Boolean)
            Me.Key = key
            Me.IsProtected = isProtected
        End Sub

    End Class

    ''' <summary>
    ''' Clear buffer of pdf protection
    ''' </summary>
    Public Shared Sub ClearBuffer()
        ' Locks on the list itself, the same object used around every lookup and insert, so a
        ' clear never interleaves with them.
        SyncLock EncryptedPDFInfoList
            EncryptedPDFInfoList.Clear()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Returns True only when the file is encrypted and also has an open password. It returns False
    ''' for an empty or missing path, a non-.pdf extension or any exception; errorString is set for
    ''' the missing path and the exception but left empty for a wrong extension. With useBuffer the
    ''' first result per path is reused until ClearBuffer, even if the file changes.
    ''' </summary>
    Public Shared Function CheckIfPdfIsPasswordProtected(pathToDocument As String, ByRef errorString As String, Optional useBuffer As Boolean = False) As Boolean
        errorString = String.Empty
        Dim isEncrypted As Boolean = False

        ' OrElse keeps the existence helper from being called with an empty path.
        If String.IsNullOrEmpty(pathToDocument) OrElse (Not Gartania.Functions.File.CheckWaitFileExists(pathToDocument, 1000)) Then
            Try
                If String.IsNullOrEmpty(pathToDocument) Then
                    errorString = "Debug exception: (112513) - CheckIfPdfIsPasswordProtected: pathToDocument is empty"
                Else
                    errorString = String.Format("Debug exception: (112513) - CheckIfPdfIsPasswordProtected: file {0} doesn't exists", pathToDocument)
                End If
                ' Appends the caller's stack trace to help locate the request; any failure while
                ' building the message is swallowed and False is still returned.
                errorString &= vbCrLf & System.Environment.StackTrace
            Catch ex As Exception

            End Try
            Return isEncrypted
        End If

        ' Extension test is case-insensitive after trimming, so " Scan.PDF " passes while
        ' "scan.pdfx" does not.
        If pathToDocument.Trim = "" OrElse (Not pathToDocument.ToLower.Trim.EndsWith(".pdf")) Then
            Return isEncrypted
        End If

        'Sometimes CheckIfPdfIsPasswordProtected can be called more than once at a time for same file 
        'So in order to generate normal result and reduce the time execution we save the encrypted pdf path into shared list to use it like cache.

        If useBuffer Then
            Dim result As EncryptedPDFInfo = Nothing
            SyncLock EncryptedPDFInfoList
                ' Only the lookup is locked; two concurrent callers on an uncached path both run
                ' the full check below, and the re-check at insert keeps a single entry.
                result = EncryptedPDFInfoList.Where(Function(p) p.Key = pathToDocument).FirstOrDefault
            End SyncLock
            If result IsNot Nothing Then
                Return result.IsProtected
            End If
        End If

        Try
            Dim license As New Aspose.Pdf.License
            license.SetLicense("Aspose.Total.lic")

            Dim fileInfo As New Aspose.Pdf.Facades.PdfFileInfo
            Try
                fileInfo.BindPdf(pathToDocument)
                ' An encrypted file without an open password, such as one limited only by
                ' permissions, yields False here.
                isEncrypted = fileInfo.IsEncrypted AndAlso fileInfo.HasOpenPassword
                fileInfo.Close()
            Finally
                ' Disposes even when BindPdf throws, releasing the file before the outer Catch
                ' records the error.
                fileInfo.Dispose()
            End Try
            fileInfo = Nothing

            ' Reached only when the check succeeded, so failures are never cached and are retried
            ' on the next call.
            If useBuffer Then
                SyncLock EncryptedPDFInfoList
                    Dim existing = EncryptedPDFInfoList.Where(Function(p) p.Key = pathToDocument).FirstOrDefault
                    ' Re-checks inside the lock because another thread may have added this path
                    ' since the earlier lookup.
                    If existing Is Nothing Then
                        EncryptedPDFInfoList.Add(New EncryptedPDFInfo(pathToDocument, isEncrypted))
                    End If
                End SyncLock
            End If
        Catch ex As Exception
            errorString = ex.ToString
        End Try
        Return isEncrypted
    End Function

    ''' <summary>
    ''' Writes the decrypted copy beside the source under a new GUID name with a .pdf extension and
    ''' returns that path, or String.Empty on failure with the reason in errorString.
    ''' </summary>
    Public Shared Function DecryptDocument(sourcePath As String, password As String, ByRef errorString As String) As String
        errorString = String.Empty
        Dim newPath = IO.Path.Combine(IO.Path.GetDirectoryName(sourcePath), Guid.NewGuid.ToString + ".pdf")

        Gartania.FileHelperFunctions.File.DeleteFile(newPath, "")
        ' errorString is passed straight through, so the caller sees the decryption error text.
        If Not DecryptPdfDocument(sourcePath, newPath, password, errorString) Then
            newPath = String.Empty
        End If
        Return newPath
    End Function

    ''' <summary>
    ''' True only when Aspose reports a successful decrypt and the output file is then confirmed by
    ''' CheckWaitFileExists with 5000. Exceptions set result False and put the full exception text
    ''' in errorString.
    ''' </summary>
    Public Shared Function DecryptPdfDocument(sourcePath As String, decryptedPath As String, password As String, ByRef errorString As String) As Boolean
        Dim fileSecurity As PdfFileSecurity = Nothing
        errorString = String.Empty
        Dim result As Boolean = False
        Try

            Dim license As New Aspose.Pdf.License
            license.SetLicense("Aspose.Total.lic")

            fileSecurity = New PdfFileSecurity(sourcePath, decryptedPath)
            result = fileSecurity.DecryptFile(password)
            fileSecurity.Close()
        Catch ex As Exception
            result = False
            errorString = ex.ToString
        Finally
            ' The null check covers a constructor that threw before fileSecurity was assigned.
            If fileSecurity IsNot Nothing Then
                fileSecurity.Dispose()
            End If
            fileSecurity = Nothing
        End Try
        If result Then
            ' If decryption reported success but the file is not confirmed, the result becomes
            ' False while errorString stays empty.
            If Not Gartania.FileHelperFunctions.File.CheckWaitFileExists(decryptedPath, 5000) Then
                result = False
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Top_Right evaluates to 1 + 2 = 3, so the values run 0 to 6 without gaps.
    ''' </summary>
    Public Enum PageNumberPositionEnum
        None = 0
        Top_Left = 1
        Top_Center = 2
        Top_Right = Top_Left + Top_Center
        Bottom_Left = 4
        Bottom_Center = 5
        Bottom_Right = 6
    End Enum

    ''' <summary>
    ''' Adds one stamp per page and saves to newFileName. With None no alignment or margin is set,
    ''' yet a stamp is still added with the library defaults.
    ''' </summary>
    Public Shared Sub SetPageNumber(sourcePath As String, newFileName As String, pageNumberPosition As PageNumberPositionEnum)
        Using doc As New Document(sourcePath)

        ' The format text comes from the label lookup with the total page count as its argument;
        ' numbering starts at 1 on the first page.
        Dim pageNumStamp As New PageNumberStamp() With {.Background = False, .Format = Label.GetLabel(OCRFontSettings.PageNumberFormatLabel, New String() {doc.Pages.Count.ToString()}), .StartingNumber = 1}

        pageNumStamp.TextState.FontSize = OCRFontSettings.FontSize
        pageNumStamp.TextState.FontStyle = OCRFontSettings.FontStyle
        pageNumStamp.TextState.ForegroundColor = OCRFontSettings.ForegroundColor

        pageNumStamp.Opacity = OCRFontSettings.Opacity
        pageNumStamp.OutlineOpacity = OCRFontSettings.OutlineOpacity

        ' Horizontal placement: left and right get a 16-unit margin on their side, center gets
        ' none.
        If pageNumberPosition = PageNumberPositionEnum.Bottom_Right OrElse pageNumberPosition = PageNumberPositionEnum.Top_Right Then
            pageNumStamp.HorizontalAlignment = HorizontalAlignment.Right
            pageNumStamp.RightMargin = 16
        End If
        If pageNumberPosition = PageNumberPositionEnum.Bottom_Left OrElse pageNumberPosition = PageNumberPositionEnum.Top_Left Then
            pageNumStamp.HorizontalAlignment = HorizontalAlignment.Left
            pageNumStamp.LeftMargin = 16
        End If
        If pageNumberPosition = PageNumberPositionEnum.Bottom_Center OrElse pageNumberPosition = PageNumberPositionEnum.Top_Center Then
            pageNumStamp.HorizontalAlignment = HorizontalAlignment.Center
        End If

        ' Vertical placement: top positions keep 19 units from the top edge, bottom positions 19
        ' from the bottom.
        If pageNumberPosition = PageNumberPositionEnum.Top_Center OrElse pageNumberPosition = PageNumberPositionEnum.Top_Left OrElse pageNumberPosition = PageNumberPositionEnum.Top_Right Then
            pageNumStamp.TopMargin = 19
            pageNumStamp.VerticalAlignment = VerticalAlignment.Top
        End If
        If pageNumberPosition = PageNumberPositionEnum.Bottom_Center OrElse pageNumberPosition = PageNumberPositionEnum.Bottom_Left OrElse pageNumberPosition = PageNumberPositionEnum.Bottom_Right Then
            pageNumStamp.BottomMargin = 19
            pageNumStamp.VerticalAlignment = VerticalAlignment.Bottom
        End If


        For i = 1 To doc.Pages.Count
            ' The same stamp object is added to every page with id Int32.MaxValue, the id
            ' RemovePageNumber deletes by.
            pageNumStamp.setStampId(Int32.MaxValue)
            doc.Pages(i).AddStamp(pageNumStamp)
        Next
        Try
            ' Clears attributes such as read-only on the source file; any failure is ignored and
            ' the save still runs.
            IO.File.SetAttributes(sourcePath, IO.FileAttributes.Normal)
        Catch
        End Try
        doc.Save(newFileName)
        End Using
    End Sub
    ''' <summary>
    ''' JPEG recompression at DefaultJpgQuality with downsampling to at most 150; the limit is set
    ''' on both the image options and the top-level options. Unused objects and streams are removed
    ''' and repeated page content may be shared.
    ''' </summary>
    Public Shared Function GetOptimzationOptions() As OptimizationOptions
        Dim optimizationOptions As New OptimizationOptions
        With optimizationOptions.ImageCompressionOptions
            .CompressImages = True
            .Encoding = ImageEncoding.Jpeg
            .ImageQuality = DefaultJpgQuality
            .MaxResolution = 150
            .ResizeImages = True
        End With
        optimizationOptions.MaxResoultion = 150
        optimizationOptions.RemoveUnusedObjects = True
        optimizationOptions.RemoveUnusedStreams = True
        optimizationOptions.AllowReusePageContent = True
        Return optimizationOptions
    End Function

    ''' <summary>
    ''' Deletes the Int32.MaxValue stamps SetPageNumber added on every page and saves over the
    ''' source. Any exception is swallowed, so the caller gets no signal when removal fails.
    ''' </summary>
    Public Shared Sub RemovePageNumber(sourcePath As String)
        Try
            ' The Document is opened only to count pages; the editor does the removal and the
            ' save.
            Using doc As New Document(sourcePath)

                Using pdfContentEditor As New PdfContentEditor()
                    pdfContentEditor.BindPdf(sourcePath)


                    For i = 1 To doc.Pages.Count
                        pdfContentEditor.DeleteStampById(i, Int32.MaxValue)
                    Next
                    ' Disposes the Document before the editor writes back to the same path; the
                    ' Using block's later dispose repeats it.
                    doc.Dispose()
                    pdfContentEditor.Save(sourcePath)
                End Using
            End Using
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Calculates number position for Pdf Page (can be used for new added text and also for Image)
    ''' </summary>
    ''' <param name="pageNumberPosition">PositionEnum</param>
    ''' <param name="marginPercent">Margin for number in percent</param>
    ''' <param name="pageSize">Width and Height of the page (size of the page that number is adding to)</param>
    ''' <param name="isImage">Is the number an image?</param>
    ''' <param name="numberTextSize">Size of the number text</param>
    ''' <returns>Position of the new number</returns>
    Public Shared Function CalculateNumberPosition(pageNumberPosition As PageNumberPositionEnum, marginPercent As Integer, pageSize As System.Drawing.Size, isImage As Boolean, numberTextSize As System.Drawing.Size) As Aspose.Pdf.Point
        ' Stays at (0, 0) if anything below throws.
        Dim result As New Aspose.Pdf.Point(0, 0)
        Try
            Dim marginX As Double
            Dim marginY As Double

            ' Example: a 600 x 800 page at 5 percent gives marginX = 30 and marginY = 40.
            marginX = pageSize.Width * (marginPercent / 100)
            marginY = pageSize.Height * (marginPercent / 100)


            ' Text Y counts from the bottom edge and image Y from the top. With 50 x 20 text in
            ' the example, top text gets 800 - 40 - 20 = 740 and a top image 40; bottom positions
            ' swap these. None falls into Case Else and is treated as bottom.
            Select Case pageNumberPosition

                Case PageNumberPositionEnum.Top_Left, PageNumberPositionEnum.Top_Center, PageNumberPositionEnum.Top_Right
                    If isImage Then
                        result.Y = marginY
                    Else
                        result.Y = pageSize.Height - marginY - numberTextSize.Height
                    End If
                Case Else
                    If isImage Then
                        result.Y = pageSize.Height - marginY - numberTextSize.Height
                    Else
                        result.Y = marginY
                    End If
            End Select

            ' With the example, left gives 30, right 600 - 30 - 50 = 520 and center (600 - 50) / 2
            ' = 275; None is also centered.
            Select Case pageNumberPosition
                Case PageNumberPositionEnum.Top_Left, PageNumberPositionEnum.Bottom_Left
                    result.X = marginX
                Case PageNumberPositionEnum.Top_Right, PageNumberPositionEnum.Bottom_Right
                    result.X = pageSize.Width - marginX - numberTextSize.Width
                Case Else
                    result.X = (pageSize.Width - numberTextSize.Width) / 2
            End Select
        Catch ex As Exception

        End Try

        Return result
    End Function


    ''' <summary>
    ''' Maps each position to its label key; a value outside the enum, such as 7, returns
    ''' String.Empty.
    ''' </summary>
    Public Shared Function EnumValueToString(Position As PageNumberPositionEnum) As String


        Select Case Position
            Case PageNumberPositionEnum.None
                Return Label.GetLabel("@PDF_None")

            Case PageNumberPositionEnum.Top_Left
                Return Label.GetLabel("@PDF_TopLeft")

            Case PageNumberPositionEnum.Top_Center
                Return Label.GetLabel("@PDF_TopCenter")

            Case PageNumberPositionEnum.Top_Right
                Return Label.GetLabel("@PDF_TopRight")

            Case PageNumberPositionEnum.Bottom_Left
                Return Label.GetLabel("@PDF_BottomLeft")

            Case PageNumberPositionEnum.Bottom_Center
                Return Label.GetLabel("@PDF_BottomCenter")

            Case PageNumberPositionEnum.Bottom_Right
                Return Label.GetLabel("@PDF_BottomRight")

            Case Else
                Return String.Empty
        End Select


    End Function

    ''' <summary>
    ''' True if the page's own resources list an image or any form XObject does, searched
    ''' recursively. Only resource lists are checked, not whether an image is actually drawn.
    ''' </summary>
    Public Shared Function PdfPageContainsImage(page As Aspose.Pdf.Page) As Boolean
        If page.Resources.Images.Count > 0 Then
            Return True
        End If
        Dim result As Boolean = False
        For Each form In page.Resources.Forms
            ' OrElse skips further recursion once an image is found, though the loop keeps
            ' iterating.
            result = result OrElse PdfFormContainsImage(form)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Same test for a form, recursing into its nested forms.
    ''' </summary>
    Public Shared Function PdfFormContainsImage(form As Aspose.Pdf.XForm) As Boolean
        If form.Resources.Images.Count > 0 Then
            Return True
        End If
        Dim result As Boolean = False
        For Each f In form.Resources.Forms
            result = result OrElse PdfFormContainsImage(f)
        Next
        Return result
    End Function
End Class
''' <summary>
''' Fixed styling for the page-number stamp in SetPageNumber: 10 point bold gray text at 0.5 fill
''' and outline opacity. PageNumberFormatLabel is a label key that Label.GetLabel resolves to the
''' format text.
''' </summary>
Public Module OCRFontSettings

#Region "PageNumber Properties"


    Public ReadOnly Property FontSize() As Single
        Get
            Return 10
        End Get
    End Property

    Public ReadOnly Property FontStyle() As Aspose.Pdf.Text.FontStyles
        Get
            Return Aspose.Pdf.Text.FontStyles.Bold
        End Get
    End Property

    Public ReadOnly Property ForegroundColor() As Aspose.Pdf.Color
        Get
            Return Aspose.Pdf.Color.Gray
        End Get
    End Property

    Public ReadOnly Property Opacity() As Double
        Get
            Return 0.5
        End Get
    End Property

    Public ReadOnly Property OutlineOpacity() As Double
        Get
            Return 0.5
        End Get
    End Property

    Public ReadOnly Property PageNumberFormatLabel() As String
        Get
            Return "@PDF_PageNumber"
        End Get
    End Property

#End Region

End Module
