Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports GartaNia.Fundamentals.Model

' The client's other ribbon tabs behind the licence checks: each test starts the
' application-server stand-in with a data file of its own, runs its job in the client's own process
' (ExplorerTry.RunInOwnProcess: the module <Job>Try works the main window as demo), and checks what
' the client printed and what the stand-in stored. Another user's part (second) goes through 009's
' model from the test.
Public Class TabsTests

    <Fact>
    Public Sub Tasks_ATaskOnADocumentAssignedToSecondIsInEachUsersListAndIsCompleted()
        Dim port = ServerStandIn.FreePort()
        Dim data = ServerStandIn.CopyData()
        Dim server = ServerStandIn.Start(port, data, ServerStandIn.LogTo("TabsTests.server.log"))
        Try
            Dim output = ExplorerTry.RunInOwnProcess(port, "Tasks")
            Assert.Contains("without a subject: @General_TaskSubjectMustBeFilledIn", output)
            Assert.Contains("tasks of demo: Check the figures (Balance sheet, assigned to 2)", output)
            Assert.Contains("subject cell: Check the figures", output)
            Assert.Contains("opened again: Check the figures / Compare with the audit", output)
            Assert.DoesNotContain("failed", output)
            Dim secondsTasks = TabsTry.SignIn(port, "second", "second").Notification.LoadAllByType(Notification.Notification.NotificationType.TaskNotification,
                Notification.Notification.FilterType.AssignedToMe, 0, 0)
            Dim task = CType(Assert.Single(secondsTasks), Notification.TaskNotification)
            Assert.Equal("Check the figures", task.Subject)
            Assert.Equal(Notification.Notification.StatusType.Completed, task.Status)
            Assert.Equal(1002, task.ReferenceId)
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub Alerts_AnAlertSetOnADocumentFiresForItsUserAfterSecondChangesItAndTheBellListsIt()
        Dim port = ServerStandIn.FreePort()
        Dim data = ServerStandIn.CopyData()
        Dim server = ServerStandIn.Start(port, data, ServerStandIn.LogTo("TabsTests.server.log"))
        Try
            Dim output = ExplorerTry.RunInOwnProcess(port, "Alerts")
            Assert.Contains("new alerts of second: 0", output)
            Assert.Contains("new alerts: Balance sheet: Task ""Sign the balance sheet"" added by Second User", output)
            Assert.Contains("active alerts: 1", output)
            Assert.DoesNotContain("failed", output)
            Assert.Null(XDocument.Load(data).Root.Element("records").Elements("AlertNotification").Single().Attribute("completed"))
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub Agenda_ACommitteeItsMeetingAndAnItemWithAnAttachedDocument()
        Dim port = ServerStandIn.FreePort()
        Dim data = ServerStandIn.CopyData()
        Dim server = ServerStandIn.Start(port, data, ServerStandIn.LogTo("TabsTests.server.log"))
        Try
            Dim output = ExplorerTry.RunInOwnProcess(port, "Agenda")
            Assert.Contains("committees: Board of directors, Finance committee", output)
            Assert.Contains("meeting without a date: @General_FieldIsMandatory", output)
            Assert.Contains("tree after saving: Spring meeting, Board meeting", output)
            Assert.Contains("meetings of Board of directors: Spring meeting, Board meeting", output)
            Assert.Contains("listed in the item's window: Balance sheet" & vbLf, output)
            Assert.Contains("items of Board meeting: Approval of the accounts", output)
            Assert.Contains("attached to Approval of the accounts: Balance sheet (xlsx)", output)
            Assert.DoesNotContain("failed", output)
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub MailList_AFileImportedIntoAMailListTypeIsListedByTheTabsSearch()
        Dim port = ServerStandIn.FreePort()
        Dim server = ServerStandIn.Start(port, ServerStandIn.CopyData(), ServerStandIn.LogTo("TabsTests.server.log"))
        Try
            Dim output = ExplorerTry.RunInOwnProcess(port, "MailList")
            Assert.Contains("mail list Incoming mail: Letter of complaint", output)
            Assert.DoesNotContain("failed", output)
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub OtherTabs_OpenBehindTheLicenceCheck()
        Dim port = ServerStandIn.FreePort()
        Dim server = ServerStandIn.Start(port, ServerStandIn.CopyData(), ServerStandIn.LogTo("TabsTests.server.log"))
        Try
            Dim output = ExplorerTry.RunInOwnProcess(port, "OtherTabs")
            For Each opened In {"JournalButtonItem: JournalRibbonTabItem", "EPButtonItem: EPRibbonTabItem",
                             "SigningButtonItem: SigningRibbonTabItem", "DigitalPostButtonItem: DigitalPostRibbonTabItem"}
                Assert.Contains(opened, output)
            Next
            Assert.Contains("shipments: Annual accounts 2025 (Balance sheet)", output)
            Assert.DoesNotContain("failed", output)
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
    End Sub
    <Fact>
    Public Sub DigitalPost_TheFailedAndTheSelectedMessagesOfAShipmentGoToThePostServiceAndAReceiptIsShown()
        Dim port = ServerStandIn.FreePort()
        Dim data = ServerStandIn.CopyData()
        Dim server = ServerStandIn.Start(port, data, ServerStandIn.LogTo("TabsTests.server.log"))
        Try
            Dim output = ExplorerTry.RunInOwnProcess(port, "DigitalPost")
            Assert.Contains("messages: 1 DocumentConvertedToPDF, Failed; 2 DocumentConvertedToPDF, Failed; 3 DocumentConvertedToPDF (shipment 8)", output)
            Assert.Contains("failed sent again: 1 Havn Shipping A/S DocumentConvertedToPDF, TechnicalReceiptReceived; 2 Bo Holm DocumentConvertedToPDF, ProcessedWithoutSending; 3 DocumentConvertedToPDF (shipment 2)", output)
            Assert.Contains("selected sent: 1 Havn Shipping A/S DocumentConvertedToPDF, TechnicalReceiptReceived; 2 Bo Holm DocumentConvertedToPDF, ProcessedWithoutSending; 3 Nordic Property A/S DocumentConvertedToPDF, TechnicalReceiptReceived (shipment 4)", output)
            Assert.Contains("message: Delivered to 30405060 as ", output)
            Assert.DoesNotContain("failed:", output)
            Dim delivered = XDocument.Load(data).Root.Element("records").Elements("DigitalPostDelivery")
            Assert.Equal({"1 30405060 1002", "3 41526374 1002"}, delivered.Select(Function(d) $"{d.Attribute("messageId").Value} {d.Attribute("address").Value} {d.Attribute("documentId").Value}"))
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
    End Sub
    <Fact>
    Public Sub Journal_ItemsAreMadeAtTheTopAndUnderAnItemUnderFreeNamesAndOneIsDeleted()
        Dim port = ServerStandIn.FreePort()
        Dim data = ServerStandIn.CopyData()
        Dim server = ServerStandIn.Start(port, data, ServerStandIn.LogTo("TabsTests.server.log"))
        Try
            Dim output = ExplorerTry.RunInOwnProcess(port, "Journal")
            Assert.Contains("name of another item: @General_AnItemWithThatNameAlreadyExist", output)
            Assert.Contains("journal: Contracts, Leases", output)
            Assert.Contains("children of Contracts: Rental, Lease terms", output)
            Assert.Contains("delete enabled: True", output)
            Assert.Contains("children of Contracts after the delete: Rental", output)
            Assert.DoesNotContain("failed:", output)
            Dim items = XDocument.Load(data).Root.Element("records").Elements("TaxonomyItem").ToList()
            Assert.Equal({"Contracts K01 0", "Leases K02 0", "Rental K01.1 " & items.First().Attribute("id").Value},
                         items.Select(Function(i) $"{i.Attribute("displayName").Value} {i.Attribute("alias").Value} {i.Attribute("parentId").Value}"))
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
    End Sub
    <Fact>
    Public Sub Signing_ADocumentIsSentForSigningToTheSigningServiceAndTheEnvelopeIsKept()
        Dim signingUrl As String = Nothing
        Dim apiKey As Guid
        Dim signing = StartSigningService(signingUrl, apiKey)
        Dim port = ServerStandIn.FreePort()
        Dim data = ServerStandIn.CopyData()
        Dim server As Process = Nothing
        Try
            Dim content = Text.Encoding.UTF8.GetBytes("Balance sheet 2025: assets 1,200, liabilities 800")
            AddBalanceSheetContent(data, content)
            PointAtSigningService(data, signingUrl, apiKey)
            server = ServerStandIn.Start(port, data, ServerStandIn.LogTo("TabsTests.server.log"))

            Dim output = ExplorerTry.RunInOwnProcess(port, "Signing")
            Assert.Contains("without an e-mail address: @General_FieldIsMandatory", output)
            Assert.DoesNotContain("failed:", output)
            Using web As New Net.WebClient()
                web.Headers("apikey") = apiKey.ToString()
                Dim sent = Assert.Single(Newtonsoft.Json.Linq.JArray.Parse(web.DownloadString(signingUrl & "42/envelopes")))
                Assert.Equal({"Balance sheet", "1", "Anne Berg", "anne@havn.example"},
                             {sent("MessageSubject").ToString(), sent("Status").ToString(), sent("Signers")(0)("Name").ToString(), sent("Signers")(0)("Email").ToString()})
                Assert.Equal(content, web.DownloadData(signingUrl & "blobs/" & sent("EnvelopeId").ToString()))
                Dim kept = XDocument.Load(data).Root.Element("records").Elements("Envelope").Single()
                Assert.Equal({sent("EnvelopeId").ToString(), "1002", "1"}, {"envelopeId", "mainDocumentDocumentId", "createdById"}.Select(Function(a) kept.Attribute(a).Value))
            End Using
        Finally
            If server IsNot Nothing AndAlso Not server.HasExited Then server.Kill()
            If Not signing.HasExited Then signing.Kill()
        End Try
    End Sub
    <Fact>
    Public Sub ExternalPublish_ADocumentIsPublishedOnAFileSiteListedAndUnpublished()
        Dim port = ServerStandIn.FreePort()
        Dim data = ServerStandIn.CopyData()
        Dim site = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        AddBalanceSheetContent(data, Text.Encoding.UTF8.GetBytes("Balance sheet 2025"))
        PointSiteAt(data, site)
        Dim server = ServerStandIn.Start(port, data, ServerStandIn.LogTo("TabsTests.server.log"), ioMap:=True)
        Try
            Dim output = ExplorerTry.RunInOwnProcess(port, "ExternalPublish")
            Assert.Contains("published: Balance sheet as Balance sheet.xlsx on Annual reports, on the site: Balance sheet 2025", output)
            Assert.Contains("after unpublishing: 0, on the site: False", output)
            Assert.DoesNotContain("failed:", output)
            Assert.Empty(XDocument.Load(data).Root.Element("records").Elements("ExternalPublishedElement"))
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
    End Sub
