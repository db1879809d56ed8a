Imports System.IO
Imports System.Windows.Forms
Imports GartaNia.Fundamentals.Model

' More jobs of the client's other ribbon tabs (issue 20), as TabsTests runs them: the agenda's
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
            Assert.Equal("4", XDocument.Load(data).Root.Element("records").Elements("AgendaMeeting").Single().Attribute("status").Value)
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub AgendaObjects_ACommitteeIsRenamedItsMeetingOpenedAndRetitledAndBothAreDeleted()
        Dim port = ServerStandIn.FreePort()
        Dim data = ServerStandIn.CopyData()
        Dim server = ServerStandIn.Start(port, data, ServerStandIn.LogTo("TabsMoreTests.server.log"))
        Try
            Dim output = ExplorerTry.RunInOwnProcess(port, "AgendaObjects")
            Assert.Contains("committees after the properties: Board of directors", output)
            Assert.Contains("meetings after the details: Annual board meeting", output)
            Assert.Contains("meetings after the delete: (none)", output)
            Assert.Contains("committees after the delete: (none)", output)
            Assert.DoesNotContain("failed", output)
            Dim records = XDocument.Load(data).Root.Element("records")
            Assert.Empty(records.Elements("Committee"))
            Assert.Empty(records.Elements("AgendaMeeting"))
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub AgendaFolders_AFolderIsMadeWithItsButtonRenamedInItsPropertiesAndDeleted()
        Dim port = ServerStandIn.FreePort()
        Dim data = ServerStandIn.CopyData()
        ' demo's Administrator role also edits the agenda's settings (folders are its to change).
        Dim document = XDocument.Load(data)
        document.Root.Element("records").Elements("OrganizationalRole").Single(Function(r) r.Attribute("roleId").Value = "21").Element("functions").
            Add(New XElement("OrganizationalFunction", New XAttribute("functionId", CInt(Global.GartaNia.Fundamentals.Enums.[Function].EDIT_AGENDA_ADMIN_SETTINGS))))
        document.Save(data)
        Dim server = ServerStandIn.Start(port, data, ServerStandIn.LogTo("TabsMoreTests.server.log"))
        Try
            Dim output = ExplorerTry.RunInOwnProcess(port, "AgendaFolders")
            Assert.Contains("folders after the new folder: Minutes", output)
            Assert.Contains("properties enabled: True", output)
            Assert.Contains("folders after the properties: Board minutes, saved: Board minutes", output)
            Assert.Contains("folders after the delete: (none)", output)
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
        AddBalanceSheetContent(data, Text.Encoding.UTF8.GetBytes("Balance sheet 2025"),
            New XElement("ExternalPublishSite", New XAttribute("externalPublishSiteId", "1"), New XAttribute("name", "Annual reports"), New XAttribute("type", "5"),
                New XAttribute("targetSiteUrl", site), New XAttribute("graphAPIClientID", ""), New XAttribute("publishAsName", ""), New XAttribute("userName", ""),
                New XAttribute("password", ""), New XAttribute("position", "1"), New XAttribute("userNames", ""), New XAttribute("userGroups", ""),
                New XAttribute("publishAsPdf", "3"), New XAttribute("fixedPath", "published")))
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
            ' A second document of the file: Notes, with its record, active version and content.
            Dim document = XDocument.Load(data)
            Dim balanceSheet = document.Root.Element("nodes").Elements("Document").Single(Function(d) d.Attribute("id").Value = "1002")
            Dim notes = New XElement(balanceSheet)
            notes.SetAttributeValue("id", "1090")
            notes.SetAttributeValue("name", "Notes")
            notes.SetAttributeValue("extension", "txt")
            balanceSheet.AddAfterSelf(notes)
            Dim records = document.Root.Element("records")
            Dim record = New XElement(records.Elements("Document").Single(Function(d) d.Attribute("id").Value = "1002"))
            record.SetAttributeValue("id", "1090")
            record.SetAttributeValue("title", "Notes")
            record.SetAttributeValue("extension", "txt")
            Dim version = New XElement(records.Elements("DocumentVersion").Single(Function(v) v.Attribute("id").Value = "5003"))
            version.SetAttributeValue("id", "5090")
            version.SetAttributeValue("documentId", "1090")
            version.SetAttributeValue("contentPath", "notes.txt")
            records.Add(record, version, New XElement("DocumentContent", New XAttribute("path", "notes.txt"), New XAttribute("extension", "txt"),
                                                       New XAttribute("content", Convert.ToBase64String(Text.Encoding.UTF8.GetBytes("Notes to the accounts")))))
            document.Save(data)
            PointAtSigningService(data, signingUrl, apiKey)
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
''' Signing of several documents: demo selects both documents of the file and asks for their
''' electronic signing with the ribbon's button, to Anne Berg.
''' </summary>
Public Module MultiSigningTry
    Public Sub Run(explorer As Form)
        SelectBalanceSheet(explorer)
        Dim grid = Member(explorer, "OUTreeExplorer")
        OnUi(explorer, Sub() grid.SetSelectedRowIndexList(Enumerable.Range(0, CInt(grid.RowsCount)).ToList()))
        Console.WriteLine("selected: " & OnUi(explorer, Function() CInt(grid.SelectedItems.Count)))
        explorer.BeginInvoke(New MethodInvoker(Sub() CType(Member(explorer, "SignelectronicallyButtonItem"), DevComponents.DotNetBar.BaseItem).RaiseClick()))
        Dim host As Form = Nothing
        Dim field = WaitForObjectForm(host)
        OnUi(host, Sub()
                       CType(Member(field, "_NameBox"), TextBox).Text = "Anne Berg"
                       CType(Member(field, "_EmailBox"), TextBox).Text = "anne@havn.example"
                   End Sub)
        ClickChildButton(field)
        Threading.Thread.Sleep(3000)
    End Sub
End Module

''' <summary>What the agenda tries share: the tab opened with a committee and a meeting of it.</summary>
Public Module AgendaMoreTry
    ''' <summary>
    ''' Opens the Agenda tab; a committee (name) and a meeting of it (title) are made through 009's
    ''' model under the agenda root, the committee selected in the tree (focused) and the meeting in
    ''' the explorer's list. The tree and the meeting's id.
    ''' </summary>
    Public Function OpenMeeting(explorer As Form, name As String, title As String, ByRef meetingId As Integer) As DevComponents.AdvTree.AdvTree
        OnUi(explorer, Sub() CType(Member(explorer, "AgendaButtonItem"), DevComponents.DotNetBar.BaseItem).RaiseClick())
        Dim tree = CType(Member(explorer, "AgendaTree"), DevComponents.AdvTree.AdvTree)
        Dim root = OnUi(explorer, Function() tree.Nodes(0))
        Dim provider = Global.GartaNia.Client.Common.MyApplication.Provider
        Dim rootNode = CType(root.Tag, Nodes.NodeBase)
        Dim committee = Agenda.Committee.Create(provider)
        committee.Name = name
        committee.ParentId = rootNode.Id
        committee.ParentType = rootNode.NodeType
        committee.Id = Agenda.Committee.Save(provider, committee)
        Dim meeting = Agenda.AgendaMeeting.Create(provider)
        meeting.AgendaCommitteeId = committee.Id
        meeting.Title = title
        meeting.StartLocalTime = New Date(2027, 1, 14, 10, 0, 0)
        meeting.EndLocalTime = meeting.StartLocalTime.AddHours(2)
        meeting.Status = Agenda.AgendaMeetingStatus.MeetingCreated
        meetingId = Agenda.AgendaMeeting.Save(provider, meeting)
        OnUi(explorer, Sub() CType(tree, Object).LoadChildNodes(root))
        Dim committeeNode = ExplorerTry.ShowChildren(explorer, root, name)
        OnUi(explorer, Sub()
                           tree.Focus()
                           tree.SelectedNode = committeeNode
                       End Sub)
        Threading.Thread.Sleep(1000)
        Return tree
    End Function

    ''' <summary>Selects the meeting in the agenda explorer's list (the list has the focus).</summary>
    Public Sub SelectMeeting(explorer As Form, meetingId As Integer)
        Dim meetings = CType(Member(Member(explorer, "AgendaExplorer"), "_Meetings"), Control)
        OnUi(explorer, Sub()
                           meetings.Focus()
                           CType(meetings, Object).SelectItem(meetingId, Global.GartaNia.Fundamentals.Enums.NodeType.AgendaMeeting)
                       End Sub)
        Threading.Thread.Sleep(500)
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
''' Agenda stages: with a new meeting selected in the tree (its agenda items listed) demo locks its
''' agenda, unlocks it, locks it again, starts the meeting and ends it, each with the button the
''' meeting's status gives that job.
''' </summary>
Public Module AgendaStagesTry
    Public Sub Run(explorer As Form)
        Dim meetingId As Integer
        Dim tree = OpenMeeting(explorer, "Finance committee", "Board meeting", meetingId)
        Dim meeting = ExplorerTry.ShowChildren(explorer, OnUi(explorer, Function() tree.SelectedNode), "Board meeting")
        OnUi(explorer, Sub()
                           tree.SelectedNode = meeting
                           Member(Member(explorer, "AgendaExplorer"), "AgendaItemsExplorer").FocusGrid()
                       End Sub)
        Threading.Thread.Sleep(1000)
        Dim provider = Global.GartaNia.Client.Common.MyApplication.Provider
        Dim stages As New List(Of String)
        For Each button In {"AgendaLockAgendaButtonItem", "AgendaUnlockAgendaGartaNiaRibbonButton", "AgendaLockAgendaButtonItem", "AgendaStartMeetingButtonItem", "AgendaStartMeetingButtonItem"}
            OnUi(explorer, Sub() CType(Member(explorer, button), DevComponents.DotNetBar.BaseItem).RaiseClick())
            stages.Add(button & " " & CInt(Agenda.AgendaMeeting.LoadById(provider, meetingId, False).Status))
        Next
        Console.WriteLine("stages: " & String.Join(", ", stages))
    End Sub
