' The address book explorer of the main window, written from its callers in this part: a list of root
' items (contact types) on the left, the contacts (or users, groups, letter mailing lists, search
' criteria) of the node selected in the contact tree in the main grid, and the projects related to
' the selected contact below. Contacts are loaded through the provider.
Namespace UserInterface.Contact

    ''' <summary>The key of a contact row: its table and id.</summary>
    Public Structure KeyRow
        Public Sub New(tableId As Fundamentals.Enums.TableId, contactId As Integer)
            Me.TableId = tableId
            Me.ContactId = contactId
        End Sub

        Public ReadOnly Property TableId As Fundamentals.Enums.TableId
        Public ReadOnly Property ContactId As Integer
    End Structure

    ''' <summary>
    ''' The search box of the address book explorer.
    ''' </summary>
    Public Class SearchTextBoxItem
        Inherits TextBox

        ''' <summary>The text typed into the box.</summary>
        Public ReadOnly Property ControlText As String
            Get
                Return Text
            End Get
        End Property

        ''' <summary>Gives the focus back to the explorer's grid.</summary>
        Public Sub ReleaseFocus()
            If Focused AndAlso Parent IsNot Nothing Then Parent.SelectNextControl(Me, True, True, True, True)
        End Sub
    End Class

    Partial Public Class ContactGroupExplorer

        ''' <summary>A row of the left list: a contact type.</summary>
        Public Class RootItemInfo
            Public Property ContactTypeId As Integer
            Public Property Name As String
        End Class

        ''' <summary>The kind of explorer view the address book's custom views are stored under.</summary>
        Public NotInheritable Class ABExplorerView
            Private Sub New()
            End Sub

            Public Const ExplorerViewType As Fundamentals.Model.Explorers.ExplorerView.ExplorerViewType = Fundamentals.Model.Explorers.ExplorerView.ExplorerViewType.AddressBook
        End Class

        Public Event SelectionChanged(sourceOfChanges As String)
        Public Event GridDoubleClick(contactItem As ContactItem, node As DevComponents.AdvTree.Node)
        Public Event TabKeyPressed()
        Public Event AllowShowRelatedProjectsChanged(sender As Object, e As AllowShowRelatedProjectsChangedArgs)
        Public Event RequestShowRelatedProjectsChanged(sender As Object, e As RequestShowRelatedProjectsChangedArgs)
        Public Event RequestShowRelatedDocumentsChanged(sender As Object, e As RequestShowRelatedProjectsChangedArgs)

        Public ReadOnly RootItemsGridView As New DevComponents.DotNetBar.Controls.DataGridViewX() With {.Dock = DockStyle.Left, .Width = 200}
        Public ReadOnly ItemsGridView As New DevComponents.DotNetBar.Controls.DataGridViewX() With {.Dock = DockStyle.Fill}
        Public ReadOnly ContactTypeListBindingSource As New BindingSource()
        Public ReadOnly ContactItemListBindingSource As New BindingSource()
        Public ReadOnly RelatedProjectsTreeExplorer As New OU.OUTreeExplorer() With {.Dock = DockStyle.Bottom, .Height = 160, .Visible = False}
        Public ReadOnly SearchContactTextBoxItem As New SearchTextBoxItem() With {.Dock = DockStyle.Fill}
        Public ReadOnly ShowCompanyButtonItem As New DevComponents.DotNetBar.ButtonItem("ShowCompanyButtonItem")
        Public ReadOnly ShowPersonButtonItem As New DevComponents.DotNetBar.ButtonItem("ShowPersonButtonItem")
        Public ReadOnly ABColumnViewButtonItem As New DevComponents.DotNetBar.ButtonItem("ABColumnViewButtonItem")
        Private ReadOnly _ContactTree As UI.GartaniaTreeView.ContactTypeTreeView
        Private ReadOnly _RootItems As New List(Of RootItemInfo)
        Private ReadOnly _Items As New List(Of Object)
        Private _RequestShowRelatedProjects As Boolean
        Private _RequestShowRelatedDocuments As Boolean

        Public Sub New(contactTree As UI.GartaniaTreeView.ContactTypeTreeView, searchArguments As SearchArguments, letterMailingFilter As Fundamentals.Model.LetterMailing.LetterMailingList.FilterType)
            _ContactTree = contactTree
            CurrentSearchArguments = searchArguments
            Me.LetterMailingFilter = letterMailingFilter
            ContactTypeListBindingSource.DataSource = _RootItems
            ContactItemListBindingSource.DataSource = _Items
            SetUpGrid(RootItemsGridView, ContactTypeListBindingSource)
            SetUpGrid(ItemsGridView, ContactItemListBindingSource)
            RootItemsGridView.Columns.Add(New DataGridViewTextBoxColumn() With {.DataPropertyName = "Name", .HeaderText = Client.Label.GetLabel("@General_Name"), .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill})
            ItemsGridView.Columns.Add(New DataGridViewTextBoxColumn() With {.HeaderText = Client.Label.GetLabel("@General_Name"), .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill})
            AddHandler ItemsGridView.CellFormatting, Sub(sender As Object, e As DataGridViewCellFormattingEventArgs)
                                                         If e.RowIndex >= 0 AndAlso e.RowIndex < _Items.Count Then e.Value = _Items(e.RowIndex)?.ToString()
                                                     End Sub
            Dim searchPanel As New Panel() With {.Dock = DockStyle.Top, .Height = 24}
            searchPanel.Controls.Add(SearchContactTextBoxItem)
            ' The view buttons beside the search box: companies, persons, the column views.
            Dim viewBar As New DevComponents.DotNetBar.Bar() With {.Dock = DockStyle.Right, .AutoSize = True}
            ShowCompanyButtonItem.Text = Client.Label.GetLabel("@General_Company")
            ShowPersonButtonItem.Text = Client.Label.GetLabel("@General_Person")
            viewBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {ShowCompanyButtonItem, ShowPersonButtonItem, ABColumnViewButtonItem})
            searchPanel.Controls.Add(viewBar)
            AddHandler ShowCompanyButtonItem.Click, Sub(sender As Object, e As EventArgs) ShowView(Fundamentals.Enums.TableId.Company)
            AddHandler ShowPersonButtonItem.Click, Sub(sender As Object, e As EventArgs) ShowView(Fundamentals.Enums.TableId.Person)
            Controls.Add(ItemsGridView)
            Controls.Add(RelatedProjectsTreeExplorer)
            Controls.Add(RootItemsGridView)
            Controls.Add(searchPanel)
            ShowCompanyButtonItem.Checked = True

            AddHandler ItemsGridView.SelectionChanged, Sub(sender As Object, e As EventArgs) OnItemsSelectionChanged()
            AddHandler ItemsGridView.CellDoubleClick, Sub(sender As Object, e As DataGridViewCellEventArgs)
                                                          If e.RowIndex >= 0 AndAlso TypeOf SelectedObject Is ContactItem Then RaiseEvent GridDoubleClick(DirectCast(SelectedObject, ContactItem), _ContactTree?.SelectedNode)
                                                      End Sub
            AddHandler ItemsGridView.GotFocus, Sub(sender As Object, e As EventArgs) CurrentTypeOfFocus = ExplorerSelectionInfo.TypeOfFocus.MainGrid
            ' A click selects the row before the grid takes the focus, or clicks the row already selected: the ribbon follows the
            ' grid's row again once the grid has the focus and the click is done.
            AddHandler ItemsGridView.Enter, Sub(sender As Object, e As EventArgs)
                                                CurrentTypeOfFocus = ExplorerSelectionInfo.TypeOfFocus.MainGrid
                                                BeginInvoke(New MethodInvoker(AddressOf OnItemsSelectionChanged))
                                            End Sub
            AddHandler RootItemsGridView.GotFocus, Sub(sender As Object, e As EventArgs) CurrentTypeOfFocus = ExplorerSelectionInfo.TypeOfFocus.LeftList
            AddHandler RootItemsGridView.SelectionChanged, Sub(sender As Object, e As EventArgs)
                                                               If CanGenerateEvent Then RaiseEvent SelectionChanged("RootItemsGridView")
                                                           End Sub
            AddHandler RelatedProjectsTreeExplorer.GotFocus, Sub(sender As Object, e As EventArgs) CurrentTypeOfFocus = ExplorerSelectionInfo.TypeOfFocus.RelatedProjectTree
            AddHandler SearchContactTextBoxItem.KeyDown, Sub(sender As Object, e As KeyEventArgs)
                                                             If e.KeyCode = Keys.Enter Then SearchContacts(SearchContactTextBoxItem.Text, GetSelectedContactTypeTreeNodeId(), String.Empty, Fundamentals.Enums.TableId.Contacts, False, False)
                                                         End Sub
            AddHandler ItemsGridView.KeyDown, Sub(sender As Object, e As KeyEventArgs)
                                                  If e.KeyCode = Keys.Tab Then
                                                      e.Handled = True
                                                      RaiseEvent TabKeyPressed()
                                                  End If
                                              End Sub
        End Sub

        Private Shared Sub SetUpGrid(grid As DataGridView, source As BindingSource)
            grid.AutoGenerateColumns = False
            grid.AllowUserToAddRows = False
            grid.AllowUserToDeleteRows = False
            grid.ReadOnly = True
            grid.RowHeadersVisible = False
            grid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            grid.DataSource = source
        End Sub

