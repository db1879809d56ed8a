Imports System.IO
Imports System.Windows.Forms

' The client's shortcuts, its recycle bin and favourites in GartaNiaExplorer behind its licence
' checks, against the application-server stand-in: each job runs in a log-in of its own (its Try
' module, in the client's process), from the main window's own ribbon buttons, tree and grid, and
' is read back from the stand-in's data; each next log-in first lists what the one before made.
Public Class DocumentShortcutTests
    Implements IClassFixture(Of DocumentShortcutTests.Run)

    ''' <summary>One log-in a job, in this order, on one copy of the data, for every test.</summary>
    Public Class Run
        Public ReadOnly Data As String = ServerStandIn.CopyData()
        Public ReadOnly Output As New Dictionary(Of String, String)

        Public Sub New()
            ' A stand-in started anew for each log-in (on the same data), so that the sessions of the
            ' log-ins before do not count as concurrent users.
            ' demo's favourite folder in this copy (nothing a user clicks makes one: the folder is made on a workspace node the data has none of).
            Dim document = XDocument.Load(Data)
            document.Root.Element("records").Add(New XElement("FavouriteFolder", New XAttribute("favouriteFolderId", 1), New XAttribute("name", "Watch list"), New XAttribute("parentId", -1),
                                                              New XAttribute("tableId", 0), New XAttribute("userId", 1)))
            document.Save(Data)
            For Each job In {"CreateFileShortcut", "CreateDocumentShortcut", "DeleteDocumentShortcut", "RestoreDocument", "AddFavourites", "DeleteFavouriteFolder"}
                Dim port = ServerStandIn.FreePort()
                Dim server = ServerStandIn.Start(port, Data, ServerStandIn.LogTo($"DocumentShortcutTests.{job}.server.log"))
                Try
                    Output(job) = ExplorerTry.RunInOwnProcess(port, job)
                Finally
                    If Not server.HasExited Then server.Kill()
                End Try
            Next
            File.WriteAllText(Path.Combine(Path.GetTempPath(), "DocumentShortcutTests.client.log"), String.Join(vbLf, Output.Select(Function(o) $"---- {o.Key} ----{vbLf}{o.Value}")))
        End Sub

        Public Function Records(name As String) As IEnumerable(Of XElement)
            Return XDocument.Load(Data).Root.Element("records").Elements(name)
        End Function
    End Class

    Private ReadOnly _Run As Run

    Public Sub New(run As Run)
        _Run = run
    End Sub

    <Fact>
    Public Sub CreateFileShortcut_SavesAShortcutToThePickedFileInTheUnit()
        Assert.Contains("children of Legal: Contracts, 2026-0002 Annual accounts", _Run.Output("CreateFileShortcut"))
        Assert.Contains("again: children of Legal: Contracts, 2026-0002 Annual accounts", _Run.Output("CreateDocumentShortcut"))
        Assert.Single(_Run.Records("Shortcut"), Function(s) CStr(s.Attribute("nodeId")) = "2" AndAlso CStr(s.Attribute("nodeType")) = "1" AndAlso CStr(s.Attribute("recordId")) = "101")
    End Sub

    <Fact>
    Public Sub CreateDocumentShortcut_ListsThePickedDocumentInTheFile()
        Assert.Contains("documents of 2026-0001 Office lease: Lease agreement, Floor plan, Draft lease amendment, Balance sheet", _Run.Output("CreateDocumentShortcut"))
        Assert.Contains("again: documents of 2026-0001 Office lease: Lease agreement, Floor plan, Draft lease amendment, Balance sheet", _Run.Output("DeleteDocumentShortcut"))
    End Sub

    <Fact>
    Public Sub DeleteDocumentShortcut_RemovesTheShortcutAndKeepsTheDocument()
        Assert.Contains("shortcut deleted: documents of 2026-0001 Office lease: Lease agreement, Floor plan, Draft lease amendment" & vbLf, _Run.Output("DeleteDocumentShortcut").Replace(vbCr, ""))
        Assert.DoesNotContain(_Run.Records("Shortcut"), Function(s) CStr(s.Attribute("recordId")) = "1002")
        Assert.Single(XDocument.Load(_Run.Data).Root.Element("nodes").Elements("Document"), Function(d) CStr(d.Attribute("id")) = "1002")
    End Sub

    <Fact>
    Public Sub RestoreDocument_FromTheRecycleBinTabPutsItBackInItsFile()
        Dim output = _Run.Output("RestoreDocument")
        Assert.Contains("recycle bin: documents of Today: Floor plan", output)
        Assert.Contains("restored: documents of 2026-0001 Office lease: Lease agreement, Draft lease amendment, Floor plan", output)
        Assert.Equal("0", CStr(_Run.Records("Document").Single(Function(d) CStr(d.Attribute("id")) = "1001").Attribute("deleted")))
        Assert.Empty(_Run.Records("RecycleBinItem"))
    End Sub

    <Fact>
    Public Sub AddFavourites_ByKeyListsTheDocumentAndTheFileUnderFavouritesWhereTheDocumentOpens()
        Dim output = _Run.Output("AddFavourites")
        Assert.Contains("favourites: documents of Favourites: Watch list, Lease agreement, 2026-0002 Annual accounts", output)
        Assert.Contains("opened: Lease agreement.docx = Lease of the office premises", output)
        Assert.Contains("start page: fills the document area", output)
        Assert.Equal({"1000", "101"}, _Run.Records("FavouriteContent").Where(Function(c) CStr(c.Attribute("userId")) = "1" AndAlso CStr(c.Attribute("favouriteFolderId")) = "-1").Select(Function(c) CStr(c.Attribute("recordId"))))
    End Sub

    <Fact>
    Public Sub DeleteFavouriteFolder_RemovesTheFolderAndKeepsTheFavourites()
        Assert.Contains("favourites: documents of Favourites: Watch list, Lease agreement", _Run.Output("DeleteFavouriteFolder"))
        Assert.Contains("folder deleted: documents of Favourites: Lease agreement, 2026-0002 Annual accounts" & vbLf, _Run.Output("DeleteFavouriteFolder").Replace(vbCr, ""))
        Assert.Empty(_Run.Records("FavouriteFolder"))
        Assert.Equal(2, _Run.Records("FavouriteContent").Count())
    End Sub
End Class

''' <summary>Clicks the node at the path of names in the open node picker (NodeSelectForm; each expanded on the way) and its OK.</summary>
Public Module ShortcutTry
    Public Sub Pick(ParamArray path As String())
        Dim picker = DocumentJobsTry.WaitFor("NodeSelectForm")
        Threading.Thread.Sleep(1000)
        Dim tree = CType(Member(picker, "TreeControl"), TreeView)
        Dim place = OnUi(picker, Function()
                                     Dim node As TreeNode = Nothing
                                     Dim nodes = tree.Nodes
                                     For Each name In path
                                         node = nodes.Cast(Of TreeNode)().First(Function(n) n.Text = name)
                                         If name IsNot path.Last() Then node.Expand()
                                         nodes = node.Nodes
                                     Next
                                     node.EnsureVisible()
                                     Return New Drawing.Point(node.Bounds.X + 10, node.Bounds.Y + node.Bounds.Height \ 2)
                                 End Function)
        UserInput.ClickAt(tree, place)
        UserInput.Press(CType(Member(picker, "OKButton"), Control))
        Threading.Thread.Sleep(1000)
    End Sub

    ''' <summary>Clicks the button of that text in the open message box.</summary>
    Public Sub Answer(text As String)
        DocumentJobsTry.Answer(DocumentJobsTry.WaitFor("MessageBoxForm"), text)
        Threading.Thread.Sleep(500)
    End Sub

    Public ReadOnly OfficeLease As String() = {"Example Ltd", "Legal", "Contracts", "2026-0001 Office lease"}
End Module

''' <summary>The file shortcut button (New items) on the unit Legal: a shortcut to the annual accounts file.</summary>
Public Module CreateFileShortcutTry
    Public Sub Run(explorer As Form)
        DocumentJobsTry.SelectNode(explorer, "Example Ltd", "Legal")
        DocumentJobsTry.Click(explorer, "NewItemsButton", "FileShortCutCreateButton")
        ShortcutTry.Pick("Example Ltd", "Finance", "2026-0002 Annual accounts")
        Console.WriteLine(DocumentJobsTry.WaitForText(Function() DocumentJobsTry.Children(explorer, DocumentJobsTry.SelectNode(explorer, "Example Ltd", "Legal")), "Annual accounts"))
    End Sub
