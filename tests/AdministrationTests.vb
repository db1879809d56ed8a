' The client's administration panel and the current user's own forms, behind the licence
' checks, signed in as demo (an administrator in the stand-in's data): each test runs one job in the
' client's own process (ExplorerTry.RunInOwnProcess), working the main window's own buttons, and then
' reads what the job printed and what the stand-in saved in its data file.
Public Class AdministrationTests

    Private Shared Function RunJob(job As String, ByRef data As XDocument, Optional serverLines As List(Of String) = Nothing, Optional prepare As Action(Of XDocument) = Nothing) As String
        Dim port = ServerStandIn.FreePort()
        Dim dataFile = ServerStandIn.CopyData()
        If prepare IsNot Nothing Then
            Dim copy = XDocument.Load(dataFile)
            prepare(copy)
            copy.Save(dataFile)
        End If
        Dim log = ServerStandIn.LogTo("AdministrationTests.server.log")
        Dim server = ServerStandIn.Start(port, dataFile, Sub(line)
                                                             log(line)
                                                             If serverLines IsNot Nothing AndAlso line IsNot Nothing Then SyncLock serverLines : serverLines.Add(line) : End SyncLock
                                                         End Sub)
        Try
            Dim output = ExplorerTry.RunInOwnProcess(port, job)
            data = XDocument.Load(dataFile)
            Return output
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
    End Function

    Private Shared Function Records(data As XDocument, name As String) As IEnumerable(Of XElement)
        Return data.Root.Element("records").Elements(name)
    End Function

    <Fact>
    Public Sub SetUp_ListsUsersUnitsAndDocumentTypesSavesNewOnesAndRefusesAUserWithoutAccount()
        Dim data As XDocument = Nothing
        Dim output = RunJob("SetUp", data)
        Assert.Contains("users: demo | second | former", output)
        Assert.Contains("message: @General_FieldIsMandatory" & vbLf, output)
        Assert.Contains("users after save: demo | second | former | clerk", output)
        Assert.Contains("units after save: Example Ltd | Legal | Finance | Archive", output)
        Assert.Contains("document types after save: General document | Invoice", output)
        Dim clerk = data.Root.Element("users").Elements("account").Select(Function(a) a.Element("User")).Single(Function(u) CStr(u.Attribute("account")) = "clerk")
        Assert.Equal("New Clerk", CStr(clerk.Attribute("userName")))
        Dim archive = Records(data, "OrganizationalUnit").Single(Function(r) CStr(r.Attribute("name")) = "Archive")
        Assert.Equal("1", CStr(archive.Attribute("parentId")))
        Assert.Contains(data.Root.Element("nodes").Elements("OU"), Function(n) CStr(n.Attribute("name")) = "Archive" AndAlso CStr(n.Attribute("parent")) = "1")
        Assert.Contains(Records(data, "DocumentType"), Function(r) CStr(r.Attribute("name")) = "Invoice")
    End Sub

    <Fact>
    Public Sub Currencies_ListsTheStoredOnesRefusesOneWithoutACodeAndSavesItWithOne()
        Dim data As XDocument = Nothing
        Dim output = RunJob("Currencies", data)
        Assert.Contains("currencies: DKK Danish krone | EUR Euro", output)
        Assert.Contains("message: @General_FieldIsMandatory" & vbLf, output)
        Assert.Contains("currencies after save: DKK Danish krone | EUR Euro | SEK Swedish krona", output)
        Assert.Contains(Records(data, "Currency"), Function(r) CStr(r.Attribute("currencyCode")) = "SEK" AndAlso CStr(r.Attribute("currencyId")) = "3")
    End Sub
    <Fact>
    Public Sub Settings_ShowsATypedSettingWithoutStoredValueAndSavesTheValueTheUserGivesIt()
        Dim data As XDocument = Nothing
        Dim output = RunJob("Settings", data)
        Assert.Contains("CVR_User_Name: (empty)", output)
        Assert.Contains("CVR_User_Name after saving: registry-user", output)
        Dim stored = data.Root.Element("settings").Elements("Value").Single(Function(v) CStr(v.Attribute("setting")) = "704")
        Assert.Equal("registry-user", CStr(stored.Attribute("value")))
    End Sub
    <Fact>
    Public Sub Labels_ShowsTheTextsOfEachLabelAndSavesTheCustomTextTheUserGives()
        Dim data As XDocument = Nothing
        Dim output = RunJob("Labels", data)
        Assert.Contains("labels: @General_Currencies Valutaer | @Currency_CurrencyCode Valutakode", output)
        Assert.Contains("labels after save: @General_Currencies Valutaer Pengesorter | @Currency_CurrencyCode Valutakode", output)
        Dim label = Records(data, "Label").Single(Function(r) CStr(r.Attribute("alias")) = "@General_Currencies")
        Assert.Contains(label.Descendants("CustomLabelItem"), Function(i) CStr(i.Attribute("text")) = "Pengesorter" AndAlso CStr(i.Attribute("language")) = "1")
    End Sub

    <Fact>
    Public Sub MenusAndReports_ListTheirRecordsAndSaveWhatTheUserChangesOrAdds()
        Dim data As XDocument = Nothing
        Dim output = RunJob("MenusAndReports", data)
        Assert.Contains("menus: Document tools DocumentMenu | File tools FileMenu", output)
        Assert.Contains("document context menus after save: Document tools | Send to archive", output)
        Assert.Contains("file context menus: File tools", output)
        Assert.Contains("reports after save: Documents per file (monthly) True", output)
        Assert.Contains(Records(data, "UserDefinedMenu"), Function(r) CStr(r.Attribute("title")) = "Send to archive" AndAlso CStr(r.Attribute("type")) = "0")
        Assert.Contains(Records(data, "Report"), Function(r) CStr(r.Attribute("reportName")) = "Documents per file (monthly)")
    End Sub

    <Fact>
    Public Sub ConnectionsAndIntegrations_ListTheirRecordsAndSaveWhatTheUserChangesOrAdds()
        Dim data As XDocument = Nothing
        Dim output = RunJob("Integrations", data)
        Assert.Contains("database connections after save: Invoices 127.0.0.1 | Customers 127.0.0.1 | Archive db 127.0.0.1", output)
        Assert.Contains("message: @General_FieldIsMandatory" & vbLf, output)
        Assert.Contains("API applications after save: Intranet True | Portal True", output)
        Assert.Contains("webhooks after save: Document created http://127.0.0.1/hooks/new-document", output)
        Assert.Contains("archive mappings after save: Closed files | Old cases", output)
        Assert.Contains("search templates after save: Contracts of this year", output)
        Assert.Contains(Records(data, "DatabaseConnection"), Function(r) CStr(r.Attribute("name")) = "Archive db")
        Assert.False(String.IsNullOrEmpty(CStr(Records(data, "APIApplication").Single(Function(r) CStr(r.Attribute("name")) = "Portal").Attribute("apiKey"))))
        Assert.Contains(Records(data, "WebHook"), Function(r) CStr(r.Attribute("url")) = "http://127.0.0.1/hooks/new-document")
        Assert.Contains(Records(data, "CaseArchiveMapping"), Function(r) CStr(r.Attribute("name")) = "Old cases")
        Assert.Contains(Records(data, "SearchCriteria"), Function(r) CStr(r.Attribute("name")) = "Contracts of this year")
    End Sub

    <Fact>
    Public Sub ListWindows_CloseWithTheirCloseButton()
        Dim data As XDocument = Nothing
        Dim output = RunJob("CloseButton", data)
        Assert.Contains("log window open after Close: False", output)
        Assert.Contains("set-up window open after Close: False", output)
    End Sub

    ''' <summary>The client's log-out ends demo's session: the stand-in no longer counts it among the licence's signed-in users.</summary>
    <Fact>
    Public Sub LogOut_EndsTheSessionTheLicenceCounts()
        Dim data As XDocument = Nothing
        Dim output = RunJob("LogOut", data)
        Assert.Contains("others signed in before the log-out: 1" & vbLf, output)
        Assert.Contains("active users with second: 2" & vbLf, output)
        Assert.Contains("others signed in after the log-out: 0" & vbLf, output)
    End Sub

    <Fact>
    Public Sub LogsUsersAndLicence_ShowTheirRecordsUnblockAUserSignOutADeviceAndListTheLicencesModules()
        Dim data As XDocument = Nothing
        Dim output = RunJob("LogsAndUsers", data)
        Assert.Contains("log: Demo User Lease agreement", output)
        Assert.Contains("search log: Demo User lease 2", output)
        Assert.Contains("permission log: Demo User Demo User Case handler", output)
        Assert.Contains("blocked users: former", output)
        Assert.Contains("blocked users after save: " & vbLf, output)
        Assert.Contains("mobile devices: demo phone-demo", output)
        Assert.Contains("mobile devices after delete: " & vbLf, output)
        Assert.Contains("licence modules: Concurrent users 5 | External users 5 |", output)
        Assert.Equal("0", CStr(data.Root.Element("users").Elements("account").Select(Function(a) a.Element("User")).Single(Function(u) CStr(u.Attribute("account")) = "former").Attribute("blocked")).Replace("False", "0"))
    End Sub

    <Fact>
    Public Sub CurrentUser_SavesTheEmailAddressPictureAndHomeDirectoryTheBasicSettingsThenShow()
        Dim data As XDocument = Nothing
        Dim output = RunJob("CurrentUser", data)
        Assert.Contains("basic settings after e-mail: Demo User demo@example.org", output)
        Assert.Contains("basic settings picture after save: 72x72 of the saved picture", output)
        Assert.Contains("home directory form closed: True", output)
        Assert.Contains(Records(data, "EmailAddress"), Function(r) CStr(r.Attribute("address")) = "demo@example.org" AndAlso CStr(r.Attribute("tableId")) = "9" AndAlso CStr(r.Attribute("recordId")) = "1")
        Dim picture = Records(data, "LinkedPicture").Single(Function(r) CStr(r.Attribute("tableId")) = "9" AndAlso CStr(r.Attribute("recordId")) = "1")
        Assert.False(String.IsNullOrEmpty(CStr(picture.Attribute("thumbPicture"))))
        Assert.Equal("/tmp/demo-home", CStr(data.Root.Element("users").Elements("account").Select(Function(a) a.Element("User")).Single(Function(u) CStr(u.Attribute("account")) = "demo").Attribute("homeDirectory")))
    End Sub

    <Fact>
    Public Sub Templates_TreeListsTheFoldersAFolderItsTemplatesAndAFolderSavedThroughTheModelShows()
        Dim data As XDocument = Nothing
        Dim output = RunJob("Templates", data)
        Assert.Contains("children of @General_Templates: Letters" & vbLf, output)
        Assert.Contains("templates of Letters: Standard letter | Reminder", output)
        Assert.Contains("children of @General_Templates: Letters to customers | Contracts" & vbLf, output)
        Assert.Contains(Records(data, "TemplateFolder"), Function(r) CStr(r.Attribute("name")) = "Contracts" AndAlso CStr(r.Attribute("id")) = "2" AndAlso CStr(r.Attribute("parentId")) = "199")
        Assert.Contains(data.Root.Element("nodes").Elements("TemplateFolder"), Function(n) CStr(n.Attribute("name")) = "Letters to customers" AndAlso CStr(n.Attribute("nodeType")) = "210")
    End Sub

    ''' <summary>
    ''' The client's start (demo signed on as this process's Windows account, which runs the update check)
    ''' asks the stand-in where a newer client lies (ClientLocation), finds none and goes on; the active users, the
    ''' noise list editor, the property change rules and the diagnostics show the data and save the edits.
    ''' </summary>
    <Fact>
    Public Sub NoiseListRulesActiveUsersAndDiagnostics_ShowTheirDataAndSaveTheEditsAfterAStartThatAsksForTheClientLocation()
        Dim data As XDocument = Nothing
        Dim serverLines As New List(Of String)
        Dim output = RunJob("AdministrationWindows@" & Environment.UserName, data, serverLines,
                            Sub(copy) copy.Root.Element("users").Elements("account").Elements("User").Single(Function(u) CStr(u.Attribute("account")) = "demo").SetAttributeValue("account", Environment.UserName))
        Assert.Contains("ClientLocation -> (none)", serverLines)
        Assert.DoesNotContain(serverLines, Function(l) l.StartsWith("UNKNOWN METHOD"))
        Assert.Contains("active users: 1" & vbLf, output)
        Assert.Contains("noise words of documents: the and of to" & vbLf, output)
        Assert.Contains("noise words of documents opened again: the and of to a an" & vbLf, output)
        Assert.Contains("rules: Contract end date True" & vbLf, output)
        Assert.Contains("rules after save: Contract expiry date False" & vbLf, output)
        Assert.Contains("diagnostics: Database 0 | Activation 0 | GartaNia ", output)
        Assert.Contains("events of Database: Information Data file" & vbLf, output)
        Assert.Contains("events of Activation: Warning Licence key" & vbLf, output)
        Assert.Contains("events of GartaNia: Information Server version", output)
        Assert.Contains("events of DocumentStore: Information Document versions" & vbLf, output)
        Assert.Contains(Records(data, "DtSearchNoiseList"), Function(r) CStr(r.Attribute("tableId")) = "51" AndAlso CStr(r.Attribute("noiseList")) = "the and of to a an")
        Assert.Contains(Records(data, "PropertyChangeRule"), Function(r) CStr(r.Attribute("name")) = "Contract expiry date" AndAlso CStr(r.Attribute("propertyChangeRuleId")) = "1")
    End Sub

    ''' <summary>
    ''' The diagnostics' services stepped with Forward to the last and Back once: Forward is on again.
    ''' </summary>
    <Fact>
    Public Sub Diagnostics_ForwardIsOnAgainAfterAStepBackFromTheLastService()
        Dim data As XDocument = Nothing
        Dim output = RunJob("DiagnosticsSteps", data)
        Assert.Contains("forward after a step back: True" & vbLf, output)
    End Sub
End Class

''' <summary>
''' What the administration jobs share: the panel's buttons, the list windows' grids and buttons, and
''' the message box a job waits for. Everything on a form runs on its UI thread.
''' </summary>
Public Module AdministrationTry

    Private ReadOnly Flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic

    ''' <summary>
    ''' Clicks the administration panel's button; the panel lies on the administration tab of the start
    ''' button's backstage (the GartaNia tab), which is opened first when it is not shown.
    ''' </summary>
    Public Sub ClickPanelButton(explorer As Windows.Forms.Form, buttonName As String)
        Dim panel = CType(explorer.GetType().GetProperty("AdministrationPanel", Flags).GetValue(explorer), Windows.Forms.Control)
        Dim button = CType(panel.GetType().GetProperty(buttonName, Flags).GetValue(panel), DevComponents.DotNetBar.ButtonItem)
        If Not OnUi(explorer, Function() panel.Visible) Then
            UserInput.Press(CType(ExplorerTry.Member(explorer, "StartButton"), DevComponents.DotNetBar.BaseItem))
            DocumentJobsTry.WaitUntil(Function() OnUi(explorer, Function() panel.Visible))
        End If
        ' A button of a menu button's menu (the context-menu editors): the menu is opened first.
        If TypeOf button.Parent Is DevComponents.DotNetBar.ButtonItem Then
            UserInput.Press(button.Parent)
            DocumentJobsTry.WaitUntil(Function() OnUi(explorer, Function() CType(button.Parent, DevComponents.DotNetBar.ButtonItem).Expanded))
        End If
        UserInput.Press(button)
    End Sub

    Public Function Grid(form As Windows.Forms.Form) As Windows.Forms.DataGridView
        Return CType(form.GetType().GetField("Grid", Flags).GetValue(form), Windows.Forms.DataGridView)
    End Function

    ''' <summary>The values of the row's named cells, joined by a blank, a row each.</summary>
    Public Function Rows(form As Windows.Forms.Form, ParamArray columns As String()) As String
        Return OnUi(form, Function() String.Join(" | ", Enumerable.Range(0, Grid(form).Rows.Count).Select(Function(i) Grid(form).Rows(i)).
            Select(Function(r) String.Join(" ", columns.Select(Function(c) Convert.ToString(r.Cells(c).Value)))).ToArray()))
    End Function

    ''' <summary>
    ''' Clicks the named cell of the row and types value into it (Return ends the edit); a check box cell
    ''' is clicked when its value is not the one wanted.
    ''' </summary>
    Public Sub SetCell(form As Windows.Forms.Form, row As Integer, column As String, value As Object)
        Dim grid = AdministrationTry.Grid(form)
        Dim where = OnUi(form, Function()
                                   Dim cell = grid.GetCellDisplayRectangle(grid.Columns(column).Index, row, True)
                                   Return New Drawing.Point(cell.X + cell.Width \ 2, cell.Y + cell.Height \ 2)
                               End Function)
        If TypeOf value Is Boolean Then
            If OnUi(form, Function() Convert.ToBoolean(grid.Rows(row).Cells(column).Value)) <> CBool(value) Then UserInput.ClickAt(grid, where)
            Return
        End If
        ' The cell clicked a second time: after a message box the first click selects it without giving the grid the keyboard.
        For attempt = 1 To 2
            UserInput.ClickAt(grid, where)
            DocumentJobsTry.WaitUntil(Function() OnUi(form, Function() grid.CurrentCell IsNot Nothing AndAlso grid.CurrentCell.RowIndex = row AndAlso grid.CurrentCell.OwningColumn.Name = column), 10)
        Next
        UserInput.Keys("ctrl+a")
        UserInput.Type(CStr(value))
        UserInput.Keys("Return")
    End Sub

    ''' <summary>Clicks the form's button labelled text.</summary>
    Public Sub ClickButton(form As Windows.Forms.Form, text As String)
        PressButton(form, text)
    End Sub

    Public Function AllControls(control As Windows.Forms.Control) As IEnumerable(Of Windows.Forms.Control)
        Return control.Controls.Cast(Of Windows.Forms.Control)().SelectMany(Function(c) {c}.Concat(AllControls(c))).ToList()
    End Function

    ''' <summary>Waits for a message box, prints its text ("message: ...") and presses its button.</summary>
    Public Sub PrintMessage()
        Console.WriteLine("message: " & AnswerMessage().Split({": "}, 2, StringSplitOptions.None)(1))
    End Sub

    ''' <summary>
    ''' Waits until the work on the form's thread has run (the clicks posted before it are done) and,
    ''' for a list window, until its list shows (a window loads its list as it opens).
    ''' </summary>
    Public Sub Settle(form As Windows.Forms.Form)
        Dim stopAt = DateTime.Now.AddSeconds(15)
        Do
            OnUi(form, Sub() Windows.Forms.Application.DoEvents())
            Threading.Thread.Sleep(500)
        Loop While form.GetType().GetField("Grid", Flags) IsNot Nothing AndAlso OnUi(form, Function() Grid(form).Rows.Count) = 0 AndAlso DateTime.Now < stopAt
    End Sub
