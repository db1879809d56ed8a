Imports System.IO
Imports System.Windows.Forms
Imports GartaNia.Fundamentals.Model

' More jobs of the client's other ribbon tabs, as TabsTests runs them: the agenda's
' meeting stages, its folders and the properties and delete jobs of its committees and meetings, republishing a
' document on an external site, and sending several documents for signing in one envelope.
Public Class TabsMoreTests

    <Fact>
    Public Sub AgendaStages_TheLockUnlockStartAndEndButtonsMoveTheMeetingOnAsItsStatusLetsThem()
        Dim port = ServerStandIn.FreePort()
        Dim data = ServerStandIn.CopyData()
        Dim server = ServerStandIn.Start(port, data, ServerStandIn.LogTo("TabsMoreTests.server.log"))
        Try
            Dim output = ExplorerTry.RunInOwnProcess(port, "AgendaStages")
            Assert.Contains("stages: AgendaLockAgendaButtonItem 1, AgendaUnlockAgendaGartaNiaRibbonButton 0, AgendaLockAgendaButtonItem 1, AgendaStartMeetingButtonItem 3, AgendaStartMeetingButtonItem 4", output)
            Assert.DoesNotContain("failed", output)
            Assert.Equal("4", XDocument.Load(data).Root.Element("records").Elements("AgendaMeeting").Single(Function(m) m.Attribute("title").Value = "Board meeting").Attribute("status").Value)
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub AgendaMeetings_AMeetingIsOpenedAndRetitledAndDeleted()
        Dim port = ServerStandIn.FreePort()
        Dim data = ServerStandIn.CopyData()
        Dim server = ServerStandIn.Start(port, data, ServerStandIn.LogTo("TabsMoreTests.server.log"))
        Try
            Dim output = ExplorerTry.RunInOwnProcess(port, "AgendaObjects")
            Assert.Contains("meetings after the details: Annual board meeting, Spring meeting", output)
            Assert.Contains("meetings after the delete: Spring meeting" & vbLf, output)
            Assert.DoesNotContain("failed", output)
            Assert.Equal({"Spring meeting"}, XDocument.Load(data).Root.Element("records").Elements("AgendaMeeting").Select(Function(m) m.Attribute("title").Value))
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub AgendaFolders_AFolderIsMadeWithItsButtonRenamedInItsPropertiesAndDeleted()
        Dim port = ServerStandIn.FreePort()
        Dim data = ServerStandIn.CopyData()
        Dim server = ServerStandIn.Start(port, data, ServerStandIn.LogTo("TabsMoreTests.server.log"))
        Try
            Dim output = ExplorerTry.RunInOwnProcess(port, "AgendaFolders")
            Assert.Contains("folders after the new folder: Board of directors, Minutes", output)
            Assert.Contains("properties enabled: True", output)
            Assert.Contains("folders after the properties: Board of directors, Board minutes, saved: Board minutes", output)
            Assert.Contains("folders after the delete: Board of directors" & vbLf, output)
            Assert.DoesNotContain("failed", output)
            Assert.Empty(XDocument.Load(data).Root.Element("records").Elements("AgendaFolder"))
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub Republish_ADocumentPublishedOnAFileSiteIsWrittenThereAgain()
        Dim port = ServerStandIn.FreePort()
        Dim data = ServerStandIn.CopyData()
        Dim site = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        AddBalanceSheetContent(data, Text.Encoding.UTF8.GetBytes("Balance sheet 2025"))
        PointSiteAt(data, site)
        Dim server = ServerStandIn.Start(port, data, ServerStandIn.LogTo("TabsMoreTests.server.log"), ioMap:=True)
        Try
            Dim output = ExplorerTry.RunInOwnProcess(port, "Republish")
            Assert.Contains("removed from the site: True", output)
            Assert.Contains("republished: Balance sheet.xlsx on Annual reports, on the site: Balance sheet 2025", output)
            Assert.DoesNotContain("failed:", output)
            Assert.Single(XDocument.Load(data).Root.Element("records").Elements("ExternalPublishedElement"))
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub MultiSigning_TheDocumentsSelectedTogetherAreSentForSigningInOneEnvelope()
        Dim signingUrl As String = Nothing
        Dim apiKey As Guid
        Dim signing = StartSigningService(signingUrl, apiKey)
        Dim port = ServerStandIn.FreePort()
        Dim data = ServerStandIn.CopyData()
        Dim server As Process = Nothing
        Try
            AddBalanceSheetContent(data, Text.Encoding.UTF8.GetBytes("Balance sheet 2025"))
            PointAtSigningService(data, signingUrl, apiKey)
            ' A second document of the file: Notes, a PDF, with its record, active version and content.
            Dim document = XDocument.Load(data)
            Dim balanceSheet = document.Root.Element("nodes").Elements("Document").Single(Function(d) d.Attribute("id").Value = "1002")
            Dim notes = New XElement(balanceSheet)
            notes.SetAttributeValue("id", "1090")
            notes.SetAttributeValue("name", "Notes")
            notes.SetAttributeValue("extension", "pdf")
            balanceSheet.AddAfterSelf(notes)
            Dim records = document.Root.Element("records")
            Dim record = New XElement(records.Elements("Document").Single(Function(d) d.Attribute("id").Value = "1002"))
            record.SetAttributeValue("id", "1090")
            record.SetAttributeValue("title", "Notes")
            record.SetAttributeValue("extension", "pdf")
            Dim version = New XElement(records.Elements("DocumentVersion").Single(Function(v) v.Attribute("id").Value = "5003"))
            version.SetAttributeValue("id", "5090")
            version.SetAttributeValue("documentId", "1090")
            version.SetAttributeValue("contentPath", "notes.pdf")
            records.Add(record, version, New XElement("DocumentContent", New XAttribute("path", "notes.pdf"), New XAttribute("extension", "pdf"),
                                                       New XAttribute("content", Convert.ToBase64String(Text.Encoding.UTF8.GetBytes("Notes to the accounts")))))
            document.Save(data)
            server = ServerStandIn.Start(port, data, ServerStandIn.LogTo("TabsMoreTests.server.log"))

            Dim output = ExplorerTry.RunInOwnProcess(port, "MultiSigning")
            Assert.Contains("selected: 2", output)
            Assert.DoesNotContain("failed:", output)
            Using web As New Net.WebClient()
                web.Headers("apikey") = apiKey.ToString()
                Dim sent = Assert.Single(Newtonsoft.Json.Linq.JArray.Parse(web.DownloadString(signingUrl & "42/envelopes")))
                web.Headers("apikey") = apiKey.ToString()
                Dim documents = Newtonsoft.Json.Linq.JArray.Parse(web.DownloadString(signingUrl & "42/envelopedocuments"))
                Assert.Equal({"Balance sheet", "Notes"}, documents.Where(Function(d) d("EnvelopeId").ToString() = sent("EnvelopeId").ToString()).Select(Function(d) d("Name").ToString()).OrderBy(Function(t) t))
            End Using
        Finally
            If server IsNot Nothing AndAlso Not server.HasExited Then server.Kill()
            If Not signing.HasExited Then signing.Kill()
        End Try
    End Sub
