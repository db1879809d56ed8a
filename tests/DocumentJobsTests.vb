Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms

' The client's document jobs in GartaNiaExplorer behind its licence checks, against the
' application-server stand-in: each job is started from the main window's own ribbon buttons, tree
' and grid (DocumentJobsTry, run in the client's process by ExplorerTry), saved on the stand-in and
' read back from its data file; a second log-in (DocumentJobsAgainTry) lists what the first made.
Public Class DocumentJobsTests
    Implements IClassFixture(Of DocumentJobsTests.Run)

    ''' <summary>One stand-in, one run of the jobs and one run after a new log-in, for every test.</summary>
    Public Class Run
        Implements IDisposable
        Public ReadOnly Data As String = ServerStandIn.CopyData()
        Public ReadOnly Output As String
        Public ReadOnly Again As String

        Public Sub New()
            Dim port = ServerStandIn.FreePort()
            ' demo's local work folder (its home directory, where documents are fetched to), one of this run's own.
            File.WriteAllText(Data, File.ReadAllText(Data).Replace("account=""demo"" domain="""" homeDirectory=""/tmp/gartania-demo""", $"account=""demo"" domain="""" homeDirectory=""{Path.Combine(Path.GetTempPath(), "DocumentJobs" & port)}"""))
            Dim server = ServerStandIn.Start(port, Data, ServerStandIn.LogTo("DocumentJobsTests.server.log"))
            Try
                ' The jobs in two clients one after the other, each well within a client run's time limit.
                Output = ExplorerTry.RunInOwnProcess(port, "DocumentJobs") & ExplorerTry.RunInOwnProcess(port, "DocumentJobsVersions")
                Again = ExplorerTry.RunInOwnProcess(port, "DocumentJobsAgain")
            Finally
                If Not server.HasExited Then server.Kill()
            End Try
            File.WriteAllText(Path.Combine(Path.GetTempPath(), "DocumentJobsTests.client.log"), Output & vbLf & "---- again ----" & vbLf & Again)
        End Sub

        Public Function Records(name As String) As IEnumerable(Of XElement)
            Return XDocument.Load(Data).Root.Element("records").Elements(name)
        End Function

        Public Function Nodes(name As String) As IEnumerable(Of XElement)
            Return XDocument.Load(Data).Root.Element("nodes").Elements(name)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Private ReadOnly _Run As Run

    Public Sub New(run As Run)
        _Run = run
    End Sub

    <Fact>
    Public Sub CreateFile_SavesTheFileWithItsMetadataInTheOrganisationUnit()
        Assert.Contains("file created: children of Legal: Contracts, 2026-0003 Merger", _Run.Output)
        Dim file = _Run.Records("File").Single(Function(f) CStr(f.Attribute("title")) = "2026-0003 Merger")
        Assert.Equal(Tuple.Create("Due diligence of the merger", "2", "1"), Tuple.Create(CStr(file.Attribute("description")), CStr(file.Attribute("ouId")), CStr(file.Attribute("typeId"))))
        Assert.Contains("again: children of Legal: Contracts, 2026-0003 Merger", _Run.Again)
    End Sub

    <Fact>
    Public Sub CreateFile_WithoutANameIsRefusedByTheFormAndNothingIsSaved()
        Assert.Contains("empty file name: @Validation_RequiredFieldsAreNotFilledOut, form open: True, icon inside: True", _Run.Output)
        Assert.Equal(3, _Run.Records("File").Count())
    End Sub

    <Fact>
    Public Sub CreateFolder_SavesTheFolderInTheFile()
        Assert.Contains("folder created: children of 2026-0003 Merger: Correspondence", _Run.Output)
        Dim folder = _Run.Nodes("FileFolder").Single(Function(f) CStr(f.Attribute("name")) = "Correspondence")
        Assert.Equal("102", CStr(folder.Attribute("FileID")))
        Assert.Contains("again: children of 2026-0003 Merger: Correspondence", _Run.Again)
    End Sub

    <Fact>
    Public Sub Properties_OpenOnTheMetadataOfADocumentOfTheTree()
        Assert.Contains("properties window: @General_Document - GartaNia 2026: The lease of the office premises / @General_Description / Lease agreement", _Run.Output)
    End Sub

    <Fact>
    Public Sub ImportDocument_SavesTheLocalFileAsADocumentOfTheFileAndItsMetadataEdited()
        Assert.Contains("document imported: documents of 2026-0003 Merger: Correspondence, Merger plan", _Run.Output)
        Dim document = _Run.Records("Document").Single(Function(d) CStr(d.Attribute("title")) = "Merger plan")
        Assert.Equal(Tuple.Create("102", "Steps and dates of the merger"), Tuple.Create(CStr(document.Attribute("fileId")), CStr(document.Attribute("description"))))
        Assert.Contains("again: documents of 2026-0003 Merger: Correspondence, Merger plan", _Run.Again)
    End Sub

    <Fact>
    Public Sub CreateRegistration_SavesANewDocumentInTheFolder()
        Assert.Contains("document registered: documents of Correspondence: Board minutes", _Run.Output)
        Dim document = _Run.Records("Document").Single(Function(d) CStr(d.Attribute("title")) = "Board minutes")
        Assert.Equal(Tuple.Create("1", "4", "102"), Tuple.Create(CStr(document.Attribute("parentId")), CStr(document.Attribute("parentType")), CStr(document.Attribute("fileId"))))
        Assert.Contains("again: documents of Correspondence: Board minutes", _Run.Again)
    End Sub

    <Fact>
    Public Sub OpenCheckOutCheckIn_FetchTheContentAndSaveTheNewVersionThatIsFetchedBackEqual()
        Assert.Contains("opened: Merger plan.txt = Plan of the merger, first version", _Run.Output)
        Assert.Contains("checked out: Merger plan.txt = Plan of the merger, first version", _Run.Output)
        Assert.Contains("check in shown: True, check out shown: False", _Run.Output)
        Assert.Matches("after check-in: \r?\n", _Run.Output)
        Assert.Contains("opened: Merger plan.txt = Plan of the merger, second version", _Run.Output)
        Assert.Matches("versions: 1\.1 \* [^|]+ demo Dates agreed \| 1\.0 ", _Run.Output)
        Dim document = _Run.Records("Document").Single(Function(d) CStr(d.Attribute("title")) = "Merger plan")
        Assert.Equal(2, _Run.Records("DocumentVersion").Count(Function(v) CStr(v.Attribute("documentId")) = CStr(document.Attribute("id"))))
        Assert.Null(document.Attribute("checkOutToId"))
    End Sub

    ''' <summary>The check-in window's undo check-out, confirmed, leaves the document free and its versions as they were.</summary>
    <Fact>
    Public Sub UndoCheckOut_FromTheCheckInWindowFreesTheDocumentAndKeepsItsVersions()
        Assert.Contains("undo check-out window: @General_UndoCheckOut - Merger plan", _Run.Output)
        Assert.Matches("after undo: check out shown: True\s+opened: Merger plan\.txt = Plan of the merger, second version", _Run.Output)
        Dim document = _Run.Records("Document").Single(Function(d) CStr(d.Attribute("title")) = "Merger plan")
        Assert.Null(document.Attribute("checkOutToId"))
        Assert.Equal(2, _Run.Records("DocumentVersion").Count(Function(v) CStr(v.Attribute("documentId")) = CStr(document.Attribute("id"))))
    End Sub

    <Fact>
    Public Sub CheckIn_OfADocumentTheOtherUserHasCheckedOutIsNotOfferedAndNothingIsSaved()
        Assert.Contains("check in shown for second's check-out: False, check out: False", _Run.Output)
        Assert.Equal("2", CStr(_Run.Records("Document").Single(Function(d) CStr(d.Attribute("id")) = "1003").Attribute("checkOutToId")))
        Assert.Equal(1, _Run.Records("DocumentVersion").Count(Function(v) CStr(v.Attribute("documentId")) = "1003"))
    End Sub

    <Fact>
    Public Sub DeleteDocument_MovesItToTheRecycleBin()
        Assert.Contains("deleted: documents of 2026-0001 Office lease: Lease agreement, Draft lease amendment", _Run.Output)
        Dim document = _Run.Records("Document").Single(Function(d) CStr(d.Attribute("id")) = "1001")
        Assert.Equal(Tuple.Create("1", "100"), Tuple.Create(CStr(document.Attribute("deleted")), CStr(document.Attribute("deletedRefNodeId"))))
        Assert.Contains("again: documents of 2026-0001 Office lease: Lease agreement, Draft lease amendment", _Run.Again)
    End Sub