End Module

''' <summary>
''' Set-up: the administration window's users (a new user saved without an account is refused, then
''' saved with one), organisational units (a new unit under the first) and document types (a new one).
''' </summary>
Public Module SetUpTry
    Public Sub Run(explorer As Windows.Forms.Form)
        ClickPanelButton(explorer, "SetUpButtonItem")
        Dim window = ExplorerTry.WaitForForm("AdministrationExplorer")
        Dim users = ExplorerTry.WaitForForm("UsersForm")
        Settle(users)
        Console.WriteLine("users: " & Rows(users, "Account"))
        ClickButton(users, "@General_New")
        Settle(users)
        ClickButton(users, "@General_Save")
        PrintMessage()
        SetCell(users, 3, "Account", "clerk")
        SetCell(users, 3, "UserName", "New Clerk")
        ClickButton(users, "@General_Save")
        Settle(users)
        Console.WriteLine("users after save: " & Rows(users, "Account"))

        Dim tabs = CType(window.GetType().GetField("AdministrationTabControl", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public).GetValue(window), DevComponents.DotNetBar.TabControl)
        UserInput.Press(OnUi(window, Function() tabs.Tabs.Cast(Of DevComponents.DotNetBar.TabItem)().First(Function(t) t.Name = "OrganizationalUnits")))
        Dim units = ExplorerTry.WaitForForm("OrganizationalUnitsForm")
        Settle(units)
        ClickRow(Grid(units), 0)
        ClickButton(units, "@General_New")
        Settle(units)
        SetCell(units, 3, "Name", "Archive")
        ClickButton(units, "@General_Save")
        Settle(units)
        Console.WriteLine("units after save: " & Rows(units, "Name"))

        UserInput.Press(OnUi(window, Function() tabs.Tabs.Cast(Of DevComponents.DotNetBar.TabItem)().First(Function(t) t.Name = "DocumentTypes")))
        Dim types = ExplorerTry.WaitForForm("DocumentTypesForm")
        Settle(types)
        ClickButton(types, "@General_New")
        Settle(types)
        SetCell(types, 1, "Name", "Invoice")
        ClickButton(types, "@General_Save")
        Settle(types)
        Console.WriteLine("document types after save: " & Rows(types, "Name"))
    End Sub
