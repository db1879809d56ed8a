' Handles the journal ribbon commands on the explorer form and sends the four share commands (save
' to PC, send by email, copy to clipboard, copy URL) through one dispatcher. Each share button
' passes SendShortCut five jobs, one for each item kind: file, document, file folder, OU folder
' and OU. SendShortCut finds which view holds the current selection and picks the job for the
' selected item's type. It swaps in a "Selected" multi-item job when several items are chosen,
' then builds the matching action data object and runs it through Action. The journal handlers
' build a TaxonomyAction against the journal tree and keep the ribbon buttons in step with focus
' and node removal.
Imports DevComponents.AdvTree
Imports GartaNia.Client.ActionModel
Imports GartaNia.Client.UI.WinEventhandling
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Favourite
Imports GartaNia.Client.UserInterface.StartUp
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.UsageLists
Imports Action = GartaNia.Client.ActionModel.Action

Namespace UserInterface.Forms
  Partial Public Class GartaNiaExplorer
    Inherits BaseClasses.FormBase

#Region "Event handlers - Home"
    ''' <summary>
    ''' Does nothing unless the journal tree has a selected node and the favourites tab holder is
    ''' missing or hidden. It first refreshes the grid for that node, then asks the node watcher to
    ''' reload the node's children, by id and type, in the explorer manager's journal tree.
    ''' </summary>
    Public Sub JournalRefreshButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles JournalRefreshButtonItem.Click
      If JournalTree IsNot Nothing AndAlso JournalTree.SelectedNode IsNot Nothing Then
        If FavouriteTabsHolder Is Nothing OrElse FavouriteTabsHolder.Visible = False Then
          RefreshJournalTreeGrid(JournalTree.SelectedNode)
          Dim ni As NodeBase = Nothing
          ' The selected node is read again after the grid refresh. DirectCast throws if its Tag
          ' is not a NodeBase, unlike the TryCast used by the create handler.
          If JournalTree.SelectedNode IsNot Nothing Then
            ni = DirectCast(JournalTree.SelectedNode.Tag, NodeBase)
          End If
          If ni IsNot Nothing Then
            Watchers.GartaniaTreeNodeWatcher.Instance.RefreshChildren(ni.Id, ni.NodeType, Client.Common.MyApplication.ExplorerManager.JournalTree, False, Nothing, False, 0, Nothing, -1L, True)
          End If
        End If
      End If
    End Sub

    ''' <summary>
    ''' Builds a JournalCreate TaxonomyAction for the selected journal node, opened from the tree,
    ''' and executes it at once.
    ''' </summary>
    Private Sub JournalCreateButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles JournalCreateButtonItem.Click
      Dim ni As NodeBase = Nothing
      If JournalTree.SelectedNode IsNot Nothing Then
        ni = TryCast(JournalTree.SelectedNode.Tag, NodeBase)
      End If
      If ni Is Nothing Then
        ' With no usable selection, a new journal item with Id 0, name "Root" and type JournalRoot
        ' is used, so the create job targets the journal root.
        ni = JournalItemNode.Create(My.MyApplication.Provider)
        ni.Id = 0
        ni.Name = "Root"
        ni.NodeType = Enums.NodeType.JournalRoot
      End If
      Dim actionData As New TaxonomyAction()
      actionData.Id = ni.Id
      actionData.Name = ni.Name
      actionData.Type = ni.NodeType
      actionData.Job = Enums.Job.JournalCreate
      actionData.OpenerType = Action.OpenerType.Tree
      actionData.Tree = JournalTree
      actionData.Explorer = JournalTreeExplorer
      Dim executor As New Action(actionData)
      executor.Execute()
    End Sub

    Private Sub JournalTree_GotFocus(sender As Object, e As EventArgs) Handles JournalTree.GotFocus
      ' Re-evaluates the journal ribbon buttons against whatever node is selected when the tree
      ' gains focus.
      CheckJournalRibbonButtons(Nothing, JournalTree.SelectedNode)
    End Sub

    Private Sub JournalTree_RemoveNode(nodeData As NodeBase) Handles JournalTree.RemoveNode
      ' After a node is removed, both arguments are Nothing, so the buttons are evaluated as if
      ' nothing were selected.
      CheckJournalRibbonButtons(Nothing, Nothing)
    End Sub

    Private Sub JournalRibbonTabItem_Click(sender As Object, e As EventArgs) Handles JournalRibbonTabItem.Click
      ' Clicking the ribbon tab runs the same logic as clicking the journal button.
      JournalButtonItem.RaiseClick()
    End Sub

#Region "Send OUTree item function"

    ''' <summary>
    ''' The first matching branch below decides the source view, in this order: OU explorer, daily
    ''' mail, media, focused search grid, hierarchy explorer, focused OU tree, recent documents,
    ''' recent files. It sets CurrentAction, Id, Name and explorer from that view. If no branch sets
    ''' a job, nothing is executed.
    ''' </summary>
    Private Sub SendShortCut(ByVal fileJob As Enums.Job, ByVal documentJob As Enums.Job, ByVal fileFolderJob As Enums.Job, ByVal OUFolderJob As Enums.Job, ByVal OUJob As Enums.Job)

      ' -1 marks "no job chosen"; the guard before execution relies on it.
      Dim CurrentAction As Enums.Job = -1
      Dim Id As Integer
      Dim Name As String
      Dim explorer As ExplorerBase
      If Me.IsOUExplorerSelected Then
        Id = OUItem.Id
        explorer = Me.CurrentOUTreeExplorer
        Name = OUItem.ItemName
        Select Case OUItem.Type
          Case Enums.NodeType.FileFolder
            CurrentAction = fileFolderJob
            ' With more than one file folder selected, each single-item job is replaced by its
            ' "Selected" counterpart. UrlShortCut maps to itself, and any job not listed keeps its
            ' single-item value.
            If Me.CurrentOUTreeExplorer.SelectedFileFoldersCount > 1 Then
              Select Case fileFolderJob
                Case Enums.Job.FileFolderCopyZippedFolderAsEmailMessageShortcutToClipboard
                  CurrentAction = Enums.Job.FileFolderCopyZippedFolderAsEmailMessageShortcutToClipboardSelected
                Case Enums.Job.FileFolderCopyZippedFolderAsPdfShortcutToClipboard
                  CurrentAction = Enums.Job.FileFolderCopyZippedFolderAsPdfShortcutToClipboardSelected
                Case Enums.Job.FileFolderSendZippedFolderAsEmailMessage
                  CurrentAction = Enums.Job.FileFolderSendZippedFolderAsEmailMessageSelected
                Case Enums.Job.FileFolderSendZippedFolderAsPdf
                  CurrentAction = Enums.Job.FileFolderSendZippedFolderAsPdfSelected
                Case Enums.Job.UrlShortCut
                  CurrentAction = Enums.Job.UrlShortCut
                Case Else
              End Select
            End If
            ' Writing the chosen job back into the parameter keeps the later equality test
            ' working. For example, sending two folders by email gives
            ' FileFolderSendZippedFolderAsEmailMessageSelected, fileFolderJob now equals it, and a
            ' FileFolderAction is created.
            fileFolderJob = CurrentAction
          Case Enums.NodeType.OUFolder
            CurrentAction = OUFolderJob
            If Me.CurrentOUTreeExplorer.SelectedOUFolderCount > 1 Then
              Select Case OUFolderJob
                Case Enums.Job.OUFolderCopyZippedFolderAsEmailMessageShortcutToClipboard
                  CurrentAction = Enums.Job.OUFolderCopyZippedFolderAsEmailMessageShortcutToClipboardSelected
                Case Enums.Job.OUFolderCopyZippedFolderAsPdfShortcutToClipboard
                  CurrentAction = Enums.Job.OUFolderCopyZippedFolderAsPdfShortcutToClipboardSelected
                Case Enums.Job.OUFolderSendZippedFolderAsEmailMessage
                  CurrentAction = Enums.Job.OUFolderSendZippedFolderAsEmailMessageSelected
                Case Enums.Job.OUFolderSendZippedFolderAsPdf
                  CurrentAction = Enums.Job.OUFolderSendZippedFolderAsPdfSelected
                Case Enums.Job.UrlShortCut
                  CurrentAction = Enums.Job.UrlShortCut
                Case Else
              End Select
            End If
            ' Same write-back as for file folders, so a substituted "Selected" job still yields an
            ' OUFolderAction.
            OUFolderJob = CurrentAction
          Case Enums.NodeType.OU
            CurrentAction = OUJob
            If Me.CurrentOUTreeExplorer.SelectedOUCount > 1 Then
              Select Case OUJob
                Case Enums.Job.OUCopyZippedFolderAsEmailMessageShortcutToClipboard
                  CurrentAction = Enums.Job.OUCopyZippedFolderAsEmailMessageShortcutToClipboardSelected
                Case Enums.Job.OUCopyZippedFolderAsPdfShortcutToClipboard
                  CurrentAction = Enums.Job.OUCopyZippedFolderAsPdfShortcutToClipboardSelected
                Case Enums.Job.OUSendZippedFolderAsEmailMessage
                  CurrentAction = Enums.Job.OUSendZippedFolderAsEmailMessageSelected
                Case Enums.Job.OUSendZippedFolderAsPdf
                  CurrentAction = Enums.Job.OUSendZippedFolderAsPdfSelected
                Case Enums.Job.UrlShortCut
                  CurrentAction = Enums.Job.UrlShortCut
                Case Else
              End Select
            End If
            ' Same write-back, so a multi-OU job still yields an OUAction.
            OUJob = CurrentAction
          Case Enums.NodeType.OULink, Enums.NodeType.Link
            CurrentAction = documentJob
            ' Links count as multiple when either the selected documents or the selected document
            ' shortcuts number more than one.
            If Me.CurrentOUTreeExplorer.SelectedDocumentsCount(True) > 1 OrElse Me.CurrentOUTreeExplorer.SelectedDocumentShortCutsCount(True) > 1 Then
              Select Case documentJob
                Case Enums.Job.DocumentSendAsPdfFile
                  CurrentAction = Enums.Job.DocumentSendAsPdfSelected
                Case Enums.Job.DocumentSendAsEMailMessage
                  CurrentAction = Enums.Job.DocumentSendAsEMailMessageSelected
                Case Enums.Job.DocumentCopyAsPdfShortcutToClipBoard
                  CurrentAction = Enums.Job.DocumentCopyAsPdfShortcutToClipBoardSelected
                Case Enums.Job.DocumentCopyAsEMailMessageShortcutToClipBoard
                  CurrentAction = Enums.Job.DocumentCopyAsEMailMessageShortcutToClipBoardSelected
                Case Enums.Job.UrlShortCut
                  CurrentAction = Enums.Job.UrlShortCut
                Case Else
              End Select
            End If
            documentJob = CurrentAction
          Case Enums.NodeType.File, Enums.NodeType.FileLink
            CurrentAction = fileJob
            ' Files count as multiple when either selected files or file shortcuts exceed one. The
            ' clipboard job switches to a mixed-object job, not to a Taxonomy "Selected" variant.
            If Me.CurrentOUTreeExplorer.SelectedFilesCount(True) > 1 OrElse Me.CurrentOUTreeExplorer.SelectedFileShortCutsCount(True) > 1 Then
              Select Case fileJob
                Case Enums.Job.TaxonomySendByEMail
                  CurrentAction = Enums.Job.TaxonomySendByEMailSelected
                Case Enums.Job.TaxonomySendShortcutByEmail
                  CurrentAction = Enums.Job.TaxonomySendShortcutByEmailSelected
                Case Enums.Job.TaxonomySendToPc
                  CurrentAction = Enums.Job.TaxonomySendToPcSelected
                Case Enums.Job.TaxonomySendShortcutToClipboard
                  CurrentAction = Enums.Job.MixedObjectSendShortcutToClipboardMultiSelection
                Case Enums.Job.UrlShortCut
                  CurrentAction = Enums.Job.UrlShortCut
                Case Else
              End Select
            End If
            fileJob = CurrentAction
        End Select

      ElseIf IsDailyMailExplorerSelected() Then
        ' The daily mail view always uses the document job for OUItem, with no multi-selection
        ' mapping.
        CurrentAction = documentJob
        documentJob = CurrentAction
        Id = OUItem.Id
        explorer = DirectCast(DailyMailExplorer, ExplorerBase)

        Name = OUItem.ItemName
      ElseIf Me.IsMediaExplorerSelected() Then
        ' With exactly one media item, the document job is used if that selection contains a
        ' document, otherwise the file folder job. With none selected, CurrentAction stays -1 and
        ' nothing runs.
        If MediaExplorer.SelectedItemsCount = 1 Then
          If MediaExplorer.SelectedDocumentsCount > 0 Then
            CurrentAction = documentJob
          Else
            CurrentAction = fileFolderJob
          End If

        ElseIf MediaExplorer.SelectedItemsCount > 1 Then
          ' Several media items always take the document job's multi-item variant. There is no
          ' Case Else here, so an unlisted job leaves CurrentAction at -1.
          Select Case documentJob
            Case Enums.Job.DocumentSendAsPdfFile
              CurrentAction = Enums.Job.DocumentSendAsPdfSelected
            Case Enums.Job.DocumentSendAsEMailMessage
              CurrentAction = Enums.Job.DocumentSendAsEMailMessageSelected
            Case Enums.Job.DocumentCopyAsPdfShortcutToClipBoard
              CurrentAction = Enums.Job.DocumentCopyAsPdfShortcutToClipBoardSelected
            Case Enums.Job.DocumentCopyAsEMailMessageShortcutToClipBoard
              CurrentAction = Enums.Job.DocumentCopyAsEMailMessageShortcutToClipBoardSelected
            Case Enums.Job.UrlShortCut
              CurrentAction = Enums.Job.UrlShortCut
          End Select
          documentJob = CurrentAction
        End If
        explorer = MediaExplorer
        ' Id and Name are only set when the media explorer has a selected item.
        If MediaExplorer.SelectedItem IsNot Nothing Then
          Id = MediaExplorer.SelectedItem.Id
          Name = MediaExplorer.SelectedItem.ItemName
        End If
      ElseIf _ListSearchResults IsNot Nothing AndAlso _ListSearchResults.GridIsFocused And OUItem IsNot Nothing Then
        ' In the search grid an OU selection sets no job, so nothing runs. Only links get
        ' multi-row variants; folders and files always use their single-item job.
        Select Case OUItem.Type
          Case Enums.NodeType.OU
          Case Enums.NodeType.Link
            If _ListSearchResults.SelectedRowsCount = 1 Then
              CurrentAction = documentJob
            ElseIf _ListSearchResults.SelectedRowsCount > 1 Then
              Select Case documentJob
                Case Enums.Job.DocumentSendAsPdfFile
                  CurrentAction = Enums.Job.DocumentSendAsPdfSelected
                Case Enums.Job.DocumentSendAsEMailMessage
                  CurrentAction = Enums.Job.DocumentSendAsEMailMessageSelected
                Case Enums.Job.DocumentCopyAsPdfShortcutToClipBoard
                  CurrentAction = Enums.Job.DocumentCopyAsPdfShortcutToClipBoardSelected
                Case Enums.Job.DocumentCopyAsEMailMessageShortcutToClipBoard
                  CurrentAction = Enums.Job.DocumentCopyAsEMailMessageShortcutToClipBoardSelected
                Case Enums.Job.UrlShortCut
                  CurrentAction = Enums.Job.UrlShortCut
              End Select
              documentJob = CurrentAction
            End If
          Case Enums.NodeType.FileFolder
            CurrentAction = fileFolderJob
          Case Enums.NodeType.File, Enums.NodeType.FileLink
            CurrentAction = fileJob

        End Select
        Id = OUItem.Id
        explorer = CType(_ListSearchResults, ExplorerBase)
        Name = OUItem.ItemName
      ElseIf Me.IsHierarchyItemExplorerSelected AndAlso OUItem IsNot Nothing Then
        ' The hierarchy explorer has no multi-selection mapping, and an OU selection again leaves
        ' CurrentAction at -1.
        Select Case OUItem.Type
          Case Enums.NodeType.OU
          Case Enums.NodeType.Link, Enums.NodeType.OULink
            CurrentAction = documentJob
          Case Enums.NodeType.FileFolder
            CurrentAction = fileFolderJob
          Case Enums.NodeType.File, Enums.NodeType.FileLink
            CurrentAction = fileJob
        End Select
        Id = OUItem.Id
        explorer = CurrentHierarchyItemExplorer
        Name = OUItem.ItemName
      ElseIf OUTree.Focused AndAlso OUTree.SelectedNode IsNot Nothing Then
        ' The OU tree branch never sets explorer, so the action gets a Nothing explorer and skips
        ' the shortcut lookup below. DossierTemplatesFolder nodes are treated like OU folders.
        Dim ni As NodeBase = DirectCast(OUTree.SelectedNode.Tag, NodeBase)
        Select Case ni.NodeType
          Case Enums.NodeType.FileFolder
            CurrentAction = fileFolderJob
          Case Enums.NodeType.FileLink, Enums.NodeType.File
            CurrentAction = fileJob
          Case Enums.NodeType.OUFolder, Enums.NodeType.DossierTemplatesFolder
            CurrentAction = OUFolderJob
          Case Enums.NodeType.OU
            CurrentAction = OUJob
        End Select
        Id = ni.Id
        Name = ni.Name
      ElseIf StartUpPage IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument.IsActive Then
        ' A recent-documents entry only yields a job when a document is selected. Its RecordId and
        ' DisplayName supply the id and name.
        If StartUpPage.MostRecentlyUsedDocument.SelectedDocument IsNot Nothing Then
          CurrentAction = documentJob
          Id = StartUpPage.MostRecentlyUsedDocument.SelectedDocument.RecordId
          explorer = StartUpPage.MostRecentlyUsedDocument
          Name = StartUpPage.MostRecentlyUsedDocument.SelectedDocument.DisplayName
        End If
      ElseIf StartUpPage IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedFile IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedFile.IsActive Then
        ' Same as the recent-documents branch, using the file job and the selected file's record.
        If StartUpPage.MostRecentlyUsedFile.SelectedFile IsNot Nothing Then
          CurrentAction = fileJob
          Id = StartUpPage.MostRecentlyUsedFile.SelectedFile.RecordId
          explorer = StartUpPage.MostRecentlyUsedFile
          Name = StartUpPage.MostRecentlyUsedFile.SelectedFile.DisplayName
        End If
      End If

      ' Stays Nothing when CurrentAction matches none of the tests below, which the guard further
      ' down relies on.
      Dim actionData As ActionBase
      ' Jobs whose value lies strictly between 10275000 and 10275999 get a MixedObjectsAction.
      ' This test comes before the per-kind equality tests.
      If CurrentAction > 10275000 AndAlso CurrentAction < 10275999 Then
        actionData = New MixedObjectsAction()
      ElseIf CurrentAction = documentJob Then
        actionData = New DocumentAction(Nothing)
      ElseIf CurrentAction = fileJob Then
        actionData = New FileAction()
      ElseIf CurrentAction = fileFolderJob Then
        actionData = New FileFolderAction()
      ElseIf CurrentAction = OUFolderJob Then
        actionData = New OUFolderAction()
      ElseIf CurrentAction = OUJob Then
        actionData = New OUAction()
      End If

      ' Requires both an action object and a real job, so a branch that chose no job, or a failed
      ' match, ends silently.
      If actionData IsNot Nothing AndAlso CurrentAction <> -1 Then

        actionData.Tree = OUTree
        actionData.Explorer = explorer

        ' The opener is Tree only while the OU tree has focus; every other source counts as
        ' Explorer.
        If OUTree IsNot Nothing AndAlso OUTree.Focused Then
          actionData.OpenerType = Action.OpenerType.Tree
        Else
          actionData.OpenerType = Action.OpenerType.Explorer
        End If

        actionData.Id = Id
        actionData.Job = CurrentAction
        actionData.Name = Name

        ' When the explorer's selected object is an OUItem flagged as a shortcut, the shortcut
        ' record is loaded by node id, type and parent id. Its id is passed on so the action works
        ' on that shortcut; if no record is found, only IsShortcut is set.
        If explorer IsNot Nothing AndAlso TypeOf explorer.SelectedObject Is OU.OUItem Then
          Dim item As OU.OUItem = CType(explorer.SelectedObject, OU.OUItem)
          If item.IsShortCut Then
            actionData.IsShortcut = True
            Dim s As Global.GartaNia.Fundamentals.Model.Shortcut.Shortcut = Global.GartaNia.Fundamentals.Model.Shortcut.Shortcut.LoadByNode(My.MyApplication.Provider, item.Id, item.Type, item.ParentId)
            If s IsNot Nothing Then
              actionData.CurrentShortcutId = s.ShortCutId
            End If
          End If
        End If
        Dim executor As New Action(actionData)
        executor.Execute()
      End If

    End Sub

    ''' <summary>
    ''' The ribbon button and the media share button both save to PC: files go to PC, while
    ''' documents and folders are sent as PDF.
    ''' </summary>
    Private Sub SaveToFileButtonItem_Click(sender As Object, e As EventArgs) Handles SaveToFileButtonItem.Click, Media_ShareShortcutToPcButton.Click
      SendShortCut(Enums.Job.TaxonomySendToPc, _
                   Enums.Job.DocumentSendAsPdfFile, _
                   Enums.Job.FileFolderSendZippedFolderAsPdf, _
                   Enums.Job.OUFolderSendZippedFolderAsPdf, _
                   Enums.Job.OUSendZippedFolderAsPdf)
    End Sub

    ''' <summary>
    ''' Email sharing: files are sent by email, documents as email messages, and folders and OUs as
    ''' zipped folders in email messages.
    ''' </summary>
    Private Sub SendByEmailButtonItem_Click(sender As Object, e As EventArgs) Handles SendByEmailButtonItem.Click, Media_ShareShortcutToEmailButton.Click
      SendShortCut(Enums.Job.TaxonomySendByEMail, _
                   Enums.Job.DocumentSendAsEMailMessage, _
                   Enums.Job.FileFolderSendZippedFolderAsEmailMessage, _
                   Enums.Job.OUFolderSendZippedFolderAsEmailMessage, _
                   Enums.Job.OUSendZippedFolderAsEmailMessage)
    End Sub

    ''' <summary>
    ''' Clipboard sharing uses the PDF shortcut jobs for documents and folders. With several files
    ''' selected, the file job becomes the mixed-object clipboard job.
    ''' </summary>
    Private Sub CopyToClipBoardButtonItem_Click(sender As Object, e As EventArgs) Handles CopyToClipBoardButtonItem.Click, Media_ShareShortcutToClipboardButton.Click
      SendShortCut(Enums.Job.TaxonomySendShortcutToClipboard, _
                   Enums.Job.DocumentCopyAsPdfShortcutToClipBoard, _
                   Enums.Job.FileFolderCopyZippedFolderAsPdfShortcutToClipboard, _
                   Enums.Job.OUFolderCopyZippedFolderAsPdfShortcutToClipboard, _
                   Enums.Job.OUCopyZippedFolderAsPdfShortcutToClipboard)
    End Sub

    ''' <summary>
    ''' Passing UrlShortCut for every kind means multi-selection maps it to itself, and the action
    ''' class is chosen by the first equality test that matches.
    ''' </summary>
    Private Sub SaveToURLButtonItem_Click(sender As Object, e As EventArgs) Handles SaveToURLButtonItem.Click, Media_ShareUrlToClipboardButton.Click
      SendShortCut(Enums.Job.UrlShortCut, _
                  Enums.Job.UrlShortCut, _
                  Enums.Job.UrlShortCut, _
                  Enums.Job.UrlShortCut, _
                  Enums.Job.UrlShortCut)
    End Sub

#End Region

#End Region


  End Class

End Namespace
