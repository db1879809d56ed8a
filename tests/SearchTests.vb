Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms

' The client's search in its main window (GartaNiaExplorer behind the licence checks, ExplorerTry)
' against the application-server stand-in, which evaluates each search against its data: the quick
' search box, the quick search window (by number, by title) and the address book's search; the search
' tab with its detailed result list, paged by its page box and buttons, ordered by its sort box, and an invalid search text; each saved search of "list all my searches"
' double-clicked, run and its hits listed.
Public Class SearchTests

    <Fact>
    Public Sub QuickSearch_FindsFilesDocumentsAndContacts_AndGoesToAFileFoundByItsNumber()
        Dim port = ServerStandIn.FreePort()
        Dim server = ServerStandIn.Start(port, ServerStandIn.CopyData(), ServerStandIn.LogTo("SearchTests.server.log"))
        Try
            Dim output = ExplorerTry.RunInOwnProcess(port, "QuickSearch")
            Assert.Contains("search box 'lease': Lease agreement", output)
            Assert.Contains("file number '2026-0002': 2026-0002 Annual accounts", output)
            Assert.Contains("address book 'Dahl': Karen Dahl", output)
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub SavedSearch_DoubleClickedInTheListOfAllMySearches_RunsAndListsItsHits()
        Dim port = ServerStandIn.FreePort()
        Dim server = ServerStandIn.Start(port, ServerStandIn.CopyData(), ServerStandIn.LogTo("SearchTests.server.log"))
        Try
            Dim output = ExplorerTry.RunInOwnProcess(port, "SavedSearch")
            Assert.Contains("all my searches: Edited since November, Contracts this year" & vbLf, output)
            Assert.Contains("saved search 'Edited since November': Lease agreement, Balance sheet, Draft lease amendment (3 rows)", output)
            Assert.Contains("saved search 'Contracts this year': Lease agreement, Floor plan, Draft lease amendment (3 rows)", output)
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub SearchTab_FindsAChangedDocumentByItsNewTitle_AndRefusesAnInvalidText()
        Dim port = ServerStandIn.FreePort()
        Dim data = ServerStandIn.CopyData()
        File.WriteAllText(data, File.ReadAllText(data).Replace("<Document id=""1002"" name=""Balance sheet""", "<Document id=""1002"" name=""Balance sheet 2025"""))
        Dim server = ServerStandIn.Start(port, data, ServerStandIn.LogTo("SearchTests.server.log"))
        Try
            Dim output = ExplorerTry.RunInOwnProcess(port, "SearchTab")
            Assert.Contains("search tab from the organisation tab, height above it: 0" & vbLf, output)
            Assert.Contains("search tab '2025': 2026-0002 Annual accounts, Balance sheet 2025", output)
            Assert.Contains("search tab columns: @General_Name 2026-0002 Annual accounts | @Search_Relevance 100 | @General_LastEdited 2026-11-02 09:15:00Z; " &
                            "@General_Name Balance sheet 2025 | @Search_Relevance 100 | @General_LastEdited 2026-11-02 09:15:00Z", output)
            Assert.Contains("search tab everything, 5 a page: 2026-0001 Office lease, 2026-0002 Annual accounts, Lease agreement, Floor plan, Balance sheet 2025 (2 pages)", output)
            Assert.Contains("search tab page 2: Standard letter, Reminder, Draft lease amendment, Offer from Nordic Print, Parking permit application" & vbLf, output)
            Assert.Contains("search tab Previous, Next: 2026-0001 Office lease, 2026-0002 Annual accounts, Lease agreement, Floor plan, Balance sheet 2025 / Standard letter, Reminder, Draft lease amendment, Offer from Nordic Print, Parking permit application" & vbLf, output)
            Assert.Contains("search tab 'lease' by title: 2026-0001 Office lease, Draft lease amendment, Lease agreement" & vbLf, output)
            Assert.Contains("search tab 'lease' by title descending: Lease agreement, Draft lease amendment, 2026-0001 Office lease" & vbLf, output)
            ' The sort box still shows the chosen entry once each search has reloaded the result boxes.
            Assert.Contains("search tab sort box after the search: @Search_TitleAsc" & vbLf, output)
            Assert.Contains("search tab sort box after the search: @Search_TitleDesc" & vbLf, output)
            Assert.Contains("search tab '-lease': @General_ParameterFreeTextInvalid", output)
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
    End Sub
End Class

