Imports System.IO
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing

' Office files: the Word merge (037), the PDF conversion (026) and the Word reports (039).
Public Class OfficeFilesTests

    Private Shared Function TempFile(extension As String) As String
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & extension)
    End Function

    Private Shared Sub WriteDocx(fileName As String, body As Body)
        Using wordDoc = WordprocessingDocument.Create(fileName, DocumentFormat.OpenXml.WordprocessingDocumentType.Document)
            wordDoc.AddMainDocumentPart().Document = New Document(body)
            wordDoc.MainDocumentPart.Document.Save()
        End Using
    End Sub

    <Fact>
    Public Sub MergeFieldInADocxTakesItsValue()
        Dim docxPath = TempFile(".docx")
        WriteDocx(docxPath, New Body(New Paragraph(New SimpleField(New Run(New Text("«Name»"))) With {.Instruction = " MERGEFIELD Name \* MERGEFORMAT "})))
        Dim docx As New GartaNia.Office2007merge.DocxDocument(docxPath, New GartaNia.Fundamentals.OpenXmlPropertySet With {
            .PerformMerge = True, .MergeNames = {"Name"}, .MergeValues = {"Anna"},
            .MergeValueTypes = {GartaNia.Fundamentals.Enums.MergeValueType.Text_Plain}})
        docx.Merge()
        Using wordDoc = WordprocessingDocument.Open(docxPath, False)
            Assert.Equal("Anna", wordDoc.MainDocumentPart.Document.Body.InnerText)
            Assert.Empty(wordDoc.MainDocumentPart.Document.Descendants(Of SimpleField)())
        End Using
    End Sub

    <Fact>
    Public Sub DocxConversionToPdfIsRefusedWithoutTheAsposeLicence()
        Assert.Equal(Path.Combine("/tmp/in", "a.pdf"), Document2PDFConvertor.PdfConvertor.GetPdfDocumentPath(Path.Combine("/tmp/in", "a.docx")))
        Dim docxPath = TempFile(".docx")
        WriteDocx(docxPath, New Body(New Paragraph(New Run(New Text("Hello")))))
        ' The licence file is refused (not found), which the conversion takes as a failed IO step.
        Assert.Equal(String.Empty, Document2PDFConvertor.PdfConvertor.GetPdfDocument(docxPath))
        Assert.False(File.Exists(Document2PDFConvertor.PdfConvertor.GetPdfDocumentPath(docxPath)))
    End Sub

    <Fact>
    Public Sub PictureFolderReportStopsAtTheAsposeLicence()
        Dim template = TempFile(".docx"), output = TempFile(".docx")
        WriteDocx(template, New Body(New Paragraph(New Run(New Text("Report")))))
        Dim fileReport As New ReportBase.ReportGenerator({"Project"}, {"P-1"}, New List(Of GartaNia.Fundamentals.Model.ReportGenerator.DocumentInformation), ReportBase.ReportGenerator.ReportType.FileReport)
        Assert.Throws(Of Exception)(Sub() fileReport.ExecuteMerge(template, output, Nothing))
        Dim folderReport As New ReportBase.ReportGenerator({"Project"}, {"P-1"}, New List(Of GartaNia.Fundamentals.Model.ReportGenerator.DocumentInformation), ReportBase.ReportGenerator.ReportType.PictureFolderReport)
        Assert.Throws(Of FileNotFoundException)(Sub() folderReport.ExecuteMerge(template, output, Nothing))
        Assert.False(File.Exists(output))
    End Sub

End Class
