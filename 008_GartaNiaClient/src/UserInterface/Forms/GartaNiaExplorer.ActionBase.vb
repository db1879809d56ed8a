' Builds ActionBase objects from whatever the user has selected (OU explorer grid, daily mail
' grid, journal explorer, most-recently-used lists, search results or a tree node) and runs them
' through ActionModel.Action. The IsXSelected checks refresh the shared OUItem field as a side
' effect, and the builder overloads that take no item read that field, so running a check first
' makes a builder describe the current selection. Overloads that take an explicit OUItem bypass
' the field. The rest of the part keeps ribbon tabs in step with their navigation buttons, fills
' the workflow-form submenu once, and opens administration tools and user-defined menu actions.
#Region " Imports "

Imports System.Windows.Forms
Imports Aspose.Cells
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DevComponents.Tree
Imports GartaNia.Client.Common
Imports GartaNia.Client.CommonFunctions
Imports GartaNia.Client.GartaniaRichTextBox
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Fundamentals.Authorization.PermissionHashTable
Imports GartaNia.Fundamentals.Collection
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Exception
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.DigitalPost
Imports GartaNia.Fundamentals.Model.Menu
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Permission
Imports Comparer = GartaNia.Fundamentals.Model.Comparer
Imports System.Linq
Imports GartaNia.Client.ActionModel
Imports GartaNia.Client.UserInterface.SearchEngine
Imports DN = GartaNia.Client.Setting.GartaNiaSetting
Imports NodeType = GartaNia.Fundamentals.Enums.NodeType
Imports GartaNia.Client.My.Resources
Imports GartaNia.Client.DataEngine
Imports GartaNia.Client.UserInterface.WebhooksManager
Imports GartaNia.Client.Report
Imports GartaNia.Client.DocumentManagement
#End Region

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits FormBase
    Implements IHiddableForm
    Implements IHotKeysDefinable
    Implements IMessageFilter

#Region " Methods "

#Region " Refresh "

    ''' <summary>
    ''' Refreshes every root of OUTree and its opened descendants through
    ''' RefreshAllOpenedNodesRecursive, passing removeChildren down, and returns the node that was
    ''' selected before the refresh. When refreshTree is False nothing runs and the function returns
    ''' Nothing, the Visual Basic default.
    ''' </summary>
    Private Function RefreshAllOpenedNodes(Optional ByVal removeChildren As Boolean = False) As Node
        If refreshTree Then
            Dim selectedNode As Node = OUTree.SelectedNode
            Try
                ' Selection handling is switched off so the rebuild does not fire select logic.
                ' The Finally restores it and resumes layout even if the recursive refresh throws,
                ' so the form is never left ignoring selections or with layout suspended.
                RespondToSelect = False

                SuspendLayout()
                ' Only the roots are enumerated here; the recursive helper walks the descendants.
                For Each node As Node In OUTree.Nodes
                    RefreshAllOpenedNodesRecursive(node, removeChildren)
                Next
            Finally
                RespondToSelect = True
                ResumeLayout()
            End Try
            ' The selected node captured before the walk is expanded again. Without a selection
            ' the form repaints and the ribbon buttons are recomputed with no context (all Nothing
            ' and False).
            If selectedNode IsNot Nothing Then
                selectedNode.Expand()
            Else
                Refresh()
                CheckRibbonButtons(Nothing, Nothing, Nothing, False)
            End If
            Return selectedNode
        End If
    End Function

#End Region

#Region " Initialize OUItem "

    ''' <summary>
    ''' Copies the OU explorer's selected item into OUItem only when that explorer exists and is
    ''' visible; otherwise OUItem keeps whatever it held before.
    ''' </summary>
    Private Sub InitializeOUItem() 'Initializer for the methode IsOUExplorerSelected
        If CurrentOUTreeExplorer IsNot Nothing AndAlso CurrentOUTreeExplorer.Visible Then
            OUItem = CurrentOUTreeExplorer.SelectedItem
        End If
    End Sub

    ''' <summary>
    ''' Writes the same OUItem field as InitializeOUItem, so whichever initializer ran last decides
    ''' what the builders below read.
    ''' </summary>
    Private Sub InitializeOUItemFromDailyMail() 'Initializer for the methode IsDailyMailExplorerSelected 
        If DailyMailExplorer IsNot Nothing AndAlso DailyMailExplorer.Visible Then
            OUItem = DailyMailExplorer.SelectedItem
        End If
    End Sub