End Module

''' <summary>
''' Agenda objects: demo renames a committee in its properties, opens its meeting with a double-click
''' and retitles it, deletes the meeting selected in the list with the Delete button, then the
''' committee through the main window's committee action with the job its delete button carries.
''' </summary>
Public Module AgendaObjectsTry
    Public Sub Run(explorer As Form)
        Dim meetingId As Integer
        Dim tree = OpenMeeting(explorer, "Finance committee", "Board meeting", meetingId)
        Dim root = OnUi(explorer, Function() tree.Nodes(0))
        Dim host As Form = Nothing
        explorer.BeginInvoke(New MethodInvoker(Sub() TabsTry.CallMember(explorer, "PerformAgendaCommitteeAction", Global.GartaNia.Fundamentals.Enums.Job.Agenda_CommitteeEdit)))
        Dim field = WaitForObjectForm(host)
        OnUi(host, Sub() CType(Member(field, "_NameBox"), TextBox).Text = "Board of directors")
        ClickChildButton(field)
        Threading.Thread.Sleep(1000)
        Console.WriteLine("committees after the properties: " & NodeNames(explorer, root))

        Dim committee = OnUi(explorer, Function() root.Nodes(0))
        OnUi(explorer, Sub() tree.SelectedNode = committee)
        Threading.Thread.Sleep(1000)
        SelectMeeting(explorer, meetingId)
        explorer.BeginInvoke(New MethodInvoker(Sub() TabsTry.CallMember(explorer, "OnMeetingExplorerSelectionDblClicked")))
        field = WaitForObjectForm(host)
        OnUi(host, Sub() CType(Member(field, "_TitleBox"), TextBox).Text = "Annual board meeting")
        ClickChildButton(field)
        Threading.Thread.Sleep(1000)
        OnUi(explorer, Sub() Member(explorer, "AgendaExplorer").RefreshList())
        Console.WriteLine("meetings after the details: " & Meetings(explorer))

        SelectMeeting(explorer, meetingId)
        OnUi(explorer, Sub() CType(Member(explorer, "AgendaFunctionsDeleteButtonItem"), DevComponents.DotNetBar.BaseItem).RaiseClick())
        Console.WriteLine("meetings after the delete: " & Meetings(explorer))

        OnUi(explorer, Sub()
                           tree.Focus()
                           tree.SelectedNode = committee
                           TabsTry.CallMember(explorer, "PerformAgendaCommitteeAction", Global.GartaNia.Fundamentals.Enums.Job.Agenda_CommitteeDelete)
                       End Sub)
        Console.WriteLine("committees after the delete: " & NodeNames(explorer, root))
    End Sub
End Module

''' <summary>
''' Agenda folders: demo makes a folder at the agenda's top with the new-folder button, renames it
''' with the Properties button and deletes it with the Delete button (the tree focused on the folder).
''' </summary>
Public Module AgendaFoldersTry
    Public Sub Run(explorer As Form)
        OnUi(explorer, Sub() CType(Member(explorer, "AgendaButtonItem"), DevComponents.DotNetBar.BaseItem).RaiseClick())
        Dim tree = CType(Member(explorer, "AgendaTree"), DevComponents.AdvTree.AdvTree)
        Dim root = OnUi(explorer, Function() tree.Nodes(0))
        OnUi(explorer, Sub() tree.SelectedNode = root)
        Dim host As Form = Nothing
        explorer.BeginInvoke(New MethodInvoker(Sub() CType(Member(explorer, "AgendaFolderAddGartaNiaRibbonButton"), DevComponents.DotNetBar.BaseItem).RaiseClick()))
        Dim field = WaitForObjectForm(host)
        OnUi(host, Sub() CType(Member(field, "_NameBox"), TextBox).Text = "Minutes")
        ClickChildButton(field)
        Threading.Thread.Sleep(1000)
        Console.WriteLine("folders after the new folder: " & NodeNames(explorer, root))

        SelectFolder(explorer, tree, root, "Minutes")
        Dim properties = CType(Member(explorer, "AgendaFunctionsPropertiesButtonItem"), DevComponents.DotNetBar.BaseItem)
        Console.WriteLine("properties enabled: " & OnUi(explorer, Function() properties.Enabled))
        explorer.BeginInvoke(New MethodInvoker(Sub() properties.RaiseClick()))
        field = WaitForObjectForm(host)
        OnUi(host, Sub() CType(Member(field, "_NameBox"), TextBox).Text = "Board minutes")
        ClickChildButton(field)
        Threading.Thread.Sleep(1000)
        Dim folderId = CType(OnUi(explorer, Function() root.Nodes(0).Tag), Nodes.NodeBase).Id
        Console.WriteLine("folders after the properties: {0}, saved: {1}", NodeNames(explorer, root), Agenda.Folder.LoadById(Global.GartaNia.Client.Common.MyApplication.Provider, folderId).Name)

        SelectFolder(explorer, tree, root, "Board minutes")
        OnUi(explorer, Sub() CType(Member(explorer, "AgendaFunctionsDeleteButtonItem"), DevComponents.DotNetBar.BaseItem).RaiseClick())
        Console.WriteLine("folders after the delete: " & NodeNames(explorer, root))
    End Sub

    ''' <summary>Selects the agenda folder name under root in the focused tree (the ribbon's buttons follow it).</summary>
    Private Sub SelectFolder(explorer As Form, tree As DevComponents.AdvTree.AdvTree, root As DevComponents.AdvTree.Node, name As String)
        Dim folder = ExplorerTry.ShowChildren(explorer, root, name)
        OnUi(explorer, Sub()
                           tree.Focus()
                           tree.SelectedNode = folder
                       End Sub)
        Threading.Thread.Sleep(1000)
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
        Dim site = ExternalPublish.ExternalPublishSite.LoadById(Global.GartaNia.Client.Common.MyApplication.Provider, 1)
        OnUi(explorer, Sub() TabsTry.CallMember(explorer, "ExternalPublishGeneral_Click", New DevComponents.DotNetBar.ButtonItem With {.Tag = site}, EventArgs.Empty))
        OnUi(explorer, Sub() CType(Member(explorer, "EPButtonItem"), DevComponents.DotNetBar.BaseItem).RaiseClick())
        Dim list = CType(Member(explorer, "EPElementsExplorer"), Global.GartaNia.Client.UserInterface.Forms.ExternalPublish.ExternalPublishedElementsExplorer)
        Dim rows = OnUi(explorer, Function()
                                      list.Reload()
                                      Return list.Items.ToList()
                                  End Function)
        Dim file = rows.Single().Element.Location.Replace("\"c, "/"c)
        IO.File.Delete(file)
        Console.WriteLine("removed from the site: " & Not IO.File.Exists(file))
        OnUi(explorer, Sub()
                           rows.ForEach(Sub(r) r.Marked = True)
                           TabsTry.CallMember(explorer, "EPRepublishMarkedButtonItem_Click", Nothing, EventArgs.Empty)
                       End Sub)
        Dim republished = OnUi(explorer, Function() list.Items.Single().Element)
        Console.WriteLine("republished: {0} on {1}, on the site: {2}", republished.PublishName, republished.ExternalPublishSiteName, IO.File.ReadAllText(republished.Location.Replace("\"c, "/"c)))
    End Sub
End Module