End Class

''' <summary>
''' The jobs, one after another in the main window, each done with the mouse and keys as a user does
''' (UserInput); a line for each finding.
''' </summary>
Public Module DocumentJobsTry

    Private ReadOnly Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    ''' <summary>The first part of the jobs: files, folders, properties and documents made (DocumentJobsVersionsTry runs the rest in a client of its own).</summary>
    Public Sub Run(explorer As Form)
        RunJobs(explorer, New List(Of KeyValuePair(Of String, Action(Of Form))) From {
            New KeyValuePair(Of String, Action(Of Form))("EmptyFileName", AddressOf EmptyFileName),
            New KeyValuePair(Of String, Action(Of Form))("CreateFile", AddressOf CreateFile),
            New KeyValuePair(Of String, Action(Of Form))("CreateFolder", AddressOf CreateFolder),
            New KeyValuePair(Of String, Action(Of Form))("ShowProperties", AddressOf ShowProperties),
            New KeyValuePair(Of String, Action(Of Form))("ImportDocument", AddressOf ImportDocument),
            New KeyValuePair(Of String, Action(Of Form))("EditProperties", AddressOf EditProperties),
            New KeyValuePair(Of String, Action(Of Form))("CreateRegistration", AddressOf CreateRegistration)})
    End Sub

    ''' <summary>The second part: the imported document opened, checked out and in, its versions, the undo check-out, another user's check-out and a delete.</summary>
    Public Sub RunVersions(explorer As Form)
        RunJobs(explorer, New List(Of KeyValuePair(Of String, Action(Of Form))) From {
            New KeyValuePair(Of String, Action(Of Form))("OpenDocument", AddressOf OpenDocument),
            New KeyValuePair(Of String, Action(Of Form))("CheckOutDocument", AddressOf CheckOutDocument),
            New KeyValuePair(Of String, Action(Of Form))("CheckInDocument", AddressOf CheckInDocument),
            New KeyValuePair(Of String, Action(Of Form))("VersionHistory", AddressOf VersionHistory),
            New KeyValuePair(Of String, Action(Of Form))("UndoCheckOut", AddressOf UndoCheckOut),
            New KeyValuePair(Of String, Action(Of Form))("CheckInOfAnotherUsersDocument", AddressOf CheckInOfAnotherUsersDocument),
            New KeyValuePair(Of String, Action(Of Form))("DeleteDocument", AddressOf DeleteDocument)})
    End Sub

    Private Sub RunJobs(explorer As Form, jobs As List(Of KeyValuePair(Of String, Action(Of Form))))
        For Each job In jobs
            Try
                job.Value.Invoke(explorer)
            Catch ex As Exception
                Console.WriteLine("{0} failed: {1}" & vbLf & "open: {2}", job.Key, ex, OpenForms())
                CloseOpenDialogs(explorer)
            End Try
        Next
    End Sub

