Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO

' Layer-2 libraries on the model: each job through the part's own code.
Public Class LibrariesTests

    Private Shared Function TempFile(extension As String) As String
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & extension)
    End Function

    <Fact>
    Public Sub TiffIsMadeFromAPictureAndUnknownFilesAreRefused()
        Dim png = TempFile(".png"), tiff = TempFile(".tiff")
        Using picture As New Bitmap(40, 20)
            picture.Save(png, ImageFormat.Png)
        End Using
        Dim converter As New TiffCreationFunctions.ToTiffConverter(Nothing)
        Assert.True(converter.ConvertToTiff(png, tiff))
        Using result = Image.FromFile(tiff)
            Assert.Equal(New Size(40, 20), result.Size)
        End Using
        Dim unknown = TempFile(".abc")
        File.WriteAllText(unknown, "x")
        Assert.False(converter.ConvertToTiff(unknown, TempFile(".tiff")))
    End Sub

    ''' <summary>019 behind its Aspose check (CheckLicense): a Word file becomes A4 pages at 300 dpi.</summary>
    <Fact>
    Public Sub TiffIsMadeFromAWordFileBehindTheAsposeCheck()
        Dim docx = TempFile(".docx"), tiff = TempFile(".tiff")
        OfficeFilesTests.WriteDocx(docx, New DocumentFormat.OpenXml.Wordprocessing.Body(New DocumentFormat.OpenXml.Wordprocessing.Paragraph(New DocumentFormat.OpenXml.Wordprocessing.Run(New DocumentFormat.OpenXml.Wordprocessing.Text("Minutes")))))
        Dim converter As New TiffCreationFunctions.ToTiffConverter(Nothing)
        OfficeFilesTests.BehindTheAsposeCheck(Sub()
                                                  converter.CheckLicense()
                                                  Assert.True(converter.ConvertToTiff(docx, tiff))
                                              End Sub)
        Using result = Image.FromFile(tiff)
            Assert.Equal(New Size(2479, 3508), result.Size)
        End Using
    End Sub

    <Fact>
    Public Sub DnoLinkDescribesTheItemToOpen()
        Dim link = Gartania.EmailHelperFunctions.DnoLink.CreateDno(CInt(GartaNia.Fundamentals.Enums.TableId.Document), "D-1", GartaNia.Fundamentals.Enums.TypeDNOShortcutAction.Locate, 5)
        Dim item = CType(link.SelectSingleNode("/gartania/item"), Xml.XmlElement)
        Assert.Equal("D-1", item.GetAttribute("number"))
        Assert.Equal("5", item.GetAttribute("recordId"))
        Assert.Equal("locate", item.GetAttribute("action"))
        Assert.False(item.HasAttribute("selectTab"))
    End Sub

    <Fact>
    Public Sub CvrQueriesAreBuiltAndNumbersChecked()
        Dim query = New JSON_functions.JsonModel.CVR.CVRAPiRequestModel(JSON_functions.JsonModel.CVR.RequestType.CVR, "11223344").Serialize()
        Assert.Contains("""term"":{""Vrvirksomhed.cvrNummer"":""11223344""}", query)
        Assert.True(Gartania.CVRApi.CVRApiFunctions.CVR_String_CheckValid("12345678"))
        Assert.False(Gartania.CVRApi.CVRApiFunctions.CVR_String_CheckValid("1234"))
        Assert.False(Gartania.CVRApi.CVRApiFunctions.CVR_String_CheckValid("abc"))
    End Sub

    <Fact>
    Public Sub SigningAccountIsCreatedWithTheAccessKey()
        Dim sent As Loopback.Request = Nothing
        Dim url = Loopback.Serve(1, Function(request)
                                        sent = request
                                        Return New Loopback.Reply With {.Body = System.Text.Encoding.UTF8.GetBytes(If(request.Headers("apikey") = "access-key", request.Body, "{}"))}
                                    End Function)
        Dim answer = SigningServer.Account.CreateAccount(url & "/", "gartania", "access-key", Guid.NewGuid(), "42", "Test")
        Dim parts = answer.Split({"|||"}, StringSplitOptions.None)
        Assert.Equal(url & "/gartania/accounts", parts(1))
        Assert.StartsWith("POST /gartania/accounts ", sent.Line)
        Dim account = Newtonsoft.Json.Linq.JObject.Parse(parts(0))
        Assert.Equal(42, CInt(account("Account")))
        Assert.Equal(10, CInt(account("Credits")))
    End Sub

    <Fact>
    Public Sub ExecutionStepsCountThroughThePackages()
        Dim evaluator As New CommonHelperFunctions.ExecutionTimeEvaluator(250, 100)
        Assert.Equal(1, evaluator.FirstItemOfCurrentStep)
        Assert.Equal(100, evaluator.LastItemOfCurrentStep)
        evaluator.StartCalculatePackageExecutionTime()
        evaluator.FinishCalculatePackageExecutionTime()
        Assert.Equal(101, evaluator.FirstItemOfCurrentStep)
        Assert.Equal(200, evaluator.LastItemOfCurrentStep)
    End Sub

    <Fact>
    Public Sub CacheKeysNeedNameTableAndId()
        Assert.True(Gartania.CacheHelperFunctions.ShortLifeObjectCache.ValidateKeyProperties("Document", GartaNia.Fundamentals.Enums.TableId.Document, 5))
        Assert.False(Gartania.CacheHelperFunctions.ShortLifeObjectCache.ValidateKeyProperties("Document", GartaNia.Fundamentals.Enums.TableId.Document, 0))
        Assert.False(Gartania.CacheHelperFunctions.ShortLifeObjectCache.ValidateKeyProperties("", GartaNia.Fundamentals.Enums.TableId.Document, 5))
    End Sub

    <Fact>
    Public Sub PicturesResizeAndFilesAreRead()
        Using resized = GartaNia.ImageHelperFunctions.Image.ResizeImage(New Bitmap(200, 100), New Size(50, 50))
            Assert.Equal(New Size(50, 50), resized.Size)
        End Using
        Dim path = TempFile(".txt")
        File.WriteAllText(path, "abc")
        Assert.True(Gartania.FileHelperFunctions.File.FileExists(path))
        Assert.Equal(".txt", Gartania.FileHelperFunctions.File.GetExtension(path))
        Assert.Equal(3L, Gartania.FileHelperFunctions.File.GetFileSize(path))
    End Sub

    <Fact>
    Public Sub AWidePictureShrinksToA96BoxInProportion()
        Using picture As New Bitmap(200, 100), resized = GartaNia.ImageHelperFunctions.Image.ResizeImage(picture)
            Assert.Equal(New Size(96, 48), resized.Size)
        End Using
    End Sub

    <Fact>
    Public Sub OfflineMarksAndDayCountsFollowTheirRules()
        Assert.True(GartaNia.Functions.Offline.CanMarkOffline(GartaNia.Fundamentals.Enums.OfflineState.Offline))
        Assert.False(GartaNia.Functions.Offline.CanUnmarkOffline(GartaNia.Fundamentals.Enums.OfflineState.Offline))
        Assert.Equal(59, GartaNia.Functions.DateTimeHelper.DaysBetween(#2026-01-01#, #2026-03-01#))
        Assert.Equal(2, GartaNia.Functions.DateTimeHelper.DaysBetween(#2026-01-03 12:00#, #2026-01-02#))
    End Sub

    ''' <summary>A recurring meeting with one moved occurrence: the first event's HTML description ends at its own busy status.</summary>
    <Fact>
    Public Sub MeetingBodyEndsWithItsHtmlDescription()
        Dim ics = TempFile(".ics")
        File.WriteAllText(ics, String.Join(vbCrLf,
            "BEGIN:VCALENDAR", "VERSION:2.0", "METHOD:REQUEST",
            "BEGIN:VEVENT", "DESCRIPTION:Agenda\n", "DTEND;TZID=""Romance Standard Time"":20260105T110000",
            "SUMMARY;LANGUAGE=da:Weekly meeting", "TRANSP:OPAQUE",
            "X-ALT-DESC;FMTTYPE=text/html:<html><body><p>Agenda</p></body></html>", "X-MICROSOFT-CDO-BUSYSTATUS:BUSY", "END:VEVENT",
            "BEGIN:VEVENT", "DESCRIPTION:Moved\n", "DTEND;TZID=""Romance Standard Time"":20260112T120000",
            "SUMMARY;LANGUAGE=da:Weekly meeting", "TRANSP:OPAQUE",
            "X-ALT-DESC;FMTTYPE=text/html:<html><body><p>Moved</p></body></html>", "X-MICROSOFT-CDO-BUSYSTATUS:BUSY", "END:VEVENT",
            "END:VCALENDAR"))
        Dim meeting As New GartaNia.Functions.IcsFile(ics)
        Assert.Equal("Agenda", meeting.Body.Trim())
    End Sub

    ' The mail for a completed action whose action is not found still shows its first row.
    <Fact>
    Public Sub CompletedActionMailShowsItsFirstRowWithoutAnAction()
        Dim provider = GartaNia.Fundamentals.Model.Providers.WebService.Provider.Create(GartaNia.Fundamentals.Model.Session.WebServiceSession.Create())
        Dim flow = GartaNia.Fundamentals.Model.DocumentFlow.Create(provider)
        flow.DocumentFlowId = 7
        Dim mail As New Gartania.EmailHelperFunctions.EmailDocumentFlowActionCompleted(GartaNia.Fundamentals.Model.Users.UserInformation.Create(provider), flow, Nothing, Nothing, "http://server/gartania/")
        Assert.Contains(GartaNia.Fundamentals.Label.GetLabel("@DocumentFlow_ClickToView", 0), mail.RenderToString())
    End Sub

End Class