#End Region

#Region " IsSelected Methods "

    ''' <summary>
    ''' True only while the hierarchy grid has keyboard focus; a visible but unfocused grid does not
    ''' count.
    ''' </summary>
    Public ReadOnly Property IsHierarchyItemExplorerSelected() As Boolean
        Get
            Return (CurrentHierarchyItemExplorer IsNot Nothing AndAlso CurrentHierarchyItemExplorer.HierarchyItemDataGridView.Focused)
        End Get
    End Property

    Public Function IsOUTreeSeelcted() As Boolean
      
    End Function

    ''' <summary>
    ''' Refreshes OUItem first, then requires a visible explorer and a non-null selected item.
    ''' </summary>
    Public Function IsOUExplorerSelected() As Boolean
        InitializeOUItem()
        Return CurrentOUTreeExplorer IsNot Nothing AndAlso CurrentOUTreeExplorer.Visible AndAlso OUItem IsNot Nothing
    End Function

    ''' <summary>
    ''' Same as IsOUExplorerSelected plus grid focus, so an action targets the grid only while the
    ''' user is working in it.
    ''' </summary>
    Public Function IsOUExplorerSelectedAndFocused() As Boolean
        InitializeOUItem()
        Return CurrentOUTreeExplorer IsNot Nothing AndAlso CurrentOUTreeExplorer.Visible AndAlso OUItem IsNot Nothing AndAlso _
                CurrentOUTreeExplorer.GridIsFocused
    End Function

    ''' <summary>
    ''' Needs the daily mail explorer visible, an item selected and its MainGrid focused; OUItem is
    ''' refreshed from that explorer first.
    ''' </summary>
    Public Function IsDailyMailExplorerSelected() As Boolean
        InitializeOUItemFromDailyMail()

        Return DailyMailExplorer IsNot Nothing AndAlso DailyMailExplorer.Visible AndAlso
               OUItem IsNot Nothing AndAlso DailyMailExplorer.MainGrid.Focused
    End Function

    ''' <summary>
    ''' Unlike the OU checks, this one does not refresh OUItem; it only tests visibility and grid
    ''' focus.
    ''' </summary>
    Private Function IsListSearchResultSelected() As Boolean
        Return _ListSearchResults IsNot Nothing AndAlso _ListSearchResults.Visible AndAlso _ListSearchResults.GridIsFocused
    End Function

    ''' <summary>
    ''' Compares the selected ribbon tab by reference with the address book tab.
    ''' </summary>
    Private Function IsABTabActive() As Boolean
        Return MainRibbon.SelectedRibbonTabItem Is AddressBookRibbonTabItem
    End Function

#End Region

#Region " Get ActionBase "

