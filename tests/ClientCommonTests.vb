Imports GartaNia.Client.Common.Archiving
Imports GartaNia.Fundamentals.Model

' 003 GartaNiaClientCommon: the archiving report that follows an e-mail import, and the decrypt
' dialog of its PDF attachments.
Public Class ClientCommonTests

    ''' <summary>
    ''' The archiving report lists its items behind the Aspose check, printed by the logged-in user
    ''' (the client's provider, against the server stand-in); with no items it writes nothing.
    ''' </summary>
    <Fact>
    Public Sub ArchivingReportNeedsItemsAndListsThemBehindTheAsposeCheck()
        Dim folder = IO.Path.GetTempPath()
        Assert.Equal("", New EmailArchivingReport(New GartaNiaObjectList(Of EmailArchivingItemProxy)).Generate(folder, Nothing, True))
        Dim items As New GartaNiaObjectList(Of EmailArchivingItemProxy) From {New EmailArchivingItemProxy With {.MailDisplayText = "Offer", .ErrorText = "Locked"}}
        Dim port = ServerStandIn.FreePort()
        Dim server = ServerStandIn.Start(port, ServerStandIn.CopyData())
        Dim contexts = {Global.GartaNia.ApplicationContext.CurrentWebServer, Global.GartaNia.ApplicationContext.CurrentCustomWebServer}
        Dim clientProvider = GartaNia.Client.Common.MyApplication.Provider
        Try
            Global.GartaNia.ApplicationContext.CreateWebServerApplicationContext("http://127.0.0.1:" & port, "http://127.0.0.1:" & port)
            Dim provider = Providers.WebService.Provider.Create(Session.WebServiceSession.Create())
            Users.User.LoadByPassword(provider, "demo", "demo", "")
            GartaNia.Client.Common.MyApplication.Provider = provider
            OfficeFilesTests.BehindTheAsposeCheck(
                Sub()
                    Dim text = String.Join(" ", OfficeFilesTests.PdfPages(New EmailArchivingReport(items).Generate(folder, Nothing, True)))
                    Assert.Contains("Offer", text)
                    Assert.Contains("Locked", text)
                End Sub)
        Finally
            Global.GartaNia.ApplicationContext.CurrentWebServer = contexts(0)
            Global.GartaNia.ApplicationContext.CurrentCustomWebServer = contexts(1)
            GartaNia.Client.Common.MyApplication.Provider = clientProvider
            server.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub ImportReadsTheOutlookAttachmentsAndSavesThemToTheAddInFolder()
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString())
        IO.Directory.CreateDirectory(folder)
        IO.File.WriteAllText(IO.Path.Combine(folder, "Notes.txt"), "Meeting at ten")
        IO.File.WriteAllBytes(IO.Path.Combine(folder, "Offer.pdf"), New Byte(99) {})
        Dim mail = CType(CreateObject("Outlook.Application").CreateItem(Microsoft.Office.Interop.Outlook.OlItemType.olMailItem), Microsoft.Office.Interop.Outlook.MailItem)
        mail.Attachments.Add(IO.Path.Combine(folder, "Notes.txt"))
        mail.Attachments.Add(IO.Path.Combine(folder, "Offer.pdf"))
        Dim expected = {"text/plain", "application/pdf"}
        For i = 1 To 2
            Dim outlookAttachment = mail.Attachments(i)
            Dim attachment As New GartaNia.Client.Common.ImportOutlookMessages.MailAttachment(Nothing, outlookAttachment) With {
                .Name = IO.Path.GetFileNameWithoutExtension(outlookAttachment.FileName), .Extension = IO.Path.GetExtension(outlookAttachment.FileName)}
            Assert.Equal(expected(i - 1), attachment.MIME)
            Assert.Equal(GartaNia.Client.Common.ImportOutlookMessages.MailAttachment.OutlookAttachMethod.AttachByValue, attachment.AttachMethod)
            Dim item As New GartaNia.Client.Common.ComposePdf.ComposePdfOutlookAttachmentItem(attachment)
            item.EnsureSavedToHD()
            Assert.True(item.IsSavedToHD, item.ErrorString)
            Assert.Equal(attachment.Extension, IO.Path.GetExtension(item.PathToAttachmentInHD))
            Assert.Equal(outlookAttachment.Size, CInt(New IO.FileInfo(item.PathToAttachmentInHD).Length))
        Next
    End Sub

    ''' <summary>An attached file without an extension is neither a mail nor a picture or video.</summary>
    <Fact>
    Public Sub AnAttachmentWithoutExtensionIsNeitherAMailNorMedia()
        Dim attachment As New GartaNia.Client.Common.ImportOutlookMessages.MailAttachment(Nothing, Nothing) With {.Name = "README", .Extension = ""}
        Assert.False(attachment.IsEmailAttachment)
        Assert.False(attachment.IsMediaAttachment)
    End Sub

    <Fact>
    Public Sub ComposesAWordAndAPdfAttachmentOfAnOutlookMailIntoOnePdfBehindTheAsposeCheck()
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString())
        IO.Directory.CreateDirectory(folder)
        Dim mail = CType(New Microsoft.Office.Interop.Outlook.Application().CreateItem(Microsoft.Office.Interop.Outlook.OlItemType.olMailItem), Microsoft.Office.Interop.Outlook.MailItem)
        OfficeFilesTests.WriteDocx(IO.Path.Combine(folder, "Letter.docx"), New DocumentFormat.OpenXml.Wordprocessing.Body(New DocumentFormat.OpenXml.Wordprocessing.Paragraph(New DocumentFormat.OpenXml.Wordprocessing.Run(New DocumentFormat.OpenXml.Wordprocessing.Text("Dear Bob")))))
        mail.Attachments.Add(IO.Path.Combine(folder, "Letter.docx"))
        Using pdf As New PdfSharp.Pdf.PdfDocument()
            pdf.AddPage()
            pdf.AddPage()
            pdf.Save(IO.Path.Combine(folder, "Part.pdf"))
        End Using
        mail.Attachments.Add(IO.Path.Combine(folder, "Part.pdf"))
        Dim compose As New GartaNia.Client.Common.ComposePdf.ComposePdfOutlookObject()
        For i = 1 To 2
            Dim outlookAttachment = mail.Attachments(i)
            Dim attachment As New GartaNia.Client.Common.ImportOutlookMessages.MailAttachment(Nothing, outlookAttachment) With {
                .Name = IO.Path.GetFileNameWithoutExtension(outlookAttachment.FileName), .Extension = IO.Path.GetExtension(outlookAttachment.FileName)}
            compose.AttachmentItems.Add(New GartaNia.Client.Common.ComposePdf.ComposePdfOutlookAttachmentItem(attachment))
        Next
        Dim output = compose.CreateOutputItem("Both", compose.Id, False, Nothing)
        Dim target = IO.Path.Combine(folder, "Both.pdf")
        OfficeFilesTests.BehindTheAsposeCheck(
            Sub()
                For Each item In compose.AttachmentItems
                    For page = 0 To item.GetPageCount() - 1
                        output.Pages.Add(New GartaNia.Client.ComposePdf.ComposePdfOutputPage(item, page))
                    Next
                Next
                output.GeneratePdf(target)
            End Sub)
        Dim pages = OfficeFilesTests.PdfPages(target)
        Assert.Equal(3, pages.Count)
        Assert.Contains("Dear Bob", pages(0))
    End Sub

    ''' <summary>
    ''' A password typed into the decrypt dialog and then given up for import as protected (the box
    ''' ticked, OK) decrypted nothing, so it is not saved for the sender.
    ''' </summary>
    <Fact>
    Public Sub APasswordGivenUpForImportAsProtectedIsNotSavedForTheSender()
        Dim pdf = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".pdf")
        IO.File.WriteAllBytes(pdf, New Byte(99) {})
        GartaNia.Client.Common.DecryptDocumentForm.CurrentSenderEmailAddress = "anna@example.org"
        Dim result = Windows.Forms.DialogResult.None
        Dim dialog As New Threading.Thread(Sub()
                                               Using form As New GartaNia.Client.Common.DecryptDocumentForm("Offer", pdf, True)
                                                   result = form.ShowDialog()
                                               End Using
                                           End Sub) With {.IsBackground = True}
        dialog.SetApartmentState(Threading.ApartmentState.STA)
        dialog.Start()
        Try
            Dim shown = ExplorerTry.WaitForForm("DecryptDocumentForm")
            Dim controls = ExplorerTry.OnUi(shown, Function() AdministrationTry.AllControls(shown))
            UserInput.TypeInto(controls.Single(Function(c) c.Name = "PasswordTextBox"), "guess")
            UserInput.Press(controls.Single(Function(c) c.Name = "ImportAsPasswordProtectedCheckBox"))
            UserInput.Press(controls.Single(Function(c) c.Name = "OkButton"))
            Assert.True(dialog.Join(TimeSpan.FromSeconds(30)), "The dialog did not close.")
        Finally
            GartaNia.Client.Common.DecryptDocumentForm.CurrentSenderEmailAddress = ""
        End Try
        Assert.Equal(Windows.Forms.DialogResult.OK, result)
        Assert.Equal("", GartaNia.Client.Common.DecryptDocumentForm.SavedPassowrdForPDFDecryption.GetSavedPasswordForPdfDecryption("anna@example.org"))
    End Sub

End Class
