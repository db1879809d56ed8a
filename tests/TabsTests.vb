Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports GartaNia.Fundamentals.Model

' The client's other ribbon tabs (issue 20) behind the licence checks: each test starts the
' application-server stand-in with a data file of its own, runs its job in the client's own process
' (ExplorerTry.RunInOwnProcess: the module <Job>Try works the main window as demo), and checks what
' the client printed and what the stand-in stored. Another user's part (second) goes through 009's
' model from the test.
Public Class TabsTests

    <Fact>
    Public Sub Tasks_ATaskOnADocumentAssignedToSecondIsInEachUsersListAndIsCompleted()
        Dim port = ServerStandIn.FreePort()
        Dim data = ServerStandIn.CopyData()
        Dim server = ServerStandIn.Start(port, data, ServerStandIn.LogTo("TabsTests.server.log"))
        Try
            Dim output = ExplorerTry.RunInOwnProcess(port, "Tasks")
            Assert.Contains("without a subject: @General_TaskSubjectMustBeFilledIn", output)
            Assert.Contains("tasks of demo: Check the figures (Balance sheet, assigned to 2)", output)
            Assert.DoesNotContain("failed", output)
            Dim secondsTasks = TabsTry.SignIn(port, "second", "second").Notification.LoadAllByType(Notification.Notification.NotificationType.TaskNotification,
                Notification.Notification.FilterType.AssignedToMe, 0, 0)
            Dim task = CType(Assert.Single(secondsTasks), Notification.TaskNotification)
            Assert.Equal("Check the figures", task.Subject)
            Assert.Equal(Notification.Notification.StatusType.Completed, task.Status)
            Assert.Equal(1002, task.ReferenceId)
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub Alerts_AnAlertSetOnADocumentFiresForItsUserAfterSecondChangesItAndIsCompleted()
        Dim port = ServerStandIn.FreePort()
        Dim data = ServerStandIn.CopyData()
        Dim server = ServerStandIn.Start(port, data, ServerStandIn.LogTo("TabsTests.server.log"))
        Try
            Dim output = ExplorerTry.RunInOwnProcess(port, "Alerts")
            Assert.Contains("new alerts of second: 0", output)
            Assert.Contains("alerts mark: 1", output)
            Assert.Contains("new alerts: Balance sheet: Task ""Sign the balance sheet"" added by Second User", output)
            Assert.Contains("active alerts after it is executed: 0", output)
            Assert.DoesNotContain("failed", output)
            Dim stored = XDocument.Load(data).Root.Element("records").Elements("AlertNotification").Single()
            Assert.NotNull(stored.Attribute("completed"))
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub Agenda_ACommitteeItsMeetingAndAnItemWithAnAttachedDocument()
        Dim port = ServerStandIn.FreePort()
        Dim data = ServerStandIn.CopyData()
        Dim server = ServerStandIn.Start(port, data, ServerStandIn.LogTo("TabsTests.server.log"))
        Try
            Dim output = ExplorerTry.RunInOwnProcess(port, "Agenda")
            Assert.Contains("committees: Finance committee", output)
            Assert.Contains("meeting without a date: @General_FieldIsMandatory", output)
            Assert.Contains("meetings of Finance committee: Board meeting", output)
            Assert.Contains("items of Board meeting: Approval of the accounts", output)
            Assert.Contains("attached to Approval of the accounts: Balance sheet (xlsx)", output)
            Assert.DoesNotContain("failed", output)
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
    End Sub
    <Fact>
    Public Sub OtherTabs_OpenBehindTheLicenceCheck()
        Dim port = ServerStandIn.FreePort()
        Dim server = ServerStandIn.Start(port, ServerStandIn.CopyData(), ServerStandIn.LogTo("TabsTests.server.log"))
        Try
            Dim output = ExplorerTry.RunInOwnProcess(port, "OtherTabs")
            For Each opened In {"JournalButtonItem: JournalRibbonTabItem", "MailListButtonItem: MailListRibbonTabItem", "EPButtonItem: EPRibbonTabItem",
                             "SigningButtonItem: SigningRibbonTabItem", "DigitalPostButtonItem: DigitalPostRibbonTabItem"}
                Assert.Contains(opened, output)
            Next
            Assert.Contains("shipments: Annual accounts 2025 (Balance sheet)", output)
            Assert.DoesNotContain("failed", output)
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
    End Sub