#Region " Jobs "

    ''' <summary>Opens a new file's form in the OU Legal from the ribbon (New items, File); the form's design control.</summary>
    Private Function OpenNewFileForm(explorer As Form) As Control
        SelectNode(explorer, "Example Ltd", "Legal")
        Click(explorer, "NewItemsButton", "FileCreateButtonItem")
        Dim dialog = WaitFor("NewFileDialog")
        UserInput.Press(OnUi(dialog, Function() CType(dialog.AcceptButton, Button)))
        Dim host = WaitFor("DocumentBaseHost")
        Return OnUi(host, Function() host.Controls.OfType(Of Control)().First(Function(c) c.GetType().Name = "FileFormDesign"))
    End Function

    ''' <summary>Saved without a name: the form's message on the name box, its error icon inside the window.</summary>
    Private Sub EmptyFileName(explorer As Form)
        Dim design = OpenNewFileForm(explorer)
        Dim host = OnUi(design, Function() design.FindForm())
        UserInput.Press(SaveButton(design))
        WaitUntil(Function() OnUi(design, Function() CType(Member(design, "DocumentBaseErrorProvider"), ErrorProvider).GetError(CType(Member(design, "_TitleBox"), Control))) <> "")
        Console.WriteLine("empty file name: {0}, form open: {1}, icon inside: {2}", OnUi(design, Function() CType(Member(design, "DocumentBaseErrorProvider"), ErrorProvider).GetError(CType(Member(design, "_TitleBox"), Control))), OnUi(host, Function() host.Visible),
                          OnUi(host, Function() ErrorIconsInside(host)))
        UserInput.Keys("Escape")
        WaitClosed(host)
    End Sub

    ''' <summary>Whether the window shows error icons (an ErrorProvider's, controls named after the icon's window class), each inside it.</summary>
    Public Function ErrorIconsInside(window As Form) As Boolean
        Dim icons = AdministrationTry.AllControls(window).Where(Function(c) c.GetType().Name = "ErrorWindow" AndAlso c.Visible).ToList()
        Return icons.Any() AndAlso icons.All(Function(icon) window.ClientRectangle.Contains(window.RectangleToClient(icon.RectangleToScreen(icon.ClientRectangle))))
    End Function

    Private Sub CreateFile(explorer As Form)
        Dim design = OpenNewFileForm(explorer)
        Dim host = OnUi(design, Function() design.FindForm())
        UserInput.TypeInto(CType(Member(design, "_TitleBox"), Control), "2026-0003 Merger")
        UserInput.TypeInto(CType(Member(design, "_DescriptionBox"), Control), "Due diligence of the merger")
        UserInput.Press(SaveButton(design))
        WaitClosed(host)
        Console.WriteLine("file created: " & WaitForText(Function() Children(explorer, SelectNode(explorer, "Example Ltd", "Legal")), "Merger"))
    End Sub

    Private Sub CreateFolder(explorer As Form)
        SelectNode(explorer, "Example Ltd", "Legal", "2026-0003 Merger")
        Click(explorer, "NewItemsButton", "FolderFileButtonItem")
        Dim host = WaitFor("DocumentBaseHost")
        Dim field = OnUi(host, Function() host.Controls.OfType(Of Control)().First(Function(c) c.GetType().Name = "FileFolderEditField"))
        UserInput.TypeInto(CType(Member(field, "_NameBox"), Control), "Correspondence")
        UserInput.Press(SaveButton(field))
        WaitClosed(host)
        Console.WriteLine("folder created: " & WaitForText(Function() Children(explorer, SelectNode(explorer, "Example Ltd", "Legal", "2026-0003 Merger")), "Correspondence"))
    End Sub

    ''' <summary>The properties window of a document of the tree, opened from the ribbon on its metadata, closed with Escape.</summary>
    Private Sub ShowProperties(explorer As Form)
        SelectDocument(explorer, "Lease agreement", "Example Ltd", "Legal", "Contracts", "2026-0001 Office lease")
        Click(explorer, "PropertiesButtonItem")
        Dim host = WaitFor("DocumentBaseHost")
        Console.WriteLine("properties window: " & OnUi(host, Function() host.Text & ": " & ExplorerTry.Texts(host)))
        UserInput.Keys("Escape")
        WaitClosed(host)
    End Sub

    ''' <summary>A local file of this run's work folder with the text.</summary>
    Public Function LocalFile(name As String, text As String) As String
        Dim folder = Path.Combine(Path.GetTempPath(), "DocumentJobsTry")
        Directory.CreateDirectory(folder)
        Dim file = Path.Combine(folder, name)
        IO.File.WriteAllText(file, text)
        Return file
    End Function

    Private Sub ImportDocument(explorer As Form)
        SelectNode(explorer, "Example Ltd", "Legal", "2026-0003 Merger")
        Click(explorer, "NewDocumentButton", "UploadDocumentButton")
        PickFile(LocalFile("Merger plan.txt", "Plan of the merger, first version"))
        Dim host = WaitFor("DocumentBaseHost")
        UserInput.Press(SaveButton(OnUi(host, Function() host.Controls.OfType(Of Control)().First(Function(c) c.GetType().Name = "DocumentFormDesign"))))
        WaitClosed(host)
        Console.WriteLine("document imported: " & WaitForText(Function() GridItems(explorer), "Merger plan"))
    End Sub

    ''' <summary>A document registration (a document of the default type, without content) made in a folder from the ribbon.</summary>
    Private Sub CreateRegistration(explorer As Form)
        SelectNode(explorer, "Example Ltd", "Legal", "2026-0003 Merger", "Correspondence")
        Click(explorer, "NewDocumentButton", "DocumentRegistrationButtonItem")
        Dim host = WaitFor("DocumentBaseHost")
        Dim design = OnUi(host, Function() host.Controls.OfType(Of Control)().First(Function(c) c.GetType().Name = "DocumentFormDesign"))
        UserInput.TypeInto(CType(Member(design, "_TitleBox"), Control), "Board minutes")
        UserInput.Press(SaveButton(design))
        WaitClosed(host)
        Console.WriteLine("document registered: " & WaitForText(Function() GridItems(explorer), "Board minutes"))
    End Sub

    ''' <summary>Clicks the row named name in the explorer grid of the tree node at path (the grid gets the focus).</summary>
    Public Sub SelectDocument(explorer As Form, name As String, ParamArray path As String())
        SelectNode(explorer, path)
        WaitForText(Function() GridItems(explorer), name)
        Dim grid As Object = Member(explorer, "OUTreeExplorer")
        Dim view = OnUi(explorer, Function() CType(grid.OUTreeExplorerDataGridView, DataGridView))
        Dim cell = OnUi(explorer, Function()
                                      Dim row = Enumerable.Range(0, CInt(grid.RowsCount)).First(Function(i) CStr(grid.GetOuItemByRowIndex(i).ItemName) = name)
                                      view.FirstDisplayedScrollingRowIndex = row
                                      Return view.GetCellDisplayRectangle(0, row, False)
                                  End Function)
        UserInput.ClickAt(view, New Drawing.Point(cell.X + 10, cell.Y + cell.Height \ 2))
        WaitUntil(Function() OnUi(explorer, Function()
                                                Dim item As Object = Member(explorer, "OUItem")
                                                Return item IsNot Nothing AndAlso CStr(item.ItemName) = name
                                            End Function))
        ' The ribbon's items then follow the row; nothing tells that they have: a user's moment.
        Threading.Thread.Sleep(500)
    End Sub

    ''' <summary>
    ''' The file the client fetched to the local work folder and had the system open, with its text:
    ''' the system here (Mono) has no program to open a document with, so the client's own message
    ''' names the file; its OK is clicked. "(nothing)" while no such message shows.
    ''' </summary>
    Public Function OpenedFiles() As String
        Dim box = Application.OpenForms.Cast(Of Form)().ToList().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible)
        If box Is Nothing Then Return "(nothing)"
        Dim opened = FormText(box).Split(ControlChars.Lf).Last().Trim()
        If Not File.Exists(opened) Then Return "(nothing)"
        Answer(box, "OK")
        _LastOpened = opened
        Return Path.GetFileName(opened) & " = " & File.ReadAllText(opened)
    End Function

    Private _LastOpened As String

    Private Sub EditProperties(explorer As Form)
        SelectDocument(explorer, "Merger plan", "Example Ltd", "Legal", "2026-0003 Merger")
        Click(explorer, "PropertiesButtonItem")
        Dim host = WaitFor("DocumentBaseHost")
        Dim design = OnUi(host, Function() host.Controls.OfType(Of Control)().First(Function(c) c.GetType().Name = "DocumentFormDesign"))
        UserInput.TypeInto(CType(Member(design, "_DescriptionBox"), Control), "Steps and dates of the merger")
        UserInput.Press(SaveButton(design))
        WaitClosed(host)
        Console.WriteLine("properties saved")
    End Sub

    Private Sub OpenDocument(explorer As Form)
        SelectDocument(explorer, "Merger plan", "Example Ltd", "Legal", "2026-0003 Merger")
        Click(explorer, "ShowVersionButtonItem")
        Console.WriteLine("opened: " & WaitForText(AddressOf OpenedFiles, "Merger plan"))
    End Sub

    ''' <summary>Checked out from the ribbon; the ribbon then offers Check in in Check out's place at once, the row still selected.</summary>
    Private Sub CheckOutDocument(explorer As Form)
        SelectDocument(explorer, "Merger plan", "Example Ltd", "Legal", "2026-0003 Merger")
        Click(explorer, "CheckOutButtonItem")
        Console.WriteLine("checked out: " & WaitForText(AddressOf OpenedFiles, "Merger plan"))
        WaitUntil(Function() Not OpenForms().Contains("MessageBoxForm"), 10)
        Console.WriteLine("check in shown: {0}, check out shown: {1}", Shown(explorer, "CheckInButtonItem"), Shown(explorer, "CheckOutButtonItem"))
    End Sub

    ''' <summary>Whether the ribbon item is shown and enabled.</summary>
    Public Function Shown(explorer As Form, itemName As String) As Boolean
        Dim item = CType(Member(explorer, itemName), DevComponents.DotNetBar.BaseItem)
        Return OnUi(explorer, Function() item.Visible AndAlso item.Enabled)
    End Function

    ''' <summary>The check-out file edited, then checked in as a new version through the check-in dialog, then opened again.</summary>
    Private Sub CheckInDocument(explorer As Form)
        File.WriteAllText(_LastOpened, "Plan of the merger, second version")
        SelectDocument(explorer, "Merger plan", "Example Ltd", "Legal", "2026-0003 Merger")
        Click(explorer, "CheckInButtonItem")
        Dim dialog = WaitFor("CheckInUndoCheckOut")
        UserInput.TypeInto(CType(Member(dialog, "_CommentBox"), Control), "Dates agreed")
        UserInput.Press(CType(Member(dialog, "_OkButton"), Control))
        WaitClosed(dialog)
        CloseMessage()
        Console.WriteLine("after check-in: " & OpenForms())
        OpenDocument(explorer)
    End Sub

    ''' <summary>Prints and clicks away the message the client shows after a job, if one shows within a few seconds.</summary>
    Public Sub CloseMessage()
        Dim box As Form = Nothing
        Try
            box = WaitFor("MessageBoxForm", 4)
        Catch ex As TimeoutException
            Return
        End Try
        Console.WriteLine("message: " & FormText(box).Replace(vbCrLf, " ").Replace(vbLf, " "))
        Answer(box, "OK")
    End Sub

    Private Sub VersionHistory(explorer As Form)
        SelectDocument(explorer, "Merger plan", "Example Ltd", "Legal", "2026-0003 Merger")
        Click(explorer, "VersionsButtonItem", "VersionsFormButtonItem")
        Dim form = WaitFor("DocumentVersionsForm")
        Console.WriteLine("versions: " & OnUi(form, Function() String.Join(" | ", CType(Member(form, "_List"), ListView).Items.Cast(Of ListViewItem)().Select(Function(i) String.Join(" ", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))))))
        UserInput.Press(OnUi(form, Function() CType(form.CancelButton, Button)))
        WaitClosed(form)
    End Sub

    ''' <summary>Checked out again, then the check-in window's undo check-out, confirmed: the document is free and as it was.</summary>
    Private Sub UndoCheckOut(explorer As Form)
        SelectDocument(explorer, "Merger plan", "Example Ltd", "Legal", "2026-0003 Merger")
        Click(explorer, "CheckOutButtonItem")
        WaitForText(AddressOf OpenedFiles, "Merger plan")
        SelectDocument(explorer, "Merger plan", "Example Ltd", "Legal", "2026-0003 Merger")
        Click(explorer, "CheckInButtonItem")
        Dim checkIn = WaitFor("CheckInUndoCheckOut")
        UserInput.Press(CType(Member(checkIn, "_UndoCheckOutButton"), Control))
        WaitClosed(checkIn)
        Dim confirm = WaitFor("CheckInUndoCheckOut")
        Console.WriteLine("undo check-out window: " & OnUi(confirm, Function() confirm.Text))
        UserInput.Press(CType(Member(confirm, "_OkButton"), Control))
        WaitClosed(confirm)
        SelectDocument(explorer, "Merger plan", "Example Ltd", "Legal", "2026-0003 Merger")
        Console.WriteLine("after undo: check out shown: {0}", Shown(explorer, "CheckOutButtonItem"))
        OpenDocument(explorer)
    End Sub

    ''' <summary>A document deleted from the ribbon (the user confirms) goes to the recycle bin: the file no longer lists it.</summary>
    Private Sub DeleteDocument(explorer As Form)
        SelectDocument(explorer, "Floor plan", "Example Ltd", "Legal", "Contracts", "2026-0001 Office lease")
        Click(explorer, "DeleteButtonItem")
        Answer(WaitFor("MessageBoxForm"), "Yes")
        Console.WriteLine("deleted: " & WaitForText(Function() GridItems(explorer), "Lease agreement, Draft lease amendment"))
    End Sub

    ''' <summary>A document the other user has checked out: the ribbon offers demo no check-in of it.</summary>
    Private Sub CheckInOfAnotherUsersDocument(explorer As Form)
        SelectDocument(explorer, "Draft lease amendment", "Example Ltd", "Legal", "Contracts", "2026-0001 Office lease")
        Console.WriteLine("check in shown for second's check-out: {0}, check out: {1}", Shown(explorer, "CheckInButtonItem"), Shown(explorer, "CheckOutButtonItem"))
    End Sub

#End Region

#Region " Helpers "

    ''' <summary>Clicks the ribbon button of the main window (and then each item of the menu it opens, in turn) as a user does.</summary>
    Public Sub Click(explorer As Form, ParamArray itemNames As String())
        For Each name In itemNames
            Dim item = CType(Member(explorer, name), DevComponents.DotNetBar.BaseItem)
            ' The ribbon follows a new selection a moment later: a user waits for the button.
            WaitUntil(Function() OnUi(explorer, Function() item.Enabled), 10)
            UserInput.Press(item)
            ' A button that opens a menu: its menu shows before an item of it is clicked. After the last press the
            ' callers (other tests' too) read different things, some without waiting: a user's moment there.
            If name <> itemNames.Last() Then
                WaitUntil(Function() OnUi(explorer, Function() CType(item, DevComponents.DotNetBar.PopupItem).Expanded), 10)
            Else
                Threading.Thread.Sleep(500)
            End If
        Next
    End Sub

    ''' <summary>Clicks the button of that text in the window (a message box's Yes, OK ...).</summary>
    Public Sub Answer(box As Form, text As String)
        UserInput.Press(OnUi(box, Function() AdministrationTry.AllControls(box).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = text)))
        WaitClosed(box)
    End Sub

    Public Function Tree(explorer As Form) As DevComponents.AdvTree.AdvTree
        Return CType(Member(explorer, "OUTree"), DevComponents.AdvTree.AdvTree)
    End Function

    ''' <summary>Opens the tree node at the path of names (each expanded on the way, as its plus sign does) and clicks it; the node.</summary>
    Public Function SelectNode(explorer As Form, ParamArray path As String()) As DevComponents.AdvTree.Node
        Dim node = OnUi(explorer, Function()
                                      Dim nodes = Tree(explorer).Nodes
                                      Dim found As DevComponents.AdvTree.Node = Nothing
                                      For i = 0 To path.Length - 1
                                          Dim name = path(i)
                                          found = nodes.Cast(Of DevComponents.AdvTree.Node)().First(Function(n) n.Text = name)
                                          If i < path.Length - 1 Then found.Expand()
                                          nodes = found.Nodes
                                      Next
                                      found.EnsureVisible()
                                      Return found
                                  End Function)
        ' While the client works (after a check-in, as it starts ...), the tree is disabled: a user waits for it.
        WaitUntil(Function() OnUi(explorer, Function() Tree(explorer).Enabled), 120)
        If OnUi(explorer, Function() Tree(explorer).SelectedNode Is node) AndAlso path.Length > 1 Then
            ' A node clicked again is not selected anew (its lists are not read again): its parent first.
            UserInput.ClickAt(Tree(explorer), OnUi(explorer, Function() Center(node.Parent.Bounds)))
            WaitUntil(Function() OnUi(explorer, Function() Tree(explorer).SelectedNode Is node.Parent))
        End If
        UserInput.ClickAt(Tree(explorer), OnUi(explorer, Function() Center(node.Bounds)))
        ' The node's lists and the ribbon are read when it is selected, on the window's thread: the selection is asked there.
        WaitUntil(Function() OnUi(explorer, Function() Tree(explorer).SelectedNode Is node AndAlso Tree(explorer).Enabled))
        Return node
    End Function

    Private Function Center(bounds As Drawing.Rectangle) As Drawing.Point
        Return New Drawing.Point(bounds.X + Math.Min(bounds.Width \ 2, 30), bounds.Y + bounds.Height \ 2)
    End Function

    ''' <summary>Waits up to seconds (half a minute) for done.</summary>
    Public Sub WaitUntil(done As Func(Of Boolean), Optional seconds As Integer = 30)
        Dim stopAt = DateTime.Now.AddSeconds(seconds)
        While Not done() AndAlso DateTime.Now < stopAt
            Threading.Thread.Sleep(200)
        End While
    End Sub

    ''' <summary>"children of Name: a, b" of the tree node as the tree shows them now.</summary>
    Public Function Children(explorer As Form, node As DevComponents.AdvTree.Node) As String
        Return OnUi(explorer, Function()
                                  node.Expand()
                                  Return $"children of {node.Text}: " & String.Join(", ", node.Nodes.Cast(Of DevComponents.AdvTree.Node)().Select(Function(c) c.Text))
                              End Function)
    End Function

    ''' <summary>"documents of Name: a, b" as the explorer grid lists them for the selected node.</summary>
    Public Function GridItems(explorer As Form) As String
        Dim grid As Object = Member(explorer, "OUTreeExplorer")
        Return OnUi(explorer, Function() $"documents of {Tree(explorer).SelectedNode.Text}: " & String.Join(", ", Enumerable.Range(0, CInt(grid.RowsCount)).Select(Function(i) CStr(grid.GetOuItemByRowIndex(i).ItemName))))
    End Function

    ''' <summary>Types path into the file name box of the open-file dialog the job shows (Mono's dialog form) and clicks Open.</summary>
    Public Sub PickFile(path As String)
        Dim form = WaitFor("DialogForm")
        Dim dialog = form.GetType().GetField("owner", Flags).GetValue(form)
        UserInput.TypeInto(CType(Member(dialog, "fileNameComboBox"), Control), path)
        UserInput.Press(CType(Member(dialog, "openSaveButton"), Control))
    End Sub

    Public Function SaveButton(container As Control) As Button
        Return OnUi(container, Function() container.Controls.OfType(Of Button)().First(Function(b) b.Dock = DockStyle.Bottom))
    End Function

    ''' <summary>The open form of that class once shown; after seconds the open forms are named in the exception.</summary>
    Public Function WaitFor(typeName As String, Optional seconds As Integer = 30) As Form
        Dim stopAt = DateTime.Now.AddSeconds(seconds)
        While DateTime.Now < stopAt
            Dim found = Application.OpenForms.Cast(Of Form)().ToList().FirstOrDefault(Function(f) f.GetType().Name = typeName AndAlso f.Visible)
            If found IsNot Nothing Then
                Threading.Thread.Sleep(500)
                Return found
            End If
            Threading.Thread.Sleep(200)
        End While
        Throw New TimeoutException($"No {typeName}; open: {OpenForms()}")
    End Function

    ''' <summary>The text read once it holds expected (or after seconds, as it is then).</summary>
    Public Function WaitForText(read As Func(Of String), expected As String, Optional seconds As Integer = 30) As String
        Dim stopAt = DateTime.Now.AddSeconds(seconds)
        Dim text = read()
        While Not text.Contains(expected) AndAlso DateTime.Now < stopAt
            Threading.Thread.Sleep(300)
            text = read()
        End While
        Return text
    End Function

    Public Sub WaitClosed(form As Form, Optional seconds As Integer = 30)
        Dim stopAt = DateTime.Now.AddSeconds(seconds)
        While DateTime.Now < stopAt
            Try
                If form.IsDisposed OrElse Not form.IsHandleCreated OrElse Not OnUi(form, Function() form.Visible) Then Return
            Catch ex As Exception When TypeOf ex Is InvalidOperationException OrElse TypeOf ex Is ObjectDisposedException
                Return ' the window's handle went while it was asked: it closed
            End Try
            Threading.Thread.Sleep(200)
        End While
        Throw New TimeoutException($"{form.GetType().Name} stays open; open: {OpenForms()}")
    End Sub

    Public Function OpenForms() As String
        Return String.Join(" | ", Application.OpenForms.Cast(Of Form)().ToList().Where(Function(f) f.Visible AndAlso f.GetType().Name <> "GartaNiaExplorer").Select(Function(f) f.GetType().Name & " " & f.Text & ": " & FormText(f)))
    End Function

    ''' <summary>What a window says: its controls' texts, and a message box's message.</summary>
    Public Function FormText(form As Form) As String
        If form.GetType().Name = "MessageBoxForm" Then Return CStr(Member(form, "msgbox_text"))
        Return ExplorerTry.Texts(form)
    End Function

    ''' <summary>Closes the windows a failed job left open over the main window.</summary>
    Private Sub CloseOpenDialogs(explorer As Form)
        For Each form In Application.OpenForms.Cast(Of Form)().ToList().Where(Function(f) f IsNot explorer AndAlso f.Visible AndAlso f.Modal)
            Try
                form.BeginInvoke(New MethodInvoker(Sub() form.DialogResult = DialogResult.Cancel))
                WaitClosed(form, 10)
            Catch
            End Try
        Next
    End Sub

#End Region
End Module

''' <summary>The document jobs' second part (DocumentJobsTry.RunVersions), in a client of its own.</summary>
Public Module DocumentJobsVersionsTry
    Public Sub Run(explorer As Form)
        DocumentJobsTry.RunVersions(explorer)
    End Sub
End Module

''' <summary>After a new log-in: what the first run made, as the tree and grid show it.</summary>
Public Module DocumentJobsAgainTry
    Public Sub Run(explorer As Form)
        Console.WriteLine("again: " & DocumentJobsTry.Children(explorer, DocumentJobsTry.SelectNode(explorer, "Example Ltd", "Legal")))
        Console.WriteLine("again: " & DocumentJobsTry.Children(explorer, DocumentJobsTry.SelectNode(explorer, "Example Ltd", "Legal", "2026-0003 Merger")))
        Console.WriteLine("again: " & DocumentJobsTry.WaitForText(Function() DocumentJobsTry.GridItems(explorer), "Merger plan"))
        DocumentJobsTry.SelectNode(explorer, "Example Ltd", "Legal", "2026-0003 Merger", "Correspondence")
        Console.WriteLine("again: " & DocumentJobsTry.WaitForText(Function() DocumentJobsTry.GridItems(explorer), "Board minutes"))
        DocumentJobsTry.SelectNode(explorer, "Example Ltd", "Legal", "Contracts", "2026-0001 Office lease")
        Console.WriteLine("again: " & DocumentJobsTry.WaitForText(Function() DocumentJobsTry.GridItems(explorer), "Lease agreement"))
    End Sub
End Module
