Imports System.IO
Imports System.Windows.Forms

' The client's address book (008, GartaNiaExplorer's address book tab) against the application-server
' stand-in, each job in a client process of its own behind the licence checks (ExplorerTry).
Public Class AddressBookTests

    <Fact>
    Public Sub AddressBook_ListsThePersonsCompaniesAndUsersWithTheirViews()
        Dim data = ServerStandIn.CopyData()
        Dim output = Run("AddressBookList", data)
        Assert.Contains("address book opened after a search fills the document area: True", output)
        Assert.Contains("contact types: Customers, Suppliers", output)
        Assert.Contains("contacts of Customers: Nordic Property A/S, Havn Shipping A/S, Karen Dahl, Anne Berg, Bo Holm", output)
        Assert.Contains("company view: Nordic Property A/S, Havn Shipping A/S" & vbLf, output)
        Assert.Contains("person view: Karen Dahl, Anne Berg, Bo Holm" & vbLf, output)
        Assert.Contains("users and groups: Demo User, Second User, Former Employee, Reception, Domain Users", output)
        Assert.Contains("members of Reception: Demo User" & vbLf, output)
        Assert.Contains("column views: @General_default, Contact details", output)
        Assert.Contains("column view: @General_PersonalColumnView (Contact details)", output)
        Dim relation = Records(data, "ExplorerViewUserRelation").Single()
        Assert.Equal({"1", "1", "1", "58"}, {"explorerViewId", "userId", "recordId", "nodeTypeId"}.Select(Function(a) CStr(relation.Attribute(a))))
    End Sub

    <Fact>
    Public Sub AddressBook_CreatesAPersonAndACompanyInTheirWindowsAndEditsTheCompany()
        Dim data = ServerStandIn.CopyData()
        Dim output = Run("AddressBookCreate", data)
        Assert.Contains("company without a name: @Validation_RequiredFieldsAreNotFilledOut", output)
        Assert.Contains("after edit: Nordic Property A/S, Havn Shipping & Logistics A/S, Nordlys Energi A/S, Karen Dahl, Anne Berg, Bo Holm, Carl Dahl", output)
        Dim company = Records(data, "Company").Single(Function(c) CStr(c.Attribute("displayName")) = "Nordlys Energi A/S")
        Assert.Equal({"12341234", "1", "N"}, {"cVR", "contactTypeId", "firstLetter"}.Select(Function(a) CStr(company.Attribute(a))))
        Dim person = Records(data, "Person").Single(Function(c) CStr(c.Attribute("displayName")) = "Carl Dahl")
        Assert.Equal({"Carl", "Dahl", "1"}, {"firstName", "lastName", "contactTypeId"}.Select(Function(a) CStr(person.Attribute(a))))
        Assert.Equal("Havn Shipping & Logistics A/S", CStr(Records(data, "Company").Single(Function(c) CStr(c.Attribute("contactId")) = "1").Attribute("displayName")))
        Assert.Equal(8, Records(data, "Company").Count + Records(data, "Person").Count)
    End Sub

    ''' <summary>
    ''' Karen Dahl no longer Nordic Property's primary person, Anne Berg detached from Havn Shipping A/S
    ''' and deleted, Bo Holm disabled, the company's vCard written.
    ''' </summary>
    <Fact>
    Public Sub AddressBook_DetachesDisablesAndDeletesContactsAndWritesAVCard()
        ' A contact's vCard button shows with the power features in Outlook (setting 904) on: in this test's copy of the data.
        Dim data = ServerStandIn.CopyData()
        Dim document = XDocument.Load(data)
        document.Root.Element("settings").Add(New XElement("Value", New XAttribute("setting", "904"), New XAttribute("value", "10017"), New XAttribute("userValue", "10017"), New XAttribute("allowUserSetting", "1")))
        document.Save(data)
        Dim output = Run("AddressBookContacts", data)
        Assert.Contains("after delete: Nordic Property A/S, Havn Shipping A/S, Karen Dahl, Bo Holm" & vbLf, output)
        Assert.Matches("vCard: BEGIN:VCARD .*FN:Havn Shipping A/S", output)
        Dim persons = Records(data, "Person")
        Assert.DoesNotContain(persons, Function(c) CStr(c.Attribute("displayName")) = "Anne Berg")
        Assert.Equal("1", CStr(persons.Single(Function(c) CStr(c.Attribute("displayName")) = "Bo Holm").Attribute("disabled")))
        Assert.Equal({"1801", "0"}, {"parentId", "isPrimary"}.Select(Function(a) CStr(persons.Single(Function(c) CStr(c.Attribute("displayName")) = "Karen Dahl").Attribute(a))))
    End Sub

    ''' <summary>Anne Berg (of Havn Shipping A/S, Customers) moved with the ribbon's move button to Lund Papir ApS of Suppliers.</summary>
    <Fact>
    Public Sub AddressBook_MovesAPersonToAnotherCompany()
        Dim data = ServerStandIn.CopyData()
        Dim output = Run("AddressBookMove", data)
        Assert.Contains("companies offered: Nordic Property A/S, Lund Papir ApS" & vbLf, output)
        Assert.Contains("contacts of Suppliers: Lund Papir ApS, Anne Berg" & vbLf, output)
        Dim person = Records(data, "Person").Single(Function(c) CStr(c.Attribute("displayName")) = "Anne Berg")
        Assert.Equal({"4", "2"}, {"parentId", "contactTypeId"}.Select(Function(a) CStr(person.Attribute(a))))
    End Sub

    ''' <summary>A local group created (first under a name in use: the client's message), a user added to it and removed; a user's vCard.</summary>
    <Fact>
    Public Sub AddressBook_CreatesALocalGroupAndAddsAndRemovesAMember()
        Dim data = ServerStandIn.CopyData()
        Dim output = Run("AddressBookGroups", data)
        Assert.Contains("group name in use: GartaNia: @General_AnItemWithThatNameAlreadyExist", output)
        Assert.Contains("groups of LocalGroup: Reception, Archive", output)
        Assert.Contains("members of Archive: Second User" & vbLf, output)
        Assert.Contains("after remove: " & vbLf, output)
        Assert.Matches("user vCard: BEGIN:VCARD .*FN:Demo User ORG:Example Ltd;Legal", output)
        Dim group = Records(data, "Group").Single(Function(g) CStr(g.Attribute("name")) = "Archive")
        Assert.Equal("1", CStr(group.Attribute("isLocal")))
        Assert.DoesNotContain(Records(data, "GroupMember"), Function(m) CStr(m.Attribute("groupId")) = CStr(group.Attribute("groupId")))
    End Sub

    ''' <summary>A group attached under a local group and detached again, shown, and deleted from the ribbon.</summary>
    <Fact>
    Public Sub AddressBook_AttachesDetachesAndDeletesAGroup()
        Dim data = ServerStandIn.CopyData()
        Dim output = Run("AddressBookGroupTree", data)
        Assert.Contains("groups offered: Domain Users, Archive" & vbLf, output)
        Assert.Contains("children of Reception: Archive" & vbLf, output)
        Assert.Contains("groups of LocalGroup: Reception, Archive" & vbLf, output)
        Assert.Contains("group properties: @General_Group: Reception  Demo User", output)
        Assert.Contains("delete enabled: True" & vbLf, output)
        Assert.Contains("after group delete: Reception" & vbLf, output)
        Assert.DoesNotContain(Records(data, "Group"), Function(g) CStr(g.Attribute("name")) = "Archive")
        Assert.Empty(Records(data, "GroupRelation"))
    End Sub

    ''' <summary>An AD group without members, selected by a user who may make groups but not delete them: its delete button stays off.</summary>
    <Fact>
    Public Sub AddressBook_KeepsDeleteOffForAGroupWithoutTheDeletePermission()
        ' In this test's own copy of the data: the roles without group delete (78503), and an AD group not in use.
        Dim data = ServerStandIn.CopyData()
        Dim document = XDocument.Load(data)
        document.Descendants("OrganizationalFunction").Where(Function(f) CStr(f.Attribute("functionId")) = "78503").Remove()
        document.Root.Element("records").Add(New XElement("Group", New XAttribute("groupId", "3"), New XAttribute("name", "Sales"), New XAttribute("description", ""), New XAttribute("notes", ""), New XAttribute("email", ""), New XAttribute("syncronizesource", "0"), New XAttribute("synchronizeflag", "0"), New XAttribute("sid", "S-1-5-21-1-1001"), New XAttribute("distinguishedname", "CN=Sales"), New XAttribute("disabled", "0"), New XAttribute("isLocal", "0"), New XAttribute("organizationalUnit", "0"), New XAttribute("securityGroup", "1"), New XAttribute("mailGroup", "0"), New XAttribute("departmentGroup", "0"), New XAttribute("departmentManagerId", "0")))
        document.Save(data)
        Dim output = Run("AddressBookGroupDelete", data)
        Assert.Contains("groups of ADGroup: Domain Users, Sales" & vbLf, output)
        Assert.Contains("delete enabled: False" & vbLf, output)
    End Sub

    ''' <summary>A (disabled) user of a group hidden with the ribbon's hide button.</summary>
    <Fact>
    Public Sub AddressBook_HidesAUser()
        ' Only disabled users may be hidden: in this test's own copy of the data the former employee is, a member of Reception.
        Dim data = ServerStandIn.CopyData()
        Dim document = XDocument.Load(data)
        document.Descendants("User").Single(Function(u) CStr(u.Attribute("account")) = "former").SetAttributeValue("disabled", "1")
        document.Root.Element("records").Add(New XElement("GroupMember", New XAttribute("groupId", "1"), New XAttribute("userId", "4")))
        document.Save(data)
        Assert.Contains("hide enabled: True", Run("AddressBookHideUser", data))
        Assert.Equal("1", CStr(XDocument.Load(data).Descendants("User").Single(Function(u) CStr(u.Attribute("account")) = "former").Attribute("hidden")))
    End Sub

    ''' <summary>A letter mailing list created (first under a name in use) and deleted; an entry of a list deleted.</summary>
    <Fact>
    Public Sub AddressBook_CreatesAndDeletesLetterMailingListsAndTheirEntries()
        Dim data = ServerStandIn.CopyData()
        Dim output = Run("AddressBookMailingLists", data)
        Assert.Contains("list name in use: GartaNia: @General_AnItemWithThatNameAlreadyExist", output)
        Assert.Contains("letter mailing lists: Christmas cards, Newsletter", output)
        Assert.Contains("entries of Christmas cards: Havn Shipping A/S" & vbLf, output)
        Assert.Contains("after entry delete: " & vbLf, output)
        Assert.Contains("after list delete: Christmas cards" & vbLf, output)
        Assert.Equal({"Christmas cards"}, Records(data, "LetterMailingList").Select(Function(l) CStr(l.Attribute("name"))))
        Assert.Empty(Records(data, "LetterMailingListEntry"))
    End Sub

    ''' <summary>
    ''' The register's settings (703-705) name its stand-in: an unknown number gets the client's
    ''' message; a known one offers the company and its production unit, and the company chosen is
    ''' saved with the register's address.
    ''' </summary>
    <Fact>
    Public Sub AddressBook_CreatesACompanyFromTheCvrRegister()
        Dim register = StartRegister()
        Try
            Dim data = DataWithRegister(register.Item2)
            Dim output = Run("AddressBookCvr", data)
            Assert.Contains("unknown number: @AddressBook_NoContactWasFound: @Adressbook_SearchFoundNoMatchingresults", output)
            Assert.Contains("register: Nordby Byg ApS, Havnegade 12B, 2 8000 Aarhus C Danmark | Nordby Byg Værksted, Industrivej 7 8200 Aarhus N Danmark", output)
            Assert.Contains("after import: Nordic Property A/S, Havn Shipping A/S, Nordby Byg ApS, Karen Dahl, Anne Berg, Bo Holm", output)
            Dim company = Records(data, "Company").Single(Function(c) CStr(c.Attribute("cVR")) = "11223344")
            Assert.Equal({"Nordby Byg ApS", "1"}, {"displayName", "contactTypeId"}.Select(Function(a) CStr(company.Attribute(a))))
            Dim address = company.Element("addresses").Elements().Single()
            Assert.Equal({"Havnegade 12B, 2", "8000", "Aarhus C"}, {"street", "zipCode", "city"}.Select(Function(a) CStr(address.Attribute(a))))
        Finally
            If Not register.Item1.HasExited Then register.Item1.Kill()
        End Try
    End Sub

    ''' <summary>
    ''' A company with production units makes several register calls in one process; each gets its
    ''' answer while the process keeps the framework's two connections to the register (the client
    ''' raises its own limit, other programs do not): 006 closes each response.
    ''' </summary>
    <Fact>
    Public Sub CvrRegister_AnswersEveryCallOfOneProcess()
        Dim register = StartRegister()
        Dim port = ServerStandIn.FreePort()
        Dim server = ServerStandIn.Start(port, DataWithRegister(register.Item2))
        Try
            Global.GartaNia.ApplicationContext.CreateWebServerApplicationContext("http://127.0.0.1:" & port, "http://127.0.0.1:" & port)
            Dim provider = Fundamentals.Model.Providers.WebService.Provider.Create(Fundamentals.Model.Session.WebServiceSession.Create())
            Fundamentals.Model.Settings.SharedProvider = provider
            Fundamentals.Model.Settings.AllSettings = Nothing
            Net.ServicePointManager.FindServicePoint(New Uri("http://127.0.0.1:" & register.Item2)).ConnectionLimit = 2
            Dim result As Gartania.CVRApi.CVRApiFunctions.RequestResult
            Dim call3 = Task.Run(Function() Gartania.CVRApi.CVRApiFunctions.GetContactListByCVR(provider, "11223344", result, True))
            Assert.True(call3.Wait(60000), "the register calls did not end")
            Assert.Equal(Gartania.CVRApi.CVRApiFunctions.RequestResult.Success, result)
            Assert.Equal(2, call3.Result.Count)
        Finally
            If Not server.HasExited Then server.Kill()
            If Not register.Item1.HasExited Then register.Item1.Kill()
        End Try
    End Sub

    ''' <summary>Starts the CVR register stand-in (user and password "cvr") on a free port.</summary>
    Private Shared Function StartRegister() As Tuple(Of Process, Integer)
        Dim port = ServerStandIn.FreePort()
        Dim register = Process.Start(New ProcessStartInfo("mono", $"""{Path.Combine(ServerStandIn.Folder, "..", "CVRRegister", "bin", "Debug", "CVRRegister.exe")}"" {port} cvr cvr") With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})
        Threading.Thread.Sleep(1500)
        Return Tuple.Create(register, port)
    End Function

    ''' <summary>A copy of the stand-in's data whose register settings (703-705) name the register on port.</summary>
    Private Shared Function DataWithRegister(port As Integer) As String
        Dim data = ServerStandIn.CopyData()
        Dim document = XDocument.Load(data)
        For Each setting In {Tuple.Create("703", "http://127.0.0.1:" & port), Tuple.Create("704", "cvr"), Tuple.Create("705", "cvr")}
            document.Root.Element("settings").Add(New XElement("Value", New XAttribute("setting", setting.Item1), New XAttribute("value", setting.Item2), New XAttribute("userValue", ""), New XAttribute("allowUserSetting", "0")))
        Next
        document.Save(data)
        Return data
    End Function

    ''' <summary>Runs the job in the client against a stand-in on data; what the client printed.</summary>
    Private Shared Function Run(job As String, data As String) As String
        Dim port = ServerStandIn.FreePort()
        Dim server = ServerStandIn.Start(port, data, ServerStandIn.LogTo("AddressBookTests.server.log"))
        Try
            Return ExplorerTry.RunInOwnProcess(port, job)
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
    End Function

    ''' <summary>The records of that element name in the stand-in's data file.</summary>
    Private Shared Function Records(data As String, name As String) As List(Of XElement)
        Return XDocument.Load(data).Root.Element("records").Elements(name).ToList()
    End Function
End Class

''' <summary>After a free-text search on the search tab, opens the address book tab (does its list fill the document area?) and prints its contact lists, the contacts of a list in both views, and the users and groups.</summary>
Public Module AddressBookListTry
    Public Sub Run(explorer As Form)
        DocumentJobsTry.Click(explorer, "SearchButtonItem")
        UserInput.TypeInto(CType(AddressBookTry.Member(AddressBookTry.Member(explorer, "SearchFilterFlowControl"), "_SearchTextBox"), Control), "lease")
        UserInput.Keys("Return")
        QuickSearchTry.WaitUntil(explorer, Function()
                                               Dim results As Object = AddressBookTry.Member(explorer, "SearchResults")
                                               Return If(results Is Nothing OrElse results.RowsCount = 0, Nothing, "found")
                                           End Function)
        AddressBookTry.Open(explorer)
        ' The list and the rows above it (the top panel's) take the area's whole height.
        Dim area = CType(AddressBookTry.Member(explorer, "DocumentAreaTableLayoutPanel"), TableLayoutPanel)
        Console.WriteLine("address book opened after a search fills the document area: " & AddressBookTry.OnUi(explorer, Function() AddressBookTry.Grid(explorer).Height + area.GetRowHeights().Take(3).Sum() >= area.ClientSize.Height - 10))
        AddressBookTry.SelectContactType(explorer, "Customers")
        AddressBookTry.PrintRows(explorer, "contacts of Customers")
        ' The column views of the list (the view button's menu); the one chosen is the user's view of the list.
        Dim viewButton = AddressBookTry.OnUi(explorer, Function() AddressBookTry.Grid(explorer).ABColumnViewButtonItem)
        UserInput.Press(viewButton)
        Dim views = AddressBookTry.OnUi(explorer, Function() viewButton.SubItems.Cast(Of DevComponents.DotNetBar.BaseItem)().ToList())
        Console.WriteLine("column views: " & String.Join(", ", views.Select(Function(v) v.Text)))
        UserInput.Press(views.First(Function(v) v.Text = "Contact details"))
        Threading.Thread.Sleep(1000)
        Console.WriteLine("column view: " & AddressBookTry.OnUi(explorer, Function() viewButton.Text))
        AddressBookTry.ShowView(explorer, "ShowCompanyButtonItem")
        AddressBookTry.PrintRows(explorer, "company view")
        AddressBookTry.ShowView(explorer, "ShowPersonButtonItem")
        AddressBookTry.PrintRows(explorer, "person view")
        AddressBookTry.SelectRoot(explorer, "AllUsers")
        AddressBookTry.PrintRows(explorer, "users and groups")
        AddressBookTry.SelectGroup(explorer, "LocalGroup", "Reception")
        AddressBookTry.PrintRows(explorer, "members of Reception")
    End Sub
End Module

''' <summary>
''' Creates a company (first without a name: the window says so and stays open) and a person in their
''' contact windows from the ribbon, then edits the company; prints the list after each.
''' </summary>
Public Module AddressBookCreateTry
    Public Sub Run(explorer As Form)
        AddressBookTry.Open(explorer)
        AddressBookTry.SelectContactType(explorer, "Customers")
        Dim window = AddressBookTry.OpenWindow(explorer, "ABCreateCompanyButtonItem")
        AddressBookTry.Save(window)
        Console.WriteLine("company without a name: " & AddressBookTry.OnUi(explorer, Function() AddressBookTry.FieldError(window, "_NameBox")))
        AddressBookTry.Fill(window, "_NameBox", "Nordlys Energi A/S", "_CvrBox", "12341234")
        AddressBookTry.SaveAndWaitClosed(window)
        window = AddressBookTry.OpenWindow(explorer, "ABCreatePersonButtonItem")
        AddressBookTry.Fill(window, "_FirstNameBox", "Carl", "_LastNameBox", "Dahl")
        AddressBookTry.SaveAndWaitClosed(window)
        AddressBookTry.PrintRows(explorer, "after create")
        AddressBookTry.SelectRow(explorer, "Havn Shipping A/S")
        window = AddressBookTry.OpenWindow(explorer, "ABPropertiesButtonItem")
        Console.WriteLine("edit window of: " & AddressBookTry.OnUi(explorer, Function() window.Text))
        AddressBookTry.Fill(window, "_NameBox", "Havn Shipping & Logistics A/S")
        AddressBookTry.SaveAndWaitClosed(window)
        AddressBookTry.PrintRows(explorer, "after edit")
    End Sub
End Module

''' <summary>
''' Creates a company from the CVR register (the register's settings point at its stand-in): first an
''' unknown number (the client's message), then a known one with production units; prints what the
''' register offered and the list after.
''' </summary>
Public Module AddressBookCvrTry
    Public Sub Run(explorer As Form)
        AddressBookTry.Open(explorer)
        AddressBookTry.SelectContactType(explorer, "Customers")
        Dim dialog = AddressBookTry.OpenWindow(explorer, "ABCreateCompanyFromCVRButtonItem", "CVRCompanyPickerDialog")
        AddressBookTry.Fill(dialog, "_CvrBox", "99999999")
        UserInput.Press(AddressBookTry.Field(dialog, "_SearchButton"))
        Console.WriteLine("unknown number: " & AnswerMessage())
        AddressBookTry.Fill(dialog, "_CvrBox", "11223344")
        UserInput.Press(AddressBookTry.Field(dialog, "_SearchButton"))
        Threading.Thread.Sleep(3000)
        Console.WriteLine("register: " & AddressBookTry.OnUi(explorer, Function() String.Join(" | ", CType(AddressBookTry.Field(dialog, "_FoundList"), ListBox).Items.Cast(Of Object)())))
        UserInput.Press(AddressBookTry.Field(dialog, "_OkButton"))
        AddressBookTry.WaitClosed(dialog)
        AddressBookTry.PrintRows(explorer, "after import")
    End Sub
End Module

''' <summary>Takes a primary person's mark away, detaches, disables and deletes contacts of Customers from the ribbon; opens a vCard.</summary>
Public Module AddressBookContactsTry
    Public Sub Run(explorer As Form)
        AddressBookTry.Open(explorer)
        AddressBookTry.SelectContactType(explorer, "Customers")
        For Each item In {"Karen Dahl", "ABPrimaryPersonButtonItem", "Anne Berg", "ABCreateDetachButtonItem", "Bo Holm", "ABEnableDisableContactButtonItem", "Anne Berg", "ABDeleteButtonItem"}
            If item.StartsWith("AB") Then AddressBookTry.Click(explorer, item) Else AddressBookTry.SelectRow(explorer, item)
        Next
        AddressBookTry.PrintRows(explorer, "after delete")
        AddressBookTry.SelectRow(explorer, "Havn Shipping A/S")
        ' The card is written to the temp folder, then opened; no program opens .vcf files here (the client's message).
        AddressBookTry.Click(explorer, "OpenVCardButtonItem")
        AnswerMessage()
        Console.WriteLine("vCard: " & String.Join(" ", File.ReadAllLines(Path.Combine(Path.GetTempPath(), "Havn Shipping A_S.vcf"))))
    End Sub
End Module

''' <summary>Selects Anne Berg in Customers, moves her with the ribbon's move button to the company picked; clicks Suppliers beside Customers and prints its list.</summary>
Public Module AddressBookMoveTry
    Public Sub Run(explorer As Form)
        AddressBookTry.Open(explorer)
        Dim customers = AddressBookTry.SelectContactType(explorer, "Customers")
        AddressBookTry.SelectRow(explorer, "Anne Berg")
        AddressBookTry.Pick(explorer, AddressBookTry.OpenWindow(explorer, "ABMoveButtonItem", "ContactPickerDialog"), "Lund Papir ApS", "companies offered")
        ' A user waits for the list to be shown again without her, then clicks Suppliers beside Customers: a
        ' second time where the first click only took the mouse back from the ribbon (Mono leaves it there
        ' after its button's window closed).
        WaitForRows(explorer, Function(names) Not names.Contains("Anne Berg"))
        Dim suppliers = AddressBookTry.OnUi(explorer, Function() customers.Parent.Nodes.Cast(Of DevComponents.AdvTree.Node)().First(Function(n) n.Text = "Suppliers"))
        ClickNode(suppliers)
        If AddressBookTry.OnUi(explorer, Function() AddressBookTry.Tree(explorer).SelectedNode IsNot suppliers) Then ClickNode(suppliers)
        WaitForRows(explorer, Function(names) names.Contains("Lund Papir ApS"))
        AddressBookTry.PrintRows(explorer, "contacts of Suppliers")
    End Sub

    Private Sub WaitForRows(explorer As Form, shown As Func(Of List(Of String), Boolean))
        For i = 1 To 40
            If shown(AddressBookTry.Rows(explorer).Select(AddressOf AddressBookTry.RowName).ToList()) Then Exit For
            Threading.Thread.Sleep(500)
        Next
    End Sub
End Module

''' <summary>Creates a local group (first under a name in use), adds a user to it and removes him, opens a user's vCard.</summary>
Public Module AddressBookGroupsTry
    Public Sub Run(explorer As Form)
        AddressBookTry.Open(explorer)
        AddressBookTry.SelectRoot(explorer, "LocalGroup")
        AddressBookTry.AskName(explorer, "ABCreateGroupButtonItem", "Reception")
        Console.WriteLine("group name in use: " & AnswerMessage())
        AddressBookTry.AskName(explorer, "ABCreateGroupButtonItem", "Archive")
        AddressBookTry.SelectGroup(explorer, "LocalGroup", "Archive")
        AddressBookTry.Pick(explorer, AddressBookTry.OpenWindow(explorer, "ABAddUserToGroupButtonItem", "ContactPickerDialog"), "Second User", "users offered")
        AddressBookTry.PrintRows(explorer, "members of Archive")
        ' A member selected in the list is removed from the group with the Delete button.
        AddressBookTry.SelectRow(explorer, "Second User")
        AddressBookTry.Click(explorer, "ABDeleteButtonItem")
        AddressBookTry.PrintRows(explorer, "after remove")
        AddressBookTry.SelectGroup(explorer, "LocalGroup", "Reception")
        AddressBookTry.SelectRow(explorer, "Demo User")
        AddressBookTry.Click(explorer, "ABUserOpenVCardButtonItem")
        AnswerMessage()
        Console.WriteLine("user vCard: " & String.Join(" ", File.ReadAllLines(Path.Combine(Path.GetTempPath(), "Demo User.vcf"))))
    End Sub
End Module

''' <summary>Attaches a new group under Reception from the ribbon, detaches it, shows Reception's properties, deletes the new group.</summary>
Public Module AddressBookGroupTreeTry
    Public Sub Run(explorer As Form)
        AddressBookTry.Open(explorer)
        AddressBookTry.SelectRoot(explorer, "LocalGroup")
        AddressBookTry.AskName(explorer, "ABCreateGroupButtonItem", "Archive")
        Dim reception = AddressBookTry.SelectGroup(explorer, "LocalGroup", "Reception")
        AddressBookTry.Pick(explorer, AddressBookTry.OpenWindow(explorer, "ABAttachGroupButtonItem", "ContactPickerDialog"), "Archive", "groups offered")
        reception = AddressBookTry.SelectGroup(explorer, "LocalGroup", "Reception")
        Dim archive = OpenChild(reception, "Archive")
        AddressBookTry.Click(explorer, "ABDetachGroupButtonItem")
        AddressBookTry.SelectGroup(explorer, "LocalGroup", "Reception")
        AddressBookTry.Click(explorer, "ABPropertiesButtonItem")
        Console.WriteLine("group properties: " & AnswerMessage().Replace(vbCrLf, " ").Replace(vbLf, " "))
        AddressBookTry.SelectGroup(explorer, "LocalGroup", "Archive")
        Console.WriteLine("delete enabled: " & AddressBookTry.OnUi(explorer, Function() CType(AddressBookTry.Member(explorer, "ABDeleteButtonItem"), DevComponents.DotNetBar.ButtonItem).Enabled))
        AddressBookTry.Click(explorer, "ABDeleteButtonItem")
        AddressBookTry.OnUi(explorer, Sub() Console.WriteLine("after group delete: " & String.Join(", ", AddressBookTry.Tree(explorer).GetLocalGroupRootNode().Nodes.Cast(Of DevComponents.AdvTree.Node)().Select(Function(n) n.Text))))
    End Sub
End Module

''' <summary>Selects the AD group Sales and prints whether the ribbon's delete button is on.</summary>
Public Module AddressBookGroupDeleteTry
    Public Sub Run(explorer As Form)
        AddressBookTry.Open(explorer)
        AddressBookTry.SelectGroup(explorer, "ADGroup", "Sales")
        Console.WriteLine("delete enabled: " & AddressBookTry.OnUi(explorer, Function() CType(AddressBookTry.Member(explorer, "ABDeleteButtonItem"), DevComponents.DotNetBar.ButtonItem).Enabled))
    End Sub
End Module

''' <summary>Selects Former Employee among Reception's members and clicks the ribbon's hide button.</summary>
Public Module AddressBookHideUserTry
    Public Sub Run(explorer As Form)
        AddressBookTry.Open(explorer)
        AddressBookTry.SelectGroup(explorer, "LocalGroup", "Reception")
        AddressBookTry.SelectRow(explorer, "Former Employee")
        Console.WriteLine("hide enabled: " & AddressBookTry.OnUi(explorer, Function() CType(AddressBookTry.Member(explorer, "ABHideUserButtonItem"), DevComponents.DotNetBar.ButtonItem).Enabled))
        AddressBookTry.Click(explorer, "ABHideUserButtonItem")
    End Sub
End Module

''' <summary>Creates a letter mailing list (first under a name in use), deletes an entry of a list and the new list.</summary>
Public Module AddressBookMailingListsTry
    Public Sub Run(explorer As Form)
        AddressBookTry.Open(explorer)
        AddressBookTry.SelectRoot(explorer, "LetterMailingLists")
        AddressBookTry.AskName(explorer, "AB_NewLetterMailingListButtonItem", "Christmas cards")
        Console.WriteLine("list name in use: " & AnswerMessage())
        AddressBookTry.AskName(explorer, "AB_NewLetterMailingListButtonItem", "Newsletter")
        AddressBookTry.SelectChild(explorer, "LetterMailingLists", "Christmas cards", "letter mailing lists")
        AddressBookTry.PrintRows(explorer, "entries of Christmas cards")
        ' The entry selected in the list is deleted with the Delete button.
        AddressBookTry.SelectRow(explorer, "Havn Shipping A/S")
        AddressBookTry.Click(explorer, "ABDeleteButtonItem")
        AddressBookTry.PrintRows(explorer, "after entry delete")
        AddressBookTry.SelectChild(explorer, "LetterMailingLists", "Newsletter", "letter mailing lists")
        AddressBookTry.Click(explorer, "ABDeleteButtonItem")
        Console.WriteLine("after list delete: " & AddressBookTry.OnUi(explorer, Function() String.Join(", ", AddressBookTry.Tree(explorer).GetLetterMailingListRootNode().Nodes.Cast(Of DevComponents.AdvTree.Node)().Select(Function(n) n.Text))))
    End Sub
End Module

''' <summary>What the address book jobs share: the tab opened, its tree, its grid, its windows; each press through UserInput.</summary>
Public NotInheritable Class AddressBookTry

    Public Shared Function Member(target As Object, name As String) As Object
        Return ExplorerTry.Member(target, name)
    End Function

    Public Shared Sub OnUi(explorer As Form, work As Action)
        explorer.Invoke(work)
    End Sub

    Public Shared Function OnUi(Of T)(explorer As Form, work As Func(Of T)) As T
        Return CType(explorer.Invoke(work), T)
    End Function

    Public Shared Function Tree(explorer As Form) As GartaNia.Client.UI.GartaniaTreeView.ContactTypeTreeView
        Return CType(Member(explorer, "ContactTree"), GartaNia.Client.UI.GartaniaTreeView.ContactTypeTreeView)
    End Function

    Public Shared Function Grid(explorer As Form) As GartaNia.Client.UserInterface.Contact.ContactGroupExplorer
        Return CType(Member(explorer, "ContactGroupExplorer"), GartaNia.Client.UserInterface.Contact.ContactGroupExplorer)
    End Function

    ''' <summary>Clicks the navigation pane's address book button; prints the roots of its tree.</summary>
    Public Shared Sub Open(explorer As Form)
        UserInput.Press(CType(Member(explorer, "AddressBookButtonItem"), DevComponents.DotNetBar.BaseItem))
        Threading.Thread.Sleep(2000)
        Console.WriteLine("address book roots: " & OnUi(explorer, Function() Tree(explorer).Nodes.Count))
    End Sub

    Private Shared Function Root(explorer As Form, kind As String) As DevComponents.AdvTree.Node
        Return OnUi(explorer, Function() Tree(explorer).Nodes.Cast(Of DevComponents.AdvTree.Node)().First(Function(n) Tree(explorer).GetTypeNode(n).ToString() = kind))
    End Function

    ''' <summary>Clicks the root of the kind (a CurrentTypeNode name) in the tree.</summary>
    Public Shared Function SelectRoot(explorer As Form, kind As String) As DevComponents.AdvTree.Node
        Dim node = Root(explorer, kind)
        ClickNode(node)
        Return node
    End Function

    ''' <summary>Expands the address book root, prints its contact lists and clicks the named one.</summary>
    Public Shared Function SelectContactType(explorer As Form, name As String) As DevComponents.AdvTree.Node
        Return SelectChild(explorer, "GartaNiaAddressBook", name, "contact types")
    End Function

    Public Shared Function SelectGroup(explorer As Form, rootKind As String, name As String) As DevComponents.AdvTree.Node
        Return SelectChild(explorer, rootKind, name, "groups of " & rootKind)
    End Function

    ''' <summary>Expands the root of the kind, prints its children under title and clicks the named one.</summary>
    Public Shared Function SelectChild(explorer As Form, rootKind As String, name As String, title As String) As DevComponents.AdvTree.Node
        Dim children = ExpandNode(Root(explorer, rootKind))
        Console.WriteLine("{0}: {1}", title, String.Join(", ", OnUi(explorer, Function() children.Select(Function(n) n.Text).ToList())))
        Dim child = OnUi(explorer, Function() children.First(Function(n) n.Text = name))
        ClickNode(child)
        Return child
    End Function

    ''' <summary>Clicks one of the explorer's view buttons (companies or persons).</summary>
    Public Shared Sub ShowView(explorer As Form, button As String)
        UserInput.Press(CType(Member(Grid(explorer), button), DevComponents.DotNetBar.BaseItem))
        Threading.Thread.Sleep(1000)
    End Sub

    ''' <summary>The rows of the explorer's grid, as it shows them.</summary>
    Public Shared Function Rows(explorer As Form) As List(Of Object)
        Return OnUi(explorer, Function() Grid(explorer).ContactItemListBindingSource.Cast(Of Object)().ToList())
    End Function

    ''' <summary>A row as the grid names it (an entry of a letter mailing list by its contact).</summary>
    Public Shared Function RowName(row As Object) As String
        Dim entry = TryCast(row, GartaNia.Client.UserInterface.Contact.LetterMailinigListEntryItem)
        Return If(entry Is Nothing, row.ToString(), entry.LetterMailinigListEntry.Contact.DisplayName)
    End Function

    Public Shared Sub PrintRows(explorer As Form, title As String)
        Console.WriteLine("{0}: {1}", title, String.Join(", ", Rows(explorer).Select(AddressOf RowName)))
    End Sub

    ''' <summary>Clicks the main window's ribbon button.</summary>
    Public Shared Sub Click(explorer As Form, button As String)
        UserInput.Press(CType(Member(explorer, button), DevComponents.DotNetBar.BaseItem))
        Threading.Thread.Sleep(1500)
    End Sub

    ''' <summary>Prints what the picker offers, clicks the named one and OK.</summary>
    Public Shared Sub Pick(explorer As Form, picker As Form, name As String, title As String)
        Dim list = CType(Member(picker, "_List"), ListBox)
        Dim names = OnUi(explorer, Function() list.Items.Cast(Of Object)().Select(Function(i) CStr(CallByName(i, "DisplayName", CallType.Get))).ToList())
        Console.WriteLine("{0}: {1}", title, String.Join(", ", names))
        Dim row = OnUi(explorer, Function() list.GetItemRectangle(names.IndexOf(name)))
        UserInput.ClickAt(list, New Drawing.Point(row.X + 20, row.Y + row.Height \ 2))
        UserInput.Press(CType(Member(picker, "_OkButton"), Button))
        WaitClosed(picker)
    End Sub

    ''' <summary>Clicks the ribbon button that asks for a name, types it and clicks OK.</summary>
    Public Shared Sub AskName(explorer As Form, button As String, name As String)
        Dim dialog = OpenWindow(explorer, button, "NameDialog")
        Fill(dialog, "_NameBox", name)
        UserInput.Press(CType(Member(dialog, "_OkButton"), Button))
        WaitClosed(dialog)
    End Sub

    ''' <summary>Clicks the grid's row of that name.</summary>
    Public Shared Sub SelectRow(explorer As Form, name As String)
        ClickRow(Grid(explorer).ItemsGridView, Rows(explorer).FindIndex(Function(r) RowName(r) = name))
    End Sub

    ''' <summary>Clicks the ribbon button (its click opens a modal window) and returns the window opened.</summary>
    Public Shared Function OpenWindow(explorer As Form, button As String, Optional windowType As String = "DocumentBaseHost") As Form
        UserInput.Press(CType(Member(explorer, button), DevComponents.DotNetBar.BaseItem))
        Dim window = ExplorerTry.WaitForForm(windowType)
        Threading.Thread.Sleep(1000)
        Return window
    End Function

    ''' <summary>The control of a field of the window's contents (a contact window's inner control, or the window).</summary>
    Public Shared Function Field(window As Form, name As String) As Control
        Dim holder As Object = If(TypeOf window Is GartaNia.Client.UserInterface.BaseClasses.DocumentBaseHost, CType(window, GartaNia.Client.UserInterface.BaseClasses.DocumentBaseHost).InnerControl, window)
        Return CType(Member(holder, name), Control)
    End Function

    ''' <summary>Types the values into the named fields (name, value, name, value ...).</summary>
    Public Shared Sub Fill(window As Form, ParamArray namesAndValues As String())
        For i = 0 To namesAndValues.Length - 1 Step 2
            UserInput.TypeInto(Field(window, namesAndValues(i)), namesAndValues(i + 1))
        Next
    End Sub

    ''' <summary>The error the window's error provider shows at the field.</summary>
    Public Shared Function FieldError(window As Form, name As String) As String
        Dim inner = CType(window, GartaNia.Client.UserInterface.BaseClasses.DocumentBaseHost).InnerControl
        Return CType(Member(inner, "DocumentBaseErrorProvider"), ErrorProvider).GetError(Field(window, name))
    End Function

    Public Shared Sub Save(window As Form)
        UserInput.Press(Field(window, "_SaveButton"))
        Threading.Thread.Sleep(1000)
    End Sub

    Public Shared Sub SaveAndWaitClosed(window As Form)
        Save(window)
        WaitClosed(window)
    End Sub

    Public Shared Sub WaitClosed(window As Form)
        For i = 1 To 100
            If window.IsDisposed OrElse Not window.Visible Then Exit For
            Threading.Thread.Sleep(200)
        Next
        Threading.Thread.Sleep(1000)
    End Sub
End Class
