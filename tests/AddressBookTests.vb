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
        Assert.Contains("contacts of Customers: Havn Shipping A/S, Anne Berg, Bo Holm", output)
        Assert.Contains("company view: Havn Shipping A/S" & vbLf, output)
        Assert.Contains("person view: Anne Berg, Bo Holm" & vbLf, output)
        Assert.Contains("users and groups: Demo User, Second User, Reception, Domain Users", output)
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
        Assert.Contains("after edit: Havn Shipping & Logistics A/S, Nordlys Energi A/S, Anne Berg, Bo Holm, Carl Dahl", output)
        Dim company = Records(data, "Company").Single(Function(c) CStr(c.Attribute("displayName")) = "Nordlys Energi A/S")
        Assert.Equal({"12341234", "1", "N"}, {"cVR", "contactTypeId", "firstLetter"}.Select(Function(a) CStr(company.Attribute(a))))
        Dim person = Records(data, "Person").Single(Function(c) CStr(c.Attribute("displayName")) = "Carl Dahl")
        Assert.Equal({"Carl", "Dahl", "1"}, {"firstName", "lastName", "contactTypeId"}.Select(Function(a) CStr(person.Attribute(a))))
        Assert.Equal("Havn Shipping & Logistics A/S", CStr(Records(data, "Company").Single(Function(c) CStr(c.Attribute("contactId")) = "1").Attribute("displayName")))
        Assert.Equal(6, Records(data, "Company").Count + Records(data, "Person").Count)
    End Sub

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

    Public Shared Sub PrintRows(explorer As Form, title As String)
        Console.WriteLine("{0}: {1}", title, String.Join(", ", Rows(explorer).Select(Function(r) r.ToString())))
    End Sub

    ''' <summary>Selects the grid's row of that name (the only selected row).</summary>
    Public Shared Sub SelectRow(explorer As Form, name As String)
        OnUi(explorer, Sub()
                           ' As a click on the row: the grid takes the focus, then the row is selected.
                           Dim view = Grid(explorer).ItemsGridView
                           Dim index = Rows(explorer).FindIndex(Function(r) r.ToString() = name)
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

    Public Shared Sub WaitClosed(window As Form)
        For i = 1 To 100
            If window.IsDisposed OrElse Not window.Visible Then Exit For
            Threading.Thread.Sleep(200)
        Next
        Threading.Thread.Sleep(500)
    End Sub
End Class
