Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms

' The client's document jobs (issue 17) in GartaNiaExplorer behind its licence checks, against the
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
            File.WriteAllText(Data, File.ReadAllText(Data).Replace("account=""demo"" domain="""" homeDirectory=""""", $"account=""demo"" domain="""" homeDirectory=""{Path.Combine(Path.GetTempPath(), "DocumentJobs" & port)}"""))
            Dim server = ServerStandIn.Start(port, Data, ServerStandIn.LogTo("DocumentJobsTests.server.log"))
            Try
                Output = ExplorerTry.RunInOwnProcess(port, "DocumentJobs")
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
        Assert.Contains("empty file name: @Validation_RequiredFieldsAreNotFilledOut, form open: True", _Run.Output)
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
        Assert.Contains("opened: Merger plan.txt = Plan of the merger, second version", _Run.Output)
        Assert.Matches("versions: 1\.1 \* [^|]+ demo Dates agreed \| 1\.0 ", _Run.Output)
        Dim document = _Run.Records("Document").Single(Function(d) CStr(d.Attribute("title")) = "Merger plan")
        Assert.Equal(2, _Run.Records("DocumentVersion").Count(Function(v) CStr(v.Attribute("documentId")) = CStr(document.Attribute("id"))))
        ' The undone check-out (UndoCheckOut) leaves the document free and its versions as they were.
        Assert.Null(document.Attribute("checkOutToId"))
    End Sub

    <Fact>
    Public Sub CheckIn_OfADocumentTheOtherUserHasCheckedOutIsRefusedAndNothingIsSaved()
        Assert.Contains("check-in refused: @Document_CheckedOutWantToSeeReadOnlyVersion", _Run.Output)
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