''' <summary>
''' What the client's own message boxes say while a try runs: each is read and answered (closed) as
''' a person would, by a timer on the window's thread.
''' </summary>
Public Module SearchMessages
    Private ReadOnly _Messages As New Concurrent.ConcurrentQueue(Of String)

    Public Sub Answer(explorer As Form)
        explorer.Invoke(New MethodInvoker(Sub()
                                              Dim watch As New Timer With {.Interval = 200}
                                              AddHandler watch.Tick, Sub()
                                                                         For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                                                             _Messages.Enqueue(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                                                                             box.Close()
                                                                         Next
                                                                     End Sub
                                              watch.Start()
                                          End Sub))
    End Sub

    ''' <summary>The first message that holds text, waited for up to a minute (Nothing when none came).</summary>
    Public Function WaitFor(text As String) As String
        Dim stopAt = DateTime.Now.AddMinutes(1)
        While DateTime.Now < stopAt
            Dim found = _Messages.FirstOrDefault(Function(m) m IsNot Nothing AndAlso m.Contains(text))
            If found IsNot Nothing Then Return found
            Threading.Thread.Sleep(200)
        End While
        Return Nothing
    End Function
End Module

''' <summary>Works the quick searches of the main window with the mouse and keys and prints what each found.</summary>
Public Module QuickSearchTry

    Public Sub Run(explorer As Form)
        SearchMessages.Answer(explorer)
        DocumentJobsTry.SelectNode(explorer, "Example Ltd")
        ' The quick search box of the main window: the text is looked for in the documents.
        Dim bar As Object = Member(explorer, "ParentFileControl")
        Dim before = GridItemsNow(explorer)
        UserInput.TypeInto(CType(Member(bar, "_SearchTextBox"), Control), "lease")
        UserInput.Press(CType(Member(bar, "_SearchButton"), Control))
        before = GridItems(explorer, before)
        Console.WriteLine("search box 'lease': " & before)
        ' The quick search window: a file by its number (located in the tree).
        Dim tree = DocumentJobsTry.Tree(explorer)
        QuickSearchFor(explorer, "2026-0002", "NumberRadioButton")
        Console.WriteLine("file number '2026-0002': " & WaitUntil(explorer, Function() If(tree.SelectedNode Is Nothing OrElse tree.SelectedNode.Text = "Example Ltd", Nothing, tree.SelectedNode.Text)))
        ' The address book's search, as its search window runs it (Contact.PerformSearch).
        Dim preference = GartaNia.Fundamentals.Model.Preferences.AddressBookSearchUserPreferences.Create(GartaNia.Client.Common.MyApplication.Provider)
        preference.Name = "Dahl" : preference.SearchPersons = True : preference.SearchCompanies = True : preference.ContactListId = -1
        Dim counts(3) As Integer
        Dim contacts = GartaNia.Fundamentals.Model.AddressBook.Contact.PerformSearch(GartaNia.Client.Common.MyApplication.Provider, preference,
            GartaNia.Fundamentals.Model.SearchFilter.SearchFilter.Create(GartaNia.Client.Common.MyApplication.Provider, New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchFilter.SearchFilterItem)),
            counts(0), counts(1), counts(2), counts(3), GartaNia.Fundamentals.Model.AddressBook.Contact.SearchSource.Local_SQL, False,
            GartaNia.Fundamentals.Enums.AB_ExplorerViewType.BothCompaniesAndPersons, False, 0, "d", "T", 0, 0, "")
        Console.WriteLine("address book 'Dahl': " & String.Join(", ", contacts.Select(Function(c) c.DisplayName)))
    End Sub

    ''' <summary>Opens the quick search window (its ribbon button), types text, clicks files and the mode, and Search.</summary>
    Private Sub QuickSearchFor(explorer As Form, text As String, mode As String)
        WaitUntil(explorer, Function() If(Application.OpenForms.Cast(Of Form)().Any(Function(f) f.Name = "QuickSearch" AndAlso f.Visible), Nothing, "closed"))
        DocumentJobsTry.Click(explorer, "QuickSearchButtonItem")
        Dim dialog = ExplorerTry.WaitForForm("QuickSearch")
        Threading.Thread.Sleep(500)
        UserInput.TypeInto(CType(Member(dialog, "SearchTextBox"), Control), text)
        UserInput.Press(CType(Member(dialog, "FileSearchButton"), Control))
        UserInput.Press(CType(Member(dialog, mode), Control))
        UserInput.Press(CType(Member(dialog, "SearchButton"), Control))
    End Sub

    ''' <summary>The items the explorer grid lists (names, in its order).</summary>
    Public Function GridItemsNow(explorer As Form) As String
        Return CStr(explorer.Invoke(New Func(Of String)(Function()
                                                            Dim grid As Object = Member(explorer, "OUTreeExplorer")
                                                            If grid Is Nothing Then Return ""
                                                            Return String.Join(", ", Enumerable.Range(0, CInt(grid.OUItemListBindingSource.Count)).Select(Function(i) CStr(grid.GetOuItemByRowIndex(i).ItemName)))
                                                        End Function)))
    End Function

    ''' <summary>The items the explorer grid lists once they are others than before (waited for).</summary>
    Public Function GridItems(explorer As Form, before As String) As String
        Return WaitUntil(explorer, Function()
                                       Dim items = GridItemsNow(explorer)
                                       Return If(items = before OrElse items = "", Nothing, items)
                                   End Function)
    End Function

    ''' <summary>What read gives on the window's thread once it gives something, waited for up to half a minute.</summary>
    Public Function WaitUntil(explorer As Form, read As Func(Of String)) As String
        Dim stopAt = DateTime.Now.AddSeconds(30)
        Dim result As String = Nothing
        Do
            Threading.Thread.Sleep(500)
            result = CStr(explorer.Invoke(read))
        Loop While result Is Nothing AndAlso DateTime.Now < stopAt
        Return result
    End Function