End Module

''' <summary>The currency manager: a new currency saved without a code is refused, then saved with one.</summary>
Public Module CurrenciesTry
    Public Sub Run(explorer As Windows.Forms.Form)
        ClickPanelButton(explorer, "CurrencyManagerButtonItem")
        Dim form = ExplorerTry.WaitForForm("CurrencyManagerForm")
        Settle(form)
        Console.WriteLine("currencies: " & Rows(form, "CurrencyCode", "CurrencyName"))
        ClickButton(form, "@General_New")
        Settle(form)
        SetCell(form, 2, "CurrencyName", "Swedish krona")
        ClickButton(form, "@General_Save")
        PrintMessage()
        SetCell(form, 2, "CurrencyCode", "SEK")
        ClickButton(form, "@General_Save")
        Settle(form)
        Console.WriteLine("currencies after save: " & Rows(form, "CurrencyCode", "CurrencyName"))
    End Sub
End Module

''' <summary>
''' The settings window: the CVR register's account (704), stored nowhere, shows its type's default;
''' the value typed into it is saved, and shown again when the window is opened anew.
''' </summary>
Public Module SettingsTry
    Public Sub Run(explorer As Windows.Forms.Form)
        ClickPanelButton(explorer, "SettingsButtonItem")
        Dim form = ExplorerTry.WaitForForm("SettingExplorer")
        Settle(form)
        Console.WriteLine("CVR_User_Name: " & If(SettingValue(form), "(empty)"))
        Dim grid = CType(form.GetType().GetField("_Grid", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(form), Windows.Forms.DataGridView)
        ' The value cell of the setting's row clicked (scrolled to), the value typed, Return ends the edit.
        ' Paged down to the setting's row (the first row clicked, then Page Down until the row shows).
        ClickRow(grid, 0)
        For page = 1 To 200
            If OnUi(form, Function() SettingRow(grid).Displayed) Then Exit For
            UserInput.Keys("Next")
        Next
        Dim where = OnUi(form, Function()
                                   Dim row = SettingRow(grid)
                                   Dim cell = grid.GetCellDisplayRectangle(grid.Columns("Value").Index, row.Index, True)
                                   Return New Drawing.Point(cell.X + 20, cell.Y + cell.Height \ 2)
                               End Function)
        UserInput.ClickAt(grid, where)
        UserInput.Type("registry-user")
        UserInput.Keys("Return")
        Settle(form)
        Console.WriteLine("CVR_User_Name after saving: " & If(SettingValue(form), "(empty)"))
    End Sub

    Private Function SettingRow(grid As Windows.Forms.DataGridView) As Windows.Forms.DataGridViewRow
        Return Enumerable.Range(0, grid.Rows.Count).Select(Function(i) grid.Rows(i)).First(Function(r) CStr(r.Cells("Setting").Value) = "CVR_User_Name")
    End Function

    Private Function SettingValue(form As Windows.Forms.Form) As String
        Dim grid = CType(form.GetType().GetField("_Grid", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(form), Windows.Forms.DataGridView)
        Dim value = OnUi(form, Function() CStr(SettingRow(grid).Cells("Value").Value))
        Return If(String.IsNullOrEmpty(value), Nothing, value)
    End Function
End Module

''' <summary>The label editor: the custom text given to a label in the user's language is saved with the label.</summary>
Public Module LabelsTry
    Public Sub Run(explorer As Windows.Forms.Form)
        ClickPanelButton(explorer, "LabeEditButtonItem")
        Dim form = ExplorerTry.WaitForForm("LabelEditForm")
        Settle(form)
        Console.WriteLine("labels: " & Rows(form, "Alias", "OriginalText", "CustomText").Replace("  ", " ").Replace(" |", " |").TrimEnd())
        SetCell(form, 0, "CustomText", "Pengesorter")
        ClickButton(form, "@General_Save")
        Settle(form)
        Console.WriteLine("labels after save: " & Rows(form, "Alias", "OriginalText", "CustomText").Replace("  ", " ").TrimEnd())
    End Sub
