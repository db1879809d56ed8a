Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms

' The client's main window (008, GartaNiaExplorer) behind its licence checks, begun as a try begins
' behind them (../shared/try/README.md): the licence object made from the licence's XML form through
' the License class's own constructor and put in each License field of the MyApplication classes,
' then the client's own entry point, its login form answered as a person would (demo/demo), against
' the application-server stand-in. It runs in a process of its own (this assembly's Main with
' "explorer"): the program's start, application object and exception hooks stay for the process.
' Other tests run their own job there the same way (ExplorerTry.RunInOwnProcess(port, "Name") runs
' the Run(explorer) of their module NameTry once the main window is open).
Public Class ExplorerTests

    <Fact>
    Public Sub MainWindow_ShowsTheOrganisationTreeAndTheDocumentsOfASelectedFile()
        Dim port = ServerStandIn.FreePort()
        Dim server = ServerStandIn.Start(port, ServerStandIn.CopyData(), ServerStandIn.LogTo("ExplorerTests.server.log"))
        Try
            Dim output = ExplorerTry.RunInOwnProcess(port, "explorer")
            Assert.Contains("tree: Example Ltd", output)
            Assert.Contains("children of Example Ltd: Legal, Finance", output)
            Assert.Contains("children of Contracts: 2026-0001 Office lease", output)
            Assert.Contains("documents of 2026-0001 Office lease: Lease agreement, Floor plan", output)
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
    End Sub

    ''' <summary>second, an ordinary user without stored preferences, logs in: they are made for the screen and saved.</summary>
    <Fact>
    Public Sub LogIn_OfAUserWithoutStoredPreferencesOpensTheMainWindowAndSavesThem()
        Dim port = ServerStandIn.FreePort()
        Dim data = ServerStandIn.CopyData()
        Dim server = ServerStandIn.Start(port, data, ServerStandIn.LogTo("ExplorerTests.second.server.log"))
        Try
            Dim output = ExplorerTry.RunInOwnProcess(port, "explorer@second")
            Assert.Contains("user: second", output)
            Assert.Contains("documents of 2026-0001 Office lease: Lease agreement, Floor plan", output)
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
        Assert.Single(XDocument.Load(data).Root.Element("records").Elements("UserPreferences"), Function(p) CStr(p.Attribute("userId")) = "2")
    End Sub

    ''' <summary>
    ''' The daily mail, with the stand-in behind the licence (its DailyMail module): the root in the
    ''' organisation tree with the count of its documents; clicked, the daily mail explorer lists them and
    ''' shows the clicked one's details, and the ribbon offers properties and check out for it.
    ''' </summary>
    <Fact>
    Public Sub DailyMail_ListsItsDocumentsWithTheirCountAndDetails()
        Dim port = ServerStandIn.FreePort()
        Dim server = ServerStandIn.Start(port, ServerStandIn.CopyData(), ServerStandIn.LogTo("ExplorerTests.dailymail.server.log"), licenceXml:=LicenceXml())
        Try
            Dim output = ExplorerTry.RunInOwnProcess(port, "DailyMail")
            Assert.Contains("tree: Daily mail (2), Example Ltd, Recycle bin, Favourites", output)
            Assert.Contains("daily mail list: Offer from Nordic Print, Parking permit application", output)
            Assert.Contains("details: Offer from Nordic Print / Printing of the annual report, 500 copies", output)
            Assert.Contains("ribbon for Offer from Nordic Print: properties True, check out True", output)
            Assert.Contains("moved: documents of 2026-0002 Annual accounts: Balance sheet, Offer from Nordic Print", output)
            Assert.Matches("daily mail after the move: \S.* \(1\): Parking permit application\r?\n", output)
            Assert.Contains("checked out: Parking permit application.docx = Application for two parking spaces in the yard from January.", output)
            Assert.Contains("daily mail list after the check-out: Parking permit application" & vbLf, output.Replace(vbCr, ""))
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
    End Sub
End Class