End Class

''' <summary>What the tries of the other tabs share: members by name, the forms a job opens.</summary>
Public Module TabsTry

    Private ReadOnly Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    ''' <summary>Calls the method name of target (private ones too) with args.</summary>
    Public Function CallMember(target As Object, name As String, ParamArray args As Object()) As Object
        Return target.GetType().GetMethods(Flags).First(Function(m) m.Name = name AndAlso m.GetParameters().Length = args.Length).Invoke(target, args)
    End Function

    ''' <summary>
    ''' The object form (a DocumentBaseHost) that the job opened modally, once shown, and its inner
    ''' control.
    ''' </summary>
    Public Function WaitForObjectForm(ByRef host As Form) As Control
        host = ExplorerTry.WaitForForm("DocumentBaseHost")
        Dim shown = host
        Return OnUi(host, Function() CType(Member(shown, "InnerControl"), Control))
    End Function

    ''' <summary>Clicks the button of control (its only one, or the one with text).</summary>
    Public Sub ClickChildButton(control As Control, Optional text As String = Nothing)
        OnUi(control.FindForm(), Sub() control.Controls.OfType(Of Button)().First(Function(b) text Is Nothing OrElse b.Text = text).PerformClick())
    End Sub

    ''' <summary>The main window's OU tree with the file under the finance department selected.</summary>
    Public Function SelectAnnualAccounts(explorer As Form) As DevComponents.AdvTree.AdvTree
        Dim tree = CType(Member(explorer, "OUTree"), DevComponents.AdvTree.AdvTree)
        Dim root = OnUi(explorer, Function() tree.Nodes(0))
        Dim finance = ExplorerTry.ShowChildren(explorer, root, "Finance")
        Dim file = ExplorerTry.ShowChildren(explorer, finance, "2026-0002 Annual accounts")
        OnUi(explorer, Sub() tree.SelectedNode = file)
        Threading.Thread.Sleep(3000)
        Return tree
    End Function

    ''' <summary>
    ''' A web-service provider signed in as account (in one session) against the stand-in on port, or
    ''' in the client's process against the client's server.
    ''' </summary>
    Public Function SignIn(port As Integer, account As String, password As String) As Providers.WebService.Provider
        Dim url = "http://127.0.0.1:" & port
        If Global.GartaNia.ApplicationContext.CurrentWebServer Is Nothing Then Global.GartaNia.ApplicationContext.CreateWebServerApplicationContext(url, url)
        Dim oneSession = Session.WebServiceSession.Create()
        Dim user = Users.User.LoadByPassword(Providers.WebService.Provider.Create(oneSession), account, password, "")
        Return Providers.WebService.Provider.Create(oneSession, user, account, password)
    End Function
End Module