End Module

''' <summary>The menu builder, the context-menu editors of documents and files and the report manager.</summary>
Public Module MenusAndReportsTry
    Public Sub Run(explorer As Windows.Forms.Form)
        ClickPanelButton(explorer, "MenuBuilderButtonItem")
        Dim form = ExplorerTry.WaitForForm("MenuBuilder")
        Settle(form)
        Console.WriteLine("menus: " & Rows(form, "Title", "Type"))
        PressButton(form, "@General_Close")

        ClickPanelButton(explorer, "DocumentContextMenuEditorButtonItem")
        form = ExplorerTry.WaitForForm("ContextMenuEditor")
        Settle(form)
        ClickButton(form, "@General_New")
        Settle(form)
        SetCell(form, 1, "Title", "Send to archive")
        ClickButton(form, "@General_Save")
        Settle(form)
        Console.WriteLine("document context menus after save: " & Rows(form, "Title"))
        PressButton(form, "@General_Close")

        ClickPanelButton(explorer, "FileContextMenuEditorButtonItem")
        form = ExplorerTry.WaitForForm("ContextMenuEditor")
        Settle(form)
        Console.WriteLine("file context menus: " & Rows(form, "Title"))
        PressButton(form, "@General_Close")

        ClickPanelButton(explorer, "ReportCenterButtonItem")
        form = ExplorerTry.WaitForForm("ReportManager")
        Settle(form)
        SetCell(form, 0, "ReportName", "Documents per file (monthly)")
        ClickButton(form, "@General_Save")
        Settle(form)
        Console.WriteLine("reports after save: " & Rows(form, "ReportName", "Active"))
    End Sub
End Module

''' <summary>Database connections (a new one without a name is refused), API applications, webhooks, archive mappings and search templates.</summary>
Public Module IntegrationsTry
    Public Sub Run(explorer As Windows.Forms.Form)
        ClickPanelButton(explorer, "DatabaseConnectionManagerButtonItem")
        Dim form = ExplorerTry.WaitForForm("DatabaseConnectionManagerForm")
        Settle(form)
        ClickButton(form, "@General_New")
        Settle(form)
        SetCell(form, 2, "Server", "127.0.0.1")
        ClickButton(form, "@General_Save")
        PrintMessage()
        SetCell(form, 2, "Name", "Archive db")
        ClickButton(form, "@General_Save")
        Settle(form)
        Console.WriteLine("database connections after save: " & Rows(form, "Name", "Server"))
        PressButton(form, "@General_Close")

        ClickPanelButton(explorer, "APIManagerButtonItem")
        form = ExplorerTry.WaitForForm("APIManagerForm")
        Settle(form)
        ClickButton(form, "@General_New")
        Settle(form)
        SetCell(form, 1, "Name", "Portal")
        SetCell(form, 1, "IsActive", True)
        ClickButton(form, "@General_Save")
        Settle(form)
        Console.WriteLine("API applications after save: " & Rows(form, "Name", "IsActive"))
        PressButton(form, "@General_Close")

        ClickPanelButton(explorer, "WebhooksManagerButtonItem")
        form = ExplorerTry.WaitForForm("WebhooksManagerForm")
        Settle(form)
        SetCell(form, 0, "Url", "http://127.0.0.1/hooks/new-document")
        ClickButton(form, "@General_Save")
        Settle(form)
        Console.WriteLine("webhooks after save: " & Rows(form, "Name", "Url"))
        PressButton(form, "@General_Close")

        ClickPanelButton(explorer, "ArchivingButtonItem")
        form = ExplorerTry.WaitForForm("ArchivingManagerForm")
        Settle(form)
        ClickButton(form, "@General_New")
        Settle(form)
        SetCell(form, 1, "Name", "Old cases")
        ClickButton(form, "@General_Save")
        Settle(form)
        Console.WriteLine("archive mappings after save: " & Rows(form, "Name"))
        PressButton(form, "@General_Close")

        ClickPanelButton(explorer, "SearchTemplateDesignerButtonItem")
        form = ExplorerTry.WaitForForm("SearchTemplateForm")
        Settle(form)
        SetCell(form, 0, "Name", "Contracts of this year")
        ClickButton(form, "@General_Save")
        Settle(form)
        Console.WriteLine("search templates after save: " & Rows(form, "Name"))
    End Sub
