' The client's command-line starts behind its licence checks: the client begun as ExplorerTry
' begins it, in a process of its own, with the arguments Windows hands to a start after the exe's name
' (a double-click on a .dno link of 016, the Explorer's Send to menu), demo/demo in its login form,
' against the application-server stand-in. The module <Job>Try works the main window once it is open.
Public Class CommandLineTests

    <Fact>
    Public Sub DnoLink_LocatesItsDocumentInItsFileWithoutAnError()
        Dim output = Start(ServerStandIn.CopyData(), "DnoStart", LocateDno(1002))
        Assert.Contains("located: 2026-0002 Annual accounts / Balance sheet", output)
        Assert.Contains("messages: none", output)
    End Sub

    ''' <summary>A .dno of a daily mail document (in no file yet) opens the daily mail view with the document selected.</summary>
    <Fact>
    Public Sub DnoLink_OfADailyMailDocumentOpensTheDailyMailViewWithItSelected()
        Dim output = Start(ServerStandIn.CopyData(), "DnoStart", LocateDno(1501))
        Assert.Contains("located: Daily mail (2) / Parking permit application", output)
        Assert.Contains("messages: none", output)
    End Sub

    ''' <summary>A .dno link (in a file of its own) that locates the document recordId.</summary>
    Private Shared Function LocateDno(recordId As Integer) As String
        Dim dno = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".dno")
        Gartania.EmailHelperFunctions.DnoLink.CreateDno(CInt(GartaNia.Fundamentals.Enums.TableId.Document), "",
            GartaNia.Fundamentals.Enums.TypeDNOShortcutAction.Locate, recordId).Save(dno)
        Return dno
    End Function

    <Fact>
    Public Sub SendTo_OpensTheImportWizardThatImportsTheFileWhereTheUserPutsIt()
        Dim sent = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"), "Offer for chairs.txt")
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sent))
        IO.File.WriteAllText(sent, "Twelve office chairs, delivered in March")
        Dim data = ServerStandIn.CopyData()
        Dim output = Start(data, "SendToStart", "/sendto", sent)
        Assert.Contains("wizard lists: " & sent, output)
        Dim stored = XDocument.Load(data)
        Dim document = Assert.Single(stored.Root.Element("nodes").Elements("Document"), Function(d) CStr(d.Attribute("name")) = "Offer for chairs")
        Assert.Equal("100", CStr(document.Attribute("parent")))
        Dim records = stored.Root.Element("records")
        Dim version = records.Elements("DocumentVersion").Single(Function(v) CStr(v.Attribute("documentId")) = CStr(document.Attribute("id")))
        Dim content = records.Elements("DocumentContent").Single(Function(c) CStr(c.Attribute("path")) = CStr(version.Attribute("contentPath")))
        Assert.Equal("Twelve office chairs, delivered in March", Text.Encoding.UTF8.GetString(Convert.FromBase64String(CStr(content.Attribute("content")))))
    End Sub

    ''' <summary>/hidden: the main window closed with its close button only hides, and the next start shows it again.</summary>
    <Fact>
    Public Sub HiddenStart_ClosingHidesTheMainWindowAndTheNextStartShowsIt()
        Dim output = Start(ServerStandIn.CopyData(), "HiddenStart", "/hidden")
        Assert.Contains("after the close: hidden, not closed", output)
        Assert.Contains("after the next start: shown", output)
    End Sub

    ''' <summary>The client started with arguments against a stand-in on data; what the job printed.</summary>
    Private Shared Function Start(data As String, job As String, ParamArray arguments As String()) As String
        Dim port = ServerStandIn.FreePort()
        Dim server = ServerStandIn.Start(port, data, ServerStandIn.LogTo("CommandLineTests.server.log"), licenceXml:=ExplorerTry.LicenceXml())
        Try
            Return ExplorerTry.RunInOwnProcess(port, job, arguments)
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
    End Function
End Class

