' Turns ribbon and menu clicks in the explorer form into executed actions, and builds the external
' publish drop-downs. A user-defined menu click becomes an action aimed at whichever explorer,
' tree or grid currently has focus, and the journal move button does the same for the journal tree
' or its grid. Each time an external publish popup opens, its publish, republish and unpublish
' sub-menus are cleared and refilled from publish sites, publish workflows and the selected
' record's published elements. The generated buttons carry their site, workflow or element in Tag,
' and their click handlers read it back to publish or republish the items returned by
' GetSelectedOUItems.
#Region " Imports "

Imports CommonEnums
Imports CommonClasses
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.DotNetBar
Imports System.IO
Imports Functions
Imports WebService
Imports GartaNia.Client.Common
Imports GartaNia.Client.Functions
Imports GartaNia.Client.UserInterface.Language
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.GartaniaTreeView.DesktopLayoutSerializer
Imports GartaNia.Client.UserInterface.GartaniaTreeView.DocumentHierarchyTreeView
Imports GartaNia.Client.UserInterface.GartaniaTreeView.NodeTreeView
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Client.UserInterface.PreviewForm
Imports GartaNia.Fundamentals.Model.ExternalPublish
Imports GartaNia.Fundamentals.Model.HotKeys
Imports GartaNia.Fundamentals.Model.Permission
Imports GartaNia.Fundamentals.Model.Menu
Imports GartaNia.Client.ActionModel

#End Region

Namespace UserInterface.Forms
  Partial Public Class GartaNiaExplorer
    Inherits FormBase
    Implements IMessageFilter, IHiddableForm, IHotKeysDefinable

