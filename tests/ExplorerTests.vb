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
End Class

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
        Dim modules = String.Concat([Enum].GetValues(GetType(GartaNia.Fundamentals.Model.License.LicenseType)).Cast(Of Integer)().Distinct().Where(Function(id) id > 0).
            Select(Function(id) $"<module id=""{id}"" count=""{If(id <= 2, 5, 0)}"" isCountModule=""{(id <= 2).ToString().ToLowerInvariant()}"" />"))
        Dim xml = $"<installation><license name=""Test"" dataBase=""data.xml"" dataBaseServerName=""127.0.0.1"" licenseExpire=""2030-12-31""><modules>{modules}</modules></license></installation>"
        Dim make = GetType(GartaNia.Fundamentals.Model.License.License).GetConstructors(BindingFlags.Instance Or BindingFlags.NonPublic).First(Function(c) c.GetParameters().Length = 3)
        Return CType(make.Invoke(New Object() {xml, Nothing, Nothing}), GartaNia.Fundamentals.Model.License.License)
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
                Threading.Thread.Sleep(1000)
                UserInput.TypeInto(CType(login.GetType().GetField("_AccountTextBox", Flags).GetValue(login), TextBox), account)
                UserInput.TypeInto(CType(login.GetType().GetField("_PasswordTextBox", Flags).GetValue(login), TextBox), account)
                UserInput.Press(CType(login.Invoke(New Func(Of Object)(Function() login.AcceptButton)), Button))
            End If
            Dim explorer = WaitForForm("GartaNiaExplorer")
            Threading.Thread.Sleep(5000)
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
