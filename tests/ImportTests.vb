Imports System.IO
Imports System.Net
Imports GartaNia.Client.Common
Imports GartaNia.Client.Common.ImportOutlookMessages
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports Outlook = Microsoft.Office.Interop.Outlook

' The e-mail import wizard of 003 (ImportEMail, OutlookDocumentEmail, ArchivingAction) through
' 009's provider signed in (the authenticated web methods), on the Outlook stand-in, against the
' application-server stand-in started on a free port of 127.0.0.1.
Public Class ImportTests
    Implements IDisposable

    Private ReadOnly _server As Process
    Private ReadOnly _previousProvider As Provider = MyApplication.Provider
    Private ReadOnly _previousSharedProvider As Provider = Settings.SharedProvider
    Private ReadOnly _data As String

    Public Sub New()
        Dim port = ServerStandIn.FreePort()
        _data = ServerStandIn.CopyData()
        _server = ServerStandIn.Start(port, _data, ServerStandIn.LogTo("ImportTests.server.log"))
        Dim url = "http://127.0.0.1:" & port
        Global.GartaNia.ApplicationContext.CreateWebServerApplicationContext(url, url)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _server.HasExited Then _server.Kill()
        MyApplication.Provider = _previousProvider
        Settings.SharedProvider = _previousSharedProvider
    End Sub

    Private Shared Function SignIn() As Providers.WebService.Provider
        Dim anonymous = Providers.WebService.Provider.Create(Session.WebServiceSession.Create())
        Dim user = Users.User.LoadByPassword(anonymous, "demo", "demo", "")
        Dim provider = Providers.WebService.Provider.Create(Session.WebServiceSession.Create(), user, "demo", "demo")
        MyApplication.Provider = provider
        Settings.SharedProvider = provider
        Return provider
    End Function

    ''' <summary>
    ''' An Outlook mail (a reply whose body may carry the tag of a file) with two attachments, the
    ''' files of which are kept in folder.
    ''' </summary>
    Private Shared Function NewMail(folder As String, body As String) As Outlook.MailItem
        Directory.CreateDirectory(folder)
        IO.File.WriteAllText(Path.Combine(folder, "Notes.txt"), "Meeting at ten")
        IO.File.WriteAllBytes(Path.Combine(folder, "Offer.pdf"), Enumerable.Range(0, 300).Select(Function(i) CByte(i Mod 256)).ToArray())
        Dim item = CType(New Outlook.Application().CreateItem(Outlook.OlItemType.olMailItem), Outlook.MailItem)
        item.Subject = "Offer for the lease"
        item.Body = body
        item.SenderName = "Anna Buyer"
        item.SenderEmailAddress = "anna@example.org"
        item.To = "demo@example.org"
        item.Attachments.Add(Path.Combine(folder, "Notes.txt"))
        item.Attachments.Add(Path.Combine(folder, "Offer.pdf"))
        Return item
    End Function

    ''' <summary>
    ''' Runs the wizard on a thread of its own (as the add-in shows it) for the mail: shown, Next
    ''' to the second page, Finish, pumping its messages until it has closed. A message box left
    ''' open ends the test at the watch.
    ''' </summary>
    Private Shared Sub RunWizard(mail As Mail)
        Dim failure As Exception = Nothing
        Dim wizard As New Threading.Thread(
            Sub()
                Try
                    Using form As New ImportEMail()
                        form.AddEmail(mail)
                        form.Show()
                        Dim pump = Function(seconds As Integer, until As Func(Of Boolean)) As Boolean
                                       Dim stopAt = DateTime.Now.AddSeconds(seconds)
                                       While DateTime.Now < stopAt
                                           Windows.Forms.Application.DoEvents()
                                           If until() Then Return True
                                           Threading.Thread.Sleep(50)
                                       End While
                                       Return False
                                   End Function
                        Dim steps = FindControl(Of DevComponents.DotNetBar.Wizard)(form)
                        Dim onPage = Function(index As Integer) steps.SelectedPage IsNot Nothing AndAlso steps.WizardPages.IndexOf(steps.SelectedPage) = index
                        pump(20, Function() onPage(1) OrElse steps.NextButtonControl.Enabled)
                        If onPage(0) Then steps.NextButtonControl.PerformClick()
                        Assert.True(pump(20, Function() onPage(1) AndAlso steps.FinishButtonControl.Enabled), "The wizard did not reach Finish.")
                        steps.FinishButtonControl.PerformClick()
                        pump(30, Function() Not form.Visible)
                    End Using
                Catch ex As Exception
                    failure = ex
                End Try
            End Sub) With {.IsBackground = True}
        wizard.SetApartmentState(Threading.ApartmentState.STA)
        wizard.Start()
        Assert.True(wizard.Join(TimeSpan.FromSeconds(90)), "The wizard did not end (a message box is open).")
        If failure IsNot Nothing Then Throw New Exception("The wizard failed.", failure)
    End Sub

    Private Shared Function FindControl(Of T As Windows.Forms.Control)(parent As Windows.Forms.Control) As T
        For Each child As Windows.Forms.Control In parent.Controls
            If TypeOf child Is T Then Return CType(child, T)
            Dim found = FindControl(Of T)(child)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub TheWizardFilesAMailAndItsAttachmentsInTheFileItsTagNames()
        Dim provider = SignIn()
        Dim folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Dim item = NewMail(folder, "Please find the offer attached." & vbCrLf & Email.Email.CreateParentTag(100, NodeType.File))
        RunWizard(New ItemMail(item))

        Dim documents = Nodes.NodeBase.LoadTreeLevel(provider, 100, NodeType.File, NodeType.File, showDocuments:=True)
        Dim message = Assert.Single(documents, Function(d) d.Name = "Offer for the lease")
        Assert.Equal(message.Id.ToString(), CStr(item.UserProperties.Find("DN").Value))
        Dim attachments = Nodes.NodeBase.LoadTreeLevel(provider, message.Id, NodeType.Document, NodeType.Document, showDocuments:=True)
        Assert.Equal({"Notes", "Offer"}, attachments.Select(Function(a) a.Name).OrderBy(Function(n) n).ToArray())
        Dim loaded = Path.Combine(folder, "Loaded.pdf")
        Assert.True(DocumentContent.GetContent(provider, attachments.Single(Function(a) a.Name = "Offer").Id, 0, loaded, Nothing, Nothing, False, False))
        Assert.Equal(IO.File.ReadAllBytes(Path.Combine(folder, "Offer.pdf")), IO.File.ReadAllBytes(loaded))
    End Sub

    ''' <summary>
    ''' The file was removed after it was chosen: Finish over several mails (the archiving dialog's
    ''' path) counts the mail as failed, files nothing and leaves the mail unmarked.
    ''' </summary>
    <Fact>
    Public Sub AMailForAFileThatIsGoneIsNeitherFiledNorMarked()
        Dim provider = SignIn()
        Dim gone = Nodes.NodeBase.LoadByIdAndType(provider, 100, NodeType.File, False)
        gone.Id = 4711
        Dim item = NewMail(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString()), "Please find the offer attached.")
        ' The wizard's list (as it builds it when shown), the message placed in the chosen file.
        Dim mail As New ItemMail(item)
        mail.LoadAttachmentsCollection()
        Dim docList As New OutlookLocation(Nothing) With {.IsSaveMessage = True, .DocumentTypeId = 1}
        Dim email As New OutlookDocumentEmail(docList, mail) With {.CurrentImportLocation = gone}
        For Each attachment In mail.Attachments
            attachment.IsNeedImport = True
            Dim unused As New OutlookDocumentAttachmentClass(email, attachment)
        Next
        email.Document.ParentId = gone.Id
        email.Document.ParentType = NodeType.File
        email.Document.FileId = gone.Id

        Archiving.ArchivingAction.PrepareArchive()
        Dim archive As New Threading.Thread(Sub()
                                                Using form As New Windows.Forms.Form()
                                                    Archiving.ArchivingAction.Archive(docList, form, False, False, Part.Part.CopyPartsFromDocumentToParentFile.NoCopy, gone, True, Nothing)
                                                End Using
                                            End Sub) With {.IsBackground = True}
        archive.SetApartmentState(Threading.ApartmentState.STA)
        archive.Start()
        Try
            Assert.True(archive.Join(TimeSpan.FromSeconds(60)), "The import did not end (a message box is open).")
        Finally
            Archiving.ArchivingAction.HideArchivingDialog()
        End Try

        Assert.Equal(1, Archiving.ArchivingAction.TotalArchivedCount)
        Assert.Equal(0, Archiving.ArchivingAction.SuccessfullyArchivedCount)
        Assert.Null(item.UserProperties.Find("DN"))
        Assert.DoesNotContain(Nodes.NodeBase.LoadTreeLevel(provider, 100, NodeType.File, NodeType.File, showDocuments:=True), Function(d) d.Name = "Offer for the lease")
    End Sub

    ''' <summary>
    ''' The mail's tag names a file that is locked: Next on the location page says which file (in
    ''' the wizard's message box, read and closed by a timer running inside it), the wizard stays
    ''' on that page and nothing is filed.
    ''' </summary>
    <Fact>
    Public Sub NextDoesNotLeaveTheLocationPageForALockedFile()
        Dim provider = SignIn()
        Dim store = XDocument.Load(_data)
        store.Root.Element("nodes").Elements("File").Single(Function(f) CStr(f.Attribute("id")) = "100").SetAttributeValue("locked", "1")
        store.Save(_data)
        provider.License.ReloadLicense() ' the stand-in reads its data file again
        Dim item = NewMail(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString()), "Please find the offer attached." & vbCrLf & Email.Email.CreateParentTag(100, NodeType.File))
        Dim message As String = Nothing
        Dim pageAfterNext = -1
        Dim failure As Exception = Nothing
        Dim wizard As New Threading.Thread(
            Sub()
                Try
                    Using form As New ImportEMail()
                        form.AddEmail(New ItemMail(item))
                        form.Show()
                        Dim steps = FindControl(Of DevComponents.DotNetBar.Wizard)(form)
                        Dim stopAt = DateTime.Now.AddSeconds(20)
                        While DateTime.Now < stopAt AndAlso Not steps.NextButtonControl.Enabled
                            Windows.Forms.Application.DoEvents()
                            Threading.Thread.Sleep(50)
                        End While
                        Dim watch As New Windows.Forms.Timer With {.Interval = 100}
                        AddHandler watch.Tick, Sub()
                                                   For Each box In Windows.Forms.Application.OpenForms.OfType(Of Windows.Forms.Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                                       message = CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
                                                       box.Close()
                                                   Next
                                               End Sub
                        watch.Start()
                        steps.NextButtonControl.PerformClick()
                        watch.Stop()
                        pageAfterNext = steps.WizardPages.IndexOf(steps.SelectedPage)
                    End Using
                Catch ex As Exception
                    failure = ex
                End Try
            End Sub) With {.IsBackground = True}
        wizard.SetApartmentState(Threading.ApartmentState.STA)
        wizard.Start()
        Assert.True(wizard.Join(TimeSpan.FromSeconds(60)), "The wizard did not end (a message box is open).")
        If failure IsNot Nothing Then Throw New Exception("The wizard failed.", failure)

        Assert.Equal(0, pageAfterNext)
        Assert.Contains("2026-0001 Office lease", message)
        Assert.Null(item.UserProperties.Find("DN"))
        Assert.DoesNotContain(Nodes.NodeBase.LoadTreeLevel(provider, 100, NodeType.File, NodeType.File, showDocuments:=True), Function(d) d.Name = "Offer for the lease")
    End Sub

    <Fact>
    Public Sub SignedInCallsAreRefusedWithAWrongPassword()
        Dim anonymous = Providers.WebService.Provider.Create(Session.WebServiceSession.Create())
        Dim user = Users.User.LoadByPassword(anonymous, "demo", "demo", "")
        Dim wrong = Providers.WebService.Provider.Create(Session.WebServiceSession.Create(), user, "demo", "wrong")
        Assert.Throws(Of Providers.WebService.Provider.ExceptionOnServer)(Function() Nodes.NodeBase.LoadTreeLevel(wrong, 100, NodeType.File, NodeType.File, showDocuments:=True))
        Dim right = Providers.WebService.Provider.Create(Session.WebServiceSession.Create(), user, "demo", "demo")
        Assert.Equal(3, Nodes.NodeBase.LoadTreeLevel(right, 100, NodeType.File, NodeType.File, showDocuments:=True).Count)
    End Sub

    ''' <summary>
    ''' The Outlook mail as the add-in wraps it (the add-in's own wrapper is not in the build): the
    ''' fields read from the stand-in's MailItem.
    ''' </summary>
    Private Class ItemMail
        Inherits Mail

        Private ReadOnly _Item As Outlook.MailItem

        Public Sub New(item As Outlook.MailItem)
            MyBase.New(item)
            _Item = item
        End Sub

        Public Overrides ReadOnly Property BCC As String
            Get
                Return _Item.BCC
            End Get
        End Property
        Public Overrides ReadOnly Property CC As String
            Get
                Return _Item.CC
            End Get
        End Property
        Public Overrides ReadOnly Property [To] As String
            Get
                Return _Item.To
            End Get
        End Property
        Public Overrides ReadOnly Property Subject As String
            Get
                Return _Item.Subject
            End Get
        End Property
        Public Overrides ReadOnly Property EntryID As String
            Get
                Return _Item.EntryID
            End Get
        End Property
        Public Overrides ReadOnly Property Body As String
            Get
                Return _Item.Body
            End Get
        End Property
        Public Overrides ReadOnly Property Sent As Boolean
            Get
                Return _Item.Sent
            End Get
        End Property
        Public Overrides ReadOnly Property SentOn As Date
            Get
                Return _Item.SentOn
            End Get
        End Property
        Public Overrides ReadOnly Property SaveSentMessageFolder As Outlook.MAPIFolder
            Get
                Return _Item.SaveSentMessageFolder
            End Get
        End Property
        Public Overrides ReadOnly Property SenderEmailType As String
            Get
                Return _Item.SenderEmailType
            End Get
        End Property
        Public Overrides ReadOnly Property SenderEmailAddress As String
            Get
                Return _Item.SenderEmailAddress
            End Get
        End Property
        Public Overrides ReadOnly Property SenderName As String
            Get
                Return _Item.SenderName
            End Get
        End Property
        Public Overrides Property Recipients As New List(Of OutlookRecipient)
        Public Overrides ReadOnly Property ItemKindName As String = "Mail"
        Public Overrides ReadOnly Property Deleted As Boolean
        Public Overrides ReadOnly Property ItemKind As OutlookItemKind = OutlookItemKind.E_Mail
        Public Overrides Sub SetItemKind(itemKind As OutlookItemKind)
        End Sub
        Public Overrides ReadOnly Property ReceivedTime As Date
            Get
                Return _Item.ReceivedTime
            End Get
        End Property
        Public Overrides ReadOnly Property EmailKey As New GartaNiaObjectList(Of String)
        Public Overrides Sub SaveAs(path As String)
            _Item.SaveAs(path)
        End Sub
        Public Overrides Sub Save()
            _Item.Save()
        End Sub
        Public Overrides Sub Close(saveMode As Outlook.OlInspectorClose)
            _Item.Close(saveMode)
        End Sub
        Public Overrides Sub MoveToDeletedFolder()
            _Item.Delete()
        End Sub
        Public Overrides Sub Send()
            _Item.Send()
        End Sub
        Public Overrides Sub MarkAsSavedInGartaNia(documentId As Integer)
            _Item.UserProperties.Add("DN", Outlook.OlUserPropertyType.olText).Value = documentId.ToString()
        End Sub
        Public Overrides Sub FillEmailProperties(ByRef errorMessage As String)
            EmailAddress = _Item.SenderEmailAddress
            From = _Item.SenderName
            ToFrom = _Item.SenderName
            ToFromAddressString = _Item.SenderEmailAddress
            DisplayName = _Item.Subject
        End Sub
        Public Overrides Sub LoadAttachmentsCollection()
            Attachments.Clear()
            For i = 1 To _Item.Attachments.Count
                Dim outlookAttachment = _Item.Attachments(i)
                Attachments.Add(New MailAttachment(Me, outlookAttachment) With {
                    .Name = Path.GetFileNameWithoutExtension(outlookAttachment.FileName),
                    .Extension = Path.GetExtension(outlookAttachment.FileName), .GUID = Guid.NewGuid().ToString()})
            Next
        End Sub
    End Class

End Class