End Module

''' <summary>The action, search and permission logs, the blocked users (one unblocked), the mobile devices (one signed out) and the licence's modules.</summary>
Public Module LogsAndUsersTry
    Public Sub Run(explorer As Windows.Forms.Form)
        ClickPanelButton(explorer, "LogButtonItem")
        Dim form = ExplorerTry.WaitForForm("Log")
        Settle(form)
        Console.WriteLine("log: " & Rows(form, "PerformedBy_DisplayName", "ItemName"))
        PressButton(form, "@General_Close")

        ClickPanelButton(explorer, "SearchLogButtonItem")
        form = ExplorerTry.WaitForForm("SearchLog")
        Settle(form)
        Console.WriteLine("search log: " & Rows(form, "SearcherName", "Query", "NumberOfResults"))
        PressButton(form, "@General_Close")

        ClickPanelButton(explorer, "PermissionLogButtonItem")
        form = ExplorerTry.WaitForForm("PermissionLog")
        Settle(form)
        Console.WriteLine("permission log: " & Rows(form, "PerformedBy_DisplayName", "Name", "Role"))
        PressButton(form, "@General_Close")

        ClickPanelButton(explorer, "BlockedUsersButtonItem")
        form = ExplorerTry.WaitForForm("BlockedUsersForm")
        Settle(form)
        Console.WriteLine("blocked users: " & Rows(form, "Account"))
        SetCell(form, 0, "Blocked", False)
        ClickButton(form, "@General_Save")
        Settle(form)
        Console.WriteLine("blocked users after save: " & Rows(form, "Account"))
        PressButton(form, "@General_Close")

        ClickPanelButton(explorer, "ActiveMobileUsersButtonItem")
        form = ExplorerTry.WaitForForm("ActiveMobileUsers")
        Settle(form)
        Console.WriteLine("mobile devices: " & Rows(form, "UserName", "DeviceId"))
        ClickRow(Grid(form), 0)
        ClickButton(form, "@General_Delete")
        Settle(form)
        Console.WriteLine("mobile devices after delete: " & Rows(form, "UserName", "DeviceId"))
        PressButton(form, "@General_Close")

        ClickPanelButton(explorer, "ManageModulesButtonItem")
        ' No licence key was entered: the main window says so (its own message) before it shows the modules.
        PrintMessage()
        form = ExplorerTry.WaitForForm("LicenseModules")
        Settle(form)
        Console.WriteLine("licence modules: " & Rows(form, "Module", "Count"))
    End Sub
End Module

''' <summary>The log window and the set-up window (a list on each of its tabs), each closed with its Close button.</summary>
Public Module CloseButtonTry
    Public Sub Run(explorer As Windows.Forms.Form)
        ClickPanelButton(explorer, "LogButtonItem")
        Dim form = ExplorerTry.WaitForForm("Log")
        Settle(form)
        PressButton(form, "@General_Close")
        Console.WriteLine("log window open after Close: " & OnUi(explorer, Function() form.Visible))
        ClickPanelButton(explorer, "SetUpButtonItem")
        Dim window = ExplorerTry.WaitForForm("AdministrationExplorer")
        Dim users = ExplorerTry.WaitForForm("UsersForm")
        Settle(users)
        PressButton(users, "@General_Close")
        Console.WriteLine("set-up window open after Close: " & OnUi(explorer, Function() window.Visible))
    End Sub