#Region " OU "

    ''' <summary>
    ''' Fills the caller's ActionBase from the OUItem field and returns the same instance. A null
    ''' actionBase passes straight through. If OUItem is Nothing, Tree, Explorer and OpenerType are
    ''' still set but the identity fields keep their previous values.
    ''' </summary>
    Private Function GetActionBaseFromOUItem(ByVal actionBase As ActionBase) As ActionBase
        If actionBase Is Nothing Then Return actionBase
        actionBase.Tree = OUTree
        ' When the tree's daily mail node is selected, the item came from the daily mail grid, so
        ' that explorer is the action's target instead of the OU explorer.
        If OUTree IsNot Nothing AndAlso OUTree.IsDailyMailNodeSelected Then
            actionBase.Explorer = DailyMailExplorer
        Else
            actionBase.Explorer = CurrentOUTreeExplorer
        End If

        actionBase.OpenerType = ActionModel.Action.OpenerType.OUItem
        If OUItem IsNot Nothing Then
            actionBase.Id = OUItem.Id
            actionBase.Type = OUItem.Type
            actionBase.Name = OUItem.Title
            actionBase.Title = OUItem.Title
            actionBase.ParentId = OUItem.ParentId
            actionBase.ParentType = OUItem.ParentType
            actionBase.HasShortcut = OUItem.HasShortcut
            actionBase.IsShortcut = OUItem.IsShortCut
            ' CertifiedBySigning is copied only in this overload; the overload taking an explicit
            ' item leaves it unset.
            actionBase.CertifiedBySigning = OUItem.CertifiedBySigning
        End If
        Return actionBase
    End Function

    ''' <summary>
    ''' Same filling as the overload above, but from the given item rather than the OUItem field; a
    ''' null item leaves the identity fields untouched.
    ''' </summary>
    Private Function GetActionBaseFromOUItem(ByVal actionBase As ActionBase, ByVal ouitem As OUItem) As ActionBase
        If actionBase Is Nothing Then Return actionBase
        actionBase.Tree = OUTree
        If OUTree IsNot Nothing AndAlso OUTree.IsDailyMailNodeSelected Then
            actionBase.Explorer = DailyMailExplorer
        Else
            actionBase.Explorer = CurrentOUTreeExplorer
        End If

        actionBase.OpenerType = ActionModel.Action.OpenerType.OUItem
        If ouitem IsNot Nothing Then
            actionBase.Id = ouitem.Id
            actionBase.Type = ouitem.Type
            actionBase.Name = ouitem.Title
            actionBase.Title = ouitem.Title
            actionBase.ParentId = ouitem.ParentId
            actionBase.ParentType = ouitem.ParentType
            actionBase.HasShortcut = ouitem.HasShortcut
            actionBase.IsShortcut = ouitem.IsShortCut
        End If
        Return actionBase
    End Function

    ''' <summary>
    ''' Builds one ActionBase for a multi-selection from the representative item
    ''' SelectedItemsGetAverageOUItem returns. There is no daily-mail branch: Explorer is always the
    ''' current OU explorer, and neither argument is checked for Nothing.
    ''' </summary>
    Private Function GetActionBaseFromListOUItems(ByVal actionBase As ActionBase, ByVal selectedOUItems As List(Of OUItem)) As ActionBase
        ' This local shares the field's name and shadows it, so the lines below read the combined
        ' item, not the current single selection.
        Dim OUItem As OUItem = OUItem.SelectedItemsGetAverageOUItem(selectedOUItems)

        actionBase.Tree = OUTree
        actionBase.Explorer = CurrentOUTreeExplorer
        actionBase.OpenerType = ActionModel.Action.OpenerType.OUItem
        actionBase.Id = OUItem.Id
        actionBase.Type = OUItem.Type
        actionBase.Name = OUItem.Title
        actionBase.Title = OUItem.Title
        actionBase.ParentId = OUItem.ParentId
        actionBase.ParentType = OUItem.ParentType

        Return actionBase
    End Function

#End Region

