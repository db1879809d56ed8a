' When an address-book tree node is chosen, RefreshContactExplorer reads that node's Tag to pick a
' column view and rebuild the column-view dropdown. It then refreshes and shows the
' ContactGroupExplorer docked in the document area, and last it rechecks the ribbon buttons.
' EnsureContactExplorerIsAddedToTheForm covers only the docking step, for callers that need the
' explorer present without a refresh. RefreshABTree reloads the children of one root branch of
' ContactTree through the shared tree node watcher. SetABRibbonIcons swaps the contact-creation
' button images for a contact type. The AB_Locate methods either load a record by id and pass it
' on, or ask ContactTree to select a node.
Imports DevComponents.DotNetBar
Imports DevComponents.AdvTree
Imports GartaNia.Client.Common
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Contact
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.Watchers
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Model.Preferences
Imports GartaNia.Functions

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits FormBase
    Implements IMessageFilter
    Implements IHiddableForm
    Implements IHotKeysDefinable


#Region "New Ribbon Handling"

#Region "Address book"

    ''' <summary>
    ''' Works in three phases: it inspects oNode.Tag to set the column view and rebuild the
    ''' dropdown, refreshes the explorer grid (reusing a docked explorer or adding it the first
    ''' time), then triggers ribbon rechecks and feature ads. oNode may be Nothing, in which case
    ''' only the second and third phases run, with no explorer view.
    ''' </summary>
    Public Sub RefreshContactExplorer(ByVal oNode As Node, ByVal needReloadLetters As Boolean, ByVal needSetCurrentChar As String, ByVal reloadData As Boolean)
        ' Set default logic on select currentChar
        If String.IsNullOrEmpty(needSetCurrentChar) Then
            ' A null or empty letter argument becomes the same marker string the search paths pass
            ' to RefreshGrid, so the contact-type refresh never receives an empty value.
            needSetCurrentChar = "Show&First&Letter"
        End If
        ' isSearchNode decides which RefreshGrid call is made, columnView is the ExplorerViewId to
        ' mark as checked, loadedExplorerView is handed to the explorer, and selectionInfo is
        ' restored after the grid is refilled.
        Dim isSearchNode As Boolean = False
        Dim columnView As Integer = 0
        Dim loadedExplorerView As ExplorerView = Nothing
        Dim selectionInfo As ExplorerSelectionInfo = Nothing
        If (oNode IsNot Nothing) Then
            If (oNode.Tag IsNot Nothing) Then
                If (TypeOf (oNode.Tag) Is NodeBase) Then
                    ' Clears the node's cached explorer-view relation before the contact-type
                    ' branch reads that relation further down.
                    CType(oNode.Tag, NodeBase).ClearExplorerViewUserRelationCache()
                End If
                If (TypeOf (oNode.Tag) Is ContactTypeItemNode) Then
                    Dim contactTypeNode As ContactTypeItemNode = CType(oNode.Tag, ContactTypeItemNode)

                    columnView = contactTypeNode.ColumnView

                    ' True only when the Tag is both a ContactTypeItemNode and a VirtualNode; such
                    ' nodes later get the search-style grid refresh.
                    isSearchNode = (TypeOf (oNode.Tag) Is VirtualNode)

                    ' Load explorer view
                    If (columnView > 0) Then
                        ' A positive ColumnView is looked up by id. If the view exists, the
                        ' dropdown caption shows its name in red; if it is missing, or the id is 0
                        ' or less, the plain caption with default colour is used.
                        loadedExplorerView = ExplorerView.LoadById(MyApplication.Provider, columnView, True)
                        If (loadedExplorerView IsNot Nothing) Then
                            Me.ContactGroupExplorer.ABColumnViewButtonItem.Text = String.Format("{0} ({1})", Label.GetLabel("@General_PersonalColumnView"), loadedExplorerView.DisplayName)
                            Me.ContactGroupExplorer.ABColumnViewButtonItem.ForeColor = Color.Red
                        Else
                            Me.ContactGroupExplorer.ABColumnViewButtonItem.Text = Label.GetLabel("@General_PersonalColumnView")
                            Me.ContactGroupExplorer.ABColumnViewButtonItem.ForeColor = Color.Empty
                        End If
                    Else
                        Me.ContactGroupExplorer.ABColumnViewButtonItem.Text = Label.GetLabel("@General_PersonalColumnView")
                        Me.ContactGroupExplorer.ABColumnViewButtonItem.ForeColor = Color.Empty
                    End If

                    ' dont' load from cache
                    Dim explorerViewItems As GartaNiaObjectList(Of ExplorerView) = ExplorerView_LoadByTypeCache.Load(MyApplication.Provider, ExplorerView.ExplorerViewType.ContactColumnView, False)

                    ' The submenu is emptied on every refresh, so items and their Click handlers
                    ' are rebuilt from scratch rather than accumulating.
                    Me.ContactGroupExplorer.ABColumnViewButtonItem.SubItems.Clear()
                    If (explorerViewItems IsNot Nothing) Then
                        ' The entry with id 0 stands for the default view. If the loaded list has
                        ' none, a new one with the default label is inserted at index 0 so it is
                        ' always listed first.
                        Dim explorerViewDefault As ExplorerView = explorerViewItems.Where(Function(o) o.ExplorerViewId = 0).FirstOrDefault()
                        If (explorerViewDefault Is Nothing) Then
                            explorerViewDefault = ExplorerView.Create(MyApplication.Provider)
                            explorerViewDefault.ExplorerViewId = 0
                            explorerViewDefault.DisplayName = Label.GetLabel("@General_default")

                            explorerViewItems.Insert(0, explorerViewDefault)
                        End If

                        ' Check if exists relation for current user and node. If yes check menu item which is answer for it, no, check "default"

                        Dim userRelation As ExplorerViewUserRelation = Nothing
                        ' The cached relation is used when the node reports it as filled;
                        ' otherwise it is fetched for the current user id, the node id and the
                        ' node type.
                        If (CType(oNode.Tag, NodeBase).ExplorerViewUserRelationCacheFilled) Then
                            userRelation = CType(oNode.Tag, NodeBase).ExplorerViewUserRelation
                        Else
                            userRelation = ExplorerViewUserRelation.GetRelationForUserAndNode(MyApplication.Provider, MyApplication.Provider.CurrentUser.UserId, CType(oNode.Tag, NodeBase).Id, CType(oNode.Tag, NodeBase).NodeType)
                        End If
                        ' The default entry shows which personal view it currently resolves to.
                        ' For example, with no relation (or a relation pointing at id 0) and a
                        ' loaded view named Sales, the default item text becomes the default label
                        ' followed by "(Sales)".
                        If ((userRelation Is Nothing And loadedExplorerView IsNot Nothing) Or (userRelation IsNot Nothing AndAlso userRelation.ExplorerViewId = 0 And loadedExplorerView IsNot Nothing)) Then
                            explorerViewDefault.DisplayName = String.Format("{0} ({1})", Label.GetLabel("@General_default"), loadedExplorerView.DisplayName)
                        End If

                        For Each explorerViewItem As ExplorerView In explorerViewItems
                            Dim explorerViewButtonItem As New ButtonItem()
                            explorerViewButtonItem.Tag = explorerViewItem
                            explorerViewButtonItem.Text = explorerViewItem.DisplayName
                            AddHandler explorerViewButtonItem.Click, AddressOf ABExplorerViewItem_Click
                            ' Exactly one item ends up checked and disabled. If the user relation
                            ' points at the node's columnView, that view's item is chosen.
                            ' Otherwise the id-0 default is chosen: for example, columnView 5 with
                            ' relation view 3, or no relation, checks the default. Other items
                            ' keep ButtonItem's initial state.
                            If (userRelation IsNot Nothing AndAlso userRelation.ExplorerViewId = columnView) Then
                                If (userRelation.ExplorerViewId = explorerViewItem.ExplorerViewId) Then
                                    explorerViewButtonItem.Enabled = False
                                    explorerViewButtonItem.Checked = True
                                End If
                            Else
                                If (explorerViewItem.ExplorerViewId = 0) Then
                                    explorerViewButtonItem.Enabled = False
                                    explorerViewButtonItem.Checked = True
                                End If
                            End If
                            Me.ContactGroupExplorer.ABColumnViewButtonItem.SubItems.Add(explorerViewButtonItem)
                        Next
                    End If

                ElseIf (TypeOf (oNode.Tag) Is SearchArguments OrElse (TypeOf (oNode.Tag) Is VirtualNode AndAlso CType(oNode.Tag, VirtualNode).VirtualNodeType = VirtualNodeType.AddressBookSavedSearch)) Then
                    ' Saved searches take their column view from the SearchArguments themselves
                    ' and are refreshed like ordinary nodes, not as search nodes.
                    If (TypeOf (oNode.Tag) Is SearchArguments) Then
                        Dim nodeSearchArguments As SearchArguments = CType(oNode.Tag, SearchArguments)
                        columnView = nodeSearchArguments.ColumnView

                        isSearchNode = False
                    ElseIf ((TypeOf (oNode.Tag) Is VirtualNode) AndAlso (CType(oNode.Tag, VirtualNode).VirtualNodeType = VirtualNodeType.AddressBookSavedSearch)) Then
                        ' For the saved-search virtual node, the column view comes from the first
                        ' address-book search preference, but only when the custom explorer-view
                        ' button state is on; otherwise columnView stays 0.
                        isSearchNode = True
                        If GetABCustomExplorerViewButtonState() Then
                            Dim searchPreferences = PreferencesCache.GetAddressBookSearchPreferences()
                            If Not searchPreferences Is Nothing AndAlso searchPreferences.Count > 0 Then
                                columnView = searchPreferences(0).ColumnView
                            Else
                                columnView = 0
                            End If
                        End If
                    End If

                    ' Load explorer view
                    If (columnView > 0) Then
                        loadedExplorerView = ExplorerView.LoadById(MyApplication.Provider, columnView, True)
                        If (loadedExplorerView IsNot Nothing) Then
                            Me.ContactGroupExplorer.ABColumnViewButtonItem.Text = String.Format("{0} ({1})", Label.GetLabel("@General_PersonalColumnView"), loadedExplorerView.DisplayName)
                            Me.ContactGroupExplorer.ABColumnViewButtonItem.ForeColor = Color.Red
                        Else
                            Me.ContactGroupExplorer.ABColumnViewButtonItem.Text = Label.GetLabel("@General_PersonalColumnView")
                            Me.ContactGroupExplorer.ABColumnViewButtonItem.ForeColor = Color.Empty
                        End If
                    Else
                        ' Negative ids are normalised to 0, so the loop below checks the id-0
                        ' entry if the list contains one. Unlike the contact-type branch, no
                        ' default entry is inserted here.
                        columnView = 0
                        Me.ContactGroupExplorer.ABColumnViewButtonItem.Text = Label.GetLabel("@General_PersonalColumnView")
                        Me.ContactGroupExplorer.ABColumnViewButtonItem.ForeColor = Color.Empty
                    End If

                    ' dont' load from cache
                    Dim explorerViewItems As GartaNiaObjectList(Of ExplorerView) = ExplorerView_LoadByTypeCache.Load(MyApplication.Provider, ExplorerView.ExplorerViewType.ContactColumnView, False)

                    Me.ContactGroupExplorer.ABColumnViewButtonItem.SubItems.Clear()
                    If (explorerViewItems IsNot Nothing) Then
                        For Each explorerViewItem As ExplorerView In explorerViewItems
                            Dim explorerViewButtonItem As New ButtonItem()
                            explorerViewButtonItem.Tag = explorerViewItem
                            explorerViewButtonItem.Text = explorerViewItem.DisplayName
                            AddHandler explorerViewButtonItem.Click, AddressOf ABExplorerViewItem_Click
                            ' Every item's Enabled and Checked state is set explicitly; the active
                            ' view is disabled so it cannot be picked again.
                            If (columnView = explorerViewItem.ExplorerViewId) Then
                                explorerViewButtonItem.Enabled = False
                                explorerViewButtonItem.Checked = True
                            Else
                                explorerViewButtonItem.Enabled = True
                                explorerViewButtonItem.Checked = False
                            End If
                            Me.ContactGroupExplorer.ABColumnViewButtonItem.SubItems.Add(explorerViewButtonItem)
                        Next
                    End If

                ElseIf (TypeOf (oNode.Tag) Is String) Then
                    ' A plain "RootSearch" string tag only switches to the search-style refresh;
                    ' the column-view dropdown is left as it was.
                    If (CType(oNode.Tag, String) = "RootSearch") Then
                        isSearchNode = True
                    End If

                End If
            End If

        End If

        ' Refresh grid
        Dim selectedTypeNode = ContactTree.SelectedTypeNode
        ' The tree's selected type is read once here and drives the refresh, show and ribbon
        ' decisions below.
        Me.ContactGroupExplorer.Dock = DockStyle.Fill

        ' Two paths follow: an explorer already docked in the document area is reused and keeps
        ' its selection, or the form's own explorer is added for the first time.
        Dim existingExplorerControl As Control = FindOnDocumentArea(Function(candidate) TypeOf (candidate) Is ContactGroupExplorer, "ContactGroupExplorer")
        If (existingExplorerControl IsNot Nothing) Then
            ' The explorer is hidden while it is reconfigured and refilled, and shown again after
            ' the Using block.
            HideExplorerInDocumentArea(existingExplorerControl)
            Dim ContactGroupExplorerAB As ContactGroupExplorer = CType(existingExplorerControl, ContactGroupExplorer)
            Dim explorerSearchArguments As SearchArguments
            If (oNode IsNot Nothing AndAlso TypeOf (oNode.Tag) Is SearchArguments) Then
                explorerSearchArguments = CType(oNode.Tag, SearchArguments)
            Else
                explorerSearchArguments = Nothing
            End If
            ContactGroupExplorerAB.ExplorerView = loadedExplorerView
            ' CanGenerateEvent stays False while the grid is refilled and is set back to True only
            ' for non-external address books, just before the saved selection is reapplied.
            ContactGroupExplorerAB.CanGenerateEvent = False
            ContactGroupExplorerAB.CurrentSearchArguments = explorerSearchArguments

            ' The fill manager is given to the explorer only inside this Using block, so it spans
            ' the grid refresh and selection restore and is disposed before the final Show.
            Using fillManager = New Client.UserInterface.General.ExecutingManager(AddressOf ContactGroupExplorerAB.FillRelatedProjectsTreeExplorer, "GartaNiaExplorerAB.RefreshContactExplorer 1")
                ContactGroupExplorerAB.FillRelatedProjectsTreeExplorerManager = fillManager

                If (isSearchNode) Then
                    ' Search nodes always reload letters with the marker string, ignoring
                    ' needReloadLetters, needSetCurrentChar and reloadData.
                    ContactGroupExplorerAB.RefreshGrid(True, "Show&First&Letter")
                Else
                    Dim afterNodeSelectFlag As Boolean = Me.ContactGroupExplorer.OnContactTreeAfterNodeSelectFlag

                    ' Outside Favorites, a pending after-node-select flag forces a letter reload
                    ' and skips capturing the selection, leaving selectionInfo Nothing. For
                    ' example, flag True on a ContactType node gives needReloadLetters True and no
                    ' restored selection. In Favorites, or with the flag off, the current
                    ' selection is captured so it survives the refresh.
                    If selectedTypeNode <> ContactTypeTreeView.CurrentTypeNode.Favorites Then
                        needReloadLetters = needReloadLetters OrElse afterNodeSelectFlag
                    End If
                    If afterNodeSelectFlag And Not (selectedTypeNode = ContactTypeTreeView.CurrentTypeNode.Favorites) Then
                        needReloadLetters = True
                    Else
                        selectionInfo = ContactGroupExplorerAB.GetExplorerSelectionInfo()
                    End If

                    ContactGroupExplorerAB.ExplorerSelectionInfo = selectionInfo
                    ContactGroupExplorerAB.RefreshGrid(needReloadLetters, needSetCurrentChar, reloadData)
                End If
                ' External and GartaNia address books skip this early Show; every type is still
                ' shown once the Using block ends.
                Select Case selectedTypeNode
                    Case ContactTypeTreeView.CurrentTypeNode.ExternalAddressBook
                    Case ContactTypeTreeView.CurrentTypeNode.GartaNiaAddressBook
                    Case Else
                        ContactGroupExplorerAB.Show()
                End Select
                ' For the external address book, events stay disabled and no selection is
                ' reapplied.
                If selectedTypeNode <> ContactTypeTreeView.CurrentTypeNode.ExternalAddressBook Then
                    ' Set selection
                    ContactGroupExplorerAB.CanGenerateEvent = True
                    ContactGroupExplorerAB.ExplorerSelectionInfo = selectionInfo
                    ContactGroupExplorerAB.SetExplorerBySelectionInfo(selectionInfo)
                End If
            End Using

            ContactGroupExplorerAB.Show()
        Else
            ' On the first-time path, the explorer is docked and then hidden, mirroring
            ' EnsureContactExplorerIsAddedToTheForm, before it is configured.
            AddExplorerToDocumentArea(Me.ContactGroupExplorer)
            HideExplorerInDocumentArea(Me.ContactGroupExplorer)
            With Me.ContactGroupExplorer
                .ExplorerView = loadedExplorerView

                Using fillManager = New Client.UserInterface.General.ExecutingManager(AddressOf .FillRelatedProjectsTreeExplorer, "GartaNiaExplorerAB.RefreshContactExplorer 2")
                    .FillRelatedProjectsTreeExplorerManager = fillManager

                    Dim explorerSearchArguments As SearchArguments = Nothing

                    ' The initial search arguments come from the stored address-book preferences,
                    ' with contact type -1 and the matching small default image; without
                    ' preferences no search arguments are set.
                    If Me.AddressBookPreferences IsNot Nothing Then
                        Dim contactTypeId As Integer = -1
                        With Me.AddressBookPreferences
                            Dim filterTableId As TableId = .FilterOption
                            Dim searchForText As String = .SearchFor

                            ' Only Company, Person and PrimaryPerson are valid filters here; any
                            ' other TableId from preferences falls back to Company.
                            If filterTableId <> Fundamentals.Enums.TableId.Company AndAlso _
                                filterTableId <> Fundamentals.Enums.TableId.Person AndAlso _
                                    filterTableId <> Fundamentals.Enums.TableId.PrimaryPerson Then
                                filterTableId = Fundamentals.Enums.TableId.Company
                            End If

                            Dim defaultImage As Image = ABGetImageByContactTypeIdAndTableId(contactTypeId, filterTableId, ImageResolution.Small)
                            explorerSearchArguments = New SearchArguments(filterTableId, searchForText, contactTypeId, String.Empty, Nothing, Nothing, Nothing, Nothing, Nothing, defaultImage)
                        End With
                    End If
                    ' The selection is taken from the explorer's own stored ExplorerSelectionInfo
                    ' rather than GetExplorerSelectionInfo, and written back unchanged.
                    selectionInfo = .ExplorerSelectionInfo
                    .CanGenerateEvent = False
                    .ExplorerSelectionInfo = selectionInfo
                    .CurrentSearchArguments = explorerSearchArguments

                    ' User and group nodes (all users, user, local, AD and Entra ID groups) turn
                    ' off the related-projects request before the grid is shown.
                    If selectedTypeNode = ContactTypeTreeView.CurrentTypeNode.AllUsers OrElse selectedTypeNode = ContactTypeTreeView.CurrentTypeNode.UserGroup OrElse selectedTypeNode = ContactTypeTreeView.CurrentTypeNode.LocalGroup OrElse selectedTypeNode = ContactTypeTreeView.CurrentTypeNode.ADGroup OrElse selectedTypeNode = ContactTypeTreeView.CurrentTypeNode.EntraIdGroup Then
                        .RequestShowRelatedProjects = False
                    End If

                    ' Unlike the reuse path, the explorer is shown before RefreshGrid, and letters
                    ' are always reloaded.
                    .Show()
                    .RefreshGrid(True, "Show&First&Letter", reloadData)

                    ' Set selection
                    .CanGenerateEvent = True
                    .SetExplorerBySelectionInfo(selectionInfo)
                End Using

            End With
        End If


        ' Ribbon buttons are rechecked only for a single contact type, Favorites, the GartaNia
        ' address book and saved searches.
        Dim isSingleItemType = selectedTypeNode = ContactTypeTreeView.CurrentTypeNode.ContactType OrElse selectedTypeNode = ContactTypeTreeView.CurrentTypeNode.Favorites

        If isSingleItemType OrElse selectedTypeNode = ContactTypeTreeView.CurrentTypeNode.GartaNiaAddressBook OrElse selectedTypeNode = ContactTypeTreeView.CurrentTypeNode.SavedSearch Then

            ' CheckABRibbonButtons is wrapped in a manager that is registered through
            ' SetCheckABRibbonButtonsManager and disposed when the Using block ends.
            Using checkManager = New Client.UserInterface.General.ExecutingManager(AddressOf CheckABRibbonButtons, "GartaNiaExplorerAB.RefreshContactExplorer")
                SetCheckABRibbonButtonsManager(checkManager)
            End Using

        End If

        ' Feature ads are offered only for buttons that are currently visible, each anchored to
        ' its own button.
        If Me.ContactGroupExplorer.ABColumnViewButtonItem.Visible Then
            MyApplication.ShowFeatureAd(Fundamentals.Model.Feature.FeatureEnum.AddressbookColumnView, Me.ContactGroupExplorer.ABColumnViewButtonItem, Me)
        End If

        If Me.ABUserManageResponsibleRibbonButton.Visible Then
            MyApplication.ShowFeatureAd(Fundamentals.Model.Feature.FeatureEnum.AddressbookManageResponsible, Me.ABUserManageResponsibleRibbonButton, Me)
        End If

    End Sub

    ''' <summary>
    ''' Does nothing when the explorer field is Nothing. If an explorer is already docked, only Dock
    ''' is reset; otherwise the form's explorer is added, hidden and then shown, without any grid
    ''' refresh.
    ''' </summary>
    Public Sub EnsureContactExplorerIsAddedToTheForm()
        If Me.ContactGroupExplorer Is Nothing Then
            Return
        End If

        Me.ContactGroupExplorer.Dock = DockStyle.Fill

        Dim existingExplorerControl As Control = FindOnDocumentArea(Function(candidate) TypeOf (candidate) Is ContactGroupExplorer, "ContactGroupExplorer")
        If existingExplorerControl Is Nothing Then
            AddExplorerToDocumentArea(Me.ContactGroupExplorer)
            HideExplorerInDocumentArea(Me.ContactGroupExplorer)
            Me.ContactGroupExplorer.Show()
        End If
    End Sub

    ''' <summary>
    ''' Each supported type maps to one root node whose children are reloaded. Any other type, an
    ''' empty tree, an EmailAccount request (root Nothing) or a root without a NodeBase tag returns
    ''' without doing anything.
    ''' </summary>
    Public Sub RefreshABTree(ByVal currentTypeNode As ContactTypeTreeView.CurrentTypeNode, Optional ByVal respondToSelect As Boolean = True)
        If Me.ContactTree Is Nothing OrElse Me.ContactTree.Nodes.Count = 0 Then
            Return
        End If
        respondToSelect = respondToSelect
        Dim rootNode As Node = Nothing
        Select Case currentTypeNode
            Case ContactTypeTreeView.CurrentTypeNode.LocalGroup
                rootNode = ContactTree.GetLocalGroupRootNode()
            Case ContactTypeTreeView.CurrentTypeNode.UserGroup
                rootNode = ContactTree.GetUserGroupRootNode()
            Case ContactTypeTreeView.CurrentTypeNode.GartaNiaAddressBook
                rootNode = ContactTree.GetContactTypeRootNode()
            Case ContactTypeTreeView.CurrentTypeNode.ADGroup
                rootNode = ContactTree.GetADGroupRootNode()
            Case ContactTypeTreeView.CurrentTypeNode.EntraIdGroup
                rootNode = ContactTree.GetEntraIdGroupRootNode()
            Case ContactTypeTreeView.CurrentTypeNode.LetterMailingList
                rootNode = ContactTree.GetLetterMailingListRootNode()
            Case ContactTypeTreeView.CurrentTypeNode.LetterSearchCriteria
                rootNode = ContactTree.GetLetterSearchCriteriaRootNode()
            Case ContactTypeTreeView.CurrentTypeNode.EmailAccount
                rootNode = Nothing
            Case Else
                Return
        End Select

        If rootNode Is Nothing OrElse rootNode.Tag Is Nothing OrElse Not (TypeOf (rootNode.Tag) Is NodeBase) Then
            Return
        End If

        Dim rootNodeBase As NodeBase = DirectCast(rootNode.Tag, NodeBase)
        ' The two calls differ only in the fourth argument, which is True just for the
        ' search-criteria root; all other arguments, including the trailing True, are the same.
        If currentTypeNode = ContactTypeTreeView.CurrentTypeNode.LetterSearchCriteria Then
            ' ensure the search criteria nodes are reloaded from the DB
            GartaniaTreeNodeWatcher.Instance.RefreshChildren(rootNodeBase.Id, rootNodeBase.NodeType, ContactTree, True, Fundamentals.Enums.NodeKind.None, False, 0, Fundamentals.Enums.NodeType.None, -1L, True)
        Else
            GartaniaTreeNodeWatcher.Instance.RefreshChildren(rootNodeBase.Id, rootNodeBase.NodeType, ContactTree, False, Fundamentals.Enums.NodeKind.None, False, 0, Fundamentals.Enums.NodeType.None, -1L, True)
        End If

        respondToSelect = True


    End Sub

    ''' <summary>
    ''' A missing contact type, or one with Id 0, resets all six creation buttons to the default
    ''' icons. Otherwise the company, person and primary-person icon groups each fall back to
    ''' defaults independently when their 16x16 image is absent.
    ''' </summary>
    Public Sub SetABRibbonIcons(ByVal contactType As ContactTypeItemNode)
        If contactType Is Nothing OrElse contactType.Id = 0 Then
            Me.ABCreateCompanyButtonItem.Image = DefaultCompanyIcon
            Me.ABCreatePersonButtonItem.Image = DefaultPersonIcon
            Me.ABCreatePersonToCompanyButtonItem.Image = DefaultPersonIcon
            Me.ABCreateAttachCompanyButtonItem.Image = DefaultCompanyShortcutIcon
            Me.ABPrimaryPersonButtonItem.Image = DefaultPrimaryPersonIcon
            Me.AttachPersonButtonItem.Image = DefaultPersonShortcutIcon
        Else
            ' ----- Company icons -----
            If contactType.CompanyIcon IsNot Nothing AndAlso contactType.CompanyIcon.Image16x16 IsNot Nothing Then
                ' The attach-company button uses the shortcut image of the same company icon; only
                ' Image16x16 is checked before both are assigned.
                Me.ABCreateCompanyButtonItem.Image = contactType.CompanyIcon.Image16x16
                Me.ABCreateAttachCompanyButtonItem.Image = contactType.CompanyIcon.ShortcutImage16x16
            Else
                Me.ABCreateCompanyButtonItem.Image = DefaultCompanyIcon
                Me.ABCreateAttachCompanyButtonItem.Image = DefaultCompanyShortcutIcon
            End If

            ' ----- Person icons -----
            If contactType.PersonIcon IsNot Nothing AndAlso contactType.PersonIcon.Image16x16 IsNot Nothing Then
                Me.ABCreatePersonButtonItem.Image = contactType.PersonIcon.Image16x16
                ' The person icon also serves the person-to-company button, and its shortcut image
                ' goes to the attach-person button.
                Me.ABCreatePersonToCompanyButtonItem.Image = contactType.PersonIcon.Image16x16
                Me.AttachPersonButtonItem.Image = contactType.PersonIcon.ShortcutImage16x16

            Else
                Me.ABCreatePersonButtonItem.Image = DefaultPersonIcon
                Me.ABCreatePersonToCompanyButtonItem.Image = DefaultPersonIcon
                Me.AttachPersonButtonItem.Image = DefaultPersonShortcutIcon
            End If
            ' ----- PrimaryPerson icon -----
            If contactType.PrimaryPersonIcon IsNot Nothing AndAlso contactType.PrimaryPersonIcon.Image16x16 IsNot Nothing Then
                Me.ABPrimaryPersonButtonItem.Image = contactType.PrimaryPersonIcon.Image16x16
            Else
                ' Primary persons have no shortcut button, so only one image is set in this group.
                Me.ABPrimaryPersonButtonItem.Image = DefaultPrimaryPersonIcon
            End If


        End If
    End Sub

    Public Sub AB_LocateContact(ByVal contactId As Integer)
        ' The contact is loaded by id with both flags False, and the result is passed to the
        ' AB_LocateContact overload that takes a Contact.
        Dim loadedContact As Fundamentals.Model.AddressBook.Contact = Fundamentals.Model.AddressBook.Contact.LoadById(My.MyApplication.Provider, contactId, False, False)
        AB_LocateContact(loadedContact)
    End Sub

    Public Sub AB_LocateUser(ByVal userId As Integer)
        ' Same pattern as AB_LocateContact: the user is loaded by id with both flags False and
        ' handed to the overload that takes a User.
        Dim loadedUser As GartaNia.Fundamentals.Model.Users.User = Global.GartaNia.Fundamentals.Model.Users.User.LoadById(My.MyApplication.Provider, userId, False, False)
        AB_LocateUser(loadedUser)
    End Sub

    Public Sub AB_LocateContactTypeNode(ByVal contactTypeId As Integer)
        ' Locating a contact type is left entirely to the tree, which selects the node for that
        ' id.
        Me.ContactTree.SelectContactTypeNode(contactTypeId)
    End Sub

    Public Sub AB_LocateAllUsersNode()
        ' Selection of the all-users node is left entirely to ContactTree.
        Me.ContactTree.SelectAllUsersNode()
    End Sub

#End Region

#End Region


End Class
End Namespace