''' <summary>
''' Tasks: demo makes a task on the document Balance sheet with the add-task button of a task type,
''' first without a subject (the form's own message), then assigned to second; the Tasks tab lists
''' it; demo opens it from the list and completes it.
''' </summary>
Public Module TasksTry
    Public Sub Run(explorer As Form)
        SelectAnnualAccounts(explorer)
        Dim grid = Member(explorer, "OUTreeExplorer")
        OnUi(explorer, Sub()
                           grid.SelectItem(1002, Global.GartaNia.Fundamentals.Enums.NodeType.Document)
                           grid.FocusGrid()
                       End Sub)
        Threading.Thread.Sleep(1000)
        Console.WriteLine("selected: " & OnUi(explorer, Function() CStr(Member(explorer, "OUItem").ItemName)))
        ' The button of a task type that RefreshTaskTypeButtons makes for AddTaskClick.
        Dim provider = Global.GartaNia.Client.Common.MyApplication.Provider
        Dim review = Notification.TaskType.LoadAll(provider).First(Function(t) t.Name = "Review")
        Dim button As New DevComponents.DotNetBar.ButtonItem With {.Tag = review, .Text = review.Name}
        explorer.BeginInvoke(New MethodInvoker(Sub() CallMember(explorer, "AddTaskClick", button, EventArgs.Empty)))
        Dim host As Form = Nothing
        Dim field = WaitForObjectForm(host)
        ClickChildButton(field)
        Console.WriteLine("without a subject: " & OnUi(host, Function() CType(Member(field, "DocumentBaseErrorProvider"), ErrorProvider).GetError(CType(Member(field, "_SubjectBox"), Control))))
        OnUi(host, Sub()
                       CType(Member(field, "_SubjectBox"), TextBox).Text = "Check the figures"
                       Dim assignedTo = CType(Member(field, "_AssignedToBox"), ComboBox)
                       assignedTo.SelectedItem = assignedTo.Items.OfType(Of Users.User)().First(Function(u) u.Account = "second")
                   End Sub)
        ClickChildButton(field)
        Threading.Thread.Sleep(2000)

        ' The Tasks tab lists demo's tasks; a double-click opens one, and demo completes it.
        OnUi(explorer, Sub() CType(Member(explorer, "TaskButtonItem"), DevComponents.DotNetBar.BaseItem).RaiseClick())
        Threading.Thread.Sleep(2000)
        Dim folder = Member(Member(explorer, "NotificationExplorer"), "NotificationFolderExplorer")
        Dim tasks = OnUi(explorer, Function() CType(Member(folder, "Items"), IEnumerable).Cast(Of Notification.TaskNotification)().ToList())
        Console.WriteLine("tasks of demo: " & String.Join(", ", tasks.Select(Function(t) $"{t.Subject} ({t.ReferenceTitle}, assigned to {t.AssignedToId})")))
        explorer.BeginInvoke(New MethodInvoker(Sub() CallMember(explorer, "NotificationExplorer_GridDoubleClick", Member(explorer, "NotificationExplorer"), tasks.First())))
        field = WaitForObjectForm(host)
        OnUi(host, Sub() CType(Member(field, "_StatusBox"), ComboBox).SelectedItem = Notification.Notification.StatusType.Completed)
        ClickChildButton(field)
        Threading.Thread.Sleep(2000)
    End Sub
End Module

''' <summary>
''' Alerts: demo sets an alert on the document Balance sheet, second adds a task to it; demo's main
''' window marks the new alert on the Tasks button, lists it in the bell's pop-up, and executes it
''' (AlertAction), which completes it.
''' </summary>
Public Module AlertsTry
    Public Sub Run(explorer As Form)
        ' demo sets an alert on the document Balance sheet; second adds a task to it.
        Dim provider = Global.GartaNia.Client.Common.MyApplication.Provider
        Dim alertOnDocument = Subscription.Subscription.Create(provider, 1002, Global.GartaNia.Fundamentals.Enums.TableId.Document)
        alertOnDocument.DocumentManagement = True
        alertOnDocument.Save()
        ' The client lends demo's credentials to every call of its process; second's lends its own meanwhile.
        Dim second = SignIn(0, "second", "second")
        Dim lent = Global.GartaNia.Fundamentals.Model.Provider.SharedOnlineProvider
        Global.GartaNia.Fundamentals.Model.Provider.SharedOnlineProvider = second
        Try
            Dim task = CType(Notification.Notification.Create(second, Notification.Notification.NotificationType.TaskNotification), Notification.TaskNotification)
            task.Subject = "Sign the balance sheet"
            task.ReferenceTableId = Global.GartaNia.Fundamentals.Enums.TableId.Document
            task.ReferenceId = 1002
            task.Save()
            Console.WriteLine("new alerts of second: " & Alert.Alert.GetNewAlertsCount(second))
        Finally
            Global.GartaNia.Fundamentals.Model.Provider.SharedOnlineProvider = lent
        End Try

        OnUi(explorer, Sub() CallMember(explorer, "ReloadAndUpdateAlertsInfo"))
        Console.WriteLine("alerts mark: " & OnUi(explorer, Function() CType(Member(explorer, "TaskButtonItem"), DevComponents.DotNetBar.ButtonItem).NotificationMarkText))
        ' The bell's pop-up lists the new alerts.
        Dim bell = CType(Member(explorer, "AlertNotificationsButtonItem"), DevComponents.DotNetBar.ButtonItem)
        Console.WriteLine("new alerts: " & OnUi(explorer, Function()
                                                              bell.Popup(New Drawing.Point(0, 0))
                                                              Dim shown = ExplorerTry.Texts(CType(Member(explorer, "AlertNotificationContainer"), Control))
                                                              bell.ClosePopup()
                                                              Return shown
                                                          End Function))
        Dim fired = Alert.Alert.LoadActive(provider, False, False).Single()
        Dim execute As New Global.GartaNia.Client.ActionModel.AlertAction With {
            .Job = Global.GartaNia.Fundamentals.Enums.Job.AlertExecute_10659005, .Id = fired.AlertId, .Type = Global.GartaNia.Fundamentals.Enums.NodeType.Alert}
        OnUi(explorer, Sub() Call New Global.GartaNia.Client.ActionModel.Action(execute).Execute())
        Console.WriteLine("active alerts after it is executed: " & Alert.Alert.LoadActive(provider, False, False).Count)
    End Sub