#Region " Journal "

    ''' <summary>
    ''' Journal variant: the target tree is VisibleTree and the explorer is
    ''' CurrentHierarchyItemExplorer, with identity read from the OUItem field. Shortcut flags are
    ''' not copied.
    ''' </summary>
    Private Function GetActionBaseFromJournalItem(ByVal actionBase As ActionBase) As ActionBase
        If actionBase Is Nothing Then Return Nothing
        actionBase.Tree = VisibleTree
        actionBase.Explorer = CurrentHierarchyItemExplorer
        actionBase.OpenerType = ActionModel.Action.OpenerType.OUItem
        actionBase.Id = OUItem.Id
        actionBase.Type = OUItem.Type
        actionBase.Name = OUItem.Title
        actionBase.Title = OUItem.Title
        actionBase.ParentId = OUItem.ParentId
        actionBase.ParentType = OUItem.ParentType

        Return actionBase
    End Function

    ''' <summary>
    ''' Same as the journal builder above, but from the given item; the item is dereferenced without
    ''' a null check.
    ''' </summary>
    Private Function GetActionBaseFromJournalItem(ByVal actionBase As ActionBase, ByVal ouitem As OUItem) As ActionBase
        If actionBase Is Nothing Then Return Nothing
        actionBase.Tree = VisibleTree
        actionBase.Explorer = CurrentHierarchyItemExplorer
        actionBase.OpenerType = ActionModel.Action.OpenerType.OUItem
        actionBase.Id = ouitem.Id
        actionBase.Type = ouitem.Type
        actionBase.Name = ouitem.Title
        actionBase.Title = ouitem.Title
        actionBase.ParentId = ouitem.ParentId
        actionBase.ParentType = ouitem.ParentType

        Return actionBase
    End Function

#End Region

#Region " MRU "

    ''' <summary>
    ''' Returns Nothing when no start page exists. Explorer is set here and then set again to the
    ''' same document list inside GetActionBaseFromMru.
    ''' </summary>
    Private Function GetActionBaseFromMruDocument(ByVal actionBase As ActionBase) As ActionBase
        If StartUpPage Is Nothing Then Return Nothing
        actionBase.Explorer = StartUpPage.MostRecentlyUsedDocument
        Return GetActionBaseFromMru(actionBase, StartUpPage.MostRecentlyUsedDocument)
    End Function

    ''' <summary>
    ''' File counterpart of the MRU document builder, targeting the most-recently-used file list.
    ''' </summary>
    Private Function GetActionBaseFromMruFile(ByVal actionBase As ActionBase) As ActionBase
        If StartUpPage Is Nothing Then Return Nothing
        Return GetActionBaseFromMru(actionBase, StartUpPage.MostRecentlyUsedFile)
    End Function

    ''' <summary>
    ''' Shared MRU filling: the tree is OUTree, the explorer is the given list, and identity comes
    ''' from the OUItem field. HasShortcut is copied but IsShortcut is not.
    ''' </summary>
    Private Function GetActionBaseFromMru(ByVal actionBase As ActionBase, ByVal explorer As ExplorerBase) As ActionBase
        If actionBase Is Nothing Then Return Nothing
        actionBase.Tree = OUTree
        actionBase.Explorer = explorer
        actionBase.OpenerType = ActionModel.Action.OpenerType.OUItem
        actionBase.Id = OUItem.Id
        actionBase.Type = OUItem.Type
        actionBase.Name = OUItem.Title
        actionBase.Title = OUItem.Title
        actionBase.ParentId = OUItem.ParentId
        actionBase.ParentType = OUItem.ParentType
        actionBase.HasShortcut = OUItem.HasShortcut

        Return actionBase
    End Function

#End Region

#Region " ListSearchResults "

    ''' <summary>
    ''' Search results have no tree, so Tree is cleared explicitly. Name comes from ItemName rather
    ''' than Title, and Title is not set.
    ''' </summary>
    Private Function GetActionBaseFromListSearchResults(ByVal actionBase As ActionBase) As ActionBase
        If actionBase Is Nothing Then Return Nothing
        actionBase.Tree = Nothing
        actionBase.Explorer = _ListSearchResults
        actionBase.OpenerType = ActionModel.Action.OpenerType.OUItem
        actionBase.Id = OUItem.Id
        actionBase.Type = OUItem.Type
        actionBase.Name = OUItem.ItemName
        actionBase.ParentId = OUItem.ParentId
        actionBase.ParentType = OUItem.ParentType

        Return actionBase
    End Function

    ''' <summary>
    ''' Same as the search-results builder above, but from the given item instead of the OUItem
    ''' field.
    ''' </summary>
    Private Function GetActionBaseFromListSearchResults(ByVal actionBase As ActionBase, ByVal ouitem As OUItem) As ActionBase
        If actionBase Is Nothing Then Return Nothing
        actionBase.Tree = Nothing
        actionBase.Explorer = _ListSearchResults
        actionBase.OpenerType = ActionModel.Action.OpenerType.OUItem
        actionBase.Id = ouitem.Id
        actionBase.Type = ouitem.Type
        actionBase.Name = ouitem.ItemName
        actionBase.ParentId = ouitem.ParentId
        actionBase.ParentType = ouitem.ParentType

        Return actionBase
    End Function

