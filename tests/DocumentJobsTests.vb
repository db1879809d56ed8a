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
End Class

''' <summary>The jobs, one after another in the main window; a line for each finding.</summary>
Public Module DocumentJobsTry

    Private ReadOnly Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    Public Sub Run(explorer As Form)
        Dim jobs As New List(Of KeyValuePair(Of String, Action(Of Form))) From {
            New KeyValuePair(Of String, Action(Of Form))("EmptyFileName", AddressOf EmptyFileName),
            New KeyValuePair(Of String, Action(Of Form))("CreateFile", AddressOf CreateFile),
            New KeyValuePair(Of String, Action(Of Form))("CreateFolder", AddressOf CreateFolder)}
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

    Public Sub WaitClosed(form As Form, Optional seconds As Integer = 30)
        Dim stopAt = DateTime.Now.AddSeconds(seconds)
        While DateTime.Now < stopAt
            If form.IsDisposed OrElse Not OnUi(form, Function() form.Visible) Then Return
            Threading.Thread.Sleep(200)
        End While
        Throw New TimeoutException($"{form.GetType().Name} stays open; open: {OpenForms()}")
    End Sub

    Public Function OpenForms() As String
        Return String.Join(" | ", Application.OpenForms.Cast(Of Form)().ToList().Where(Function(f) f.Visible AndAlso f.GetType().Name <> "GartaNiaExplorer").Select(Function(f) f.GetType().Name & " " & f.Text & ": " & ExplorerTry.Texts(f)))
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
    End Sub
End Module
