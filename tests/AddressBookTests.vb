Imports System.IO
Imports System.Windows.Forms

' The client's address book (008, GartaNiaExplorer's address book tab) against the application-server
' stand-in, each job in a client process of its own behind the licence checks (ExplorerTry).
Public Class AddressBookTests

    <Fact>
    Public Sub AddressBook_ListsThePersonsCompaniesAndUsersWithTheirViews()
        Dim data = ServerStandIn.CopyData()
        Dim output = Run("AddressBookList", data)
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
    ''' Bo Holm attached to Havn Shipping A/S and made its primary person, Anne Berg detached from it
    ''' and deleted, Bo Holm disabled, the company's vCard written.
    ''' </summary>
    <Fact>
    Public Sub AddressBook_AttachesDetachesDisablesAndDeletesContactsAndWritesAVCard()
        Dim data = ServerStandIn.CopyData()
        Dim output = Run("AddressBookContacts", data)
        Assert.Contains("persons offered: Karen Dahl, Bo Holm", output)
        Assert.Contains("after delete: Nordic Property A/S, Havn Shipping A/S, Karen Dahl, Bo Holm" & vbLf, output)
        Assert.Matches("vCard: BEGIN:VCARD .*FN:Havn Shipping A/S", output)
        Dim persons = Records(data, "Person")
        Assert.DoesNotContain(persons, Function(c) CStr(c.Attribute("displayName")) = "Anne Berg")
        Dim bo = persons.Single(Function(c) CStr(c.Attribute("displayName")) = "Bo Holm")
        Assert.Equal({"1", "1", "1"}, {"parentId", "isPrimary", "disabled"}.Select(Function(a) CStr(bo.Attribute(a))))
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
        ' The address book editor may create and delete groups in this test's own copy of the data.
        Dim data = ServerStandIn.CopyData()
        Dim document = XDocument.Load(data)
        document.Root.Element("records").Elements("OrganizationalRole").Single(Function(r) CStr(r.Attribute("roleId")) = "3").Element("functions").Add(
            New XElement("OrganizationalFunction", New XAttribute("functionId", CInt(Fundamentals.Enums.Function.AB_Group_Create))),
            New XElement("OrganizationalFunction", New XAttribute("functionId", CInt(Fundamentals.Enums.Function.AB_Group_Delete))))
        document.Save(data)
        Dim output = Run("AddressBookGroupTree", data)
        Assert.Contains("groups offered: Domain Users, Archive" & vbLf, output)
        Assert.Contains("under Reception: Archive" & vbLf, output)
        Assert.Contains("groups of LocalGroup: Reception, Archive" & vbLf, output)
        Assert.Contains("group properties: @General_Group: Reception  Demo User", output)
        Assert.Contains("delete enabled: True" & vbLf, output)
        Assert.Contains("after group delete: Reception" & vbLf, output)
        Assert.DoesNotContain(Records(data, "Group"), Function(g) CStr(g.Attribute("name")) = "Archive")
        Assert.Empty(Records(data, "GroupRelation"))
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

''' <summary>Opens the address book tab and prints its contact lists, the contacts of a list in both views, and the users and groups.</summary>
Public Module AddressBookListTry
    Public Sub Run(explorer As Form)
        AddressBookTry.Open(explorer)
        AddressBookTry.SelectContactType(explorer, "Customers")
        AddressBookTry.PrintRows(explorer, "contacts of Customers")
        ' The column views of the list; the one chosen is the user's view of the list.
        Dim views = AddressBookTry.OnUi(explorer, Function() AddressBookTry.Grid(explorer).ABColumnViewButtonItem.SubItems.Cast(Of DevComponents.DotNetBar.BaseItem)().ToList())
        Console.WriteLine("column views: " & String.Join(", ", views.Select(Function(v) v.Text)))
        AddressBookTry.OnUi(explorer, Sub() views.First(Function(v) v.Text = "Contact details").RaiseClick())
        Console.WriteLine("column view: " & AddressBookTry.OnUi(explorer, Function() AddressBookTry.Grid(explorer).ABColumnViewButtonItem.Text))
        AddressBookTry.ShowView(explorer, "ShowCompanyButtonItem")
        AddressBookTry.PrintRows(explorer, "company view")
        AddressBookTry.ShowView(explorer, "ShowPersonButtonItem")
        AddressBookTry.PrintRows(explorer, "person view")
        AddressBookTry.SelectRoot(explorer, "AllUsers")
        AddressBookTry.PrintRows(explorer, "users and groups")
        Dim reception = AddressBookTry.SelectGroup(explorer, "LocalGroup", "Reception")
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
        AddressBookTry.Save(explorer, window)
        Console.WriteLine("company without a name: " & AddressBookTry.OnUi(explorer, Function() AddressBookTry.FieldError(window, "_NameBox")))
        AddressBookTry.Fill(explorer, window, "_NameBox", "Nordlys Energi A/S", "_CvrBox", "12341234")
        AddressBookTry.SaveAndWaitClosed(explorer, window)
        window = AddressBookTry.OpenWindow(explorer, "ABCreatePersonButtonItem")
        AddressBookTry.Fill(explorer, window, "_FirstNameBox", "Carl", "_LastNameBox", "Dahl")
        AddressBookTry.SaveAndWaitClosed(explorer, window)
        AddressBookTry.PrintRows(explorer, "after create")
        AddressBookTry.SelectRow(explorer, "Havn Shipping A/S")
        window = AddressBookTry.OpenWindow(explorer, "ABPropertiesButtonItem")
        Console.WriteLine("edit window of: " & AddressBookTry.OnUi(explorer, Function() window.Text))
        AddressBookTry.Fill(explorer, window, "_NameBox", "Havn Shipping & Logistics A/S")
        AddressBookTry.SaveAndWaitClosed(explorer, window)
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
        AddressBookTry.Fill(explorer, dialog, "_CvrBox", "99999999")
        dialog.BeginInvoke(New MethodInvoker(Sub() CType(AddressBookTry.Field(dialog, "_SearchButton"), Button).PerformClick()))
        Console.WriteLine("unknown number: " & AddressBookTry.CloseMessage(explorer))
        AddressBookTry.Fill(explorer, dialog, "_CvrBox", "11223344")
        AddressBookTry.OnUi(explorer, Sub() CType(AddressBookTry.Field(dialog, "_SearchButton"), Button).PerformClick())
        Console.WriteLine("register: " & AddressBookTry.OnUi(explorer, Function() String.Join(" | ", CType(AddressBookTry.Field(dialog, "_FoundList"), ListBox).Items.Cast(Of Object)())))
        AddressBookTry.OnUi(explorer, Sub() CType(AddressBookTry.Field(dialog, "_OkButton"), Button).PerformClick())
        AddressBookTry.WaitClosed(dialog)
        AddressBookTry.PrintRows(explorer, "after import")
    End Sub
End Module

''' <summary>Attaches, detaches, makes primary, disables and deletes contacts of Customers from the ribbon; opens a vCard.</summary>
Public Module AddressBookContactsTry
    Public Sub Run(explorer As Form)
        AddressBookTry.Open(explorer)
        AddressBookTry.SelectContactType(explorer, "Customers")
        AddressBookTry.SelectRow(explorer, "Havn Shipping A/S")
        AddressBookTry.Pick(explorer, AddressBookTry.OpenWindow(explorer, "AttachPersonButtonItem", "ContactPickerDialog"), "Bo Holm", "persons offered")
        For Each item In {"Bo Holm", "ABPrimaryPersonButtonItem", "Anne Berg", "ABCreateDetachButtonItem", "Bo Holm", "ABEnableDisableContactButtonItem", "Anne Berg", "ABDeleteButtonItem"}
            If item.StartsWith("AB") Then AddressBookTry.Click(explorer, item) Else AddressBookTry.SelectRow(explorer, item)
        Next
        AddressBookTry.PrintRows(explorer, "after delete")
        AddressBookTry.SelectRow(explorer, "Havn Shipping A/S")
        ' The card is written to the temp folder, then opened; no program opens .vcf files here (the client's message).
        explorer.BeginInvoke(New MethodInvoker(Sub() CType(AddressBookTry.Member(explorer, "OpenVCardButtonItem"), DevComponents.DotNetBar.ButtonItem).RaiseClick()))
        AddressBookTry.CloseMessage(explorer)
        Console.WriteLine("vCard: " & String.Join(" ", File.ReadAllLines(Path.Combine(Path.GetTempPath(), "Havn Shipping A_S.vcf"))))
    End Sub
End Module

''' <summary>Creates a local group (first under a name in use), adds a user to it and removes him, opens a user's vCard.</summary>
Public Module AddressBookGroupsTry
    Public Sub Run(explorer As Form)
        AddressBookTry.Open(explorer)
        AddressBookTry.SelectRoot(explorer, "LocalGroup")
        AddressBookTry.AskName(explorer, "ABCreateGroupButtonItem", "Reception")
        Console.WriteLine("group name in use: " & AddressBookTry.CloseMessage(explorer))
        AddressBookTry.AskName(explorer, "ABCreateGroupButtonItem", "Archive")
        AddressBookTry.SelectGroup(explorer, "LocalGroup", "Archive")
        AddressBookTry.OnUi(explorer, Sub() AddressBookTry.Tree(explorer).Focus())
        AddressBookTry.Pick(explorer, AddressBookTry.OpenWindow(explorer, "ABAddUserToGroupButtonItem", "ContactPickerDialog"), "Second User", "users offered")
        AddressBookTry.PrintRows(explorer, "members of Archive")
        AddressBookTry.SelectRow(explorer, "Second User")
        AddressBookTry.CallExplorer(explorer, "RemoveUserFromGroup")
        AddressBookTry.PrintRows(explorer, "after remove")
        AddressBookTry.SelectGroup(explorer, "LocalGroup", "Reception")
        AddressBookTry.SelectRow(explorer, "Demo User")
        explorer.BeginInvoke(New MethodInvoker(Sub() CType(AddressBookTry.Member(explorer, "ABUserOpenVCardButtonItem"), DevComponents.DotNetBar.ButtonItem).RaiseClick()))
        AddressBookTry.CloseMessage(explorer)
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
        AddressBookTry.OnUi(explorer, Sub() AddressBookTry.Tree(explorer).Focus())
        AddressBookTry.Pick(explorer, AddressBookTry.OpenWindow(explorer, "ABAttachGroupButtonItem", "ContactPickerDialog"), "Archive", "groups offered")
        reception = AddressBookTry.SelectGroup(explorer, "LocalGroup", "Reception")
        AddressBookTry.OnUi(explorer, Sub()
                                          reception.Expand()
                                          Console.WriteLine("under Reception: " & String.Join(", ", reception.Nodes.Cast(Of DevComponents.AdvTree.Node)().Select(Function(n) n.Text)))
                                          AddressBookTry.Tree(explorer).SelectedNode = reception.Nodes.Cast(Of DevComponents.AdvTree.Node)().First(Function(n) n.Text = "Archive")
                                          AddressBookTry.Tree(explorer).Focus()
                                      End Sub)
        AddressBookTry.Click(explorer, "ABDetachGroupButtonItem")
        AddressBookTry.SelectGroup(explorer, "LocalGroup", "Reception")
        AddressBookTry.OnUi(explorer, Sub() AddressBookTry.Tree(explorer).Focus())
        explorer.BeginInvoke(New MethodInvoker(Sub() CType(AddressBookTry.Member(explorer, "ABPropertiesButtonItem"), DevComponents.DotNetBar.ButtonItem).RaiseClick()))
        Console.WriteLine("group properties: " & AddressBookTry.CloseMessage(explorer).Replace(vbCrLf, " ").Replace(vbLf, " "))
        AddressBookTry.SelectGroup(explorer, "LocalGroup", "Archive")
        AddressBookTry.OnUi(explorer, Sub() AddressBookTry.Tree(explorer).Focus())
        Console.WriteLine("delete enabled: " & AddressBookTry.OnUi(explorer, Function() CType(AddressBookTry.Member(explorer, "ABDeleteButtonItem"), DevComponents.DotNetBar.ButtonItem).Enabled))
        AddressBookTry.Click(explorer, "ABDeleteButtonItem")
        AddressBookTry.OnUi(explorer, Sub() Console.WriteLine("after group delete: " & String.Join(", ", AddressBookTry.Tree(explorer).Nodes.Cast(Of DevComponents.AdvTree.Node)().First(Function(n) AddressBookTry.Tree(explorer).GetTypeNode(n).ToString() = "LocalGroup").Nodes.Cast(Of DevComponents.AdvTree.Node)().Select(Function(n) n.Text))))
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
        Console.WriteLine("list name in use: " & AddressBookTry.CloseMessage(explorer))
        AddressBookTry.AskName(explorer, "AB_NewLetterMailingListButtonItem", "Newsletter")
        AddressBookTry.SelectChild(explorer, "LetterMailingLists", "Christmas cards", "letter mailing lists")
        AddressBookTry.PrintRows(explorer, "entries of Christmas cards")
        AddressBookTry.SelectRow(explorer, "Havn Shipping A/S")
        AddressBookTry.CallExplorer(explorer, "DeleteLetterMailingListEntry")
        AddressBookTry.PrintRows(explorer, "after entry delete")
        AddressBookTry.SelectChild(explorer, "LetterMailingLists", "Newsletter", "letter mailing lists")
        AddressBookTry.OnUi(explorer, Sub() AddressBookTry.Tree(explorer).Focus())
        AddressBookTry.Click(explorer, "ABDeleteButtonItem")
        Console.WriteLine("after list delete: " & AddressBookTry.OnUi(explorer, Function() String.Join(", ", AddressBookTry.Tree(explorer).GetLetterMailingListRootNode().Nodes.Cast(Of DevComponents.AdvTree.Node)().Select(Function(n) n.Text))))
    End Sub
End Module

''' <summary>What the address book jobs share: the tab opened, its tree, its grid.</summary>
Public NotInheritable Class AddressBookTry
    Private Shared ReadOnly Flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic

    Public Shared Function Member(target As Object, name As String) As Object
        Dim type = target.GetType()
        While type IsNot Nothing
            Dim p = type.GetProperty(name, Flags Or Reflection.BindingFlags.DeclaredOnly)
            If p IsNot Nothing Then Return p.GetValue(target)
            Dim f = type.GetField(name, Flags Or Reflection.BindingFlags.DeclaredOnly)
            If f IsNot Nothing Then Return f.GetValue(target)
            type = type.BaseType
        End While
        Throw New MissingMemberException(target.GetType().Name, name)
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
        OnUi(explorer, Sub() CType(Member(explorer, "AddressBookButtonItem"), DevComponents.DotNetBar.ButtonItem).RaiseClick())
        Threading.Thread.Sleep(1000)
        Console.WriteLine("address book roots: " & OnUi(explorer, Function() Tree(explorer).Nodes.Count))
    End Sub

    ''' <summary>Selects the root of the kind (a CurrentTypeNode name) in the tree.</summary>
    Public Shared Function SelectRoot(explorer As Form, kind As String) As DevComponents.AdvTree.Node
        Return OnUi(explorer, Function()
                                  Dim t = Tree(explorer)
                                  Dim root = t.Nodes.Cast(Of DevComponents.AdvTree.Node)().First(Function(n) t.GetTypeNode(n).ToString() = kind)
                                  t.SelectedNode = root
                                  Return root
                              End Function)
    End Function

    ''' <summary>Expands the address book root, prints its contact lists and selects the named one.</summary>
    Public Shared Function SelectContactType(explorer As Form, name As String) As DevComponents.AdvTree.Node
        Return SelectChild(explorer, "GartaNiaAddressBook", name, "contact types")
    End Function

    Public Shared Function SelectGroup(explorer As Form, rootKind As String, name As String) As DevComponents.AdvTree.Node
        Return SelectChild(explorer, rootKind, name, "groups of " & rootKind)
    End Function

    Public Shared Function SelectChild(explorer As Form, rootKind As String, name As String, title As String) As DevComponents.AdvTree.Node
        Return OnUi(explorer, Function()
                                  Dim t = Tree(explorer)
                                  Dim root = t.Nodes.Cast(Of DevComponents.AdvTree.Node)().First(Function(n) t.GetTypeNode(n).ToString() = rootKind)
                                  root.Expand()
                                  Console.WriteLine("{0}: {1}", title, String.Join(", ", root.Nodes.Cast(Of DevComponents.AdvTree.Node)().Select(Function(n) n.Text)))
                                  Dim child = root.Nodes.Cast(Of DevComponents.AdvTree.Node)().First(Function(n) n.Text = name)
                                  t.SelectedNode = child
                                  Return child
                              End Function)
    End Function

    ''' <summary>Clicks one of the explorer's view buttons (companies or persons).</summary>
    Public Shared Sub ShowView(explorer As Form, button As String)
        OnUi(explorer, Sub() CType(Member(Grid(explorer), button), DevComponents.DotNetBar.ButtonItem).RaiseClick())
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
        OnUi(explorer, Sub() CType(Member(explorer, button), DevComponents.DotNetBar.ButtonItem).RaiseClick())
        Threading.Thread.Sleep(500)
    End Sub

    ''' <summary>Runs one of the main window's own address book commands (one no ribbon button of this tree starts).</summary>
    Public Shared Sub CallExplorer(explorer As Form, command As String)
        OnUi(explorer, Sub() explorer.GetType().GetMethod(command, Flags, Nothing, Type.EmptyTypes, Nothing).Invoke(explorer, Nothing))
        Threading.Thread.Sleep(500)
    End Sub

    ''' <summary>Prints what the picker offers, picks the named one and clicks OK.</summary>
    Public Shared Sub Pick(explorer As Form, picker As Form, name As String, title As String)
        OnUi(explorer, Sub()
                           Dim list = CType(Member(picker, "_List"), ListBox)
                           Dim names = list.Items.Cast(Of Object)().Select(Function(i) CStr(CallByName(i, "DisplayName", CallType.Get))).ToList()
                           Console.WriteLine("{0}: {1}", title, String.Join(", ", names))
                           list.SelectedIndex = names.IndexOf(name)
                           CType(Member(picker, "_OkButton"), Button).PerformClick()
                       End Sub)
        WaitClosed(picker)
    End Sub

    ''' <summary>Clicks the ribbon button that asks for a name, types it and clicks OK.</summary>
    Public Shared Sub AskName(explorer As Form, button As String, name As String)
        Dim dialog = OpenWindow(explorer, button, "NameDialog")
        Fill(explorer, dialog, "_NameBox", name)
        OnUi(explorer, Sub() CType(Member(dialog, "_OkButton"), Button).PerformClick())
        WaitClosed(dialog)
    End Sub

    ''' <summary>Selects the grid's row of that name (the only selected row).</summary>
    Public Shared Sub SelectRow(explorer As Form, name As String)
        OnUi(explorer, Sub()
                           ' As a click on the row: the grid takes the focus, then the row is selected.
                           Dim view = Grid(explorer).ItemsGridView
                           Dim index = Rows(explorer).FindIndex(Function(r) RowName(r) = name)
                           view.Focus()
                           view.ClearSelection()
                           view.CurrentCell = view.Rows(index).Cells(0)
                           view.Rows(index).Selected = True
                       End Sub)
        Threading.Thread.Sleep(500)
    End Sub

    ''' <summary>Clicks the ribbon button (its click opens a modal window) and returns the window opened.</summary>
    Public Shared Function OpenWindow(explorer As Form, button As String, Optional windowType As String = "DocumentBaseHost") As Form
        explorer.BeginInvoke(New MethodInvoker(Sub() CType(Member(explorer, button), DevComponents.DotNetBar.ButtonItem).RaiseClick()))
        Return ExplorerTry.WaitForForm(windowType)
    End Function

    ''' <summary>The control of a field of the window's contents (a contact window's inner control, or the window).</summary>
    Public Shared Function Field(window As Form, name As String) As Control
        Dim holder As Object = If(TypeOf window Is GartaNia.Client.UserInterface.BaseClasses.DocumentBaseHost, CType(window, GartaNia.Client.UserInterface.BaseClasses.DocumentBaseHost).InnerControl, window)
        Return CType(Member(holder, name), Control)
    End Function

    ''' <summary>Types the values into the named fields (name, value, name, value ...).</summary>
    Public Shared Sub Fill(explorer As Form, window As Form, ParamArray namesAndValues As String())
        OnUi(explorer, Sub()
                           For i = 0 To namesAndValues.Length - 1 Step 2
                               Field(window, namesAndValues(i)).Text = namesAndValues(i + 1)
                           Next
                       End Sub)
    End Sub

    ''' <summary>The error the window's error provider shows at the field.</summary>
    Public Shared Function FieldError(window As Form, name As String) As String
        Dim inner = CType(window, GartaNia.Client.UserInterface.BaseClasses.DocumentBaseHost).InnerControl
        Return CType(Member(inner, "DocumentBaseErrorProvider"), ErrorProvider).GetError(Field(window, name))
    End Function

    Public Shared Sub Save(explorer As Form, window As Form)
        OnUi(explorer, Sub() CType(Field(window, "_SaveButton"), Button).PerformClick())
    End Sub

    Public Shared Sub SaveAndWaitClosed(explorer As Form, window As Form)
        Save(explorer, window)
        WaitClosed(window)
    End Sub

    ''' <summary>Waits for the message box a job shows, closes it and returns its title and text.</summary>
    Public Shared Function CloseMessage(explorer As Form) As String
        Dim box = ExplorerTry.WaitForForm("MessageBoxForm")
        Return OnUi(explorer, Function()
                                  Dim text = box.Text & ": " & CStr(Member(box, "msgbox_text"))
                                  box.Close()
                                  Return text
                              End Function)
    End Function

    Public Shared Sub WaitClosed(window As Form)
        For i = 1 To 100
            If window.IsDisposed OrElse Not window.Visible Then Exit For
            Threading.Thread.Sleep(200)
        Next
        Threading.Thread.Sleep(500)
    End Sub
End Class