End Module

''' <summary>
''' demo signs out with the user menu's switch-account item (confirmed); second, signed in meanwhile, asks
''' the stand-in how many other users are signed in, before and after; demo's active users window, before, counts them both.
''' </summary>
Public Module LogOutTry
    Public Sub Run(explorer As Windows.Forms.Form)
        Dim second = TabsTry.SignIn(0, "second", "second")
        Console.WriteLine("others signed in before the log-out: " & OthersSignedIn(second))
        ClickPanelButton(explorer, "ActiveUsersButtonItem")
        Dim form = ExplorerTry.WaitForForm("ActiveUsersForm")
        ' The window asks the stand-in for the count as it loads: its label shows it once the answer came.
        Dim count = Function() OnUi(form, Function() AllControls(form).OfType(Of Windows.Forms.Label)().First().Text)
        DocumentJobsTry.WaitUntil(Function() count() <> "")
        Console.WriteLine("active users with second: " & count())
        PressButton(form, "@General_Close")
        DocumentJobsTry.WaitClosed(form)
        Dim panel = CType(ExplorerTry.Member(explorer, "AdministrationPanel"), Windows.Forms.Control)
        UserInput.Press(CType(ExplorerTry.Member(explorer, "StartButton"), DevComponents.DotNetBar.BaseItem))
        DocumentJobsTry.WaitUntil(Function() Not OnUi(explorer, Function() panel.Visible))
        Dim user = CType(ExplorerTry.Member(explorer, "ButtonUserBasicSettings"), DevComponents.DotNetBar.ButtonItem)
        UserInput.Press(user)
        DocumentJobsTry.WaitUntil(Function() OnUi(explorer, Function() user.Expanded))
        UserInput.Press(CType(ExplorerTry.Member(explorer, "SwitchAccountLabelItem"), DevComponents.DotNetBar.BaseItem))
        AnswerMessage("Yes")
        ExplorerTry.WaitForForm("LoginForm")
        Console.WriteLine("others signed in after the log-out: " & OthersSignedIn(second))
    End Sub

    ''' <summary>The count of other signed-in users the stand-in gives second (second's credentials lent to the process meanwhile).</summary>
    Private Function OthersSignedIn(second As Global.GartaNia.Fundamentals.Model.Providers.WebService.Provider) As String
        Dim lent = Global.GartaNia.Fundamentals.Model.Provider.SharedOnlineProvider
        Global.GartaNia.Fundamentals.Model.Provider.SharedOnlineProvider = second
        Try
            Return Global.GartaNia.Fundamentals.Model.License.License.GetCountOtherActiveUsers(second, second.Session.Guid.ToString())
        Finally
            Global.GartaNia.Fundamentals.Model.Provider.SharedOnlineProvider = lent
        End Try
    End Function
End Module

''' <summary>
''' The current user's forms of the backstage: an e-mail address added as primary, a picture saved
''' (the picture box given one, as the file dialog would) and a new home directory; the basic
''' settings control shows the address and the picture's thumbnail afterwards.
''' </summary>
Public Module CurrentUserTry

    Private ReadOnly Flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic

    Private Function Member(Of T)(owner As Object, name As String) As T
        Return CType(owner.GetType().GetProperty(name, Flags).GetValue(owner), T)
    End Function

    ''' <summary>Clicks the item of the user's menu (the user's name at the top of the main window).</summary>
    Private Sub ClickItem(explorer As Windows.Forms.Form, name As String)
        Dim menu = Member(Of DevComponents.DotNetBar.BaseItem)(explorer, "ButtonUserBasicSettings")
        UserInput.Press(menu)
        DocumentJobsTry.WaitUntil(Function() OnUi(explorer, Function() menu.Expanded))
        UserInput.Press(Member(Of DevComponents.DotNetBar.BaseItem)(explorer, name))
    End Sub

    Public Sub Run(explorer As Windows.Forms.Form)
        Dim basic = OnUi(explorer, Function() CType(Member(Of DevComponents.DotNetBar.ControlContainerItem)(explorer, "BasicSettingsControlContainer").Control, Windows.Forms.Control))

        ClickItem(explorer, "EditEmailsLabelItem")
        Dim emails = ExplorerTry.WaitForForm("EditCurrentUserEmailsForm")
        Dim row = OnUi(emails, Function() AllControls(emails).OfType(Of Windows.Forms.Panel)().Last(Function(p) p.Controls.OfType(Of Windows.Forms.TextBox)().Any()))
        UserInput.TypeInto(OnUi(emails, Function() row.Controls.OfType(Of Windows.Forms.TextBox)().First()), "demo@example.org")
        UserInput.Press(OnUi(emails, Function() row.Controls.OfType(Of Windows.Forms.RadioButton)().First()))
        UserInput.Press(Member(Of DevComponents.DotNetBar.ButtonItem)(emails, "SaveButtonItem"))
        ' The form closes once saved (the main window takes clicks again), then the basic settings show the address.
        DocumentJobsTry.WaitClosed(emails)
        Console.WriteLine("basic settings after e-mail: " & DocumentJobsTry.WaitForText(Function() OnUi(explorer, Function() Member(Of Windows.Forms.Control)(basic, "UserNameLabel").Text & " " & Member(Of Windows.Forms.Control)(basic, "UserEmailLabel").Text), "demo@example.org"))

        ClickItem(explorer, "ChangeCurrrentUserImageLabelItem")
        Dim pictureForm = ExplorerTry.WaitForForm("EditCurrentUserPictureForm")
        Dim editor = Member(Of Windows.Forms.Control)(pictureForm, "LinkedPictureEditor")
        OnUi(pictureForm, Sub()
                              Dim shown As New Drawing.Bitmap(120, 90)
                              Using g = Drawing.Graphics.FromImage(shown)
                                  g.Clear(Drawing.Color.SteelBlue)
                              End Using
                              CType(editor.GetType().GetField("_PictureBox", Flags).GetValue(editor), Windows.Forms.PictureBox).Image = shown
                          End Sub)
        ClickButton(pictureForm, "@General_Save")
        DocumentJobsTry.WaitClosed(pictureForm)
        DocumentJobsTry.WaitUntil(Function() OnUi(explorer, Function() Member(Of Drawing.Bitmap)(basic, "ThumbImage_72x72")) IsNot Nothing)
        Dim thumb = OnUi(explorer, Function() Member(Of Drawing.Bitmap)(basic, "ThumbImage_72x72"))
        Console.WriteLine("basic settings picture after save: " & If(thumb Is Nothing, "none", $"{thumb.Width}x{thumb.Height} of the saved picture"))

        ClickItem(explorer, "EditHDLabelItem")
        Dim home = ExplorerTry.WaitForForm("EditCurrentUserHDForm")
        UserInput.TypeInto(Member(Of Windows.Forms.Control)(home, "NewHDTextBox"), "/tmp/demo-home")
        UserInput.Press(Member(Of DevComponents.DotNetBar.ButtonItem)(home, "SaveButtonItem"))
        DocumentJobsTry.WaitUntil(Function() Not OnUi(explorer, Function() home.Visible))
        Console.WriteLine("home directory form closed: " & Not OnUi(explorer, Function() home.Visible))
    End Sub
End Module

''' <summary>
''' The templates window: its tree lists the template folders under the templates' root, the selected
''' folder its templates; a folder renamed and one added through the model show in the tree loaded anew.
''' </summary>
Public Module TemplatesTry
    Public Sub Run(explorer As Windows.Forms.Form)
        ClickPanelButton(explorer, "TemplatesButtonItem")
        Dim form = CType(ExplorerTry.WaitForForm("TemplateExplorerForm"), GartaNia.Client.UserInterface.Forms.TemplateExplorerForm)
        Dim root = OnUi(form, Function() form.TemplateTree.Nodes(0))
        Dim letters = OpenChild(root, "Letters")
        Settle(form)
        Console.WriteLine("templates of Letters: " & OnUi(form, Function() String.Join(" | ", form.TemplateTreeExplorer.OUItemList.Select(Function(i) i.ItemName))))

        Dim provider = GartaNia.Client.Common.MyApplication.Provider
        Dim folder = GartaNia.Fundamentals.Model.TemplateFolder.LoadById(provider, 1)
        folder.Name = "Letters to customers"
        folder.Save()
        Dim added = GartaNia.Fundamentals.Model.TemplateFolder.Create(provider)
        added.Name = "Contracts"
        added.ParentId = 199
        added.ParentType = GartaNia.Fundamentals.Enums.NodeType.VirtualNode
        added.Save()
        OnUi(form, Sub() form.TemplateTree.LoadChildNodes(root))
        Console.WriteLine("children of {0}: {1}", root.Text, OnUi(form, Function() String.Join(" | ", root.Nodes.Cast(Of DevComponents.AdvTree.Node)().Select(Function(n) n.Text))))
    End Sub
End Module

''' <summary>
''' The administration panel's active users (demo alone), noise list editor (the documents'
''' noise words changed, saved and the editor opened again), property change rules (a rule renamed and
''' disabled) and diagnostics (its services, each rated by its events).
''' </summary>
Public Module AdministrationWindowsTry
    Public Sub Run(explorer As Windows.Forms.Form)
        ClickPanelButton(explorer, "ActiveUsersButtonItem")
        Dim form = ExplorerTry.WaitForForm("ActiveUsersForm")
        Console.WriteLine("active users: " & OnUi(form, Function() AllControls(form).OfType(Of Windows.Forms.Label)().First().Text))
        PressButton(form, "@General_Close")

        ClickPanelButton(explorer, "NoiseListButtonItem")
        form = ExplorerTry.WaitForForm("DtSearchNoiseListEditor")
        Dim words = CType(ExplorerTry.Member(form, "DocumentsTextBox"), Windows.Forms.Control)
        Console.WriteLine("noise words of documents: " & OnUi(form, Function() words.Text))
        UserInput.TypeInto(words, "the and of to a an")
        UserInput.Press(CType(ExplorerTry.Member(form, "SaveToolStripButton"), DevComponents.DotNetBar.BaseItem))
        AnswerMessage("Yes")
        UserInput.Press(CType(ExplorerTry.Member(form, "CloseToolStripButton"), DevComponents.DotNetBar.BaseItem))
        Settle(explorer)
        ClickPanelButton(explorer, "NoiseListButtonItem")
        form = ExplorerTry.WaitForForm("DtSearchNoiseListEditor")
        words = CType(ExplorerTry.Member(form, "DocumentsTextBox"), Windows.Forms.Control)
        Console.WriteLine("noise words of documents opened again: " & OnUi(form, Function() words.Text))
        UserInput.Press(CType(ExplorerTry.Member(form, "CloseToolStripButton"), DevComponents.DotNetBar.BaseItem))
        Settle(explorer)

        ClickPanelButton(explorer, "PropertyRuleManagerButtonItem")
        form = ExplorerTry.WaitForForm("PropertyChangeRuleForm")
        Settle(form)
        Console.WriteLine("rules: " & Rows(form, "Name", "Enabled"))
        SetCell(form, 0, "Name", "Contract expiry date")
        SetCell(form, 0, "Enabled", False)
        ClickButton(form, "@General_Save")
        Settle(form)
        Console.WriteLine("rules after save: " & Rows(form, "Name", "Enabled"))
        PressButton(form, "@General_Close")

        ClickPanelButton(explorer, "DiagnosticsButtonItem")
        form = ExplorerTry.WaitForForm("Diagnostics")
        Settle(form)
        UserInput.Press(CType(ExplorerTry.Member(form, "ServicesTabItem"), DevComponents.DotNetBar.TabItem))
        Settle(form)
        Dim services = CType(ExplorerTry.Member(form, "ServicesListView"), Windows.Forms.ListView)
        Console.WriteLine("diagnostics: " & OnUi(form, Function() String.Join(" | ", services.Items.Cast(Of Windows.Forms.ListViewItem)().Select(Function(i) i.Text & " " & i.ImageIndex))))
        ' Each service clicked in turn lists its events (type and name) below.
        Dim events = CType(ExplorerTry.Member(form, "EventsListView"), Windows.Forms.ListView)
        For index = 0 To OnUi(form, Function() services.Items.Count) - 1
            UserInput.ClickAt(services, OnUi(form, Function() services.Items(index).Bounds.Location + New Drawing.Size(20, 5)))
            Settle(form)
            Console.WriteLine("events of " & OnUi(form, Function() services.Items(index).Text & ": " & String.Join(" | ", events.Items.Cast(Of Windows.Forms.ListViewItem)().Select(Function(i) i.Text & " " & i.SubItems(1).Text))))
        Next
    End Sub
End Module

''' <summary>
''' The diagnostics' services: the last but one clicked, Forward steps to the last and Back one back.
''' </summary>
Public Module DiagnosticsStepsTry
    Public Sub Run(explorer As Windows.Forms.Form)
        ClickPanelButton(explorer, "DiagnosticsButtonItem")
        Dim form = ExplorerTry.WaitForForm("Diagnostics")
        Settle(form)
        UserInput.Press(CType(ExplorerTry.Member(form, "ServicesTabItem"), DevComponents.DotNetBar.TabItem))
        Settle(form)
        Dim services = CType(ExplorerTry.Member(form, "ServicesListView"), Windows.Forms.ListView)
        UserInput.ClickAt(services, OnUi(form, Function() services.Items(services.Items.Count - 2).Bounds.Location + New Drawing.Size(20, 5)))
        Settle(form)
        Dim forward = CType(ExplorerTry.Member(form, "ForwardButtonItem"), DevComponents.DotNetBar.BaseItem)
        UserInput.Press(forward)
        Settle(form)
        UserInput.Press(CType(ExplorerTry.Member(form, "BackButtonItem"), DevComponents.DotNetBar.BaseItem))
        Settle(form)
        Console.WriteLine("forward after a step back: " & OnUi(form, Function() forward.Enabled))
    End Sub
End Module
