Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms

' The client's document jobs of issue 17 that move and rename (GartaNiaExplorer behind its licence
' checks, against the application-server stand-in): a document from a template, renames in the
' properties windows, a move by cut and paste and one by a drop on the tree, each started from the
' main window's own buttons, keys and drop handler (DocumentMoveTry, run in the client's process by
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
            File.WriteAllText(Data, File.ReadAllText(Data).Replace("account=""demo"" domain="""" homeDirectory=""""", $"account=""demo"" domain="""" homeDirectory=""{Path.Combine(Path.GetTempPath(), "DocumentMove" & port)}"""))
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
        Assert.Contains("again: documents of 2026-0001 Office lease: Lease agreement, Draft lease amendment, Letter to the owner", _Run.Again)
    End Sub

    <Fact>
    Public Sub Rename_AFileAnOUFolderAndADocumentInTheirPropertiesWindows()
        Assert.Contains("file renamed: children of Finance: 2026-0002 Accounts 2025", _Run.Output)
        Assert.Contains("OU folder renamed: children of Legal: Contracts, Old contracts", _Run.Output)
        Assert.Equal("Old contracts", CStr(_Run.Node("OUFolder", "11").Attribute("name")))
        Assert.Equal("Letter to the owner", CStr(_Run.FromTemplate().Attribute("title")))
        Assert.Contains("again: children of Legal: Contracts, Old contracts", _Run.Again)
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
        Assert.Contains("document copied: documents of 2026-0002 Accounts 2025: Floor plan, Balance sheet, Lease agreement", _Run.Output)
        Dim copy = XDocument.Load(_Run.Data).Root.Element("records").Elements("Document").Single(Function(d) CStr(d.Attribute("title")) = "Lease agreement" AndAlso CStr(d.Attribute("parentId")) = "101")
        Assert.Equal(Tuple.Create("101", "100"), Tuple.Create(CStr(copy.Attribute("fileId")), CStr(_Run.Record("Document", "1000").Attribute("parentId"))))
    End Sub

    <Fact>
    Public Sub DragAndDrop_OfADocumentOntoAFileOfTheTreeMovesIt()
        Assert.Contains("document dropped: documents of 2026-0002 Accounts 2025: Floor plan, Balance sheet", _Run.Output)
        Assert.Equal(Tuple.Create("101", "101"), Tuple.Create(CStr(_Run.Record("Document", "1001").Attribute("parentId")), CStr(_Run.Record("Document", "1001").Attribute("fileId"))))
        Assert.Contains("again: documents of 2026-0002 Accounts 2025: Floor plan, Balance sheet", _Run.Again)
    End Sub
End Class

''' <summary>The jobs, one after another in the main window; a line for each finding.</summary>
Public Module DocumentMoveTry

    Private ReadOnly Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

    Public Sub Run(explorer As Form)
        RunJobs(explorer, AddressOf CreateFromTemplate, AddressOf Rename)
    End Sub

    ''' <summary>The moves, in a client of their own (DocumentMoveTreeTry) after the renames.</summary>
    Public Sub RunMoves(explorer As Form)
        RunJobs(explorer, AddressOf MoveByCutAndPaste, AddressOf MoveByDragAndDrop, AddressOf CopyAndPaste)
    End Sub

    Private Sub RunJobs(explorer As Form, ParamArray jobs As Action(Of Form)())
        For Each job In jobs
            Try
                job.Invoke(explorer)
            Catch ex As Exception
                Console.WriteLine("{0} failed: {1}", job.Method.Name, ex)
                For Each form In Application.OpenForms.Cast(Of Form)().ToList().Where(Function(f) f IsNot explorer AndAlso f.Visible AndAlso f.Modal)
                    form.BeginInvoke(New MethodInvoker(Sub() form.DialogResult = DialogResult.Cancel))
                Next
            End Try
        Next
    End Sub

    ''' <summary>The template picked in the picker the ribbon button opens; the new document's content is opened.</summary>
    Private Sub CreateFromTemplate(explorer As Form)
        DocumentJobsTry.SelectNode(explorer, "Example Ltd", "Legal", "Contracts", "2026-0001 Office lease")
        DocumentJobsTry.Click(explorer, "DocumentFromTemplateButton")
        Dim picker = DocumentJobsTry.WaitFor("TemplateSelectForm")
        OnUi(picker, Sub()
                         Dim list = CType(Member(picker, "ItemListBox"), ListBox)
                         list.SelectedItem = list.Items.Cast(Of Object)().First(Function(i) CStr(i.DisplayMember) = "Standard letter")
                         CType(picker.AcceptButton, Button).PerformClick()
                     End Sub)
        SaveForm("DocumentFormDesign", "_TitleBox", "Letter to the landlord")
        Console.WriteLine("from template: " & DocumentJobsTry.WaitForText(AddressOf DocumentJobsTry.OpenedFiles, "Dear customer"))
    End Sub

    ''' <summary>Types the text into the box of the form (class design) the properties window shows, and saves.</summary>
    Private Sub SaveForm(design As String, box As String, text As String)
        Dim host = DocumentJobsTry.WaitFor("DocumentBaseHost")
        DocumentJobsTry.WaitForText(Function() OnUi(host, Function() String.Join(",", host.Controls.OfType(Of Control)().Select(Function(c) c.GetType().Name))), design)
        OnUi(host, Sub()
                       Dim form = host.Controls.OfType(Of Control)().First(Function(c) c.GetType().Name = design)
                       CType(Member(form, box), TextBox).Text = text
                       ' Clicked after this call: a message the save shows would hold the call.
                       host.BeginInvoke(New MethodInvoker(AddressOf DocumentJobsTry.SaveButton(form).PerformClick))
                   End Sub)
        Try
            DocumentJobsTry.WaitClosed(host)
        Catch ex As InvalidOperationException
            ' The window's handle went while it was asked whether it shows: it closed.
        End Try
    End Sub

    ''' <summary>A file, a new OU folder and a document renamed in their properties windows (the ribbon's Properties).</summary>
    Private Sub Rename(explorer As Form)
        DocumentJobsTry.SelectDocument(explorer, "2026-0002 Annual accounts", "Example Ltd", "Finance")
        DocumentJobsTry.Click(explorer, "PropertiesButtonItem")
        SaveForm("FileFormDesign", "_TitleBox", "2026-0002 Accounts 2025")
        Console.WriteLine("file renamed: " & DocumentJobsTry.Children(explorer, DocumentJobsTry.SelectNode(explorer, "Example Ltd", "Finance")))
        DocumentJobsTry.SelectNode(explorer, "Example Ltd", "Legal")
        DocumentJobsTry.Click(explorer, "FolderOUCreateButton")
        SaveForm("OUFolderEditField", "_NameBox", "Archive")
        DocumentJobsTry.SelectNode(explorer, "Example Ltd", "Finance")
        DocumentJobsTry.SelectDocument(explorer, "Archive", "Example Ltd", "Legal")
        DocumentJobsTry.Click(explorer, "PropertiesButtonItem")
        SaveForm("OUFolderEditField", "_NameBox", "Old contracts")
        Console.WriteLine("OU folder renamed: " & DocumentJobsTry.Children(explorer, DocumentJobsTry.SelectNode(explorer, "Example Ltd", "Legal")))
        DocumentJobsTry.SelectDocument(explorer, "Letter to the landlord", "Example Ltd", "Legal", "Contracts", "2026-0001 Office lease")
        DocumentJobsTry.Click(explorer, "PropertiesButtonItem")
        SaveForm("DocumentFormDesign", "_TitleBox", "Letter to the owner")
    End Sub

    ''' <summary>The main window's cut and paste (as its Ctrl+X and Ctrl+V start them) with the tree focused.</summary>
    Private Sub CutAndPaste(explorer As Form, job As String, ParamArray path As String())
        Dim node = DocumentJobsTry.SelectNode(explorer, path)
        Threading.Thread.Sleep(1000)
        OnUi(explorer, Sub()
                           ' The tree has the focus (where the window cannot take it here, the explorer has no selection).
                           If Not DocumentJobsTry.Tree(explorer).Focus() Then CType(CType(Member(explorer, "OUTreeExplorer"), Object).OUTreeExplorerDataGridView, DataGridView).ClearSelection()
                       End Sub)
        Dim perform = explorer.GetType().GetMethod("PerformCCPaction", Flags)
        explorer.BeginInvoke(New MethodInvoker(Sub() perform.Invoke(explorer, {[Enum].Parse(perform.GetParameters()(0).ParameterType, job)})))
        Threading.Thread.Sleep(2000)
        Dim box = Application.OpenForms.Cast(Of Form)().ToList().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible)
        If box IsNot Nothing Then
            Console.WriteLine(job & ": " & DocumentJobsTry.FormText(box))
            OnUi(box, Sub() box.Close())
        End If
    End Sub

    Private Sub MoveByCutAndPaste(explorer As Form)
        CutAndPaste(explorer, "ADD_TO_CLIPBOARD_AND_CUT", "Example Ltd", "Finance", "2026-0002 Accounts 2025")
        CutAndPaste(explorer, "STD_PASTE_DOCUMENT", "Example Ltd", "Legal", "Contracts")
        Console.WriteLine("file moved: " & DocumentJobsTry.WaitForText(Function() DocumentJobsTry.Children(explorer, DocumentJobsTry.SelectNode(explorer, "Example Ltd", "Legal", "Contracts")), "2026-0002"))
    End Sub

    ''' <summary>
    ''' The document selected in the explorer dropped on a file of the tree: the tree's own drop
    ''' handler gets what a drag from the explorer carries (the selected nodes) at the file's place.
    ''' </summary>
    Private Sub MoveByDragAndDrop(explorer As Form)
        DocumentJobsTry.SelectDocument(explorer, "Floor plan", "Example Ltd", "Legal", "Contracts", "2026-0001 Office lease")
        OnUi(explorer, Sub()
                           Dim nodes As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
                           nodes.AddRange(CType(CType(Member(explorer, "OUTreeExplorer"), Object).SelectedItemsToNodes(), IEnumerable(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)))
                           Dim data = Activator.CreateInstance(explorer.GetType().Assembly.GetType("ShellIntegration.ShellDataObject"), nodes, GartaNia.Fundamentals.Enums.OfflineState.Undefined)
                           Dim tree = DocumentJobsTry.Tree(explorer)
                           Dim target = tree.Nodes.Cast(Of DevComponents.AdvTree.Node)().SelectMany(AddressOf AllNodes).First(Function(n) n.Text = "2026-0002 Accounts 2025")
                           Dim place = tree.PointToScreen(New Drawing.Point(target.Bounds.Left + 5, target.Bounds.Top + target.Bounds.Height \ 2))
                           Dim drop As New DragEventArgs(CType(data, IDataObject), 0, place.X, place.Y, DragDropEffects.Copy Or DragDropEffects.Move, DragDropEffects.Copy)
                           explorer.BeginInvoke(New MethodInvoker(Sub() explorer.GetType().GetMethod("Controls_DragDrop", Flags).Invoke(explorer, {tree, drop})))
                       End Sub)
        DocumentJobsTry.SelectNode(explorer, "Example Ltd", "Legal", "Contracts", "2026-0002 Accounts 2025")
        Console.WriteLine("document dropped: " & DocumentJobsTry.WaitForText(Function() DocumentJobsTry.GridItems(explorer), "Floor plan"))
    End Sub

    ''' <summary>A document copied with the main window's Ctrl+D (its key handler) and pasted into another file.</summary>
    Private Sub CopyAndPaste(explorer As Form)
        DocumentJobsTry.SelectDocument(explorer, "Lease agreement", "Example Ltd", "Legal", "Contracts", "2026-0001 Office lease")
        OnUi(explorer, Sub() explorer.GetType().GetMethod("GartaNiaExplorer_KeyDown", Flags).Invoke(explorer, {explorer, New KeyEventArgs(Keys.Control Or Keys.D)}))
        CutAndPaste(explorer, "STD_PASTE_DOCUMENT", "Example Ltd", "Legal", "Contracts", "2026-0002 Accounts 2025")
        Console.WriteLine("document copied: " & DocumentJobsTry.WaitForText(Function() DocumentJobsTry.GridItems(explorer), "Lease agreement"))
    End Sub

    Private Function AllNodes(node As DevComponents.AdvTree.Node) As IEnumerable(Of DevComponents.AdvTree.Node)
        Return {node}.Concat(node.Nodes.Cast(Of DevComponents.AdvTree.Node)().SelectMany(AddressOf AllNodes))
    End Function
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
        Console.WriteLine("again: " & DocumentJobsTry.WaitForText(Function() DocumentJobsTry.GridItems(explorer), "Floor plan"))
    End Sub
End Module
