Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms

' The client's document jobs that move and rename (GartaNiaExplorer behind its licence
' checks, against the application-server stand-in): a document from a template, renames in the
' properties windows, a move by cut and paste and a copy, each done with the mouse and keys on the
' main window's own buttons, tree and grid (DocumentMoveTry, run in the client's process by
' ExplorerTry), saved on the stand-in and read back from its data file; a second log-in
' (DocumentMoveAgainTry) shows what the first changed.
Public Class DocumentMoveTests
    Implements IClassFixture(Of DocumentMoveTests.Run)

    ''' <summary>One stand-in, one run of the jobs and one run after a new log-in, for every test.</summary>
    Public Class Run
        Public ReadOnly Data As String = ServerStandIn.CopyData()
        Public ReadOnly Output As String
        Public ReadOnly Again As String

        Public Sub New()
            Dim port = ServerStandIn.FreePort()
            ' demo's local work folder (where a new document's content is fetched to), one of this run's own.
            File.WriteAllText(Data, File.ReadAllText(Data).Replace("account=""demo"" domain="""" homeDirectory=""/tmp/gartania-demo""", $"account=""demo"" domain="""" homeDirectory=""{Path.Combine(Path.GetTempPath(), "DocumentMove" & port)}"""))
            Dim server = ServerStandIn.Start(port, Data, ServerStandIn.LogTo("DocumentMoveTests.server.log"))
            Try
                Output = ExplorerTry.RunInOwnProcess(port, "DocumentMove") & ExplorerTry.RunInOwnProcess(port, "DocumentMoveTree")
                Again = ExplorerTry.RunInOwnProcess(port, "DocumentMoveAgain")
            Finally
                If Not server.HasExited Then server.Kill()
            End Try
            File.WriteAllText(Path.Combine(Path.GetTempPath(), "DocumentMoveTests.client.log"), Output & vbLf & "---- again ----" & vbLf & Again)
        End Sub

        Public Function Record(name As String, id As String) As XElement
            Return XDocument.Load(Data).Root.Element("records").Elements(name).Single(Function(r) CStr(r.Attribute("id")) = id)
        End Function

        ''' <summary>The document made from the template "Standard letter".</summary>
        Public Function FromTemplate() As XElement
            Return XDocument.Load(Data).Root.Element("records").Elements("Document").Single(Function(d) CStr(d.Attribute("templateId")) = "2000")
        End Function

        Public Function Node(name As String, id As String) As XElement
            Return XDocument.Load(Data).Root.Element("nodes").Elements(name).Single(Function(r) CStr(r.Attribute("id")) = id)
        End Function
    End Class

    Private ReadOnly _Run As Run

    Public Sub New(run As Run)
        _Run = run
    End Sub

    <Fact>
    Public Sub CreateFromTemplate_SavesADocumentWithTheTemplatesContentInTheFile()
        Assert.Matches("from template: Letter to the landlord\.docx = Dear customer, thank you for your letter\.", _Run.Output)
        Assert.Equal("100", CStr(_Run.FromTemplate().Attribute("parentId")))
        Assert.Contains("again: documents of 2026-0001 Office lease: Lease agreement, Floor plan, Draft lease amendment, Letter to the owner", _Run.Again)
    End Sub

    <Fact>
    Public Sub Rename_AFileAnOUFolderAndADocumentInTheirPropertiesWindows()
        Assert.Contains("file renamed: children of Finance: 2026-0002 Accounts 2025", _Run.Output)
        Assert.Contains("OU folder renamed: children of Legal: Contracts, Old contracts", _Run.Output)
        Assert.Equal("Old contracts", CStr(_Run.Node("OUFolder", "11").Attribute("name")))
        Assert.Equal("Letter to the owner", CStr(_Run.FromTemplate().Attribute("title")))
        Assert.Contains("again: children of Legal: Contracts, Old contracts", _Run.Again)
        Assert.Contains("after refresh: documents of 2026-0001 Office lease: Lease agreement, Floor plan, Draft lease amendment, Letter to the owner", _Run.Output)
    End Sub

    <Fact>
    Public Sub MoveCommand_CutAndPasteMovesTheFileIntoTheFolder()
        Assert.Contains("file moved: children of Contracts: 2026-0001 Office lease, 2026-0002 Accounts 2025", _Run.Output)
        Assert.Equal(Tuple.Create("10", "2"), Tuple.Create(CStr(_Run.Node("File", "101").Attribute("parent")), CStr(_Run.Node("File", "101").Attribute("parentNodeType"))))
        Assert.Equal("2", CStr(_Run.Record("File", "101").Attribute("ouId")))
        Assert.Contains("again: children of Contracts: 2026-0001 Office lease, 2026-0002 Accounts 2025", _Run.Again)
    End Sub

    <Fact>
    Public Sub CopyAndPaste_OfADocumentCopiesItWithItsContentIntoTheFile()
        Assert.Contains("document copied: documents of 2026-0002 Accounts 2025: Balance sheet, Lease agreement", _Run.Output)
        Dim copy = XDocument.Load(_Run.Data).Root.Element("records").Elements("Document").Single(Function(d) CStr(d.Attribute("title")) = "Lease agreement" AndAlso CStr(d.Attribute("parentId")) = "101")
        Assert.Equal(Tuple.Create("101", "100"), Tuple.Create(CStr(copy.Attribute("fileId")), CStr(_Run.Record("Document", "1000").Attribute("parentId"))))
    End Sub
End Class

''' <summary>The jobs, one after another in the main window with the mouse and keys; a line for each finding.</summary>
Public Module DocumentMoveTry

    Public Sub Run(explorer As Form)
        RunJobs(explorer, AddressOf CreateFromTemplate, AddressOf Rename)
    End Sub

    ''' <summary>The moves, in a client of their own (DocumentMoveTreeTry) after the renames.</summary>
    Public Sub RunMoves(explorer As Form)
        RunJobs(explorer, AddressOf MoveByCutAndPaste, AddressOf CopyAndPaste)
    End Sub

    Private Sub RunJobs(explorer As Form, ParamArray jobs As Action(Of Form)())
        For Each job In jobs
            Try
                job.Invoke(explorer)
            Catch ex As Exception
                Console.WriteLine("{0} failed: {1}" & vbLf & "open: {2}", job.Method.Name, ex, DocumentJobsTry.OpenForms())
                For Each form In Application.OpenForms.Cast(Of Form)().ToList().Where(Function(f) f IsNot explorer AndAlso f.Visible AndAlso f.Modal)
                    form.BeginInvoke(New MethodInvoker(Sub() form.DialogResult = DialogResult.Cancel))
                Next
            End Try
        Next
    End Sub

    ''' <summary>The template clicked in the picker the ribbon button (New, From template) opens; the new document's content is opened.</summary>
    Private Sub CreateFromTemplate(explorer As Form)
        DocumentJobsTry.SelectNode(explorer, "Example Ltd", "Legal", "Contracts", "2026-0001 Office lease")
        DocumentJobsTry.Click(explorer, "NewDocumentButton", "DocumentFromTemplateButton")
        Dim picker = DocumentJobsTry.WaitFor("TemplateSelectForm")
        Dim list = CType(Member(picker, "ItemListBox"), ListBox)
        Dim item = OnUi(picker, Function() list.GetItemRectangle(list.Items.Cast(Of Object)().ToList().FindIndex(Function(i) CStr(i.DisplayMember) = "Standard letter")))
        UserInput.ClickAt(list, New Drawing.Point(item.X + 10, item.Y + item.Height \ 2))
        UserInput.Press(OnUi(picker, Function() CType(picker.AcceptButton, Button)))
        SaveForm("DocumentFormDesign", "_TitleBox", "Letter to the landlord")
        Console.WriteLine("from template: " & DocumentJobsTry.WaitForText(AddressOf DocumentJobsTry.OpenedFiles, "Dear customer"))
    End Sub

    ''' <summary>Types the text into the box of the form (class design) the properties window shows, and clicks Save.</summary>
    Private Sub SaveForm(design As String, box As String, text As String)
        Dim host = DocumentJobsTry.WaitFor("DocumentBaseHost")
        DocumentJobsTry.WaitForText(Function() OnUi(host, Function() String.Join(",", host.Controls.OfType(Of Control)().Select(Function(c) c.GetType().Name))), design)
        Dim form = OnUi(host, Function() host.Controls.OfType(Of Control)().First(Function(c) c.GetType().Name = design))
        UserInput.TypeInto(CType(Member(form, box), Control), text)
        UserInput.Press(DocumentJobsTry.SaveButton(form))
        DocumentJobsTry.WaitClosed(host)
    End Sub

    ''' <summary>A file, a new OU folder and a document renamed in their properties windows (the ribbon's Properties).</summary>
    Private Sub Rename(explorer As Form)
        DocumentJobsTry.SelectDocument(explorer, "2026-0002 Annual accounts", "Example Ltd", "Finance")
        DocumentJobsTry.Click(explorer, "PropertiesButtonItem")
        SaveForm("FileFormDesign", "_TitleBox", "2026-0002 Accounts 2025")
        Console.WriteLine("file renamed: " & DocumentJobsTry.WaitForText(Function() DocumentJobsTry.Children(explorer, DocumentJobsTry.SelectNode(explorer, "Example Ltd", "Finance")), "Accounts 2025"))
        DocumentJobsTry.SelectNode(explorer, "Example Ltd", "Legal")
        DocumentJobsTry.Click(explorer, "NewItemsButton", "FolderOUCreateButton")
        SaveForm("OUFolderEditField", "_NameBox", "Archive")
        DocumentJobsTry.SelectDocument(explorer, "Archive", "Example Ltd", "Legal")
        DocumentJobsTry.Click(explorer, "PropertiesButtonItem")
        SaveForm("OUFolderEditField", "_NameBox", "Old contracts")
        Console.WriteLine("OU folder renamed: " & DocumentJobsTry.WaitForText(Function() DocumentJobsTry.Children(explorer, DocumentJobsTry.SelectNode(explorer, "Example Ltd", "Legal")), "Old contracts"))
        DocumentJobsTry.SelectDocument(explorer, "Letter to the landlord", "Example Ltd", "Legal", "Contracts", "2026-0001 Office lease")
        DocumentJobsTry.Click(explorer, "PropertiesButtonItem")
        SaveForm("DocumentFormDesign", "_TitleBox", "Letter to the owner")
        ' The grid shows the new name once Refresh is clicked.
        DocumentJobsTry.Click(explorer, "RefreshButtonItem")
        Console.WriteLine("after refresh: " & DocumentJobsTry.WaitForText(Function() DocumentJobsTry.GridItems(explorer), "Letter to the owner"))
    End Sub

    ''' <summary>The tree node at path clicked, then the keys pressed (the main window's Ctrl+X, Ctrl+V ...); a message the client shows is printed and closed.</summary>
    Private Sub KeysOnNode(explorer As Form, keys As String, ParamArray path As String())
        DocumentJobsTry.SelectNode(explorer, path)
        UserInput.Keys(keys)
        Threading.Thread.Sleep(2000)
        Dim box = Application.OpenForms.Cast(Of Form)().ToList().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible)
        If box IsNot Nothing Then
            Console.WriteLine(keys & ": " & DocumentJobsTry.FormText(box))
            DocumentJobsTry.Answer(box, "OK")
        End If
    End Sub

    Private Sub MoveByCutAndPaste(explorer As Form)
        KeysOnNode(explorer, "ctrl+x", "Example Ltd", "Finance", "2026-0002 Accounts 2025")
        KeysOnNode(explorer, "ctrl+v", "Example Ltd", "Legal", "Contracts")
        Console.WriteLine("file moved: " & DocumentJobsTry.WaitForText(Function() DocumentJobsTry.Children(explorer, DocumentJobsTry.SelectNode(explorer, "Example Ltd", "Legal", "Contracts")), "2026-0002"))
    End Sub

    ''' <summary>A document copied with Ctrl+D (its row clicked in the grid) and pasted with Ctrl+V into another file.</summary>
    Private Sub CopyAndPaste(explorer As Form)
        DocumentJobsTry.SelectDocument(explorer, "Lease agreement", "Example Ltd", "Legal", "Contracts", "2026-0001 Office lease")
        UserInput.Keys("ctrl+d")
        Threading.Thread.Sleep(1000)
        KeysOnNode(explorer, "ctrl+v", "Example Ltd", "Legal", "Contracts", "2026-0002 Accounts 2025")
        Console.WriteLine("document copied: " & DocumentJobsTry.WaitForText(Function() DocumentJobsTry.GridItems(explorer), "Lease agreement"))
    End Sub
End Module

Public Module DocumentMoveTreeTry
    Public Sub Run(explorer As Form)
        DocumentMoveTry.RunMoves(explorer)
    End Sub
End Module

''' <summary>After a new log-in: what the first runs changed, as the tree and grid show it.</summary>
Public Module DocumentMoveAgainTry
    Public Sub Run(explorer As Form)
        Console.WriteLine("again: " & DocumentJobsTry.Children(explorer, DocumentJobsTry.SelectNode(explorer, "Example Ltd", "Legal")))
        Console.WriteLine("again: " & DocumentJobsTry.Children(explorer, DocumentJobsTry.SelectNode(explorer, "Example Ltd", "Legal", "Contracts")))
        DocumentJobsTry.SelectNode(explorer, "Example Ltd", "Legal", "Contracts", "2026-0001 Office lease")
        Console.WriteLine("again: " & DocumentJobsTry.WaitForText(Function() DocumentJobsTry.GridItems(explorer), "Letter"))
        DocumentJobsTry.SelectNode(explorer, "Example Ltd", "Legal", "Contracts", "2026-0002 Accounts 2025")
        Console.WriteLine("again: " & DocumentJobsTry.WaitForText(Function() DocumentJobsTry.GridItems(explorer), "Lease agreement"))
    End Sub
End Module