#Region " Events "

    Private Sub GlobalMenuButtonItem_Click(sender As Object, e As EventArgs)
      ' A Tag that is Nothing or of another type fails the TypeOf test, so the click is ignored;
      ' sender itself must be a ButtonItem or the DirectCast throws.
      If TypeOf DirectCast(sender, ButtonItem).Tag IsNot UserDefinedMenuItem Then Exit Sub

      Dim clickedItem = DirectCast(DirectCast(sender, ButtonItem).Tag, UserDefinedMenuItem)

      Dim menuAction = GetActionBaseForUserDefinedMenuAction(clickedItem)
      If menuAction Is Nothing Then Exit Sub

      ' A menu item with ReportId 0 is not tied to the selected item: its Id is reset to 0 and its
      ' Type to Task, whatever target the builder filled in.
      If clickedItem.ReportId = 0 Then menuAction.Id = 0

      If clickedItem.ReportId = 0 Then menuAction.Type = Fundamentals.Enums.NodeType.Task
      Dim act = New GartaNia.Client.ActionModel.Action(menuAction)
      act.Execute()
    End Sub

    ''' <summary>
    ''' Branches are tested in order and only the first match sets the target, so the selection
    ''' explorers win over a focused OU tree, and the tree wins over the start page and search grid.
    ''' If no branch matches, the action still carries Job, UserDefinedTag and ReportId but keeps
    ''' default target fields.
    ''' </summary>
    Private Function GetActionBaseForUserDefinedMenuAction(menuItem As UserDefinedMenuItem) As ActionModel.ActionBase
      If menuItem Is Nothing Then Return Nothing

      Dim newAction As ActionModel.ActionBase = New ActionModel.UserDefinedMenuAction
      Dim menuAction = DirectCast(newAction, ActionModel.UserDefinedMenuAction)


      menuAction.Job = Fundamentals.Enums.Job.UserDefinedMenuAction

      menuAction.UserDefinedTag = menuItem.Command
      menuAction.ReportId = menuItem.ReportId
      'OU Explorer
      If IsOUExplorerSelected() Then
        newAction.Tree = OUTree
        newAction.Explorer = CurrentOUTreeExplorer
        newAction.OpenerType = Action.OpenerType.ContextMenu
        newAction.Id = OUItem.Id
        newAction.Type = OUItem.Type
        newAction.Name = OUItem.ItemName
        newAction.ParentId = OUItem.ParentId
        newAction.ParentType = OUItem.ParentType
        'Daily Mail Explorer
      ElseIf IsDailyMailExplorerSelected() Then
        newAction.Tree = OUTree
        newAction.Explorer = DailyMailExplorer
        newAction.OpenerType = Action.OpenerType.ContextMenu
        newAction.Id = OUItem.Id
        newAction.Type = OUItem.Type
        newAction.Name = OUItem.ItemName
        newAction.ParentId = OUItem.ParentId
        newAction.ParentType = OUItem.ParentType
        'Media Explorer
      ElseIf IsMediaExplorerSelected() Then
        newAction.Tree = OUTree
        newAction.Explorer = MediaExplorer
        newAction.OpenerType = Action.OpenerType.ContextMenu
        ' With nothing selected in the media explorer, the action keeps only its tree, explorer
        ' and opener type.
        If MediaExplorer.SelectedItem IsNot Nothing Then
          newAction.Id = MediaExplorer.SelectedItem.Id
          newAction.Type = MediaExplorer.SelectedItem.Type
          newAction.Name = MediaExplorer.SelectedItem.ItemName
          newAction.ParentId = MediaExplorer.SelectedItem.ParentId
          newAction.ParentType = MediaExplorer.SelectedItem.ParentType
        End If
        'Hierarchy Item Explorer
      ElseIf IsHierarchyItemExplorerSelected AndAlso OUItem IsNot Nothing Then
        newAction.Tree = VisibleTree
        newAction.Explorer = CurrentHierarchyItemExplorer
        newAction.OpenerType = Action.OpenerType.ContextMenu
        newAction.Id = OUItem.Id
        newAction.Type = OUItem.Type
        newAction.Name = OUItem.ItemName
        newAction.ParentId = OUItem.ParentId
        newAction.ParentType = OUItem.ParentType
      ElseIf OUTree.Focused AndAlso OUTree.SelectedNode IsNot Nothing Then
        ' Layout is suspended while the node is read and resumed at the end of the branch, so the
        ' two calls stay paired.
        SuspendLayout()

        ' The selected node's Tag must be a NodeBase, or the DirectCast throws.
        Dim nodeToEdit = DirectCast(OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase)
        newAction.OpenerType = Action.OpenerType.OUBrowser
        newAction.Explorer = OUTreeExplorer
        newAction.Tree = OUTree
        nodeToEdit = DirectCast(OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase)

        newAction.Id = nodeToEdit.Id
        newAction.Type = nodeToEdit.NodeType
        newAction.Name = nodeToEdit.Name
        newAction.ParentId = nodeToEdit.Parent
        newAction.ParentType = nodeToEdit.ParentNodeType
        ResumeLayout()
      ElseIf StartUpPage IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument IsNot Nothing AndAlso
             StartUpPage.MostRecentlyUsedDocument.IsActive Then
        ' If no row is selected in the recent documents list, this branch still wins but leaves
        ' the target fields at their defaults. The recent files branch below behaves the same way.
        If StartUpPage.MostRecentlyUsedDocument.SelectedRowsCount > 0 Then
          newAction.OpenerType = Action.OpenerType.ContextMenu
          newAction.Explorer = StartUpPage.MostRecentlyUsedDocument
          newAction.Tree = OUTree
          newAction.Id = OUItem.Id
          newAction.Type = OUItem.Type
          newAction.Name = OUItem.ItemName
          newAction.ParentId = OUItem.ParentId
          newAction.ParentType = OUItem.ParentType
        End If
      ElseIf StartUpPage IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedFile.IsActive Then
        If StartUpPage.MostRecentlyUsedFile.SelectedRowsCount > 0 Then
          newAction.OpenerType = Action.OpenerType.ContextMenu
          newAction.Explorer = StartUpPage.MostRecentlyUsedFile
          newAction.Tree = OUTree
          newAction.Id = OUItem.Id
          newAction.Type = OUItem.Type
          newAction.Name = OUItem.ItemName
          newAction.ParentId = OUItem.ParentId
          newAction.ParentType = OUItem.ParentType
        End If
      ElseIf _ListSearchResults IsNot Nothing AndAlso _ListSearchResults.GridIsFocused And OUItem IsNot Nothing Then
        newAction.OpenerType = Action.OpenerType.ContextMenu
        newAction.Explorer = _ListSearchResults
        newAction.Tree = OUTree
        newAction.Id = OUItem.Id
        newAction.Type = OUItem.Type
        newAction.Name = OUItem.ItemName
        newAction.ParentId = OUItem.ParentId
        newAction.ParentType = OUItem.ParentType
      ElseIf MyApplication.ExplorerManager.CurrentContactGroupExplorer IsNot Nothing AndAlso IsABTabActive() Then
        Dim selectedContact = MyApplication.ExplorerManager.CurrentContactGroupExplorer.GetSelectedContact

        If selectedContact IsNot Nothing Then
          newAction.OpenerType = Action.OpenerType.ContextMenu
          newAction.Explorer = ContactGroupExplorer
          newAction.Tree = OUTree
          newAction.Id = selectedContact.ContactId
          newAction.Type = selectedContact.Type
          newAction.Name = selectedContact.DisplayName
        End If
      End If

      Return newAction
    End Function

    ''' <summary>
    ''' A focused journal grid row takes priority over the journal tree's selected node. If neither
    ''' applies, the move action is still executed with only Tree and Explorer set.
    ''' </summary>
    Private Sub JournalMoveButtonItem_Click(sender As Object, e As EventArgs) Handles JournalMoveButtonItem.Click
      Dim newAction As New ActionModel.TaxonomyAction

      newAction.Tree = JournalTree
      newAction.Explorer = JournalTreeExplorer

      If JournalTreeExplorer IsNot Nothing AndAlso JournalTreeExplorer.HierarchyItemDataGridView.Focused AndAlso JournalListItem IsNot Nothing Then
        newAction.Id = JournalListItem.Id
        newAction.Name = JournalListItem.DisplayName
        newAction.Type = JournalListItem.Type
        newAction.Job = Fundamentals.Enums.Job.MoveToFolder
        newAction.OpenerType = Action.OpenerType.ContextMenu
        newAction.ParentId = JournalListItem.ParentId
        newAction.ParentType = JournalListItem.ParentType
      ElseIf JournalTree.Focused AndAlso JournalTree.SelectedNode IsNot Nothing Then
        ' CType requires the node Tag to convert to NodeBase.
        Dim nodeToEdit = CType(JournalTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase)

        newAction.Id = nodeToEdit.Id
        newAction.Name = nodeToEdit.Name
        newAction.Type = nodeToEdit.NodeType
        newAction.Job = Fundamentals.Enums.Job.MoveToFolder
        newAction.OpenerType = Action.OpenerType.OUBrowser
        newAction.ParentId = nodeToEdit.Parent
        newAction.ParentType = nodeToEdit.ParentNodeType
      End If

      Dim myAction = New ActionModel.Action(newAction)
      myAction.Execute()
    End Sub

    Private Sub JournalTree_NodeSelectionChange(sender As Object, e As EventArgs) Handles JournalTree.SelectionChanged
      ' The selected node is passed as the second argument, so the journal ribbon buttons are
      ' updated from the tree selection.
      If JournalTree.SelectedNode IsNot Nothing Then CheckJournalRibbonButtons(Nothing, JournalTree.SelectedNode)
    End Sub

    Private Sub TaskListTree_NodeSelectionChange(sender As Object, e As EventArgs) Handles TaskListTree.SelectionChanged
      'Taskrelated buttons
      If TaskListTree.SelectedNode IsNot Nothing AndAlso TaskList IsNot Nothing Then
        ' The task grid's selection handler is reused, with the tree node as its second argument,
        ' so task ribbon buttons follow the tree selection too.
        TaskList_GridSelectionChanged(Nothing, TaskListTree.SelectedNode)
      End If
    End Sub

    Private Sub ReindexIndexesButtonItem_Click() Handles AdministrationPanel.ReindexIndexesButtonItemClick
      ' The preview form is hidden before the modal dialog opens. ShowDialog blocks until the
      ' dialog is closed.
      HidePreviewForm()
      Helper.ReindexForm.ShowDialog()
    End Sub

    Private Sub ActionCenterButtonItem_Click() Handles AdministrationPanel.ActionCenterButtonItemClick
      HidePreviewForm()
      Helper.ActionCenterForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' One handler serves two popups, the document ribbon and the media ribbon. The sender decides
    ''' which set of three child buttons is rebuilt.
    ''' </summary>
    Private Sub ExternalPublishButtonItem_PopupShowing(sender As Object, e As EventArgs) Handles ExternalPublishButtonItem.PopupShowing, Media_ExternalPublishButton.PopupShowing
      Dim parentExternalPublishButton As GartaNiaRibbonButton, externalPublishButton As GartaNiaRibbonButton, externalRepublishButton As GartaNiaRibbonButton, externalUnpublishButton As GartaNiaRibbonButton

      If sender Is Media_ExternalPublishButton Then
        parentExternalPublishButton = Media_ExternalPublishButton
        externalPublishButton = Media_ExternalPublishToButton
        externalRepublishButton = Media_ExternalRepublishButton
        externalUnpublishButton = Media_ExternalUnpublishButton
      Else
        parentExternalPublishButton = ExternalPublishButtonItem
        externalPublishButton = ExternalPublishDocumentButtonItem
        externalRepublishButton = ExternalRepublishDocumentButtonItem
        externalUnpublishButton = ExternalUnpublishDocumentButtonItem
      End If

      ' All three child buttons are disabled and emptied on every open, so entries from the
      ' previous open never remain. With no selection they stay that way.
      externalPublishButton.Enabled = False
      externalPublishButton.SubItems.Clear()

      externalRepublishButton.Enabled = False
      externalRepublishButton.SubItems.Clear()

      externalUnpublishButton.Enabled = False
      externalUnpublishButton.SubItems.Clear()

      Dim selectedOUItems = GetSelectedOUItems()

      If selectedOUItems.Count >= 1 Then
        Dim externalPublishSites = ExternalPublishSite.LoadAll(My.MyApplication.Provider, False, False, True)
        ' The arrays start empty, so when several items are selected and workflows are not loaded,
        ' the workflow loops below add nothing.
        Dim workflowsForPublishing() As Fundamentals.Model.Workflow.Workflow = {}
        Dim workflowsForRePublishing() As Fundamentals.Model.Workflow.Workflow = {}
        Dim workflowsForUnPublishing() As Fundamentals.Model.Workflow.Workflow = {}

        If selectedOUItems.Count = 1 Then
          ' Workflows for the three operations are requested into the arrays passed here, only
          ' when exactly one item is selected.
          Fundamentals.Model.Workflow.Workflow.LoadForExternalPublish(My.MyApplication.Provider, workflowsForPublishing, workflowsForRePublishing, workflowsForUnPublishing)
        End If

        For Each publishSite In externalPublishSites
          externalPublishButton.SubItems.Add(CreateExternalPublishButton(publishSite))
        Next

        For Each publishWorkflow In workflowsForPublishing
          externalPublishButton.SubItems.Add(CreateExternalPublishWorkflowButton(publishWorkflow))
        Next

        ' Republish and unpublish depend on where one particular record was already published, so
        ' they are built only for a single selection.
        If selectedOUItems.Count = 1 Then 'Only one selected
          Dim selectedOUItem = selectedOUItems(0)

          ' Published elements are looked up by record id plus the table id derived from the
          ' item's node type.
          Dim externalPublishedElements = ExternalPublishedElement.LoadByRecordId(My.MyApplication.Provider, selectedOUItem.Id, Fundamentals.Enums.Convert.NodeTypeToTableId(selectedOUItem.Type, True), False)
          ' These lists hold the site ids that have already received a shortcut, so only the first
          ' element per site gets the hot key. For example, elements on sites 5, 5 and 7 can give
          ' shortcuts to the first site-5 button and the site-7 button, but not the second site-5
          ' button.
          Dim existingActionsForRePublishWithHotKeys As New List(Of Integer)
          Dim existingActionsForUnPublishWithHotKeys As New List(Of Integer)

          For Each publishedElement In externalPublishedElements
            ' Both lists go to every call, but each call reads and extends only the list matching
            ' its action.
            externalRepublishButton.SubItems.Add(CreateExternalReUnpublishButton(publishedElement, My.Resources.ExternalRepublish_16x16, AddressOf ExternalRepublishGeneral_Click, HotKey.HotKeyAction.RePublishWithHotKeys, existingActionsForRePublishWithHotKeys, existingActionsForUnPublishWithHotKeys))
          Next

          For Each publishWorkflow In workflowsForRePublishing
            externalRepublishButton.SubItems.Add(CreateExternalPublishWorkflowButton(publishWorkflow))
          Next

          For Each publishedElement In externalPublishedElements
            externalUnpublishButton.SubItems.Add(CreateExternalReUnpublishButton(publishedElement, My.Resources.ExternalUnpublish_16x16, AddressOf ExternalUnpublishGeneral_Click, HotKey.HotKeyAction.UnPublishWithHotkeys, existingActionsForRePublishWithHotKeys, existingActionsForUnPublishWithHotKeys))
          Next

          For Each publishWorkflow In workflowsForUnPublishing
            externalUnpublishButton.SubItems.Add(CreateExternalPublishWorkflowButton(publishWorkflow))
          Next
        End If

        ' Each child of the parent button is enabled only if it ended up with sub-items. With
        ' several items selected, republish and unpublish stay disabled, and publish is enabled
        ' only when at least one site was loaded.
        For Each subItem As ButtonItem In parentExternalPublishButton.SubItems
          subItem.Enabled = subItem.SubItems.Count > 0
        Next
      End If
    End Sub

    ''' <summary>
    ''' The Tag holds the site for ExternalPublishGeneral_Click. The hot key is keyed by
    ''' PublishWithHotKeys, the ExternalPublishSite node type and the site id, the same combination
    ''' the hot-key overload of ExternalPublishDocument checks before publishing.
    ''' </summary>
    Private Function CreateExternalPublishButton(publishSite As ExternalPublishSite) As ButtonItem
      Dim externalPublishButton = New ButtonItem()

      externalPublishButton.Tag = publishSite
      externalPublishButton.Text = publishSite.Name
      externalPublishButton.ButtonStyle = eButtonStyle.ImageAndText
      externalPublishButton.Image = My.Resources.ExternalPublish_16x16

      Dim editedItemKey As HotKeyEditedItemKey = New HotKeyEditedItemKey(HotKey.HotKeyAction.PublishWithHotKeys,
                                                                        Fundamentals.Enums.NodeType.ExternalPublishSite,
                                                                        publishSite.ExternalPublishSiteId)
      HotKeysManager.SetShortCut(externalPublishButton, editedItemKey)

      AddHandler externalPublishButton.Click, AddressOf ExternalPublishGeneral_Click

      Return externalPublishButton
    End Function

    ''' <summary>
    ''' Workflow buttons carry the workflow in Tag and get a gears icon but no shortcut.
    ''' </summary>
    Private Function CreateExternalPublishWorkflowButton(publishWorkflow As Fundamentals.Model.Workflow.Workflow) As ButtonItem
      Dim externalPublishButton = New ButtonItem()

      externalPublishButton.Tag = publishWorkflow
      externalPublishButton.Text = publishWorkflow.Name
      externalPublishButton.ButtonStyle = eButtonStyle.ImageAndText
      externalPublishButton.Image = My.Resources.gears_16x16

      AddHandler externalPublishButton.Click, AddressOf ExternalPublishWorkflowGeneral_Click

      Return externalPublishButton
    End Function

    ''' <summary>
    ''' Builds one republish or unpublish entry for an element, labelled as site name followed by
    ''' the remote parent name in parentheses. The action argument decides which shortcut key and
    ''' which site-id list apply.
    ''' </summary>
    Private Function CreateExternalReUnpublishButton(externalPublishElement As ExternalPublishedElement, image As Image, clickHandler As EventHandler, action As HotKey.HotKeyAction, ByRef ListSitesIdForRePublishWithHotKeys As List(Of Integer), ByRef listSitesIdForUnPublishWithHotKeys As List(Of Integer)) As ButtonItem
      Dim externalPublishButton = New ButtonItem()

      externalPublishButton.Tag = externalPublishElement
      externalPublishButton.Text = String.Format("{0} ({1})", externalPublishElement.ExternalPublishSiteName, externalPublishElement.RemoteParentName)
      externalPublishButton.ButtonStyle = eButtonStyle.ImageAndText
      externalPublishButton.Image = image

      Dim editedItemKey As HotKeyEditedItemKey

      Select Case action
        Case HotKey.HotKeyAction.RePublishWithHotKeys
          ' A shortcut key is built only if this site id has not already claimed one for the same
          ' action.
          If Not ListSitesIdForRePublishWithHotKeys.Contains(externalPublishElement.ExternalPublishSiteId) Then
            editedItemKey = New HotKeyEditedItemKey(HotKey.HotKeyAction.RePublishWithHotKeys,
                                                    Fundamentals.Enums.NodeType.ExternalPublish,
                                                    externalPublishElement.ExternalPublishSiteId)
          End If
        Case HotKey.HotKeyAction.UnPublishWithHotkeys
          If Not listSitesIdForUnPublishWithHotKeys.Contains(externalPublishElement.ExternalPublishSiteId) Then
            editedItemKey = New HotKeyEditedItemKey(HotKey.HotKeyAction.UnPublishWithHotkeys,
                                                    Fundamentals.Enums.NodeType.ExternalUnPublish,
                                                    externalPublishElement.ExternalPublishSiteId)
          End If
      End Select

      ' Shortcut registration runs only for a key whose action is not None.
      If editedItemKey.Action <> HotKey.HotKeyAction.None Then
        HotKeysManager.SetShortCut(externalPublishButton, editedItemKey)

        ' The site id is recorded only when SetShortCut actually attached a shortcut. A site with
        ' no configured key therefore does not block later elements of the same site from trying.
        If externalPublishButton.Shortcuts IsNot Nothing AndAlso externalPublishButton.Shortcuts.Count > 0 Then
          Select Case action
            Case HotKey.HotKeyAction.RePublishWithHotKeys
              ListSitesIdForRePublishWithHotKeys.Add(externalPublishElement.ExternalPublishSiteId)
            Case HotKey.HotKeyAction.UnPublishWithHotkeys
              listSitesIdForUnPublishWithHotKeys.Add(externalPublishElement.ExternalPublishSiteId)
          End Select
        End If
      End If

      ' The caller chooses the click handler, so one builder serves both republish and unpublish.
      AddHandler externalPublishButton.Click, clickHandler

      Return externalPublishButton
    End Function

    Private Sub ExternalPublishGeneral_Click(sender As Object, e As EventArgs)
      ' The Tag is read back as the site stored by CreateExternalPublishButton. A Nothing Tag ends
      ' the click without action.
      Dim publishSite = DirectCast(CType(sender, ButtonItem).Tag, ExternalPublishSite)

      If publishSite IsNot Nothing Then
        ExternalPublishDocument(publishSite)
      End If
    End Sub

    ''' <summary>
    ''' Hot-key entry point. It publishes only when the key names PublishWithHotKeys for an
    ''' ExternalPublishSite with a positive record id, and the user holds PublishDocument permission
    ''' on that site. If the site cannot be loaded by id, nothing happens.
    ''' </summary>
    Private Sub ExternalPublishDocument(editedItemKey As HotKeyEditedItemKey)
      If editedItemKey.Action = HotKey.HotKeyAction.PublishWithHotKeys AndAlso
         editedItemKey.NodeType = Fundamentals.Enums.NodeType.ExternalPublishSite AndAlso
         editedItemKey.RecordId > 0 AndAlso
         CommonFunctions.ExternalPublishSitePermission(editedItemKey.RecordId).HasPermission(Fundamentals.Enums.Function.PublishDocument) Then

        Dim publishSite = ExternalPublishSite.LoadById(MyApplication.Provider, editedItemKey.RecordId)

        If publishSite IsNot Nothing Then
          ExternalPublishDocument(publishSite)
        End If
      End If
    End Sub

    ''' <summary>
    ''' Publishes the currently selected items to the given site. Fixed-path file sites publish
    ''' straight away, and other sites open a dialog to choose the target node. The view is
    ''' refreshed only after a publish is actually done.
    ''' </summary>
    Private Sub ExternalPublishDocument(site As ExternalPublishSite)
      Dim selectedOUItems = GetSelectedOUItems()

      If selectedOUItems.Count >= 1 Then
        'If the site is a file publishing site, than we automatically publish in the root folder
        If site.Type = ExternalPublishSiteType.FilenetNordanixAcanto AndAlso
           site.PublishAsPdf = ExternalPublishSite.PublishType.File AndAlso
           Not String.IsNullOrEmpty(site.FixedPath) Then
          ' This path requires the application provider to be the web service provider, or the
          ' CType throws.
          Dim targetExternalPublishNode = ExternalPublishNode.Create(CType(MyApplication.Provider, Fundamentals.Model.Providers.WebService.Provider))

          targetExternalPublishNode.Name = site.FixedPath
          targetExternalPublishNode.NodeType = Fundamentals.Model.ExternalPublish.NodeType.Root
          targetExternalPublishNode.CreateRigths = True
          ' The backslash is added only when FixedPath lacks one, so the join has exactly one
          ' separator. For example, URL X with "docs" or "\docs" gives X\docs in both cases.
          If site.FixedPath.StartsWith("\") Then
            targetExternalPublishNode.Path = site.TargetSiteUrl + site.FixedPath
          Else
            targetExternalPublishNode.Path = site.TargetSiteUrl + "\" + site.FixedPath
          End If

          ' The root node built above is used directly as the target, so no dialog is shown for
          ' these sites.
          ExternalPublish.ExternalPublishHelper.Publish(selectedOUItems, site, targetExternalPublishNode)
          RefreshButtonItem.RaiseClick()
        Else
          HidePreviewForm()
          ' The Using block disposes the dialog. Publishing happens only when it returns OK and a
          ' node was chosen, so cancelling changes nothing.
          Using publishForm As New UserInterface.Forms.ExternalPublish.ExternalPublish(site)

          If publishForm.ShowDialog() = Windows.Forms.DialogResult.OK AndAlso publishForm.SelectedNode IsNot Nothing Then
            ExternalPublish.ExternalPublishHelper.Publish(selectedOUItems, site, publishForm.SelectedNode)
            RefreshButtonItem.RaiseClick()
          End If
          End Using
        End If
      End If
    End Sub

    Private Sub ExternalRepublishGeneral_Click(sender As Object, e As EventArgs)
      ' The Tag holds the element stored by CreateExternalReUnpublishButton. The republish runs on
      ' that element alone, and no refresh is raised afterwards.
      Dim publishedElement = DirectCast(CType(sender, ButtonItem).Tag, ExternalPublishedElement)

      If publishedElement IsNot Nothing Then
        ExternalPublish.ExternalPublishHelper.Republish(publishedElement)
      End If
    End Sub

#End Region

  End Class
End Namespace