End Class

''' <summary>What the tries of the other tabs share: members by name, the forms a job opens.</summary>
''' <summary>What the tries of the other tabs share: members by name, the forms a job opens, the presses of their buttons.</summary>
Public Module TabsTry

    Private ReadOnly Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    ''' <summary>Calls the method name of target (private ones too) with args; reads what the window shows, presses nothing.</summary>
    Public Function CallMember(target As Object, name As String, ParamArray args As Object()) As Object
        Return target.GetType().GetMethods(Flags).First(Function(m) m.Name = name AndAlso m.GetParameters().Length = args.Length).Invoke(target, args)
    End Function

    ''' <summary>Clicks the main window's ribbon, navigation or menu item of that name (an item of a menu button's menu: the menus opened first).</summary>
    Public Sub PressItem(explorer As Form, name As String)
        PressShown(explorer, CType(Member(explorer, name), DevComponents.DotNetBar.BaseItem))
    End Sub

    ''' <summary>Clicks the item; when it lies in a menu button's menu that is not open, the menu button is clicked first.</summary>
    Public Sub PressShown(window As Control, item As DevComponents.DotNetBar.BaseItem)
        ' The menu button the item lies in (through the containers of its menu).
        Dim owner = item.Parent
        While TypeOf owner Is DevComponents.DotNetBar.ItemContainer
            owner = owner.Parent
        End While
        Dim parent = TryCast(owner, DevComponents.DotNetBar.ButtonItem)
        Dim view = TryCast(GetType(DevComponents.DotNetBar.BaseItem).GetField("View", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(item), Control)
        If parent IsNot Nothing AndAlso (view Is Nothing OrElse Not OnUi(window, Function() view.Visible)) Then
            PressShown(window, parent)
        End If
        PressOnceShown(item)
    End Sub

    ''' <summary>Presses the item once it is shown and enabled (its tab or menu opens a while after the press before), within a minute.</summary>
    Private Sub PressOnceShown(item As DevComponents.DotNetBar.BaseItem)
        Dim stopAt = DateTime.Now.AddMinutes(1)
        Do
            Try
                If Not item.Enabled AndAlso DateTime.Now < stopAt Then Throw New InvalidOperationException($"'{item.Name}' is disabled")
                UserInput.Press(item)
                Return
            Catch ex As InvalidOperationException When DateTime.Now < stopAt AndAlso Not ex.Message.StartsWith("xdotool")
                Threading.Thread.Sleep(200)
            End Try
        Loop
    End Sub

    ''' <summary>Clicks the sub item (by its text) of the menu button of that name, whose menu is opened first.</summary>
    Public Sub PressSubItem(explorer As Form, name As String, text As String)
        Dim button = CType(Member(explorer, name), DevComponents.DotNetBar.ButtonItem)
        PressOnceShown(button)
        PressOnceShown(OnUi(explorer, Function() button.SubItems.Cast(Of DevComponents.DotNetBar.BaseItem)().First(Function(i) i.Text = text)))
    End Sub

    ''' <summary>
    ''' The object form (a DocumentBaseHost) that the job opened modally, once shown, and its inner
    ''' control.
    ''' </summary>
    Public Function WaitForObjectForm(ByRef host As Form) As Control
        host = ExplorerTry.WaitForForm("DocumentBaseHost")
        Dim shown = host
        Threading.Thread.Sleep(1000)
        Return OnUi(host, Function() CType(Member(shown, "InnerControl"), Control))
    End Function

    ''' <summary>Clicks the button of control (its only one, or the one with text).</summary>
    Public Sub ClickChildButton(control As Control, Optional text As String = Nothing)
        UserInput.Press(OnUi(control, Function() control.Controls.OfType(Of Button)().First(Function(b) text Is Nothing OrElse b.Text = text)))
        Threading.Thread.Sleep(1500)
    End Sub

    ''' <summary>Types text into the named field of the form's inner control.</summary>
    Public Sub TypeIntoField(field As Control, name As String, text As String)
        UserInput.TypeInto(CType(Member(field, name), Control), text)
    End Sub

    ''' <summary>The error the form's error provider shows at its named field.</summary>
    Public Function FieldError(field As Control, name As String) As String
        Return OnUi(field, Function() CType(Member(field, "DocumentBaseErrorProvider"), ErrorProvider).GetError(CType(Member(field, name), Control)))
    End Function

    ''' <summary>
    ''' Chooses the entry of the drop-down list whose text starts with text: the list clicked, Down (or Up)
    ''' from the chosen entry to it, Return. (Mono's open list goes by each key's letter alone, so a typed
    ''' word ends on the entry of its last letter.)
    ''' </summary>
    Public Sub ChooseInList(box As ComboBox, text As String)
        Dim steps = OnUi(box, Function() Enumerable.Range(0, box.Items.Count).First(Function(i) box.GetItemText(box.Items(i)).StartsWith(text)) - box.SelectedIndex)
        UserInput.Press(box)
        If steps <> 0 Then UserInput.Keys(Enumerable.Repeat(If(steps > 0, "Down", "Up"), Math.Abs(steps)).ToArray())
        UserInput.Keys("Return")
        Threading.Thread.Sleep(500)
    End Sub

    ''' <summary>Picks the node at the path in the node picker's tree (each level expanded with Right) and clicks OK.</summary>
    Public Sub PickNode(picker As Form, ParamArray path As String())
        Dim tree = CType(Member(picker, "TreeControl"), TreeView)
        Threading.Thread.Sleep(1000)
        Dim nodes = OnUi(picker, Function() tree.Nodes)
        For Each name In path
            Dim node = OnUi(picker, Function() nodes.Cast(Of TreeNode)().First(Function(n) n.Text = name))
            Dim where = OnUi(picker, Function()
                                         node.EnsureVisible()
                                         Return New Drawing.Point(node.Bounds.X + 10, node.Bounds.Y + node.Bounds.Height \ 2)
                                     End Function)
            UserInput.ClickAt(tree, where)
            If name <> path.Last() Then UserInput.Keys("Right")
            Threading.Thread.Sleep(1000)
            nodes = OnUi(picker, Function() node.Nodes)
        Next
        UserInput.Press(CType(Member(picker, "OKButton"), Button))
        Threading.Thread.Sleep(1500)
    End Sub

    ''' <summary>The main window's OU tree with the file under the finance department selected (clicked).</summary>
    Public Function SelectAnnualAccounts(explorer As Form) As DevComponents.AdvTree.AdvTree
        Dim tree = CType(Member(explorer, "OUTree"), DevComponents.AdvTree.AdvTree)
        Dim root = OnUi(explorer, Function() tree.Nodes(0))
        OpenChild(OpenChild(root, "Finance"), "2026-0002 Annual accounts")
        ' The explorer's list shows the file's documents.
        Dim grid = Member(explorer, "OUTreeExplorer")
        DocumentJobsTry.WaitUntil(Function() OnUi(explorer, Function() CInt(grid.RowsCount) > 0), 60)
        Return tree
    End Function

    ''' <summary>The explorer grid's row of the document of that id.</summary>
    Public Function DocumentRow(explorer As Form, id As Integer) As Integer
        Dim grid = Member(explorer, "OUTreeExplorer")
        Return OnUi(explorer, Function() Enumerable.Range(0, CInt(grid.RowsCount)).First(Function(i) CInt(grid.GetOuItemByRowIndex(i).Id) = id))
    End Function

    ''' <summary>The document Balance sheet clicked in the explorer grid of its file.</summary>
    Public Sub SelectBalanceSheet(explorer As Form)
        SelectAnnualAccounts(explorer)
        ClickRow(CType(Member(Member(explorer, "OUTreeExplorer"), "OUTreeExplorerDataGridView"), DataGridView), DocumentRow(explorer, 1002))
    End Sub

    ''' <summary>
    ''' Gives the document Balance sheet of the data (its record shipped) content for its active version.
    ''' </summary>
    Public Sub AddBalanceSheetContent(data As String, content As Byte(), ParamArray more As XElement())
        Dim document = XDocument.Load(data)
        Dim records = document.Root.Element("records")
        records.Add(New XElement("DocumentContent", New XAttribute("path", "balance-sheet.xlsx"), New XAttribute("extension", "xlsx"), New XAttribute("content", Convert.ToBase64String(content))), more)
        records.Elements("DocumentVersion").Single(Function(v) v.Attribute("id").Value = "5003").SetAttributeValue("contentPath", "balance-sheet.xlsx")
        document.Save(data)
    End Sub

    ''' <summary>
    ''' Starts the signing service's stand-in (stubs/SigningApi) on a free port and makes the
    ''' installation's account there (url and apiKey); the process.
    ''' </summary>
    Public Function StartSigningService(ByRef signingUrl As String, ByRef apiKey As Guid) As Process
        Dim signingPort = ServerStandIn.FreePort()
        signingUrl = $"http://127.0.0.1:{signingPort}/"
        Dim signing As New Process With {.StartInfo = New ProcessStartInfo("mono", $"""{Path.Combine(ServerStandIn.Folder, "..", "SigningApi", "bin", "Debug", "SigningApi.exe")}"" {signingPort} gartania access-key") With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}}
        signing.Start()
        apiKey = Guid.NewGuid()
        For attempt = 1 To 50
            Try
                SigningServer.Account.CreateAccount(signingUrl, "gartania", "access-key", apiKey, "42", "Example Ltd")
                Exit For
            Catch ex As Exception When attempt < 50
                Threading.Thread.Sleep(200)
            End Try
        Next
        Return signing
    End Function

    ''' <summary>
    ''' The settings that lead 044 to the signing service (url, account 42, apiKey) in the data: the service of the test's own port.
    ''' The Balance sheet's draft 1.1 is published as 1.0 (a draft is not sent for signing).
    ''' </summary>
    Public Sub PointAtSigningService(data As String, signingUrl As String, apiKey As Guid)
        Dim document = XDocument.Load(data)
        For Each pair In {({"607", signingUrl}), ({"2718", "42"}), ({"2719", apiKey.ToString()})}
            document.Root.Element("settings").Elements("Value").Single(Function(v) v.Attribute("setting").Value = pair(0)).SetAttributeValue("value", pair(1))
        Next
        For Each version In document.Root.Descendants().Where(Function(e) CStr(e.Attribute("minorVersion")) = "1" AndAlso (CStr(e.Attribute("id")) = "1002" OrElse CStr(e.Attribute("id")) = "5003"))
            version.SetAttributeValue("minorVersion", "0")
        Next
        document.Save(data)
    End Sub

    ''' <summary>The data's file site (Annual reports) publishes into folder, a folder of the test's own.</summary>
    Public Sub PointSiteAt(data As String, folder As String)
        Dim document = XDocument.Load(data)
        document.Root.Element("records").Elements("ExternalPublishSite").Single().SetAttributeValue("targetSiteUrl", folder)
        document.Save(data)
    End Sub


    ''' <summary>
    ''' A web-service provider signed in as account (in one session) against the stand-in on port, or
    ''' (port 0) in the client's process against the client's server.
    ''' </summary>
    Public Function SignIn(port As Integer, account As String, password As String) As Providers.WebService.Provider
        Dim url = "http://127.0.0.1:" & port
        If port > 0 Then Global.GartaNia.ApplicationContext.CreateWebServerApplicationContext(url, url)
        Dim oneSession = Session.WebServiceSession.Create()
        Dim user = Users.User.LoadByPassword(Providers.WebService.Provider.Create(oneSession), account, password, "")
        Return Providers.WebService.Provider.Create(oneSession, user, account, password)
    End Function
End Module

''' <summary>
''' Tasks: on the Tasks tab demo adds a task of the type Review (the add-task menu) to the document Balance
''' sheet picked in the node picker, first without a subject (the form's own message), then assigned to
''' second; the tab lists it; demo opens it from the list (a double-click) and completes it.
''' </summary>
Public Module TasksTry
    Public Sub Run(explorer As Form)
        PressItem(explorer, "TaskButtonItem")
        ' A task list selected in the tab's tree offers the add-task menu.
        Dim taskTree = CType(Member(explorer, "TaskListTree"), DevComponents.AdvTree.AdvTree)
        Dim folders = ExpandNode(OnUi(explorer, Function() taskTree.Nodes(0)))
        Console.WriteLine("task folders: " & String.Join(", ", folders.Select(Function(n) OnUi(explorer, Function() n.Text & " " & CType(n.Tag, Nodes.NodeBase).NodeType.ToString()))))
        ClickNode(folders.First(Function(n) OnUi(explorer, Function() CType(n.Tag, Nodes.NodeBase).NodeType = Global.GartaNia.Fundamentals.Enums.NodeType.TaskList)))
        PressSubItem(explorer, "TaskAddGeneralButtonItem", "Review")
        PickNode(ExplorerTry.WaitForForm("NodeSelectForm"), "Example Ltd", "Finance", "2026-0002 Annual accounts", "Balance sheet")
        Dim host As Form = Nothing
        Dim field = WaitForObjectForm(host)
        ClickChildButton(field)
        Console.WriteLine("without a subject: " & FieldError(field, "_SubjectBox"))
        TypeIntoField(field, "_SubjectBox", "Check the figures")
        TypeIntoField(field, "_TextBox", "Compare with the audit")
        ChooseInList(CType(Member(field, "_AssignedToBox"), ComboBox), "Second")
        ClickChildButton(field)
        Threading.Thread.Sleep(2000)

        ' The Tasks tab lists demo's tasks; a double-click opens one, and demo completes it.
        PressItem(explorer, "TaskButtonItem")
        Dim folder = Member(Member(explorer, "NotificationExplorer"), "NotificationFolderExplorer")
        Dim tasks = OnUi(explorer, Function() CType(Member(folder, "Items"), IEnumerable).Cast(Of Notification.TaskNotification)().ToList())
        Console.WriteLine("tasks of demo: " & String.Join(", ", tasks.Select(Function(t) $"{t.Subject} ({t.ReferenceTitle}, assigned to {t.AssignedToId})")))
        Dim grid = CType(Member(folder, "MainGrid"), DataGridView)
        Console.WriteLine("subject cell: " & OnUi(grid, Function() CStr(grid.Rows(0).Cells("Subject").FormattedValue)))
        ClickRow(grid, 0, twice:=True)
        field = WaitForObjectForm(host)
        Dim shown = field
        ' The description as seen: the box's text where nothing covers its first line.
        Dim description = CType(Member(field, "_TextBox"), Control)
        Console.WriteLine("opened again: " & OnUi(field, Function() CType(Member(shown, "_SubjectBox"), Control).Text & " / " &
            If(shown.GetChildAtPoint(New Drawing.Point(description.Left + 5, description.Top + 5)) Is description, description.Text, "(covered)")))
        ChooseInList(CType(Member(field, "_StatusBox"), ComboBox), Notification.Notification.StatusType.Completed.ToString())
        ClickChildButton(field)
        Threading.Thread.Sleep(2000)
    End Sub
End Module

''' <summary>
''' Alerts: demo sets an alert on the document Balance sheet, second adds a task to it; demo's bell lists
''' the new alert in its pop-up.
''' </summary>
Public Module AlertsTry
    Public Sub Run(explorer As Form)
        ' demo sets an alert on the document Balance sheet; second adds a task to it.
        Dim provider = Global.GartaNia.Client.Common.MyApplication.Provider
        Dim alertOnDocument = Subscription.Subscription.Create(provider, 1002, Global.GartaNia.Fundamentals.Enums.TableId.Document)
        alertOnDocument.DocumentManagement = True
        alertOnDocument.Save()
        ' The client lends demo's credentials to every call of its process; second's lends its own meanwhile.
        Dim second = SignIn(0, "second", "second")
        Dim lent = Global.GartaNia.Fundamentals.Model.Provider.SharedOnlineProvider
        Global.GartaNia.Fundamentals.Model.Provider.SharedOnlineProvider = second
        Try
            Dim task = CType(Notification.Notification.Create(second, Notification.Notification.NotificationType.TaskNotification), Notification.TaskNotification)
            task.Subject = "Sign the balance sheet"
            task.ReferenceTableId = Global.GartaNia.Fundamentals.Enums.TableId.Document
            task.ReferenceId = 1002
            task.Save()
            Console.WriteLine("new alerts of second: " & Alert.Alert.GetNewAlertsCount(second))
        Finally
            Global.GartaNia.Fundamentals.Model.Provider.SharedOnlineProvider = lent
        End Try

        ' The bell's pop-up lists the new alerts.
        PressItem(explorer, "AlertNotificationsButtonItem")
        Console.WriteLine("new alerts: " & OnUi(explorer, Function() ExplorerTry.Texts(CType(Member(explorer, "AlertNotificationContainer"), Control))))
        Console.WriteLine("active alerts: " & Alert.Alert.LoadActive(provider, False, False).Count)
    End Sub
End Module

''' <summary>
''' Agenda: demo makes a committee at the agenda's top, a meeting of the committee Board of directors
''' (whose member demo is; first without a date: the form's own message), and an agenda item of that
''' meeting with the document Balance sheet attached.
''' </summary>
Public Module AgendaTry
    Public Sub Run(explorer As Form)
        PressItem(explorer, "AgendaButtonItem")
        Dim tree = CType(Member(explorer, "AgendaTree"), DevComponents.AdvTree.AdvTree)
        Dim root = OnUi(explorer, Function() tree.Nodes(0))
        ClickNode(root)
        Dim host As Form = Nothing
        PressItem(explorer, "AgendaCommitteeAddGartaNiaRibbonButton")
        Dim field = WaitForObjectForm(host)
        TypeIntoField(field, "_NameBox", "Finance committee")
        ClickChildButton(field)
        Dim board = OpenChild(root, "Board of directors")
        Console.WriteLine("committees: " & AgendaMoreTry.NodeNames(explorer, root))

        ' A new meeting of the committee, made with a meeting of it selected.
        OpenChild(board, "Spring meeting")
        PressItem(explorer, "AgendaMeetingCreateButtonItem")
        field = WaitForObjectForm(host)
        TypeIntoField(field, "_TitleBox", "Board meeting")
        ClickChildButton(field)
        Console.WriteLine("meeting without a date: " & FieldError(field, "_StartPicker"))
        ' The date picker's check box (its left end) gives the meeting a date.
        Dim picker = CType(Member(field, "_StartPicker"), Control)
        UserInput.ClickAt(picker, New Drawing.Point(8, OnUi(host, Function() picker.Height \ 2)))
        ClickChildButton(field)
        Threading.Thread.Sleep(2000)
        Console.WriteLine("tree after saving: " & AgendaMoreTry.NodeNames(explorer, board))

        ' The committee's meetings shown anew (its Refresh button), the new one selected.
        ClickNode(board)
        PressItem(explorer, "AgendaFunctionsRefreshButtonItem")
        Dim meeting = OpenChild(board, "Board meeting")
        Dim agendaExplorer = Member(explorer, "AgendaExplorer")
        Console.WriteLine("meetings of Board of directors: " & AgendaMoreTry.NodeNames(explorer, board))
        PressItem(explorer, "AgendaItemCreateButtonItem")
        field = WaitForObjectForm(host)
        TypeIntoField(field, "_TitleBox", "Approval of the accounts")
        ' Attach: the document is chosen in the tree of the picker.
        UserInput.Press(CType(Member(field, "_AttachButton"), Button))
        PickNode(ExplorerTry.WaitForForm("NodeSelectForm"), "Example Ltd", "Finance", "2026-0002 Annual accounts", "Balance sheet")
        ' The chosen document is listed in the item's window, where the user clicks it.
        Dim attachments = CType(Member(field, "_AttachmentsList"), ListBox)
        UserInput.ClickAt(attachments, New Drawing.Point(10, OnUi(field, Function() attachments.ItemHeight \ 2)))
        Console.WriteLine("listed in the item's window: " & OnUi(field, Function() attachments.Text))
        ClickChildButton(field, Global.GartaNia.Client.Label.GetLabel("@General_Save"))
        Threading.Thread.Sleep(2000)
        Dim items = Member(agendaExplorer, "AgendaItemsExplorer")
        Console.WriteLine("items of Board meeting: " & OnUi(explorer, Function() String.Join(", ", Enumerable.Range(0, CInt(items.RowsCount)).Select(Function(i) CStr(items.GetOuItemByRowIndex(i).ItemName)))))
        Dim provider = Global.GartaNia.Client.Common.MyApplication.Provider
        Dim itemNode = Nodes.NodeBase.LoadTreeLevel(provider, meeting.Tag.Id, Global.GartaNia.Fundamentals.Enums.NodeType.AgendaMeeting, Global.GartaNia.Fundamentals.Enums.NodeType.Unknown, Global.GartaNia.Fundamentals.Enums.TreeType.AgendaTree, showDocuments:=True).Single()
        Dim attached = Agenda.AgendaAttachment.LoadByAgendaItemId(provider, CType(itemNode, Nodes.Document).AgendaItemId)
        Console.WriteLine("attached to " & itemNode.Name & ": " & String.Join(", ", attached.Select(Function(a) $"{a.DocumentTitle} ({a.Extension})")))
    End Sub
End Module

''' <summary>
''' Mail list: on the mail list tab demo imports a file into the mail list type Incoming mail (the
''' documents go into the file Annual accounts); the tab's search then lists it.
''' </summary>
Public Module MailListTry
    Public Sub Run(explorer As Form)
        PressItem(explorer, "MailListButtonItem")
        PressItem(explorer, "MailListImportToMailListButtonItem")
        Dim wizard = DocumentJobsTry.WaitFor("MailImportWizard")
        UserInput.Press(CType(Member(wizard, "_LocationButton"), Button))
        PickNode(ExplorerTry.WaitForForm("NodeSelectForm"), "Example Ltd", "Finance", "2026-0002 Annual accounts")
        Dim letter = IO.Path.Combine(IO.Path.GetTempPath(), "Letter of complaint.txt")
        IO.File.WriteAllText(letter, "The delivery came two weeks late.")
        UserInput.Press(CType(Member(wizard, "_AddButton"), Button))
        DocumentJobsTry.PickFile(letter)
        Dim import = CType(Member(wizard, "_ImportButton"), Button)
        ' Import is enabled once the type, the location and a file are set.
        DocumentJobsTry.WaitForText(Function() OnUi(wizard, Function() import.Enabled.ToString()), "True", 20)
        UserInput.Press(import)
        DocumentJobsTry.WaitClosed(wizard)
        UserInput.Press(CType(Member(Member(explorer, "DocumentMailListSearchFilter1"), "_SearchButton"), Button))
        Threading.Thread.Sleep(2000)
        Dim grid = Member(explorer, "MailListDocumentExplorer")
        Console.WriteLine("mail list Incoming mail: " & OnUi(explorer, Function() String.Join(", ", Enumerable.Range(0, CInt(grid.RowsCount)).Select(Function(i) CStr(grid.GetOuItemByRowIndex(i).ItemName)))))
    End Sub
End Module

''' <summary>
''' The journal, external publishing, signing and digital post tabs: each navigation
''' button opens its ribbon tab (the tab then checked is printed); the digital post tab lists demo's
''' shipments.
''' </summary>
Public Module OtherTabsTry
    Public Sub Run(explorer As Form)
        For Each button In {"JournalButtonItem", "EPButtonItem", "SigningButtonItem", "DigitalPostButtonItem"}
            PressItem(explorer, button)
            ' Its tab, once the press is handled (on a busy machine a while after the click).
            Console.WriteLine(button & ": " & DocumentJobsTry.WaitForText(Function() OnUi(explorer, Function() If(CType(CallMember(explorer, "GetCheckedTab"), DevComponents.DotNetBar.BaseItem)?.Name, "")), button.Replace("ButtonItem", "RibbonTabItem")))
        Next
        Dim post = Member(explorer, "DigitalPostExplorer")
        Console.WriteLine("shipments: " & OnUi(explorer, Function() String.Join(", ", CType(Member(Member(post, "_Shipments"), "Items"), IEnumerable).Cast(Of DigitalPost.Shipment)().Select(Function(s) $"{s.MessageTitle} ({s.DocumentTitle})"))))
    End Sub
End Module

''' <summary>
''' Digital post: on the digital post tab demo sends the failed messages of the shipment again (the
''' post service delivers to a company, a person without a CPR number is not subscribed), then the
''' message selected in the explorer, and shows the receipt of a delivered message.
''' </summary>
Public Module DigitalPostTry
    Public Sub Run(explorer As Form)
        PressItem(explorer, "DigitalPostButtonItem")
        Dim post = Member(explorer, "DigitalPostExplorer")
        Dim shipments = CType(Member(post, "_Shipments"), Control)
        Dim messages = CType(Member(post, "_Messages"), Global.GartaNia.Client.UserInterface.BaseClasses.ItemGridExplorer(Of DigitalPost.Message))
        ClickRow(CType(Member(shipments, "MainGrid"), DataGridView), 0)
        PrintMessages(explorer, "messages")
        ChooseFromRowMenu(CType(Member(shipments, "MainGrid"), DataGridView), 0, Global.GartaNia.Client.Label.GetLabel("@DigitalPost_RetryFailed"))
        PrintMessages(explorer, "failed sent again")
        ClickRow(messages.MainGrid, OnUi(explorer, Function() messages.Items.ToList().FindIndex(Function(m) m.Id = 3)))
        ChooseFromRowMenu(messages.MainGrid, OnUi(explorer, Function() messages.Items.ToList().FindIndex(Function(m) m.Id = 3)), Global.GartaNia.Client.Label.GetLabel("@DigitalPost_RetrySelected"))
        PrintMessages(explorer, "selected sent")
        ClickRow(messages.MainGrid, OnUi(explorer, Function() messages.Items.ToList().FindIndex(Function(m) m.Id = 1)))
        ChooseFromRowMenu(messages.MainGrid, OnUi(explorer, Function() messages.Items.ToList().FindIndex(Function(m) m.Id = 1)), Global.GartaNia.Client.Label.GetLabel("@DigitalPost_ReceiptData"))
        AdministrationTry.PrintMessage()
    End Sub

    ''' <summary>Prints the messages of the selected shipment (id, recipient, status) and the shipment's status.</summary>
    Private Sub PrintMessages(explorer As Form, title As String)
        Dim post = Member(explorer, "DigitalPostExplorer")
        Console.WriteLine(title & ": " & OnUi(explorer, Function() String.Join("; ", CType(Member(Member(post, "_Messages"), "Items"), IEnumerable).Cast(Of DigitalPost.Message)().
            Select(Function(m) String.Join(" ", {m.Id.ToString(), m.ContactDisplayName, m.Status.ToString()}.Where(Function(t) t <> "")))) &
            $" (shipment {CInt(CType(post.SelectedShipment, DigitalPost.Shipment).Status)})"))
    End Sub
End Module

''' <summary>
''' Journal: demo makes the journal items Contracts and (first under Contracts' name: the form's own
''' message) Leases at the top, Rental and Lease terms under Contracts, and deletes Lease terms with
''' the Delete button (the item selected in the tree).
''' </summary>
Public Module JournalTry
    Public Sub Run(explorer As Form)
        PressItem(explorer, "JournalButtonItem")
        Dim tree = CType(Member(explorer, "JournalTree"), DevComponents.AdvTree.AdvTree)
        Dim host As Form = Nothing
        Dim field = NewItem(explorer, host, "K01", "Contracts")
        field = NewItem(explorer, host, "K02", "contracts")
        Console.WriteLine("name of another item: " & FieldError(field, "_NameBox"))
        TypeIntoField(field, "_NameBox", "Leases")
        ClickChildButton(field)
        Console.WriteLine("journal: " & TopLevel(explorer, tree))
        Dim contracts = OnUi(explorer, Function() tree.Nodes.Cast(Of DevComponents.AdvTree.Node)().First(Function(n) n.Text = "Contracts"))
        ClickNode(contracts)
        NewItem(explorer, host, "K01.1", "Rental")
        ClickNode(contracts)
        NewItem(explorer, host, "K01.2", "Lease terms")
        OpenChild(contracts, "Lease terms")
        Console.WriteLine("delete enabled: " & OnUi(explorer, Function() CType(Member(explorer, "JournalDeleteButtonItem"), DevComponents.DotNetBar.BaseItem).Enabled))
        PressItem(explorer, "JournalDeleteButtonItem")
        If OnUi(explorer, Function() Application.OpenForms.Cast(Of Form)().Any(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible)) Then AnswerMessage("Yes")
        Console.WriteLine("children of Contracts after the delete: " & AgendaMoreTry.NodeNames(explorer, contracts))
    End Sub

    ''' <summary>Clicks the journal's new-item button, fills the form and saves it; the form's inner control.</summary>
    Private Function NewItem(explorer As Form, ByRef host As Form, [alias] As String, name As String) As Control
        PressItem(explorer, "JournalCreateButtonItem")
        Dim field = WaitForObjectForm(host)
        TypeIntoField(field, "_AliasBox", [alias])
        TypeIntoField(field, "_NameBox", name)
        ClickChildButton(field)
        Return field
    End Function

    Private Function TopLevel(explorer As Form, tree As DevComponents.AdvTree.AdvTree) As String
        Return OnUi(explorer, Function() String.Join(", ", tree.Nodes.Cast(Of DevComponents.AdvTree.Node)().Select(Function(n) n.Text)))
    End Function
End Module

''' <summary>
''' Signing: demo selects the document Balance sheet and asks for its electronic signing with the
''' ribbon's button; first without the signer's e-mail address (the form's own message), then to Anne
''' Berg (DocumentSigning: through 044 to the signing service).
''' </summary>
Public Module SigningTry
    Public Sub Run(explorer As Form)
        SelectBalanceSheet(explorer)
        PressItem(explorer, "RequestSigningButtonItem")
        Dim host As Form = Nothing
        Dim field = WaitForObjectForm(host)
        TypeIntoField(field, "_NameBox", "Anne Berg")
        ClickChildButton(field)
        Console.WriteLine("without an e-mail address: " & FieldError(field, "_EmailBox"))
        TypeIntoField(field, "_EmailBox", "anne@havn.example")
        ClickChildButton(field)
        Threading.Thread.Sleep(3000)
    End Sub
End Module

''' <summary>
''' External publishing: demo publishes the document Balance sheet on the file site Annual reports
''' (the share menu's publish entry of the site), the external publishing tab lists it (its Search button), and demo
''' unpublishes it marked.
''' </summary>
Public Module ExternalPublishTry
    Public Sub Run(explorer As Form)
        SelectBalanceSheet(explorer)
        Publish(explorer, "Annual reports")
        Dim list = OpenList(explorer)
        Dim rows = OnUi(explorer, Function() list.Items.ToList())
        Dim published = rows.Single().Element
        Dim file = published.Location.Replace("\"c, "/"c)
        Console.WriteLine("published: {0} as {1} on {2}, on the site: {3}", published.Title, published.PublishName, published.ExternalPublishSiteName, IO.File.ReadAllText(file))
        ClickRow(list.MainGrid, 0)
        PressItem(explorer, "EPUnpublishMarkedButtonItem")
        Console.WriteLine("after unpublishing: {0}, on the site: {1}", OnUi(explorer, Function() list.Items.Count), IO.File.Exists(file))
    End Sub

    ''' <summary>The external publishing tab, its list shown with the filter's Search button.</summary>
    Public Function OpenList(explorer As Form) As Global.GartaNia.Client.UserInterface.Forms.ExternalPublish.ExternalPublishedElementsExplorer
        PressItem(explorer, "EPButtonItem")
        UserInput.Press(CType(Member(Member(explorer, "ExternalPublishFilter"), "SearchButton"), Control))
        Threading.Thread.Sleep(1500)
        Return CType(Member(explorer, "EPElementsExplorer"), Global.GartaNia.Client.UserInterface.Forms.ExternalPublish.ExternalPublishedElementsExplorer)
    End Function

    ''' <summary>The share menu's publish entry of the site, for the selected document.</summary>
    Public Sub Publish(explorer As Form, site As String)
        PressItem(explorer, "ExternalPublishButtonItem")
        PressSubItem(explorer, "ExternalPublishDocumentButtonItem", site)
    End Sub
End Module