End Class

''' <summary>
''' Signing of several documents: demo selects both documents of the file (Ctrl+A in the explorer's list)
''' and asks for their electronic signing with the ribbon's button, to Anne Berg.
''' </summary>
Public Module MultiSigningTry
    Public Sub Run(explorer As Form)
        SelectBalanceSheet(explorer)
        UserInput.Keys("ctrl+a")
        Dim grid = Member(explorer, "OUTreeExplorer")
        ' Read once every row of the list is selected (or after a minute, as it is then).
        DocumentJobsTry.WaitUntil(Function() OnUi(explorer, Function() CInt(grid.SelectedItems.Count) = CInt(grid.RowsCount)), 60)
        Console.WriteLine("selected: " & OnUi(explorer, Function() CInt(grid.SelectedItems.Count)))
        PressItem(explorer, "RequestSigningButtonItem")
        Dim host As Form = Nothing
        Dim field = WaitForObjectForm(host)
        TypeIntoField(field, "_NameBox", "Anne Berg")
        TypeIntoField(field, "_EmailBox", "anne@havn.example")
        ClickChildButton(field)
        Threading.Thread.Sleep(3000)
    End Sub
End Module

''' <summary>What the agenda tries share: the tab opened with a meeting of the committee Board of directors.</summary>
Public Module AgendaMoreTry
    ''' <summary>
    ''' Opens the Agenda tab; a meeting (title) of the data's committee Board of directors, whose member
    ''' demo is, is made through 009's model, and the committee clicked in the tree. The tree and the
    ''' meeting's id.
    ''' </summary>
    Public Function OpenMeeting(explorer As Form, title As String, ByRef meetingId As Integer) As DevComponents.AdvTree.AdvTree
        Dim provider = Global.GartaNia.Client.Common.MyApplication.Provider
        Dim meeting = Agenda.AgendaMeeting.Create(provider)
        meeting.AgendaCommitteeId = 40
        meeting.Title = title
        meeting.StartLocalTime = New Date(2027, 1, 14, 10, 0, 0)
        meeting.EndLocalTime = meeting.StartLocalTime.AddHours(2)
        meeting.Status = Agenda.AgendaMeetingStatus.MeetingCreated
        meetingId = Agenda.AgendaMeeting.Save(provider, meeting)
        PressItem(explorer, "AgendaButtonItem")
        Dim tree = CType(Member(explorer, "AgendaTree"), DevComponents.AdvTree.AdvTree)
        OpenChild(OnUi(explorer, Function() tree.Nodes(0)), "Board of directors")
        Return tree
    End Function

    ''' <summary>Clicks the meeting's row in the agenda explorer's list.</summary>
    Public Sub SelectMeeting(explorer As Form, meetingId As Integer, Optional twice As Boolean = False)
        Dim meetings = Member(Member(explorer, "AgendaExplorer"), "_Meetings")
        Dim index = OnUi(explorer, Function() CType(Member(meetings, "Items"), IEnumerable).Cast(Of Agenda.AgendaMeeting)().ToList().FindIndex(Function(m) m.AgendaMeetingId = meetingId))
        ClickRow(CType(Member(meetings, "MainGrid"), DataGridView), index, twice)
    End Sub

    ''' <summary>The names of the tree node's children, "(none)" when it has none.</summary>
    Public Function NodeNames(explorer As Form, node As DevComponents.AdvTree.Node) As String
        Return OnUi(explorer, Function() If(node.Nodes.Count = 0, "(none)", String.Join(", ", node.Nodes.Cast(Of DevComponents.AdvTree.Node)().Select(Function(n) n.Text))))
    End Function

    ''' <summary>The titles of the meetings the agenda explorer lists, "(none)" when it lists none.</summary>
    Public Function Meetings(explorer As Form) As String
        Dim listed = OnUi(explorer, Function() CType(Member(Member(Member(explorer, "AgendaExplorer"), "_Meetings"), "Items"), IEnumerable).Cast(Of Agenda.AgendaMeeting)().Select(Function(m) m.Title).ToList())
        Return If(listed.Count = 0, "(none)", String.Join(", ", listed))
    End Function
End Module

''' <summary>
''' Agenda stages: with a new meeting selected in the tree (its agenda item clicked in the list) demo
''' locks its agenda, unlocks it, locks it again, starts the meeting and ends it, each with the button
''' the meeting's status gives that job.
''' </summary>
Public Module AgendaStagesTry
    Public Sub Run(explorer As Form)
        Dim meetingId As Integer
        Dim provider = Global.GartaNia.Client.Common.MyApplication.Provider
        Dim tree = OpenMeeting(explorer, "Board meeting", meetingId)
        ' The meeting's agenda item, made through 009's model.
        Dim item = Agenda.AgendaItem.Create(provider)
        item.MeetingId = meetingId
        item.CommitteeId = 40
        item.AgendaItemType = Global.GartaNia.Fundamentals.Enums.AgendaItemType.MainAgenda
        item.Title = "Approval of the accounts"
        Agenda.AgendaItem.Save(provider, item, False)
        OpenChild(OnUi(explorer, Function() tree.SelectedNode), "Board meeting")
        ClickRow(CType(Member(Member(Member(explorer, "AgendaExplorer"), "AgendaItemsExplorer"), "OUTreeExplorerDataGridView"), DataGridView), 0)
        Dim stages As New List(Of String)
        For Each button In {"AgendaLockAgendaButtonItem", "AgendaUnlockAgendaGartaNiaRibbonButton", "AgendaLockAgendaButtonItem", "AgendaStartMeetingButtonItem", "AgendaStartMeetingButtonItem"}
            PressItem(explorer, button)
            stages.Add(button & " " & CInt(Agenda.AgendaMeeting.LoadById(provider, meetingId, False).Status))
        Next
        Console.WriteLine("stages: " & String.Join(", ", stages))
    End Sub
End Module

''' <summary>
''' Agenda meetings: demo opens a meeting of the committee with a double-click in the list and
''' retitles it, then deletes it with the Delete button (the meeting selected in the list).
''' </summary>
Public Module AgendaObjectsTry
    Public Sub Run(explorer As Form)
        Dim meetingId As Integer
        OpenMeeting(explorer, "Board meeting", meetingId)
        SelectMeeting(explorer, meetingId, twice:=True)
        Dim host As Form = Nothing
        Dim field = WaitForObjectForm(host)
        TypeIntoField(field, "_TitleBox", "Annual board meeting")
        ClickChildButton(field)
        ' The list shown anew with the Refresh button.
        PressItem(explorer, "AgendaFunctionsRefreshButtonItem")
        Console.WriteLine("meetings after the details: " & Meetings(explorer))

        SelectMeeting(explorer, meetingId)
        PressItem(explorer, "AgendaFunctionsDeleteButtonItem")
        Console.WriteLine("meetings after the delete: " & Meetings(explorer))
    End Sub
End Module

''' <summary>
''' Agenda folders: demo makes a folder at the agenda's top with the new-folder button, renames it
''' with the Properties button and deletes it with the Delete button (the folder clicked in the tree).
''' </summary>
Public Module AgendaFoldersTry
    Public Sub Run(explorer As Form)
        PressItem(explorer, "AgendaButtonItem")
        Dim tree = CType(Member(explorer, "AgendaTree"), DevComponents.AdvTree.AdvTree)
        Dim root = OnUi(explorer, Function() tree.Nodes(0))
        ClickNode(root)
        Dim host As Form = Nothing
        PressItem(explorer, "AgendaFolderAddGartaNiaRibbonButton")
        Dim field = WaitForObjectForm(host)
        TypeIntoField(field, "_NameBox", "Minutes")
        ClickChildButton(field)
        Console.WriteLine("folders after the new folder: " & NodeNames(explorer, root))

        OpenChild(root, "Minutes")
        Console.WriteLine("properties enabled: " & OnUi(explorer, Function() CType(Member(explorer, "AgendaFunctionsPropertiesButtonItem"), DevComponents.DotNetBar.BaseItem).Enabled))
        PressItem(explorer, "AgendaFunctionsPropertiesButtonItem")
        field = WaitForObjectForm(host)
        TypeIntoField(field, "_NameBox", "Board minutes")
        ClickChildButton(field)
        Dim folderId = CType(OnUi(explorer, Function() root.Nodes.Cast(Of DevComponents.AdvTree.Node)().First(Function(n) n.Text = "Board minutes").Tag), Nodes.NodeBase).Id
        Console.WriteLine("folders after the properties: {0}, saved: {1}", NodeNames(explorer, root), Agenda.Folder.LoadById(Global.GartaNia.Client.Common.MyApplication.Provider, folderId).Name)

        OpenChild(root, "Board minutes")
        PressItem(explorer, "AgendaFunctionsDeleteButtonItem")
        Console.WriteLine("folders after the delete: " & NodeNames(explorer, root))
    End Sub
End Module

''' <summary>
''' Republishing: demo publishes the document Balance sheet on the file site Annual reports; the
''' file then leaves the site, and demo republishes the element marked on the external publishing
''' tab, which writes the document there again.
''' </summary>
Public Module RepublishTry
    Public Sub Run(explorer As Form)
        SelectBalanceSheet(explorer)
        ExternalPublishTry.Publish(explorer, "Annual reports")
        Dim list = ExternalPublishTry.OpenList(explorer)
        Dim rows = OnUi(explorer, Function() list.Items.ToList())
        Dim file = rows.Single().Element.Location.Replace("\"c, "/"c)
        IO.File.Delete(file)
        Console.WriteLine("removed from the site: " & Not IO.File.Exists(file))
        ClickRow(list.MainGrid, 0)
        PressItem(explorer, "EPRepublishMarkedButtonItem")
        Dim republished = OnUi(explorer, Function() list.Items.Single().Element)
        Console.WriteLine("republished: {0} on {1}, on the site: {2}", republished.PublishName, republished.ExternalPublishSiteName, IO.File.ReadAllText(republished.Location.Replace("\"c, "/"c)))
    End Sub
End Module