End Module

''' <summary>Works the search tab with the mouse and keys: a free text, one paged, one sorted by the sort box, and an invalid one; prints what each found.</summary>
Public Module SearchTabTry

    Public Sub Run(explorer As Form)
        SearchMessages.Answer(explorer)
        DocumentJobsTry.SelectNode(explorer, "Example Ltd")
        DocumentJobsTry.Click(explorer, "SearchButtonItem")
        Dim panel = CType(Member(explorer, "SearchFilterFlowControl"), Control)
        ' Shown from the organisation tab, the search takes the document area's top: no strip of that tab's back/forward bar above it.
        Console.WriteLine("search tab from the organisation tab, height above it: " & DocumentJobsTry.WaitForText(Function() CStr(explorer.Invoke(New Func(Of String)(Function() CType(Member(explorer, "DocumentAreaTableLayoutPanel"), TableLayoutPanel).GetRowHeights().Take(3).Sum().ToString()))), "0", 10))
        ' The detailed result list.
        SearchFor(panel, "2025")
        Console.WriteLine("search tab '2025': " & QuickSearchTry.WaitUntil(explorer, Function()
                                                                                       Dim results As Object = Member(explorer, "SearchResults")
                                                                                       If results Is Nothing OrElse results.RowsCount = 0 Then Return Nothing
                                                                                       Return String.Join(", ", CType(results.Items, IEnumerable).Cast(Of Object)().Select(Function(r) CStr(r.DisplayName)))
                                                                                   End Function))
        ' What the result list shows under its headers (the last edit as the data's UTC time).
        Dim grid = CType(Member(Member(explorer, "SearchResults"), "MainGrid"), DataGridView)
        Dim cell As Func(Of DataGridViewCell, String) = Function(c) If(TypeOf c.Value Is Date, CDate(c.Value).ToUniversalTime().ToString("u"), CStr(c.FormattedValue))
        Console.WriteLine("search tab columns: " & QuickSearchTry.WaitUntil(explorer, Function() String.Join("; ", grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join(" | ", grid.Columns.Cast(Of DataGridViewColumn)().Select(Function(c) c.HeaderText & " " & cell(r.Cells(c.Index))))))))
        ' The sort box, the page box and buttons run the search again: the names in the list once they change.
        Dim names As Func(Of String, String) = Function(before) QuickSearchTry.WaitUntil(explorer, Function()
                                                                                                Dim shown = String.Join(", ", CType(Member(Member(explorer, "SearchResults"), "MainGrid"), DataGridView).Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).FormattedValue)))
                                                                                                Return If(shown = before OrElse shown = "", Nothing, shown)
                                                                                            End Function)
        ' 5 a page and a search for everything: the page box lists the pages; its page 2, then Previous and Next.
        ChooseInOpenList(CType(Member(explorer, "ItemsComboBox"), DevComponents.DotNetBar.ComboBoxItem).ComboBoxEx, "5")
        SearchFor(panel, "")
        Dim shownNow = names("2026-0002 Annual accounts, Balance sheet 2025")
        Dim pageBox = CType(Member(explorer, "PageComboBox"), DevComponents.DotNetBar.ComboBoxItem).ComboBoxEx
        Console.WriteLine("search tab everything, 5 a page: " & shownNow & " (" & CStr(explorer.Invoke(New Func(Of String)(Function() pageBox.Items.Count.ToString()))) & " pages)")
        ChooseInOpenList(pageBox, Nothing, 1)
        shownNow = names(shownNow)
        Console.WriteLine("search tab page 2: " & shownNow)
        DocumentJobsTry.Click(explorer, "PreviousPageButton")
        Dim previousPage = names(shownNow)
        DocumentJobsTry.Click(explorer, "NextPageButton")
        shownNow = names(previousPage)
        Console.WriteLine("search tab Previous, Next: " & previousPage & " / " & shownNow)
        Dim sortBox = CType(Member(explorer, "SortComboBox"), DevComponents.DotNetBar.ComboBoxItem).ComboBoxEx
        SearchFor(panel, "lease")
        shownNow = names(shownNow)
        ChooseInOpenList(sortBox, "@Search_TitleAsc")
        shownNow = names(shownNow)
        Console.WriteLine("search tab 'lease' by title: " & shownNow)
        Console.WriteLine("search tab sort box after the search: " & CStr(explorer.Invoke(New Func(Of String)(Function() sortBox.Text))))
        ChooseInOpenList(sortBox, "@Search_TitleDesc")
        Console.WriteLine("search tab 'lease' by title descending: " & names(shownNow))
        Console.WriteLine("search tab sort box after the search: " & CStr(explorer.Invoke(New Func(Of String)(Function() sortBox.Text))))
        SearchFor(panel, "-lease")
        Console.WriteLine("search tab '-lease': " & SearchMessages.WaitFor("@General_ParameterFreeTextInvalid"))
    End Sub

    ''' <summary>Opens the drop-down list of box and clicks its entry of that text (or at index), where Mono's open list shows it (keys choose no entry there).</summary>
    Private Sub ChooseInOpenList(box As ComboBox, text As String, Optional index As Integer = -1)
        UserInput.Press(box)
        Threading.Thread.Sleep(500)
        Dim list = CType(GetType(ComboBox).GetField("listbox_ctrl", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box), Control)
        Dim entry = CType(box.Invoke(New Func(Of Object)(Function() list.GetType().GetMethod("GetItemDisplayRectangle", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(list,
                                                             {If(index < 0, box.FindStringExact(text), index), list.GetType().GetProperty("UIATopItem", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(list)}))), Drawing.Rectangle)
        UserInput.ClickAt(list, New Drawing.Point(entry.X + entry.Width \ 2, entry.Y + entry.Height \ 2))
    End Sub

    ''' <summary>Types text into the filter panel's free text box and presses Enter there.</summary>
    Private Sub SearchFor(panel As Control, text As String)
        UserInput.TypeInto(CType(Member(panel, "_SearchTextBox"), Control), text)
        UserInput.Keys("Return")
    End Sub
End Module

''' <summary>Works the saved searches of the search tab with the mouse: lists them, double-clicks each in turn and prints the hits its search lists.</summary>
Public Module SavedSearchTry

    Public Sub Run(explorer As Form)
        SearchMessages.Answer(explorer)
        DocumentJobsTry.Click(explorer, "SearchButtonItem", "SearchListAllButtonItem")
        Dim grid = CType(Member(Member(explorer, "AllSearches"), "Grid"), DataGridView)
        Dim names = QuickSearchTry.WaitUntil(explorer, Function() If(grid.Rows.Count = 0, Nothing, String.Join(", ", grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)))))
        Console.WriteLine("all my searches: " & names)
        Dim hits As String = Nothing
        For Each search In {"Edited since November", "Contracts this year"}
            ' Back to the list after the first search's hits; the user picks the search, then double-clicks it.
            If hits IsNot Nothing Then DocumentJobsTry.Click(explorer, "SearchListAllButtonItem")
            Dim index = Array.IndexOf(names.Split({", "}, StringSplitOptions.None), search)
            ScreenSteps.ClickRow(grid, index)
            ScreenSteps.ClickRow(grid, index, True)
            Dim before = hits
            hits = QuickSearchTry.WaitUntil(explorer, Function()
                                                          Dim list As Object = Member(explorer, "_ListSearchResults")
                                                          If list Is Nothing OrElse Not CType(list, Control).Visible OrElse list.OUItemListBindingSource.Count = 0 Then Return Nothing
                                                          Dim shown = String.Join(", ", Enumerable.Range(0, CInt(list.OUItemListBindingSource.Count)).Select(Function(i) CStr(list.GetOuItemByRowIndex(i).ItemName))) & " (" & CStr(list.OUTreeExplorerDataGridView.Rows.Count) & " rows)"
                                                          Return If(shown = before, Nothing, shown)
                                                      End Function)
            Console.WriteLine("saved search '" & search & "': " & hits)
        Next
    End Sub
End Module
