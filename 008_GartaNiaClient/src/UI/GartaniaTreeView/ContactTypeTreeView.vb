' The address book tree of the main window, written from its callers in this part: roots for the
' contact types, the user groups (local, AD, Entra ID), the letter mailing lists, the search criteria
' and the search results; the kind of the selected node is told by CurrentTypeNode.
Namespace UI.GartaniaTreeView

    Public Class ContactTypeTreeView
        Inherits GartaniaTreeView

        ''' <summary>The kind of a node of the address book tree.</summary>
        Public Enum CurrentTypeNode
            None
            Root
            GartaNiaAddressBook
            ExternalAddressBook
            ContactType
            ' The contact list (contact type) node: its grid lists the list's companies and persons
            ' (the ribbon's checks name it Companies, its refresh GartaNiaRoot).
            Companies = ContactType
            GartaNiaRoot = ContactType
            Company
            Persons
            ContactGroup
            CompanyContactItems
            CompanyContacts
            PersonContactItems
            PersonContacts
            DefaultAddresses
            DisplayName
            Email
            EmailAccount
            Fax
            Keywords
            Mobile
            Postal
            Telephone
            Web
            Favorites
            Groups
            Users
            AllUsers
            AllUserAndUserGroups
            UserGroup
            LocalGroup
            ADGroup
            EntraIdGroup
            WebUserGroup
            WebUsersNoGroup
            Administrators
            AdministratorsGroup
            UserFoundBySearchResult
            UsersAndGroupsFoundBySearchStep1
            AGroupUser
            ALLEmployeesUser
            AnEmployeeUser
            BasicEmployeesUser
            EmployeeTreeShowChangers
            EmployeeTreeShowProceeders
            ProjectShowChangers
            ProjectShowProceeders
            ShowChangers
            ShowProceeders
            Projects
            Roles
            Jobs
            Departments
            Orders
            Invoices
            CreditNotes
            Suppliers
            ShipViaCode
            LetterMailingLists
            ALLLetterMailingList
            ClassLetterMailingList
            LetterMailingList
            LetterMailingListEntry
            LetterSearchCriteria
            ALLSearchCriteria
            ClassSearchCriteria
            SearchCriteria
            SearchRoot
            SearchItem
            SearchResults
            SavedSearch
            FastSearch
            AdvancedSearch
        End Enum

        ''' <summary>Raised (F5) to list the contacts of the selected contact type again.</summary>
        Public Event NeedRefreshContacts(contactTypeId As Integer)
        ''' <summary>Raised (F5) to run the selected search again.</summary>
        Public Event NeedRefreshFoundContacts(searchArguments As UserInterface.Contact.SearchArguments)

        Private ReadOnly _RootKinds As New Dictionary(Of DevComponents.AdvTree.Node, CurrentTypeNode)

        Public Sub New(crumbBar As DevComponents.DotNetBar.CrumbBar)
            MyBase.New(crumbBar)
            TreeType = Fundamentals.Enums.TreeType.ContactType
            ' It fills the address book's panel, which its caller adds it to as it is.
            Dock = DockStyle.Fill
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            If Nodes.Count = 0 Then LoadRootNodes()
        End Sub

        ''' <summary>Builds the roots of the tree.</summary>
        Public Sub LoadRootNodes()
            Nodes.Clear()
            _RootKinds.Clear()
            If Provider Is Nothing Then Return
            AddRoot(Fundamentals.Enums.VirtualNodeType.AddressBookRoot, "@Settings_Addressbook", CurrentTypeNode.GartaNiaAddressBook)
            AddRoot(Fundamentals.Enums.VirtualNodeType.AllUsersRoot, "@General_GroupsAndUsers", CurrentTypeNode.AllUsers)
            AddRoot(Fundamentals.Enums.VirtualNodeType.GroupRoot, "@General_Groups", CurrentTypeNode.Groups)
            AddRoot(Fundamentals.Enums.VirtualNodeType.ContactLocalGroupRoot, "@General_LocalGroups", CurrentTypeNode.LocalGroup)
            AddRoot(Fundamentals.Enums.VirtualNodeType.ContactADGroupRoot, "@General_ADGroups", CurrentTypeNode.ADGroup)
            AddRoot(Fundamentals.Enums.VirtualNodeType.ContactEntraIdGroupRoot, "@Addressbook_EntraIdGroups", CurrentTypeNode.EntraIdGroup)
            AddRoot(Fundamentals.Enums.VirtualNodeType.LetterMailingListsRoot, "@Addressbook_LetterMailingLists", CurrentTypeNode.LetterMailingLists)
            AddRoot(Fundamentals.Enums.VirtualNodeType.SearchCriteriaRoot, "@Addressbook_SearchCriteria", CurrentTypeNode.LetterSearchCriteria)
            AddRoot(Fundamentals.Enums.VirtualNodeType.SearchRoot, "@General_SearchResults", CurrentTypeNode.SearchRoot)
        End Sub

        Private Sub AddRoot(virtualType As Fundamentals.Enums.VirtualNodeType, labelKey As String, kind As CurrentTypeNode)
            Dim model As New Fundamentals.Model.Nodes.VirtualNode(Provider) With {.VirtualNodeType = virtualType, .Name = Client.Label.GetLabel(labelKey)}
            model.HasChildren = kind <> CurrentTypeNode.AllUsers AndAlso kind <> CurrentTypeNode.SearchRoot
            Dim node As DevComponents.AdvTree.Node = CreateTreeNode(model)
            _RootKinds(node) = kind
            Nodes.Add(node)
        End Sub

        Protected Overrides Function LoadChildren(model As Fundamentals.Model.Nodes.NodeBase) As IEnumerable(Of Fundamentals.Model.Nodes.NodeBase)
            Dim virtualNode As Fundamentals.Model.Nodes.VirtualNode = TryCast(model, Fundamentals.Model.Nodes.VirtualNode)
            If virtualNode IsNot Nothing Then
                Select Case virtualNode.VirtualNodeType
                    Case Fundamentals.Enums.VirtualNodeType.AddressBookRoot
                        Return Fundamentals.Model.Nodes.ContactTypeItemNode.LoadTreeLevel(Provider, 0, model.NodeType)
                    Case Fundamentals.Enums.VirtualNodeType.GroupRoot, Fundamentals.Enums.VirtualNodeType.ContactLocalGroupRoot,
                         Fundamentals.Enums.VirtualNodeType.ContactADGroupRoot, Fundamentals.Enums.VirtualNodeType.ContactEntraIdGroupRoot
                        Return Fundamentals.Model.Nodes.GroupNode.LoadTreeLevel(Provider, model.Id, model.NodeType)
                    Case Fundamentals.Enums.VirtualNodeType.LetterMailingListsRoot
                        Return Fundamentals.Model.Nodes.LetterMailingListNode.LoadTreeLevel(Provider, model.Id, model.NodeType)
                    Case Fundamentals.Enums.VirtualNodeType.SearchCriteriaRoot
                        Return Fundamentals.Model.Nodes.SearchCriteriaNode.LoadTreeLevel(Provider, model.Id, model.NodeType)
                End Select
            End If
            If TypeOf model Is Fundamentals.Model.Nodes.GroupNode Then Return Fundamentals.Model.Nodes.GroupNode.LoadTreeLevel(Provider, model.Id, model.NodeType)
            If TypeOf model Is Fundamentals.Model.Nodes.LetterMailingListNode Then Return Fundamentals.Model.Nodes.LetterMailingListEntryNode.LoadTreeLevel(Provider, model.Id, model.NodeType)
            Return MyBase.LoadChildren(model)
        End Function

        ''' <summary>The kind of node, from the root it stands under and its model.</summary>
        Public Function GetTypeNode(node As DevComponents.AdvTree.Node) As CurrentTypeNode
            If node Is Nothing Then Return CurrentTypeNode.None
            Dim kind As CurrentTypeNode
            If _RootKinds.TryGetValue(node, kind) Then Return kind
            If TypeOf node.Tag Is UserInterface.Contact.SearchArguments Then Return CurrentTypeNode.SearchResults
            Dim model As Object = node.Tag
            If TypeOf model Is Fundamentals.Model.Nodes.ContactTypeItemNode Then Return CurrentTypeNode.ContactType
            If TypeOf model Is Fundamentals.Model.Nodes.LetterMailingListNode Then Return CurrentTypeNode.LetterMailingList
            If TypeOf model Is Fundamentals.Model.Nodes.LetterMailingListEntryNode Then Return CurrentTypeNode.LetterMailingListEntry
            If TypeOf model Is Fundamentals.Model.Nodes.SearchCriteriaNode Then Return CurrentTypeNode.SearchCriteria
            If TypeOf model Is Fundamentals.Model.Nodes.GroupNode Then Return CurrentTypeNode.Users
            Return CurrentTypeNode.None
        End Function

        ''' <summary>The kind of the selected node.</summary>
        Public ReadOnly Property SelectedTypeNode As CurrentTypeNode
            Get
                Return GetTypeNode(SelectedNode)
            End Get
        End Property

        Private Function GetRootNode(kind As CurrentTypeNode) As DevComponents.AdvTree.Node
            Return _RootKinds.Where(Function(pair) pair.Value = kind).Select(Function(pair) pair.Key).FirstOrDefault()
        End Function

        Public Function GetContactTypeRootNode() As DevComponents.AdvTree.Node
            Return GetRootNode(CurrentTypeNode.GartaNiaAddressBook)
        End Function

        Public Function GetUserGroupRootNode() As DevComponents.AdvTree.Node
            Return GetRootNode(CurrentTypeNode.Groups)
        End Function

        Public Function GetLocalGroupRootNode() As DevComponents.AdvTree.Node
            Return GetRootNode(CurrentTypeNode.LocalGroup)
        End Function

        Public Function GetADGroupRootNode() As DevComponents.AdvTree.Node
            Return GetRootNode(CurrentTypeNode.ADGroup)
        End Function

        Public Function GetEntraIdGroupRootNode() As DevComponents.AdvTree.Node
            Return GetRootNode(CurrentTypeNode.EntraIdGroup)
        End Function

        Public Function GetLetterMailingListRootNode() As DevComponents.AdvTree.Node
            Return GetRootNode(CurrentTypeNode.LetterMailingLists)
        End Function

        Public Function GetLetterSearchCriteriaRootNode() As DevComponents.AdvTree.Node
            Return GetRootNode(CurrentTypeNode.LetterSearchCriteria)
        End Function

        Public Function GetRootNodeForSearchResult() As DevComponents.AdvTree.Node
            Return GetRootNode(CurrentTypeNode.SearchRoot)
        End Function

        ''' <summary>The model of the selected node.</summary>
        Public Function GetSelectedNode() As Fundamentals.Model.Nodes.NodeBase
            Return SelectedNodeBase
        End Function

        ''' <summary>The id of the selected node's model; 0 when none.</summary>
        Public Function GetSelectedNodeId() As Integer
            Return If(SelectedNodeBase Is Nothing, 0, SelectedNodeBase.Id)
        End Function

        ''' <summary>The contact type of the selected node or of its nearest contact type parent.</summary>
        Public Function GetSelectedContactType() As Fundamentals.Model.Nodes.ContactTypeItemNode
            Dim node As DevComponents.AdvTree.Node = SelectedNode
            While node IsNot Nothing
                If TypeOf node.Tag Is Fundamentals.Model.Nodes.ContactTypeItemNode Then Return DirectCast(node.Tag, Fundamentals.Model.Nodes.ContactTypeItemNode)
                node = node.Parent
            End While
            Return Nothing
        End Function

        Public Function GetSelectedGroupNode() As Fundamentals.Model.Nodes.GroupNode
            Return TryCast(SelectedNode?.Tag, Fundamentals.Model.Nodes.GroupNode)
        End Function

        Public Function GetSelectedGroupNodeParent() As Fundamentals.Model.Nodes.GroupNode
            Return TryCast(SelectedNode?.Parent?.Tag, Fundamentals.Model.Nodes.GroupNode)
        End Function

        Public Function GetSelectedLetterMailingListNode() As Fundamentals.Model.Nodes.LetterMailingListNode
            Dim node As DevComponents.AdvTree.Node = SelectedNode
            While node IsNot Nothing
                If TypeOf node.Tag Is Fundamentals.Model.Nodes.LetterMailingListNode Then Return DirectCast(node.Tag, Fundamentals.Model.Nodes.LetterMailingListNode)
                node = node.Parent
            End While
            Return Nothing
        End Function

        Public Function GetSelectedSearchArguments() As UserInterface.Contact.SearchArguments
            Return TryCast(SelectedNode?.Tag, UserInterface.Contact.SearchArguments)
        End Function

        ''' <summary>True when node is the root of all users.</summary>
        Public Shared Function IsNodeVirtualAndAllUsers(node As DevComponents.AdvTree.Node) As Boolean
            Dim model As Fundamentals.Model.Nodes.VirtualNode = TryCast(node?.Tag, Fundamentals.Model.Nodes.VirtualNode)
            Return model IsNot Nothing AndAlso model.VirtualNodeType = Fundamentals.Enums.VirtualNodeType.AllUsersRoot
        End Function

        Public Sub SelectAllUsersNode()
            SelectAndShowNode(GetRootNode(CurrentTypeNode.AllUsers))
        End Sub

        Public Sub SelectContactTypeNode(contactTypeId As Integer)
            Dim root As DevComponents.AdvTree.Node = GetContactTypeRootNode()
            If root Is Nothing Then Return
            SelectAndShowNode(FindNode(root.Nodes, Function(m) TypeOf m Is Fundamentals.Model.Nodes.ContactTypeItemNode AndAlso m.Id = contactTypeId, 2))
        End Sub

        ''' <summary>Selects the child group (of the selected group) with the given id.</summary>
        Public Sub SelectChildGroupNode(groupId As Integer)
            If SelectedNode Is Nothing Then Return
            SelectAndShowNode(FindNode(SelectedNode.Nodes, Function(m) TypeOf m Is Fundamentals.Model.Nodes.GroupNode AndAlso m.Id = groupId, 1))
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode <> Keys.F5 Then Return
            Dim arguments As UserInterface.Contact.SearchArguments = GetSelectedSearchArguments()
            If arguments IsNot Nothing Then
                RaiseEvent NeedRefreshFoundContacts(arguments)
            ElseIf GetSelectedContactType() IsNot Nothing Then
                RaiseEvent NeedRefreshContacts(GetSelectedContactType().Id)
            End If
        End Sub
    End Class

End Namespace