''' <summary>
''' The daily mail on the client's screen, run by ExplorerTests in the client's process: its steps one
''' after another, done with the mouse as a user does, a line for each finding.
''' </summary>
Public Module DailyMailTry

    Public Sub Run(explorer As Form)
        Dim steps As New List(Of KeyValuePair(Of String, Action(Of Form))) From {
            New KeyValuePair(Of String, Action(Of Form))("ShowDailyMail", AddressOf ShowDailyMail),
            New KeyValuePair(Of String, Action(Of Form))("MoveIntoFile", AddressOf MoveIntoFile),
            New KeyValuePair(Of String, Action(Of Form))("CheckOut", AddressOf CheckOut)}
        For Each [step] In steps
            Try
                [step].Value.Invoke(explorer)
            Catch ex As Exception
                Console.WriteLine("{0} failed: {1}", [step].Key, ex)
            End Try
        Next
    End Sub

    ''' <summary>The tree's roots; the daily mail root clicked, its list; its first document clicked, its details and the ribbon's offer.</summary>
    Private Sub ShowDailyMail(explorer As Form)
        Console.WriteLine("tree: " & OnUi(explorer, Function() String.Join(", ", DocumentJobsTry.Tree(explorer).Nodes.Cast(Of DevComponents.AdvTree.Node)().Select(Function(n) n.Text))))
        Dim list = OpenDailyMail(explorer)
        Console.WriteLine("daily mail list: " & String.Join(", ", Items(list)))
        ClickItem(list, "Offer from Nordic Print")
        Dim details = CType(Member(list, "_DetailsPanel"), Control)
        Console.WriteLine("details: " & DocumentJobsTry.WaitForText(Function() OnUi(details, Function() If(details.Visible, details.Text, "")), "Offer from Nordic Print").Replace(Environment.NewLine, " / "))
        Dim properties = CType(Member(explorer, "PropertiesButtonItem"), DevComponents.DotNetBar.BaseItem)
        Dim checkOut = CType(Member(explorer, "CheckOutButtonItem"), DevComponents.DotNetBar.BaseItem)
        DocumentJobsTry.WaitUntil(Function() OnUi(explorer, Function() properties.Enabled AndAlso checkOut.Enabled), 10)
        Console.WriteLine("ribbon for Offer from Nordic Print: properties {0}, check out {1}", OnUi(explorer, Function() properties.Visible AndAlso properties.Enabled), OnUi(explorer, Function() checkOut.Visible AndAlso checkOut.Enabled))
    End Sub

    ''' <summary>In the daily mail list left by the move, a document's row clicked and Check out pressed: the copy it opens (its path and content, from the box Mono shows); the list after.</summary>
    Private Sub CheckOut(explorer As Form)
        Dim list = CType(Member(explorer, "DailyMailExplorer"), Control)
        ClickItem(list, "Parking permit application")
        DocumentJobsTry.Click(explorer, "CheckOutButtonItem")
        Console.WriteLine("checked out: " & DocumentJobsTry.WaitForText(AddressOf DocumentJobsTry.OpenedFiles, "Parking permit application"))
        DocumentJobsTry.WaitUntil(Function() Items(list).Count = 1, 10)
        Console.WriteLine("daily mail list after the check-out: " & String.Join(", ", Items(list)))
    End Sub

    ''' <summary>
    ''' A daily mail document cut from the list (its row clicked, Ctrl+X) and pasted on a file of the tree (its node
    ''' clicked, Ctrl+V): the file lists it; the daily mail root clicked again and Refresh pressed: its list and count.
    ''' </summary>
    Private Sub MoveIntoFile(explorer As Form)
        Dim list = OpenDailyMail(explorer)
        ClickItem(list, "Offer from Nordic Print")
        UserInput.Keys("ctrl+x")
        DocumentJobsTry.WaitUntil(Function() GartaNia.Functions.CopyCutPasteMoveOperations.CopyCutPasteCache.CopyCutPasteList.Count > 0, 10)
        DocumentJobsTry.SelectNode(explorer, "Example Ltd", "Finance", "2026-0002 Annual accounts")
        UserInput.Keys("ctrl+v")
        Dim box As Form = Nothing
        Dim filed = DocumentJobsTry.WaitForText(Function()
                                                    box = Application.OpenForms.Cast(Of Form)().ToList().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible)
                                                    Return If(box Is Nothing, DocumentJobsTry.GridItems(explorer), "message: " & DocumentJobsTry.FormText(box))
                                                End Function, "Offer from Nordic Print")
        Console.WriteLine("moved: " & filed)
        If box IsNot Nothing Then DocumentJobsTry.Answer(box, "OK")
        list = OpenDailyMail(explorer)
        DocumentJobsTry.Click(explorer, "RefreshButtonItem")
        Dim root = Function() OnUi(explorer, Function() DocumentJobsTry.Tree(explorer).Nodes(0).Text)
        DocumentJobsTry.WaitUntil(Function() Not root().EndsWith("(2)"), 10)
        Console.WriteLine("daily mail after the move: {0}: {1}", root(), String.Join(", ", Items(list)))
    End Sub

    ''' <summary>Clicks the daily mail root (its name starts with the daily mail's); the daily mail explorer once it shows its list.</summary>
    Public Function OpenDailyMail(explorer As Form) As Control
        Dim root = OnUi(explorer, Function() DocumentJobsTry.Tree(explorer).Nodes.Cast(Of DevComponents.AdvTree.Node)().First(Function(n) n.Text.StartsWith("Daily mail")))
        ScreenSteps.ClickNode(root)
        Dim list As Control = Nothing
        DocumentJobsTry.WaitUntil(Function() OnUi(explorer, Function()
                                                                list = CType(Member(explorer, "DailyMailExplorer"), Control)
                                                                Return list IsNot Nothing AndAlso list.Visible AndAlso Items(list).Any()
                                                            End Function))
        If list Is Nothing Then Throw New InvalidOperationException("no daily mail explorer")
        Return list
    End Function

    ''' <summary>
    ''' Clicks the row of the daily mail explorer named name and waits until it is selected; a click that
    ''' the grid let pass right after the list was shown (under Mono the first one often is) is made again,
    ''' as a user clicks again.
    ''' </summary>
    Public Sub ClickItem(list As Object, name As String)
        Dim grid = CType(Member(list, "MainGrid"), DataGridView)
        For attempt = 1 To 3
            ScreenSteps.ClickRow(grid, Items(list).IndexOf(name))
            DocumentJobsTry.WaitUntil(Function() OnUi(grid, Function() grid.SelectedRows.Count = 1 AndAlso CStr(list.GetOuItemByRowIndex(grid.SelectedRows(0).Index).ItemName) = name), 20)
            If OnUi(grid, Function() grid.SelectedRows.Count = 1) Then Exit For
        Next
    End Sub

    ''' <summary>The names of the rows the daily mail explorer lists.</summary>
    Public Function Items(list As Object) As List(Of String)
        Return OnUi(CType(list, Control), Function() Enumerable.Range(0, CInt(list.RowsCount)).Select(Function(i) CStr(list.GetOuItemByRowIndex(i).ItemName)).ToList())
    End Function
End Module

''' <summary>
''' The try of the client behind its licence checks, run by ExplorerTests in a process of its own: it
''' prints what the main window's own controls show, a line each, and ends the process.
''' </summary>
Public Module ExplorerTry

    Private ReadOnly ClientAssembly As Assembly = GetType(GartaNia.Client.ItemMoveHelper).Assembly
    Private ReadOnly Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    <STAThread>
    Public Function Main(args As String()) As Integer
        If args.Length < 2 Then Return 1
        If args(0) = "setup" Then Return InstallTry.Install(args(1))
        If args(0) = "addin" Then Return AddinTry.Run(args.Skip(1).ToArray())
        Dim url = $"http://127.0.0.1:{args(1)}/GartaNia/GartaNiaWebServer/Service.asmx"
        Dim settings = CType(ClientAssembly.GetType("GartaNia.Client.Settings", True).GetProperty("Default", Flags).GetValue(Nothing), Configuration.SettingsBase)
        settings("GartaNiaServer") = url
        settings("GartaNiaCustomServer") = url
        PutLicenceBehindTheChecks()
        Dim work As New Threading.Thread(Sub() Drive(args(0))) With {.IsBackground = True}
        work.Start()
        ClientAssembly.EntryPoint.Invoke(Nothing, New Object() {args.Skip(2).ToArray()})
        Return 0
    End Function

    ''' <summary>Starts this assembly with the job on the stand-in's port; what it printed.</summary>
    ''' <summary>Runs work on the UI thread of control and waits for it.</summary>
    Public Sub OnUi(control As Control, work As Action)
        control.Invoke(New MethodInvoker(Sub() work()))
    End Sub

    Public Function OnUi(Of T)(control As Control, work As Func(Of T)) As T
        Return CType(control.Invoke(work), T)
    End Function

    ''' <summary>A field or property of target by name (the designer's WithEvents fields are properties).</summary>
    Public Function Member(target As Object, name As String) As Object
        Dim type = target.GetType()
        While type IsNot Nothing
            Dim p = type.GetProperty(name, Flags Or BindingFlags.DeclaredOnly)
            If p IsNot Nothing Then Return p.GetValue(target)
            Dim f = type.GetField(name, Flags Or BindingFlags.DeclaredOnly)
            If f IsNot Nothing Then Return f.GetValue(target)
            type = type.BaseType
        End While
        Throw New MissingMemberException(target.GetType().Name, name)
    End Function

    Public Function RunInOwnProcess(port As Integer, job As String, ParamArray clientArguments As String()) As String
        ' A child that could not open the X display (another server's start on this shared machine) printed nothing: it starts once more.
        Dim output = RunOnce(port, job, clientArguments)
        Return If(output = "", RunOnce(port, job, clientArguments), output)
    End Function

    ''' <summary>A client run's time limit: the longest run (a part of the document jobs, some 240 seconds with client, screen and stand-in on one busy core) stays well inside it on a machine twice as slow.</summary>
    Private Const RunLimitSeconds As Integer = 600

    Private Function RunOnce(port As Integer, job As String, clientArguments As String()) As String
        Dim info As New ProcessStartInfo("mono", $"""{GetType(ExplorerTry).Assembly.Location}"" {job} {port}" & String.Concat(clientArguments.Select(Function(a) $" ""{a}"""))) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = Path.GetDirectoryName(GetType(ExplorerTry).Assembly.Location)}
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Using child = Process.Start(info)
            Dim output = child.StandardOutput.ReadToEndAsync()
            If Not child.WaitForExit(RunLimitSeconds * 1000) Then
                child.Kill()
                Return output.Result & $"(the run was ended by its {RunLimitSeconds}-second limit)" & vbLf
            End If
            Return output.Result
        End Using
    End Function

    ''' <summary>
    ''' The licence object a check would hand on (every module, five concurrent and five created
    ''' users), made from the licence's XML form by the License class's own constructor, in every
    ''' License field of a MyApplication class.
    ''' </summary>
    Private Sub PutLicenceBehindTheChecks()
        Dim licenceType = GetType(GartaNia.Fundamentals.Model.License.License)
        Dim licence = MakeLicence()
        Dim app = ClientAssembly.GetType("GartaNia.Client.My.MyProject", True).GetProperty("Application", Flags).GetValue(Nothing)
        For Each type In {ClientAssembly, GetType(GartaNia.Client.Common.MyApplication).Assembly}.SelectMany(Function(a) LoadableTypes(a)).Where(Function(t) t.Name = "MyApplication")
            For Each field In type.GetFields(Flags).Where(Function(f) f.FieldType Is licenceType AndAlso (f.IsStatic OrElse type.IsInstanceOfType(app)))
                field.SetValue(If(field.IsStatic, Nothing, app), licence)
            Next
        Next
    End Sub

    ''' <summary>The licence object (every module), made from the licence's XML form by the License class's own constructor.</summary>
    Friend Function MakeLicence() As GartaNia.Fundamentals.Model.License.License
        Dim make = GetType(GartaNia.Fundamentals.Model.License.License).GetConstructors(BindingFlags.Instance Or BindingFlags.NonPublic).First(Function(c) c.GetParameters().Length = 3)
        Return CType(make.Invoke(New Object() {LicenceXml(), Nothing, Nothing}), GartaNia.Fundamentals.Model.License.License)
    End Function

    ''' <summary>The licence's XML form: every module, five concurrent and five created users.</summary>
    Friend Function LicenceXml() As String
        Dim modules = String.Concat([Enum].GetValues(GetType(GartaNia.Fundamentals.Model.License.LicenseType)).Cast(Of Integer)().Distinct().Where(Function(id) id > 0).
            Select(Function(id) $"<module id=""{id}"" count=""{If(id <= 2, 5, 0)}"" isCountModule=""{(id <= 2).ToString().ToLowerInvariant()}"" />"))
        Return $"<installation><license name=""Test"" dataBase=""data.xml"" dataBaseServerName=""127.0.0.1"" licenseExpire=""2030-12-31""><modules>{modules}</modules></license></installation>"
    End Function

    Private Function LoadableTypes(assembly As Assembly) As IEnumerable(Of Type)
        Try
            Return assembly.GetTypes()
        Catch ex As ReflectionTypeLoadException
            Return ex.Types.Where(Function(t) t IsNot Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Answers the login form as a person does (account and password typed, OK clicked: demo/demo, or the
    ''' account after an @ in the job, its password the same; this process's Windows account signs on without the form),
    ''' then reads the main window; prints a line for each finding.
    ''' </summary>
    Private Sub Drive(job As String)
        Try
            Dim account = If(job.Contains("@"), job.Substring(job.IndexOf("@"c) + 1), "demo")
            job = job.Split("@"c)(0)
            If account <> Environment.UserName Then
                Dim login = WaitForForm("LoginForm")
                Dim accountBox = CType(login.GetType().GetField("_AccountTextBox", Flags).GetValue(login), TextBox)
                ' Typed once the box is shown and takes input.
                DocumentJobsTry.WaitUntil(Function() OnUi(login, Function() accountBox.Visible AndAlso accountBox.Enabled), 60)
                UserInput.WaitForInputTaken()
                UserInput.TypeInto(accountBox, account)
                UserInput.TypeInto(CType(login.GetType().GetField("_PasswordTextBox", Flags).GetValue(login), TextBox), account)
                UserInput.Press(CType(login.Invoke(New Func(Of Object)(Function() login.AcceptButton)), Button))
            End If
            Dim explorer = WaitForForm("GartaNiaExplorer")
            ' The next step reads the organisation tree once it is loaded and the window idle (its Shown handled).
            DocumentJobsTry.WaitUntil(Function() OnUi(explorer, Function() CType(explorer.GetType().GetProperty("OUTree", Flags).GetValue(explorer), DevComponents.AdvTree.AdvTree).Nodes.Count > 0), 60)
            UserInput.WaitForInputTaken()
            If job <> "explorer" Then
                ' Another test's job: the Run(explorer) of its module GartaNia.Tests.<job>Try.
                GetType(ExplorerTry).Assembly.GetType("GartaNia.Tests." & job & "Try", True).GetMethod("Run").Invoke(Nothing, New Object() {explorer})
                Exit Try
            End If
            Dim tree = CType(explorer.GetType().GetProperty("OUTree", Flags).GetValue(explorer), DevComponents.AdvTree.AdvTree)
            Dim root = CType(explorer.Invoke(New Func(Of Object)(Function() tree.Nodes(0))), DevComponents.AdvTree.Node)
            Console.WriteLine("user: " & CStr(explorer.Invoke(New Func(Of String)(Function() GartaNia.Client.Common.MyApplication.Provider.CurrentUser.Account))))
            Console.WriteLine("tree: " & root.Text)
            Dim legal = ShowChildren(explorer, root, "Legal")
            ShowChildren(explorer, ShowChildren(explorer, legal, "Contracts"), "2026-0001 Office lease")
            Dim file = DocumentJobsTry.SelectNode(explorer, "Example Ltd", "Legal", "Contracts", "2026-0001 Office lease")
            Console.WriteLine(DocumentJobsTry.WaitForText(Function() DocumentJobsTry.GridItems(explorer), "Floor plan"))
        Catch ex As Exception
            Console.WriteLine("failed: " & ex.ToString())
        End Try
        Console.Out.Flush()
        Environment.Exit(0)
    End Sub

    ''' <summary>Expands node in the tree, prints its children and returns the one named name.</summary>
    Public Function ShowChildren(explorer As Form, node As DevComponents.AdvTree.Node, name As String) As DevComponents.AdvTree.Node
        Dim children = CType(explorer.Invoke(New Func(Of List(Of DevComponents.AdvTree.Node))(Function()
                                                                                              node.Expand()
                                                                                              Return node.Nodes.Cast(Of DevComponents.AdvTree.Node)().ToList()
                                                                                          End Function)), List(Of DevComponents.AdvTree.Node))
        Console.WriteLine("children of {0}: {1}", node.Text, String.Join(", ", children.Select(Function(c) c.Text)))
        Return children.First(Function(c) c.Text = name)
    End Function

    ''' <summary>The open form of that class once it is shown; after three minutes the open forms are printed and the process ends.</summary>
    Public Function WaitForForm(typeName As String) As Form
        Dim stopAt = DateTime.Now.AddMinutes(3)
        While DateTime.Now < stopAt
            Dim found = Application.OpenForms.Cast(Of Form)().ToList().FirstOrDefault(Function(f) f.GetType().Name = typeName AndAlso f.Visible)
            If found IsNot Nothing Then Return found
            Threading.Thread.Sleep(500)
        End While
        Throw New TimeoutException($"No {typeName}; open: {String.Join(" | ", Application.OpenForms.Cast(Of Form)().Select(Function(f) f.GetType().Name & " " & f.Text & ": " & Texts(f)))}")
    End Function

    Public Function Texts(control As Control) As String
        Return String.Join(" / ", control.Controls.Cast(Of Control)().Select(Function(c) (c.Text & " " & Texts(c)).Trim()).Where(Function(t) t.Length > 0))
    End Function
End Module