#End Region

#Region " Node (WorkFlow) "

    ''' <summary>
    ''' Builds from the tree's selected node instead of an item, so OpenerType is Node. It needs a
    ''' selected node whose Tag is a NodeBase: with no selection the access throws
    ''' NullReferenceException, and a Tag of another type makes CType throw InvalidCastException.
    ''' </summary>
    Private Function GetActionBaseFromTreeNode(ByVal actionBase As ActionBase) As ActionBase
        Dim node As NodeBase = CType(OUTree.SelectedNode.Tag, NodeBase)
        actionBase.Tree = OUTree
        actionBase.Explorer = OUTreeExplorer
        actionBase.Explorer = OUTreeExplorer
        actionBase.OpenerType = ActionModel.Action.OpenerType.Node
        actionBase.Id = node.Id
        actionBase.Type = node.NodeType
        actionBase.Name = node.Name
        actionBase.ParentId = node.Parent
        actionBase.ParentType = node.ParentNodeType
        ' HasShortcut is read only for File and Document nodes; for any other node type it keeps
        ' its prior value.
        If TypeOf node Is Fundamentals.Model.Nodes.File Then
            actionBase.HasShortcut = (DirectCast(node, Fundamentals.Model.Nodes.File).HasShortcut)
        ElseIf TypeOf node Is Fundamentals.Model.Nodes.Document Then
            actionBase.HasShortcut = (DirectCast(node, Fundamentals.Model.Nodes.Document).HasShortcut)
        End If
        Return actionBase
    End Function

#End Region

#End Region

#Region " Execute ActionBase "

    ''' <summary>
    ''' A null actionBase yields Cancel, so callers can pass the result of a builder that returned
    ''' Nothing. Otherwise the action's own DialogResult is returned.
    ''' </summary>
    Private Function ActionBase_Execute(ByVal actionBase As ActionBase) As DialogResult
        If actionBase Is Nothing Then Return DialogResult.Cancel
        Dim action As New ActionModel.Action(actionBase)
        Return action.Execute
    End Function

#End Region

#Region " Check Permission "

    ''' <summary>
    ''' Returns False when the tree, selection or tag is missing, when the tag is not a NodeBase, or
    ''' for PendingUser nodes. Otherwise it asks the cached permission table of the node, keyed by
    ''' node id and table id, for Manage_Shortcuts.
    ''' </summary>
    Private Function ShortcutManageCheckPermissionForOUTreeSelectedNode() As Boolean
        If OUTree Is Nothing OrElse OUTree.SelectedNode Is Nothing OrElse
           OUTree.SelectedNode.Tag Is Nothing OrElse
           TypeOf OUTree.SelectedNode.Tag Is NodeBase = False Then Return False

        Dim nodeBase As NodeBase = TryCast(OUTree.SelectedNode.Tag, NodeBase)
        If nodeBase Is Nothing Then Return False

        ' Pending users are rejected before the node type is converted to a table id.
        If nodeBase.NodeType = NodeType.PendingUser Then Return False

        Dim tableId As TableId = Convert.NodeTypeToTableId(nodeBase.NodeType, True)
        Dim pht As PermissionHashTable = PermissionCashe.GetPermissionHashTable(nodeBase.Id, tableId)

        Return pht.HasPermission(Fundamentals.Enums.Function.Manage_Shortcuts)
    End Function

#End Region