End Module

''' <summary>The document shortcut button (New) on the office lease file: a shortcut to the balance sheet.</summary>
Public Module CreateDocumentShortcutTry
    Public Sub Run(explorer As Form)
        Console.WriteLine("again: " & DocumentJobsTry.Children(explorer, DocumentJobsTry.SelectNode(explorer, "Example Ltd", "Legal")))
        DocumentJobsTry.SelectNode(explorer, ShortcutTry.OfficeLease)
        DocumentJobsTry.Click(explorer, "NewDocumentButton", "DocumentShortCutButton")
        ShortcutTry.Pick("Example Ltd", "Finance", "2026-0002 Annual accounts", "Balance sheet")
        Console.WriteLine(DocumentJobsTry.WaitForText(Function() DocumentJobsTry.GridItems(explorer), "Balance sheet"))
    End Sub
End Module

''' <summary>The shortcut to the balance sheet deleted from the office lease file's grid (the user confirms).</summary>
Public Module DeleteDocumentShortcutTry
    Public Sub Run(explorer As Form)
        DocumentJobsTry.SelectDocument(explorer, "Balance sheet", ShortcutTry.OfficeLease)
        Console.WriteLine("again: " & DocumentJobsTry.GridItems(explorer))
        DocumentJobsTry.Click(explorer, "DeleteButtonItem")
        ShortcutTry.Answer("Yes")
        Threading.Thread.Sleep(2000)
        Console.WriteLine("shortcut deleted: " & DocumentJobsTry.GridItems(explorer))
    End Sub
