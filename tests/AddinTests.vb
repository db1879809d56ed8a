Imports System.IO
Imports System.Net

' The Office add-in (014 + 015) as Office drives it: its host example (stubs/AddinExpress/Host) makes the
' AddinModule as the add-in framework does, connects it to the Outlook or Word stand-in (stubs/Office),
' asks its ribbon for the buttons' properties (PropertyChanging), clicks buttons and prints what the
' add-in did. The example runs from a copy of its folder whose client configuration (GartaNia.exe.config,
' read by the add-in beside its library) puts the add-in in its login mode against the application-server
' stand-in (stubs/GartaNiaServer) started on a free port of 127.0.0.1. The stand-in's data is a copy in
' which the user demo has a password (set with the stand-in's --set-password) and has two documents
' checked out to copies in this test's "GartaNia\Checked Out" folder: a phrase template and an ordinary
' document. The host answers the add-in's login form with demo's account and password (--login). The
' save of a mail runs with the add-in's single sign-on (its Windows sign-in server set too), as the
' user the data holds for this process's Windows account.
Public Class AddinTests
    Implements IDisposable

    Private Const SigningButtonId As String = "adxRibbonButton_1aa08408f5784847bae5e234686a6b1a"
    Private Const PhraseLibraryButtonId As String = "adxRibbonButton_50e6c9bbaacc4a4ea47a3e4aa74c22d4"
    ' The inspector's "Save in GartaNia" (its caption is a label key until the labels are loaded).
    Private Const SaveButtonId As String = "adxRibbonButton_4c6bbb413bd5467fa77218c92d24fc7a"
    Private Const EmailInformationButtonId As String = "adxRibbonButton_a8386fd9887747ca929b0c8dbe84d8e7"
    Private Const SaveAndSendReadButtonId As String = "adxRibbonButton_a3625479a6a7401e804f15c498b13911"
    Private Const DnoLinkButtonId As String = "adxRibbonButton_5057be660024475abc1be7c178ff5596"
    Private Const LoadErrorButtonId As String = "adxRibbonButton_b99856473f2044dfba5092fba0ea9545"
    Private Const UrlToDocumentButtonId As String = "adxRibbonButton_73fe1b46304f43c9ad96668fd680abe2"
    Private Const AttachDocumentButtonId As String = "adxRibbonButton_d5de50c1598e4871b7394c078bab3ec5"
    Private Const AttachToAppointmentButtonId As String = "adxRibbonButton_83b0889c853343c2bccf5f7e6ff22e14"
    ' Word's finish-editing buttons (check-ins, "Undo Edit", "Properties") and distribution merge button.
    Private Const CheckInPublishedButtonId As String = "adxRibbonButton_3efc4899a0fa4d81a83b2b3a0db2953d"
    Private Const UndoEditButtonId As String = "adxRibbonButton_c72b7da3b8534cd8a564dfaff2fa6e9f"
    Private Const CheckInDraftButtonId As String = "adxRibbonButton_73e75f84f9614b0fbc71e758a8e68484"
    Private Const CheckInDraftAndContinueButtonId As String = "adxRibbonButton_67955946c64645b09a1132c04ce3c53f"
    Private Const PropertiesButtonId As String = "adxRibbonButton_becfc09cc8fc43128e810ed6b7b84569"
    Private Const PhraseLibraryOutlookButtonId As String = "adxRibbonButton_733591a7047643cd92fa8396f13f3bcd"
    Private Const SwitchToEditModeButtonId As String = "adxRibbonButton_be6cee226c8348c8a86c0ebb5addf37f"
    Private Const CheckInButtonId As String = "adxRibbonButton_becfc09cc8fc43128e810ed6b7b84462"
    Private Const SaveAsPdfButtonId As String = "adxRibbonButton_960a2a1fc9ff49af97eb032a5b4e6fa0"
    Private Const DistributionMergeButtonId As String = "adxRibbonButton_62ebd4f9a54f4af49ab11f7d4324814b"
    Private Const SignWithNemIdButtonId As String = "adxRibbonButton_197fb53b654548738bc322b9b946634a"
    Private Const PublishAndSignButtonId As String = "adxRibbonButton_becfc09cc8fc43128e810ed6b7b84463"
    Private Const PdfUaButtonId As String = "adxRibbonButton_807F4C8791A149CCAAE26D223285746C"
    Private Const Account As String = "demo"
    Private Const Password As String = "Addin-Test-1"

    Private _server As Process
    Private ReadOnly _port As Integer
    Private ReadOnly _serverOutput As New Text.StringBuilder()
    Private ReadOnly _data As String
    Private ReadOnly _hostDir As String
    Private ReadOnly _template As String
    Private ReadOnly _document As String
    Private ReadOnly _leaseAgreement As String

    Public Sub New()
        Dim port = ServerStandIn.FreePort()
        _port = port
        Dim root = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(AddinTests).Assembly.Location), "..", "..", ".."))
        Dim serverDir = ServerStandIn.Folder
        Dim serverExe = ServerStandIn.Exe
        _hostDir = Path.Combine(Path.GetTempPath(), "addinhost-" & Guid.NewGuid().ToString("N"))
        Dim checkOutDir = Path.Combine(_hostDir, "GartaNia", "Checked Out")
        Directory.CreateDirectory(checkOutDir)
        For Each file In Directory.GetFiles(Path.Combine(root, "stubs", "AddinExpress", "Host", "bin", "Debug"))
            IO.File.Copy(file, Path.Combine(_hostDir, Path.GetFileName(file)))
        Next
        Dim config = Path.Combine(_hostDir, "GartaNia.exe.config")
        IO.File.WriteAllText(config, IO.File.ReadAllText(config).Replace("127.0.0.1:8790", "127.0.0.1:" & port))

        ' The documents demo checked out earlier: their copies, and their records with the copies' paths.
        _template = Path.Combine(checkOutDir, "Offer template.dotx")
        _document = Path.Combine(checkOutDir, "Lease draft.docx")
        IO.File.WriteAllBytes(_template, New Byte() {})
        IO.File.WriteAllBytes(_document, New Byte() {})
        _data = Path.Combine(_hostDir, "data.xml")
        IO.File.Copy(Path.Combine(serverDir, "data.xml"), _data)
        Using setPassword = Process.Start(New ProcessStartInfo("mono", $"""{serverExe}"" --set-password {Account} {Password} ""{_data}""") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            setPassword.StandardOutput.ReadToEnd()
            setPassword.WaitForExit()
        End Using
        Dim store = XDocument.Load(_data)
        store.Root.Element("nodes").Add(
            CheckedOutDocument(1003, "Offer template", 1, 653, "dotx", 2, -1, _template),
            CheckedOutDocument(1004, "Lease draft", 100, 3, "docx", 0, 100, _document))
        ' "Lease agreement" (1000) too, edited in its copy; demo's home directory holds the checked-out folder.
        _leaseAgreement = Path.Combine(checkOutDir, "Lease agreement.docx")
        Using word = DocumentFormat.OpenXml.Packaging.WordprocessingDocument.Create(_leaseAgreement, DocumentFormat.OpenXml.WordprocessingDocumentType.Document)
            word.AddMainDocumentPart().Document = New DocumentFormat.OpenXml.Wordprocessing.Document(New DocumentFormat.OpenXml.Wordprocessing.Body(
                New DocumentFormat.OpenXml.Wordprocessing.Paragraph(New DocumentFormat.OpenXml.Wordprocessing.Run(New DocumentFormat.OpenXml.Wordprocessing.Text("Lease of the head-office floor, as edited")))))
        End Using
        ' Its active version (2.0), which the add-in sends, holds what the copy holds.
        store.Root.Element("records").Elements("DocumentContent").Single(Function(c) CStr(c.Attribute("path")) = "lease-agreement-2.0.docx").SetAttributeValue("content", Convert.ToBase64String(File.ReadAllBytes(_leaseAgreement)))
        Dim leaseNode = store.Root.Element("nodes").Elements("Document").Single(Function(d) CStr(d.Attribute("id")) = "1000")
        leaseNode.SetAttributeValue("checkedoutto", 1)
        leaseNode.SetAttributeValue("checkOutPath", _leaseAgreement)
        Dim leaseRecord = store.Root.Element("records").Elements("Document").Single(Function(d) CStr(d.Attribute("id")) = "1000")
        leaseRecord.SetAttributeValue("checkOutToId", 1)
        leaseRecord.SetAttributeValue("checkOutPath", _leaseAgreement)
        ' The user of this process's Windows account (for the single sign-on), with preferences of its own.
        Dim demo = store.Root.Element("users").Elements("account").Elements("User").Single(Function(u) CStr(u.Attribute("account")) = Account)
        demo.SetAttributeValue("homeDirectory", _hostDir)
        Dim windowsUser As New XElement(demo)
        windowsUser.SetAttributeValue("userId", 3)
        windowsUser.SetAttributeValue("account", Environment.UserName)
        windowsUser.SetAttributeValue("userName", "Windows User")
        windowsUser.SetAttributeValue("hasPassword", 0)
        store.Root.Element("users").Add(New XElement("account", windowsUser))
        Dim preferences As New XElement(store.Root.Descendants("UserPreferences").First(Function(p) CStr(p.Attribute("userId")) = "1"))
        preferences.SetAttributeValue("id", 2)
        preferences.SetAttributeValue("userId", 3)
        store.Root.Descendants("UserPreferences").First().Parent.Add(preferences)
        store.Save(_data)

        StartServer()
    End Sub

    ''' <summary>The licence's XML form the stand-in is started behind (ExplorerTry.LicenceXml), or Nothing.</summary>
    Private _licenceXml As String

    ''' <summary>The stand-in on this test's data (it reads a mail filed by a Windows, single sign-on, client from the path the client names).</summary>
    Private Sub StartServer()
        _server = ServerStandIn.Start(_port, _data, Sub(line)
                                                        SyncLock _serverOutput
                                                            _serverOutput.AppendLine(line)
                                                        End SyncLock
                                                    End Sub, ioMap:=True, licenceXml:=_licenceXml)
    End Sub

    ''' <summary>The stand-in restarted on this test's data as change leaves it.</summary>
    Private Sub ChangeData(change As Action(Of XDocument))
        _server.Kill()
        _server.WaitForExit()
        Dim store = XDocument.Load(_data)
        change(store)
        store.Save(_data)
        StartServer()
    End Sub

    ''' <summary>A document of the tree checked out to demo (user 1), its copy at checkOutPath.</summary>
    Private Shared Function CheckedOutDocument(id As Integer, name As String, parent As Integer, parentType As Integer, extension As String,
                                               documentType As Integer, fileId As Integer, checkOutPath As String) As XElement
        Return New XElement("Document", New XAttribute("id", id), New XAttribute("name", name), New XAttribute("parent", parent),
                            New XAttribute("parentNodeType", parentType), New XAttribute("nodeType", 5), New XAttribute("checkedoutto", 1),
                            New XAttribute("checkOutPath", checkOutPath), New XAttribute("checkOutDate", "2026-12-01 09:00:00Z"),
                            New XAttribute("extension", extension), New XAttribute("documentTypeId", documentType), New XAttribute("FileID", fileId),
                            New XAttribute("fileSize", 0), New XAttribute("majorVersion", 1), New XAttribute("minorVersion", 0),
                            New XAttribute("isshortcut", 0), New XAttribute("published", 0), New XAttribute("isOffline", 0), New XAttribute("offlineState", 0))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _server.HasExited Then _server.Kill()
        Try
            Directory.Delete(_hostDir, True)
        Catch ex As IOException
        End Try
    End Sub

    ''' <summary>The account the host example runs as (its USER), when not this process's.</summary>
    Private _hostUser As String

    ''' <summary>Runs the host example with args and returns what it printed.</summary>
    ''' <summary>The host example runs behind the licence checks (AddinTry), in a process of this assembly.</summary>
    Private _behindLicence As Boolean

    Private Function RunHost(ParamArray args As String()) As String
        Dim program = If(_behindLicence, $"""{GetType(AddinTry).Assembly.Location}"" addin ""{_hostDir}"" ", "AddinHost.exe ")
        Dim start As New ProcessStartInfo("mono", program & String.Join(" ", args.Select(Function(a) """" & a & """"))) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = _hostDir}
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        If _hostUser IsNot Nothing Then start.EnvironmentVariables("USER") = _hostUser
        Using host = Process.Start(start)
            Dim output = host.StandardOutput.ReadToEndAsync()
            If Not host.WaitForExit(120000) Then
                host.Kill()
                Throw New TimeoutException("The host example did not end: " & output.Result)
            End If
            Return output.Result
        End Using
    End Function

    Private ReadOnly Property ServerOutput As String
        Get
            SyncLock _serverOutput
                Return _serverOutput.ToString()
            End SyncLock
        End Get
    End Property

    ' ---- the jobs ----

    ' Save in GartaNia: with the add-in's single sign-on on (the Windows sign-in server set in this
    ' test's client configuration) it logs on at start as the Windows account of this process, which
    ' the stand-in's data holds as a user with its own preferences. The host's e-mail answers a mail
    ' sent from the file "2026-0001 Office lease" (100; its tag in the body) and carries Offer.pdf; the
    ' button opens the save wizard, which the host takes through with Next and Finish. The mail is
    ' then a document of that file made by the Windows user, and its attachment a document below it
    ' holding the bytes the host attached.
    <Fact>
    Public Sub SavingAMailFilesItAndItsAttachmentInTheFileItAnswers()
        UseSingleSignOn()
        Dim output = RunHost("--reply-to-file", "100", SaveButtonId)
        Assert.DoesNotContain("Dialog LoginForm", output)
        Assert.Matches("User_Model_LoadByAccountAndDomain \(\d+\) account=" & Text.RegularExpressions.Regex.Escape(Environment.UserName) & " ", ServerOutput)
        Assert.Contains("Click """ & SaveButtonId & """: OnClick raised", output)
        Assert.Contains("Dialog ImportEMail", output)

        Dim data = XDocument.Load(_data)
        Dim nodes = data.Root.Element("nodes").Elements("Document")
        Dim message = Assert.Single(nodes, Function(d) CStr(d.Attribute("name")) = "Offer for case 2024-117")
        Assert.Equal("100", CStr(message.Attribute("parent")))
        Assert.Equal("msg", CStr(message.Attribute("extension")))
        Dim records = data.Root.Element("records")
        Assert.Equal("3", CStr(records.Elements("Document").Single(Function(d) CStr(d.Attribute("id")) = CStr(message.Attribute("id"))).Attribute("createdBy")))
        Dim attachment = Assert.Single(nodes, Function(d) CStr(d.Attribute("parent")) = CStr(message.Attribute("id")) AndAlso CStr(d.Attribute("parentNodeType")) = "5")
        Assert.Equal("Offer", CStr(attachment.Attribute("name")))
        Dim version = records.Elements("DocumentVersion").Single(Function(v) CStr(v.Attribute("documentId")) = CStr(attachment.Attribute("id")))
        Dim content = records.Elements("DocumentContent").Single(Function(c) CStr(c.Attribute("path")) = CStr(version.Attribute("contentPath")))
        Assert.Equal(Enumerable.Range(0, 300).Select(Function(i) CByte(i Mod 256)).ToArray(), Convert.FromBase64String(CStr(content.Attribute("content"))))
    End Sub

    ' The daily mail, the stand-in started behind the licence (its DocumentEditor module): the save
    ' wizard's tree offers the daily mail first; the host checks it, then Next and Finish. The mail is
    ' a document of the daily mail (parent 84 of type DailyMailFolder, no file), its attachment a
    ' document below it, and the daily mail's count, asked as the client asks it, holds the mail.
    <Fact>
    Public Sub SavingAMailIntoTheDailyMailFilesItThereAndCountsIt()
        UseSingleSignOn()
        _licenceXml = ExplorerTry.LicenceXml()
        ChangeData(Sub(store)
                   End Sub)
        Dim output = RunHost("--pick", "Daily mail", SaveButtonId)
        Assert.Contains("the host checked ""Daily mail"" in the wizard's tree", output)
        Dim nodes = XDocument.Load(_data).Root.Element("nodes").Elements("Document")
        Dim message = Assert.Single(nodes, Function(d) CStr(d.Attribute("name")) = "Offer for case 2024-117")
        Assert.Equal({"84", "24", "-1"}, {"parent", "parentNodeType", "FileID"}.Select(Function(a) CStr(message.Attribute(a))))
        Dim attachment = Assert.Single(nodes, Function(d) CStr(d.Attribute("name")) = "Offer")
        Assert.Equal({CStr(message.Attribute("id")), "5", "-1"}, {"parent", "parentNodeType", "FileID"}.Select(Function(a) CStr(attachment.Attribute(a))))

        Dim contexts = {Global.GartaNia.ApplicationContext.CurrentWebServer, Global.GartaNia.ApplicationContext.CurrentCustomWebServer}
        Try
            Global.GartaNia.ApplicationContext.CreateWebServerApplicationContext("http://127.0.0.1:" & _port, "http://127.0.0.1:" & _port)
            Dim anonymous = Fundamentals.Model.Providers.WebService.Provider.Create(Fundamentals.Model.Session.WebServiceSession.Create())
            Dim demo = Fundamentals.Model.Users.User.LoadByPassword(anonymous, Account, Password, "")
            Dim provider = Fundamentals.Model.Providers.WebService.Provider.Create(Fundamentals.Model.Session.WebServiceSession.Create(), demo, Account, Password)
            ' The two daily mail documents the data ships, and the mail.
            Assert.Equal(3, Fundamentals.Model.Document.GetDailyMailDocumentsCount(provider))
        Finally
            Global.GartaNia.ApplicationContext.CurrentWebServer = contexts(0)
            Global.GartaNia.ApplicationContext.CurrentCustomWebServer = contexts(1)
        End Try
    End Sub

    ''' <summary>The add-in's single sign-on on: this test's client configuration names the Windows sign-in server too.</summary>
    Private Sub UseSingleSignOn()
        Dim config = Path.Combine(_hostDir, "GartaNia.exe.config")
        Dim client = XDocument.Load(config)
        Dim customServer = client.Descendants("setting").Single(Function(s) CStr(s.Attribute("name")) = "GartaNiaCustomServer").Element("value").Value
        client.Descendants("setting").Single(Function(s) CStr(s.Attribute("name")) = "GartaNiaServer").Element("value").Value = customServer
        client.Save(config)
    End Sub

    ' The e-mail information window: once the mail is saved, it names the file the mail went to.
    <Fact>
    Public Sub EmailInformationNamesTheFileOfASavedMail()
        UseSingleSignOn()
        Dim output = RunHost("--reply-to-file", "100", SaveButtonId, EmailInformationButtonId)
        Dim information = output.Substring(output.IndexOf("Dialog EmailInformationForm"))
        Assert.Contains("| 2026-0001 Office lease |", information.Substring(0, information.IndexOf(vbLf)))
    End Sub

    ' Word on "Lease agreement", checked out to demo: the distribution merge button opens its pane, the
    ' properties button the document's window (the host closes it), and "Check in published" closes
    ' the document and files the copy as version 3.0, the published one; the check-out ends.
    <Fact>
    Public Sub CheckingInPublishedFilesTheCopyAsANewMajorVersion()
        Dim output = RunHost("--word", "--open", _leaseAgreement, "--login", Account, Password, DistributionMergeButtonId, PropertiesButtonId, CheckInPublishedButtonId)
        Assert.Contains("Task pane GartaNia.Client.OutlookComAddIn.DistributionADXWordTaskPane: shown", output)
        Assert.Contains("Dialog DocumentBaseHost", output)
        Assert.Contains("Click """ & CheckInPublishedButtonId & """: OnClick raised" & vbLf & "Documents open in Word: 0", output)

        Dim data = XDocument.Load(_data)
        Dim version = data.Root.Element("records").Elements("DocumentVersion").Single(Function(v) CStr(v.Attribute("documentId")) = "1000" AndAlso CStr(v.Attribute("majorVersion")) = "3")
        Assert.Equal({"0", "1"}, {CStr(version.Attribute("minorVersion")), CStr(version.Attribute("active"))})
        Dim content = data.Root.Element("records").Elements("DocumentContent").Single(Function(c) CStr(c.Attribute("path")) = CStr(version.Attribute("contentPath")))
        Using word = DocumentFormat.OpenXml.Packaging.WordprocessingDocument.Open(New MemoryStream(Convert.FromBase64String(CStr(content.Attribute("content")))), False)
            Assert.Equal("Lease of the head-office floor, as edited", word.MainDocumentPart.Document.Body.InnerText)
        End Using
        Assert.Equal("0", CStr(data.Root.Element("nodes").Elements("Document").Single(Function(d) CStr(d.Attribute("id")) = "1000").Attribute("checkedoutto")))
    End Sub

    ' "Check in draft and continue" files the copy as draft 2.1 and goes on: the document is checked out
    ' again to a copy in its number series' folder, which Word edits; "Check in draft" then files that
    ' as draft 2.2 and closes it, ending the check-out.
    <Fact>
    Public Sub CheckingInDraftsGoesOnEditingOrEndsTheCheckOut()
        Dim output = RunHost("--word", "--open", _leaseAgreement, "--login", Account, Password, CheckInDraftAndContinueButtonId, CheckInDraftButtonId)
        Dim draftClick = output.IndexOf("Click """ & CheckInDraftButtonId & """: OnClick raised")
        Assert.Contains("Documents open in Word: 1", output.Substring(0, draftClick).Substring(output.IndexOf("Click """ & CheckInDraftAndContinueButtonId & """: OnClick raised")))
        Assert.Contains("Documents open in Word: 0", output.Substring(draftClick))
        Dim data = XDocument.Load(_data)
        Dim drafts = data.Root.Element("records").Elements("DocumentVersion").Where(Function(v) CStr(v.Attribute("documentId")) = "1000" AndAlso CStr(v.Attribute("majorVersion")) = "2" AndAlso CStr(v.Attribute("minorVersion")) <> "0").ToList()
        Assert.Equal({"1", "2"}, drafts.Select(Function(v) CStr(v.Attribute("minorVersion"))))
        Assert.Equal("1", CStr(drafts.Last().Attribute("activeDraft")))
        Assert.Equal("0", CStr(data.Root.Element("nodes").Elements("Document").Single(Function(d) CStr(d.Attribute("id")) = "1000").Attribute("checkedoutto")))
    End Sub

    ' A harmless mistake: Word edits demo's copy of "Lease agreement", which the add-in's list (the
    ' tree's node) still holds as demo's, but the record says second has it checked out now. "Check
    ' in published" closes the copy; the server refuses the check-in and the add-in shows why. No
    ' version is added and second keeps the check-out.
    <Fact>
    Public Sub CheckingInADocumentTheOtherUserHasCheckedOutIsRefused()
        ChangeData(Sub(store) store.Root.Element("records").Elements("Document").Single(Function(d) CStr(d.Attribute("id")) = "1000").SetAttributeValue("checkOutToId", 2))
        Dim output = RunHost("--word", "--open", _leaseAgreement, "--login", Account, Password, CheckInPublishedButtonId)
        Assert.Contains("Dialog MessageBoxForm ""GartaNia"": The document 1000 is not checked out by the user.", output)
        Dim data = XDocument.Load(_data)
        Assert.Equal(2, data.Root.Element("records").Elements("DocumentVersion").Count(Function(v) CStr(v.Attribute("documentId")) = "1000"))
        Assert.Equal("2", CStr(data.Root.Element("records").Elements("Document").Single(Function(d) CStr(d.Attribute("id")) = "1000").Attribute("checkOutToId")))
    End Sub

    ' "Check in" (the interactive one) saves the copy and closes it in Word; the check-out stays for the
    ' check-in dialog, which the add-in shows itself only for a document it saved from Word (the
    ' client's own check-in takes a checked-out copy Word released): no version yet.
    <Fact>
    Public Sub CheckInClosesTheCopyAndKeepsTheCheckOut()
        Dim output = RunHost("--word", "--open", _leaseAgreement, "--login", Account, Password, CheckInButtonId)
        Assert.Contains("Click """ & CheckInButtonId & """: OnClick raised" & vbLf & "Documents open in Word: 0", output)
        Dim data = XDocument.Load(_data)
        Assert.Equal(2, data.Root.Element("records").Elements("DocumentVersion").Count(Function(v) CStr(v.Attribute("documentId")) = "1000"))
        Assert.Equal("1", CStr(data.Root.Element("nodes").Elements("Document").Single(Function(d) CStr(d.Attribute("id")) = "1000").Attribute("checkedoutto")))
        Assert.True(File.Exists(_leaseAgreement))
    End Sub

    ' Excel's Save as PDF (the host plays Excel with a new workbook): the add-in opens its dialog that
    ' saves the workbook in GartaNia as a PDF (the host closes it).
    <Fact>
    Public Sub SaveAsPdfInExcelOpensTheSaveDialog()
        UseSingleSignOn()
        Dim output = RunHost("--excel", SaveAsPdfButtonId)
        Assert.Contains("Dialog ImportOfficeDocument", output)
        Assert.Contains("Click """ & SaveAsPdfButtonId & """: OnClick raised", output)
    End Sub

    ' Outlook's phrase library button on the opened mail shows the phrase library form in the mail's
    ' window and hides itself.
    <Fact>
    Public Sub PhraseLibraryFormOpensInTheMail()
        UseSingleSignOn()
        Dim output = RunHost(PhraseLibraryOutlookButtonId)
        Dim afterClick = output.Substring(output.IndexOf("Click """ & PhraseLibraryOutlookButtonId & """: OnClick raised"))
        Assert.Contains("Outlook form GartaNia.Client.OutlookComAddIn.PhraseLibraryADXOlForm: shown", afterClick)
        Assert.DoesNotContain("@PL_OpenPhraseLibrary", afterClick)
    End Sub

    ' Switch to edit mode: besides demo's checked-out draft (whose copy logs the add-in on), Word opens
    ' "Lease agreement" read-only from where GartaNia put it to read, a document of demo's recently
    ' used list. The button checks it out to demo: Word saves it as the copy in the check-out folder.
    <Fact>
    Public Sub SwitchingToEditModeChecksTheReadDocumentOut()
        Dim readCopy = Path.Combine(_hostDir, "GartaNia", "Read", "Lease agreement.docx")
        Directory.CreateDirectory(Path.GetDirectoryName(readCopy))
        File.Move(_leaseAgreement, readCopy)
        ChangeData(Sub(store)
                       store.Root.Element("nodes").Elements("Document").Single(Function(d) CStr(d.Attribute("id")) = "1000").SetAttributeValue("checkedoutto", 0)
                       store.Root.Element("records").Elements("Document").Single(Function(d) CStr(d.Attribute("id")) = "1000").SetAttributeValue("checkOutToId", Nothing)
                       store.Root.Element("records").Add(New XElement("MostRecentlyUsed", New XAttribute("userId", 1), New XAttribute("mostRecentlyUsedType", 1), New XAttribute("nodeType", 5),
                           New XAttribute("recordId", 1000), New XAttribute("recordString", "1000|" & readCopy), New XAttribute("used", "2026-12-01 09:00:00Z"),
                           New XAttribute("lastUsed", "2026-12-01 09:00:00Z"), New XAttribute("timesUsed", 1), New XAttribute("displayName", "Lease agreement"),
                           New XAttribute("parentId", 100), New XAttribute("parentType", 3), New XAttribute("isOffline", 0), New XAttribute("offlineState", 0),
                           New XAttribute("typeName", ""), New XAttribute("typeId", 1), New XAttribute("fileSize", 0), New XAttribute("Number", ""), New XAttribute("extension", "docx"),
                           New XAttribute("fileId", 100), New XAttribute("majorVersion", 2), New XAttribute("minorVersion", 0), New XAttribute("created", "2026-02-01 10:05:00Z"),
                           New XAttribute("lastEdited", "2026-11-20 14:30:00Z"), New XAttribute("pathToThumbnail", "")))
                   End Sub)
        Dim output = RunHost("--word", "--open", _document, "--read", readCopy, "--login", Account, Password, SwitchToEditModeButtonId)
        Assert.Contains("Click """ & SwitchToEditModeButtonId & """: OnClick raised", output)
        Dim node = XDocument.Load(_data).Root.Element("nodes").Elements("Document").Single(Function(d) CStr(d.Attribute("id")) = "1000")
        Assert.Equal("1", CStr(node.Attribute("checkedoutto")))
        Assert.Equal(File.ReadAllBytes(readCopy), File.ReadAllBytes(CStr(node.Attribute("checkOutPath"))))
    End Sub

    ' "Undo Edit" asks whether the changes are to be dropped (the host says yes): the document closes,
    ' its copy is deleted, the check-out ends and no version is added.
    <Fact>
    Public Sub UndoingTheEditEndsTheCheckOutWithoutAVersion()
        Dim output = RunHost("--word", "--open", _leaseAgreement, "--login", Account, Password, UndoEditButtonId)
        Assert.Contains("@undodocchanges" & vbLf & "  the host closed it with its button ""Yes""", output)
        Assert.Contains("Documents open in Word: 0", output)
        Dim data = XDocument.Load(_data)
        Assert.Equal("0", CStr(data.Root.Element("nodes").Elements("Document").Single(Function(d) CStr(d.Attribute("id")) = "1000").Attribute("checkedoutto")))
        Assert.Equal(2, data.Root.Element("records").Elements("DocumentVersion").Count(Function(v) CStr(v.Attribute("documentId")) = "1000"))
        Assert.False(File.Exists(_leaseAgreement))
    End Sub

    ' Outlook's attach buttons on the opened mail: the host checks "Lease agreement" in the add-in's tree
    ' of GartaNia items; "DNO link" attaches a link file to the mail, "URL to document" writes the
    ' document's address into it.
    <Fact>
    Public Sub AttachingALinkAndTheAddressOfADocumentToAMail()
        UseSingleSignOn()
        Dim output = RunHost("--pick", "Lease agreement", DnoLinkButtonId, UrlToDocumentButtonId)
        Assert.Contains("the host checked ""Lease agreement"" in the tree", output)
        Assert.Matches("attachments: Offer\.pdf \(300 bytes\), Lease agreement\.dno \(\d+ bytes\);", output)
        Assert.Matches("its text ends: http://127\.0\.0\.1:\d+/\S*number=2026-0001-0001", output)
    End Sub

    ' "Document" attaches the picked document to the mail: "Lease agreement", checked out to demo, goes
    ' as the copy demo edits; a log entry says which version (the active 2.0) was sent.
    <Fact>
    Public Sub AttachingADocumentPutsItIntoTheMail()
        UseSingleSignOn()
        Dim output = RunHost("--pick", "Lease agreement", AttachDocumentButtonId)
        Assert.Contains("attachments: Offer.pdf (300 bytes), Lease agreement.docx (" & New FileInfo(_leaseAgreement).Length & " bytes);", output)
        Assert.Contains(LoadData().Root.Element("records").Elements("LogEntry"), Function(e) CStr(e.Attribute("recordId")) = "1000" AndAlso CStr(e.Attribute("entryData")).EndsWith("2.0"))
    End Sub

    ' "Document" for "Lease agreement" when nobody has it checked out: the add-in asks for its active
    ' version (2.0, whose content this run's data holds), which the server copies into the Windows
    ' user's read-only folder (a single sign-on client fetches none), and attaches that copy.
    <Fact>
    Public Sub AttachingADocumentNotCheckedOutSendsItsActiveVersion()
        UseSingleSignOn()
        Dim bytes = File.ReadAllBytes(_leaseAgreement)
        ChangeData(Sub(store)
                       store.Root.Element("nodes").Elements("Document").Single(Function(d) CStr(d.Attribute("id")) = "1000").SetAttributeValue("checkedoutto", 0)
                       Dim record = store.Root.Element("records").Elements("Document").Single(Function(d) CStr(d.Attribute("id")) = "1000")
                       record.SetAttributeValue("checkOutToId", Nothing)
                       record.SetAttributeValue("checkOutPath", Nothing)
                       store.Root.Element("records").Elements("DocumentVersion").Single(Function(v) CStr(v.Attribute("id")) = "5001").SetAttributeValue("contentPath", "lease-2-0.docx")
                       store.Root.Element("records").Add(New XElement("DocumentContent", New XAttribute("path", "lease-2-0.docx"), New XAttribute("extension", ".docx"), New XAttribute("content", Convert.ToBase64String(bytes))))
                   End Sub)
        Dim output = RunHost("--pick", "Lease agreement", AttachDocumentButtonId)
        Assert.Contains("attachments: Offer.pdf (300 bytes), Lease agreement.docx (" & bytes.Length & " bytes);", output)
        Assert.Equal(bytes, File.ReadAllBytes(Path.Combine(_hostDir, "GartaNia", "Read Only", "Lease agreement.docx")))
    End Sub

    ' The same on an appointment: its inspector's "Document" button attaches the document to it.
    <Fact>
    Public Sub AttachingADocumentToAnAppointment()
        UseSingleSignOn()
        Dim output = RunHost("--appointment", "--pick", "Lease agreement", AttachToAppointmentButtonId)
        Assert.Contains("Appointment, attachments: Lease agreement.docx (" & New FileInfo(_leaseAgreement).Length & " bytes);", output)
    End Sub

    ''' <summary>The data file as the stand-in writes it (a log entry's data holds control characters).</summary>
    Private Function LoadData() As XDocument
        Using reader = Xml.XmlReader.Create(_data, New Xml.XmlReaderSettings With {.CheckCharacters = False})
            Return XDocument.Load(reader)
        End Using
    End Function

    ' Save & send on the opened mail (the read-mode button): the add-in marks the mail and sends it, and
    ' files it through the save wizard once it reaches Sent Items.
    <Fact>
    Public Sub SaveAndSendSendsTheMailAndFilesItOnceSent()
        UseSingleSignOn()
        Dim output = RunHost("--reply-to-file", "100", SaveAndSendReadButtonId)
        Assert.Contains("E-mail sent, attachments: Offer.pdf", output)
        Assert.Contains("Dialog ImportEMail", output)
        Dim nodes = XDocument.Load(_data).Root.Element("nodes").Elements("Document")
        Assert.Equal("100", CStr(Assert.Single(nodes, Function(d) CStr(d.Attribute("name")) = "Offer for case 2024-117").Attribute("parent")))
    End Sub

    ' The load-error button: with the single sign-on on, a Windows account GartaNia does not know leaves
    ' the add-in in its load-error state; Outlook's explorer shows the button, whose click tells why.
    <Fact>
    Public Sub TheLoadErrorButtonTellsWhyTheAddinDidNotLoad()
        UseSingleSignOn()
        _hostUser = "stranger"
        Dim output = RunHost(LoadErrorButtonId)
        Assert.Contains("Add-in load error: @general_usernotfound", output)
        Assert.Contains("Dialog MessageBoxForm ""GartaNia"": System.Exception: @general_usernotfound", output)
        Assert.Contains("Click """ & LoadErrorButtonId & """: OnClick raised", output)
    End Sub

    ' The signing button: Word opens the phrase template demo checked out; the add-in logs on through
    ' its login form (the stand-in finds demo by account and domain), loads demo's checked-out documents,
    ' finds the template being edited and shows the signing button; its click opens the signing pane.
    <Fact>
    Public Sub SigningButtonShowsForACheckedOutPhraseTemplate()
        Dim output = RunHost("--word", "--open", _template, "--login", Account, Password, SigningButtonId)
        Assert.Contains("Dialog LoginForm", output)
        Assert.Contains("Add-in load error: none", output)
        Assert.Contains("User_Model_LoadByAccountAndDomain", ServerOutput)
        Assert.Contains("LoadCheckedOutDocuments", ServerOutput)
        Assert.Contains("Click """ & SigningButtonId & """: OnClick raised", output)
        Assert.Contains("Task pane GartaNia.Client.OutlookComAddIn.SigningADXWordTaskPane: shown", output)
    End Sub

    ' The signing button for an ordinary document demo checked out: the add-in knows it (its check-in
    ' menu shows) but signing is only for phrase templates, so the button stays hidden.
    <Fact>
    Public Sub SigningButtonStaysHiddenForACheckedOutOrdinaryDocument()
        Dim output = RunHost("--word", "--open", _document, "--login", Account, Password, SigningButtonId)
        Assert.Contains("Add-in load error: none", output)
        Dim afterClick = output.Substring(output.IndexOf("Click """ & SigningButtonId))
        Assert.Contains("the button is hidden or disabled", afterClick.Substring(0, afterClick.IndexOf(vbLf)))
        Assert.Contains("] Check in published", afterClick)
        Assert.DoesNotContain("SigningADXWordTaskPane: shown", output)
    End Sub

    ' Publish and sign with NemID, behind the licence checks (the licence's ESigning module; the
    ' setting EnabledSigningTypes, which this run's data sets to both types): the finish-editing menu's
    ' signing menu offers it; its click closes the copy, files it as the published version 3.0 and
    ' leaves the mode (6, NemID) in demo's recently used list for the signing request.
    <Fact>
    Public Sub PublishAndSignWithNemIdPublishesTheDocumentForSigning()
        PublishesForSigning(10317, SignWithNemIdButtonId, "6|SilentCheckin")
    End Sub

    ' With electronic signing the only type enabled (10315) the menu shows the single "Publish and
    ' request signing" button, which signs with the first allowed type: the version is published and
    ' the mode left is 4 (PublishAndSign, electronic).
    <Fact>
    Public Sub PublishAndRequestSigningWithOnlyElectronicSigningPublishesForElectronicSigning()
        PublishesForSigning(10315, PublishAndSignButtonId, "4|SilentCheckin")
    End Sub

    ''' <summary>Behind the licence checks, EnabledSigningTypes set to signingTypes: button files "Lease agreement" as published 3.0 and leaves mode in demo's recently used list.</summary>
    Private Sub PublishesForSigning(signingTypes As Integer, button As String, mode As String)
        _behindLicence = True
        ChangeData(Sub(store) store.Root.Element("settings").Elements("Value").Single(Function(v) CStr(v.Attribute("setting")) = "1167").SetAttributeValue("value", signingTypes))
        Dim output = RunHost("--word", "--open", _leaseAgreement, "--login", Account, Password, button)
        Assert.Contains("Click """ & button & """: OnClick raised" & vbLf & "Documents open in Word: 0", output)
        Dim records = LoadData().Root.Element("records")
        Dim published = records.Elements("DocumentVersion").Last(Function(v) CStr(v.Attribute("documentId")) = "1000")
        Assert.Equal({"3", "0", "1"}, {CStr(published.Attribute("majorVersion")), CStr(published.Attribute("minorVersion")), CStr(published.Attribute("active"))})
        Assert.Contains(records.Elements("MostRecentlyUsed"), Function(m) CStr(m.Attribute("recordId")) = "1000" AndAlso CStr(m.Attribute("recordString")) = mode)
    End Sub

    ' PDF/UA, behind the licence checks (the licence's PdfUaSupport module, the Aspose libraries
    ' licensed): the test form saves a copy of the edited document as PDF and lists the PDF/UA marks.
    <Fact>
    Public Sub PdfUaTestListsTheMarksOfTheDocumentSavedAsPdf()
        _behindLicence = True
        Dim output = RunHost("--word", "--open", _leaseAgreement, "--login", Account, Password, PdfUaButtonId)
        Assert.Contains("Click """ & PdfUaButtonId & """: OnClick raised", output)
        Assert.Matches("Dialog PdfUaTestForm ""PDF/UA - Lease agreement"": .*\[[ x]\] Tagged content", output)
    End Sub

    ' A task pane: once demo is logged on, Word's ribbon shows the phrase library button, whose click
    ' opens the add-in's phrase library pane.
    <Fact>
    Public Sub PhraseLibraryPaneOpensOnceLoggedOn()
        Dim output = RunHost("--word", "--open", _template, "--login", Account, Password, PhraseLibraryButtonId)
        Assert.Contains("Click """ & PhraseLibraryButtonId & """: OnClick raised", output)
        Assert.Contains("Task pane GartaNia.Client.OutlookComAddIn.PhraseLibraryADXWordTaskPane: shown", output)
    End Sub

End Class

''' <summary>
''' The host example begun behind the licence checks, in a process of this assembly (ExplorerTry.Main
''' with "addin", the host's folder and its arguments): the licence object a check would hand on put in
''' the licence field of the add-in's MyApplication, the Aspose stand-in in the state a valid licence
''' file leaves, then the host's own entry point, run from its folder.
''' </summary>
Public Module AddinTry
    Public Function Run(args As String()) As Integer
        Dim hostDir = args(0)
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, Function(sender, e)
                                                                 Dim file = Path.Combine(hostDir, New Reflection.AssemblyName(e.Name).Name & ".dll")
                                                                 Return If(IO.File.Exists(file), Reflection.Assembly.LoadFrom(file), Nothing)
                                                             End Function
        Directory.SetCurrentDirectory(hostDir)
        For Each field In GetType(GartaNia.Client.Common.MyApplication).GetFields(Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).Where(Function(f) f.FieldType Is GetType(GartaNia.Fundamentals.Model.License.License))
            field.SetValue(Nothing, ExplorerTry.MakeLicence())
        Next
        Aspose.LicenseState.Licensed = True
        Dim host = Reflection.Assembly.LoadFrom(Path.Combine(hostDir, "AddinHost.exe"))
        Return CInt(host.EntryPoint.Invoke(Nothing, New Object() {args.Skip(1).ToArray()}))
    End Function
End Module