#Region "State"
        Public Property CanGenerateEvent As Boolean = True
        Public Property IgnoreCheckABRibbonButtons As Boolean
        Public Property OnContactTreeAfterNodeSelectFlag As Boolean
        Public Property FlagGetContactsFromTempListOfContacts As Boolean
        ''' <summary>The contacts of the last search (listed while FlagGetContactsFromTempListOfContacts is set).</summary>
        Public Property TempListOfContacts As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
        ''' <summary>A contact to select after the next refresh (opened from a link); 0 for none.</summary>
        Public Property ContactIdFromDno As Integer
        ''' <summary>The first letter the list is filtered by ("Show&amp;All&amp;Contacts" for none).</summary>
        Public Property CurrentChar As String = "Show&All&Contacts"
        Public Property CurrentSearchArguments As SearchArguments
        Public Property CurrentTypeOfFocus As ExplorerSelectionInfo.TypeOfFocus = ExplorerSelectionInfo.TypeOfFocus.None
        Public Property ExplorerSelectionInfo As ExplorerSelectionInfo
        Public Property ExplorerView As Fundamentals.Model.Explorers.ExplorerView
        Public Property FillRelatedProjectsTreeExplorerManager As General.ExecutingManager
        Public Property LetterMailingFilter As Fundamentals.Model.LetterMailing.LetterMailingList.FilterType
        Public Property AB_ExplorerViewType As Fundamentals.Enums.AB_ExplorerViewType = Fundamentals.Enums.AB_ExplorerViewType.BothCompaniesAndPersons

        Public ReadOnly Property ContactTree As UI.GartaniaTreeView.ContactTypeTreeView
            Get
                Return _ContactTree
            End Get
        End Property

        ''' <summary>Related projects may be shown when one contact (not a shortcut) is selected.</summary>
        Public ReadOnly Property AllowShowRelatedProjects As Boolean
            Get
                Return GetSelected(True).Count = 1
            End Get
        End Property

        Public ReadOnly Property AllowShowRelatedDocuments As Boolean
            Get
                Return AllowShowRelatedProjects
            End Get
        End Property

        Public Property RequestShowRelatedProjects As Boolean
            Get
                Return _RequestShowRelatedProjects
            End Get
            Set(value As Boolean)
                If value = _RequestShowRelatedProjects Then Return
                _RequestShowRelatedProjects = value
                RaiseEvent RequestShowRelatedProjectsChanged(Me, New RequestShowRelatedProjectsChangedArgs(value))
                FillRelatedProjectsTreeExplorer()
            End Set
        End Property

        Public Property RequestShowRelatedDocuments As Boolean
            Get
                Return _RequestShowRelatedDocuments
            End Get
            Set(value As Boolean)
                If value = _RequestShowRelatedDocuments Then Return
                _RequestShowRelatedDocuments = value
                RaiseEvent RequestShowRelatedDocumentsChanged(Me, New RequestShowRelatedProjectsChangedArgs(value))
                FillRelatedProjectsTreeExplorer()
            End Set
        End Property

        ''' <summary>Custom column views are offered for contact lists only.</summary>
        Public Function ABExplorerViewButtonAllowed() As Boolean
            Return _Items.Count = 0 OrElse TypeOf _Items(0) Is ContactItem
        End Function
#End Region

#Region "Selection"
        Public Overrides ReadOnly Property SelectedObject As Object
            Get
                Return GetSelectedItems().FirstOrDefault()
            End Get
        End Property

        ''' <summary>The selected rows of the main grid (contacts, users, groups ...), in grid order.</summary>
        Public Function GetSelectedItems() As List(Of Object)
            Dim indexes As List(Of Integer) = GetSortedRowIndexList(ItemsGridView.SelectedRows)
            If indexes.Count = 0 AndAlso ItemsGridView.CurrentRow IsNot Nothing Then indexes.Add(ItemsGridView.CurrentRow.Index)
            Return indexes.Where(Function(i) i >= 0 AndAlso i < _Items.Count).Select(Function(i) _Items(i)).ToList()
        End Function

        Public Function GetSelectedRootItems() As List(Of Object)
            Return GetSortedRowIndexList(RootItemsGridView.SelectedRows).Where(Function(i) i < _RootItems.Count).Select(Function(i) CObj(_RootItems(i))).ToList()
        End Function

        ''' <summary>The selected contacts; with onlyUniqueItems a contact listed twice is given once.</summary>
        Public Function GetSelected(onlyUniqueItems As Boolean) As ContactItemList
            Dim contacts As IEnumerable(Of ContactItem) = GetSelectedItems().OfType(Of ContactItem)()
            If onlyUniqueItems Then contacts = contacts.GroupBy(Function(c) New KeyRow(c.TableId, c.ContactId)).Select(Function(g) g.First())
            Return New ContactItemList(contacts)
        End Function

        Public Function GetSelectedContact() As ContactItem
            Return GetSelected(False).FirstOrDefault()
        End Function

        Public Function GetSelectedMailingListEntries() As List(Of LetterMailinigListEntryItem)
            Return GetSelectedItems().OfType(Of LetterMailinigListEntryItem)().ToList()
        End Function

        ''' <summary>The id of the selected contact type tree node; 0 when none.</summary>
        Public Function GetSelectedContactTypeTreeNodeId() As Integer
            Dim contactType As Fundamentals.Model.Nodes.ContactTypeItemNode = _ContactTree?.GetSelectedContactType()
            Return If(contactType Is Nothing, 0, contactType.Id)
        End Function

        Public Function GetExplorerSelectionInfo() As ExplorerSelectionInfo
            Return New ExplorerSelectionInfo() With {.FocusedControl = CurrentTypeOfFocus}
        End Function

        Public Sub SetExplorerBySelectionInfo(info As ExplorerSelectionInfo)
            If info Is Nothing Then Return
            CurrentTypeOfFocus = info.FocusedControl
            If info.FocusedControl = ExplorerSelectionInfo.TypeOfFocus.LeftList Then RootItemsGridView.Focus() Else ItemsGridView.Focus()
        End Sub

        ''' <summary>Selects the row of the object; False when it is not listed.</summary>
        Public Function SelectItem(id As Integer, nodeType As Fundamentals.Enums.NodeType, parentId As Integer, parentTableId As Integer) As Boolean
            For i As Integer = 0 To _Items.Count - 1
                Dim item As Object = _Items(i)
                Dim matches As Boolean = (TypeOf item Is ContactItem AndAlso DirectCast(item, ContactItem).ContactId = id) OrElse
                                         (TypeOf item Is ContactGroupExplorerItem AndAlso DirectCast(item, ContactGroupExplorerItem).Id = id) OrElse
                                         (TypeOf item Is LetterMailinigListEntryItem AndAlso DirectCast(item, LetterMailinigListEntryItem).Id = id)
                If matches Then
                    ItemsGridView.ClearSelection()
                    ItemsGridView.CurrentCell = ItemsGridView.Rows(i).Cells(0)
                    ItemsGridView.Rows(i).Selected = True
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>Selects the shortcut row of the contact.</summary>
        Public Sub LocateShortcut(contactId As Integer)
            For i As Integer = 0 To _Items.Count - 1
                Dim contact As ContactItem = TryCast(_Items(i), ContactItem)
                If contact IsNot Nothing AndAlso contact.IsShortcut AndAlso contact.ShortcutParentContactId = contactId Then
                    ItemsGridView.ClearSelection()
                    ItemsGridView.Rows(i).Selected = True
                    Return
                End If
            Next
        End Sub

        Private Sub OnItemsSelectionChanged()
            If Not CanGenerateEvent Then Return
            RaiseEvent SelectionChanged("ItemsGridView")
            Dim selected As ContactItemList = GetSelected(True)
            RaiseEvent AllowShowRelatedProjectsChanged(Me, New AllowShowRelatedProjectsChangedArgs(True, selected.Count = 1, True, selected.Count = 1))
            If RequestShowRelatedProjects OrElse RequestShowRelatedDocuments Then
                If FillRelatedProjectsTreeExplorerManager Is Nothing OrElse FillRelatedProjectsTreeExplorerManager.IsDisposed Then FillRelatedProjectsTreeExplorer()
            End If
        End Sub

        Public Overrides Sub FocusGrid()
            ItemsGridView.Focus()
        End Sub

        ''' <summary>Focuses the main grid and selects its first row when none is selected.</summary>
        Public Sub FocusABGridAndSelect()
            ItemsGridView.Focus()
            If ItemsGridView.SelectedRows.Count = 0 AndAlso ItemsGridView.Rows.Count > 0 Then ItemsGridView.Rows(0).Selected = True
        End Sub