#Region " Document Eevents "

    ''' <summary>
    ''' The ribbon button and the media share button both start the same SendDocumentToContact save
    ''' job.
    ''' </summary>
    Private Sub SendDocumentToContactButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles SendDocumentToContactButtonItem.Click, Media_ShareToContactButton.Click

        SaveDocument(Job.SendDocumentToContact, "")

    End Sub

#End Region

#Region " Exit Button "

    ''' <summary>
    ''' Both exit buttons share one close routine.
    ''' </summary>
    Private Sub ExitButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles ExitButton.Click, ExitGartaNiaButtonItem.Click
        CloseGartaNia()
    End Sub

#End Region

#Region " Ribbon Item Visible "

    ''' <summary>
    ''' Mirrors each navigation button's visibility onto its ribbon tab. If the tab being hidden is
    ''' the selected one, selection first moves to OrganisationTab so the ribbon does not stay on a
    ''' hidden tab. For example, hiding SearchButtonItem while the search tab is open switches to
    ''' OrganisationTab, then hides SearchTabItem.
    ''' </summary>
    Private Sub ButtonItem_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles OrganizationButtonItem.VisibleChanged, AddressBookButtonItem.VisibleChanged, JournalButtonItem.VisibleChanged, _
                SearchButtonItem.VisibleChanged, TaskButtonItem.VisibleChanged, MailListButtonItem.VisibleChanged, AgendaButtonItem.VisibleChanged, SigningButtonItem.VisibleChanged, OneDriveButtonItem.VisibleChanged, _
                EPButtonItem.VisibleChanged, DigitalPostButtonItem.VisibleChanged

        Try
            Dim senderAsButtonItem As ButtonItem = TryCast(sender, ButtonItem)

            If senderAsButtonItem IsNot Nothing Then
                Select Case senderAsButtonItem.Name
                    Case OrganizationButtonItem.Name
                        OrganizationButtonItem.Visible = True 'Needed !! Set to True for main explorer (all buttons depends)

                    Case SearchButtonItem.Name
                        If MainRibbon.SelectedRibbonTabItem Is SearchTabItem Then
                            MainRibbon.SelectedRibbonTabItem = OrganisationTab
                        End If
                        SearchTabItem.Visible = SearchButtonItem.Visible

                    Case AddressBookButtonItem.Name
                        If MainRibbon.SelectedRibbonTabItem Is AddressBookRibbonTabItem Then
                            MainRibbon.SelectedRibbonTabItem = OrganisationTab
                        End If
                        AddressBookRibbonTabItem.Visible = AddressBookButtonItem.Visible

                    Case JournalButtonItem.Name
                        If MainRibbon.SelectedRibbonTabItem Is JournalRibbonTabItem Then
                            MainRibbon.SelectedRibbonTabItem = OrganisationTab
                        End If
                        JournalRibbonTabItem.Visible = JournalButtonItem.Visible

                    Case TaskButtonItem.Name
                        If MainRibbon.SelectedRibbonTabItem Is TaskTabItem Then
                            MainRibbon.SelectedRibbonTabItem = OrganisationTab
                        End If
                        TaskTabItem.Visible = TaskButtonItem.Visible

                    Case MailListButtonItem.Name
                        If MainRibbon.SelectedRibbonTabItem Is MailListRibbonTabItem Then
                            MainRibbon.SelectedRibbonTabItem = OrganisationTab
                        End If
                        MailListRibbonTabItem.Visible = MailListButtonItem.Visible

                    Case EPButtonItem.Name
                        If MainRibbon.SelectedRibbonTabItem Is EPRibbonTabItem Then
                            MainRibbon.SelectedRibbonTabItem = OrganisationTab
                        End If
                        EPRibbonTabItem.Visible = EPButtonItem.Visible

                    Case AgendaButtonItem.Name
                        If MainRibbon.SelectedRibbonTabItem Is AgendaRibbonTabItem Then
                            MainRibbon.SelectedRibbonTabItem = OrganisationTab
                        End If
                        AgendaRibbonTabItem.Visible = AgendaButtonItem.Visible

                    Case SigningButtonItem.Name
                        If MainRibbon.SelectedRibbonTabItem Is SigningRibbonTabItem Then
                            MainRibbon.SelectedRibbonTabItem = OrganisationTab
                        End If
                        SigningRibbonTabItem.Visible = SigningButtonItem.Visible

                    Case OneDriveButtonItem.Name
                        If MainRibbon.SelectedRibbonTabItem Is OneDriveRibbonTabItem Then
                            MainRibbon.SelectedRibbonTabItem = OrganisationTab
                        End If
                        OneDriveRibbonTabItem.Visible = OneDriveButtonItem.Visible

                    Case DigitalPostButtonItem.Name
                        If MainRibbon.SelectedRibbonTabItem Is DigitalPostRibbonTabItem Then
                            MainRibbon.SelectedRibbonTabItem = OrganisationTab
                        End If
                        DigitalPostRibbonTabItem.Visible = DigitalPostButtonItem.Visible
                End Select
            End If

            ' Repaints after any handled change.
            Refresh()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only hides: if the Digital_Post module is licensed and the tab is visible but no sender
    ''' systems load, the tab and its button are both hidden. Without the license nothing changes.
    ''' </summary>
    Public Sub DigitalPostControlsVisibilityCheck()
        If My.Application.License.HasModule(LicenseType.Digital_Post) Then
            ' Each call loads every sender system through the application provider.
            Dim senders As GartaNiaObjectList(Of DigitalPostSenderSystem) = DigitalPostSenderSystem.LoadAll(My.Application.Provider, True)
            If DigitalPostRibbonTabItem.Visible AndAlso senders.Count = 0 Then
                DigitalPostRibbonTabItem.Visible = False
                DigitalPostButtonItem.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes hidden module buttons from the navigation pane's item collection. Organization,
    ''' MailList and Signing buttons are not in the list, so they are never removed here.
    ''' </summary>
    Private Sub ButtonItem_PermissionsChanged()
        Try

            ' The array is typed Object, and For Each casts each element to ButtonItem as it
            ' iterates.
            For Each item As ButtonItem In New Object() {SearchButtonItem, AddressBookButtonItem, JournalButtonItem, TaskButtonItem, _
                                                         EPButtonItem, AgendaButtonItem, OneDriveButtonItem, DigitalPostButtonItem}
                If item.Visible = False Then
                    MainNavigationPane.Items.Remove(item)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region " New Workflow Form "

    ''' <summary>
    ''' Fills the new-workflow-form submenu once, guarded by _IsFormListLoaded; later calls do
    ''' nothing while the flag stays set. It loads WorkflowFormTrigger forms sorted by title, and
    ''' each sub-item keeps its form in Tag for AddWorkFlowFormClick.
    ''' </summary>
    Private Sub RefreshWorkFlowForms()
        If Not _IsFormListLoaded Then
            Dim forms As GartaNiaObjectList(Of MetaForms.Form) = MetaForms.Form.LoadByTypeWithTitle(My.Application.Provider, Fundamentals.Enums.Designer.FormType.WorkflowFormTrigger, MetaForms.Form.SortType.Title)
            ' Clearing first stops a reload from duplicating sub-items.
            NewWorkflowFormButtonItem.SubItems.Clear()
            If forms IsNot Nothing Then
                For Each form As MetaForms.Form In forms
                    Dim bi As New ButtonItem
                    bi.Tag = form
                    ' The caption is passed through GetLabelIfIsLabel, so a form label may be
                    ' resolved before display.
                    bi.Text = Client.Label.GetLabelIfIsLabel(form.Label)
                    NewWorkflowFormButtonItem.SubItems.Add(bi)
                    AddHandler bi.Click, AddressOf AddWorkFlowFormClick
                Next
            End If
            ' The flag is set even when the load returns Nothing, so an empty submenu stays empty
            ' until the flag is reset.
            _IsFormListLoaded = True
        End If

    End Sub

    ''' <summary>
    ''' Takes the form from the clicked item's Tag and the target node from the tree selection. It
    ''' runs a FormDataAction with Node opener type, job UsersPendingComments and the form id as
    ''' ActionId. Senders that are not ButtonItems are ignored, and a selected node is assumed.
    ''' </summary>
    Private Sub AddWorkFlowFormClick(ByVal sender As Object, ByVal e As System.EventArgs)
        If TypeOf sender Is ButtonItem Then
            Dim form As Fundamentals.Model.MetaForms.Form = CType(CType(sender, ButtonItem).Tag, Fundamentals.Model.MetaForms.Form)
            Dim node As NodeBase = CType(OUTree.SelectedNode.Tag, NodeBase)
            Dim actionBase As ActionBase = New FormDataAction()
            actionBase.Tree = OUTree
            actionBase.Explorer = OUTreeExplorer
            actionBase.OpenerType = ActionModel.Action.OpenerType.Node
            actionBase.Id = node.Id
            actionBase.Type = node.NodeType
            actionBase.Name = node.Name
            actionBase.ParentId = node.Parent
            actionBase.ParentType = node.ParentNodeType
            actionBase.Job = Job.UsersPendingComments
            actionBase.ActionId = form.FormId

            Dim _action As New ActionModel.Action(actionBase)
            _action.Execute()
        End If
    End Sub


#End Region

#Region " MenuBuilder "

    ''' <summary>
    ''' Opens MenuBuilder through OpenForm with FormClosedHandler attached, so closing it is handled
    ''' by the shared handler.
    ''' </summary>
    Private Sub MenuBuilderButtonItem_Click() Handles AdministrationPanel.MenuBuilderButtonItemClick
        Dim mb As New MenuBuilder()
        AddHandler mb.FormClosed, AddressOf FormClosedHandler
        OpenForm(mb)
    End Sub

#End Region

#Region " Report Manager "

    ''' <summary>
    ''' TopMost is raised only while OpenForm runs, and the Finally resets it even if opening
    ''' throws.
    ''' </summary>
    Private Sub ReportManagerButtonItem_Click() Handles AdministrationPanel.ReportManagerButtonItemClick
        Dim rm As New ReportManager
        AddHandler rm.FormClosed, AddressOf FormClosedHandler
        Try
            rm.TopMost = True
            OpenForm(rm)
        Finally
            rm.TopMost = False
        End Try
    End Sub

#End Region

#Region " Webhook Manager "

    ''' <summary>
    ''' The preview form is hidden before the modal webhook manager appears; Using disposes the
    ''' dialog once it closes.
    ''' </summary>
    Private Sub WebhookManagerButtonItem_Click() Handles AdministrationPanel.WebhookManagerButtonItemClick
        HidePreviewForm()

        Using webhooksManagerForm As New WebhooksManagerForm()
            webhooksManagerForm.ShowDialog()
        End Using
    End Sub

#End Region

#Region " User-Defined-Menu Action "

    ''' <summary>
    ''' Acts only when the clicked item's Tag is a UserDefinedMenuItem. If
    ''' GetActionBaseForUserDefinedMenuAction returns Nothing, nothing runs. DirectCast throws if
    ''' the sender is not a ButtonItem.
    ''' </summary>
    Private Sub UserDefinedButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If TypeOf DirectCast(sender, ButtonItem).Tag Is UserDefinedMenuItem Then
            Dim item As UserDefinedMenuItem = DirectCast(DirectCast(sender, ButtonItem).Tag, UserDefinedMenuItem)
            Dim actionBase As ActionBase = GetActionBaseForUserDefinedMenuAction(item)
            If actionBase IsNot Nothing Then
                Dim _action As New ActionModel.Action(actionBase)
                _action.Execute()
            End If
        End If
    End Sub

#End Region

#End Region

End Class
End Namespace