''' <summary>The jobs, one after another in the main window; a line for each finding.</summary>
Public Module DocumentJobsTry

    Private ReadOnly Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    Public Sub Run(explorer As Form)
        Dim jobs As New List(Of KeyValuePair(Of String, Action(Of Form))) From {
            New KeyValuePair(Of String, Action(Of Form))("EmptyFileName", AddressOf EmptyFileName),
            New KeyValuePair(Of String, Action(Of Form))("CreateFile", AddressOf CreateFile),
            New KeyValuePair(Of String, Action(Of Form))("CreateFolder", AddressOf CreateFolder),
            New KeyValuePair(Of String, Action(Of Form))("ShowProperties", AddressOf ShowProperties),
            New KeyValuePair(Of String, Action(Of Form))("ImportDocument", AddressOf ImportDocument),
            New KeyValuePair(Of String, Action(Of Form))("EditProperties", AddressOf EditProperties),
            New KeyValuePair(Of String, Action(Of Form))("CreateRegistration", AddressOf CreateRegistration),
            New KeyValuePair(Of String, Action(Of Form))("OpenDocument", AddressOf OpenDocument),
            New KeyValuePair(Of String, Action(Of Form))("CheckOutDocument", AddressOf CheckOutDocument),
            New KeyValuePair(Of String, Action(Of Form))("CheckInDocument", AddressOf CheckInDocument),
            New KeyValuePair(Of String, Action(Of Form))("VersionHistory", AddressOf VersionHistory),
            New KeyValuePair(Of String, Action(Of Form))("UndoCheckOut", AddressOf UndoCheckOut),
            New KeyValuePair(Of String, Action(Of Form))("CheckInOfAnotherUsersDocument", AddressOf CheckInOfAnotherUsersDocument),
            New KeyValuePair(Of String, Action(Of Form))("DeleteDocument", AddressOf DeleteDocument)}
        For Each job In jobs
            Try
                job.Value.Invoke(explorer)
            Catch ex As Exception
                Console.WriteLine("{0} failed: {1}", job.Key, ex)
                CloseOpenDialogs(explorer)
            End Try
        Next
    End Sub

#Region " Jobs "

    ''' <summary>Opens a new file's form in the OU Legal from the ribbon; the form's design control.</summary>
    Private Function OpenNewFileForm(explorer As Form) As Control
        SelectNode(explorer, "Example Ltd", "Legal")
        Click(explorer, "FileCreateButtonItem")
        Dim dialog = WaitFor("NewFileDialog")
        OnUi(dialog, Sub() CType(dialog.AcceptButton, Button).PerformClick())
        Dim host = WaitFor("DocumentBaseHost")
        Return OnUi(host, Function() host.Controls.OfType(Of Control)().First(Function(c) c.GetType().Name = "FileFormDesign"))
    End Function

    Private Sub EmptyFileName(explorer As Form)
        Dim design = OpenNewFileForm(explorer)
        Dim host = OnUi(design, Function() design.FindForm())
        OnUi(design, Sub() SaveButton(design).PerformClick())
        Threading.Thread.Sleep(1000)
        Console.WriteLine("empty file name: {0}, form open: {1}", OnUi(design, Function() CType(Member(design, "DocumentBaseErrorProvider"), ErrorProvider).GetError(CType(Member(design, "_TitleBox"), Control))), OnUi(host, Function() host.Visible))
        OnUi(design, Sub() design.GetType().GetMethod("Close", Type.EmptyTypes).Invoke(design, Nothing))
        WaitClosed(host)
    End Sub

    Private Sub CreateFile(explorer As Form)
        Dim design = OpenNewFileForm(explorer)
        Dim host = OnUi(design, Function() design.FindForm())
        OnUi(design, Sub()
                         CType(Member(design, "_TitleBox"), TextBox).Text = "2026-0003 Merger"
                         CType(Member(design, "_DescriptionBox"), TextBox).Text = "Due diligence of the merger"
                         SaveButton(design).PerformClick()
                     End Sub)
        WaitClosed(host)
        Console.WriteLine("file created: " & Children(explorer, SelectNode(explorer, "Example Ltd", "Legal")))
    End Sub

    Private Sub CreateFolder(explorer As Form)
        SelectNode(explorer, "Example Ltd", "Legal", "2026-0003 Merger")
        Click(explorer, "FolderFileButtonItem")
        Dim host = WaitFor("DocumentBaseHost")
        OnUi(host, Sub()
                       Dim field = host.Controls.OfType(Of Control)().First(Function(c) c.GetType().Name = "FileFolderEditField")
                       CType(Member(field, "_NameBox"), TextBox).Text = "Correspondence"
                       SaveButton(field).PerformClick()
                   End Sub)
        WaitClosed(host)
        Console.WriteLine("folder created: " & Children(explorer, SelectNode(explorer, "Example Ltd", "Legal", "2026-0003 Merger")))
    End Sub

    ''' <summary>The properties window of a document of the tree, opened from the ribbon on its metadata.</summary>
    Private Sub ShowProperties(explorer As Form)
        SelectDocument(explorer, "Lease agreement", "Example Ltd", "Legal", "Contracts", "2026-0001 Office lease")
        Click(explorer, "PropertiesButtonItem")
        Dim host = WaitFor("DocumentBaseHost")
        Console.WriteLine("properties window: " & OnUi(host, Function() host.Text & ": " & ExplorerTry.Texts(host)))
        OnUi(host, Sub() host.Close())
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
        Click(explorer, "UploadDocumentButton")
        PickFile(LocalFile("Merger plan.txt", "Plan of the merger, first version"))
        Dim host = WaitFor("DocumentBaseHost")
        OnUi(host, Sub() SaveButton(host.Controls.OfType(Of Control)().First(Function(c) c.GetType().Name = "DocumentFormDesign")).PerformClick())
        WaitClosed(host)
        Console.WriteLine("document imported: " & WaitForText(Function() GridItems(explorer), "Merger plan"))
    End Sub

    ''' <summary>A document registration (a document of the default type, without content) made in a folder from the ribbon.</summary>
    Private Sub CreateRegistration(explorer As Form)
        SelectNode(explorer, "Example Ltd", "Legal", "2026-0003 Merger", "Correspondence")
        Click(explorer, "DocumentRegistrationButtonItem")
        Dim host = WaitFor("DocumentBaseHost")
        OnUi(host, Sub()
                       Dim design = host.Controls.OfType(Of Control)().First(Function(c) c.GetType().Name = "DocumentFormDesign")
                       CType(Member(design, "_TitleBox"), TextBox).Text = "Board minutes"
                       SaveButton(design).PerformClick()
                   End Sub)
        WaitClosed(host)
        Console.WriteLine("document registered: " & WaitForText(Function() GridItems(explorer), "Board minutes"))
    End Sub

    ''' <summary>Selects the row named name in the explorer grid of the tree node at path (the grid gets the focus).</summary>
    Public Sub SelectDocument(explorer As Form, name As String, ParamArray path As String())
        SelectNode(explorer, path)
        WaitForText(Function() GridItems(explorer), name)
        Dim grid As Object = Member(explorer, "OUTreeExplorer")
        OnUi(explorer, Sub()
                           Dim row = Enumerable.Range(0, CInt(grid.RowsCount)).First(Function(i) CStr(grid.GetOuItemByRowIndex(i).ItemName) = name)
                           CType(grid.OUTreeExplorerDataGridView, Control).Focus()
                           grid.SetSelectedRowIndex(row)
                       End Sub)
    End Sub

    ''' <summary>
    ''' The file the client fetched to the local work folder and had the system open, with its text:
    ''' the system here (Mono) has no program to open a document with, so the client's own message
    ''' names the file; it is closed. "(nothing)" while no such message shows.
    ''' </summary>
    Public Function OpenedFiles() As String
        Dim box = Application.OpenForms.Cast(Of Form)().ToList().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
        If box Is Nothing Then Return "(nothing)"
        Dim opened = FormText(box).Split(ControlChars.Lf).Last().Trim()
        If Not File.Exists(opened) Then Return "(nothing)"
        OnUi(box, Sub() box.Close())
        _LastOpened = opened
        Return Path.GetFileName(opened) & " = " & File.ReadAllText(opened)
    End Function

    Private _LastOpened As String

    Private Sub EditProperties(explorer As Form)
        SelectDocument(explorer, "Merger plan", "Example Ltd", "Legal", "2026-0003 Merger")
        Click(explorer, "PropertiesButtonItem")
        Dim host = WaitFor("DocumentBaseHost")
        OnUi(host, Sub()
                       Dim design = host.Controls.OfType(Of Control)().First(Function(c) c.GetType().Name = "DocumentFormDesign")
                       CType(Member(design, "_DescriptionBox"), TextBox).Text = "Steps and dates of the merger"
                       SaveButton(design).PerformClick()
                   End Sub)
        WaitClosed(host)
        Console.WriteLine("properties saved")
    End Sub

    Private Sub OpenDocument(explorer As Form)
        SelectDocument(explorer, "Merger plan", "Example Ltd", "Legal", "2026-0003 Merger")
        Click(explorer, "ShowVersionButtonItem")
        Console.WriteLine("opened: " & WaitForText(AddressOf OpenedFiles, "Merger plan"))
    End Sub

    Private Sub CheckOutDocument(explorer As Form)
        SelectDocument(explorer, "Merger plan", "Example Ltd", "Legal", "2026-0003 Merger")
        Click(explorer, "CheckOutButtonItem")
        Console.WriteLine("checked out: " & WaitForText(AddressOf OpenedFiles, "Merger plan"))
    End Sub

    ''' <summary>The check-out file edited, then checked in as a new version through the check-in dialog, then opened again.</summary>
    Private Sub CheckInDocument(explorer As Form)
        File.WriteAllText(_LastOpened, "Plan of the merger, second version")
        SelectDocument(explorer, "Merger plan", "Example Ltd", "Legal", "2026-0003 Merger")
        Click(explorer, "CheckInButtonItem")
        Dim dialog = WaitFor("CheckInUndoCheckOut")
        OnUi(dialog, Sub()
                         CType(Member(dialog, "_CommentBox"), TextBox).Text = "Dates agreed"
                         CType(Member(dialog, "_OkButton"), Button).PerformClick()
                     End Sub)
        WaitClosed(dialog)
        OpenDocument(explorer)
    End Sub

    Private Sub VersionHistory(explorer As Form)
        SelectDocument(explorer, "Merger plan", "Example Ltd", "Legal", "2026-0003 Merger")
        Click(explorer, "VersionsFormButtonItem")
        Dim form = WaitFor("DocumentVersionsForm")
        Console.WriteLine("versions: " & OnUi(form, Function() String.Join(" | ", CType(Member(form, "_List"), ListView).Items.Cast(Of ListViewItem)().Select(Function(i) String.Join(" ", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))))))
        OnUi(form, Sub() form.Close())
    End Sub

    Private Sub UndoCheckOut(explorer As Form)
        SelectDocument(explorer, "Merger plan", "Example Ltd", "Legal", "2026-0003 Merger")
        Click(explorer, "CheckOutButtonItem")
        WaitForText(AddressOf OpenedFiles, "Merger plan")
        explorer.BeginInvoke(New MethodInvoker(Sub() explorer.GetType().GetMethod("Document_UndoCheckOut", Flags).Invoke(explorer, {Member(explorer, "OUItem"), Tree(explorer), Member(explorer, "OUTreeExplorer")})))
        Dim dialog = WaitFor("CheckInUndoCheckOut")
        OnUi(dialog, Sub() CType(Member(dialog, "_OkButton"), Button).PerformClick())
        WaitClosed(dialog)
        OpenDocument(explorer)
    End Sub

    ''' <summary>A document deleted from the ribbon (the user confirms) goes to the recycle bin: the file no longer lists it.</summary>
    Private Sub DeleteDocument(explorer As Form)
        SelectDocument(explorer, "Floor plan", "Example Ltd", "Legal", "Contracts", "2026-0001 Office lease")
        Click(explorer, "DeleteButtonItem")
        Dim box = WaitFor("MessageBoxForm")
        OnUi(box, Sub() box.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Yes").PerformClick())
        Console.WriteLine("deleted: " & WaitForText(Function() GridItems(explorer), "Lease agreement, Draft lease amendment"))
    End Sub

    ''' <summary>A check-in of a document the other user has checked out: the client's message, nothing saved.</summary>
    Private Sub CheckInOfAnotherUsersDocument(explorer As Form)
        SelectDocument(explorer, "Draft lease amendment", "Example Ltd", "Legal", "Contracts", "2026-0001 Office lease")
        Click(explorer, "CheckInButtonItem")
        Dim box = WaitFor("MessageBoxForm")
        Console.WriteLine("check-in refused: " & FormText(box))
        OnUi(box, Sub() CType(box.AcceptButton, Button).PerformClick())
        WaitClosed(box)
    End Sub

#End Region

#Region " Helpers "

    ''' <summary>Clicks the ribbon button of the main window without waiting (its job may open a modal window).</summary>
    Public Sub Click(explorer As Form, buttonName As String)
        explorer.BeginInvoke(New MethodInvoker(Sub() CType(Member(explorer, buttonName), DevComponents.DotNetBar.BaseItem).RaiseClick()))
    End Sub

    Public Function Tree(explorer As Form) As DevComponents.AdvTree.AdvTree
        Return CType(Member(explorer, "OUTree"), DevComponents.AdvTree.AdvTree)
    End Function

    ''' <summary>Selects the tree node at the path of names (expanding each on the way) and returns it.</summary>
    Public Function SelectNode(explorer As Form, ParamArray path As String()) As DevComponents.AdvTree.Node
        Return OnUi(explorer, Function()
                                  Dim nodes = Tree(explorer).Nodes
                                  Dim node As DevComponents.AdvTree.Node = Nothing
                                  For Each name In path
                                      node = nodes.Cast(Of DevComponents.AdvTree.Node)().First(Function(n) n.Text = name)
                                      node.Expand()
                                      nodes = node.Nodes
                                  Next
                                  Tree(explorer).SelectedNode = node
                                  Return node
                              End Function)
    End Function

    ''' <summary>"children of Name: a, b" of the tree node as the tree shows them now.</summary>
    Public Function Children(explorer As Form, node As DevComponents.AdvTree.Node) As String
        Return OnUi(explorer, Function() $"children of {node.Text}: " & String.Join(", ", node.Nodes.Cast(Of DevComponents.AdvTree.Node)().Select(Function(c) c.Text)))
    End Function

    ''' <summary>"documents of Name: a, b" as the explorer grid lists them for the selected node.</summary>
    Public Function GridItems(explorer As Form) As String
        Dim grid As Object = Member(explorer, "OUTreeExplorer")
        Return OnUi(explorer, Function() $"documents of {Tree(explorer).SelectedNode.Text}: " & String.Join(", ", Enumerable.Range(0, CInt(grid.RowsCount)).Select(Function(i) CStr(grid.GetOuItemByRowIndex(i).ItemName))))
    End Function

    ''' <summary>Picks path in the open-file dialog the job shows (Mono's dialog form) and opens it.</summary>
    Public Sub PickFile(path As String)
        Dim form = WaitFor("DialogForm")
        OnUi(form, Sub()
                       Dim dialog = form.GetType().GetField("owner", Flags).GetValue(form)
                       CType(Member(dialog, "fileNameComboBox"), ComboBox).Text = path
                       CType(Member(dialog, "openSaveButton"), Button).PerformClick()
                   End Sub)
    End Sub

    Public Function SaveButton(container As Control) As Button
        Return container.Controls.OfType(Of Button)().First(Function(b) b.Dock = DockStyle.Bottom)
    End Function

    ''' <summary>The open form of that class once shown; after seconds the open forms are named in the exception.</summary>
    Public Function WaitFor(typeName As String, Optional seconds As Integer = 30) As Form
        Dim stopAt = DateTime.Now.AddSeconds(seconds)
        While DateTime.Now < stopAt
            Dim found = Application.OpenForms.Cast(Of Form)().ToList().FirstOrDefault(Function(f) f.GetType().Name = typeName AndAlso f.Visible)
            If found IsNot Nothing Then Return found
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
            If form.IsDisposed OrElse Not form.IsHandleCreated OrElse Not OnUi(form, Function() form.Visible) Then Return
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
            Catch
            End Try
        Next
        Threading.Thread.Sleep(500)
    End Sub

#End Region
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