End Module

''' <summary>
''' Agenda: demo makes a committee in the agenda tree, a meeting of it (first without a date: the
''' form's own message), and an agenda item of the meeting with the document Balance sheet attached.
''' </summary>
Public Module AgendaTry
    Public Sub Run(explorer As Form)
        OnUi(explorer, Sub() CType(Member(explorer, "AgendaButtonItem"), DevComponents.DotNetBar.BaseItem).RaiseClick())
        Dim tree = CType(Member(explorer, "AgendaTree"), DevComponents.AdvTree.AdvTree)
        Dim root = OnUi(explorer, Function() tree.Nodes(0))
        OnUi(explorer, Sub() tree.SelectedNode = root)
        Dim host As Form = Nothing
        Dim field = StartJob(explorer, "AgendaCommitteeAddGartaNiaRibbonButton", host)
        OnUi(host, Sub() CType(Member(field, "_NameBox"), TextBox).Text = "Finance committee")
        ClickChildButton(field)
        Threading.Thread.Sleep(1000)
        Dim committee = ExplorerTry.ShowChildren(explorer, root, "Finance committee")
        Console.WriteLine("committees: " & committee.Text)

        OnUi(explorer, Sub() tree.SelectedNode = committee)
        field = StartJob(explorer, "AgendaMeetingCreateButtonItem", host)
        OnUi(host, Sub() CType(Member(field, "_TitleBox"), TextBox).Text = "Board meeting")
        ClickChildButton(field)
        Console.WriteLine("meeting without a date: " & OnUi(host, Function() CType(Member(field, "DocumentBaseErrorProvider"), ErrorProvider).GetError(CType(Member(field, "_StartPicker"), Control))))
        OnUi(host, Sub()
                       Dim start = CType(Member(field, "_StartPicker"), DateTimePicker)
                       start.Value = New Date(2027, 1, 14, 10, 0, 0)
                       start.Checked = True
                   End Sub)
        ClickChildButton(field)
        Threading.Thread.Sleep(1000)
        Dim agendaExplorer = Member(explorer, "AgendaExplorer")
        Console.WriteLine("meetings of Finance committee: " & OnUi(explorer, Function() String.Join(", ", CType(Member(Member(agendaExplorer, "_Meetings"), "Items"), IEnumerable).Cast(Of Agenda.AgendaMeeting)().Select(Function(m) m.Title))))

        Dim meeting = ExplorerTry.ShowChildren(explorer, committee, "Board meeting")
        OnUi(explorer, Sub() tree.SelectedNode = meeting)
        field = StartJob(explorer, "AgendaItemCreateButtonItem", host)
        OnUi(host, Sub() CType(Member(field, "_TitleBox"), TextBox).Text = "Approval of the accounts")
        ' Attach: the document is chosen in the tree of the picker.
        host.BeginInvoke(New MethodInvoker(Sub() CType(Member(field, "_AttachButton"), Button).PerformClick()))
        Dim picker = ExplorerTry.WaitForForm("NodeSelectForm")
        Threading.Thread.Sleep(1000)
        OnUi(picker, Sub()
                         Dim nodes = CType(Member(picker, "TreeControl"), TreeView).Nodes
                         Dim node As TreeNode = Nothing
                         For Each name In {"Example Ltd", "Finance", "2026-0002 Annual accounts", "Balance sheet"}
                             node = nodes.Cast(Of TreeNode)().First(Function(n) n.Text = name)
                             node.Expand()
                             nodes = node.Nodes
                         Next
                         CType(Member(picker, "TreeControl"), TreeView).SelectedNode = node
                         CType(Member(picker, "OKButton"), Button).PerformClick()
                     End Sub)
        Threading.Thread.Sleep(1000)
        ClickChildButton(field, Global.GartaNia.Client.Label.GetLabel("@General_Save"))
        Threading.Thread.Sleep(2000)
        Dim items = Member(agendaExplorer, "AgendaItemsExplorer")
        Console.WriteLine("items of Board meeting: " & OnUi(explorer, Function() String.Join(", ", Enumerable.Range(0, CInt(items.RowsCount)).Select(Function(i) CStr(items.GetOuItemByRowIndex(i).ItemName)))))
        Dim provider = Global.GartaNia.Client.Common.MyApplication.Provider
        Dim itemNode = Nodes.NodeBase.LoadTreeLevel(provider, meeting.Tag.Id, Global.GartaNia.Fundamentals.Enums.NodeType.AgendaMeeting, Global.GartaNia.Fundamentals.Enums.NodeType.Unknown, Global.GartaNia.Fundamentals.Enums.TreeType.AgendaTree, showDocuments:=True).Single()
        Dim attached = Agenda.AgendaAttachment.LoadByAgendaItemId(provider, CType(itemNode, Nodes.Document).AgendaItemId)
        Console.WriteLine("attached to " & itemNode.Name & ": " & String.Join(", ", attached.Select(Function(a) $"{a.DocumentTitle} ({a.Extension})")))
    End Sub

    ''' <summary>Clicks the ribbon button of explorer (its job opens a modal form); the form's inner control.</summary>
    Private Function StartJob(explorer As Form, button As String, ByRef host As Form) As Control
        explorer.BeginInvoke(New MethodInvoker(Sub() CType(Member(explorer, button), DevComponents.DotNetBar.BaseItem).RaiseClick()))
        Return WaitForObjectForm(host)
    End Function
End Module

''' <summary>
''' The journal, mail list, external publishing, signing and digital post tabs: each navigation
''' button opens its ribbon tab (the tab then checked is printed); the digital post tab lists demo's
''' shipments.
''' </summary>
Public Module OtherTabsTry
    Public Sub Run(explorer As Form)
        For Each button In {"JournalButtonItem", "MailListButtonItem", "EPButtonItem", "SigningButtonItem", "DigitalPostButtonItem"}
            Console.WriteLine(button & ": " & OnUi(explorer, Function()
                                                               CType(Member(explorer, button), DevComponents.DotNetBar.BaseItem).RaiseClick()
                                                               Return CType(CallMember(explorer, "GetCheckedTab"), DevComponents.DotNetBar.BaseItem).Name
                                                           End Function))
        Next
        Dim post = Member(explorer, "DigitalPostExplorer")
        Console.WriteLine("shipments: " & OnUi(explorer, Function() String.Join(", ", CType(Member(Member(post, "_Shipments"), "Items"), IEnumerable).Cast(Of DigitalPost.Shipment)().Select(Function(s) $"{s.MessageTitle} ({s.DocumentTitle})"))))
    End Sub
End Module