''' <summary>
''' After the start with a .dno link: the node and the rows selected in the main window (in the daily mail view when it
''' shows, else in the organisation's explorer), once there are any, and the message boxes open.
''' </summary>
Public Module DnoStartTry
    Public Sub Run(explorer As System.Windows.Forms.Form)
        Dim tree = CType(ExplorerTry.Member(explorer, "OUTree"), DevComponents.AdvTree.AdvTree)
        Dim selected = Function() ExplorerTry.OnUi(explorer, Function()
                                                                 Dim dailyMail = CType(ExplorerTry.Member(explorer, "DailyMailExplorer"), System.Windows.Forms.Control)
                                                                 Dim grid As Object = If(dailyMail IsNot Nothing AndAlso dailyMail.Visible, dailyMail, ExplorerTry.Member(explorer, "OUTreeExplorer"))
                                                                 Return If(grid Is Nothing, "", String.Join(", ", CType(grid.SelectedItemsToNodes(), IEnumerable(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)).Select(Function(n) n.Name)))
                                                             End Function)
        ' The node and the rows the client selects for the link as its main window opens: waited for, not read at a fixed moment.
        DocumentJobsTry.WaitUntil(Function() selected() <> "" AndAlso ExplorerTry.OnUi(explorer, Function() tree.SelectedNode IsNot Nothing), 60)
        Console.WriteLine("located: " & ExplorerTry.OnUi(explorer, Function() tree.SelectedNode?.Text) & " / " & selected())
        Dim boxes = System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
        Console.WriteLine("messages: " & If(boxes.Count = 0, "none", String.Join(" | ", boxes.Select(Function(b) ExplorerTry.Texts(b)))))
    End Sub
End Module

''' <summary>
''' After the start with /sendto and a file: the import wizard, brought forward as a click on its taskbar entry
''' does (the test's screen runs no window manager), its location picked in its tree and the import pressed.
''' </summary>
Public Module SendToStartTry
    Public Sub Run(explorer As System.Windows.Forms.Form)
        Dim wizard = ExplorerTry.WaitForForm("ImportWizard")
        Console.WriteLine("wizard lists: " & ExplorerTry.OnUi(wizard, Function() String.Join(", ", CType(ExplorerTry.Member(wizard, "_FilesListBox"), System.Windows.Forms.ListBox).Items.Cast(Of String)())))
        Using raise = Process.Start("xdotool", $"search --name ""^{ExplorerTry.OnUi(wizard, Function() wizard.Text)}$"" windowraise")
            raise.WaitForExit()
        End Using
        UserInput.Press(CType(ExplorerTry.Member(wizard, "_LocationButton"), System.Windows.Forms.Control))
        Dim picker = ExplorerTry.WaitForForm("NodeSelectForm")
        Dim tree = CType(ExplorerTry.Member(picker, "TreeControl"), System.Windows.Forms.TreeView)
        Dim nodes = tree.Nodes
        For Each name In {"Example Ltd", "Legal", "Contracts", "2026-0001 Office lease"}
            Dim node = ExplorerTry.OnUi(tree, Function() nodes.Cast(Of System.Windows.Forms.TreeNode)().First(Function(n) n.Text = name))
            Dim bounds = ExplorerTry.OnUi(tree, Function() node.Bounds)
            UserInput.ClickAt(tree, New Drawing.Point(bounds.X + 5, bounds.Y + bounds.Height \ 2))
            UserInput.Keys("Right")
            ' The node opened (one without children stays closed; Right on an open one goes on to its first child): its children are read next.
            DocumentJobsTry.WaitUntil(Function() ExplorerTry.OnUi(tree, Function() node.IsExpanded OrElse node.Nodes.Count = 0))
            nodes = node.Nodes
        Next
        UserInput.Press(CType(ExplorerTry.Member(picker, "OKButton"), System.Windows.Forms.Control))
        DocumentJobsTry.WaitClosed(picker)
        Dim import = CType(ExplorerTry.Member(wizard, "_ImportButton"), System.Windows.Forms.Control)
        DocumentJobsTry.WaitUntil(Function() ExplorerTry.OnUi(wizard, Function() import.Enabled))
        UserInput.Press(import)
        Dim stopAt = DateTime.Now.AddSeconds(30)
        While Not wizard.IsDisposed AndAlso DateTime.Now < stopAt
            Threading.Thread.Sleep(500)
        End While
    End Sub
End Module

''' <summary>
''' After the start with /hidden: the main window closed with its close button, then the client started once
''' more as a user starts it (this assembly's start with /hidden, which hands its command line to the running
''' client through the single-instance pipe and ends).
''' </summary>
Public Module HiddenStartTry
    Public Sub Run(explorer As System.Windows.Forms.Form)
        UserInput.CloseWindow(explorer)
        Dim shown = Function() explorer.IsHandleCreated AndAlso ExplorerTry.OnUi(explorer, Function() explorer.Visible)
        Dim stopAt = DateTime.Now.AddSeconds(30)
        While shown() AndAlso DateTime.Now < stopAt
            Threading.Thread.Sleep(500)
        End While
        Console.WriteLine("after the close: " & If(shown(), "shown", "hidden") & ", " & If(explorer.IsDisposed, "closed", "not closed"))
        Dim info As New ProcessStartInfo("mono", $"""{GetType(ExplorerTry).Assembly.Location}"" next {Environment.GetCommandLineArgs()(2)} /hidden") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using nextStart = Process.Start(info)
            nextStart.StandardOutput.ReadToEndAsync()
            If Not nextStart.WaitForExit(60000) Then nextStart.Kill()
        End Using
        stopAt = DateTime.Now.AddSeconds(30)
        While Not shown() AndAlso DateTime.Now < stopAt
            Threading.Thread.Sleep(500)
        End While
        Console.WriteLine("after the next start: " & If(shown(), "shown", "hidden"))
    End Sub
End Module
