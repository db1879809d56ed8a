' 002 Aspose functions: what the client keeps for the documents it opens, and behind the Aspose
' licence check (OfficeFilesTests.BehindTheAsposeCheck) its mail and PDF functions.
Public Class AsposeFunctionsTests

    Private Shared Function BlankPdf(pages As Integer, Optional userPassword As String = Nothing) As String
        Dim file = OfficeFilesTests.TempFile(".pdf")
        Using pdf As New PdfSharp.Pdf.PdfDocument()
            For i = 1 To pages
                pdf.AddPage()
            Next
            If userPassword IsNot Nothing Then pdf.SecuritySettings.UserPassword = userPassword
            pdf.Save(file)
        End Using
        Return file
    End Function

    ''' <summary>An encrypted PDF opens with the password saved for the account; an unknown account's is refused.</summary>
    <Fact>
    Public Sub PdfPasswordsAreKeptPerAccountAndDecryptTheirPdf()
        Dim manager As New Gartania.AsposeFunctions.DecryptedPDFSavedPasswordManager()
        manager.SetSavedPasswordForPdfDecryption("anna", "first")
        manager.SetSavedPasswordForPdfDecryption("anna", "s3cret")
        Assert.Equal("s3cret", manager.GetSavedPasswordForPdfDecryption("anna"))
        Assert.Equal("", manager.GetSavedPasswordForPdfDecryption("bob"))
        Dim encrypted = BlankPdf(2, "s3cret")
        Dim errorText As String = Nothing
        OfficeFilesTests.BehindTheAsposeCheck(
            Sub()
                Assert.True(Gartania.AsposeFunctions.Pdf.CheckIfPdfIsPasswordProtected(encrypted, errorText))
                Assert.Equal("", Gartania.AsposeFunctions.Pdf.DecryptDocument(encrypted, manager.GetSavedPasswordForPdfDecryption("bob"), errorText))
                Dim decrypted = Gartania.AsposeFunctions.Pdf.DecryptDocument(encrypted, manager.GetSavedPasswordForPdfDecryption("anna"), errorText)
                Assert.False(Gartania.AsposeFunctions.Pdf.CheckIfPdfIsPasswordProtected(decrypted, errorText))
                Assert.Equal(2, OfficeFilesTests.PdfPages(decrypted).Count)
            End Sub)
    End Sub

    ''' <summary>
    ''' The page-number stamp (its label, with no label set loaded, and the page count) goes on every
    ''' page and is removed again by its stamp id.
    ''' </summary>
    <Fact>
    Public Sub PageNumbersAreStampedOnEachPageAndRemoved()
        Dim source = BlankPdf(2), stamped = OfficeFilesTests.TempFile(".pdf")
        OfficeFilesTests.BehindTheAsposeCheck(
            Sub()
                Gartania.AsposeFunctions.Pdf.SetPageNumber(source, stamped, Gartania.AsposeFunctions.Pdf.PageNumberPositionEnum.Bottom_Right)
                Assert.Equal({"@PDF_PageNumber 2", "@PDF_PageNumber 2"}, OfficeFilesTests.PdfPages(stamped))
                Gartania.AsposeFunctions.Pdf.RemovePageNumber(stamped)
                Assert.Equal({"", ""}, OfficeFilesTests.PdfPages(stamped))
            End Sub)
    End Sub

    ''' <summary>DocumentHelper lists a mail's addresses as Outlook does, and writes the Outlook fields into custom data.</summary>
    <Fact>
    Public Sub DocumentHelperListsAMailsAddressesAndCustomData()
        Dim eml = OfficeFilesTests.TempFile(".eml")
        IO.File.WriteAllText(eml, "From: Anna <anna@example.dk>" & vbCrLf & "To: Bob <bob@example.dk>, Carl <carl@example.dk>" & vbCrLf &
                             "Subject: Offer" & vbCrLf & vbCrLf & "Text" & vbCrLf)
        OfficeFilesTests.BehindTheAsposeCheck(
            Sub()
                Dim mail = Aspose.Email.MailMessage.Load(eml)
                Assert.Equal("Bob (bob@example.dk); Carl (carl@example.dk)", Gartania.AsposeFunctions.DocumentHelper.MailAddressCollectionToString(mail.To))
                Assert.Equal("Bob; Carl", Gartania.AsposeFunctions.DocumentHelper.MailAddressCollectionToString(mail.To, False))
                Assert.Equal("bob@example.dk;carl@example.dk", Gartania.AsposeFunctions.DocumentHelper.MailAddressCleanCollectionToString(mail.To))
                Assert.Equal("<customdata><row /><a>1</a><outlookbcc></outlookbcc><outlookcc></outlookcc><outlookfrom>Anna</outlookfrom><outlookto>Bob</outlookto>" &
                             "<outlooksubject>Offer</outlooksubject><outlooktofrom>Anna</outlooktofrom><outlooksentreceiveddate>45000</outlooksentreceiveddate></customdata>",
                             Gartania.AsposeFunctions.DocumentHelper.GetEmailCustomData(mail.Subject, "Anna", "Bob", "", "", "45000", "<customdata><row /><a>1</a></customdata>"))
            End Sub)
    End Sub

    ''' <summary>
    ''' A PDF's pages are grouped by the personal id (CPR) on them: a page without one joins the
    ''' previous page's group, an id that comes back after another's pages starts a group "#2".
    ''' </summary>
    <Fact>
    Public Sub PdfPagesAreGroupedByThePersonalIdOnThem()
        Dim file = OfficeFilesTests.TempFile(".pdf")
        Using pdf As New Aspose.Pdf.Document()
            For Each line In {"Citizen 010203-1234", "Appendix", "Citizen 050607 - 8901", "Citizen 010203-1234"}
                pdf.Pages.Add().Paragraphs.Add(New Aspose.Pdf.Text.TextFragment(line))
            Next
            pdf.Save(file)
        End Using
        OfficeFilesTests.BehindTheAsposeCheck(
            Sub()
                Dim groups = Gartania.AsposeFunctions.Distribution.SplitPagesByCPR(file)
                Assert.Equal({"0102031234", "0506078901", "0102031234#2"}, groups.Keys)
                Assert.Equal({"1 2", "3", "4"}, groups.Values.Select(Function(pages) String.Join(" ", pages)))
            End Sub)
    End Sub

    ''' <summary>
    ''' A Word document's page becomes a preview and a thumbnail, read from and saved to the
    ''' document store (a loopback server here) under names of the document, version and page.
    ''' </summary>
    <Fact>
    Public Sub PreviewAndThumbnailOfAWordPageAreSavedToTheDocumentStore()
        Dim docx = OfficeFilesTests.TempFile(".docx")
        OfficeFilesTests.WriteDocx(docx, New DocumentFormat.OpenXml.Wordprocessing.Body(New DocumentFormat.OpenXml.Wordprocessing.Paragraph(New DocumentFormat.OpenXml.Wordprocessing.Run(New DocumentFormat.OpenXml.Wordprocessing.Text("Minutes of the board meeting")))))
        Dim saved As New Dictionary(Of String, Drawing.Size)
        Dim url = Loopback.Serve(10, Function(request)
                                         Dim body = Newtonsoft.Json.Linq.JObject.Parse(request.Body)
                                         Dim answer As Object = True
                                         If request.Line.Contains("/GetBytes ") Then answer = Convert.ToBase64String(IO.File.ReadAllBytes(docx))
                                         If request.Line.Contains("/SaveFile ") Then
                                             Using picture = Drawing.Image.FromStream(New IO.MemoryStream(Convert.FromBase64String(CStr(body("byteData")))))
                                                 saved(CStr(body("pathTosave"))) = picture.Size
                                             End Using
                                             answer = ""
                                         End If
                                         Return New Loopback.Reply With {.Body = Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(New With {.d = answer}))}
                                     End Function)
        Dim source As New Gartania.AsposeFunctions.DocumentToCreateThumbnailPreview(7, "/store", "/cases/Minutes.docx", False, 3)
        OfficeFilesTests.BehindTheAsposeCheck(
            Sub() Gartania.AsposeFunctions.PreviewThumbnailMaker.CreatePreviewThumbnail(New GartaNia.Fundamentals.WebServiceClient.DocumentStoreServiceClient(New GartaNia.Fundamentals.Model.DocumentStore With {.Url = url}), Nothing, source))
        Assert.Equal("", source.CurrentExtractedPageErrorMessage)
        Assert.Equal({"/store/Related documents/cases/Minutes_3_1_800x800.jpg", "/store/Related documents/cases/Minutes_3_1_142x142.jpg"}, saved.Keys)
        ' The page's white borders are cropped away: its one line is a landscape strip, and the thumbnail is 142 wide.
        Assert.True(source.IsLandscape)
        Assert.Equal(142, saved.Values(1).Width)
        Assert.InRange(saved.Values(0).Width, 143, 800)
    End Sub

    ''' <summary>A page whose content reaches the right and bottom edges keeps its last column and row when its white borders are cropped.</summary>
    <Fact>
    Public Sub CroppingKeepsContentOnTheLastColumnAndRow()
        Using page As New Drawing.Bitmap(40, 30, Drawing.Imaging.PixelFormat.Format24bppRgb)
            Using paint = Drawing.Graphics.FromImage(page)
                paint.Clear(Drawing.Color.White)
            End Using
            page.SetPixel(0, 0, Drawing.Color.Black)
            page.SetPixel(39, 29, Drawing.Color.Black)
            Using cropped = Gartania.AsposeFunctions.CropBorders.CropWhiteBorders(page)
                Assert.Equal(New Drawing.Size(40, 30), cropped.Size)
            End Using
        End Using
    End Sub

End Class