End Module

''' <summary>Floor plan deleted, found in the recycle bin's folder of today and restored from the recycle bin tab.</summary>
Public Module RestoreDocumentTry
    Public Sub Run(explorer As Form)
        DocumentJobsTry.SelectDocument(explorer, "Floor plan", ShortcutTry.OfficeLease)
        DocumentJobsTry.Click(explorer, "DeleteButtonItem")
        ShortcutTry.Answer("Yes")
        DocumentJobsTry.WaitForText(Function() DocumentJobsTry.GridItems(explorer), "Lease agreement, Draft lease amendment")
        DocumentJobsTry.SelectDocument(explorer, "Floor plan", "Recycle bin", "Today")
        Console.WriteLine("recycle bin: " & DocumentJobsTry.GridItems(explorer))
        Try
            DocumentJobsTry.Click(explorer, "RestoreButtonItem")
        Catch ex As Exception When TypeOf ex.GetBaseException() Is InvalidOperationException
            ' The recycle bin tab is not the selected one: it is clicked first.
            DocumentJobsTry.Click(explorer, "RecycleBinRibbonTabItem", "RestoreButtonItem")
        End Try
        Threading.Thread.Sleep(2000)
        ' Where no window is active the client tells of the restore in a message box.
        Dim notice = Application.OpenForms.Cast(Of Form)().ToList().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible)
        If notice IsNot Nothing Then ShortcutTry.Answer("OK")
        DocumentJobsTry.SelectNode(explorer, ShortcutTry.OfficeLease)
        Console.WriteLine("restored: " & DocumentJobsTry.WaitForText(Function() DocumentJobsTry.GridItems(explorer), "Floor plan"))
    End Sub
End Module

Public Module FavouritesTry
    ''' <summary>"documents of Favourites: ..." as the grid lists the favourites node (clicked anew) once it shows expected.</summary>
    Public Function Favourites(explorer As Form, expected As String) As String
        DocumentJobsTry.SelectNode(explorer, "Example Ltd")
        DocumentJobsTry.SelectNode(explorer, "Favourites")
        Return DocumentJobsTry.WaitForText(Function() DocumentJobsTry.GridItems(explorer), expected)
    End Function
End Module

''' <summary>Lease agreement (its row in the grid) and the annual accounts file (its tree node) added to demo's favourites with Shift+Alt+F, listed by the favourites node, and the document shown from there.</summary>
Public Module AddFavouritesTry
    Public Sub Run(explorer As Form)
        DocumentJobsTry.SelectDocument(explorer, "Lease agreement", ShortcutTry.OfficeLease)
        UserInput.Keys("shift+alt+f")
        Threading.Thread.Sleep(1000)
        DocumentJobsTry.SelectNode(explorer, "Example Ltd", "Finance", "2026-0002 Annual accounts")
        UserInput.Keys("shift+alt+f")
        Threading.Thread.Sleep(1000)
        ' The root's start page, shown after a file's documents, fills the document area (not a short row below them).
        DocumentJobsTry.SelectNode(explorer, "Example Ltd")
        Dim fills = Function() OnUi(explorer, Function() CType(Member(explorer, "FavouriteTabsHolder"), Control).Height * 2 > CType(Member(explorer, "DocumentAreaTableLayoutPanel"), Control).Height)
        Console.WriteLine("start page: " & DocumentJobsTry.WaitForText(Function() If(fills(), "fills the document area", "a short row"), "fills", 10))
        Console.WriteLine("favourites: " & FavouritesTry.Favourites(explorer, "Annual accounts"))
        DocumentJobsTry.SelectDocument(explorer, "Lease agreement", "Favourites")
        DocumentJobsTry.Click(explorer, "ShowVersionButtonItem")
        Console.WriteLine("opened: " & DocumentJobsTry.WaitForText(AddressOf DocumentJobsTry.OpenedFiles, "Lease agreement"))
    End Sub
End Module

''' <summary>demo's favourite folder, listed by the tree's favourites node, deleted from the favourites' list (the user confirms).</summary>
Public Module DeleteFavouriteFolderTry
    Public Sub Run(explorer As Form)
        Console.WriteLine("favourites: " & FavouritesTry.Favourites(explorer, "Lease agreement"))
        DocumentJobsTry.SelectDocument(explorer, "Watch list", "Favourites")
        DocumentJobsTry.Click(explorer, "DeleteButtonItem")
        ShortcutTry.Answer("Yes")
        Console.WriteLine("folder deleted: " & FavouritesTry.Favourites(explorer, "Lease agreement"))
    End Sub
End Module