#End Region

#Region "Content"
        Private Sub ShowItems(items As IEnumerable(Of Object))
            Dim wasGenerating As Boolean = CanGenerateEvent
            CanGenerateEvent = False
            Try
                _Items.Clear()
                If items IsNot Nothing Then _Items.AddRange(items)
                ContactItemListBindingSource.ResetBindings(False)
            Finally
                CanGenerateEvent = wasGenerating
            End Try
            If ContactIdFromDno > 0 Then SelectItem(ContactIdFromDno, Fundamentals.Enums.NodeType.Contact, 0, 0)
            OnItemsSelectionChanged()
        End Sub

        Public Sub ItemsGridViewResetDataSource()
            ContactItemListBindingSource.ResetBindings(False)
        End Sub

        ''' <summary>The contacts of contactList as rows, keyed by table and id (the persons only or the companies only as viewType says).</summary>
        Public Function ExtractContacts(contactList As IEnumerable(Of Fundamentals.Model.AddressBook.Contact), parent As Object, viewType As Fundamentals.Enums.AB_ExplorerViewType) As Dictionary(Of KeyRow, ContactItem)
            Dim result As New Dictionary(Of KeyRow, ContactItem)
            If contactList Is Nothing Then Return result
            For Each contact As Fundamentals.Model.AddressBook.Contact In contactList
                Dim isCompany As Boolean = contact.TableId = Fundamentals.Enums.TableId.Company
                If viewType = Fundamentals.Enums.AB_ExplorerViewType.Companies AndAlso Not isCompany Then Continue For
                If viewType = Fundamentals.Enums.AB_ExplorerViewType.Persons AndAlso isCompany Then Continue For
                Dim key As New KeyRow(contact.TableId, contact.ContactId)
                If Not result.ContainsKey(key) Then result.Add(key, New ContactItem(contact))
            Next
            Return result
        End Function

        ''' <summary>Whether a contact passes the CurrentChar filter.</summary>
        Private Function MatchesCurrentChar(item As ContactItem) As Boolean
            If String.IsNullOrEmpty(CurrentChar) OrElse CurrentChar.Contains("&") Then Return True
            Return item.DisplayName IsNot Nothing AndAlso item.DisplayName.StartsWith(CurrentChar, StringComparison.CurrentCultureIgnoreCase)
        End Function

        ''' <summary>Lists the contacts of the selected contact type (or of the last search) again.</summary>
        Public Sub RefreshGrid(needReloadLetters As Boolean, currentChar As String, Optional reloadData As Boolean = True)
            If Not String.IsNullOrEmpty(currentChar) Then Me.CurrentChar = currentChar
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            If provider Is Nothing Then Return
            Dim contacts As IEnumerable(Of Fundamentals.Model.AddressBook.Contact)
            If FlagGetContactsFromTempListOfContacts AndAlso TempListOfContacts IsNot Nothing Then
                contacts = TempListOfContacts
            ElseIf ShowItemsOfSelectedNode(provider) Then
                Return
            Else
                Dim contactTypeId As Integer = GetSelectedContactTypeTreeNodeId()
                If contactTypeId = 0 Then
                    ShowItems(Nothing)
                    Return
                End If
                contacts = Fundamentals.Model.AddressBook.Contact.LoadByContactTypeId(provider, Fundamentals.Enums.TableId.Contacts, contactTypeId.ToString())
            End If
            ShowItems(ExtractContacts(contacts, Nothing, AB_ExplorerViewType).Values.Where(AddressOf MatchesCurrentChar).Cast(Of Object)())
        End Sub

        ''' <summary>
        ''' Lists what a tree node other than a contact type holds: all users and groups, the groups
        ''' of a group root, the members and child groups of a group, the entries of a letter mailing
        ''' list. False for a node whose rows are contacts.
        ''' </summary>
        Private Function ShowItemsOfSelectedNode(provider As Fundamentals.Model.Provider) As Boolean
            Dim node As DevComponents.AdvTree.Node = _ContactTree?.SelectedNode
            If node Is Nothing Then Return False
            Select Case _ContactTree.GetTypeNode(node)
                Case UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.AllUsers
                    ShowItems(Fundamentals.Model.Users.User.LoadAll(provider).Select(Function(u) CObj(New UserAndGroupItem(u))).
                              Concat(Fundamentals.Model.Users.Group.LoadAll(provider).Select(Function(g) CObj(New UserAndGroupItem(g)))))
                Case UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.Groups, UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.Users,
                     UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.LocalGroup, UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.ADGroup,
                     UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.EntraIdGroup
                    Dim rows As New List(Of Object)
                    Dim group As Fundamentals.Model.Nodes.GroupNode = TryCast(node.Tag, Fundamentals.Model.Nodes.GroupNode)
                    If group IsNot Nothing Then
                        Dim members As Fundamentals.Model.Users.Group = Fundamentals.Model.Users.Group.LoadById(provider, group.Id)
                        If members IsNot Nothing AndAlso members.Users IsNot Nothing Then rows.AddRange(members.Users.Select(Function(u) CObj(New UserAndGroupItem(u))))
                    End If
                    If node.Nodes.Count = 1 AndAlso node.Nodes(0).Name = "__dummy__" Then _ContactTree.LoadChildNodes(node)
                    For Each child As DevComponents.AdvTree.Node In node.Nodes
                        If TypeOf child.Tag Is Fundamentals.Model.Nodes.GroupNode Then rows.Add(New UserAndGroupItem(Fundamentals.Model.Users.Group.LoadById(provider, DirectCast(child.Tag, Fundamentals.Model.Nodes.GroupNode).Id)))
                    Next
                    ShowItems(rows)
                Case UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.LetterMailingList
                    FillGridWithLetterMailingLists()
                Case Else
                    Return False
            End Select
            Return True
        End Function

        ''' <summary>Lists all contacts of the type (no first-letter filter).</summary>
        Public Sub ShowAll()
            RefreshGrid(False, "Show&All&Contacts")
        End Sub

        Public Sub RefreshChildrenContacts()
            RefreshGrid(False, CurrentChar)
        End Sub

        ''' <summary>Lists the persons of the selected company (steps levels down).</summary>
        Public Sub ExpandContact(steps As Integer)
            Dim company As ContactItem = GetSelectedContact()
            If company Is Nothing OrElse steps <= 0 Then Return
            ShowItems(ExtractContacts(Fundamentals.Model.AddressBook.Contact.LoadPersonsByCompanyId(Common.MyApplication.Provider, company.ContactId), Nothing, Fundamentals.Enums.AB_ExplorerViewType.BothCompaniesAndPersons).Values.Cast(Of Object)())
        End Sub

        ''' <summary>Searches the contacts whose name holds searchFor (in the given type; all types for 0 or less).</summary>
        Public Function SearchContacts(searchFor As String, contactTypeId As Integer, contactTypeText As String, tableId As Fundamentals.Enums.TableId, showAll As Boolean, keepSelection As Boolean) As Boolean
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            If provider Is Nothing Then Return False
            Dim contacts As IEnumerable(Of Fundamentals.Model.AddressBook.Contact)
            If FlagGetContactsFromTempListOfContacts AndAlso TempListOfContacts IsNot Nothing Then
                contacts = TempListOfContacts
            Else
                contacts = Fundamentals.Model.AddressBook.Contact.LoadByContactTypeId(provider, tableId, If(contactTypeId > 0, contactTypeId.ToString(), String.Empty))
                If Not String.IsNullOrEmpty(searchFor) Then contacts = contacts.Where(Function(c) c.DisplayName IsNot Nothing AndAlso c.DisplayName.IndexOf(searchFor, StringComparison.CurrentCultureIgnoreCase) >= 0)
            End If
            Dim found As Dictionary(Of KeyRow, ContactItem) = ExtractContacts(contacts, Nothing, AB_ExplorerViewType)
            ShowItems(found.Values.Cast(Of Object)())
            Return found.Count > 0
        End Function

        ''' <summary>Lists the user groups (or the users found by a search).</summary>
        Public Sub FillGridWithUserGroups(kind As UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode)
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            If provider Is Nothing Then Return
            ShowItems(Fundamentals.Model.Users.Group.LoadAll(provider).Select(Function(g) CObj(New UserAndGroupItem(g))))
        End Sub

        Public Sub ClearFoundUsersBySearchArguments(arguments As SearchArguments)
            If arguments Is CurrentSearchArguments Then ShowItems(Nothing)
        End Sub

        ''' <summary>Lists the entries of the selected letter mailing list that pass LetterMailingFilter.</summary>
        Public Sub FillGridWithLetterMailingLists()
            Dim list As Fundamentals.Model.Nodes.LetterMailingListNode = _ContactTree?.GetSelectedLetterMailingListNode()
            If list Is Nothing OrElse Common.MyApplication.Provider Is Nothing Then
                ShowItems(Nothing)
                Return
            End If
            ShowItems(Fundamentals.Model.LetterMailing.LetterMailingListEntry.LoadByLetterMailingListId(Common.MyApplication.Provider, list.Id).Select(Function(entry) CObj(New LetterMailinigListEntryItem(entry))))
        End Sub

        Public Sub RefreshLetterMailingEntriesGrid()
            FillGridWithLetterMailingLists()
        End Sub

        Public Sub ApplyLetterMailingFilter()
            FillGridWithLetterMailingLists()
        End Sub

        ''' <summary>Lists the search criteria of the tree node.</summary>
        Public Sub FillGridWithSearchCriterias()
            Dim node As DevComponents.AdvTree.Node = _ContactTree?.SelectedNode
            Dim criteria As New List(Of Object)
            If node IsNot Nothing Then
                If node.Nodes.Count = 1 AndAlso node.Nodes(0).Name = "__dummy__" Then _ContactTree.LoadChildNodes(node)
                For Each child As DevComponents.AdvTree.Node In node.Nodes
                    If child.Tag IsNot Nothing Then criteria.Add(child.Tag)
                Next
            End If
            ShowItems(criteria)
        End Sub

        ''' <summary>Lists the projects (cases) related to the selected contact below the grid.</summary>
        Public Sub FillRelatedProjectsTreeExplorer()
            Dim contact As ContactItem = GetSelectedContact()
            RelatedProjectsTreeExplorer.Visible = (RequestShowRelatedProjects OrElse RequestShowRelatedDocuments) AndAlso contact IsNot Nothing
            RelatedProjectsTreeExplorer.OUItemList.Clear()
            If RelatedProjectsTreeExplorer.Visible AndAlso Common.MyApplication.Provider IsNot Nothing Then
                For Each item As Fundamentals.Model.HierachyItems.HierarchyItem In Fundamentals.Model.HierachyItems.HierarchyItem.LoadByItemId(Common.MyApplication.Provider, contact.ContactId)
                    RelatedProjectsTreeExplorer.OUItemList.Add(OU.OUItem.ConvertItemToOUItem(item, Nothing, Nothing, Nothing))
                Next
            End If
            RelatedProjectsTreeExplorer.RefreshGrid()
        End Sub

        Public Sub ResetLoadedRelatedItemsForContactId()
            RelatedProjectsTreeExplorer.ClearExplorer()
        End Sub
#End Region

#Region "View"
        ''' <summary>Shows companies or persons only (as tableId says) and lists the contacts again.</summary>
        Public Sub SetCheckedRadioButton(tableId As Fundamentals.Enums.TableId)
            ShowCompanyButtonItem.Checked = tableId = Fundamentals.Enums.TableId.Company
            ShowPersonButtonItem.Checked = Not ShowCompanyButtonItem.Checked
            AB_ExplorerViewType = If(ShowCompanyButtonItem.Checked, Fundamentals.Enums.AB_ExplorerViewType.Companies, Fundamentals.Enums.AB_ExplorerViewType.Persons)
        End Sub

        ''' <summary>The companies or the persons of the list (a view button clicked), listed again.</summary>
        Private Sub ShowView(tableId As Fundamentals.Enums.TableId)
            SetCheckedRadioButton(tableId)
            RefreshGrid(False, CurrentChar)
        End Sub

        ''' <summary>Stores the view as the user's address book view setting.</summary>
        Public Sub SaveAbExplorerView(view As Fundamentals.Model.Setting.SettingDropDownItemNew, refreshGrid As Boolean)
            UpdateAbExplorerView(view, refreshGrid)
        End Sub

        Public Sub UpdateAbExplorerView(view As Fundamentals.Model.Setting.SettingDropDownItemNew, refreshGrid As Boolean)
            ABColumnViewButtonItem.Text = view.ToString()
            If refreshGrid Then Me.RefreshGrid(False, CurrentChar)
        End Sub

        ''' <summary>Uses the icons of the contact type for the rows.</summary>
        Public Sub SetIcons(contactType As Fundamentals.Model.Nodes.ContactTypeItemNode)
            ItemsGridView.Tag = contactType
            ItemsGridView.Invalidate()
        End Sub

        Public Sub HideContextMenu()
            If ItemsGridView.ContextMenuStrip IsNot Nothing Then ItemsGridView.ContextMenuStrip.Hide()
        End Sub

        Public Sub BuildAndShowContextMenuForSelectedRow()
            ShowMenuAtCurrentRow(ItemsGridView)
        End Sub

        Public Sub BuildAndShowContextMenuForSelectedItem()
            ShowMenuAtCurrentRow(RootItemsGridView)
        End Sub

        Private Shared Sub ShowMenuAtCurrentRow(grid As DataGridView)
            If grid.CurrentRow Is Nothing OrElse grid.ContextMenuStrip Is Nothing Then Return
            Dim bounds As Rectangle = grid.GetRowDisplayRectangle(grid.CurrentRow.Index, True)
            grid.ContextMenuStrip.Show(grid, New Point(bounds.Left + 20, bounds.Bottom))
        End Sub
#End Region

    End Class

End Namespace
