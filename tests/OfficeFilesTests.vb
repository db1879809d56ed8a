Imports System.IO
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing

' Office files: the Word merge (037), and behind the Aspose licence check the PDF conversion (026),
' the reports (039) and the document, mail and PDF functions (002). A job begins behind the check as
' ../shared/try/README.md tells: the test puts the Aspose stand-in into the state a valid licence
' file leaves (Aspose.LicenseState.Licensed), then the project's own code runs on.
Public Class OfficeFilesTests

    Friend Shared Function TempFile(extension As String) As String
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & extension)
    End Function

    ''' <summary>Runs a job with the Aspose libraries licensed, as a valid licence file leaves them.</summary>
    Friend Shared Sub BehindTheAsposeCheck(job As Action)
        Aspose.LicenseState.Licensed = True
        Try
            job()
        Finally
            Aspose.LicenseState.Licensed = False
        End Try
    End Sub

    ''' <summary>The text of each page of a PDF file, read back through PdfPig.</summary>
    Friend Shared Function PdfPages(pdfPath As String) As List(Of String)
        Using pdf = UglyToad.PdfPig.PdfDocument.Open(pdfPath)
            Return pdf.GetPages().Select(Function(p) p.Text).ToList()
        End Using
    End Function

    Friend Shared Sub WriteDocx(fileName As String, body As Body)
        Using wordDoc = WordprocessingDocument.Create(fileName, DocumentFormat.OpenXml.WordprocessingDocumentType.Document)
            wordDoc.AddMainDocumentPart().Document = New Document(body)
            wordDoc.MainDocumentPart.Document.Save()
        End Using
    End Sub

    Private Shared Function MergeField(name As String) As Paragraph
        Return New Paragraph(New SimpleField(New Run(New Text("«" & name & "»"))) With {.Instruction = " MERGEFIELD " & name & " \* MERGEFORMAT "})
    End Function

    Private Shared Function DocxText(fileName As String) As String
        Using wordDoc = WordprocessingDocument.Open(fileName, False)
            Return wordDoc.MainDocumentPart.Document.Body.InnerText
        End Using
    End Function

    <Fact>
    Public Sub MergeFieldInADocxTakesItsValue()
        Dim docxPath = TempFile(".docx")
        WriteDocx(docxPath, New Body(MergeField("Name")))
        Dim docx As New GartaNia.Office2007merge.DocxDocument(docxPath, New GartaNia.Fundamentals.OpenXmlPropertySet With {
            .PerformMerge = True, .MergeNames = {"Name"}, .MergeValues = {"Anna"},
            .MergeValueTypes = {GartaNia.Fundamentals.Enums.MergeValueType.Text_Plain}})
        docx.Merge()
        Using wordDoc = WordprocessingDocument.Open(docxPath, False)
            Assert.Equal("Anna", wordDoc.MainDocumentPart.Document.Body.InnerText)
            Assert.Empty(wordDoc.MainDocumentPart.Document.Descendants(Of SimpleField)())
        End Using
    End Sub

    ''' <summary>
    ''' 037: a sheet whose A1 is named Items and whose A2 holds 9 takes a grid of two rows below A1,
    ''' then a second merge of Items; gives the values of column A after it.
    ''' </summary>
    Private Shared Function ColumnAAfterTwoGridMerges(secondValue As String) As String()
        Dim xlsxPath = TempFile(".xlsx")
        Dim cell = Function(reference As String, value As String) New DocumentFormat.OpenXml.Spreadsheet.Row(New DocumentFormat.OpenXml.Spreadsheet.Cell With {
            .CellReference = reference, .CellValue = New DocumentFormat.OpenXml.Spreadsheet.CellValue(value)}) With {.RowIndex = CUInt(reference.Substring(1))}
        Using workbook = SpreadsheetDocument.Create(xlsxPath, DocumentFormat.OpenXml.SpreadsheetDocumentType.Workbook)
            Dim workbookPart = workbook.AddWorkbookPart()
            Dim sheetPart = workbookPart.AddNewPart(Of WorksheetPart)()
            sheetPart.Worksheet = New DocumentFormat.OpenXml.Spreadsheet.Worksheet(New DocumentFormat.OpenXml.Spreadsheet.SheetData(cell("A1", "1"), cell("A2", "9")))
            workbookPart.Workbook = New DocumentFormat.OpenXml.Spreadsheet.Workbook(
                New DocumentFormat.OpenXml.Spreadsheet.Sheets(New DocumentFormat.OpenXml.Spreadsheet.Sheet With {.Name = "Sheet1", .SheetId = 1UI, .Id = workbookPart.GetIdOfPart(sheetPart)}),
                New DocumentFormat.OpenXml.Spreadsheet.DefinedNames(New DocumentFormat.OpenXml.Spreadsheet.DefinedName("Sheet1!$A$1") With {.Name = "Items"}))
        End Using
        For Each value In {"<grid><row><c>Pen</c></row><row><c>Ink</c></row></grid>", secondValue}
            Call New GartaNia.Office2007merge.XlsxDocument(xlsxPath, New GartaNia.Fundamentals.OpenXmlPropertySet With {
                .PerformMerge = True, .MergeNames = {"Items"}, .MergeValues = {value},
                .MergeValueTypes = {GartaNia.Fundamentals.Enums.MergeValueType.SimpleGridElement}}).Merge()
        Next
        Using workbook = SpreadsheetDocument.Open(xlsxPath, False)
            Return workbook.WorkbookPart.WorksheetParts.Single().Worksheet.Descendants(Of DocumentFormat.OpenXml.Spreadsheet.Cell)().
                Select(Function(c) c.CellReference.Value & "=" & If(c.CellValue Is Nothing, "", c.CellValue.Text)).ToArray()
        End Using
    End Function

    ''' <summary>037: an empty grid merged again removes the grid rows of the first merge.</summary>
    <Fact>
    Public Sub EmptyGridMergedAgainRemovesTheRowsOfTheFirstMerge()
        Assert.Equal({"A1=", "A2=9"}, ColumnAAfterTwoGridMerges(""))
    End Sub

    ''' <summary>037: a grid of no rows merged again removes the grid rows of the first merge, and only those.</summary>
    <Fact>
    Public Sub GridOfNoRowsMergedAgainKeepsTheRowBelowTheGrid()
        Assert.Equal({"A1=1", "A2=9"}, ColumnAAfterTwoGridMerges("<grid/>"))
    End Sub

    ''' <summary>037: a merge field given a web address as a hyperlink links to that address.</summary>
    <Fact>
    Public Sub HyperlinkMergedIntoADocxLinksToItsWebAddress()
        Dim docxPath = TempFile(".docx")
        WriteDocx(docxPath, New Body(New Paragraph(New Run(New FieldChar With {.FieldCharType = FieldCharValues.Begin}),
            New Run(New FieldCode(" MERGEFIELD Link \* MERGEFORMAT ")), New Run(New FieldChar With {.FieldCharType = FieldCharValues.Separate}),
            New Run(New Text("«Link»")), New Run(New FieldChar With {.FieldCharType = FieldCharValues.End}))))
        Call New GartaNia.Office2007merge.DocxDocument(docxPath, New GartaNia.Fundamentals.OpenXmlPropertySet With {
            .PerformMerge = True, .MergeNames = {"Link"}, .MergeValues = {"https://www.example.com/"},
            .MergeValueTypes = {GartaNia.Fundamentals.Enums.MergeValueType.Text_Hyperlink}}).Merge()
        Using wordDoc = WordprocessingDocument.Open(docxPath, False)
            Dim link = wordDoc.MainDocumentPart.Document.Descendants(Of Hyperlink)().Single()
            Assert.Equal("https://www.example.com/", wordDoc.MainDocumentPart.HyperlinkRelationships.SingleOrDefault(Function(r) r.Id = link.Id?.Value)?.Uri.ToString())
        End Using
    End Sub

    ''' <summary>
    ''' 026: Word, Excel, mail, picture and PDF files become PDFs (a PDF is its own); each PDF has
    ''' the pages and text of its source.
    ''' </summary>
    <Fact>
    Public Sub GetPdfDocument_ConvertsWordExcelMailAndPictureFilesBehindTheCheck()
        Dim docx = TempFile(".docx"), xlsx = TempFile(".xlsx"), eml = TempFile(".eml"), png = TempFile(".png")
        WriteDocx(docx, New Body(New Paragraph(New Run(New Text("Minutes of the board")))))
        Dim workbook As New Aspose.Cells.Workbook()
        workbook.Worksheets(0).Cells(0, 0).PutValue("Budget 2027")
        workbook.Save(xlsx, Aspose.Cells.SaveFormat.Xlsx)
        File.WriteAllText(eml, "From: Anna <anna@example.dk>" & vbCrLf & "To: Bob <bob@example.dk>" & vbCrLf & "Subject: Offer" & vbCrLf &
                          "Date: Mon, 14 Dec 2026 10:00:00 +0100" & vbCrLf & vbCrLf & "Please find the offer." & vbCrLf)
        Using picture As New System.Drawing.Bitmap(300, 200)
            picture.Save(png, System.Drawing.Imaging.ImageFormat.Png)
        End Using
        ' Mails are dated in Windows' "W. Europe Standard Time"; this host's zone files name it Europe/Berlin.
        Dim zones = Directory.CreateDirectory(TempFile("")).FullName
        File.Copy("/usr/share/zoneinfo/Europe/Berlin", Path.Combine(zones, "W. Europe Standard Time"))
        Environment.SetEnvironmentVariable("TZDIR", zones)
        BehindTheAsposeCheck(
            Sub()
                Dim convert = Function(f As String) Document2PDFConvertor.PdfConvertor.GetPdfDocument(f)
                Assert.Contains("Minutes of the board", PdfPages(convert(docx)).Single())
                Assert.Contains("Budget 2027", PdfPages(convert(xlsx)).Single())
                Dim mail = String.Join(" ", PdfPages(Document2PDFConvertor.PdfConvertor.GetPdfDocument(eml, True)))
                Assert.Matches("Subject:\s+Offer", mail)
                Assert.Contains("Please find the offer.", mail)
                Dim picturePdf = convert(png)
                Using pdf = UglyToad.PdfPig.PdfDocument.Open(picturePdf)
                    Assert.Single(pdf.GetPage(1).GetImages())
                    Assert.Equal(1, pdf.NumberOfPages)
                End Using
                Assert.Equal(picturePdf, convert(picturePdf))
            End Sub)
        Environment.SetEnvironmentVariable("TZDIR", Nothing)
    End Sub

    ''' <summary>019 behind the Aspose check: a Word file of three pages becomes a TIFF of three A4 frames at 300 dpi, a page each.</summary>
    <Fact>
    Public Sub TiffOfAWordFileOfThreePagesHasAFrameAPage()
        Dim docx = TempFile(".docx"), tiff = TempFile(".tiff")
        WriteDocx(docx, New Body(Enumerable.Range(1, 130).Select(Function(i) New Paragraph(New Run(New Text("Line " & i)))).ToArray()))
        Dim converter As New TiffCreationFunctions.ToTiffConverter(Nothing)
        BehindTheAsposeCheck(Sub()
                                 converter.CheckLicense()
                                 Assert.True(converter.ConvertToTiff(docx, tiff))
                             End Sub)
        Using result = System.Drawing.Image.FromFile(tiff)
            Assert.Equal(3, result.GetFrameCount(System.Drawing.Imaging.FrameDimension.Page))
            result.SelectActiveFrame(System.Drawing.Imaging.FrameDimension.Page, 2)
            Assert.Equal(New System.Drawing.Size(2479, 3508), result.Size)
        End Using
    End Sub

    ''' <summary>019 behind the Aspose check: a short Word file of three pages made by page breaks (a line break stays a line) becomes three frames.</summary>
    <Fact>
    Public Sub TiffOfAWordFilePagedByBreaksHasAFrameAPage()
        Dim docx = TempFile(".docx"), tiff = TempFile(".tiff")
        WriteDocx(docx, New Body(New Paragraph(New Run(New Text("One"), New Break(), New Text("still one"), New Break With {.Type = BreakValues.Page}, New Text("Two"))),
                                 New Paragraph(New Run(New Break With {.Type = BreakValues.Page})), New Paragraph(New Run(New Text("Three")))))
        Dim converter As New TiffCreationFunctions.ToTiffConverter(Nothing)
        BehindTheAsposeCheck(Sub()
                                 converter.CheckLicense()
                                 Assert.True(converter.ConvertToTiff(docx, tiff))
                             End Sub)
        Using result = System.Drawing.Image.FromFile(tiff)
            Assert.Equal(3, result.GetFrameCount(System.Drawing.Imaging.FrameDimension.Page))
        End Using
    End Sub

    ''' <summary>039's reports refuse where the Aspose licence refuses: nothing is written.</summary>
    <Fact>
    Public Sub PictureFolderReportStopsAtTheAsposeLicence()
        Dim template = TempFile(".docx"), output = TempFile(".docx")
        WriteDocx(template, New Body(MergeField("Project")))
        Dim folderReport As New ReportBase.ReportGenerator({"Project"}, {"P-1"}, New List(Of GartaNia.Fundamentals.Model.ReportGenerator.DocumentInformation), ReportBase.ReportGenerator.ReportType.PictureFolderReport)
        Assert.Throws(Of FileNotFoundException)(Sub() folderReport.ExecuteMerge(template, output, Nothing))
        Assert.False(File.Exists(output))
    End Sub

    ''' <summary>
    ''' 039: the picture-folder report fills the project's fields and repeats its PictureTable region
    ''' per picture; the file report repeats a region per folder; each only for its own report type.
    ''' </summary>
    <Fact>
    Public Sub PictureFolderAndFileReportsMergeTheirValuesBehindTheCheck()
        Dim info = Function(title As String) New GartaNia.Fundamentals.Model.ReportGenerator.DocumentInformation With {.DocumentFieldNames = {"Title"}, .DocumentFieldValues = {title}}
        Dim region = Function(name As String) {MergeField("TableStart:" & name), MergeField("Title"), MergeField("TableEnd:" & name)}
        Dim pictureTemplate = TempFile(".docx"), fileTemplate = TempFile(".docx"), output = TempFile(".docx")
        WriteDocx(pictureTemplate, New Body(region("PictureTable").Concat({MergeField("Project")})))
        WriteDocx(fileTemplate, New Body(region("FolderName_Photos").Concat(region("FolderName_Plans"))))
        Dim pictureReport As New ReportBase.ReportGenerator({"Project"}, {"P-1"}, New List(Of GartaNia.Fundamentals.Model.ReportGenerator.DocumentInformation) From {info("Roof"), info("Door")}, ReportBase.ReportGenerator.ReportType.PictureFolderReport)
        Dim fileReport As New ReportBase.ReportGenerator({"Project"}, {"P-1"}, Nothing, ReportBase.ReportGenerator.ReportType.FileReport)
        BehindTheAsposeCheck(
            Sub()
                pictureReport.ExecuteMerge(pictureTemplate, output, Nothing)
                Assert.Equal("RoofDoorP-1", DocxText(output))
                fileReport.ExecuteMerge(fileTemplate, output, Nothing, New List(Of String) From {"Photos", "Plans"},
                                        New List(Of List(Of GartaNia.Fundamentals.Model.ReportGenerator.DocumentInformation)) From {New List(Of GartaNia.Fundamentals.Model.ReportGenerator.DocumentInformation) From {info("Roof")}, New List(Of GartaNia.Fundamentals.Model.ReportGenerator.DocumentInformation) From {info("Plan A"), info("Plan B")}})
                Assert.Equal("RoofPlan APlan B", DocxText(output))
                Assert.Throws(Of Exception)(Sub() fileReport.ExecuteMerge(pictureTemplate, output, Nothing))
            End Sub)
    End Sub

    ''' <summary>039: the Excel report writes a list view's column titles and rows into a workbook.</summary>
    <Fact>
    Public Sub ExcelReportWritesTheListViewBehindTheCheck()
        Dim view As New Windows.Forms.ListView()
        view.Columns.Add("Name", 200)
        view.Columns.Add("Status", 100)
        view.Items.Add(New Windows.Forms.ListViewItem({"Offer.docx", "Archived"}))
        BehindTheAsposeCheck(Sub() Call New ReportBase.ExcelReport(view).GenerateExcelReport())
        Dim cells = New Aspose.Cells.Workbook(Path.Combine(Path.GetTempPath(), "GartaNia report.xlsx")).Worksheets(0).Cells
        Assert.Equal({"Name", "Status", "Offer.docx", "Archived"}, {cells(0, 0), cells(0, 1), cells(1, 0), cells(1, 1)}.Select(Function(c) c.StringValue))
    End Sub

End Class
